''' <summary>
''' Models a pier built from bents on pile caps, with an optional cap beam and deck connections, and
''' turns it into analysis input, design results and 3D graphics. The export routines write text
''' commands with PrintLine to file number 1, so the caller must already have that file open.
''' export, getadditionalnodescap, the recorder routines, update3DGraphics and draw share one
''' switch. When HasPrimaryConnection is set with IsContinuousDeck, no connection object is used;
''' when it is set without IsContinuousDeck, PrimaryConnection is used; otherwise LeftConnection and
''' RightConnection each take part unless their Disabled flag is set. createFoundationFiles loops
''' over Bents while update3DGraphics loops over PileCaps, and both pair PileCaps(i) with Bents(i),
''' so the two lists need the same length. Foundation models are built in createFoundationFiles,
''' results are read back in importDispStress, Design runs the cap checks, and draw and
''' RenderFoundations render them.
''' </summary>
Friend Class Pile
#Region "properties"
    Public id As Integer
    Public name As String
    ''' <summary>
    ''' Base position for the whole pier. Bent, cap and connection coordinates are added to it in
    ''' export, getadditionalnodescap and the drawing routines.
    ''' </summary>
    Public startpoint As pointLornetia
    Public IsRotated As Boolean = True
    Public Offset As Double
    Public Bents As New List(Of Bent)
    Public IsHinged As Boolean = False
    Public FoundationsDisabled As Boolean = False
    ''' <summary>
    ''' A single footing built from a template pile. PileCaps below holds the footings that are
    ''' actually paired with bents.
    ''' </summary>
    Public PileCap As New FootingModule.Footing(False)
    ''' <summary>
    ''' PileCaps(i) belongs to Bents(i). Its Width, Eccentricity and Length2 are overwritten with
    ''' the bent's absolute X, Y and bottom Z in createFoundationFiles and update3DGraphics.
    ''' </summary>
    Public PileCaps As New List(Of FootingModule.Footing)
    Public HasCapBeam As Boolean = False
    Public Cap As CapBeam
    Public IsContinuousDeck As Boolean = True
    ''' <summary>
    ''' Used only when HasPrimaryConnection is True and IsContinuousDeck is False.
    ''' </summary>
    Public PrimaryConnection As ContineousPierToDeckConnection
    Public HasPrimaryConnection As Boolean = True
    ''' <summary>
    ''' The field defaults (True here and for IsRightDisabled, and HasPrimaryConnection True) hold
    ''' only for the positional constructors. The name constructor clears all three flags.
    ''' </summary>
    Public IsLeftDisabled As Boolean = True
    Public LeftConnection As ContineousPierToDeckConnection
    Public IsRightDisabled As Boolean = True
    Public RightConnection As ContineousPierToDeckConnection
#End Region
#Region "class routines"
    ''' <summary>
    ''' Builds a default pier: two bents, each with its own pile cap made from a copied template
    ''' pile, plus one stand-alone PileCap, a cap beam and three deck connections. With
    ''' HasPrimaryConnection and both Disabled flags cleared, the left and right connections are the
    ''' active ones.
    ''' </summary>
    Sub New(ByVal name As String)
        Me.name = name
        Me.startpoint = New pointLornetia(0, 0, 0, 0)
        Me.id = 0
        Me.HasPrimaryConnection = False
        Me.IsLeftDisabled = False
        Me.IsRightDisabled = False
        Me.LeftConnection = New ContineousPierToDeckConnection(BinaryResources.GetDouble(16), 1, 1, 4, 0, 0)
        Me.RightConnection = New ContineousPierToDeckConnection(BinaryResources.GetDouble(16), 1, 1, 4, 0, 0)
        Me.PrimaryConnection = New ContineousPierToDeckConnection(BinaryResources.GetDouble(16), 1, 1, 4, 0, 0)
        Me.HasCapBeam = False
        Dim x1 As New NodeLORNETIA(0, 0, BinaryResources.GetInt(705), 0, 0, 0, 0, 0)
        Dim x2 As New NodeLORNETIA(0, 0, 4, 0, 0, 0, 0, 0)
        ' The cap beam is created here even though HasCapBeam is False, so Cap is never Nothing
        ' for piles made by this constructor.
        Me.Cap = New CapBeam(x1, x2)
        Me.Cap.modifySection(0)

        Me.Bents.Clear()
        Dim b As Integer = 0
        Dim stpt As pointLornetia
        ' The body runs for b = 0 and b = 1 only, so Bents and PileCaps each get two entries in
        ' matching order.
        Do
            stpt = New pointLornetia(0, 0, 0, 0)
            ' Each bent starts from a fixed Y offset and is shifted by GetInt(17) per bent index,
            ' so bent 1 sits one step from bent 0.
            stpt.Y = stpt.Y - BinaryResources.GetDouble(43) + (BinaryResources.GetInt(17) * b)
            Dim fg26 As New Bent(stpt, BinaryResources.GetDouble(1005), b)
            fg26.modifySection(0)
            Me.Bents.Add(fg26)

            Dim fg27 As New MOD_PileClass.Pile
            ' Copy fills fg27 from the first anchor of design section 0. The lines after it
            ' overwrite the index, type, first length segment, Lfix and Lfree, so every cap starts
            ' from the same pile geometry whatever that anchor held.
            CountryLookup.Project3D.DesignSections(0).Anchors3(0).Copy(fg27, False, False)
            fg27.MyPile.Index = 0
            fg27.MyPile.GeneralType = 0
            fg27.MyPile.Li(0).Li = BinaryResources.GetFloat(20)
            fg27.MyPile.Li(0).Lf = BinaryResources.GetFloat(14)
            fg27.MyPile.Li(0).dL = BinaryResources.GetFloat(14)
            fg27.MyPile.Li(0).NonHelicalIndex = 0
            fg27.MyPile.Lfix = BinaryResources.GetDouble(690)
            fg27.MyPile.Lfree = BinaryResources.GetDouble(9)
            ' The cap is generated around fg27.MyPile. The dimensions set just after it are
            ' replaced by position values once createFoundationFiles or update3DGraphics runs.
            Me.PileCaps.Add(CountryLookup.DesignSections(0).GenRectPileCapFixedDimensions(3, 3, BinaryResources.GetDouble(101), BinaryResources.GetDouble(101), fg27.MyPile))
            Me.PileCaps(Me.PileCaps.Count - 1).Thickness = BinaryResources.GetDouble(17)
            Me.PileCaps(Me.PileCaps.Count - 1).Width = BinaryResources.GetDouble(8)
            Me.PileCaps(Me.PileCaps.Count - 1).Eccentricity = BinaryResources.GetDouble(8)
            Me.PileCaps(Me.PileCaps.Count - 1).Length2 = BinaryResources.GetDouble(8)
            b += 1
        Loop While b <= 1
        ' A second template built the same way feeds only the stand-alone PileCap, which is not
        ' tied to any bent.
        Dim templatePile As New MOD_PileClass.Pile
        CountryLookup.DesignSections(0).Anchors3(0).Copy(templatePile, False, False)
        templatePile.MyPile.Index = 0
        templatePile.MyPile.GeneralType = 0
        templatePile.MyPile.Li(0).Li = BinaryResources.GetFloat(20)
        templatePile.MyPile.Li(0).Lf = BinaryResources.GetFloat(14)
        templatePile.MyPile.Li(0).dL = BinaryResources.GetFloat(14)
        templatePile.MyPile.Li(0).NonHelicalIndex = 0
        templatePile.MyPile.Lfix = BinaryResources.GetDouble(690)
        templatePile.MyPile.Lfree = BinaryResources.GetDouble(9)
        Me.PileCap = CountryLookup.DesignSections(0).GenRectPileCapFixedDimensions(3, 3, BinaryResources.GetDouble(101), BinaryResources.GetDouble(101), templatePile.MyPile)
        Me.PileCap.Thickness = BinaryResources.GetDouble(17)
    End Sub
    ''' <summary>
    ''' Leaves Bents and PileCaps empty and Cap and all connections Nothing, with
    ''' HasPrimaryConnection True by field default. A connection must be assigned before any export
    ''' or draw call reaches it.
    ''' </summary>
    Sub New(ByVal startpt As pointLornetia, ByVal id As Integer)
        Me.startpoint = startpt
        Me.id = id
    End Sub
    ''' <summary>
    ''' Fills Bents with copies of the given bents, then assigns bentList itself to Bents. From then
    ''' on this pile holds the caller's list and bent objects, and a change made through either side
    ''' shows in both.
    ''' </summary>
    Sub New(ByVal startpt As pointLornetia, ByRef bentList As List(Of Bent), ByVal id As Integer)
        Me.startpoint = startpt
        Me.id = id
        Me.Bents.Clear()
        For i As Integer = 0 To bentList.Count - 1
            Me.Bents.Add(bentList(i).copyMe)
        Next
        Me.Bents = bentList
        ' HasCapBeam is still False here, so only the bents get draw points.
        generateDrawPoints()
    End Sub
    ''' <summary>
    ''' Copies the six components into the existing start point instead of replacing it. It then
    ''' rebuilds draw points so the bents and any cap beam follow the new position.
    ''' </summary>
    Public Sub modifyStartingPosition(ByRef pt As pointLornetia)
        Me.startpoint.X = pt.X
        Me.startpoint.Y = pt.Y
        Me.startpoint.Z = pt.Z
        Me.startpoint.RotationX = pt.RotationX
        Me.startpoint.RotationY = pt.RotationY
        Me.startpoint.RotationZ = pt.RotationZ
        generateDrawPoints()
    End Sub
    Public Sub modifybentProperties(ByVal bentnumber As Integer, ByVal propertym As PierSectionEvolution, ByVal value As Double)
        ' bentnumber is a zero-based index into Bents. A value outside 0 to Count - 1 throws.
        Me.Bents(bentnumber).modifyPierProperties(propertym, value)
    End Sub
    Public Sub modifySection(ByVal bentnumber As Integer, ByVal value As Integer)
        Me.Bents(bentnumber).modifySection(value)
    End Sub
    ''' <summary>
    ''' Builds the copy through the positional constructor, passing only X, Y and Z of the start
    ''' point. Fields not assigned below, such as IsRotated and Offset, keep that constructor's
    ''' defaults.
    ''' </summary>
    Public Function copyMe() As Pile
        Dim raftb As New Pile(New pointLornetia(Me.startpoint.X, Me.startpoint.Y, Me.startpoint.Z, 0), Me.id)
        raftb.name = Me.name
        raftb.id = Me.id
        raftb.IsHinged = Me.IsHinged
        raftb.FoundationsDisabled = Me.FoundationsDisabled
        raftb.HasCapBeam = Me.HasCapBeam
        raftb.HasPrimaryConnection = Me.HasPrimaryConnection
        raftb.IsContinuousDeck = Me.IsContinuousDeck
        raftb.IsLeftDisabled = Me.IsLeftDisabled
        raftb.IsRightDisabled = Me.IsRightDisabled
        For i As Integer = 0 To Me.Bents.Count - 1
            raftb.Bents.Add(Me.Bents(i).copyMe)
        Next
        ' The new pile's PileCap is its field initializer Footing(False), and Copy fills it in
        ' place.
        Me.PileCap.Copy(raftb.PileCap, True, True)
        For i As Integer = 0 To Me.PileCaps.Count - 1
            ' Each cap is copied into a fresh Footing, so the copy owns its footings and does not
            ' share them with this pile.
            Dim newfooting As New FootingModule.Footing(True)
            Me.PileCaps(i).Copy(newfooting, True, True)
            raftb.PileCaps.Add(newfooting)
        Next
        ' Cap and the connections are copied only when present. Otherwise the copy keeps Nothing,
        ' as the positional constructor left them.
        If Not IsNothing(Me.Cap) Then
            raftb.Cap = Me.Cap.copyMe
        End If

        If Not IsNothing(Me.PrimaryConnection) Then
            raftb.PrimaryConnection = Me.PrimaryConnection.copyMe
        End If
        If Not IsNothing(Me.LeftConnection) Then
            raftb.LeftConnection = Me.LeftConnection.copyMe
        End If
        If Not IsNothing(Me.RightConnection) Then
            raftb.RightConnection = Me.RightConnection.copyMe
        End If

        Return raftb
    End Function

    ''' <summary>
    ''' Overwrites this pile in place from hb. name and IsHinged are not taken over. Cap and the
    ''' connections keep their current objects when hb's are Nothing.
    ''' </summary>
    Public Sub copyFromExisting(ByVal hb As Pile)
        Me.id = hb.id

        Me.startpoint.X = hb.startpoint.X
        Me.startpoint.Y = hb.startpoint.Y
        Me.startpoint.Z = hb.startpoint.Z
        Me.startpoint.RotationX = hb.startpoint.RotationX
        Me.startpoint.RotationY = hb.startpoint.RotationY
        Me.startpoint.RotationZ = hb.startpoint.RotationZ
        Me.FoundationsDisabled = hb.FoundationsDisabled
        Me.HasCapBeam = hb.HasCapBeam
        Me.HasPrimaryConnection = hb.HasPrimaryConnection
        Me.IsContinuousDeck = hb.IsContinuousDeck
        Me.IsLeftDisabled = hb.IsLeftDisabled
        Me.IsRightDisabled = hb.IsRightDisabled
        Me.Bents.Clear()
        For i As Integer = 0 To hb.Bents.Count - 1
            Me.Bents.Add(hb.Bents(i).copyMe)
        Next

        If Not IsNothing(hb.PileCap) Then
            ' Copies into the existing Me.PileCap object, so Me.PileCap must not be Nothing when
            ' hb has a cap.
            hb.PileCap.Copy(Me.PileCap, True, True)
        End If
        Me.PileCaps.Clear()
        For i As Integer = 0 To hb.PileCaps.Count - 1
            Dim newfooting As New FootingModule.Footing(True)
            hb.PileCaps(i).Copy(newfooting, True, True)
            Me.PileCaps.Add(newfooting)
        Next
        If Not IsNothing(hb.Cap) Then
            Me.Cap = hb.Cap.copyMe
        End If

        If Not IsNothing(hb.PrimaryConnection) Then
            Me.PrimaryConnection = hb.PrimaryConnection.copyMe
        End If
        If Not IsNothing(hb.LeftConnection) Then
            Me.LeftConnection = hb.LeftConnection.copyMe
        End If
        If Not IsNothing(hb.RightConnection) Then
            Me.RightConnection = hb.RightConnection.copyMe
        End If


    End Sub
    ''' <summary>
    ''' Rebuilds draw points for every bent. The cap beam is rebuilt only when HasCapBeam is set, so
    ''' Cap may be Nothing otherwise.
    ''' </summary>
    Sub generateDrawPoints()
        For i As Integer = 0 To Me.Bents.Count - 1
            Me.Bents(i).generateDrawPoints()
        Next
        If Me.HasCapBeam = True Then
            Me.Cap.generateDrawPoints()
        End If

    End Sub
    ''' <summary>
    ''' Writes the tie commands that attach the pier top to the deck. With a continuous primary
    ''' deck, each interface node is tied to both nd(0) and nc(0): two bents without a cap beam give
    ''' four tie lines. A disabled side ties each node to nc(0) on the left or nd(0) on the right.
    ''' An enabled side hands the nodes to its connection object. nc and nd must not be empty
    ''' whenever ties are written.
    ''' </summary>
    Public Sub InterfaceConstruction(ByRef nc As List(Of NodeLORNETIA), ByRef nd As List(Of NodeLORNETIA), ByRef pystrings As Boolean)

        Dim lista As List(Of NodeLORNETIA) = Me.GetInterfaceNodes
        PrintLine(1, "'---------------------------------------------------------------------------------------------------------------------------------------------Raft number " & Me.id & "---------------------------------------------------------------------------------------------------------------------------------------")
        If Me.HasPrimaryConnection = True Then

            ' This branch writes both sides and leaves the method, so the primary connection
            ' object is not used for a continuous deck.
            If Me.IsContinuousDeck = True Then
                For i As Integer = 0 To lista.Count - 1
                    PrintLine(1, "tie " & lista(i).id & " " & nd(0).id)
                    PrintLine(1, "tie " & lista(i).id & " " & nc(0).id)
                Next i
                Exit Sub
            End If

            Me.PrimaryConnection.InterfacePierStick(lista, nd)
        Else
            'continous connection start side option

            If Me.IsLeftDisabled = True Then

                For i As Integer = 0 To lista.Count - 1
                    PrintLine(1, "tie " & lista(i).id & " " & nc(0).id)
                Next i
            Else
                Me.LeftConnection.InterfacePierStick(lista, nc)
            End If


            'continous connection end side option
            If Me.IsRightDisabled = True Then
                For i As Integer = 0 To lista.Count - 1
                    PrintLine(1, "tie " & lista(i).id & " " & nd(0).id)

                Next i
            Else
                Me.RightConnection.InterfacePierStick(lista, nd)
            End If

        End If
    End Sub
    ''' <summary>
    ''' Declared without a return type, so it returns Object, which the caller converts to List(Of
    ''' NodeLORNETIA). With a cap beam the cap's interface nodes are returned; otherwise the top
    ''' node, Nodes(0), of each bent. For example, three bents without a cap beam give three nodes.
    ''' </summary>
    Public Function GetInterfaceNodes()
        If Me.HasCapBeam = True Then

            Return Me.Cap.InterfaceNodes


        Else
            Dim returnList As New List(Of NodeLORNETIA)
            For i As Integer = 0 To Me.Bents.Count - 1
                returnList.Add(Me.Bents(i).Nodes(0))
            Next

            Return returnList
        End If
    End Function
    ''' <summary>
    ''' Writes the pier block to file 1 in this order: bents, then the active deck connections
    ''' (right before left), then the cap beam and its ties to the bents. Bents and the cap receive
    ''' a, b, c, d, while connection exports receive a, b, d, c.
    ''' </summary>
    Public Sub export(ByRef a As Integer, ByRef b As Integer, ByRef c As Integer, ByRef d As Integer)
        '*********************************************Creates Pier Element*********************************************************
        PrintLine(1, "'---------------------------------------------------------------------------------------------------------------------------------------------Raft number----------------------------------------------------------------------------------------------------------")

        PrintLine(1, "block " & Me.id + 1 & " Column," & " bottom, " & " 16" & " .")

        For i1 As Integer = 0 To Me.Bents.Count - 1
            Me.Bents(i1).export(Me.startpoint.X, Me.startpoint.Y, Me.startpoint.Z, a, b, c, d)
        Next

        If Me.HasPrimaryConnection = True Then
            ' A continuous primary deck writes no connection block here. Its ties come from
            ' InterfaceConstruction instead.
            If Me.IsContinuousDeck = True Then


            Else

                PrintLine(1, "block " & Me.id + 1 & " Column, top, " & " ends.")

                Me.PrimaryConnection.Export(Me.startpoint.X, Me.startpoint.Y, Me.startpoint.Z, a, b, d, c)
            End If
        Else
            'continous connection end side option
            If Me.IsRightDisabled = True Then

            Else
                PrintLine(1, "block " & Me.id + 1 & " Column, top, " & " end.")

                Me.RightConnection.Export(Me.startpoint.X, Me.startpoint.Y, Me.startpoint.Z, a, b, d, c)
            End If


            'continous connection start side option
            If Me.IsLeftDisabled = True Then

            Else
                PrintLine(1, "block " & Me.id + 1 & " Column, top, " & " start.")

                Me.LeftConnection.Export(Me.startpoint.X, Me.startpoint.Y, Me.startpoint.Z, a, b, d, c)
            End If

        End If
        ' The cap beam mesh is exported with extra nodes at each bent top and connection bottom.
        ' exportCapbeamBentConnection then ties the bent tops to the nearest cap nodes.
        If Me.HasCapBeam = True Then
            Dim addNodes As New List(Of NodeLORNETIA)
            getadditionalnodescap(addNodes)
            '*********************************************Creates Cap Beam Element*********************************************************
            PrintLine(1, "block " & Me.id + 1 & " Column, top, " & " cap.")
            Me.Cap.export(Me.startpoint.X, Me.startpoint.Y, Me.startpoint.Z, a, b, c, d, addNodes)
            PrintLine(1, "block " & Me.id + 1 & " Column, top, " & " ends.")
            exportCapbeamBentConnection()
        End If

    End Sub
    ''' <summary>
    ''' For each bent, a is incremented and used as that pile cap's id, and the caller sees the
    ''' final count. With a = 5 and two bents, the caps get ids 6 and 7 and a ends at 7. The cap is
    ''' placed at the bent bottom: with start Z 10, bent Z 0 and bent Length 6, Length2 becomes 4.
    ''' The bent's last node is passed as the attachment node.
    ''' </summary>
    Public Sub createFoundationFiles(ByRef a As Integer, ByRef b As Integer, ByRef c As SummaryTableBuilder.DesignSection, ByRef d As Integer, ByRef e As List(Of EarthPressure.SoilLayer2), ByRef f As Integer, ByRef g As Integer, ByRef h As Integer, ByRef i As Integer)
        '*********************************************Creates footings&Piles*********************************************************
        If Me.FoundationsDisabled = False Then
            Dim newBoxpier As New PileAnalysisModule4.PileAnalyzer
            For i1 As Integer = 0 To Me.Bents.Count - 1
                ' The same label text is written by exportFoundation and exportPostRecorders,
                ' which ties those outputs to the model built here.
                Dim addLine As String = "'Block " & Me.id + 1 & " footing number " & i1 + 1 & " ends."
                a += 1
                Me.PileCaps(i1).id = a
                Me.PileCaps(i1).Width = Me.startpoint.X + Me.Bents(i1).startpoint.X
                Me.PileCaps(i1).Eccentricity = Me.startpoint.Y + Me.Bents(i1).startpoint.Y
                Me.PileCaps(i1).Length2 = Me.startpoint.Z + Me.Bents(i1).startpoint.Z - Me.Bents(i1).Length
                newBoxpier.CreateModelLORNETIA(addLine, b, Me.Bents(i1).Nodes(Me.Bents(i1).Nodes.Count - 1), Me.PileCaps(i1), c, d, e, False, Me.PileCaps(i1).id, f, g, h, i, CountryLookup.Project3D)

            Next
        End If
    End Sub
    ''' <summary>
    ''' Appends one node per bent top in absolute coordinates (pier start plus bent start). It then
    ''' appends the bottom nodes of whichever connections export would use. A continuous primary
    ''' deck adds no connection nodes.
    ''' </summary>
    Public Sub getadditionalnodescap(ByRef addNodes As List(Of NodeLORNETIA))
        For i As Integer = 0 To Me.Bents.Count - 1
            addNodes.Add(New NodeLORNETIA(0, Me.startpoint.X + Me.Bents(i).startpoint.X, Me.startpoint.Y + Me.Bents(i).startpoint.Y, Me.startpoint.Z + Me.Bents(i).startpoint.Z, 0, 0, 0, 0))

        Next
        If Me.HasPrimaryConnection = True Then
            If Me.IsContinuousDeck = True Then


            Else

                For j As Integer = 0 To Me.PrimaryConnection.BottomNodes.Count - 1
                    addNodes.Add(New NodeLORNETIA(0, Me.PrimaryConnection.BottomNodes(j).x, Me.PrimaryConnection.BottomNodes(j).y, Me.PrimaryConnection.BottomNodes(j).z, 0, 0, 0, 0))
                Next

            End If

        Else
            'continous connection start side option
            If Me.IsLeftDisabled = True Then

            Else

                For j As Integer = 0 To Me.LeftConnection.BottomNodes.Count - 1
                    addNodes.Add(New NodeLORNETIA(0, Me.LeftConnection.BottomNodes(j).x, Me.LeftConnection.BottomNodes(j).y, Me.LeftConnection.BottomNodes(j).z, 0, 0, 0, 0))
                Next
            End If


            'continous connection end side option
            If Me.IsRightDisabled = True Then

            Else

                For j As Integer = 0 To Me.RightConnection.BottomNodes.Count - 1
                    addNodes.Add(New NodeLORNETIA(0, Me.RightConnection.BottomNodes(j).x, Me.RightConnection.BottomNodes(j).y, Me.RightConnection.BottomNodes(j).z, 0, 0, 0, 0))
                Next
            End If

        End If
    End Sub
#End Region
#Region "Limited Special Use Export Functions"
    ''' <summary>
    ''' For each bent, searches the cap beam's FEM nodes for the first one closer than the
    ''' GetDouble(455) tolerance to the bent top. Exit For limits this to one tie per bent, and a
    ''' bent with no node in range gets no tie. Cap must not be Nothing; export calls this only when
    ''' HasCapBeam is set.
    ''' </summary>
    Public Sub exportCapbeamBentConnection()
        For i As Integer = 0 To Me.Bents.Count - 1
            For j As Integer = 0 To Me.Cap.FEM_Nodes.Count - 1
                If NodeGeometry.BRAISnodeDistance(Me.Cap.FEM_Nodes(j), Me.Bents(i).Nodes(0)) < BinaryResources.GetDouble(455) Then
                    PrintLine(1, "tie " & Me.Cap.FEM_Nodes(j).id & " " & Me.Bents(i).Nodes(0).id)

                    Exit For
                End If
            Next
        Next
    End Sub
    '*********************************************Pile caps&Piles*********************************************************
    Public Sub exportFoundation()
        ' Writes a separator and a label line per bent, using the same label text as
        ' createFoundationFiles. Nothing is written when foundations are disabled.
        If Me.FoundationsDisabled = False Then
            For i As Integer = 0 To Me.Bents.Count - 1
                PrintLine(1, "'----------------------------------------------------------------------------pile cap definition section-----------------------------------------------------------------------")

                PrintLine(1, "'Block " & Me.id + 1 & " footing number " & i + 1 & " ends.")
            Next
        End If
    End Sub
#End Region
#Region "Analysis Related functins"
    Public Sub exportGravityLoad(ByVal a)
        For z = 0 To Me.Bents.Count - 1
            Me.Bents(z).exportGravityLoad(a)
        Next
    End Sub
    ''' <summary>
    ''' Bent recorders are written first. The connection suffix (" StP" for the left side, " EnP"
    ''' for the right side, empty for the primary connection) keeps the recorder names of the two
    ''' sides apart. A continuous primary deck adds none.
    ''' </summary>
    Public Sub exportDisplacementRecorders(ByVal analysisID)
        For z = 0 To Me.Bents.Count - 1
            Me.Bents(z).exportDisplacementRecorders(analysisID)

        Next
        If Me.HasPrimaryConnection = True Then
            If Me.IsContinuousDeck = True Then


            Else

                Me.PrimaryConnection.exportDisplacementRecorders(analysisID, Me.id, "")
            End If
        Else
            'continous connection start side option
            If Me.IsLeftDisabled = True Then

            Else
                Me.LeftConnection.exportDisplacementRecorders(analysisID, Me.id, " StP")
            End If


            'continous connection end side option
            If Me.IsRightDisabled = True Then

            Else
                Me.RightConnection.exportDisplacementRecorders(analysisID, Me.id, " EnP")
            End If

        End If

    End Sub


    ''' <summary>
    ''' The """" literal is a single double-quote character, so each line ends with the footing
    ''' label followed by one quote.
    ''' </summary>
    Public Sub exportPostRecorders(ByVal analysisID)
        If Me.FoundationsDisabled = False Then
            For j As Integer = 0 To Me.PileCaps.Count - 1

                PrintLine(1, "'----------------------------------------------------------------------------pile cap definition section-----------------------------------------------------------------------")

                Dim nodename As String = "'Block " & Me.id + 1 & " footing number " & j + 1 & " ends."
                PrintLine(1, "nodeprefix" & nodename & """")

            Next
        End If

    End Sub
    ''' <summary>
    ''' a, b and d go to every bent and connection reader. c selects which PileSprings entry of each
    ''' cap receives the results read from ModMain.OpenSeesDIR. Cap results are read only when
    ''' foundations are enabled.
    ''' </summary>
    Public Sub importDispStress(ByVal a, ByVal b, ByVal c, ByVal d)
        For z = 0 To Me.Bents.Count - 1
            Me.Bents(z).ImportDisplacementRecorders(a, b, d)

        Next
        If Me.HasPrimaryConnection = True Then
            If Me.IsContinuousDeck = True Then


            Else
                Me.PrimaryConnection.importDisplacementRecorders(a, b, d, Me.id, "")
            End If
        Else
            'continous connection start side option
            If Me.IsLeftDisabled = True Then

            Else
                Me.LeftConnection.importDisplacementRecorders(a, b, d, Me.id, " StP")
            End If


            'continous connection end side option
            If Me.IsRightDisabled = True Then

            Else
                Me.RightConnection.importDisplacementRecorders(a, b, d, Me.id, " EnP")
            End If

        End If
        If Me.FoundationsDisabled = False Then
            For j As Integer = 0 To Me.PileCaps.Count - 1
                Me.PileCaps(j).SoilProfile.getresultsLORNETIA(Me.PileCaps(j), ModMain.OpenSeesDIR, Me.PileCaps(j).Piles, c, Me.PileCaps(j).PileSprings(c), Me.PileCaps(j).TreatAsPileRaft)

            Next
        End If
    End Sub
    Public Sub exportModalRecorders(ByVal a)
    End Sub

    Public Sub ImportModalRecorders(ByVal a, ByVal b)
        For z = 0 To Me.Bents.Count - 1
            Me.Bents(z).importModalRecordersBents(a, b)
        Next
    End Sub
    ''' <summary>
    ''' Runs the pile cap workflow for each footing in a fixed order on one shared analyzer:
    ''' combined displacements and moments for all stages, cap calculations and checks, 3D graph
    ''' results, lateral and critical summaries, and finally the footing's own summary.
    ''' </summary>
    Public Sub Design(ByRef b As SummaryTableBuilder.DesignSection, ByRef a As PileAnalysisModule4.PileAnalyzer, ByRef ForceCalibration As Boolean, ByRef Project3D As CountryLookup.ProjectModel)
        For i = 0 To Me.PileCaps.Count - 1
            Dim _footing As FootingModule.Footing = Me.PileCaps(i)
            a.SetPileCombinedDXallStages(_footing.Piles)
            a.SetCombinedMomentsAllStages(_footing.Piles)
            a.CalculatePileCapsAndChecksAllStages(_footing, b, ForceCalibration, True, Project3D)
            a.Set3DgraphCapResults(_footing)
            a.SummarizeCriticalLateralPileResultsFooting(_footing)
            a.SetCriticalSummaryResults(_footing.RES.Axial, _footing.PileSprings)
            _footing.RES.CalculatePileCapSummary(_footing)
        Next
    End Sub

#End Region
#Region "Draw Draw Draw Draw"
    ''' <summary>
    ''' Sets each cap's position and refreshes its load, slab and pile graphics for result set RID.
    ''' ModelHE starts at DrScale and grows by the thickness of each active connection, so caps drop
    ''' by that total below the bent bottom.
    ''' </summary>
    Public Sub update3DGraphics(ByRef secID As Integer, ByRef RID As Integer, ByRef DrScale As Double)


        Dim ModelHE As Double = DrScale


        If Me.HasPrimaryConnection = True Then
            If Me.IsContinuousDeck = True Then

            Else
                ModelHE += Me.PrimaryConnection.getThickness
            End If
        Else
            'continous connection start side option
            If Me.IsLeftDisabled = True Then

            Else
                ModelHE += Me.LeftConnection.getThickness
            End If

            'continous connection end side option
            If Me.IsRightDisabled = True Then

            Else
                ModelHE += Me.RightConnection.getThickness
            End If
        End If
        ' PileCaps(i) is paired with Bents(i), so Bents needs at least as many entries as
        ' PileCaps.
        For i As Integer = 0 To Me.PileCaps.Count - 1
            Me.PileCaps(i).Width = Me.startpoint.X + Me.Bents(i).startpoint.X
            Me.PileCaps(i).Eccentricity = Me.startpoint.Y + Me.Bents(i).startpoint.Y
            Me.PileCaps(i).Length2 = Me.startpoint.Z + Me.Bents(i).startpoint.Z - Me.Bents(i).Length - ModelHE
            Dim f = Me.PileCaps(i)
            Dim xp As Double()
            Dim yp As Double()
            f.GeneratePathPTS(xp, yp, True, False)

            ' Each of these starts at 0 and is widened by every outline point from
            ' GeneratePathPTS.
            Dim minx As Double
            Dim miny As Double
            Dim maxx As Double
            Dim maxy As Double

            For w As Integer = 0 To xp.GetUpperBound(0)
                minx = Math.Min(minx, xp(w))
                miny = Math.Min(miny, yp(w))
                maxx = Math.Max(maxx, xp(w))
                maxy = Math.Max(maxy, yp(w))
            Next
            ' The larger plan span is used as the graphics scale. For example, minx -2, maxx 3,
            ' miny -1, maxy 1 give Max(5, 2) = 5.
            Dim modelHZ As Double = Math.Max(Math.Abs(minx - maxx), Math.Abs(miny - maxy))
            Dim EPST As Boolean = UnitConversions.GroupFlag And CountryLookup.DesignSections(secID).IsCalculated
            Dim maximumpilevertdisp As Double
            ' When GroupFlag is off, maximumpilevertdisp keeps its default of 0 for the slab and
            ' pile graphics.
            If UnitConversions.GroupFlag = True Then
                maximumpilevertdisp = BinaryResources.GetDouble(16) * modelHZ * f.PileSprings(RID).getDeformScale
            End If
            f.updateloadgraphics(RID, modelHZ * BinaryResources.GetDouble(16))
            f.updateSlabGraphics(secID, RID, modelHZ, minx, maxx, miny, maxy, maximumpilevertdisp)
            f.updatepilegraphics(RID, EPST, maximumpilevertdisp)
        Next

    End Sub
    ''' <summary>
    ''' Draws the connections first. The left and primary connections are shifted by -GetDouble(9)
    ''' in X and the right connection by +GetDouble(9), all at startpoint.Z - gsurface and without
    ''' the xt, yt, zt translation. Each active connection's thickness is added to ModelHE, which
    ''' then sets the level for the cap beam, bents and foundations.
    ''' </summary>
    Public Sub draw(ByVal gsurface As Double, ByVal isLP As Object, ByVal xt As Double, ByVal yt As Double, ByVal zt As Double, ByRef secID As Integer, ByRef RID As Integer)
        Dim ModelHE As Double = gsurface
        If Me.HasPrimaryConnection = True Then
            If Me.IsContinuousDeck = True Then

            Else
                Me.PrimaryConnection.draw(Me.startpoint.X - BinaryResources.GetDouble(9), Me.startpoint.Y, Me.startpoint.Z - gsurface, isLP)
                ModelHE = ModelHE + Me.PrimaryConnection.getThickness
            End If
        Else
            'continous connection start side option
            If Me.IsLeftDisabled = True Then

            Else
                Me.LeftConnection.draw(Me.startpoint.X - BinaryResources.GetDouble(9), Me.startpoint.Y, Me.startpoint.Z - gsurface, isLP)
                ModelHE = ModelHE + Me.LeftConnection.getThickness
            End If


            'continous connection end side option
            If Me.IsRightDisabled = True Then
            Else
                Me.RightConnection.draw(Me.startpoint.X + BinaryResources.GetDouble(9), Me.startpoint.Y, Me.startpoint.Z - gsurface, isLP)

                ModelHE = ModelHE + Me.RightConnection.getThickness
            End If

        End If
        If Me.HasCapBeam = True Then
            Me.Cap.draw(ModelHE, isLP, Me.startpoint.X + xt, Me.startpoint.Y + yt, Me.startpoint.Z + zt)
        End If

        For i As Integer = 0 To Me.Bents.Count - 1
            Me.Bents(i).draw(ModelHE, isLP, Me.startpoint.X + xt, Me.startpoint.Y + yt, Me.startpoint.Z + zt)
        Next
        RenderFoundations(ModelHE, isLP, secID, RID)
    End Sub
    ''' <summary>
    ''' Renders each footing's load, slab and pile graphics. The pile loop stops at the first pile
    ''' whose results have no stress points, and soil layers are drawn after all footings.
    ''' </summary>
    Public Sub RenderFoundations(ByRef gsurface As Double, ByRef isLP As Object, ByRef secID As Integer, ByRef RID As Integer)
        For i As Integer = 0 To Me.PileCaps.Count - 1
            Dim foot As FootingModule.Footing = Me.PileCaps(i)
            foot.renderLoadGraphics()
            foot.renderSlabGraphics(secID, RID)
            foot.renderpilegraphics()
            If foot.PileSprings.Count > 0 And CountryLookup.DesignSections(secID).IsCalculated = True Then
                For j As Integer = 0 To foot.Piles.Count - 1
                    If foot.Piles(j).Element.MyRes.StressPoints Is Nothing Then
                        Exit For
                    End If
                    Dim TotalPileLength As Double = foot.Piles(j).Element.MyPile.Li(foot.Piles(j).Element.MyPile.Li.Count() - 1).Lf
                Next
            End If
        Next
        renderSoilLayers(isLP)
    End Sub
    ''' <summary>
    ''' Draws the soil under each footing as stacked boxes. The boring is taken from the design
    ''' section of the selected load case at its current stage, and each layer's colour comes from
    ''' its soil type in Project3D.Sleeves.
    ''' </summary>
    Public Sub renderSoilLayers(ByVal isLP)
        Dim idSec As Integer = UnitConversions.SelectedLoadCase
        Dim idL As Integer = CountryLookup.DesignSections(idSec).CurrentStage
        For i As Integer = 0 To Me.PileCaps.Count - 1
            Dim fct As FootingModule.Footing = Me.PileCaps(i)
            Dim xp As Double()
            Dim yp As Double()
            fct.GeneratePathPTS(xp, yp, True, False)

            Dim minx As Double
            Dim miny As Double
            Dim maxx As Double
            Dim maxy As Double

            For w As Integer = 0 To xp.GetUpperBound(0)
                minx = Math.Min(minx, xp(w))
                miny = Math.Min(miny, yp(w))
                maxx = Math.Max(maxx, xp(w))
                maxy = Math.Max(maxy, yp(w))
            Next
            ' The box centre is the middle of the cap outline, shifted by the footing's Width and
            ' Eccentricity, which hold its plan position.
            Dim stdZ As Double = (maxy + miny) / 2.0
            Dim strdx As Double = (maxx + minx) / 2.0
            Dim drawsizex As Double = (maxx - minx) * BinaryResources.GetDouble(83)
            Dim drawsizey As Double = (maxy - miny) * BinaryResources.GetDouble(83)
            ' isLP must expose X, Y and Z. The box depth scales with the length of that vector.
            Dim drawsizez As Double = BinaryResources.GetDouble(8) * Math.Sqrt(isLP.X ^ 2 + isLP.Y ^ 2 + isLP.Z ^ 2)
            Dim c3 As BoringHelpers.Boring = CountryLookup.DesignSections(idSec).BoringAtX(BinaryResources.GetDouble(8), idL, CountryLookup.Project3D.Sleeves)
            For j As Integer = 1 To c3.Nlayers
                Dim EL1 As Single = c3.EL(j)
                Dim EL2 As Single
                ' Layers are numbered from 1. Each layer runs from its own elevation to the next
                ' layer's, and the last one is given a depth of GetDouble(98) below its top. For
                ' elevations 0, -2 and -5, the first two boxes are 2 and 3 thick.
                If j = c3.Nlayers Then
                    EL2 = c3.EL(j) - BinaryResources.GetDouble(98)
                Else
                    EL2 = c3.EL(j + 1)
                End If
                PlotRenderer.renderBox(strdx + fct.Width, stdZ + fct.Eccentricity, EL1 + fct.Length2, drawsizex, drawsizey, EL1 - EL2, BinaryResources.GetDouble(616), drawsizez, CountryLookup.Project3D.Sleeves(c3.Layers(j).SoilTypeIndex).Color)

            Next

        Next

    End Sub
    ''' <summary>
    ''' Draws deformed bents, then the left and right connections according to their Disabled flags
    ''' alone, whatever HasPrimaryConnection holds.
    ''' </summary>
    Public Sub drawDeformed(ByVal gsurface As Double, ByVal isLP As Object, ByRef inputdisplac As Double, ByVal deformp As Double, ByVal dscale As Double, ByVal qq As Double)

        '------------------------------------------capbeam-pier interface ----------------------------

        For i As Integer = 0 To Me.Bents.Count - 1
            Me.Bents(i).drawDeformed(gsurface, isLP, inputdisplac)
        Next
        If Me.FoundationsDisabled = False Then

        End If
        'continous connection start side option
        If Me.IsLeftDisabled = True Then

        Else
            Me.LeftConnection.drawDeformed(Me.startpoint.X, Me.startpoint.Y, Me.startpoint.Z - gsurface, inputdisplac, isLP)
        End If


        'continous connection end side option
        If Me.IsRightDisabled = True Then

        Else
            Me.RightConnection.drawDeformed(Me.startpoint.X, Me.startpoint.Y, Me.startpoint.Z - gsurface, inputdisplac, isLP)
        End If
    End Sub
#End Region
#Region "Boolean Op"
    ''' <summary>
    ''' Declared without a return type, so it returns True boxed as Object on every call.
    ''' </summary>
    Public Function BoleanDraw()
        Return True
    End Function
#End Region
End Class
