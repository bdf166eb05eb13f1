' Models one bridge pier as a set of bents, optional cap beam, per-bent pile-cap footings and
' pier-to-deck bearing connections, and drives each of these parts through setup, copying, model
' export, result import, design and 3D drawing. Most methods loop over Bents and Bentfoundations
' in parallel and then branch on the same deck-continuity and monolithic flags to pick which
' connection objects take part. Model text goes out through PrintLine on file number 1. The order
' of export is bents, then connections, then cap beam, so any shared node and element counters are
' consumed in that order.
Imports HelixPile.BRAISnodeFunctions

''' <summary>
''' The connection flags form one decision tree used throughout: deckIscontineous picks either the
''' single pierDeckConnection or the Left/Right pair, and within that choice a True monolithic flag
''' means rigid links to the deck while False means the matching connection object is exported,
''' recorded, drawn and added to the cap-beam nodes.
''' </summary>
Friend Class Pier

    ''' <summary>
    ''' Unique pier ID 
    ''' </summary>
    Public id As Integer


    ''' <summary>
    ''' Unique pier ID name
    ''' </summary>
    Public name As String

    ''' <summary>
    ''' reference point for pier startpoint
    ''' </summary>
    Public startpoint As pointLornetia

    'is pier aligned with deck
    Public alignedWithDeck As Boolean = True

    'different angle alingned with deck
    Public DifferentAngle As Double

    ''' <summary>
    ''' list of bents
    ''' </summary>
    Public Bents As New List(Of Bent)

    ''' <summary>
    ''' for the calculation of the starting position of the piles
    ''' </summary>
    Public isfixed As Boolean

    ' has commom foundation on bents
    Public hasCommonFoundation As Boolean = False

    ''' <summary>
    ''' commom footing of the pier
    ''' </summary>
    Public commonfoundation As New FootingModule.Footing(False)

    ''' <summary>
    ''' This is inly in the case there is no commom foundation
    ''' for the time being consider one pilegroup common for both foundation
    ''' </summary>
    Public Bentfoundations As New List(Of FootingModule.Footing)



    ''' <summary>
    ''' does pier have a capbeam?
    ''' </summary>
    Public hascapbeam As Boolean = False


    ''' <summary>
    ''' capbeam of the pier
    ''' </summary>

    Public capbeam As CapBeam

    ''' <summary>
    ''' in case each bent has a monolithic connection with deck
    ''' </summary>
    Public MonolithicConnection As Boolean = True

    ''' <summary>
    ''' each bent has a different connection with deck
    ''' </summary>
    Public pierDeckConnection As ContineousPierToDeckConnection

    'when not monolithic connection defines the restraints of the bearings
    'deck is constripous
    Public deckIscontineous As Boolean = True

    'Left bearing not monolithic
    Public MonolithicConnectionL As Boolean = True

    'Left Bearing connection
    Public pierDeckConnectionL As ContineousPierToDeckConnection
    'Right Bearing is not monolithic
    Public MonolithicConnectionR As Boolean = True
    'Right Bearing is not monolithic
    Public pierDeckConnectionR As ContineousPierToDeckConnection

    ''' <summary>
    ''' default plastic profile of the pier
    ''' </summary>
    Public Sub New(name As String)
        ' Builds a default two-bent pier. It reads a template pile from the project's first design
        ' section, so DesignSections(0) with at least one entry in Anchors3 must exist before this
        ' runs. The bearings are set to the split, non-monolithic case, overriding the field
        ' defaults.
        Me.name = name
        startpoint = New pointLornetia(0, 0, 0, 0)

        id = 0



        deckIscontineous = False
        MonolithicConnectionL = False
        MonolithicConnectionR = False
        ' All three connection objects are created, whichever flags are later switched on, so copy
        ' and export code can reach any of them.
        pierDeckConnectionL = New ContineousPierToDeckConnection(0.1, 1, 1, 4, 0, 0)
        pierDeckConnectionR = New ContineousPierToDeckConnection(0.1, 1, 1, 4, 0, 0)
        pierDeckConnection = New ContineousPierToDeckConnection(0.1, 1, 1, 4, 0, 0)
        hascapbeam = False
        ' Nodes take id first and then x, y, z (as in getadditionalnodescap), so the cap beam runs
        ' from y = -4 to y = 4 and spans both default bents at y = -3 and y = 3; it stays unused
        ' while hascapbeam is False.
        capbeam = New CapBeam(New NodeLORNETIA(0, 0, -4, 0, 0, 0, 0, 0), New NodeLORNETIA(0, 0, 4, 0, 0, 0, 0, 0))
        capbeam.modifySection(0)

        Bents.Clear()
        For i As Integer = 0 To 1
            Dim pointstartbent As New pointLornetia(0, 0, 0, 0)
            ' Places bent i at y = -3 + 6i: bent 0 at y = -3 and bent 1 at y = 3, each 4.6 long.
            pointstartbent.y = pointstartbent.y - 3 + 6 * i
            Dim mybent As New Bent(pointstartbent, 4.6, i)
            mybent.modifySection(0)
            Bents.Add(mybent)

            ' Each bent gets its own footing, so Bentfoundations(k) stays paired with Bents(k);
            ' later code indexes both lists with the same k.
            Dim copypile As New MOD_PileClass.Pile
            MOD_3D_Project.Project3D.DesignSections(0).Anchors3(0).copy(copypile, True, True)
            copypile.MyPile.Index = 0
            copypile.MyPile.GeneralType = MOD_PileStructure.GeneralTypeEnum.FreeHead
            ' One pile segment from 0 to 10 with a step of 10, and Lfix 9 plus Lfree 1 also totals
            ' 10.
            copypile.MyPile.Li(0).Li = 0
            copypile.MyPile.Li(0).Lf = 10
            copypile.MyPile.Li(0).dL = 10
            copypile.MyPile.Li(0).NonHelicalIndex = 0
            copypile.MyPile.Lfix = 9
            copypile.MyPile.Lfree = 1
            Bentfoundations.Add(MOD_3D_Project.DesignSections(0).GenRectPileCapFixedDimensions(3, 3, 2.5, 2.5, copypile.MyPile))
            ' Width, Depth and Length2 are zeroed here because this class later reuses them to
            ' hold the footing's global x, y and top elevation under its bent.
            Bentfoundations(Bentfoundations.Count - 1).Thickness = 0.5
            Bentfoundations(Bentfoundations.Count - 1).Width = 0
            Bentfoundations(Bentfoundations.Count - 1).Depth = 0
            Bentfoundations(Bentfoundations.Count - 1).Length2 = 0
        Next

        ' The common footing is built from a fresh copy of the same template pile, so it shares no
        ' pile object with the bent footings.
        Dim copyCommonpile As New MOD_PileClass.Pile
        MOD_3D_Project.DesignSections(0).Anchors3(0).copy(copyCommonpile, True, True)
        copyCommonpile.MyPile.Index = 0
        copyCommonpile.MyPile.GeneralType = MOD_PileStructure.GeneralTypeEnum.FreeHead
        copyCommonpile.MyPile.Li(0).Li = 0
        copyCommonpile.MyPile.Li(0).Lf = 10
        copyCommonpile.MyPile.Li(0).dL = 10
        copyCommonpile.MyPile.Li(0).NonHelicalIndex = 0
        copyCommonpile.MyPile.Lfix = 9
        copyCommonpile.MyPile.Lfree = 1
        commonfoundation = MOD_3D_Project.DesignSections(0).GenRectPileCapFixedDimensions(3, 3, 2.5, 2.5, copyCommonpile.MyPile)
        commonfoundation.Thickness = 0.5

    End Sub

    ''' <summary>
    '''  pier profile default values
    ''' </summary>
    Public Sub New(ByVal startingpoint As pointLornetia, ByVal id As Integer)
        ' Sets only the start point and id. Bents and Bentfoundations start empty, capbeam and the
        ' connection objects stay Nothing, and commonfoundation comes from the field initializer;
        ' copyMe relies on this and fills the rest itself.
        startpoint = startingpoint
        Me.id = id
    End Sub
    ''' <summary>
    ''' PIER from existing profile
    ''' </summary>
    Public Sub New(ByVal startingpoint As pointLornetia, ByRef bentList As List(Of Bent), ByVal id As Integer)

        ' Each bent is copied with copyMe, so later edits to the caller's list do not reach this
        ' pier. No cap beam or footings are created here.
        startpoint = startingpoint
        Me.id = id
        Bents.Clear()
        For k = 0 To bentList.Count - 1
            Bents.Add(DirectCast(bentList(k).copyMe(), Bent))
        Next

        ' Safe without a cap beam, because generateDrawPoints touches capbeam only when hascapbeam
        ' is True, and that flag is False at this point.
        generateDrawPoints()
    End Sub
    ''' <summary>
    ''' Copies the position and all three rotations into the existing startpoint field by field,
    ''' then regenerates draw points so the bents and cap beam follow the new position.
    ''' </summary>
    Public Sub modifyStartingPosition(ByRef startingposition As pointLornetia)
        startpoint.x = startingposition.x
        startpoint.y = startingposition.y
        startpoint.z = startingposition.z
        startpoint.RotationX = startingposition.RotationX
        startpoint.RotationY = startingposition.RotationY
        startpoint.RotationZ = startingposition.RotationZ
        generateDrawPoints()
    End Sub


    Sub modifybentProperties(ByVal bentid As Integer, ByVal SectionEvolution As PierSectionEvolution, ByVal pierlength As Double)
        ' bentid is a zero-based index into Bents. An index outside the list makes the List
        ' indexer throw ArgumentOutOfRangeException.
        Bents(bentid).modifyPierProperties(SectionEvolution, pierlength)
    End Sub
    Sub modifySection(ByVal bentid As Integer, ByVal section As Integer)
        Bents(bentid).modifySection(section)
    End Sub

    ''' <summary>
    ''' Returns a deep copy. Bents, footings, the cap beam and the connections are each duplicated
    ''' through their own copy routines, so the returned pier can be edited without touching this
    ''' one.
    ''' </summary>
    Function copyMe() As Pier
        Dim DummyPier As New Pier(New pointLornetia(startpoint.x, startpoint.y, startpoint.z, 0), Me.id)
        DummyPier.name = name
        DummyPier.id = id
        DummyPier.isfixed = isfixed

        DummyPier.hasCommonFoundation = hasCommonFoundation
        DummyPier.hascapbeam = hascapbeam
        DummyPier.deckIscontineous = deckIscontineous
        DummyPier.MonolithicConnection = MonolithicConnection
        DummyPier.MonolithicConnectionL = MonolithicConnectionL
        DummyPier.MonolithicConnectionR = MonolithicConnectionR


        For i = 0 To Bents.Count - 1
            DummyPier.Bents.Add(DirectCast(Bents(i).copyMe(), Bent))
        Next
        ' Copies into the footing the new pier built from its field initializer, rather than
        ' handing over this pier's footing object.
        commonfoundation.Copy(DummyPier.commonfoundation, True, True)

        For index As Integer = 0 To Bentfoundations.Count - 1
            Dim footing As New FootingModule.Footing(True)
            Bentfoundations(index).Copy(footing, True, True)
            DummyPier.Bentfoundations.Add(footing)
        Next

        ' Nothing members stay Nothing on the copy, because the second constructor never creates
        ' them.
        If Not IsNothing(capbeam) Then DummyPier.capbeam = DirectCast(capbeam.copyMe, CapBeam)
        If Not IsNothing(pierDeckConnection) Then DummyPier.pierDeckConnection = DirectCast(pierDeckConnection.copyMe, ContineousPierToDeckConnection)
        If Not IsNothing(pierDeckConnectionL) Then DummyPier.pierDeckConnectionL = DirectCast(pierDeckConnectionL.copyMe, ContineousPierToDeckConnection)
        If Not IsNothing(pierDeckConnectionR) Then DummyPier.pierDeckConnectionR = DirectCast(pierDeckConnectionR.copyMe, ContineousPierToDeckConnection)


        Return DummyPier
    End Function

    ''' <summary>
    ''' Overwrites this pier with deep copies of another pier's parts. The position is copied per
    ''' coordinate into the existing startpoint. name, isfixed, alignedWithDeck and DifferentAngle
    ''' are not changed here.
    ''' </summary>
    Sub copyFromExisting(ByVal pier As Pier)

        id = pier.id
        startpoint.x = pier.startpoint.x
        startpoint.y = pier.startpoint.y
        startpoint.z = pier.startpoint.z
        startpoint.RotationX = pier.startpoint.RotationX
        startpoint.RotationY = pier.startpoint.RotationY
        startpoint.RotationZ = pier.startpoint.RotationZ
        hasCommonFoundation = pier.hasCommonFoundation
        hascapbeam = pier.hascapbeam
        deckIscontineous = pier.deckIscontineous
        MonolithicConnection = pier.MonolithicConnection
        MonolithicConnectionL = pier.MonolithicConnectionL
        MonolithicConnectionR = pier.MonolithicConnectionR


        ' Clearing first makes the bent and footing lists match the source's counts, which keeps
        ' Bents and Bentfoundations paired by index.
        Bents.Clear()
        For k = 0 To pier.Bents.Count - 1
            Bents.Add(DirectCast(pier.Bents(k).copyMe(), Bent))
        Next
        If Not IsNothing(pier.commonfoundation) Then
            pier.commonfoundation.Copy(commonfoundation, True, True)
        End If

        Bentfoundations.Clear()
        For index As Integer = 0 To pier.Bentfoundations.Count - 1
            Dim footing As New FootingModule.Footing(True)
            pier.Bentfoundations(index).Copy(footing, True, True)
            Bentfoundations.Add(footing)
        Next

        ' When the source member is Nothing, the current cap beam or connection is kept rather
        ' than cleared.
        If Not IsNothing(pier.capbeam) Then capbeam = DirectCast(pier.capbeam.copyMe, CapBeam)
        If Not IsNothing(pier.pierDeckConnection) Then pierDeckConnection = DirectCast(pier.pierDeckConnection.copyMe, ContineousPierToDeckConnection)
        If Not IsNothing(pier.pierDeckConnectionL) Then pierDeckConnectionL = DirectCast(pier.pierDeckConnectionL.copyMe, ContineousPierToDeckConnection)
        If Not IsNothing(pier.pierDeckConnectionR) Then pierDeckConnectionR = DirectCast(pier.pierDeckConnectionR.copyMe, ContineousPierToDeckConnection)

    End Sub

    ''' <summary>
    ''' Delegates to each bent and, only when hascapbeam is set, to the cap beam; call it after any
    ''' change to startpoint or bent geometry.
    ''' </summary>
    Public Sub generateDrawPoints()
        For k = 0 To Bents.Count - 1
            Bents(k).generateDrawPoints()
        Next

        If hascapbeam Then
            capbeam.generateDrawPoints()
        End If
    End Sub

    ''' <summary>
    ''' Writes the pier-to-deck links. When the deck is continuous, a monolithic pier links every
    ''' interface node rigidly to both deck sides, and a non-monolithic one uses the single
    ''' connection toward DeckInterfaceStart only. When the deck is split, the Left side joins
    ''' DeckInterfaceEnd and the Right side joins DeckInterfaceStart. Only element 0 of each deck
    ''' list is used, so each list needs at least one node.
    ''' </summary>
    Sub InterfaceConstruction(ByRef DeckInterfaceEnd As List(Of NodeLORNETIA), ByRef DeckInterfaceStart As List(Of NodeLORNETIA), ByRef DeckContineuity As Boolean)
        ' With a cap beam the deck attaches to the cap beam's interface nodes; without one, to the
        ' top node (Nodes(0)) of each bent.
        Dim InterfaceNodes As List(Of NodeLORNETIA) = GetInterfaceNodes()

        PrintLine(1, "###### Pier " & id & "  connections between pier-deck########")

        If deckIscontineous Then

            If MonolithicConnection Then

                For k = 0 To InterfaceNodes.Count - 1
                    PrintLine(1, " rigidLink beam " & InterfaceNodes(k).id & "  " & DeckInterfaceStart(0).id)
                    PrintLine(1, " rigidLink beam " & InterfaceNodes(k).id & "  " & DeckInterfaceEnd(0).id)
                Next

            Else
                pierDeckConnection.InterfacePierStick(InterfaceNodes, DeckInterfaceStart)
            End If

        Else

            If MonolithicConnectionL Then
                For k = 0 To InterfaceNodes.Count - 1
                    PrintLine(1, " rigidLink beam " & InterfaceNodes(k).id & "  " & DeckInterfaceEnd(0).id)
                Next
            Else
                pierDeckConnectionL.InterfacePierStick(InterfaceNodes, DeckInterfaceEnd)
            End If

            If MonolithicConnectionR Then
                For k = 0 To InterfaceNodes.Count - 1
                    PrintLine(1, " rigidLink beam " & InterfaceNodes(k).id & "  " & DeckInterfaceStart(0).id)
                Next

            Else
                pierDeckConnectionR.InterfacePierStick(InterfaceNodes, DeckInterfaceStart)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Has no declared return type, so it returns Object; callers assign it to a List(Of
    ''' NodeLORNETIA) through late binding. Nodes(0) is taken as the top of each bent, while
    ''' createFoundationFiles takes the last node as the base.
    ''' </summary>
    Public Function GetInterfaceNodes()
        If hascapbeam Then
            Return capbeam.InterfaceNodes
        Else
            Dim temp As New List(Of NodeLORNETIA)
            For k = 0 To Bents.Count - 1
                temp.Add(Bents(k).Nodes(0))
            Next
            Return temp
        End If
    End Function

    ''' <summary>
    ''' The four id counters are passed ByRef to every sub-export so that numbering advanced by one
    ''' part continues into the next. Bents are written first, then any non-monolithic connections,
    ''' then the cap beam, and the ids come out in that order.
    ''' </summary>
    Public Sub export(ByRef nodeid As Integer, ByRef elementid As Integer, ByRef sectionid As Integer, ByRef materialid As Integer)
        PrintLine(1, " ")
        PrintLine(1, "########Pier " & (id + 1) & ": bents ########")
        For k = 0 To Bents.Count - 1
            Bents(k).export(startpoint.x, startpoint.y, startpoint.z, nodeid, elementid, sectionid, materialid)
        Next

        If deckIscontineous Then
            If MonolithicConnection = False Then
                PrintLine(1, "########Pier " & (id + 1) & ":pier to deck connection ########")
                pierDeckConnection.Export(startpoint.x, startpoint.y, startpoint.z, nodeid, elementid, materialid, sectionid)
            End If
        Else
            If MonolithicConnectionR = False Then
                PrintLine(1, "########Pier " & (id + 1) & ":pier to deck connection Left ########")
                pierDeckConnectionR.Export(startpoint.x, startpoint.y, startpoint.z, nodeid, elementid, materialid, sectionid)
            End If

            If MonolithicConnectionL = False Then
                PrintLine(1, "########Pier " & (id + 1) & ":pier to deck connection Right ########")
                pierDeckConnectionL.Export(startpoint.x, startpoint.y, startpoint.z, nodeid, elementid, materialid, sectionid)
            End If
        End If

        ' The cap beam is exported after the bents so that exportCapbeamBentConnection can find
        ' bent top nodes that already have ids.
        If hascapbeam Then
            Dim additionalnodes As New List(Of NodeLORNETIA)
            ' Gives the cap beam the bent top positions plus the bottom nodes of active
            ' connections, so those points can be matched to cap-beam nodes.
            getadditionalnodescap(additionalnodes)
            PrintLine(1, "########Pier " & (id + 1) & ": capbeam ########")
            capbeam.export(startpoint.x, startpoint.y, startpoint.z, nodeid, elementid, sectionid, materialid, additionalnodes)

            PrintLine(1, "########Pier " & (id + 1) & ":bent to cap connection  ########")
            exportCapbeamBentConnection()
        End If

    End Sub

    ''' <summary>
    ''' Only runs when the bents have separate footings. Each footing gets the next foundation id
    ''' (the counter is incremented before use, so starting from 0 the first is 1) and is attached
    ''' at its bent's last node, taken as the base.
    ''' </summary>
    Public Sub createFoundationFiles(ByRef foundationid As Integer, ByRef stg As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef DSindex As Integer, ByRef tempSoils As List(Of EarthPressure.SoilLayer2),
                                     ByRef NodeIndex As Integer, ByRef ElementIndex As Integer, ByRef sectionIndex As Integer, ByRef materialIndex As Integer)

        If hasCommonFoundation = False Then
            Dim pileanalysechecker As New PileAnalysisModule4.PileAnalyzer

            For k = 0 To Bents.Count - 1
                ' For pier id 0 and bent index 0 this gives "pier1bent1foundation".
                ' exportFoundation and exportPostRecorders rebuild the same name, so all three
                ' must stay in step.
                Dim LoadName As String = "pier" & (id + 1) & "bent" & (k + 1) & "foundation"
                foundationid += 1

                Bentfoundations(k).id = foundationid

                Bentfoundations(k).Width = startpoint.x + Bents(k).startpoint.x
                Bentfoundations(k).Depth = startpoint.y + Bents(k).startpoint.y
                ' Top of footing = pier z + bent z - bent length; with both z at 0 and length 4.6
                ' this is -4.6. update3DGraphics additionally subtracts the connection height.
                Bentfoundations(k).Length2 = startpoint.z + Bents(k).startpoint.z - Bents(k).Length

                pileanalysechecker.CreateModelLORNETIA(LoadName, stg, Bents(k).Nodes.Item(Bents(k).Nodes.Count - 1), Bentfoundations(k), DS, DSindex, tempSoils,
                                  False, Bentfoundations(k).id, NodeIndex, ElementIndex, sectionIndex, materialIndex, MOD_3D_Project.Project3D)

            Next
        End If


    End Sub

    ''' <summary>
    ''' Appends nodes only, never clears, so the caller should pass an empty list. All new nodes are
    ''' created with id 0 and absolute coordinates: pier start plus bent start for each bent top,
    ''' and the connection bottom nodes as stored.
    ''' </summary>
    Sub getadditionalnodescap(ByRef additionalnodes As List(Of NodeLORNETIA))

        For k = 0 To Bents.Count - 1
            additionalnodes.Add(New NodeLORNETIA(0, startpoint.x + Bents(k).startpoint.x,
                                              startpoint.y + Bents(k).startpoint.y,
                                              startpoint.z + Bents(k).startpoint.z,
                                              0, 0, 0, 0))

        Next

        If deckIscontineous Then
            If MonolithicConnection = False Then
                For k = 0 To pierDeckConnection.BottomNodes.Count - 1
                    additionalnodes.Add(New NodeLORNETIA(0, pierDeckConnection.BottomNodes(k).x, pierDeckConnection.BottomNodes(k).y, pierDeckConnection.BottomNodes(k).z, 0, 0, 0, 0))
                Next
            End If
        Else

            If MonolithicConnectionL = False Then
                For k = 0 To pierDeckConnectionL.BottomNodes.Count - 1
                    additionalnodes.Add(New NodeLORNETIA(0, pierDeckConnectionL.BottomNodes(k).x, pierDeckConnectionL.BottomNodes(k).y, pierDeckConnectionL.BottomNodes(k).z, 0, 0, 0, 0))
                Next
            End If
            If MonolithicConnectionR = False Then
                For k = 0 To pierDeckConnectionR.BottomNodes.Count - 1
                    additionalnodes.Add(New NodeLORNETIA(0, pierDeckConnectionR.BottomNodes(k).x, pierDeckConnectionR.BottomNodes(k).y, pierDeckConnectionR.BottomNodes(k).z, 0, 0, 0, 0))
                Next
            End If
        End If


    End Sub

    ''' <summary>
    ''' Pairs each bent top node with the first cap-beam FEM node lying within 1e-8 of it and writes
    ''' one rigid link. A bent with no coincident cap-beam node gets no link.
    ''' </summary>
    Sub exportCapbeamBentConnection()
        For k = 0 To Bents.Count - 1
            For n = 0 To capbeam.FEM_Nodes.Count - 1
                If BRAISnodeFunctions.BRAISnodeDistance(capbeam.FEM_Nodes(n), Bents(k).Nodes(0)) < 0.00000001 Then
                    PrintLine(1, " rigidLink beam " & capbeam.FEM_Nodes(n).id & "  " & Bents(k).Nodes(0).id)
                    Exit For
                End If
            Next



        Next
    End Sub
    ''' <summary>
    ''' Writes a Tcl source line per bent footing, using the file name built in
    ''' createFoundationFiles plus ".tcl".
    ''' </summary>
    Sub exportFoundation()
        If hasCommonFoundation = False Then
            For k = 0 To Bents.Count - 1

                PrintLine(1, "###### call foundation###### ")
                PrintLine(1, "source pier" & (id + 1) & "bent" & (k + 1) & "foundation.tcl")
            Next
        End If

    End Sub


    ''' <summary>
    ''' q is untyped and passed unchanged to each bent; the cap beam and connections get no gravity
    ''' load here.
    ''' </summary>
    Public Sub exportGravityLoad(q)
        For k = 0 To Bents.Count - 1
            Bents(k).exportGravityLoad(q)


        Next

    End Sub

    ''' <summary>
    ''' Connections get the pier id and a side label ("", "Left" or "Right") to tell their recorder
    ''' outputs apart; the import side must use the same labels.
    ''' </summary>
    Public Sub exportDisplacementRecorders(ByVal analysisID)
        For k = 0 To Bents.Count - 1
            Bents(k).exportDisplacementRecorders(analysisID)
        Next

        If deckIscontineous Then
            If MonolithicConnection = False Then
                pierDeckConnection.exportDisplacementRecorders(analysisID, id, "")
            End If
        Else

            If MonolithicConnectionL = False Then
                pierDeckConnectionL.exportDisplacementRecorders(analysisID, id, "Left")
            End If
            If MonolithicConnectionR = False Then
                pierDeckConnectionR.exportDisplacementRecorders(analysisID, id, "Right")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Loops over Bentfoundations, not Bents, and appends "recorder.tcl" to the shared footing
    ''' name, e.g. "pier1bent1foundationrecorder.tcl".
    ''' </summary>
    Public Sub exportPostRecorders(ByVal analysisID)
        If hasCommonFoundation = False Then

            For k = 0 To Bentfoundations.Count - 1
                PrintLine(1, "##call Foundation Recorders###")
                Dim foundationname As String = "pier" & (id + 1) & "bent" & (k + 1) & "foundation"

                PrintLine(1, "source " & foundationname & "recorder.tcl")
            Next

        End If
    End Sub


    ''' <summary>
    ''' Reads results back in the same order and with the same side labels used by
    ''' exportDisplacementRecorders. Footing pile results are read for stage stg into
    ''' PileSprings(stg), so that stage must exist on each footing.
    ''' </summary>
    Public Sub importDispStress(ByVal url, ByVal analysisid, ByVal stg, ByVal timestep)
        For k = 0 To Bents.Count - 1
            Bents(k).ImportDisplacementRecorders(url, analysisid, timestep)
        Next

        If deckIscontineous Then
            If MonolithicConnection = False Then
                pierDeckConnection.importDisplacementRecorders(url, analysisid, timestep, id, "")
            End If
        Else

            If MonolithicConnectionL = False Then
                pierDeckConnectionL.importDisplacementRecorders(url, analysisid, timestep, id, "Left")
            End If
            If MonolithicConnectionR = False Then
                pierDeckConnectionR.importDisplacementRecorders(url, analysisid, timestep, id, "Right")
            End If

        End If

        If hasCommonFoundation = False Then
            For k = 0 To Bentfoundations.Count - 1
                Bentfoundations(k).SoilProfile.getresultsLORNETIA(Bentfoundations(k), ModMain.OpenSeesDIR, Bentfoundations(k).Piles,
                                                                stg, Bentfoundations(k).PileSprings(stg), Bentfoundations(k).TreatAsPileRaft)
            Next
        End If


    End Sub

    Public Sub exportModalRecorders(ByVal modeid As Object)

    End Sub


    Public Sub ImportModalRecorders(ByVal url As Object, ByVal modeid As Object)
        For k = 0 To Bents.Count - 1
            Bents(k).importModalRecordersBents(url, modeid)
        Next

    End Sub


    ''' <summary>
    ''' Runs the pile-cap design for every bent footing, whatever hasCommonFoundation says. The
    ''' order matters: pile displacements and moments are combined over all stages first, the cap
    ''' checks then use them, and the summaries come last.
    ''' </summary>
    Public Sub Design(ByRef DS As SummaryTableBuilder.DesignSection, ByRef pileanalyzer As PileAnalysisModule4.PileAnalyzer, ByRef OptUsePileProfileSettings As Boolean)
        For index As Integer = 0 To Bentfoundations.Count - 1
            Dim footing As FootingModule.Footing = Bentfoundations(index)
            With footing
                pileanalyzer.SetPileCombinedDXallStages(.Piles)
                pileanalyzer.SetCombinedMomentsAllStages(.Piles)
                pileanalyzer.CalculatePileCapsAndChecksAllStages(footing, DS, OptUsePileProfileSettings, True, CountryLookup.Project3D)
                pileanalyzer.Set3DgraphCapResults(footing)
                pileanalyzer.SummarizeCriticalLateralPileResultsFooting(footing)
                pileanalyzer.SetCriticalSummaryResults(.RES.Axial, .PileSprings)
                .RES.CalculatePileCapSummary(footing)
            End With
        Next

    End Sub


    '*************************3D DRAW SUBROUTINES *********************************

    Public Sub update3DGraphics(ByRef currentDS As Integer, ByRef currentstg As Integer, ByRef Hc As Double)

        ' hco is the height from the reference level down to the top of the bents: Hc plus the
        ' thickness of each active connection. For example, Hc = 1 with both split bearings
        ' non-monolithic and 0.2 thick gives hco = 1.4.
        Dim hco As Double = Hc
        If deckIscontineous Then
            If MonolithicConnection = False Then
                hco += pierDeckConnection.getThickness()
            End If
        Else

            If MonolithicConnectionL = False Then
                hco += pierDeckConnectionL.getThickness()
            End If
            If MonolithicConnectionR = False Then
                hco += pierDeckConnectionR.getThickness()
            End If

        End If

        For index As Integer = 0 To Bentfoundations.Count - 1
            Bentfoundations(index).Width = startpoint.x + Bents(index).startpoint.x
            Bentfoundations(index).Depth = startpoint.y + Bents(index).startpoint.y
            ' With pier and bent z at 0, bent length 4.6 and hco 1.4, the footing top sits at
            ' -6.0.
            Bentfoundations(index).Length2 = startpoint.z + Bents(index).startpoint.z - Bents(index).Length - hco

            With Bentfoundations(index)

                Dim Xpoint_Slab() As Double
                Dim ypoint_Slab() As Double
                Dim XMax As Double
                Dim YMax As Double
                Dim XMin As Double
                Dim Ymin As Double
                .GeneratePathPTS(Xpoint_Slab, ypoint_Slab, True, False)


                ' Min and max start at zero, so the extents always include the footing's local
                ' origin.
                For i = 0 To Xpoint_Slab.GetUpperBound(0)
                    XMin = Math.Min(XMin, Xpoint_Slab(i))
                    Ymin = Math.Min(Ymin, ypoint_Slab(i))

                    XMax = Math.Max(XMax, Xpoint_Slab(i))
                    YMax = Math.Max(YMax, ypoint_Slab(i))
                Next

                ' The larger of the x and y extents; a 3 by 3 cap gives 3, so load arrows are
                ' drawn at scale 0.3.
                Dim SModelSize As Double = Math.Max(Math.Abs(XMin - XMax), Math.Abs(Ymin - YMax))

                ' Pile results are shown deformed only when the deformed mesh is visible and the
                ' design section has been calculated; otherwise deformationscale stays 0.
                Dim IsCalculated As Boolean = SlabDeformedMeshIsVisible And MOD_3D_Project.DesignSections(currentDS).IsCalculated
                Dim deformationscale As Double
                If SlabDeformedMeshIsVisible Then
                    deformationscale = 0.1 * SModelSize * .PileSprings(currentstg).getDeformScale
                End If

                .updateloadgraphics(currentstg, 0.1 * SModelSize)
                .updateSlabGraphics(currentDS, currentstg, SModelSize, XMin, XMax, Ymin, YMax, deformationscale)
                .updatepilegraphics(currentstg, IsCalculated, deformationscale)

            End With
        Next


    End Sub

    ''' <summary>
    ''' hco starts at ho and grows by each drawn connection's thickness, so the cap beam, bents and
    ''' footings are drawn below the bearings. Split Left and Right bearings are drawn 1 unit to
    ''' either side of the pier's x.
    ''' </summary>
    Public Sub draw(ByVal ho As Double, ByVal camera As Object, ByVal xm As Double, ByVal ym As Double, ByVal zm As Double, ByRef currentDS As Integer, ByRef currentstg As Integer)
        Dim hco As Double = ho
        'draw deck connections
        If deckIscontineous Then
            If MonolithicConnection = False Then
                pierDeckConnection.draw(startpoint.x - 1, startpoint.y, startpoint.z - ho, camera)
                hco += pierDeckConnection.getThickness()
            End If
        Else

            If MonolithicConnectionL = False Then
                pierDeckConnectionL.draw(startpoint.x - 1, startpoint.y, startpoint.z - ho, camera)
                hco += pierDeckConnectionL.getThickness()
            End If

            If MonolithicConnectionR = False Then
                pierDeckConnectionR.draw(startpoint.x + 1, startpoint.y, startpoint.z - ho, camera)
                hco += pierDeckConnectionR.getThickness()
            End If
        End If


        'draw capbeams

        If hascapbeam Then
            capbeam.draw(hco, camera, startpoint.x + xm, startpoint.y + ym, startpoint.z + zm)
        End If
        'draw bents
        For k = 0 To Bents.Count - 1
            Bents(k).draw(hco, camera, startpoint.x + xm, startpoint.y + ym, startpoint.z + zm)
        Next

        ' Passes the connection-adjusted height, so the footings are drawn at the same depth the
        ' bents end at.
        RenderFoundations(hco, camera, currentDS, currentstg)

    End Sub
    ''' <summary>
    ''' Draws each footing's loads, slab and piles, then pile result plots when results exist, and
    ''' finally the soil boxes. Hb is not used by the code shown here.
    ''' </summary>
    Public Sub RenderFoundations(ByRef Hb As Double, ByRef camera As Object, ByRef currentDS As Integer, ByRef currentstg As Integer)

        For index As Integer = 0 To Bentfoundations.Count - 1
            With Bentfoundations(index)

                .renderLoadGraphics()
                .renderSlabGraphics(currentDS, currentstg)
                .renderpilegraphics()

                ' PileSprings.Count is an Integer combined with a Boolean by bitwise And; True
                ' acts as -1, so the test passes only when the count is nonzero and the section is
                ' calculated.
                If .PileSprings.Count And MOD_3D_Project.DesignSections(currentDS).IsCalculated Then
                    For k = 0 To .Piles.Count - 1
                        With .Piles(k).Element

                            ' Stops at the first pile that has no stress points, so the piles
                            ' after it on that footing are not plotted.
                            If .MyRes.StressPoints Is Nothing Then Exit For
                            ' The plot scale is 30% of the last pile segment's end length; with Lf
                            ' = 10 it is 3.
                            Dim PQRmax As Double = 0.3 * .MyPile.Li(.MyPile.Li.Count - 1).Lf
                            renderPlotMQdx(.MyRes.StressPoints(currentstg).X3D, .MyRes.StressPoints(currentstg).Y3D, .MyRes.StressPoints(currentstg).Z3D, .MyRes.StressPoints(currentstg), PQRmax, ModMain.DrawMyResults, Bentfoundations(index).RES.Summary)
                        End With
                    Next
                End If
            End With
        Next
        renderSoilLayers(camera)
    End Sub

    ''' <summary>
    ''' Uses the globally selected design section and its current stage rather than the parameters
    ''' of RenderFoundations, and reads the boring at position 0.
    ''' </summary>
    Public Sub renderSoilLayers(ByVal camera As Object)

        Dim nDS As Integer = ModMain.nDesignSection
        Dim stg As Integer = MOD_3D_Project.DesignSections(nDS).CurrentStage

        For index As Integer = 0 To Bentfoundations.Count - 1
            With Bentfoundations(index)
                Dim Xpoint_Slab() As Double
                Dim ypoint_Slab() As Double
                Dim XMax As Double
                Dim YMax As Double
                Dim XMin As Double
                Dim Ymin As Double
                .GeneratePathPTS(Xpoint_Slab, ypoint_Slab, True, False)


                For i = 0 To Xpoint_Slab.GetUpperBound(0)
                    XMin = Math.Min(XMin, Xpoint_Slab(i))
                    Ymin = Math.Min(Ymin, ypoint_Slab(i))

                    XMax = Math.Max(XMax, Xpoint_Slab(i))
                    YMax = Math.Max(YMax, ypoint_Slab(i))
                Next
                'draw boxes that represent the soils with their corresponding colors
                'using a rendering routine for boxes defining the position along with the dimensions and rotation
                Dim xB As Double = (XMax + XMin) / 2.0
                Dim yB As Double = (YMax + Ymin) / 2.0

                ' Soil boxes are 1.5 times the footing's plan extents, centred on the footing path
                ' and then offset by the footing position held in Width and Depth.
                Dim lengthB As Double = (XMax - XMin) * 1.5
                Dim widthB As Double = (YMax - Ymin) * 1.5

                ' Multiplying by zero makes the rotation 0 for any camera position.
                Dim RotationB As Double = 0 * Math.Sqrt(camera.x ^ 2 + camera.y ^ 2 + camera.z ^ 2)

                Dim Boring As BoringHelpers.Boring = MOD_3D_Project.DesignSections(nDS).BoringAtX(0, stg, MOD_3D_Project.Project3D.Sleeves)

                ' Layers are indexed from 1 to Nlayers. Each box runs from its layer's elevation
                ' down to the next layer's; the last layer is given a depth of 60. For example,
                ' EL(1) = 0 and EL(2) = -3 give a box 3 high.
                For index1 As Integer = 1 To Boring.Nlayers

                    Dim height_i As Single = Boring.EL(index1)
                    Dim height_iplus1 As Single
                    If index1 = Boring.Nlayers Then
                        height_iplus1 = Boring.EL(index1) - 60
                    Else
                        height_iplus1 = Boring.EL(index1 + 1)
                    End If
                    ' Elevations are shifted by Length2, the footing top set in update3DGraphics,
                    ' so the soil follows the footing.
                    GraphicsSubroutines.renderBox(xB + .Width, yB + .Depth, height_i + .Length2, lengthB, widthB, height_i - height_iplus1, 0.13, RotationB, MOD_3D_Project.Project3D.Sleeves(Boring.Layers(index1).SoilTypeIndex).Color)
                Next
            End With
        Next
    End Sub

    ''' <summary>
    ''' Draws the bents and any active connections displaced by scale. Unlike draw, no connection
    ''' thickness is added, and the split bearings get no side offset.
    ''' </summary>
    Public Sub drawDeformed(ByVal ho As Double, camera As Object, ByRef scale As Double,
                             ByVal xm As Double, ByVal ym As Double, ByVal zm As Double)
        For k = 0 To Bents.Count - 1
            Bents(k).drawDeformed(ho, camera, scale)
        Next

        If deckIscontineous Then
            If MonolithicConnection = False Then
                pierDeckConnection.drawDeformed(startpoint.x, startpoint.y, startpoint.z - ho, scale, camera)
            End If
        Else
            If MonolithicConnectionL = False Then
                pierDeckConnectionL.drawDeformed(startpoint.x, startpoint.y, startpoint.z - ho, scale, camera)
            End If
            If MonolithicConnectionR = False Then
                pierDeckConnectionR.drawDeformed(startpoint.x, startpoint.y, startpoint.z - ho, scale, camera)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Always returns True.
    ''' </summary>
    Function BoleanDraw() As Object
        Return True
    End Function


End Class
