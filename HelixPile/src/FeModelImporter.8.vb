' Turns the project's walers, anchors and excavation support elements into finite-element objects
' and attaches the springs that tie them to walls, slabs and each other. Walers become
' FEgenericBeam3D entries in SecondaryBeams. Each takes stiffness from its own SetFEMProperties,
' then gets a mesh refinement, a sideways offset and end springs to neighbouring walers. A shared
' list of tag pairs keeps each waler-to-waler joint from being added twice. Anchors and
' tieback-type support elements become FEtieback3D entries in Tiebacks, or FEanchor3D entries in
' Anchors when an end tag exists, while piles and struts route their user-defined connections
' through AddBeamFEconnectionToElement.
Partial Friend Class FeModelImporter
    Public Sub ImportWalers()
        ' Runs once over the whole waler list, before the loop reads any waler's extension and
        ' neighbour data.
        WalerAnalysis.Waler.CheckConnectionsToOtherWalers(Project.Walers)
        ' Holds both orderings of every waler tag pair already joined, and lives across all loop
        ' iterations. So when waler A extends to B and B later extends back to A, B finds both
        ' strings and its duplicate springs are skipped.
        Dim checkConnectionsString As New List(Of String)
        Dim Nbeams As Integer
        Dim SList As List(Of NodeTools.Node)
        Dim angle As Double
        Dim iskipwaler() As Boolean
        ' Each pass builds one waler beam; the loop bounds and step come from BinaryResources
        ' lookups.
        For i = BinaryResources.GetInt(1) To Project.Walers.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
            For j = BinaryResources.GetInt(1) To Project.Walers(i).WP_Index - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                Nbeams += Project.WallPerimeters(Project.Walers(i).WP_Index).SEGS.Count
            Next
            Nbeams += Project.Walers(i).WS_Index
            SList = New List(Of NodeTools.Node)
            ' The two returned nodes become the beam's end points: the entry at GetInt(1) is used
            ' as the first end and the entry at GetInt(0) as the second, everywhere in this pass.
            SList = Project.Walers(i).GetStartEndNodes(Project.Nodes, Project.Connectors, Project.WallPerimeters, Project.Walers, BinaryResources.GetInt(0) <> 0)
            If SList Is Nothing Then i = i
            If SList(BinaryResources.GetInt(1)).Z < BinaryResources.GetDouble(88) Then i = i
            ' The plan angle of the line between the two end nodes later splits the
            ' wall-connection stiffness into its two components.
            angle = GeometryHelpers.FindAnglefromX(SList(BinaryResources.GetInt(1)), SList(BinaryResources.GetInt(0)))
            'angle is measured between start and end node of element GROUP
            ReDim iskipwaler(Project.MaxNumberOfStages() + BinaryResources.GetInt(0) - 1)
            ' Copies the waler's per-stage active flags into the freshly sized array. The waler's
            ' IsActive upper bound must not exceed the array's, or indexing past it throws.
            For j = BinaryResources.GetInt(1) To Project.Walers(i).IsActive.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                iskipwaler(j) = Project.Walers(i).IsActive(j)
            Next
            ' The section graphic comes from the waler's WL_Index. Every later call on
            ' SecondaryBeams in this pass uses the same count-relative index, so stiffness,
            ' springs, refinement and offset all land on one entry.
            SecondaryBeams.Add(New FEgenericBeam3D(Project.Walers(i).Tag, BinaryResources.GetInt(0), SList(BinaryResources.GetInt(1)).X, SList(BinaryResources.GetInt(1)).Y, SList(BinaryResources.GetInt(1)).Z, SList(BinaryResources.GetInt(0)).X, SList(BinaryResources.GetInt(0)).Y, SList(BinaryResources.GetInt(0)).Z, iskipwaler, getWalerSectionTo3Dgraphics(Project.Walers(i).WL_Index), BinaryResources.GetInt(1) <> 0))
            Dim EaValue As Double, EA As Double, EI As Double, EA_Grout As Double, Cgrout As Double, kx As Double, qq As Double, cBast As Double, EAtieb As Double
            Try
                ' Fills the stiffness values by reference. If it throws, the catch substitutes
                ' fixed lookup values so the beam still receives properties; Cgrout and cBast are
                ' not assigned in that fallback.
                Project.Walers(i).SetFEMProperties(Project, EaValue, EI, kx, EA, EA_Grout, qq, Cgrout, cBast, EAtieb)
            Catch ex As Exception
                EaValue = BinaryResources.GetDouble(9)
                EA = BinaryResources.GetDouble(2787)
                EA_Grout = BinaryResources.GetDouble(3173)
                EI = BinaryResources.GetDouble(304)
                kx = BinaryResources.GetDouble(304)
                qq = BinaryResources.GetDouble(710)
                EAtieb = BinaryResources.GetDouble(5)
            End Try
            SecondaryBeams(SecondaryBeams.Count - BinaryResources.GetInt(0)).ModifyProperties(EA, EA_Grout, EaValue, EI, kx, qq, BinaryResources.GetDouble(12), Cgrout)
            ' Dsearch is passed both as the base spring stiffness and, separately, as an argument
            ' of its own in the wall-connection calls below. deltaangleallow fills two further
            ' positions and Dstaypropagate the last.
            Dim Dsearch As Double = BinaryResources.GetDouble(3034)
            Dim deltaangleallow As Double = BinaryResources.GetDouble(9)
            Dim Dstaypropagate As Double = BinaryResources.GetDouble(86)
            ' The plan angle is shifted by a fixed lookup offset before the projection below.
            angle += BinaryResources.GetDouble(84)
            ' Projects Dsearch on the shifted angle to give the x and y spring components, each
            ' clamped from below by the same lookup minimum so neither spring vanishes. For a
            ' shifted angle whose cosine is 1, kx equals Dsearch, the sine is 0, and ky falls to
            ' that minimum.
            Dim kxconnections As Double = Math.Max(Math.Abs(Dsearch * Math.Cos(angle)), BinaryResources.GetDouble(ArgSlotSeventeen))
            Dim kyconnections As Double = Math.Max(Math.Abs(Dsearch * Math.Sin(angle)), BinaryResources.GetDouble(ArgSlotSeventeen))
            ' Applies only when the section type is 0 and the waler's design load has the matching
            ' lookup type; both components are then replaced.
            If Project.Walers(i).WalerSectionType = 0 AndAlso Project.DesignLoads(Project.Walers(i).WL_Index).Type = BinaryResources.GetInt(0) Then
                kxconnections = Dsearch 'for rigid connection I am setting the springs to be axially rigid not to mess up the sectional forces
                kyconnections = Dsearch
            End If
            ' Wall connections are built only when OffsetFromWallType is 0; other offset types get
            ' no wall springs here.
            If Project.Walers(i).OffsetFromWallType = 0 Then
                ' A non-continuous wall segment is modelled as separate generic beams, so the
                ' waler is sprung to every beam whose WallSegmentTag equals the segment tag.
                If Not UseContinuousWallModelForWallSegment(Project.WallPerimeters(Project.Walers(i).WP_Index).SEGS(Project.Walers(i).WS_Index), Project.WallPerimeters(Project.Walers(i).WP_Index)) Then
                    Dim fblist As List(Of FEgenericBeam3D) = ReturnGenerericListMatchingWallTag(GenericBeams, Project.WallPerimeters(Project.Walers(i).WP_Index).SEGS(Project.Walers(i).WS_Index).Tag)
                    ' Nothing comes back when GenericBeams is null or empty; an empty match list
                    ' simply adds no springs.
                    If fblist IsNot Nothing Then
                        For Each fb As FEgenericBeam3D In fblist
                            SecondaryBeams(SecondaryBeams.Count - BinaryResources.GetInt(0)).addBeamToBeamConnectionSprings(fb.tag, kxconnections, kyconnections, Dsearch, deltaangleallow, deltaangleallow, Dstaypropagate)
                        Next
                    End If
                Else
                    ' For a continuous wall the waler connects to a slab-type item, by default the
                    ' whole segment's tag.
                    Dim walerseg As String = Project.WallPerimeters(Project.Walers(i).WP_Index).SEGS(Project.Walers(i).WS_Index).Tag
                    ' When the segment has sub-items, the first item found at the waler's
                    ' elevation replaces the default tag unless its index is -1. Otherwise the
                    ' segment tag stays.
                    If Project.WallPerimeters(Project.Walers(i).WP_Index).SEGS(Project.Walers(i).WS_Index).SEGS.Count > BinaryResources.GetInt(1) Then
                        Dim index As List(Of Integer) = Project.WallPerimeters(Project.Walers(i).WP_Index).SEGS(Project.Walers(i).WS_Index).ListOfItemsAtElevation(Project.Walers(i).Elevation, Project, Project.Walers(i).WP_Index)
                        If index.Count > BinaryResources.GetInt(1) Then
                            Dim itemIndex As Integer = index(BinaryResources.GetInt(1))
                            If itemIndex <> -1 Then
                                walerseg = Project.WallPerimeters(Project.Walers(i).WP_Index).SEGS(Project.Walers(i).WS_Index).SEGS(index(BinaryResources.GetInt(1))).Tag
                            End If
                        End If
                    End If
                    SecondaryBeams(SecondaryBeams.Count - BinaryResources.GetInt(0)).addBeamToSlabConnection(walerseg, BinaryResources.GetInt(3), kxconnections, kyconnections, Dsearch, deltaangleallow, deltaangleallow, Dstaypropagate)
                End If
            End If
            If CountryLookup.Project3D.GeneralInfo.UnitSystem = BinaryResources.GetInt(0) Then
                ' The mesh refinement is cref_Beam scaled by one of two lookup factors, chosen by
                ' the project's unit system.
                SecondaryBeams(SecondaryBeams.Count - BinaryResources.GetInt(0)).addMeshRefinement(Project.ModelProperties.cref_Beam * BinaryResources.GetDouble(43))
            Else
                SecondaryBeams(SecondaryBeams.Count - BinaryResources.GetInt(0)).addMeshRefinement(Project.ModelProperties.cref_Beam * BinaryResources.GetDouble(9))
            End If
            ' The offset distance is a lookup base plus the waler depth divided by a lookup
            ' divisor; cap beams use a fixed lookup value instead.
            Dim ballastheight As Double = BinaryResources.GetDouble(82) + getWalerDepth(Project.Walers(i).WL_Index) / BinaryResources.GetDouble(11)
            If Project.Walers(i).IsCapBeam Then ballastheight = BinaryResources.GetDouble(8)
            ' (ay, ax) is (dy, -dx) for the line from the first to the second node, which is
            ' perpendicular to that line in plan since dx*dy + dy*(-dx) = 0. For dx = 3 and dy =
            ' 4, ay:ax is 4:-3. Dividing by anorm, whose sum includes az, makes the whole vector
            ' ballastheight long.
            Dim ay = SList(BinaryResources.GetInt(0)).Y - (SList(BinaryResources.GetInt(1)).Y)
            Dim ax = -((SList(BinaryResources.GetInt(0)).X) - (SList(BinaryResources.GetInt(1)).X))
            Dim az = BinaryResources.GetDouble(8)
            Dim anorm = Math.Sqrt(ay ^ BinaryResources.GetDouble(11) + ax ^ BinaryResources.GetDouble(11) + az ^ BinaryResources.GetDouble(11))
            ' The same offset is applied at both ends, so the whole beam shifts sideways without
            ' rotating.
            SecondaryBeams(SecondaryBeams.Count - BinaryResources.GetInt(0)).ModifyOffset(ay * ballastheight / anorm, ax * ballastheight / anorm, az * ballastheight / anorm, ay * ballastheight / anorm, ax * ballastheight / anorm, az * ballastheight / anorm)
            'current functionality: joint at the waler ends
            Dim Dbetweenwalers As Double = BinaryResources.GetDouble(407)
            ' Both orderings of the two tags are built, joined by a decoded separator, so the
            ' duplicate check works whichever waler of a pair is processed first.
            Dim WalerTag1 As String = ""
            Dim WalerTag2 As String = ""
            ' An explicit start extension takes precedence; only without one is a neighbouring
            ' waler searched by index.
            If Project.Walers(i).HasExtensionStart(Project.Walers) Then
                WalerTag1 = Project.Walers(i).Tag & TextDecoder.Decode("", 59908) & Project.Walers(i).ExtendStartToWalerTag
                WalerTag2 = Project.Walers(i).ExtendStartToWalerTag & TextDecoder.Decode("", 59908) & Project.Walers(i).Tag
                If checkConnectionsString.Contains(WalerTag1) = False And checkConnectionsString.Contains(WalerTag2) = False Then
                    checkConnectionsString.Add(WalerTag1)
                    checkConnectionsString.Add(WalerTag2)
                    Dim kzendconnections As Double = BinaryResources.GetDouble(9)
                    ' A fixed start connection swaps the default rotational value for a second
                    ' lookup value.
                    If Project.Walers(i).ConnectionStartIsFixed Then
                        kzendconnections = BinaryResources.GetDouble(314)
                    End If
                    ' Dbetweenwalers fills the three translational positions and kzendconnections
                    ' the three rotational ones, matching the order used in
                    ' AddBeamFEconnectionToElement.
                    SecondaryBeams(SecondaryBeams.Count - BinaryResources.GetInt(0)).addBeamToBeamConnectionSprings(Project.Walers(i).ExtendStartToWalerTag, Dbetweenwalers, Dbetweenwalers, Dbetweenwalers, kzendconnections, kzendconnections, kzendconnections)
                End If
            Else
                ' A result below the lookup threshold means there is no neighbour at the start,
                ' and no joint is added.
                Dim startIndex As Integer = Project.Walers(i).GetStartWalerIndex(Project.Walers, BinaryResources.GetInt(1) <> 0)
                If startIndex >= BinaryResources.GetInt(1) Then
                    WalerTag1 = Project.Walers(i).Tag & TextDecoder.Decode("", 59908) & Project.Walers(startIndex).Tag
                    WalerTag2 = Project.Walers(startIndex).Tag & TextDecoder.Decode("", 59908) & Project.Walers(i).Tag
                    If checkConnectionsString.Contains(WalerTag1) = False And checkConnectionsString.Contains(WalerTag2) = False Then
                        checkConnectionsString.Add(WalerTag1)
                        checkConnectionsString.Add(WalerTag2)
                        Dim kzendconnections As Double = BinaryResources.GetDouble(9)
                        If Project.Walers(i).ConnectionStartIsFixed Then
                            kzendconnections = BinaryResources.GetDouble(314)
                        End If
                        SecondaryBeams(SecondaryBeams.Count - BinaryResources.GetInt(0)).addBeamToBeamConnectionSprings(Project.Walers(startIndex).Tag, Dbetweenwalers, Dbetweenwalers, Dbetweenwalers, kzendconnections, kzendconnections, kzendconnections)
                    End If
                End If
            End If
            ' The waler end is handled like the start but reads the end extension tag, the end
            ' neighbour index and ConnectionEndIsFixed, sharing the same pair list.
            If Project.Walers(i).HasExtensionEnd(Project.Walers) Then
                WalerTag1 = Project.Walers(i).Tag & TextDecoder.Decode("", 59908) & Project.Walers(i).ExtendEndToWalerTag
                WalerTag2 = Project.Walers(i).ExtendEndToWalerTag & TextDecoder.Decode("", 59908) & Project.Walers(i).Tag
                If checkConnectionsString.Contains(WalerTag1) = False And checkConnectionsString.Contains(WalerTag2) = False Then
                    checkConnectionsString.Add(WalerTag1)
                    checkConnectionsString.Add(WalerTag2)
                    Dim kzendconnections As Double = BinaryResources.GetDouble(9)
                    If Project.Walers(i).ConnectionEndIsFixed Then
                        kzendconnections = BinaryResources.GetDouble(314)
                    End If
                    SecondaryBeams(SecondaryBeams.Count - BinaryResources.GetInt(0)).addBeamToBeamConnectionSprings(Project.Walers(i).ExtendEndToWalerTag, Dbetweenwalers, Dbetweenwalers, Dbetweenwalers, kzendconnections, kzendconnections, kzendconnections)
                End If
            Else
                ' The same threshold rule applies as for the start neighbour.
                Dim endIndex As Integer = Project.Walers(i).GetEndWalerIndex(Project.Walers, BinaryResources.GetInt(1) <> 0)
                If endIndex >= BinaryResources.GetInt(1) Then
                    WalerTag1 = Project.Walers(i).Tag & TextDecoder.Decode("", 59908) & Project.Walers(endIndex).Tag
                    WalerTag2 = Project.Walers(endIndex).Tag & TextDecoder.Decode("", 59908) & Project.Walers(i).Tag
                    If checkConnectionsString.Contains(WalerTag1) = False And checkConnectionsString.Contains(WalerTag2) = False Then
                        checkConnectionsString.Add(WalerTag1)
                        checkConnectionsString.Add(WalerTag2)
                        Dim kzendconnections As Double = BinaryResources.GetDouble(9)
                        If Project.Walers(i).ConnectionEndIsFixed Then
                            kzendconnections = BinaryResources.GetDouble(314)
                        End If
                        SecondaryBeams(SecondaryBeams.Count - BinaryResources.GetInt(0)).addBeamToBeamConnectionSprings(Project.Walers(endIndex).Tag, Dbetweenwalers, Dbetweenwalers, Dbetweenwalers, kzendconnections, kzendconnections, kzendconnections)
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns Nothing for a null or empty input. Otherwise it returns a new list, possibly empty,
    ''' of the beams whose WallSegmentTag equals wallTag; the input list is only read.
    ''' </summary>
    Public Function ReturnGenerericListMatchingWallTag(ByRef beams As List(Of FEgenericBeam3D), wallTag As String) As List(Of FEgenericBeam3D)
        If beams Is Nothing Then
            ReturnGenerericListMatchingWallTag = Nothing
        ElseIf beams.Count = 0 Then
            ReturnGenerericListMatchingWallTag = Nothing
        Else
            Dim matchingBeams As New List(Of FEgenericBeam3D)
            For Each FB In beams
                If FB.WallSegmentTag = wallTag Then
                    matchingBeams.Add(FB)
                End If
            Next
            ReturnGenerericListMatchingWallTag = matchingBeams
        End If
    End Function
    Public Sub ImportStruts()

    End Sub
    Public Sub ImportAnchors()
        ' Each anchor yields exactly one FE object, either a tieback or a two-ended anchor.
        For Each anchor In Project.Anchors
            Dim EA As Double, kx As Double
            Dim EAfac As Double = BinaryResources.GetDouble(1)
            ' Cable and axial stiffness come back by reference, followed by grout stiffness, free
            ' length and an effective value used below.
            anchor.GetTiebackEAFEM3D(kx, EA)
            Dim EAg As Double, Lfreeg As Double, Ieffgg As Double
            anchor.GetTiebackEAgroutFEM3D(EAg, Lfreeg, Ieffgg)
            ' The node list must hold every index used below, including the third node needed by
            ' the single-element branch.
            Dim basenodes As List(Of NodeTools.Node) = anchor.GetStartEndNodes(Project.DesignSections, Project.Nodes, BinaryResources.GetInt(1), Project.Walers, Project.WallPerimeters, BinaryResources.GetInt(0) <> 0, Project)
            Dim Ptag As String = ""
            Dim nBeamTag As String = anchor.getEndTagFEM(BinaryResources.GetInt(0) <> 0)
            ' Concatenating with an empty string turns Nothing into "", so a missing end tag and
            ' an empty one both select the single-element tieback.
            If Ptag & "" = nBeamTag & "" Then 'no endtag exists- single element
                ' A tieback links only to its start item, whose tag replaces the empty Ptag.
                Ptag = anchor.getStartTagFEM(BinaryResources.GetInt(0) <> 0, Project)

                ' The section circle is sized from the slot's Dfix scaled by
                ' Project.GeneralInfo.x.
                Dim sect As Graphics3DbeamSection = New Gr3D_Circle(CountryLookup.Project3D.Slots(anchor.TB_Index).Dfix * Project.GeneralInfo.x, BinaryResources.GetDouble(8), Color.LightGray)
                ' The first node is passed as is, while the other two nodes are rounded to the
                ' number of digits given by a lookup.
                Dim tback As FEtieback3D = New FEtieback3D(anchor.Tag, Ptag, basenodes(BinaryResources.GetInt(1)).X, basenodes(BinaryResources.GetInt(1)).Y, basenodes(BinaryResources.GetInt(1)).Z, Math.Round(basenodes(BinaryResources.GetInt(0)).X, BinaryResources.GetInt(19)), Math.Round(basenodes(BinaryResources.GetInt(0)).Y, BinaryResources.GetInt(19)), Math.Round(basenodes(BinaryResources.GetInt(0)).Z, BinaryResources.GetInt(19)), Math.Round(basenodes(BinaryResources.GetInt(3)).X, BinaryResources.GetInt(19)), Math.Round(basenodes(BinaryResources.GetInt(3)).Y, BinaryResources.GetInt(19)), Math.Round(basenodes(BinaryResources.GetInt(3)).Z, BinaryResources.GetInt(19)), anchor.IsActive, sect, Nstages)
                ' Grout inputs are the free length, that length divided by two lookup divisors,
                ' the grout stiffness, and Ieffgg times EAfac in three positions, the last also
                ' multiplied by a lookup factor.
                tback.ModifyGroutingProperties(Lfreeg, Lfreeg / BinaryResources.GetDouble(11) / BinaryResources.GetDouble(502), EAg, EAfac * Ieffgg, EAfac * Ieffgg, BinaryResources.GetDouble(11) * EAfac * Ieffgg, BinaryResources.GetDouble(8))
                tback.ModifyCableProperties(EA, kx)

                ' Prestress is added only for anchors flagged as prestressed.
                If anchor.IsPrestressed Then
                    tback.AddPrestressAtInstallation(anchor.Prestress)
                End If
                Tiebacks.Add(tback)
            Else
                ' With an end tag, the anchor becomes a two-node FEanchor3D between its start and
                ' end items, with no grout properties.
                Dim anch As New FEanchor3D(anchor.Tag, anchor.getStartTagFEM(BinaryResources.GetInt(0) <> 0, Project), anchor.getEndTagFEM(BinaryResources.GetInt(0) <> 0), basenodes(BinaryResources.GetInt(1)).X, basenodes(BinaryResources.GetInt(1)).Y, basenodes(BinaryResources.GetInt(1)).Z, basenodes(BinaryResources.GetInt(0)).X, basenodes(BinaryResources.GetInt(0)).Y, basenodes(BinaryResources.GetInt(0)).Z, anchor.IsActive)
                anch.modifyProperties(EA, kx)
                If anchor.IsPrestressed Then
                    anch.AddPrestressAtInstallation(anchor.Prestress)
                End If
                Anchors.Add(anch)
            End If
        Next
    End Sub
    Public Sub ImportSupportElementGroups(ByRef EType As Integer)
        ' The stage count is read once and passed to every element.
        Dim maxstages = Project.MaxNumberOfStages()
        For Each supportelemGroup In Project.Excavations
            For Each supportelement In supportelemGroup.Items
                ImportSupportElement(supportelement, maxstages, EType)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Dispatches on e.Type: 0 goes to the tieback path, 4 to the pile path and 1 to the strut
    ''' path; any other type adds nothing.
    ''' </summary>
    Public Sub ImportSupportElement(ByRef e As SupportElements.SupportElement, ByRef MaxStage As Integer, ByRef EType As Integer)
        'adds FE element
        Select Case e.Type
            Case 0
                ImportSupportElementTiebackType(e, MaxStage)
            Case 4
                ImportSupportElementPileType(e, MaxStage, EType)
            Case 1
                ImportSupportElementStrutType(e, MaxStage, EType)
        End Select
    End Sub
    Public Sub ImportSupportElementTiebackType(ByRef e As SupportElements.SupportElement, ByRef MaxStage As Integer)
        Dim drawnodes As New List(Of NodeTools.Node)
        drawnodes = e.GetDrawNodesTieback
        ' Elements whose draw nodes do not number the lookup count are skipped without adding
        ' anything.
        If drawnodes.Count <> BinaryResources.GetInt(2) Then
            Exit Sub
        End If
        Dim SlabTag As String = e.ConnectStartItemTag

        ' Only a nonempty start tag with the matching connection type, and a base slab found in
        ' DesignSectionLinks, moves the first node; in every other case the nodes stay as drawn.
        If SlabTag & "" <> "" Then
            Dim typ1 As Integer = e.ConnectionTypeStart
            If typ1 = BinaryResources.GetInt(38) Then 'Baugrube als Start
                Dim testslab As SlabHelpers.Slab = SlabHelpers.Slab.ReturnFromTag(CountryLookup.Project3D.DesignSectionLinks, e.ConnectStartItemTag)
                If testslab IsNot Nothing Then
                    If testslab.IsBaseSlab = True Then
                        ' The first node is moved along the path toward the node at GetInt(3)
                        ' until it reaches the slab's bottom elevation.
                        drawnodes(BinaryResources.GetInt(1)).OffsetNodeAlongPathForElevation(drawnodes(BinaryResources.GetInt(1)), drawnodes(BinaryResources.GetInt(3)), testslab.GetBottomElevation(Project.TopoSurfaces, Project.DesignSections, Project))
                    End If
                End If
            End If
        End If

        ' Sized from MaxStage like the waler arrays and filled from e.IsActive for each stage up
        ' to MaxStage.
        Dim iskipsupport(MaxStage + BinaryResources.GetInt(0) - 1) As Boolean
        For i = BinaryResources.GetInt(1) To MaxStage Step BinaryResources.GetInt(0)
            iskipsupport(i) = e.IsActive(i)
        Next
        Dim Anchelem As New FEtieback3D(e.Tag, SlabTag, drawnodes(BinaryResources.GetInt(1)).X, drawnodes(BinaryResources.GetInt(1)).Y, drawnodes(BinaryResources.GetInt(1)).Z, Math.Round(drawnodes(BinaryResources.GetInt(0)).X, BinaryResources.GetInt(19)), Math.Round(drawnodes(BinaryResources.GetInt(0)).Y, BinaryResources.GetInt(19)), Math.Round(drawnodes(BinaryResources.GetInt(0)).Z, BinaryResources.GetInt(19)), Math.Round(drawnodes(BinaryResources.GetInt(3)).X, BinaryResources.GetInt(19)), Math.Round(drawnodes(BinaryResources.GetInt(3)).Y, BinaryResources.GetInt(19)), Math.Round(drawnodes(BinaryResources.GetInt(3)).Z, BinaryResources.GetInt(19)), iskipsupport, New Gr3D_Circle(CountryLookup.Project3D.Slots(e.SectionIndex).Dfix * Project.GeneralInfo.x, BinaryResources.GetDouble(8), Color.LightGray), Nstages)
        Dim kx As Double, EA As Double
        e.GetTiebackEAFEM3D(kx, EA)
        Dim EAg As Double, Lfreeg As Double, ieffgg As Double
        e.GetTiebackEAgroutFEM3D(EAg, Lfreeg, ieffgg)
        ' Texp and etaDeg are lookup multipliers on the grout stiffness and the effective value.
        Dim Texp As Double = BinaryResources.GetDouble(9)
        Dim etaDeg As Double = BinaryResources.GetDouble(1)
        Anchelem.ModifyGroutingProperties(Lfreeg, Lfreeg / BinaryResources.GetDouble(11) / BinaryResources.GetDouble(502), Texp * EAg, etaDeg * ieffgg, etaDeg * ieffgg, BinaryResources.GetDouble(11) * etaDeg * ieffgg, BinaryResources.GetDouble(8))
        Anchelem.ModifyCableProperties(EA, kx)


        'insert here prestressing information
        For i = BinaryResources.GetInt(1) To MaxStage Step BinaryResources.GetInt(0)
            ' Only the first active stage counts. If it is prestressed, its ReturnPress becomes
            ' the installation prestress, and the loop exits there either way, so a prestress
            ' flagged at a later stage is never applied.
            If e.IsActive(i) = True Then
                If e.IsPrestressed(i) = True Then
                    'the tieback is active with a stressforce
                    Anchelem.AddPrestressAtInstallation(CDbl(e.ReturnPress(i)))
                End If
                Exit For
            End If
        Next
        Tiebacks.Add(Anchelem)
    End Sub
    Public Sub ImportSupportElementPileType(ByRef e As SupportElements.SupportElement, ByRef MaxStage As Integer, ByRef EType As Integer)
        Dim outernode1 = e.StartNode.Clone(BinaryResources.GetInt(1) <> 0)
        Dim outernode2 = e.EndNode.Clone(BinaryResources.GetInt(1) <> 0)
        Dim SlabTag As String = e.ConnectStartItemTag
        Dim sectionpile = e.Footing
        Dim iskipsupport(MaxStage + BinaryResources.GetInt(0) - 1) As Boolean
        For i = BinaryResources.GetInt(1) To MaxStage Step BinaryResources.GetInt(0)
            iskipsupport(i) = e.IsActive(i)
        Next
        ' FootingPileToFEMpile builds the pile from the footing, the active flags and EType; its
        ' first segment receives every connection below.
        Dim pile = FootingPileToFEMpile(sectionpile, BinaryResources.GetInt(1), "", iskipsupport, BinaryResources.GetDouble(8), EType, e.Tag)
        Dim typ1 As Integer = e.ConnectionTypeStart
        ' Only the matching start type attaches the pile to its start slab. It uses one
        ' translational stiffness in all three directions and a rotational one that switches to
        ' another lookup value when PileIsFixed.
        If typ1 = BinaryResources.GetInt(38) Then 'Baugrube als STart
            'attach pile element to the excavation boundary
            Dim pileconnectionstiffness As Double = BinaryResources.GetDouble(3160)
            Dim rotationalconnectionstiffness As Double = BinaryResources.GetDouble(ArgSlotSeventeen)
            If e.Footing.PileIsFixed Then rotationalconnectionstiffness = BinaryResources.GetDouble(313)
            pile.pileSegments(BinaryResources.GetInt(1)).addBeamToSlabConnection(SlabTag, BinaryResources.GetInt(3), pileconnectionstiffness, pileconnectionstiffness, pileconnectionstiffness, rotationalconnectionstiffness, rotationalconnectionstiffness, rotationalconnectionstiffness)
        End If
        ' User-defined connections are applied after the slab connection, all to the first
        ' segment.
        For Each conn In e.MyConnections
            AddBeamFEconnectionToElement(conn, pile.pileSegments(BinaryResources.GetInt(1)), Project)
        Next
        Piles.Add(pile)
    End Sub
    Public Sub ImportSupportElementStrutType(ByRef e As SupportElements.SupportElement, ByRef MaxStage As Integer, ByRef EType As Integer)
        Dim outernode1 = e.StartNode.Clone(BinaryResources.GetInt(1) <> 0)
        Dim outernode2 = e.EndNode.Clone(BinaryResources.GetInt(1) <> 0)
        Dim SlabTag As String = e.ConnectStartItemTag

        Dim iskipsupport(MaxStage + BinaryResources.GetInt(0) - 1) As Boolean
        For j = BinaryResources.GetInt(1) To MaxStage Step BinaryResources.GetInt(0)
            iskipsupport(j) = e.IsActive(j)
        Next

        ' A temporary strut is built only to compute FEM properties through SetFEMProperties,
        ' using the element's support index and active flags.
        Dim newstrut As New StrutHelpers.Strut
        newstrut.StrutSectionType = BinaryResources.GetInt(1)
        newstrut.SP_Index = e.MySupport.Index
        ' Copies the active flags into the strut's IsActive; the count argument comes from a
        ' lookup.
        GeometryHelpers.Array_Copy(iskipsupport, newstrut.IsActive, BinaryResources.GetDouble(3))

        Dim kx As Double, B As Double, H As Double, EA As Double, EaValue As Double, EI As Double, qq As Double, Cgrout As Double, EAtieb As Double
        newstrut.SetFEMProperties(Project, EA, kx, EaValue, B, H, EI, qq, Cgrout, EAtieb)
        ' The FE strut spans the element's cloned start and end nodes and takes its section
        ' graphic from the strut type, support index and Cgrout.
        Dim support As New FEgenericBeam3D(e.Tag, BinaryResources.GetInt(1), outernode1.X, outernode1.Y, outernode1.Z, outernode2.X, outernode2.Y, outernode2.Z, iskipsupport, geStrutSectionTo3Dgraphics(newstrut.StrutSectionType, newstrut.SP_Index, Cgrout), BinaryResources.GetInt(1) <> 0)
        support.ModifyProperties(B, H, EA, EaValue, kx, EI, Cgrout, qq)
        Dim typ1 As Integer = e.ConnectionTypeStart
        ' Either of two lookup connection types at the start connects the strut to SlabTag, with
        ' equal translational stiffness and a separate rotational stiffness.
        If typ1 = BinaryResources.GetInt(871) OrElse typ1 = BinaryResources.GetInt(38) Then 'von Baugruben
            'attach FE-strut element to the face
            Dim kxe As Double = BinaryResources.GetDouble(3160)
            Dim rotsp As Double = BinaryResources.GetDouble(ArgSlotSeventeen)
            support.addBeamToSlabConnection(SlabTag, BinaryResources.GetInt(3), kxe, kxe, kxe, rotsp, rotsp, rotsp)
        End If
        Dim typ2 As Integer = e.ConnectionTypeEnd
        ' The end is checked the same way and connects to ConnectEndItemTag, so a strut can be
        ' tied to a slab at both ends.
        If typ2 = BinaryResources.GetInt(871) OrElse typ2 = BinaryResources.GetInt(38) Then
            Dim kxe As Double = BinaryResources.GetDouble(3160)
            Dim rotsp As Double = BinaryResources.GetDouble(ArgSlotSeventeen)
            support.addBeamToSlabConnection(e.ConnectEndItemTag, BinaryResources.GetInt(3), kxe, kxe, kxe, rotsp, rotsp, rotsp)
        End If
        For Each conn In e.MyConnections
            AddBeamFEconnectionToElement(conn, support, Project)
        Next
    End Sub
    ''' <summary>
    ''' Reads translational stiffness from ReturnKxKyKz and rotational stiffness from
    ''' ReturnRotationKxKyKz as node X, Y and Z components.
    ''' </summary>
    Public Sub AddBeamFEconnectionToElement(ByRef connector As SupportElements.ElementConnector, ByRef beam As FEgenericBeam3D, ByRef model As CountryLookup.ProjectModel)
        Dim k As NodeTools.Node = connector.ReturnKxKyKz
        Dim rot As NodeTools.Node = connector.ReturnRotationKxKyKz
        ' A slab target connects through addBeamToSlabConnection and a strut target through
        ' beam-to-beam springs. If the tag is not found, or the target type matches neither
        ' lookup, nothing is added.
        Select Case connector.TargetType
            Case BinaryResources.GetInt(38)
                Dim sect As SlabHelpers.Slab = SlabHelpers.Slab.ReturnFromTag(model.DesignSectionLinks, connector.TargetTag)
                If sect IsNot Nothing Then
                    beam.addBeamToSlabConnection(sect.Tag, BinaryResources.GetInt(3), k.X, k.Y, k.Z, rot.X, rot.Y, rot.Z)
                End If
            Case BinaryResources.GetInt(468)
                Dim sect As StrutHelpers.Strut = StrutHelpers.Strut.ReturnFromTag(model.Struts, connector.TargetTag)
                If sect IsNot Nothing Then
                    beam.addBeamToBeamConnectionSprings(sect.Tag, k.X, k.Y, k.Z, rot.X, rot.Y, rot.Z)
                End If
        End Select
    End Sub
    Public Function GetTiebackEA()
    End Function
End Class
