Imports System.IO

''' <summary>
''' Holds a bridge model made of a deck, one pier component (a Pile) per deck station, a separate
''' list of bents (Piers) and seat-type start and end abutments. It builds default models, exports
''' them as Tcl for OpenSees, reads analysis results back and renders the model. The Deck must exist
''' before anything else, because stations are turned into points through Deck.getxyFromLi. The Tcl
''' and recorder writers share file number 1: TclModelCreationNEW opens and closes it itself, but
''' preTCLRecorders, TCLmodalRecorders and the performance writers print to it and expect the caller
''' to have opened it. PierComponents drive geometry, Tcl export, design and rendering, while Piers
''' drive modal, gravity, performance and fragility output and deformed drawing.
''' </summary>
Friend Class BridgeModel
    Public SolverMode As Integer = 0
    ''' <summary>
    ''' Bents read by the modal, gravity, performance, fragility and deformed-drawing methods;
    ''' filled only by addPiers and modifyPier, never from PierComponents.
    ''' </summary>
    Public Piers As New List(Of Bent)
    Public Deck As New Deck()
    ''' <summary>
    ''' Global shift set by modifyPosition and added to deck coordinates when spans, pier components
    ''' and abutments are drawn and when the camera is aimed.
    ''' </summary>
    Public OffsetX, OffsetY, OffsetZ As Double
    Friend PierComponentList As New List(Of piercomponent)
    ''' <summary>
    ''' Pier component C sits between span C and span C+1: Tcl export joins those spans through it,
    ''' and drawing reads its depth from Deck.getSectionDepth(C + 1, 0).
    ''' </summary>
    Friend PierComponents As New List(Of Pile)
    ''' <summary>
    ''' The two abutments are built with arguments 0 and 1, and the default builders place them at
    ''' the first and last deck stations.
    ''' </summary>
    Public StartAbutment As SeatTypeAbutment = New SeatTypeAbutment(0)
    Public EndAbutment As SeatTypeAbutment = New SeatTypeAbutment(1)
    Public IsContinuous As Boolean = False
    ''' <summary>
    ''' Filled by importPeriods with one value per line of the periods file.
    ''' </summary>
    Public Periods As New List(Of Double)

    ''' <summary>
    ''' Resets the deck, pier components, abutments, continuity flag and periods; Piers,
    ''' PierComponentList, the offsets and SolverMode keep their values.
    ''' </summary>
    Public Sub clear()
        PierComponents = New List(Of Pile)
        Deck = New Deck()
        StartAbutment = New SeatTypeAbutment(0)
        EndAbutment = New SeatTypeAbutment(1)
        IsContinuous = False
        Periods = New List(Of Double)
    End Sub

    ''' <summary>
    ''' Creates a default bridge model. All dimensions are in metric units.
    ''' </summary>
    ''' <param name="db">Database to include available section properties</param>
    ''' <remarks>Assumes only one superstructure section.</remarks>
    Public Sub createDefaultNEW(ByVal db As SummaryTableBuilder.DesignSection)
        'Declare Dimensions used to create default bridge.
        Dim temp As New List(Of Double)
        ' Starting from a reset model means the default bridge keeps no abutments, periods or pier
        ' components from an earlier model.
        clear()
        ' With zero offsets, rendered and camera coordinates equal deck coordinates.
        modifyPosition(0, 0, 0) ' needs to be included for moving bent into final position.
        ' Two stations, 0 and 50 ft converted to metres (50 / 3.28084 ≈ 15.24 m), give one pier
        ' component per station.
        temp.Add(0)
        temp.Add(50 / 3.28084) 'metric
        Dim b As Double = 1
        Dim h As Double = 3.3528
        Dim verticalDimension = 0
        ' The deck must exist at this point so getxyFromLi can turn the stations into the points
        ' where pier components are created.
        addDeckProperties(New XYdeckGeometry(b, h), New VerticalGeometry(verticalDimension), temp, True)
        Dim nodecomponents As New List(Of pointLornetia)
        For C = 0 To temp.Count - 1
            nodecomponents.Add(Deck.getxyFromLi(temp(C)))
        Next
        ' Replaces PierComponents with one Pile per point, with ids 0 and 1 here.
        addPierComponents(nodecomponents)
        ' Deck is replaced again with the same arguments, so the zero section and the continuity
        ' flags below apply to this new Deck instance.
        addDeckProperties(New XYdeckGeometry(b, h), New VerticalGeometry(verticalDimension), temp, True)
        Deck.AddZeroSection()
        ' Every span is marked non-continuous at both ends; contineousEnd is later passed to
        ' InterfaceConstruction during Tcl export.
        For C = 0 To Deck.spans.Count - 1
            Deck.spans(C).contineousStart = False
            Deck.spans(C).contineousEnd = False
        Next
        ' The index C addresses both the station and the pier component, which match because the
        ' components were created from this same station list.
        For C = 0 To temp.Count - 1
            Dim location = Deck.getxyFromLi(temp(C))
            Dim zz As Double = Deck.getSectionDepth(C + 1, 0)

            ' The primary connection is disabled and the left and right connections are enabled,
            ' all three built with the same connection parameters.
            PierComponents(C).HasPrimaryConnection = False
            PierComponents(C).IsLeftDisabled = False
            PierComponents(C).IsRightDisabled = False
            PierComponents(C).LeftConnection = New ContineousPierToDeckConnection(0, 1, 1, 0, 0, 0)
            PierComponents(C).RightConnection = New ContineousPierToDeckConnection(0, 1, 1, 0, 0, 0)
            PierComponents(C).PrimaryConnection = New ContineousPierToDeckConnection(0, 1, 1, 0, 0, 0)
            PierComponents(C).HasCapBeam = True

            ' The cap beam runs between two nodes at the origin, except that the first node's
            ' third argument comes from the resources table; section 2 is then assigned.
            PierComponents(C).Cap = New CapBeam(New NodeLORNETIA(0, 0, BinaryResources.GetInt(705), 0, 0, 0, 0, 0),
                                                New NodeLORNETIA(0, 0, 0, 0, 0, 0, 0, 0))
            PierComponents(C).Cap.modifySection(2)

            PierComponents(C).Bents.Clear()
            Dim i As Integer = 0
            ' The condition is tested after the body, so the loop runs exactly twice (i = 0 and
            ' 1), each pass adding one bent and one pile cap.
            Do 'two bents each with different sections 
                Dim BentLocation = New pointLornetia(0, 0, 0, 0)
                ' The bent starts at the origin, not at the station: for i = 0, Y = -15.24 m, and
                ' for i = 1, Y = -15.24 + 17 ≈ 1.76 m.
                BentLocation.Y = BentLocation.Y - 50 / 3.28084 + 17 * i
                ' Bent height 1005 / 304.8 ≈ 3.297, and the bent index is i.
                Dim pier = New Bent(BentLocation, 1005 / 304.8, i)
                pier.modifySection(1)
                PierComponents(C).Bents.Add(pier)
                'selected pier must be in metric units
                Dim section As New MOD_PileClass.Pile()
                ' Needs db.Anchors3 to hold at least one entry; its first entry is copied into the
                ' new section, and the fields below then override it.
                db.Anchors3(0).Copy(section, True, True)
                section.MyPile.Index = 0
                section.MyPile.GeneralType = 0
                ' The first Li entry gets lower and upper bounds of 3.048 / 2 = 1.524 and an
                ' increment of 3.048 - 1.524 = 1.524.
                section.MyPile.Li(0).LowerBound = 3.048 / 2
                section.MyPile.Li(0).UpperBound = 3.048 / 2
                section.MyPile.Li(0).Increment = 3.048 - 3.048 / 2
                section.MyPile.Li(0).NonHelicalIndex = 0
                ' Lfix = 1305 ft ≈ 397.8 m and Lfree = 1 ft ≈ 0.3048 m, both converted with
                ' 3.28084.
                section.MyPile.Lfix = 1305 / 3.28084
                section.MyPile.Lfree = 1 / 3.28084
                ' The cap is generated around the pile with arguments 2, 2 and 2.5 ft ≈ 0.762 m;
                ' Count - 1 then addresses the cap just appended, setting its thickness to 0.5 ft
                ' ≈ 0.1524 m and zeroing its size offsets.
                PierComponents(C).PileCaps.Add(db.GenRectPileCapFixedDimensions(2, 2, 2.5 / 3.28084, 2.5 / 3.28084, section.MyPile))
                PierComponents(C).PileCaps(PierComponents(C).PileCaps.Count - 1).Thickness = 0.5 / 3.28084
                PierComponents(C).PileCaps(PierComponents(C).PileCaps.Count - 1).Width = 0
                PierComponents(C).PileCaps(PierComponents(C).PileCaps.Count - 1).Depth = 0
                PierComponents(C).PileCaps(PierComponents(C).PileCaps.Count - 1).Length2 = 0

                i += 1
            Loop While i <= 1

            ' After the two bents, the single PileCap property is set separately from the PileCaps
            ' list, using the same pile parameters and thickness.
            Dim beamsection As New MOD_PileClass.Pile()
            db.Anchors3(0).Copy(beamsection, True, True)
            beamsection.MyPile.Index = 0
            beamsection.MyPile.GeneralType = 0 'general
            beamsection.MyPile.Li(0).LowerBound = 3.048 / 2
            beamsection.MyPile.Li(0).UpperBound = 3.048 / 2
            beamsection.MyPile.Li(0).Increment = 3.048 - 3.048 / 2
            beamsection.MyPile.Li(0).NonHelicalIndex = 0
            beamsection.MyPile.Lfix = 1305 / 3.28084
            beamsection.MyPile.Lfree = 1 / 3.28084
            PierComponents(C).PileCap = db.GenRectPileCapFixedDimensions(2, 2, 2.5 / 3.28084, 2.5 / 3.28084, beamsection.MyPile)
            PierComponents(C).PileCap.Thickness = 0.5 / 3.28084
        Next

        ' The start abutment sits at station 0 and the end abutment at the last span's
        ' EndPosition; each connection is built after the move, so it reads the RotationZ of the
        ' placed abutment, negated.
        StartAbutment.modifyStartingPosition(Deck.getxyFromLi(0))
        StartAbutment.AbutmentToDeckConnection = New AbutmentDeckConnection(1 / 3.28084, 1 / 3.28084, 1, 2, 0, -StartAbutment.position.RotationZ, False, 0, False, 0)

        EndAbutment.modifyStartingPosition(Deck.getxyFromLi(Deck.spans(Deck.spans.Count - 1).EndPosition))
        EndAbutment.AbutmentToDeckConnection = New AbutmentDeckConnection(1 / 3.28084, 1 / 3.28084, 1, 2, 0, -EndAbutment.position.RotationZ, False, 0, False, 0)
    End Sub
    ''' <summary>
    ''' Builds a two-station default like createDefaultNEW, but without calling clear. It places the
    ''' cap and bents at each station's deck point, uses Lfix = 15, and sets pile cap offsets from
    ''' each bent's start point; no primary connection or single PileCap is assigned.
    ''' </summary>
    Public Sub createDefaultMultipleBeam(ByVal db As SummaryTableBuilder.DesignSection)
        'Declare Dimensions used to create default bridge.
        Dim temp As New List(Of Double)
        modifyPosition(0, 0, 0) ' needs to be included for moving bent into final position.
        temp.Add(0)
        temp.Add(50 / 3.28084) 'metric

        Dim b As Double = 0.914
        Dim h As Double = 3.3528
        Dim verticalDimension = 0
        addDeckProperties(New XYdeckGeometry(b, h), New VerticalGeometry(verticalDimension), temp, True)
        Dim nodecomponents As New List(Of pointLornetia)
        For C = 0 To temp.Count - 1
            nodecomponents.Add(Deck.getxyFromLi(temp(C)))
        Next
        addPierComponents(nodecomponents)
        addDeckProperties(New XYdeckGeometry(b, h), New VerticalGeometry(verticalDimension), temp, True)
        Deck.AddZeroSection()
        For C = 0 To Deck.spans.Count - 1
            Deck.spans(C).contineousStart = False
            Deck.spans(C).contineousEnd = False
        Next
        For C = 0 To temp.Count - 1
            Dim location = Deck.getxyFromLi(temp(C))
            Dim zz As Double = Deck.getSectionDepth(C + 1, 0)

            PierComponents(C).HasPrimaryConnection = False
            PierComponents(C).IsLeftDisabled = False
            PierComponents(C).IsRightDisabled = False
            PierComponents(C).LeftConnection = New ContineousPierToDeckConnection(0, 1, 1, 0, 0, 0)
            PierComponents(C).RightConnection = New ContineousPierToDeckConnection(0, 1, 1, 0, 0, 0)
            PierComponents(C).HasCapBeam = True

            ' Cap beam of length 30 centred on the station point along Y, from (X, Y - 15, Z) to
            ' (X, Y + 15, Z).
            PierComponents(C).Cap = New CapBeam(New NodeLORNETIA(0, location.X, location.Y - 15, location.Z, 0, 0, 0, 0),
                                                New NodeLORNETIA(0, location.X, location.Y + 15, location.Z, 0, 0, 0, 0))
            PierComponents(C).Cap.modifySection(1)

            PierComponents(C).Bents.Clear()
            Dim i As Integer = 0
            Do 'two bents each with different sections 
                ' Bent Y is taken relative to the station point: a station point with Y = 0 gives
                ' bents at Y ≈ -15.24 and ≈ 1.76.
                Dim BentLocation As pointLornetia = Deck.getxyFromLi(temp(C))
                BentLocation.Y = BentLocation.Y - 50 / 3.28084 + 17 * i
                Dim pier = New Bent(BentLocation, 1005 / 304.8, i)
                pier.modifySection(1)
                PierComponents(C).Bents.Add(pier)
                'selected pier must be in metric units
                Dim section As New MOD_PileClass.Pile()
                db.Anchors3(0).Copy(section, True, True)
                section.MyPile.Index = 0
                section.MyPile.GeneralType = 0
                ' Li.Add appends, so Li(0) below addresses this new entry only when the copied
                ' list was empty.
                section.MyPile.Li.Add(New Lsection(0, 0))
                section.MyPile.Li(0).LowerBound = 3.048 / 2
                section.MyPile.Li(0).UpperBound = 3.048 / 2
                section.MyPile.Li(0).NonHelicalIndex = 0
                section.MyPile.Lfix = 15
                section.MyPile.Lfree = 1 / 3.28084
                PierComponents(C).PileCaps.Add(db.GenRectPileCapFixedDimensions(2, 2, 2.5 / 3.28084, 2.5 / 3.28084, section.MyPile))
                PierComponents(C).PileCaps(PierComponents(C).PileCaps.Count - 1).Thickness = 0.5 / 3.28084
                ' Width and Depth take the bent start X and Y, and Length2 = startZ - 3.297 - zz,
                ' where zz is the deck depth at the start of span C + 1; for example, startZ 0
                ' with zz 1 gives about -4.297.
                PierComponents(C).PileCaps(PierComponents(C).PileCaps.Count - 1).Width = pier.startpoint.X
                PierComponents(C).PileCaps(PierComponents(C).PileCaps.Count - 1).Depth = pier.startpoint.Y
                PierComponents(C).PileCaps(PierComponents(C).PileCaps.Count - 1).Length2 = pier.startpoint.Z - 1005 / 304.8 - zz

                i += 1
            Loop While i <= 1

        Next
        StartAbutment.modifyStartingPosition(Deck.getxyFromLi(0))
        StartAbutment.AbutmentToDeckConnection = New AbutmentDeckConnection(1 / 3.28084, 1 / 3.28084, 1, 2, 0, -StartAbutment.position.RotationZ, False, 0, False, 0)

        EndAbutment.modifyStartingPosition(Deck.getxyFromLi(Deck.spans(Deck.spans.Count - 1).EndPosition))
        EndAbutment.AbutmentToDeckConnection = New AbutmentDeckConnection(1 / 3.28084, 1 / 3.28084, 1, 2, 0, -EndAbutment.position.RotationZ, False, 0, False, 0)
    End Sub
    ''' <summary>
    ''' Only stores the offsets; nothing moves until the next render or camera update reads them.
    ''' </summary>
    Public Sub modifyPosition(ByVal x As Double, ByVal y As Double, ByVal z As Double)
        ' function for the purpose of geometry modifications.
        Me.OffsetX = x
        Me.OffsetY = y
        Me.OffsetZ = z
    End Sub
    ''' <summary>
    ''' Rebuilds Piers as count bents at the origin with zero height and ids 0 to count - 1; a count
    ''' of zero or less leaves the list empty.
    ''' </summary>
    Public Sub addPiers(ByVal count As Integer) 'piers will be increased in order from left to right
        Piers.Clear()
        For C = 1 To count
            Piers.Add(New Bent(New pointLornetia(0, 0, 0, 0), 0, C - 1))
        Next
    End Sub
    ''' <summary>
    ''' The count argument is not read; one bent is created per station, placed through the deck, so
    ''' Deck must be built first.
    ''' </summary>
    Public Sub addPiers(ByVal count As Integer, ByVal stations As List(Of Double)) 'piers will be increased in order from left to right
        Piers.Clear()
        For C = 0 To stations.Count - 1
            Piers.Add(New Bent(Deck.getxyFromLi(stations(C)), 0, C))
        Next

    End Sub
    ''' <summary>
    ''' Each component's id equals its list index.
    ''' </summary>
    Public Sub addPierComponents(ByVal positions As List(Of pointLornetia)) 'pier components are created at the points given in positions
        PierComponents.Clear()
        For C = 0 To positions.Count - 1
            PierComponents.Add(New Pile(positions(C), C))
        Next
    End Sub
    ''' <summary>
    ''' Brings the number of pier components in line with the station list: existing components are
    ''' moved to the stations, extra ones are removed from the end, and missing ones are cloned from
    ''' the last component. For example, 2 components and 4 stations move the first two, then append
    ''' two copies of component 1 with ids 2 and 3.
    ''' </summary>
    Public Sub adjustPiers(ByVal stations As List(Of Double))
        ' The original count is captured because the removal loop below changes
        ' PierComponents.Count.
        Dim count As Integer = PierComponents.Count
        If stations.Count = PierComponents.Count Then
            For C = 0 To PierComponents.Count - 1
                PierComponents(C).modifyStartingPosition(Deck.getxyFromLi(stations(C)))
            Next
        ElseIf stations.Count < PierComponents.Count Then
            For C = 0 To stations.Count - 1
                PierComponents(C).modifyStartingPosition(Deck.getxyFromLi(stations(C)))
            Next
            'delete the extra ones
            For C = 1 To count - stations.Count
                PierComponents.RemoveAt(PierComponents.Count - 1)
            Next
        ElseIf stations.Count > PierComponents.Count Then
            'modify the existing piers
            For C = 0 To PierComponents.Count - 1
                PierComponents(C).modifyStartingPosition(Deck.getxyFromLi(stations(C)))
            Next
            ' Appending grows the list, so the start index is fixed before the loop; each new item
            ' then lands at index C.
            Dim counter = PierComponents.Count
            For C = counter To stations.Count - 1
                If PierComponents.Count >= 1 Then
                    PierComponents.Add(PierComponents(PierComponents.Count - 1).copyMe)
                    PierComponents(C).modifyStartingPosition(Deck.getxyFromLi(stations(C)))
                    PierComponents(C).id = C
                Else
                    Dim bentList = New List(Of Bent)
                    Dim footingList = New List(Of FootingModule.Footing)
                    bentList.Add(New Bent(Deck.getxyFromLi(stations(C)), 97, 0))
                    footingList.Add(New FootingModule.Footing(False))

                    ' With no component to clone, a new Pile is created directly at the station
                    ' with id C; later iterations then clone it.
                    PierComponents.Add(New Pile(Deck.getxyFromLi(stations(C)), C))
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Replaces the bent at index; when index is out of range, a critical message box is shown and
    ''' Piers is left unchanged.
    ''' </summary>
    Public Sub modifyPier(ByVal newBent As Bent, ByVal index As Integer) 'modify existing bent with the given index
        If index < Piers.Count Then
            Piers(index) = newBent
        Else
            MsgBox("Bent with id=" & index, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
        End If

    End Sub
    ''' <summary>
    ''' Replaces the whole Deck, so any earlier spans and their flags are discarded.
    ''' </summary>
    Public Sub addDeckProperties(ByVal geometry As XYdeckGeometry, ByVal vertical As VerticalGeometry, ByVal stations As List(Of Double), ByVal modify As Boolean)
        Deck = New Deck(geometry, vertical, stations)
    End Sub
    ''' <summary>
    ''' Changes the existing Deck in place through modifyProperties, always passing True.
    ''' </summary>
    Public Sub addDeckPropertiesAdjustExisting(ByVal xydimension As Double, ByVal zdimension As Double, ByVal rz As Double, ByVal dl As List(Of Double), ByVal flag As Boolean)
        Deck.modifyProperties(xydimension, zdimension, rz, dl, True)
    End Sub
    ''' <summary>
    ''' Replaces the span at index; when index is out of range, a critical message box is shown and
    ''' the spans are left unchanged.
    ''' </summary>
    Public Sub modifySpan(ByRef s As BridgeSpan, ByVal index As Integer)  'modify existing deck module (span) with the given index
        If index < Deck.spans.Count Then
            Deck.spans(index) = s
        Else
            MsgBox("Deck module with id=" & index, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
        End If
    End Sub
    ''' <summary>
    ''' Returns a new model with copies of the deck, of each non-null pier component and of both
    ''' abutments; offsets, Piers, Periods, IsContinuous and SolverMode are not carried over. Both
    ''' abutments must be set, because copyMe is called on them directly.
    ''' </summary>
    Public Function copyMe() 'overload to ISerializable and create a copy constructor for this
        Dim dummy = New BridgeModel()
        If Not IsNothing(Deck) Then
            dummy.Deck = DirectCast(Deck.copyMe, Deck)
        End If
        For C = 0 To PierComponents.Count - 1
            If Not IsNothing(PierComponents(C)) Then
                dummy.PierComponents.Add(PierComponents(C).copyMe)
            End If
        Next
        dummy.StartAbutment = DirectCast(StartAbutment.copyMe, SeatTypeAbutment)
        dummy.EndAbutment = DirectCast(EndAbutment.copyMe, SeatTypeAbutment)
        Return dummy
    End Function
    ''' <summary>
    ''' Copies the same parts as copyMe into this instance; when the source deck is Nothing, the
    ''' current deck is kept, and null components are skipped, so indices may close up.
    ''' </summary>
    Public Sub copyFromExisting(source As BridgeModel)
        If Not IsNothing(source.Deck) Then
            Deck = DirectCast(source.Deck.copyMe, Deck)
        End If
        PierComponents.Clear()
        For C = 0 To source.PierComponents.Count - 1
            If Not IsNothing(source.PierComponents(C)) Then
                PierComponents.Add(source.PierComponents(C).copyMe)
            End If
        Next
        StartAbutment = DirectCast(source.StartAbutment.copyMe, SeatTypeAbutment)
        EndAbutment = DirectCast(source.EndAbutment.copyMe, SeatTypeAbutment)
    End Sub
    Public Sub ImposeInterfaceConstraints() 'to impose the interface constraints

    End Sub
    Public Sub TclModelCreation(ByVal path, Optional ByVal dynamic = False)
    End Sub
    ''' <summary>
    ''' Writes superstructure.tcl under path, which is concatenated directly, so it must end with a
    ''' separator. The ID counters start at 1 and pass ByRef through every export, so each part
    ''' continues the numbering: deck first, then pier components, abutments and foundations.
    ''' </summary>
    Public Sub TclModelCreationNEW(ByRef matid As Integer, ByRef SectionDB As SummaryTableBuilder.DesignSection, ByRef secid As Integer, ByRef DataToModel As List(Of EarthPressure.SoilLayer2), path As String, Optional ByVal dynamic As Boolean = False) 'to create superstructure definition in tcl file that can be used to make the opensees model
        FileOpen(1, path & "superstructure.tcl", OpenMode.Output)
        Dim nodeId As Integer = 1
        Dim elementId As Integer = 1
        Dim sectionId As Integer = 1
        Dim transfId As Integer = 1
        ' Reset to 0 just before the foundation-file loop and shared ByRef by every pier component
        ' in it.
        Dim listCount As Integer 'this parameter shows the count of the components of the list after the start up in order not to conflict with the loop for the rest of modules
        PrintLine(1, "#####################################################SUPERSTRUCTURE DEFINITION###########################################")
        '2) DECK MODULE
        Deck.Export(nodeId, elementId, sectionId, transfId)
        For C = 0 To PierComponents.Count - 1
            Dim depth As Double = Deck.getSectionDepth(C + 1, 0)
            ' Pier component C links the end of span C to the start of span C + 1, so the deck
            ' needs at least PierComponents.Count + 1 spans.
            PierComponents(C).export(nodeId, elementId, sectionId, transfId)
            PierComponents(C).InterfaceConstruction(Deck.spans(C).InterfaceEnd(), Deck.spans(C + 1).InterfaceStart(), Deck.spans(C).contineousEnd)
        Next
        'Export abutments
        If IsNothing(StartAbutment) Then
            ' With no start abutment, only a Tcl comment is written, naming the first node of the
            ' first span.
            PrintLine(1, "#No Abutment to the superstructure. rigid direct the superstructure to the node " & Deck.spans(0).Nodes(0).id & " in substructure definition")
        Else
            ' The start interface of span 0 is passed for both interface arguments; the end
            ' abutment gets the last span's end interface the same way.
            StartAbutment.export(nodeId, elementId, sectionId, transfId, Deck.spans(0).InterfaceStart(), Deck.spans(0).InterfaceStart())
        End If
        If IsNothing(EndAbutment) Then

            PrintLine(1, "#No Abutment to the superstructure. rigid direct the superstructure to the node " & Deck.spans.Last.Nodes.Last.id & " in substructure definition")
        Else
            EndAbutment.export(nodeId, elementId, sectionId, transfId, Deck.spans(Deck.spans.Count - 1).InterfaceEnd(), Deck.spans(Deck.spans.Count - 1).InterfaceEnd())
        End If

        For C = 0 To PierComponents.Count - 1 ' export pier's foundation
            PierComponents(C).exportFoundation()
        Next
        ' The superstructure file is closed before the foundation files are made, and their IDs
        ' continue from the counters left by the superstructure export.
        FileClose(1) 'must make sure it closes the file.
        listCount = 0
        For C = 0 To PierComponents.Count - 1
            PierComponents(C).createFoundationFiles(listCount, matid, SectionDB, secid, DataToModel, nodeId, elementId, sectionId, transfId) 'create files for the steel piles and caisons for each bent
        Next

    End Sub
    Public Sub TclModelCreationParallel(ByVal path, ByVal MPIdeclairation, Optional ByVal dynamic = False)

    End Sub
    ''' <summary>
    ''' Writes to file number 1, which the caller must have open; recorders are written for the
    ''' deck, each pier component, then the start and end abutments.
    ''' </summary>
    Public Sub preTCLRecorders(ByVal target)
        'For each span create seperate function to import displacement recordings

        PrintLine(1, "######################Displacement recorders#######################")
        Deck.exportDisplacementRecorders(target)
        For C = 0 To PierComponents.Count - 1
            PierComponents(C).exportDisplacementRecorders(target)
        Next
        ' Export left abutment displacement
        StartAbutment.exportDisplacementRecorders(target)
        ' Export right abutment displacement
        EndAbutment.exportDisplacementRecorders(target)
    End Sub
    ''' <summary>
    ''' Post recorders are written only for pier components, not for the deck or abutments.
    ''' </summary>
    Public Sub TCLpostRecorders(ByVal target)
        For C = 0 To PierComponents.Count - 1
            PierComponents(C).exportPostRecorders(target)
        Next
    End Sub
    ''' <summary>
    ''' For each mode from 1 to modeCount, writes the deck's recorders and then each bent's; a
    ''' modeCount below 1 writes only the header.
    ''' </summary>
    Public Sub TCLmodalRecorders(ByVal modeCount)
        PrintLine(1, "#######################################################Modal results RECORDERS##########################################################################")
        For mode = 1 To modeCount
            Deck.exportModalRecorders(mode)
            For C = 0 To Piers.Count - 1
                Piers(C).exportModalRecorders(mode)
            Next
        Next
    End Sub

    ''' <summary>
    ''' The deck receives target, while each bent is called with 0.
    ''' </summary>
    Public Sub TclGravityLoads(ByVal target)
        Deck.exportGravityLoad(target)
        For C = 0 To Piers.Count - 1
            Piers(C).exportGravityLoad(0)
        Next
    End Sub

    ''' <summary>
    ''' Writes a header to file number 1, then opens performance output for each bent and both
    ''' abutments; exportPerformanceRecorders and exportPerformanceFileClose cover the same
    ''' components.
    ''' </summary>
    Public Sub exportPerformanceFileOpen(ByVal target)
        PrintLine(1, "#####################################################Performance component recorders###########################################")
        For C = 0 To Piers.Count - 1
            Piers(C).exportPerformanceFileOpen(target)
        Next
        StartAbutment.exportPerformanceFileOpen(target)
        EndAbutment.exportPerformanceFileOpen(target)
    End Sub
    Public Sub exportPerformanceRecorders(ByVal target)
        For C = 0 To Piers.Count - 1
            Piers(C).exportPerformanceRecorders(target)
        Next

        ' Export left abutment displacement
        StartAbutment.exportPerformanceRecorders(target)
        ' Export right abutment displacement
        EndAbutment.exportPerformanceRecorders(target)
    End Sub
    Public Sub exportPerformanceFileClose(ByVal target)
        PrintLine(1, "#####################################################Performance component recorders close###########################################")

        For C = 0 To Piers.Count - 1
            Piers(C).exportPerformanceFileClose(target)
        Next

        StartAbutment.exportPerformanceFileclose(target)
        EndAbutment.exportPerformanceFileclose(target)
    End Sub
    ''' <summary>
    ''' Fragility output comes only from bents in Piers.
    ''' </summary>
    Public Sub exportFragilityFiles(ByVal target)
        For C = 0 To Piers.Count - 1
            Piers(C).exportFragilityFiles(target)
        Next
    End Sub
    Public Sub exportFragilityFilesOpen(ByVal target)
        For C = 0 To Piers.Count - 1
            Piers(C).exportFragilityFilesOpen(target)
        Next
    End Sub

    Public Sub exportFragility(ByVal target)
        For C = 0 To Piers.Count - 1
            Piers(C).exportFragility(target)
        Next
    End Sub


    ''' <summary>
    ''' The ID arguments are ByRef, so spans, pier components and abutments read in that order and
    ''' can each advance them for the next component.
    ''' </summary>
    Public Sub import(ByRef path As String, ByRef recordId As Integer, ByRef stressId As Integer, ByRef senssection As Integer)
        'to import performance recorders.
        For C = 0 To Deck.spans.Count - 1
            Deck.spans(C).ImportDisplacementRecorders(path, recordId, senssection)
        Next
        For C = 0 To PierComponents.Count - 1
            PierComponents(C).importDispStress(path, recordId, stressId, senssection)
        Next

        StartAbutment.ImportDisplacementRecorders(path, recordId, senssection)
        EndAbutment.ImportDisplacementRecorders(path, recordId, senssection)
    End Sub
    ''' <summary>
    ''' Reads periodes.txt in folder, splitting each line on four spaces or a second decoded
    ''' separator, dropping empty pieces, and storing the first piece as a Double. A blank line
    ''' yields no pieces, so index 0 then throws.
    ''' </summary>
    Public Sub importPeriods(ByVal folder)
        Dim RP As String = folder + "\periodes.txt"
        Dim SR1 As StreamReader = New StreamReader(RP)
        Periods.Clear()
        While (SR1.EndOfStream = False)
            Dim txtline As String = SR1.ReadLine
            Dim separeted() As String = txtline.Split(New String() {"    ", TextDecoder.Decode("", 59979)}, System.StringSplitOptions.RemoveEmptyEntries)
            Periods.Add(separeted(0))
        End While
        SR1.Close()
    End Sub

    ''' <summary>
    ''' Modal results are read for every span and then every bent in Piers, for the given mode.
    ''' </summary>
    Public Sub importModals(ByVal source, ByVal mode)


        For C = 0 To Deck.spans.Count - 1
            Deck.spans(C).ImportModalRecorders(source, mode)
        Next


        'import Bent results
        For C = 0 To Piers.Count - 1
            Piers(C).ImportModalRecorders(source, mode)
        Next
    End Sub
    ''' <summary>
    ''' Results are routed only to bents in Piers.
    ''' </summary>
    Public Sub importPerformance(ByVal source, ByVal index, ByVal kind) 'imported from nonlinear history pushover analysis
        For C = 0 To Piers.Count - 1
            Piers(C).ImportPerformanceRecorders(source, index, kind)
        Next
    End Sub
    ''' <summary>
    ''' Returns one location entry per bent, in Piers order.
    ''' </summary>
    Public Function GetPerformanceMonitoredLocations()
        Dim locations As New List(Of PerformanceLocation)
        For C = 0 To Piers.Count - 1
            locations.Add(Piers(C).GetPerformanceMonitoredLocations())
        Next
        Return locations
    End Function
    Public Sub importFragilities(ByVal source, ByVal index, ByVal kind)

        For C = 0 To Piers.Count - 1
            Piers(C).importFragility(source, index, kind)
        Next
    End Sub
    ''' <summary>
    ''' Designs each pier component in turn with the same form model and analyzer, always passing
    ''' False and CountryLookup.Project3D.
    ''' </summary>
    Public Sub design(ByRef FormModel As SummaryTableBuilder.DesignSection, ByRef analyzer As PileAnalysisModule4.PileAnalyzer)
        'modify the section properties based on the assumptions of each subsection in the cycle (structure)
        For C = 0 To PierComponents.Count - 1
            PierComponents(C).Design(FormModel, analyzer, False, CountryLookup.Project3D)
        Next
    End Sub
#Region "3D GRAPHICS"


    ''' <summary>
    ''' Aims at the deck point at half the deck length, shifted by the offsets. The camera is moved
    ''' by s in +X, -Y and +Z, where s is a resource factor times the largest absolute coordinate of
    ''' that point; for example, a midpoint of (10, 0, 2) with factor k gives s = 10k. A midpoint at
    ''' the origin gives s = 0, which puts the camera on the target.
    ''' </summary>
    Public Sub editCamera(ByRef position As pointLornetia, ByRef target As pointLornetia)
        'move the camera to view the substructure

        Dim w = Deck.getxyFromLi(Deck.DeckPlanGeometry.decklength / 2)
        target = New pointLornetia(w.X + OffsetX, w.Y + OffsetY, w.Z + OffsetZ, 0)
        Dim s = BinaryResources.GetDouble(5) * (Math.Max(Math.Max(Math.Abs(w.X), Math.Abs(w.Y)), Math.Abs(w.Z)))
        position = New pointLornetia(w.X + OffsetX + s, OffsetY + w.Y - s, OffsetZ + w.Z + s, 0)
    End Sub
    ''' <summary>
    ''' fc must be "Bent" followed by the index, so "Bent1" selects Piers(1); with no match the
    ''' function returns 0.
    ''' </summary>
    Public Function drawPerformanceComponent(ByRef pic As PictureBox, ByRef g As Drawing.Graphics, ByVal fc As String, ByVal component As String)
        'display the selected performance component

        For C = 0 To Piers.Count - 1
            If fc = "Bent" & CStr(C) Then
                Return Piers(C).drawPerformanceComponent(pic, g, component)
            End If
        Next
        Return 0
    End Function
    ''' <summary>
    ''' Only the bent whose "Bent" + index name equals fc is charted; with no match nothing happens.
    ''' </summary>
    Public Sub ChartTHperformance(ByVal chart As DataVisualization.Charting.Chart, ByVal fc As String, ByVal xQuantity As String, ByVal yQuantity As String, ByVal s As Integer, ByVal dof As Double)
        For C = 0 To Piers.Count - 1
            If fc = "Bent" & CStr(C) Then
                Piers(C).ChartTHperformance(chart, xQuantity, yQuantity, s, dof)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Series, labels and names are filled only by the bent named by fc.
    ''' </summary>
    Public Sub getChartSeries(ByVal chart As DataVisualization.Charting.Chart, ByVal fc As String, ByVal xQuantity As String, ByVal yQuantity As String, ByVal s As Integer, ByVal dof As Double, ByRef labels As List(Of Object), ByRef names As List(Of String))
        For C = 0 To Piers.Count - 1
            If fc = "Bent" & CStr(C) Then
                Piers(C).getChartSeries(chart, xQuantity, yQuantity, s, dof, labels, names)
            End If

        Next

    End Sub
    ''' <summary>
    ''' Each pier component is updated with the deck depth at the start of the span that follows it.
    ''' </summary>
    Public Sub update3Dgraphics(ByRef shapeid As Integer, ByRef noid As Integer)

        ' modify existing Shape33D elements
        For C = 0 To PierComponents.Count - 1
            Dim zz As Double = Deck.getSectionDepth(C + 1, 0)
            PierComponents(C).update3DGraphics(shapeid, noid, zz)
        Next
    End Sub
    ''' <summary>
    ''' Spans are drawn wire first, then surfaces; pier components use the depth of span C + 1.
    ''' Abutments are drawn only when there is at least one span, but And evaluates both operands,
    ''' so BooleanDraw is read even with no spans.
    ''' </summary>
    Public Sub RenderBridge(ByRef startPoint As point3d, ByRef shapeid As Integer, ByRef nodeid As Integer)
        'Deck Draw3d

        For C = 0 To Deck.spans.Count - 1
            If Deck.spans(C).BoleanDraw Then
                Dim dummy As GraphicsObjectInt = Deck.spans(C).drawSpan(OffsetX, OffsetY, OffsetZ)
                dummy.drawWire()
                dummy.drawGraphics()

            End If
        Next
        For C = 0 To PierComponents.Count - 1


            If PierComponents(C).BoleanDraw Then
                Dim zz As Double = Deck.getSectionDepth(C + 1, 0)
                PierComponents(C).draw(zz, startPoint, OffsetX, OffsetY, OffsetZ, shapeid, nodeid)
            End If
        Next



        If Deck.spans.Count > 0 And StartAbutment.BooleanDraw Then
            Dim zz As Double = Deck.getSectionDepth(0, 0)
            StartAbutment.Draw(zz, startPoint, OffsetX, OffsetY, OffsetZ)
        End If

        If Deck.spans.Count > 0 And EndAbutment.BooleanDraw Then
            Dim zz As Double = Deck.getSectionDepth(Deck.spans.Count - 1, 1)
            EndAbutment.Draw(zz, startPoint, OffsetX, OffsetY, OffsetZ)
        End If
    End Sub

    ''' <summary>
    ''' Unlike RenderBridge, this uses Piers rather than PierComponents and draws the surfaces
    ''' before the wire.
    ''' </summary>
    Public Sub RenderDeformedBridge(ByVal wireStyle, ByVal deformation) ' Draws each standard cube centered at its spatial point, of same volume (one m^3), aligned with global coordinate system.
        For C = 0 To Deck.spans.Count - 1
            If Deck.spans(C).BoleanDrawDeformed Then
                Dim dummy As GraphicsObjectLORNETIA = Deck.spans(C).drawDeformedSpan(deformation)
                dummy.drawGraphics()
                dummy.drawWire(wireStyle)
            End If
        Next
        For C = 0 To Piers.Count - 1
            If Piers(C).BoleanDraw Then
                Dim zz As Double = Deck.getSectionDepth(C + 1, 0)
                Piers(C).drawDeformed(zz, deformation, wireStyle)
            End If
        Next


        If Not IsNothing(StartAbutment) Then
            Dim zz As Double = Deck.getSectionDepth(0, 0)
            StartAbutment.Drawdeformed(zz, deformation, wireStyle)
        End If

        If Not IsNothing(EndAbutment) Then
            Dim zz As Double = Deck.getSectionDepth(Deck.spans.Count - 1, 1)
            ' The end abutment's dir is set to 90 before each deformed draw.
            EndAbutment.dir = 90
            EndAbutment.Drawdeformed(zz, deformation, wireStyle)
        End If
    End Sub
    ''' <summary>
    ''' component must be "Bent" followed by the index; only that bent's fragility chart is
    ''' produced.
    ''' </summary>
    Public Sub GetFragility(ByVal pic As Object, ByVal g As Object, ByVal component As Object, ByVal firstArg As Object, ByVal secondArg As Object)
        For C = 0 To Piers.Count - 1
            If component = "Bent" & CStr(C) Then
                Piers(C).GetFragilityChart(pic, g, firstArg, secondArg)
            End If
        Next

    End Sub
#End Region

#Region "XML"
    ''' <summary>
    ''' Writes one empty "hp" element with attribute k set to "0"; no model data is written.
    ''' </summary>
    Sub WriteXML(ByRef writer As Xml.XmlWriter)
        writer.WriteStartElement("hp")
        writer.WriteAttributeString("k", CStr(0))
        writer.WriteEndElement()
    End Sub
    Sub Load(ByVal reader)

    End Sub


#End Region
End Class
