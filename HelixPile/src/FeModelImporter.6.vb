Partial Friend Class FeModelImporter

    Public Sub Import3DpointsoilLoad(ByRef Nload As Integer, ByRef lds As Loads.LoadGroup)
        Dim Px As Double() = New Double(Nload + 0) {}
        Dim py As Double() = New Double(Nload + 0) {}
        Dim Pz As Double() = New Double(Nload + 0) {}
        lds.CalculateAllLoadsAllStages(CountryLookup.Project3D.DesignSections(0), Nload)
        'allocate the max data to the present Nload step
        For i As Integer = 0 To Nload
            If (System.Math.Abs(lds.HorizontalXPrimary(i)) > System.Math.Abs(lds.HorizontalXSecondary(i))) Then
                Px(i) = lds.HorizontalXPrimary(i)
            Else
                Px(i) = lds.HorizontalXSecondary(i)
            End If
            If (System.Math.Abs(lds.HorizontalYPrimary(i)) > System.Math.Abs(lds.HorizontalYSecondary(i))) Then
                py(i) = lds.HorizontalYPrimary(i)
            Else
                py(i) = lds.HorizontalYSecondary(i)
            End If
            If (System.Math.Abs(lds.AxialPrimary(i)) > System.Math.Abs(lds.AxialPrimary(i))) Then
                Pz(i) = -lds.AxialPrimary(i)
            Else
                Pz(i) = -lds.AxialPrimary(i)
            End If
        Next
        'set active/inactive point loads based on value being 0 or larger
        Dim ACtive() As Boolean = New Boolean(Nload + 0) {}

        For i As Integer = 0 To Nload
            If Px(i) <> 0 Or py(i) <> 0 Or Pz(i) <> 0 Then
                ACtive(i) = 1
            End If
        Next
        Dim tmploadpoint As New FEpointloadSoil3D(lds.X, lds.Y, lds.Z, Px, py, Pz, ACtive)
        PointLoads.Add(tmploadpoint)
    End Sub

    ''' <summary>
    ''' Figures out EMAX load and gets scale factors to allow to more easily represent all the load arrows
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub calculateMaxLoadScale()
        Dim EMAX As Double = Pr3D.doesntexist
        Dim Eproj As Double
        For i As Integer = 0 To PlaneLoads.Count - 1
            EMAX = Math.Max(EMAX, PlaneLoads(i).getMaxLoad)
        Next
        For i As Integer = 0 To LinearLoads.Count - 1
            EMAX = Math.Max(EMAX, LinearLoads(i).getMaxLoad)
        Next
        For i As Integer = 0 To PointLoads.Count - 1
            EMAX = Math.Max(EMAX, PointLoads(i).getMaxLoad)
        Next
        For i As Integer = 0 To AreaLoads.Count - 1
            EMAX = Math.Max(EMAX, AreaLoads(i).getMaxLoad)
        Next
        For i As Integer = 0 To walls.Count - 1
            EMAX = Math.Max(EMAX, walls(i).GetMaxLoad)
        Next
        For i As Integer = 0 To Slabs2.Count - 1
            EMAX = Math.Max(EMAX, Slabs2(i).GetMaxLoad)
        Next

        Eproj = Math.Max(Math.Abs(XMin - XMax), Math.Abs(Width - YMax)) / 45
        OffsetX = Math.Max(1, Eproj) / EMAX
        OffsetY = Math.Max(1, Eproj) / 5
    End Sub

    ''' <summary>
    ''' Imports all wall elements from project part 
    ''' </summary>
    ''' <param name="soillayers"></param>
    ''' <param name="Ncount"></param>
    ''' <remarks></remarks>
    Public Sub ImportExcavationWalls(ByRef soillayers As SoilCodeDefaults.SoilCodeSet, ByRef Ncount As Integer)


        For i As Integer = 0 To Project.WallPerimeters.Count - 1

            ''import interface features from retaining structure part
            Dim r_List As New List(Of String)
            '*new method of getting overlying items connections*
            Dim U_soilInterface As Boolean = 0
            Dim tmp_rperimeter As FEperimeter3D
            calculateRinterfaceOptions(U_soilInterface, Project.WallPerimeters(i), tmp_rperimeter)


            Dim w As Integer = 0
            U_soilInterface = 0
            For Each item In Project.WallPerimeters(i).SEGS
                'the key udes continious model is that all wall sections have the same material type and properties
                'and continious lagging panel surfaces along the wall.
                Dim UseContinuous_CodeSection = UseContinuousWallModelForWallSegment(item, Project.WallPerimeters(i))

                Dim activation_steps_ As Boolean() = New Boolean(Project.MaxNumberOfStages()) {}
                item.UpdateActive_FEM(activation_steps_)




                If UseContinuous_CodeSection Then
                    'create one element only in this case

                    Dim Ph As WallDesign.UserPlate = WallDesign.PlateGenerator.GeneratePlate3DfromWallSection(Project.Walls(item.WallSectionIndex), Project.GeneralInfo, Project, "")
                    'Ph.Depth is the thickness of the embedded element

                    Dim m2 As List(Of FEnode3D) = item.Get_Perimeter_FEM(i)
                    Dim vec As Double() = {0, 0, 1}
                    walls.Add(New FEslab3D(item.Tag, m2, Ph.Depth, Ph, Project.ModelProperties.cref_Slab * 10, activation_steps_, True,
                                                       vec, item.Get_v1_v2_FEM))

                    If Project.Anchors.Count > 0 Then
                        walls.Last.renumberSurfaceMeshOrder()
                    End If

                    ImportAreaLoadsToMainWallSegment(item, walls(walls.Count - 1), Nstages, soillayers, Ncount)


                    importHolesonWall(item, walls.Last)

                    If U_soilInterface Then

                        walls.Last.Use_R_soil_interface(UID_Toolkit.Getcode + Project.WallPerimeters(i).Tag)
                        r_List.Add(item.Tag)
                    End If

                    If item.Items.useSingleSection Then
                        AddWallElement3DtoWallSegmentWalls(item, i, Nstages, soillayers,
                                                      Ncount, U_soilInterface, r_List, UID_Toolkit.Getcode + Project.WallPerimeters(i).Tag)
                    End If
                Else
                    'else is considered usually lagging walls which are modelled in a limited fashion currently:
                    'each panel consists of 1-2 elements: lagging panel (or placerd concrete panels) and facade properitdes

                    Dim countelementsBEFORE As Integer = walls.Count - 1
                    Dim excavationcontouridx As Integer = Project.FindMatchingExcavationSurfaceIndexForWallPerimeter(Project.WallPerimeters(i))

                    ImportExcavationWallSegmentWithEmbeddedBeams(item, Project.WallPerimeters(i), w,
                          i, Project, Nstages, excavationcontouridx, Ncount)

                    Dim countelementsAFTER As Integer = walls.Count - 1
                    If countelementsAFTER > countelementsBEFORE Then
                        If U_soilInterface Then
                            For R = countelementsBEFORE + 1 To countelementsAFTER
                                walls(R).Use_R_soil_interface(UID_Toolkit.Getcode + Project.WallPerimeters(i).Tag)
                                r_List.Add(walls(R).tag)
                            Next
                        End If


                    End If
                End If

                w = w + 1
            Next
            If U_soilInterface Then
                InterfaceGroups.Add(New InterfaceGroupFE3D(UID_Toolkit.Getcode + Project.WallPerimeters(i).Tag, tmp_rperimeter, r_List))
            End If


            AddWallAdditionalElementConnections(i)

            'now after importing the  wall elements connect their HANDLE nodes as needed
            For j As Integer = 0 To Project.WallPerimeters(i).SEGS.Count - 1
                Dim UseContinuous_CodeSection = UseContinuousWallModelForWallSegment(Project.WallPerimeters(i).SEGS(j), Project.WallPerimeters(i))
                If UseContinuous_CodeSection Then
                    addWallPerimeterConnections(i, j)
                End If

            Next

        Next
    End Sub

    Sub AddWallAdditionalElementConnections(ByRef i As Integer)
        'obj.Associated_element_name,obj.connection
        'connectionType = category,start_or_end
        Dim Rkr As Double = 30 / Pr3D.DEFAULT_FEM_SPRING_SCALE_FACTOR 'slab to wall nominal normal spring to partially fix rotation of joint in x and y direction as well, should also add the option to have an extensional and a shear virtual member.

        Dim Rinterface_sprint As Double = 5 / Pr3D.DEFAULT_FEM_SPRING_SCALE_FACTOR


        For j As Integer = 0 To Project.WallPerimeters(i).SEGS.Count - 1
            Dim UseContinuous_CodeSection = UseContinuousWallModelForWallSegment(Project.WallPerimeters(i).SEGS(j), Project.WallPerimeters(i))
            If UseContinuous_CodeSection Then

                'Import wall perimeters
                Dim wseg As WallModel.WallSegment = Project.WallPerimeters(i).SEGS(j)
                Dim connected2elementslist As New List(Of String)

                'FIRST consider connections to other elements from the same subcategory
                'subcategory 1: 3D plate-slab -wall

                For Each conn_1 As WallModel.WallSegment2 In wseg.SEGS

                    Dim w_element_name As String = conn_1.Tag
                    Dim rotationalStiffness = Rkr

                    'connection is at top
                    Dim cUrrentSLABFE As FEslab3D = getComponent(conn_1.Tag)
                    Dim otherSLABFE As FEslab3D
                    Dim SECOND_ELEMENT_NAME As String = ""

                    Select Case conn_1.TOP_CONNECTION_TYPE
                        Case 1 '-one to one connection
                            SECOND_ELEMENT_NAME = conn_1.TOP_CONNECTED_ITEM_TAG
                        Case 2 '-one to many
                            SECOND_ELEMENT_NAME = conn_1.TOP_CONNECTED_ITEM_TAG
                            otherSLABFE = getComponent(SECOND_ELEMENT_NAME)
                    End Select

                    If SECOND_ELEMENT_NAME <> "" And Not otherSLABFE Is Nothing Then
                        Dim tag1 As String = w_element_name + NotationSplit + SECOND_ELEMENT_NAME
                        Dim tag2 As String = SECOND_ELEMENT_NAME + NotationSplit + w_element_name

                        If connected2elementslist.Contains(tag1) = False And connected2elementslist.Contains(tag2) = False Then
                            'add them both on the list for later checking
                            connected2elementslist.Add(tag1)
                            connected2elementslist.Add(tag2)

                            If conn_1.ConnectionTopFixityType > 0 Then
                                Select Case wseg.ConnectionStartFixityType()
                                    Case 1
                                        rotationalStiffness = Rkr
                                    Case 2
                                        rotationalStiffness = Rinterface_sprint
                                End Select
                            End If
                            'assign connections on bot and top SLABS 
                            '- this will eventually connect the plates accordingly in the SECOND Stage, after all elements have been imported
                            cUrrentSLABFE.addSlabToSlabConnection(SECOND_ELEMENT_NAME, 2, 30 / Pr3D.DEFAULT_FEM_SPRING_SCALE_FACTOR, 30 / Pr3D.DEFAULT_FEM_SPRING_SCALE_FACTOR,
                                                                  30 / Pr3D.DEFAULT_FEM_SPRING_SCALE_FACTOR, rotationalStiffness, rotationalStiffness, rotationalStiffness)
                        End If
                    End If

                    'connection is at bot
                    SECOND_ELEMENT_NAME = ""
                    Select Case conn_1.BOT_CONNECTION_TYPE
                        Case 1 '-one to one connection
                            SECOND_ELEMENT_NAME = conn_1.BOT_CONNECTED_ITEM_TAG
                        Case 2 '-one to many
                            SECOND_ELEMENT_NAME = conn_1.BOT_CONNECTED_ITEM_TAG
                            otherSLABFE = getComponent(SECOND_ELEMENT_NAME)
                    End Select

                    If SECOND_ELEMENT_NAME <> "" And Not otherSLABFE Is Nothing Then
                        Dim tag1 As String = w_element_name + NotationSplit + SECOND_ELEMENT_NAME
                        Dim tag2 As String = SECOND_ELEMENT_NAME + NotationSplit + w_element_name

                        If connected2elementslist.Contains(tag1) = False And connected2elementslist.Contains(tag2) = False Then
                            'add them both on the list for later checking
                            connected2elementslist.Add(tag1)
                            connected2elementslist.Add(tag2)


                            If conn_1.ConnectionBotFixityType > 0 Then
                                Select Case wseg.ConnectionStartFixityType()
                                    Case 1
                                        rotationalStiffness = Rkr
                                    Case 2
                                        rotationalStiffness = Rinterface_sprint
                                End Select
                            End If


                            'assign connections on bot and top SLABS 
                            '- this will eventually connect the plates accordingly in the SECOND Stage, after all elements have been imported
                            cUrrentSLABFE.addSlabToSlabConnection(SECOND_ELEMENT_NAME, 2, 30 / Pr3D.DEFAULT_FEM_SPRING_SCALE_FACTOR, 30 / Pr3D.DEFAULT_FEM_SPRING_SCALE_FACTOR,
                                                                  30 / Pr3D.DEFAULT_FEM_SPRING_SCALE_FACTOR, rotationalStiffness, rotationalStiffness, rotationalStiffness)
                        End If
                    End If
                Next
            End If
        Next
    End Sub
    Sub addWallPerimeterConnections(ByRef i As Integer, ByRef j As Integer)
        'Import wall perimeters
        Dim Rkr As Double = 30 / Pr3D.DEFAULT_FEM_SPRING_SCALE_FACTOR 'slab to wall nominal normal spring to partially fix rotation of joint in x and y direction as well, should also add the option to have an extensional and a shear virtual member.

        Dim Rinterface_sprint As Double = 5 / Pr3D.DEFAULT_FEM_SPRING_SCALE_FACTOR 'Rkr_realworld


        Dim wseg As WallModel.WallSegment = Project.WallPerimeters(i).SEGS(j)

        Dim curItemHandle As HelixPile.FEslab3D = getComponent(wseg.Tag)

        'obtain the wall perimeters this wall segment is connected to!
        'then obtain the the connecting element and use just a spring 
        ' Create rotational springs Kr=0- pinned, Kr>0- euro code(Kr=10s/kNm/rad), Kr=3s- 20'Rkr' flexible,Kr=1s or Kr=20 =>  rigid-fixed,
        'default Kr connection value = 30 to fake rigid fixity- to connect SG to Pc and Tf
        '
        'FIRST consider connections to other elements from the same subcategory (fully fixed rotations)
        'third connecting the wall to the structure (free rotations, unless fixed with rigid plpates welded to the wall)
        '3 springs
        'get connecting segments based on nodes
        Dim ListOfconnectingWallsST As List(Of Integer) = Project.WallPerimeters(i).ReturnWallSegmentsConnectedToNodeIndxList(wseg.EndNodeId(), wseg.IsVar2(), j)

        'also remove non-visible items from connected elements' list
        If Not ListOfconnectingWallsST Is Nothing Then
            If ListOfconnectingWallsST.Count > 0 Then
                For kc As Integer = ListOfconnectingWallsST.Count - 1 To 0 Step -1
                    If UseContinuousWallModelForWallSegment(Project.WallPerimeters(i).SEGS(ListOfconnectingWallsST(kc)),
                                                             Project.WallPerimeters(i)) = 0 Then

                        ListOfconnectingWallsST.RemoveAt(kc)
                    End If
                Next
            End If
        End If

        Dim Rwall As WallDesign.Wall = Project.ReturnWallSectionFromWallSegment(wseg, i)
        If Not Rwall Is Nothing Then
            Rkr = Rwall.ReturnKrWallConnections(Project.GeneralInfo)
        End If


        If wseg.ConnectionEndFixityType() = 1 And wseg.ConnectionStartFixityType() = 1 Then
            For Each itemCNST As Integer In ListOfconnectingWallsST
                'add connection both perimeter with other segments and other segments with current segment.
                'type 1 connection (same items on both directions N2 on N1 n connection and N1 on start of other connection)
                curItemHandle.addSlabToSlabConnection(Project.WallPerimeters(i).SEGS(itemCNST).Tag, 2, 30 / Pr3D.DEFAULT_FEM_SPRING_SCALE_FACTOR, 30 / Pr3D.DEFAULT_FEM_SPRING_SCALE_FACTOR,
                                                      30 / Pr3D.DEFAULT_FEM_SPRING_SCALE_FACTOR, Rkr, Rkr, Rkr)

                'we also need to connect our special fixed rigid rotation connections in the current perimeter to the ajd. elements:
                If wseg.SEGS.Count > 0 Then
                    AddWallElementSideConnections(wseg, Project.WallPerimeters(i).SEGS(itemCNST), Rkr, i)
                End If

            Next
        Else


            For Each itemCNST As Integer In ListOfconnectingWallsST
                'if not both nodes are rigidly connected
                'get adjacent element on connecting the two wall segments:
                '(the walls have opposing connections at i_start_end and i_start_end+1)
                Dim Rconnection As Double = Rkr
                Dim customConnection As WallModel.Connection = Nothing
                Dim rigid_continiuous As Boolean = 0
                If Project.WallPerimeters(i).SEGS(itemCNST).StartNodeId() = wseg.StartNodeId() Or Project.WallPerimeters(i).SEGS(itemCNST).EndNodeId() = wseg.StartNodeId() Then 'else ignore as connection only with A is enough
                    If wseg.ConnectionStartFixityType() > 0 Then 'lagging-piers 
                        Select Case wseg.ConnectionStartFixityType()
                            Case 1 'pinned
                                Rconnection = Rkr
                            Case 2 'custom

                                Rconnection = Rinterface_sprint

                            Case 3 'rigid


                                customConnection = Project.WallPerimeters(i).SEGS(itemCNST).StartConnection.clone()
                                rigid_continiuous = True
                        End Select
                    End If
                End If
                If Project.WallPerimeters(i).SEGS(itemCNST).StartNodeId() = wseg.EndNodeId() Or Project.WallPerimeters(i).SEGS(itemCNST).EndNodeId() = wseg.EndNodeId() Then 'else ignore as connection only with A is enough
                    If wseg.ConnectionEndFixityType() > 0 Then
                        Select Case wseg.ConnectionEndFixityType()
                            Case 1 'pinned
                                Rconnection = Rkr
                            Case 2 'custom
                                Rconnection = Rinterface_sprint
                            Case 3 'rigid
                                customConnection = Project.WallPerimeters(i).SEGS(itemCNST).EndConnection.clone()
                                rigid_continiuous = True
                        End Select
                    End If
                End If

                If rigid_continiuous = False Then ' cant be pinned virtual and pinned connection at the same time... can be pinned edge to edge...
                    curItemHandle.addSlabToSlabConnection(Project.WallPerimeters(i).SEGS(itemCNST).Tag, 2, 30 / Pr3D.DEFAULT_FEM_SPRING_SCALE_FACTOR, 30 / Pr3D.DEFAULT_FEM_SPRING_SCALE_FACTOR,
                                                          30 / Pr3D.DEFAULT_FEM_SPRING_SCALE_FACTOR, Rconnection, Rconnection, Rconnection)
                    If wseg.SEGS.Count > 0 Then
                        AddWallElementSideConnections(wseg, Project.WallPerimeters(i).SEGS(itemCNST), Rconnection, i)
                    End If
                Else
                    curItemHandle.addSlabToSlabConnection(Project.WallPerimeters(i).SEGS(itemCNST).Tag, 2, customConnection.StiffnessX, customConnection.StiffnessY, customConnection.StiffnessZ,
                                                          customConnection.KxROT, customConnection.kyROT, customConnection.KzROT)
                    If wseg.SEGS.Count > 0 Then
                        AddWallElementSideConnections(wseg, Project.WallPerimeters(i).SEGS(itemCNST), customConnection, i)
                    End If
                End If

            Next
        End If
    End Sub

    Sub AddLaggingWallItemsConnection(ByRef ref_FEM As WallModel.WallSegment, ByRef Tperimeter As WallModel.WallPerimeter, ByRef i As Integer, ByRef cur_soil As List(Of PairItemModule.PairItemSelection),
                                      SidePositive As Boolean, ByRef JJ As Integer)
        Dim ListOfconnectingWallsST As List(Of Integer)
        If SidePositive Then
            ListOfconnectingWallsST = Tperimeter.ReturnWallSegmentsConnectedToNodeIndxList(ref_FEM.StartNodeId(), ref_FEM.IsVar1(), i)
        Else
            ListOfconnectingWallsST = Tperimeter.ReturnWallSegmentsConnectedToNodeIndxList(ref_FEM.EndNodeId(), ref_FEM.IsVar2(), i)
        End If
        If ListOfconnectingWallsST Is Nothing Then
            Exit Sub
        End If
        If ListOfconnectingWallsST.Count = 0 Then
            Exit Sub ' no additional connections detected
        End If
        ReturnGenerericListMatchingWallTag(GenericBeams, ref_FEM.Tag)
        Dim Tstart3 As SlabReinforcement.SlabPoint = ref_FEM.GetStartVertexNode3D(CountryLookup.Project3D.Nodes, CountryLookup.Project3D.Connectors)
        Dim Tend3 As SlabReinforcement.SlabPoint = ref_FEM.GetEndVertexNode3D(CountryLookup.Project3D.Nodes, CountryLookup.Project3D.Connectors)
        Dim listoflaggingpanels As List(Of FEslab3D)
        If SidePositive Then
            listoflaggingpanels = ListOfLaggingPanelsMatchingNodePlan(Tstart3, cur_soil(i))
        Else
            listoflaggingpanels = ListOfLaggingPanelsMatchingNodePlan(Tend3, cur_soil(i))
        End If
        'now there may be more than one walls data here as they were collapseed inh the coulm save information

        Dim Rwall As WallDesign.Wall = Project.ReturnWallSectionFromWallSegment(ref_FEM, JJ)

        Dim KrWall As Double = 20 / Pr3D.DEFAULT_FEM_SPRING_SCALE_FACTOR
        Dim KrInterfaceLagging As Double = 20 / Pr3D.DEFAULT_FEM_SPRING_SCALE_FACTOR

        If Not Rwall Is Nothing Then
            KrWall = Rwall.ReturnKrWallConnections(Project.GeneralInfo)
        End If

        Dim objConnectionMultiplier As Double
        Dim VirtualConnectionKrMainWall As Double = KrWall * objConnectionMultiplier

        For Each tindx As Integer In ListOfconnectingWallsST

            Dim currentSegment As WallModel.WallSegment = Tperimeter.SEGS(tindx)
            If UseContinuousWallModelForWallSegment(currentSegment, Tperimeter) Then
                Dim cUrrentSLABFE As FEslab3D = getComponent(currentSegment.Tag)
                For Each lp In listoflaggingpanels
                    lp.addSlabToSlabConnection(cUrrentSLABFE.tag, 2, KrInterfaceLagging, KrInterfaceLagging, KrInterfaceLagging, VirtualConnectionKrMainWall, VirtualConnectionKrMainWall, VirtualConnectionKrMainWall)
                Next
            Else
                Dim cSGSTART3 As SlabReinforcement.SlabPoint = currentSegment.GetStartVertexNode3D(CountryLookup.Project3D.Nodes, CountryLookup.Project3D.Connectors)
                Dim cSge3END As SlabReinforcement.SlabPoint = currentSegment.GetEndVertexNode3D(CountryLookup.Project3D.Nodes, CountryLookup.Project3D.Connectors)
                Dim listoflaggingpanelsCURRENT As List(Of FEslab3D)
                If SidePositive Then
                    listoflaggingpanelsCURRENT = ListOfLaggingPanelsMatchingNodePlan(cSge3END, cur_soil(tindx))
                Else
                    listoflaggingpanelsCURRENT = ListOfLaggingPanelsMatchingNodePlan(cSGSTART3, cur_soil(tindx))
                End If

                If Not listoflaggingpanelsCURRENT Is Nothing Then
                    For Each cfel In listoflaggingpanels
                        For Each clfl In listoflaggingpanelsCURRENT

                            If FEslabs3DhaveMatchingJoints(cfel, clfl, True) Then
                                cfel.addSlabToSlabConnection(clfl.tag, 2, KrInterfaceLagging, KrInterfaceLagging, KrInterfaceLagging, VirtualConnectionKrMainWall, VirtualConnectionKrMainWall, VirtualConnectionKrMainWall)
                            End If
                        Next
                    Next
                End If
            End If

        Next
    End Sub
    Sub AddLaggingWallItemsConnectionDirect(ByRef ref_FEM As WallModel.WallSegment, ByRef Tperimeter As WallModel.WallPerimeter, ByRef i As Integer,
                                      ByRef cur_soil As List(Of PairItemModule.PairItemSelection),
                                      SidePositive As Boolean, ByRef tindx As Integer, ByRef t2INdx As Integer)

        ReturnGenerericListMatchingWallTag(GenericBeams, ref_FEM.Tag)
        Dim Tstart3 As SlabReinforcement.SlabPoint = ref_FEM.GetStartVertexNode3D(CountryLookup.Project3D.Nodes, CountryLookup.Project3D.Connectors)
        Dim Tend3 As SlabReinforcement.SlabPoint = ref_FEM.GetEndVertexNode3D(CountryLookup.Project3D.Nodes, CountryLookup.Project3D.Connectors)
        Dim listoflaggingpanelsCURRENT As List(Of FEslab3D)
        If SidePositive Then
            listoflaggingpanelsCURRENT = ListOfLaggingPanelsMatchingNodePlan(Tstart3, cur_soil(i))
        Else
            listoflaggingpanelsCURRENT = ListOfLaggingPanelsMatchingNodePlan(Tend3, cur_soil(i))
        End If

        Dim Rwall As WallDesign.Wall = Project.ReturnWallSectionFromWallSegment(ref_FEM, t2INdx)

        Dim KrWall As Double = 20 / Pr3D.DEFAULT_FEM_SPRING_SCALE_FACTOR
        Dim KrInterfaceLagging As Double = 20 / Pr3D.DEFAULT_FEM_SPRING_SCALE_FACTOR

        If Not Rwall Is Nothing Then
            KrWall = Rwall.ReturnKrWallConnections(Project.GeneralInfo)
        End If


        Dim currentSegment As WallModel.WallSegment = Tperimeter.SEGS(tindx)
        If UseContinuousWallModelForWallSegment(currentSegment, Tperimeter) Then
            Dim cUrrentSLABFE As FEslab3D = getComponent(currentSegment.Tag)
            For Each lp In listoflaggingpanelsCURRENT
                lp.addSlabToSlabConnection(cUrrentSLABFE.tag, 2, KrInterfaceLagging, KrInterfaceLagging, KrInterfaceLagging, KrWall, KrWall, KrWall)
            Next
        Else
            Dim cSGSTART3 As SlabReinforcement.SlabPoint = currentSegment.GetStartVertexNode3D(CountryLookup.Project3D.Nodes, CountryLookup.Project3D.Connectors)
            Dim cSge3END As SlabReinforcement.SlabPoint = currentSegment.GetEndVertexNode3D(CountryLookup.Project3D.Nodes, CountryLookup.Project3D.Connectors)
            Dim listoflaggingpanels As List(Of FEslab3D)
            If SidePositive Then
                listoflaggingpanels = ListOfLaggingPanelsMatchingNodePlan(cSge3END, cur_soil(tindx))
            Else
                listoflaggingpanels = ListOfLaggingPanelsMatchingNodePlan(cSGSTART3, cur_soil(tindx))
            End If

            If Not listoflaggingpanels Is Nothing Then
                For Each cfel In listoflaggingpanelsCURRENT
                    For Each clfl In listoflaggingpanels

                        If FEslabs3DhaveMatchingJoints(cfel, clfl, True) Then
                            cfel.addSlabToSlabConnection(clfl.tag, 2, KrInterfaceLagging, KrInterfaceLagging, KrInterfaceLagging, KrWall, KrWall, KrWall)
                        End If
                    Next
                Next
            End If
        End If


    End Sub

    Function ListOfLaggingPanelsMatchingNodePlan(ByRef Tstart3 As SlabReinforcement.SlabPoint, ByRef cur_soil As PairItemModule.PairItemSelection) As List(Of FEslab3D)
        If cur_soil.ItemId < 0 Then Return Nothing
        If cur_soil.StartValue < 0 Then Return Nothing

        Dim SearchList As New List(Of FEslab3D)
        For j As Integer = cur_soil.ItemId To cur_soil.StartValue

            For i As Integer = 0 To walls(j).PerimeterX.GetUpperBound(0)

                Dim cNode As New SlabReinforcement.SlabPoint With {.X = walls(j).PerimeterX(i), .Y = walls(j).PerimeterY(i), .Z = walls(j).PerimeterZ(i)}
                If GeometryHelpers.NodesMatchPlan(Tstart3, cNode, True) Then
                    SearchList.Add(walls(j))
                    Exit For
                End If

            Next
        Next

        Return SearchList
    End Function
    Sub AddConnectionToOverlappingFESLABS(ByRef SLBcn As FEslab3D, ByRef SLBTOADD As FEslab3D, ByRef connection_type As Integer, ByRef Kx As Double, ByRef Ky As Double, ByRef Kz As Double, ByRef KxxROT As Double, ByRef KyyROT As Double, ByRef KzzROT As Double)

        If FEslabs3DhaveMatchingJoints(SLBcn, SLBTOADD, True) Then
            SLBcn.addSlabToSlabConnection(SLBTOADD.tag, connection_type, Kx, Ky, Kz, KxxROT, KyyROT, KzzROT)
        End If

    End Sub

    ' Joins the names of two connected elements into the key of the pair (both orders are listed, so each pair is joined once);
    ' a character that element names do not use.
    Private Const NotationSplit As String = "|"

    ' A segment is imported as one plate when all its items take one section, or when the model keeps every wall
    ' segment as a single item: the same test that WallSegment.Get_Perimeter_FEM makes for the plate's outline.
    Private Function UseContinuousWallModelForWallSegment(ByRef segment As WallModel.WallSegment, ByRef perimeter As WallModel.WallPerimeter) As Boolean
        Return segment.Items.useSingleSection OrElse Project.ModelProperties.ModelWallSegmentsAsSingleItems
    End Function
End Class
''' <summary>
''' Defaults of the 3D FE model import: the scale that the nominal connection and interface spring stiffnesses
''' (20, 30, 5 ...) are divided by (1: the nominal values as they stand), and the start of the running maximum
''' of the load arrows, a small positive value so that a model without loads keeps a finite arrow scale.
''' </summary>
Friend Module Pr3D
    Public Const DEFAULT_FEM_SPRING_SCALE_FACTOR As Double = 1.0
    Public Const doesntexist As Double = 0.000001
End Module

''' <summary>
''' The code put before a perimeter's tag to name the soil-interface region that ties the perimeter's wall plates
''' to its InterfaceGroupFE3D: one fixed code, so that the plates and the group name the same region, and the region
''' never takes the perimeter's own tag.
''' </summary>
Friend Module UID_Toolkit
    Public Function Getcode() As String
        Return "RI_"
    End Function
End Module
