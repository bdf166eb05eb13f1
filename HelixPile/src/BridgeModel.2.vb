''' <summary>
''' Holds one bridge model and moves it through setup, OpenSees Tcl export, result import and
''' drawing. The parts are a Deck, a list of Pier objects (pierComponents), two seat-type abutments,
''' a global offset (Xm, Ym, Zm) and a separate list of Bent objects (piers). Construction, Tcl
''' export, design and 3D rendering go through pierComponents, while modal, gravity, performance,
''' fragility and deformed-shape routines go through piers. Pier i is paired with deck spans i and
''' i+1, so every loop that asks for Deck.getSectionDepth(i + 1, 0) or Deck.spans(i + 1) depends on
''' the deck having one more span than there are piers. All Tcl output is written with PrintLine to
''' file number 1, which TclModelCreationNEW opens and closes, and the recorder, load and
''' performance writers expect to find already open.
''' </summary>
Friend Class BridgeModel


    Public wizardStep As Integer = 0
    ''' <summary>
    ''' Global offset that editCamera adds to deck coordinates and that the drawing routines pass on
    ''' to spans, piers and abutments; set only through modifyPosition.
    ''' </summary>
    Public Xm As Double
    Public Ym As Double
    Public Zm As Double

    ''' <summary>
    ''' Legacy Bent list indexed by pier number; clear leaves it untouched, and it is rebuilt only
    ''' by the addPiers overloads or replaced entry by entry through modifyPier.
    ''' </summary>
    Public piers As List(Of Bent) = New List(Of Bent)


    '' This part will be kept for Backcompatibility until we transfer all to pierComponents
    Friend PierComponentsTrue As List(Of piercomponent) = New List(Of piercomponent)()
    ''' <summary>
    ''' Pier i sits between spans i and i+1: its deck depth is read from getSectionDepth(i + 1, 0)
    ''' and its interfaces from spans(i).InterfaceEnd and spans(i + 1).InterfaceStart.
    ''' </summary>
    Friend pierComponents As List(Of Pier) = New List(Of Pier)
    Public Deck As Deck = New Deck

    Public abutmentA As SeatTypeAbutment = New SeatTypeAbutment(0)
    Public abutmentB As SeatTypeAbutment = New SeatTypeAbutment(1)
    Public isDefined As Boolean = False
    ''' <summary>
    ''' Modal periods filled by importPeriods, one value per line of the periods file, in file
    ''' order.
    ''' </summary>
    Public T As List(Of Double) = New List(Of Double)()

    ''' <summary>
    ''' Replaces the deck, pier list, abutments, flag and periods with fresh objects; the position,
    ''' wizardStep and the legacy piers list keep their values.
    ''' </summary>
    Public Sub clear()
        pierComponents = New List(Of Pier)
        Deck = New Deck

        abutmentA = New SeatTypeAbutment(0)
        abutmentB = New SeatTypeAbutment(1)
        isDefined = False
        T = New List(Of Double)()
    End Sub
    ''' <summary>
    ''' Builds a default two-pier model from stations 12.2 and 34.6 on a deck of length 48.8, with
    ''' each pier placed on two bents, each bent on its own pile-cap footing and each pier also on a
    ''' common footing. The deck has to exist before the piers, because getxyFromLi turns the
    ''' stations into plan points. DS.Supports(0) serves as the pile template, so DS must have at
    ''' least one support.
    ''' </summary>
    Public Sub createDefaultNEW(ByVal DS As SummaryTableBuilder.DesignSection)
        clear()
        Me.modifyPosition(0, 0, 0)
        Dim loc As New List(Of Double)()

        loc.Add(12.2)
        loc.Add(34.6)
        Dim A As Double = 1505000.0
        Dim L As Double = 48.8
        Dim curvature As Integer = 0
        Me.addDeckProperties(New XYdeckGeometry(A, L), New VerticalGeometry(curvature), loc, True)

        Dim vec As New List(Of pointLornetia)
        For i = 0 To loc.Count - 1
            vec.Add(Me.Deck.getxyFromLi(loc(i)))
        Next

        Me.addPierComponents(vec)
        ' Builds a new Deck instance from the same inputs; the zero section and continuity flags
        ' below are set on this new instance, so they have to follow this call.
        Me.addDeckProperties(New XYdeckGeometry(A, L), New VerticalGeometry(curvature), loc, True)
        ''create default deviding span
        Me.Deck.AddZeroSection()
        ' Every span end is made non-continuous, in line with deckIscontineous = False below; the
        ' export later passes spans(i).contineousEnd into InterfaceConstruction.
        For i = 0 To Me.Deck.spans.Count - 1
            Me.Deck.spans(i).contineousStart = False
            Me.Deck.spans(i).contineousEnd = False
        Next

        ' loc.Count equals pierComponents.Count here because addPierComponents created one pier
        ' per station.
        For i = 0 To loc.Count - 1
            Dim piercoords = Me.Deck.getxyFromLi(loc(i))
            Dim deckDepth As Double = Me.Deck.getSectionDepth(i + 1, 0)

            pierComponents(i).deckIscontineous = False
            pierComponents(i).MonolithicConnectionL = False
            pierComponents(i).MonolithicConnectionR = False
            ' The left, right and single pier-to-deck connections all get the same parameters, so
            ' the pier starts out symmetric whichever connection is used.
            pierComponents(i).pierDeckConnectionL = New ContineousPierToDeckConnection(0.1, 1, 1, 4, 0, 0)
            pierComponents(i).pierDeckConnectionR = New ContineousPierToDeckConnection(0.1, 1, 1, 4, 0, 0)
            pierComponents(i).pierDeckConnection = New ContineousPierToDeckConnection(0.1, 1, 1, 4, 0, 0)

            pierComponents(i).hascapbeam = True
            ' The node coordinates are relative to the pier here: the cap beam runs from −4 to +4
            ' on the third argument (the coordinate that createDefaultMultipleBeam fills with
            ' piercoords.y), so it is 8 long.
            pierComponents(i).capbeam = New CapBeam(New NodeLORNETIA(0, 0, -4, 0, 0, 0, 0, 0), New NodeLORNETIA(0, 0, 4, 0, 0, 0, 0, 0))

            pierComponents(i).capbeam.modifySection(2)
            pierComponents(i).Bents.Clear()
            ' Two bents per pier: I2 = 0 gives y = −3 and I2 = 1 gives y = +3, which puts them 6
            ' apart inside the 8-long cap beam.
            For I2 = 0 To 1
                Dim coords = New pointLornetia(0, 0, 0, 0)
                coords.y = coords.y - 3 + 6 * I2

                Dim bent = New Bent(coords, 4.6, I2)
                bent.modifySection(1)
                pierComponents(i).Bents.Add(bent)
                Dim pile = New Pile()
                ' Each bent gets its own Pile filled from the first support of the design section,
                ' and the pile settings below are applied to that Pile.
                DS.Supports(0).Copy(pile, True, True)
                pile.MyPile.Index = 0
                pile.MyPile.GeneralType = 0

                ' The first pile segment runs from 0 to 10 with step 10, which makes a single
                ' increment; Lfix 9 plus Lfree 1 adds up to that length of 10.
                pile.MyPile.Li(0).Li = 0
                pile.MyPile.Li(0).Lf = 10
                pile.MyPile.Li(0).dL = 10
                pile.MyPile.Li(0).NonHelicalIndex = 0

                pile.MyPile.Lfix = 9
                pile.MyPile.Lfree = 1
                ' The footing is appended first and then set through the last index: thickness 0.5
                ' and centre at the local origin.
                pierComponents(i).Bentfoundations.Add(DS.GenRectPileCapFixedDimensions(3, 3, 2.5, 2.5, pile.MyPile))

                pierComponents(i).Bentfoundations(pierComponents(i).Bentfoundations.Count - 1).T = 0.5
                pierComponents(i).Bentfoundations(pierComponents(i).Bentfoundations.Count - 1).xg = 0
                pierComponents(i).Bentfoundations(pierComponents(i).Bentfoundations.Count - 1).yg = 0
                pierComponents(i).Bentfoundations(pierComponents(i).Bentfoundations.Count - 1).zg = 0
            Next

            ' The common footing gets a separate Pile with the same settings as the per-bent piles
            ' and is stored apart from Bentfoundations.
            Dim pile2 = New Pile()
            DS.Supports(0).Copy(pile2, True, True)
            pile2.MyPile.Index = 0
            pile2.MyPile.GeneralType = 0

            pile2.MyPile.Li(0).Li = 0
            pile2.MyPile.Li(0).Lf = 10
            pile2.MyPile.Li(0).dL = 10
            pile2.MyPile.Li(0).NonHelicalIndex = 0

            pile2.MyPile.Lfix = 9
            pile2.MyPile.Lfree = 1
            pierComponents(i).commonfoundation = DS.GenRectPileCapFixedDimensions(3, 3, 2.5, 2.5, pile2.MyPile)
            pierComponents(i).commonfoundation.T = 0.5
        Next

        ' Abutment A sits at station 0 and B at the Lf of the last span. Each connection is built
        ' after modifyStartingPosition because it takes −position.rz, which the new position
        ' supplies.
        abutmentA.modifyStartingPosition(Me.Deck.getxyFromLi(0))
        abutmentA.AbutmentToDeckConnection = New AbutmentDeckConnection(1, 1, 1, 2, 0, -abutmentA.position.rz, False, 0, False, 0)
        abutmentB.modifyStartingPosition(Me.Deck.getxyFromLi(Me.Deck.spans(Me.Deck.spans.Count - 1).Lf))
        abutmentB.AbutmentToDeckConnection = New AbutmentDeckConnection(1, 1, 1, 2, 0, -abutmentB.position.rz, False, 0, False, 0)


    End Sub
    ''' <summary>
    ''' Same default layout as createDefaultNEW, but the cap beam, bents and footings are placed in
    ''' global coordinates taken from each pier's station. clear is not called first:
    ''' addPierComponents and addDeckProperties replace the piers and deck, while the abutments,
    ''' isDefined and T keep whatever they held.
    ''' </summary>
    Public Sub createDefaultMultipleBeam(ByVal DS As SummaryTableBuilder.DesignSection)
        modifyPosition(0, 0, 0)
        Dim loc As New List(Of Double)()

        loc.Add(12.2)
        loc.Add(34.6)

        Dim A As Double = 1505000.0
        Dim L As Double = 48.8
        Dim curvature As Integer = 0
        addDeckProperties(New XYdeckGeometry(A, L), New VerticalGeometry(curvature), loc, True)


        Dim vec As New List(Of pointLornetia)
        For i = 0 To loc.Count - 1
            vec.Add(Me.Deck.getxyFromLi(loc(i)))
        Next

        Me.addPierComponents(vec)
        Me.addDeckProperties(New XYdeckGeometry(A, L), New VerticalGeometry(curvature), loc, True)

        ''create default deviding span
        Me.Deck.AddZeroSection()
        For i = 0 To Me.Deck.spans.Count - 1
            Me.Deck.spans(i).contineousStart = False
            Me.Deck.spans(i).contineousEnd = False
        Next


        For i = 0 To loc.Count - 1
            Dim piercoords = Me.Deck.getxyFromLi(loc(i))
            Dim deckDepth As Double = Me.Deck.getSectionDepth(i + 1, 0)

            pierComponents(i).deckIscontineous = False
            pierComponents(i).MonolithicConnectionL = False
            pierComponents(i).MonolithicConnectionR = False
            pierComponents(i).pierDeckConnectionL = New ContineousPierToDeckConnection(0.1, 1, 1, 4, 0, 0)
            pierComponents(i).pierDeckConnectionR = New ContineousPierToDeckConnection(0.1, 1, 1, 4, 0, 0)

            pierComponents(i).hascapbeam = True
            ' The cap beam spans the pier's plan point ±4 in y at the pier's x and z, for example
            ' y from −4 to 4 when the pier lies at y = 0.
            pierComponents(i).capbeam = New CapBeam(New NodeLORNETIA(0, piercoords.x, piercoords.y - 4.0, piercoords.z, 0, 0, 0, 0), New NodeLORNETIA(0, piercoords.x, piercoords.y + 4.0, piercoords.z, 0, 0, 0, 0))
            pierComponents(i).capbeam.modifySection(1)

            pierComponents(i).Bents.Clear()
            For I2 = 0 To 1
                ' A fresh point is taken for each bent, so the −3/+3 shift applies to a new point
                ' each time; a pier at y = 2 gets bents at y = −1 and y = 5.
                Dim coords = Me.Deck.getxyFromLi(loc(i))
                coords.y = coords.y - 3 + 6 * I2

                Dim bent = New Bent(coords, 4.6, I2)
                bent.modifySection(1)
                pierComponents(i).Bents.Add(bent)
                Dim pile = New Pile()
                DS.Supports(0).Copy(pile, True, True)
                pile.MyPile.Index = 0
                pile.MyPile.GeneralType = 0
                ' A segment is appended before Li(0) is set, so Li(0) exists even when the
                ' template pile has no segments.
                pile.MyPile.Li.Add(New Lsection(0, 0))
                pile.MyPile.Li(0).Li = 0
                pile.MyPile.Li(0).Lf = 10
                pile.MyPile.Li(0).NonHelicalIndex = 0
                pile.MyPile.Lfix = 4
                pile.MyPile.Lfree = 1
                pierComponents(i).Bentfoundations.Add(DS.GenRectPileCapFixedDimensions(3, 3, 2.5, 2.5, pile.MyPile))
                pierComponents(i).Bentfoundations(pierComponents(i).Bentfoundations.Count - 1).T = 0.5
                pierComponents(i).Bentfoundations(pierComponents(i).Bentfoundations.Count - 1).xg = bent.startpoint.x

                pierComponents(i).Bentfoundations(pierComponents(i).Bentfoundations.Count - 1).yg = bent.startpoint.y

                ' The footing goes below the bent by 4.6 plus the deck depth at span i+1's start;
                ' with startpoint.z = 10 and deckDepth = 1.5 this gives zg = 10 − 4.6 − 1.5 = 3.9.
                pierComponents(i).Bentfoundations(pierComponents(i).Bentfoundations.Count - 1).zg = bent.startpoint.z - 4.6 - deckDepth


            Next


        Next

        abutmentA.modifyStartingPosition(Me.Deck.getxyFromLi(0))
        abutmentA.AbutmentToDeckConnection = New AbutmentDeckConnection(1, 1, 1, 2, 0, -abutmentA.position.rz, False, 0, False, 0)
        abutmentB.modifyStartingPosition(Me.Deck.getxyFromLi(Me.Deck.spans(Me.Deck.spans.Count - 1).Lf))
        abutmentB.AbutmentToDeckConnection = New AbutmentDeckConnection(1, 1, 1, 2, 0, -abutmentB.position.rz, False, 0, False, 0)

    End Sub
    Public Sub modifyPosition(ByVal xm As Double, ByVal ym As Double, ByVal zm As Double)
        Me.Xm = xm
        Me.Ym = ym
        Me.Zm = zm
    End Sub

    ''' <summary>
    ''' Rebuilds the legacy list with NumberOfPiers bents at the origin, with ids 0 to NumberOfPiers
    ''' − 1; zero or a negative number leaves the list empty.
    ''' </summary>
    Public Sub addPiers(ByVal NumberOfPiers As Integer)
        Me.piers.Clear()
        For i = 1 To NumberOfPiers
            Me.piers.Add(New Bent(New pointLornetia(0, 0, 0, 0), 0, i - 1))
        Next
    End Sub
    ''' <summary>
    ''' The number of bents follows locations.Count, and each bent is placed at its station on the
    ''' current deck, so the deck must be set first.
    ''' </summary>
    Public Sub addPiers(ByVal numberofPiers As Integer, ByVal locations As List(Of Double))
        Me.piers.Clear()
        For i = 0 To locations.Count - 1
            Me.piers.Add(New Bent(Me.Deck.getxyFromLi(locations(i)), 0, i))
        Next
    End Sub

    ''' <summary>
    ''' Replaces all piers with one new Pier per plan point, and each id equals its list index.
    ''' </summary>
    Public Sub addPierComponents(ByVal locations As List(Of pointLornetia))
        Me.pierComponents.Clear()
        For i = 0 To locations.Count - 1
            Me.pierComponents.Add(New Pier(locations(i), i))

        Next

    End Sub

    ''' <summary>
    ''' Brings the pier count to locations.Count. Surviving piers are moved to the new stations,
    ''' surplus ones are removed from the end, and missing ones are copied from the current last
    ''' pier. Example: 3 piers and 5 stations move piers 0–2, then add pier 3 as a copy of pier 2
    ''' and pier 4 as a copy of the new pier 3, each moved to its station and renumbered.
    ''' </summary>
    Public Sub adjustPiers(ByVal locations As List(Of Double))
        Dim oldPiersCount = pierComponents.Count
        If locations.Count = pierComponents.Count Then
            For i = 0 To pierComponents.Count - 1
                pierComponents(i).modifyStartingPosition(Me.Deck.getxyFromLi(locations(i)))
            Next
        ElseIf locations.Count < pierComponents.Count Then
            For i = 0 To locations.Count - 1
                pierComponents(i).modifyStartingPosition(Me.Deck.getxyFromLi(locations(i)))

            Next
            ' oldPiersCount was taken before the loop because each RemoveAt shrinks the list; the
            ' last pier is removed until the count matches.
            For i = 1 To oldPiersCount - locations.Count
                pierComponents.RemoveAt(pierComponents.Count - 1)
            Next
        ElseIf locations.Count > pierComponents.Count Then
            For i = 0 To pierComponents.Count - 1
                pierComponents(i).modifyStartingPosition(Me.Deck.getxyFromLi(locations(i)))
            Next

            ' The loop bounds are fixed on entry and every pass appends exactly one pier, so index
            ' i always points at the pier that was just added.
            For i = pierComponents.Count To locations.Count - 1
                If pierComponents.Count >= 1 Then
                    pierComponents.Add(pierComponents(pierComponents.Count - 1).copyMe)
                    pierComponents(i).modifyStartingPosition(Me.Deck.getxyFromLi(locations(i)))
                    pierComponents(i).id = i
                Else
                    Dim Bentest As New List(Of Bent)
                    Dim foundestest As New List(Of Footing)
                    Bentest.Add(New Bent(Me.Deck.getxyFromLi(locations(i)), 20, 0))
                    foundestest.Add(New Footing(False))
                    ' With no pier left to copy from, a plain Pier is created at the station with
                    ' id i.
                    pierComponents.Add(New Pier(Me.Deck.getxyFromLi(locations(i)), i))
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Replaces a legacy bent in place; an index past the end shows a critical message box and the
    ''' list is not changed.
    ''' </summary>
    Public Sub modifyPier(ByVal pier As Bent, ByVal i As Integer)
        If i < piers.Count Then
            piers(i) = pier

        Else
            MsgBox("no pier with the id: " & i, MsgBoxStyle.Critical)
        End If
    End Sub

    ''' <summary>
    ''' Replaces the whole Deck, so any span settings made on the previous deck are lost.
    ''' </summary>
    Public Sub addDeckProperties(ByVal DeckPlanGeometry As XYdeckGeometry, ByVal DeckVerticalGeometry As VerticalGeometry, ByVal spanLocs As List(Of Double), ByVal continueity As Boolean)
        Me.Deck = New Deck(DeckPlanGeometry, DeckVerticalGeometry, spanLocs)
    End Sub
    ''' <summary>
    ''' Changes the existing Deck in place, always passing True as the final argument of
    ''' modifyProperties.
    ''' </summary>
    Public Sub addDeckPropertiesAdjustExisting(ByVal decklength As Double, ByVal curvature As Double, ByVal elevation As Double, ByVal SpanLocs As List(Of Double), ByVal continueity As Boolean)

        Me.Deck.modifyProperties(decklength, curvature, elevation, SpanLocs, True)
    End Sub


    ''' <summary>
    ''' Same pattern as modifyPier, applied to deck spans.
    ''' </summary>
    Public Sub modifySpan(ByRef span As span, ByVal i As Integer)
        If i < Deck.spans.Count Then
            Deck.spans(i) = span
        Else
            MsgBox("no span with the id: " & i, MsgBoxStyle.Critical)
        End If
    End Sub

    ''' <summary>
    ''' Returns a new model, typed as Object, holding copies of the deck, the non-Nothing piers and
    ''' both abutments. The position, legacy piers, T, isDefined and wizardStep keep the defaults of
    ''' a new BridgeModel.
    ''' </summary>
    Public Function copyMe()

        Dim model = New BridgeModel()

        If Not IsNothing(Me.Deck) Then
            model.Deck = CType(Me.Deck.copyMe(), Deck)
        End If


        For i = 0 To pierComponents.Count - 1
            If Not IsNothing(pierComponents(i)) Then
                model.pierComponents.Add(pierComponents(i).copyMe())
            End If
        Next

        model.abutmentA = CType(Me.abutmentA.copyMe(), SeatTypeAbutment)
        model.abutmentB = CType(Me.abutmentB.copyMe(), SeatTypeAbutment)

        Return model
    End Function
    ''' <summary>
    ''' The deck is copied from modelFrom when modelFrom has one. Piers and
    ''' abutments are copied through copyMe, and pier entries that are Nothing are skipped.
    ''' </summary>
    Public Sub copyFromExisting(ByVal modelFrom As BridgeModel)
        'us it only for undoing
        If Not IsNothing(modelFrom.Deck) Then
            ' Unlike copyMe, this writes into the current instance, so other references to this
            ' model see the restored state.
            Me.Deck = CType(modelFrom.Deck.copyMe(), Deck)
        End If

        ' After clearing, the list holds only the source's non-Nothing piers in order, so a
        ' Nothing entry moves every later pier down one index.
        pierComponents.Clear()
        For i = 0 To modelFrom.pierComponents.Count - 1
            If Not IsNothing(modelFrom.pierComponents(i)) Then
                pierComponents.Add(modelFrom.pierComponents(i).copyMe())
            End If
        Next

        abutmentA = CType(modelFrom.abutmentA.copyMe(), SeatTypeAbutment)
        abutmentB = CType(modelFrom.abutmentB.copyMe(), SeatTypeAbutment)
    End Sub
    Public Sub ImposeInterfaceConstraints()
        Exit Sub
    End Sub

    Public Sub TclModelCreation(ByVal url As Object, Optional ByVal ModalProperties As Object = False)

        Exit Sub


    End Sub
    ''' <summary>
    ''' Writes BridgeModel.tcl under url in this order: the builder line, the deck, each pier with
    ''' its deck interface, the two ends, then the pier foundations. The same four counters are
    ''' handed to every export in turn and then to createFoundationFiles, which runs after the Tcl
    ''' file has been closed.
    ''' </summary>
    Public Sub TclModelCreationNEW(ByRef stg As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef DSindex As Integer, ByRef tempSoils As List(Of soil), ByVal url As String, Optional ByVal ModalProperties As Boolean = False)

        ' File number 1 is fixed; opening it while number 1 is already open raises an error, and
        ' the recorder and load writers in this class also print to number 1.
        FileSystem.FileOpen(1, url & "/BridgeModel.tcl", OpenMode.Output)
        Dim counter As Integer = 1
        Dim pdeltaCounter As Integer = 1
        Dim materialCounter As Integer = 1
        Dim sectionCounter As Integer = 1
        ' OpenSees basic model builder with 3 dimensions and 6 degrees of freedom per node.
        PrintLine(1, "model BasicBuilder -ndm 3 -ndf 6 ")
        Deck.Export(counter, pdeltaCounter, materialCounter, sectionCounter)
        Dim deckdepth As Double
        For i = 0 To pierComponents.Count - 1

            deckdepth = Deck.getSectionDepth(i + 1, 0)
            pierComponents(i).export(counter, pdeltaCounter, materialCounter, sectionCounter)
            ' Pier i needs spans i and i+1, so the deck must have at least pierComponents.Count +
            ' 1 spans or this line goes out of range.
            pierComponents(i).InterfaceConstruction(Deck.spans(i).InterfaceEnd(), Deck.spans(i + 1).InterfaceStart, Deck.spans(i).contineousEnd)
        Next
        If IsNothing(abutmentA) Then
            ' With no abutment, the first deck node is fixed only in its third degree of freedom
            ' (translation along z), and the other five stay free.
            PrintLine(1, "fix " & Deck.spans(0).Nodes(0).id & " 0 0 1 0 0 0")

        Else
            ' The same span interface is passed as both interface arguments of the abutment
            ' export.
            abutmentA.export(counter, pdeltaCounter, materialCounter, sectionCounter, Deck.spans(0).InterfaceStart(), Deck.spans(0).InterfaceStart())

        End If
        If IsNothing(abutmentB) Then
            PrintLine(1, "fix " & Deck.spans.Last.Nodes.Last.id & " 0 0 1 0 0 0")
        Else
            abutmentB.export(counter, pdeltaCounter, materialCounter, sectionCounter, Deck.spans(Deck.spans.Count - 1).InterfaceEnd(), Deck.spans(Deck.spans.Count - 1).InterfaceEnd())

        End If


        For i = 0 To pierComponents.Count - 1
            pierComponents(i).exportFoundation()
        Next
        FileSystem.FileClose(1)
        Dim geotechIndex As Integer = 0
        ' geotechIndex is created once and handed to every pier in turn, so all piers share one
        ' running index.
        For i = 0 To pierComponents.Count - 1 ' geotechnical files developed here !
            pierComponents(i).createFoundationFiles(geotechIndex, stg, DS, DSindex, tempSoils, counter, pdeltaCounter, materialCounter, sectionCounter)
        Next


        Exit Sub
    End Sub

    Public Sub TclModelCreationParallel(ByVal url As Object, ByVal AnalId As Object, Optional ByVal ModalProperties As Object = False)
        Exit Sub

    End Sub

    ''' <summary>
    ''' Prints to the open file 1 for the deck, each pier and both abutments, so both abutments must
    ''' be set.
    ''' </summary>
    Public Sub preTCLRecorders(ByVal analysisId As Object)
        PrintLine(1, "### Recorders ### ")

        Me.Deck.exportDisplacementRecorders(analysisId)
        For i = 0 To pierComponents.Count - 1
            pierComponents(i).exportDisplacementRecorders(analysisId)

        Next
        Me.abutmentA.exportDisplacementRecorders(analysisId)
        Me.abutmentB.exportDisplacementRecorders(analysisId)


        Exit Sub
    End Sub

    Public Sub TCLpostRecorders(ByVal analysisID)
        For i = 0 To pierComponents.Count - 1

            pierComponents(i).exportPostRecorders(analysisID)
        Next
    End Sub
    ''' <summary>
    ''' For each mode from 1 to numModes, the deck is written first and then every legacy bent.
    ''' </summary>
    Public Sub TCLmodalRecorders(ByVal numModes)
        PrintLine(1, "### Recorders ### ")


        For i = 1 To numModes
            Me.Deck.exportModalRecorders(i)
            For j = 0 To Me.piers.Count - 1
                Me.piers(j).exportModalRecorders(i)

            Next
        Next

        Exit Sub
    End Sub

    ''' <summary>
    ''' The deck receives the load q, while every legacy bent receives 0.
    ''' </summary>
    Public Sub TclGravityLoads(ByVal q)
        Me.Deck.exportGravityLoad(q)
        For i = 0 To Me.piers.Count - 1
            Me.piers(i).exportGravityLoad(0)

        Next
        Exit Sub
    End Sub
    ''' <summary>
    ''' The open, record and close writers below all work through the legacy bents and then the two
    ''' abutments, in that order, writing to file 1.
    ''' </summary>
    Public Sub exportPerformanceFileOpen(ByVal analysisID)
        PrintLine(1, "### Open files for recording ### ")
        For i = 0 To Me.piers.Count - 1
            Me.piers(i).exportPerformanceFileOpen(analysisID)

        Next
        Me.abutmentA.exportPerformanceFileOpen(analysisID)
        Me.abutmentB.exportPerformanceFileOpen(analysisID)


    End Sub
    Public Sub exportPerformanceRecorders(ByVal analysisID)
        For i = 0 To Me.piers.Count - 1
            Me.piers(i).exportPerformanceRecorders(analysisID)

        Next
        Me.abutmentA.exportPerformanceRecorders(analysisID)
        Me.abutmentB.exportPerformanceRecorders(analysisID)

    End Sub
    Public Sub exportPerformanceFileClose(ByVal analysisID)
        PrintLine(1, "### Close files for recording ### ")
        For i = 0 To Me.piers.Count - 1
            Me.piers(i).exportPerformanceFileClose(analysisID)
        Next
        Me.abutmentA.exportPerformanceFileclose(analysisID)
        Me.abutmentB.exportPerformanceFileclose(analysisID)


    End Sub

    ''' <summary>
    ''' The three fragility writers forward the analysis id to each legacy bent and do nothing else.
    ''' </summary>
    Public Sub exportFragilityFiles(ByVal analysisID)
        For i = 0 To Me.piers.Count - 1
            Me.piers(i).exportFragilityFiles(analysisID)
        Next
        Exit Sub
    End Sub
    Public Sub exportFragilityFilesOpen(ByVal analysisID)
        For i = 0 To Me.piers.Count - 1
            Me.piers(i).exportFragilityFilesOpen(analysisID)
        Next
        Exit Sub
    End Sub
    Public Sub exportFragility(ByVal analysisID)
        For i = 0 To Me.piers.Count - 1
            Me.piers(i).exportFragility(analysisID)
        Next
        Exit Sub
    End Sub
    ''' <summary>
    ''' Reads one time step of results back into the spans, the piers (which also receive stg) and
    ''' both abutments, from the same url and analysis id.
    ''' </summary>
    Public Sub import(ByRef url As String, ByRef analysisID As Integer, ByRef stg As Integer, ByRef timestep As Integer)

        For i = 0 To Me.Deck.spans.Count - 1
            Me.Deck.spans(i).ImportDisplacementRecorders(url, analysisID, timestep)
        Next
        For i = 0 To Me.pierComponents.Count - 1
            pierComponents(i).importDispStress(url, analysisID, stg, timestep)
        Next
        abutmentA.ImportDisplacementRecorders(url, analysisID, timestep)
        abutmentB.ImportDisplacementRecorders(url, analysisID, timestep)
    End Sub

    ''' <summary>
    ''' Reads AnalysisResults/Periods.txt, splits each line on spaces and tabs, drops empty pieces
    ''' and keeps the first token, so the line "0.512 1" adds 0.512 to T. The string becomes a
    ''' Double by implicit conversion, and a blank line leaves no words(0) and throws.
    ''' </summary>
    Public Sub importPeriods(ByVal url)
        Dim Path As String = url + "/AnalysisResults/Periods.txt"
        Dim file As New System.IO.StreamReader(Path)
        Dim line As String
        Me.T.Clear()
        Do While file.EndOfStream = False
            line = file.ReadLine()
            Dim words() As String = line.Split(New String() {" ", Chr(9)}, StringSplitOptions.RemoveEmptyEntries)
            Me.T.Add(words(0))
        Loop
        file.Close()
        Exit Sub
    End Sub

    Public Sub importModals(ByVal url, ByVal modeid)
        For i = 0 To Me.Deck.spans.Count - 1
            Me.Deck.spans(i).ImportModalRecorders(url, modeid)
        Next
        For i = 0 To piers.Count - 1
            Me.piers(i).ImportModalRecorders(url, modeid)
        Next
    End Sub
    Public Sub importPerformance(ByVal url, ByVal analysisID, ByVal timestep)
        For i = 0 To Me.piers.Count - 1
            Me.piers(i).ImportPerformanceRecorders(url, analysisID, timestep)
        Next

    End Sub
    ''' <summary>
    ''' Returns, typed as Object, a list with one location entry per legacy bent, in pier order.
    ''' </summary>
    Public Function GetPerformanceMonitoredLocations()
        Dim res As New List(Of PerformanceLocation)
        For i = 0 To Me.piers.Count - 1
            res.Add(Me.piers(i).GetPerformanceMonitoredLocations())
        Next
        Return res
    End Function

    Public Sub importFragilities(ByVal url, ByVal samplepoints, ByVal PgaData)
        For i = 0 To Me.piers.Count - 1
            Me.piers(i).importFragility(url, samplepoints, PgaData)
        Next
        Exit Sub
    End Sub
    ''' <summary>
    ''' Designs each pier in turn, passing the same design section and pile analyzer, and False as
    ''' the third argument every time.
    ''' </summary>
    Public Sub design(ByRef ds As SummaryTableBuilder.DesignSection, ByRef pileanalyzer As PileAnalysisModule4.PileAnalyzer)
        For i = 0 To pierComponents.Count - 1
            pierComponents(i).Design(ds, pileanalyzer, False)
        Next
    End Sub
    ''' <summary>
    ''' Aims at the deck midpoint plus the offset and sets the camera back by 30% of the midpoint's
    ''' largest absolute coordinate. Example: midpoint (24.4, 0, 5) with zero offset gives margin
    ''' 7.32, target (24.4, 0, 5) and camera (31.72, −7.32, 12.32). The margin ignores the offset,
    ''' so a midpoint at the origin puts the camera on the target.
    ''' </summary>
    Public Sub editCamera(ByRef camera As pointLornetia, ByRef target As pointLornetia)
        Dim xyzDeck = Me.Deck.getxyFromLi(Me.Deck.DeckPlanGeometry.decklength() / 2)
        target = New pointLornetia(xyzDeck.x + Me.Xm, xyzDeck.y + Me.Ym, xyzDeck.z + Me.Zm, 0)
        Dim margin = 0.3 * System.Math.Max(System.Math.Max(System.Math.Abs(xyzDeck.x), System.Math.Abs(xyzDeck.y)), System.Math.Abs(xyzDeck.z))
        camera = New pointLornetia(xyzDeck.x + Me.Xm + margin, Me.Ym + xyzDeck.y - margin, Me.Zm + xyzDeck.z + margin, 0)

    End Sub

    ''' <summary>
    ''' The component text must match "pier " plus the index exactly; the first match returns that
    ''' bent's result, and no match returns 0.
    ''' </summary>
    Public Function drawPerformanceComponent(ByRef illustration As PictureBox, ByRef graphics As Graphics, ByVal performancecomponent As String, ByVal PerformanceLocation As String)
        For i = 0 To Me.piers.Count - 1
            If performancecomponent = "pier " & i Then
                Return Me.piers(i).drawPerformanceComponent(illustration, graphics, PerformanceLocation)
            End If
        Next
        Return 0
    End Function
    ''' <summary>
    ''' Uses the same "pier i" matching as drawPerformanceComponent, but without returning early, so
    ''' every matching index draws.
    ''' </summary>
    Public Sub ChartTHperformance(ByVal Chart2 As DataVisualization.Charting.Chart, ByVal performancecomponent As String, ByVal PerformanceLocation As String, ByVal analysisurl As String, ByVal analysisid As Integer, ByVal dt As Double)
        For i = 0 To Me.piers.Count - 1
            If performancecomponent = "pier " & i Then
                Me.piers(i).ChartTHperformance(Chart2, PerformanceLocation, analysisurl, analysisid, dt)
            End If
        Next
    End Sub
    Public Sub getChartSeries(ByVal Chart2 As DataVisualization.Charting.Chart, ByVal performancecomponent As String, ByVal PerformanceLocation As String, ByVal analysisurl As String, ByVal analysisid As Integer, ByVal dt As Double, ByRef Vlist As List(Of Object), ByRef namelist As List(Of String))
        For i = 0 To Me.piers.Count - 1
            If performancecomponent = "pier " & i Then
                Me.piers(i).getChartSeries(Chart2, PerformanceLocation, analysisurl, analysisid, dt, Vlist, namelist)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each pier receives the depth at the start of span i+1, the same pairing the export uses.
    ''' </summary>
    Public Sub update3Dgraphics(ByRef currentDS As Integer, ByRef currentstg As Integer)
        For i = 0 To Me.pierComponents.Count - 1
            Dim depth As Double = Me.Deck.getSectionDepth(i + 1, 0)
            Me.pierComponents(i).update3DGraphics(currentDS, currentstg, depth)
        Next
    End Sub
    ''' <summary>
    ''' Draws visible spans shifted by the model offset, drawing the wire before the shaded
    ''' graphics, then visible piers with their deck depth, then the abutments. The abutments are
    ''' drawn only when the deck has at least one span: A uses span 0 with 0, and B uses the last
    ''' span with 1. And does not short-circuit, so BooleanDraw is called even when there are no
    ''' spans.
    ''' </summary>
    Public Sub RenderBridge(ByRef camera As point3d, ByRef currentDS As Integer, ByRef currentstg As Integer)
        ''draw Deck
        Dim depth As Double
        For i = 0 To Me.Deck.spans.Count - 1
            If Me.Deck.spans(i).BoleanDraw() Then

                Dim gr As GraphicsObjectInt
                gr = Me.Deck.spans(i).drawSpan(Me.Xm, Me.Ym, Me.Zm)
                gr.drawWire()
                gr.drawGraphics()
            End If

        Next
        For i = 0 To Me.pierComponents.Count - 1
            If Me.pierComponents(i).BoleanDraw Then
                depth = Me.Deck.getSectionDepth(i + 1, 0)
                Me.pierComponents(i).draw(depth, camera, Me.Xm, Me.Ym, Me.Zm, currentDS, currentstg)
            End If
        Next
        If Me.Deck.spans.Count > 0 And Me.abutmentA.BooleanDraw() Then
            depth = Me.Deck.getSectionDepth(0, 0)
            Me.abutmentA.Draw(depth, camera, Me.Xm, Me.Ym, Me.Zm)
        End If
        If Me.Deck.spans.Count > 0 And Me.abutmentB.BooleanDraw() Then
            depth = Me.Deck.getSectionDepth(Me.Deck.spans.Count - 1, 1)
            Me.abutmentB.Draw(depth, camera, Me.Xm, Me.Ym, Me.Zm)
        End If


    End Sub

    ''' <summary>
    ''' Deformed drawing goes through the legacy bents rather than pierComponents, and for spans it
    ''' draws the graphics before the wire.
    ''' </summary>
    Public Sub RenderDeformedBridge(ByVal camera, ByVal scale)
        ''draw Deck
        Dim depth As Double

        For i = 0 To Me.Deck.spans.Count - 1
            If Me.Deck.spans(i).BoleanDrawDeformed Then
                Dim gr As GraphicsObjectLORNETIA
                gr = Me.Deck.spans(i).drawDeformedSpan(scale)
                gr.drawGraphics()
                gr.drawWire(camera)

            End If
        Next


        For i = 0 To Me.piers.Count - 1
            If piers(i).BoleanDraw Then

                depth = Me.Deck.getSectionDepth(i + 1, 0)
                Me.piers(i).drawDeformed(depth, scale, camera)
            End If
        Next


        If Not IsNothing(Me.abutmentA) Then
            depth = Me.Deck.getSectionDepth(0, 0)
            Me.abutmentA.Drawdeformed(depth, scale, camera)

        End If
        If Not IsNothing(Me.abutmentB) Then
            depth = Me.Deck.getSectionDepth(Me.Deck.spans.Count - 1, 1)

            ' abutmentB.dir is set to −1 before every deformed draw of the far abutment.
            Me.abutmentB.dir = -1
            Me.abutmentB.Drawdeformed(depth, scale, camera)

        End If


    End Sub

    ''' <summary>
    ''' Forwards to the legacy bent whose "pier i" text matches performancecomponent.
    ''' </summary>
    Public Sub GetFragility(ByVal chart1, ByVal chart2, ByVal performancecomponent, ByVal PerformanceLocation, ByVal limitstate)

        For i = 0 To Me.piers.Count - 1
            If performancecomponent = "pier " & i Then
                Me.piers(i).GetFragilityChart(chart1, chart2, PerformanceLocation, limitstate)
            End If
        Next

        Exit Sub
    End Sub
    ''' <summary>
    ''' Writes a BridgeModel element whose only content is the ID attribute 0; the integer reaches
    ''' WriteAttributeString through implicit string conversion.
    ''' </summary>
    Public Sub WriteXML(ByRef w As System.Xml.XmlWriter)
        w.WriteStartElement("BridgeModel")
        w.WriteAttributeString("ID", 0)
        For i = 0 To Me.pierComponents.Count - 1
        Next

        w.WriteEndElement()
        Exit Sub
    End Sub
    Public Sub Load(ByVal url)
        Exit Sub
    End Sub

End Class
