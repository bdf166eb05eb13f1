Partial Friend Class FeModelImporter

    ''' <summary>
    ''' Turns a footing into an FE foundation: a slab on the footing outline at its base elevation,
    ''' one area load per active stage, and the footing's piles attached through
    ''' AddPilesToFEfoundation. coarsege serves as the node key counter for the perimeter nodes.
    ''' Because it is ByRef, the caller's value advances by one per outline point, and
    ''' AddPilesToFEfoundation receives that advanced value.
    ''' </summary>
    Public Function ImportFooting3DDeepEX(ByRef footing As FootingModule.Footing, ByRef name As String, ByRef coarsege As Integer) As FEfoundation3D
        Dim stageCount As Integer = Project.MaxNumberOfStages
        ' Every per-stage array has stageCount + 1 slots, indexed 0 to stageCount.
        Dim activestages(stageCount) As Boolean
        Dim M(stageCount) As Double
        Dim p(stageCount) As Double
        Dim q(stageCount) As Double
        ' zeroLoads is never written, so it stays all zero and fills the load components this
        ' footing does not apply.
        Dim zeroLoads(stageCount) As Double
        Dim Area As Double = footing.Area

        For ai As Integer = 0 To stageCount
            ' The footing may store fewer stages than the project, and later stages then reuse its
            ' last entry. With stageCount 5 and IsActive bounded at 2, stages 3, 4 and 5 all read
            ' index 2. The same clamped index is used for ShearX, ShearY and Pressures, so those
            ' arrays must reach at least IsActive's upper bound.
            Dim pi As Integer = Math.Min(ai, footing.IsActive.GetUpperBound(0))
            activestages(ai) = footing.IsActive(pi)
            ' Each force is divided by the footing area to give a per-area value; an Area of zero
            ' gives infinite or NaN doubles rather than an exception.
            p(ai) = footing.ShearX(pi) / Area
            q(ai) = footing.ShearY(pi) / Area
            M(ai) = footing.Pressures(pi) / Area
        Next
        Dim X As Double()
        Dim Y As Double()

        ' X and Y are filled by GenerateCoordinatePath through ByRef output and stay Nothing until
        ' that call.
        footing.GenerateCoordinatePath(X, Y)
        Dim FEnodes1 As New List(Of FEnode3D)

        FEnodes1 = GenerateFEnodePerimeters(X, Y, footing.BaseElevation, coarsege)

        ' The slab modulus comes from the project's first concrete entry and is scaled for the
        ' unit system: divided by Span raised to a BinaryResources power when UnitSystem is 1,
        ' multiplied by Width for any other value.
        Dim Modulus As Double = CountryLookup.Project3D.Concrete(0).E
        If Project.GeneralInfo.UnitSystem = 1 Then
            Modulus /= Project.GeneralInfo.Span ^ BinaryResources.GetDouble(11)

        Else
            Modulus *= Project.GeneralInfo.Width
        End If


        ' Slab inputs not taken from the footing come from BinaryResources. The two arrays passed
        ' last hold the same resource value, first in one array and second in the other.
        Dim slab As New FEslab3D(name + " slab", FEnodes1,
                     footing.Thickness, Modulus, CountryLookup.Project3D.Concrete(0).v,
                     BinaryResources.GetDouble(8), BinaryResources.GetDouble(60),
                     activestages, True,
                     New Double() {BinaryResources.GetDouble(9), 0}, New Double() {0, BinaryResources.GetDouble(9)})

        ' Each active stage gets its own area load whose activation array is true only at that
        ' stage, while every load carries the full per-stage p, q and M arrays. The loop runs to
        ' the class member Nstages rather than stageCount and indexes activestages with it.
        For ai As Integer = 0 To Nstages
            Dim activation(Nstages) As Boolean
            activation(ai) = True

            If activestages(ai) Then
                slab.arealoads.Add(New FEslabAreaload3D(slab.getPerimeter, p, q, M, zeroLoads, zeroLoads, zeroLoads, activation,
                                                        slab.meshTriangles, BinaryResources.GetDouble(88)))
            End If
        Next

        ' AddPilesToFEfoundation works on the finished foundation object, so it can only run after
        ' this constructor.
        Dim footingFE As New FEfoundation3D(name, slab, False)

        AddPilesToFEfoundation(footing, footingFE, activestages, coarsege)
        Return footingFE
    End Function

    ''' <summary>
    ''' Builds one FE pile from a footing pile as a chain of generic beams, one per element returned
    ''' by ListOfPileElements. Each beam is placed along the pile with GetNodePositionAtLength and
    ''' given that element's section values. The name is built from name and pilekey unless NAME_ is
    ''' non-empty.
    ''' </summary>
    Public Function FootingPileToFEMpile(ByRef fpile As FootingModule.FootingPile, ByRef pilekey As Integer, ByRef name As String,
                                         ByRef activestages() As Boolean, ByRef EffectiveLength As Double, ByRef coarsegeniousity As Integer,
                                         Optional ByRef NAME_ As String = "") As FEpile3D
        Dim PILE3Dname As String = name & " pile" & pilekey
        If NAME_ <> "" Then PILE3Dname = NAME_
        fpile.Element.Lfree()
        fpile.Element.Lfix()

        Dim pileElements As New List(Of FEgenericBeam3D)

        Dim pilebeamsList As List(Of FEbeamEuler3D) = ListOfPileElements(fpile, pilekey, name, activestages, EffectiveLength, coarsegeniousity)

        For pindex As Integer = 0 To pilebeamsList.Count - 1
            ' The same pindex selects both the beam in pilebeamsList and the segment in MyPile.Li,
            ' so the two lists must line up. Start and end points lie at that segment's Li and Lf
            ' lengths for the given effective length.
            Dim SP = fpile.GetNodePositionAtLength(EffectiveLength, fpile.Element.MyPile.Li(pindex).Li)
            Dim FP = fpile.GetNodePositionAtLength(EffectiveLength, fpile.Element.MyPile.Li(pindex).Lf)

            ' The drawn section is the project's non-helical section referenced by the segment.
            Dim pileSection As Graphics3DbeamSection = getPileGraphicOjbject(
            Project.NonHelicalSections(fpile.Element.MyPile.Li(pindex).NonHelicalIndex), Color.IndianRed)
            ' X and Y of both ends are rounded to a BinaryResources digit count, while Z is passed
            ' unrounded.
            Dim pileElementI As New FEgenericBeam3D(PILE3Dname & " Beam" & pindex, 1,
                                        Math.Round(SP.X, BinaryResources.GetInt(ArgSlotSeventeen)), Math.Round(SP.Y, BinaryResources.GetInt(ArgSlotSeventeen)), SP.Z,
                                        Math.Round(FP.X, BinaryResources.GetInt(ArgSlotSeventeen)), Math.Round(FP.Y, BinaryResources.GetInt(ArgSlotSeventeen)), FP.Z,
                                        activestages,
                                        pileSection, True)
            ' E is read from the first element for every beam, while G, A, Iy, Iz and J come from
            ' element pindex.
            pileElementI.ModifyProperties(pilebeamsList(0).E,
                                          pilebeamsList(pindex).G,
                                          pilebeamsList(pindex).A,
                                          pilebeamsList(pindex).Iy,
                                          pilebeamsList(pindex).Iz,
                                          pilebeamsList(pindex).J,
                                          BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
            pileElements.Add(pileElementI)
        Next
        ' Beam jj is linked to beam jj + 1 by connection springs whose six stiffnesses all use one
        ' BinaryResources value; the loop's upper bound is also read from BinaryResources.
        For jj As Integer = 0 To pileElements.Count - BinaryResources.GetInt(3)
            pileElements(jj).addBeamToBeamConnectionSprings(pileElements(jj + 1).tag,
                                                            BinaryResources.GetDouble(3160), BinaryResources.GetDouble(3160),
                                                            BinaryResources.GetDouble(3160), BinaryResources.GetDouble(3160),
                                                            BinaryResources.GetDouble(3160), BinaryResources.GetDouble(3160))
        Next

        Dim pile As New FEpile3D(PILE3Dname, activestages, pileElements)
        Return pile

    End Function

    ''' <summary>
    ''' Picks a 3D drawing shape for a strut or pile from its late-bound type field and, for steel
    ''' sections, its FIXITY field, scaling dimensions by the project Span. Cases are tested in
    ''' order, and several case values are read from BinaryResources at run time, so if one of them
    ''' equals an earlier literal the earlier branch wins. A type or fixity that matches no case
    ''' returns Nothing.
    ''' </summary>
    Public Function getPileGraphicOjbject(ByRef strut As Object, ByRef defaultcolor As Color) As Graphics3DbeamSection
        Dim strutType As Object = strut.type
        Select Case strutType
            Case 0
                Return New Gr3D_Circle(strut.OutterDiameterPu * Project.GeneralInfo.Span, BinaryResources.GetDouble(8), Color.LightGray)
            Case BinaryResources.GetInt(3)
                Return New Gr3D_Circle(strut.OutterDiameterPu * Project.GeneralInfo.Span, BinaryResources.GetDouble(8), Color.LightGray)
            Case 1
                ' Type 1 is drawn as a rectangle with sides OutterDiameterPu and L, both scaled by
                ' Span.
                Return New Gr3D_rectangular(strut.OutterDiameterPu * Project.GeneralInfo.Span, strut.L * Project.GeneralInfo.Span, BinaryResources.GetDouble(8), Color.LightGray)
            Case BinaryResources.GetInt(ArgSlotFifteen)
                Return New Gr3D_Circle(strut.OutterDiameterPu * Project.GeneralInfo.Span, BinaryResources.GetDouble(8), Color.SandyBrown)
            Case 2
                ' Steel sections take their dimensions from the SteelBeamSection in strut.PS;
                ' FIXITY only decides which shape those dimensions are drawn as.
                Dim StrutSteelPile As SteelBeamXml.SteelBeamSection = strut.PS
                Dim Fixity = strut.FIXITY
                Select Case Fixity
                    Case 1
                        Dim D = StrutSteelPile.D * Project.GeneralInfo.Span
                        Return New Gr3D_Circle(D, BinaryResources.GetDouble(8), defaultcolor)
                    Case 0
                        Dim bf = StrutSteelPile.bf * Project.GeneralInfo.Span
                        Dim D = StrutSteelPile.D * Project.GeneralInfo.Span
                        Dim tf = StrutSteelPile.tf * Project.GeneralInfo.Span
                        Dim tw = StrutSteelPile.tw * Project.GeneralInfo.Span
                        ' The stored Rotation is rescaled by three BinaryResources values before
                        ' it is used as the shape rotation; the same expression is repeated in
                        ' each steel branch.
                        Dim rota = (StrutSteelPile.Rotation / BinaryResources.GetDouble(719)) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10)

                        Return New Gr3D_Ibeam(bf, D, tf, tw, rota, defaultcolor)
                    Case BinaryResources.GetInt(3)
                        Dim bf = StrutSteelPile.bf * Project.GeneralInfo.Span
                        Dim D = StrutSteelPile.D * Project.GeneralInfo.Span
                        Dim rota = (StrutSteelPile.Rotation / BinaryResources.GetDouble(719)) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10)
                        Return New Gr3D_rectangular(bf, D, rota, defaultcolor)
                    Case 2
                        Dim bf = StrutSteelPile.bf * Project.GeneralInfo.Span
                        Dim D = StrutSteelPile.D * Project.GeneralInfo.Span
                        Dim rota = (StrutSteelPile.Rotation / BinaryResources.GetDouble(719)) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10)
                        Return New Gr3D_rectangular(bf, D, rota, defaultcolor)
                    Case BinaryResources.GetInt(ArgSlotFifteen)
                        Dim bf = StrutSteelPile.bf * Project.GeneralInfo.Span
                        Dim D = StrutSteelPile.D * Project.GeneralInfo.Span
                        Dim tf = StrutSteelPile.tf * Project.GeneralInfo.Span
                        Dim tw = StrutSteelPile.tw * Project.GeneralInfo.Span
                        Dim rota = (StrutSteelPile.Rotation / BinaryResources.GetDouble(719)) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10)
                        Return New Gr3D_Ibeam(bf, D, tf, tw, rota, defaultcolor)
                    Case BinaryResources.GetInt(ArgSlotSixteen)
                        Dim D = StrutSteelPile.D * Project.GeneralInfo.Span
                        Return New Gr3D_Circle(D, BinaryResources.GetDouble(8), defaultcolor)
                    Case BinaryResources.GetInt(ArgSlotSeventeen)
                        Dim bf = StrutSteelPile.bf * Project.GeneralInfo.Span
                        Dim D = StrutSteelPile.D * Project.GeneralInfo.Span
                        Dim rota = (StrutSteelPile.Rotation / BinaryResources.GetDouble(719)) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10)
                        Return New Gr3D_rectangular(bf, D, rota, defaultcolor)
                    Case BinaryResources.GetInt(18)
                        Dim bf = StrutSteelPile.bf * Project.GeneralInfo.Span
                        Dim D = StrutSteelPile.D * Project.GeneralInfo.Span
                        Dim tf = StrutSteelPile.tf * Project.GeneralInfo.Span
                        Dim tw = StrutSteelPile.tw * Project.GeneralInfo.Span
                        Dim rota = (StrutSteelPile.Rotation / BinaryResources.GetDouble(719)) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10)
                        Return New Gr3D_Ibeam(bf, D, tf, tw, rota, defaultcolor)
                    Case BinaryResources.GetInt(19)
                        Dim bf = StrutSteelPile.bf * Project.GeneralInfo.Span
                        Dim D = StrutSteelPile.D * Project.GeneralInfo.Span
                        Dim tf = StrutSteelPile.tf * Project.GeneralInfo.Span
                        Dim tw = StrutSteelPile.tw * Project.GeneralInfo.Span
                        Dim rota = (StrutSteelPile.Rotation / BinaryResources.GetDouble(719)) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10)
                        Return New Gr3D_Ibeam(bf, D, tf, tw, rota, defaultcolor)
                End Select
        End Select
        Return Nothing
    End Function
    Public Function ListOfPileElements(ByRef FEMpile As FootingModule.FootingPile, ByRef pindex As Integer, ByRef pilename As String, ByRef pileActivity() As Boolean,
                                    ByRef EffectiveLength As Double, ByRef coarsegeniousity As Integer) As List(Of FEbeamEuler3D)
        Dim pileElements As New List(Of FEbeamEuler3D)
        Return Nothing
    End Function

    ''' <summary>
    ''' Chooses a drawing shape for a foundation pile from the type of its ConcreteSection, scaling
    ''' by pen.Span. Types 0 and 11 are grey FlangeWidth-by-Height rectangles, types 4, 7 and 8 are
    ''' grey circles of diameter Height, and type 10 is a brown circle. Because of Case Else, every
    ''' type returns a shape.
    ''' </summary>
    Public Function FoundationPileSectionGraphic(ByRef pile As Object, ByRef pen As ProjectInfoHelper.ProjectInfo2) As Object
        Dim strut As SectionModule.ConcreteSection = pile.Pile
        Dim StrutType As Integer = strut.Type

        Select Case StrutType
            Case 0
                Dim bf = strut.FlangeWidth * pen.Span
                Dim D = strut.Height * pen.Span
                Dim rota As Double = BinaryResources.GetDouble(8)
                Return New Gr3D_rectangular(bf, D, rota, Color.LightGray)
            Case 4
                Dim D = strut.Height * pen.Span
                Return New Gr3D_Circle(D, BinaryResources.GetDouble(8), Color.LightGray)
            Case 7
                Dim D = strut.Height * pen.Span
                Return New Gr3D_Circle(D, BinaryResources.GetDouble(8), Color.LightGray)
            Case 8
                Dim D = strut.Height * pen.Span
                Return New Gr3D_Circle(D, BinaryResources.GetDouble(8), Color.LightGray)
            Case 9
                ' Type 9 is drawn as a circle when the steel section carries concrete or has no
                ' steel beams. Otherwise the first steel beam's section is drawn through
                ' getStrutSteelBeam in IndianRed, and any later beams are ignored.
                If strut.SteelSecHasConc Then
                    Dim D = strut.Height * pen.Span
                    Return New Gr3D_Circle(D, BinaryResources.GetDouble(8), Color.LightGray)
                Else
                    If strut.SteelBeams.Count > 0 Then
                        Dim strutSteel As SteelBeamXml.SteelBeamSection = strut.SteelBeams(0).SteelSection
                        Return getStrutSteelBeam(strutSteel, Color.IndianRed)
                    Else
                        Dim D = strut.Height * pen.Span
                        Return New Gr3D_Circle(D, BinaryResources.GetDouble(8), Color.LightGray)
                    End If
                End If
            Case 10
                Dim D = strut.Height * pen.Span
                Return New Gr3D_Circle(D, BinaryResources.GetDouble(8), Color.SaddleBrown)
            Case 11
                Dim bf = strut.FlangeWidth * pen.Span
                Dim D = strut.Height * pen.Span
                Dim rota As Double = BinaryResources.GetDouble(8)
                Return New Gr3D_rectangular(bf, D, rota, Color.LightGray)
            Case Else
                ' A Height below the BinaryResources minimum is raised to that minimum before
                ' scaling, so a zero or tiny height still gives a visible circle.
                Dim D = Math.Max(strut.Height, BinaryResources.GetDouble(240)) * pen.Span
                Return New Gr3D_Circle(D, BinaryResources.GetDouble(8), Color.SaddleBrown)
        End Select

    End Function

    ''' <summary>
    ''' Converts each pile of the footing with FootingPileToFEMpile, using the footing TAG as the
    ''' base name and THETA as the effective length, then joins all added piles to the slab in one
    ''' call. Piles that convert to Nothing are skipped, and no connection is made when no piles
    ''' were added.
    ''' </summary>
    Public Sub AddPilesToFEfoundation(ByRef footing As FootingModule.Footing, ByRef footingFE As FEfoundation3D, ByRef activestages() As Boolean, ByRef coarsage As Integer)
        ' The index starts at -1 and is incremented before use, so the first pile gets 0 and
        ' indices follow the order of footing.Piles.
        Dim pileIndex As Integer = -1
        For Each fpile In footing.Piles
            pileIndex += 1
            Dim pileFE As FEpile3D = FootingPileToFEMpile(fpile, pileIndex, footing.TAG, activestages, footing.THETA, coarsage)
            If pileFE IsNot Nothing Then footingFE.AddPile(pileFE)
        Next
        If footingFE.piles.Count > 0 Then
            Dim springStiffness As Double = BinaryResources.GetDouble(3160)
            Dim rotationalStiffness As Double = BinaryResources.GetDouble(ArgSlotSeventeen)
            Dim torsionalStiffness As Double = BinaryResources.GetDouble(3175)
            ' Translational stiffness is the same in all three directions. Fixed piles switch
            ' rotation to another BinaryResources value and set torsion equal to it, while other
            ' piles keep separate rotational and torsional values.
            If footing.PilesAreFixed Then
                rotationalStiffness = BinaryResources.GetDouble(313)
                torsionalStiffness = rotationalStiffness
            End If
            footingFE.ConnectAllPilesToSlab(springStiffness, springStiffness, springStiffness, rotationalStiffness, rotationalStiffness, torsionalStiffness)
        End If
    End Sub

    ''' <summary>
    ''' Creates one FE node per outline point at the common elevation Z. nodeKey is incremented
    ''' before each node, so it ends at the last key used: starting at 10 with three points gives
    ''' keys 11, 12 and 13 and leaves 13 in the caller's variable. Y needs at least as many entries
    ''' as X.
    ''' </summary>
    Public Function GenerateFEnodePerimeters(ByRef X() As Double, ByRef Y() As Double, ByRef Z As Double,
                            ByRef nodeKey As Integer) As List(Of FEnode3D)
        Dim newlist As New List(Of FEnode3D)
        For fp = 0 To X.GetUpperBound(0)
            nodeKey += 1
            newlist.Add(New FEnode3D(nodeKey, X(fp), Y(fp), Z, 0))
        Next
        Return newlist
    End Function


    ''' <summary>
    ''' Imports each line group of the project in turn; the two ByRef counters are shared, so keys
    ''' keep rising from one tunnel and segment to the next.
    ''' </summary>
    Public Sub ImportTunnels3D(ByRef tunnelNodeKey As Integer, ByRef eleskey As Integer)
        For Each tun In Project.ItemLineGroups
            ImportTunnel3D(tun, tunnelNodeKey, eleskey)
        Next
    End Sub
    Public Sub ImportTunnel3D(ByRef TUNNEL As ItemLineModel.ConstructionItem, ByRef Fenodekey As Integer, ByRef eleskey As Integer)
        For Each tun_seg In TUNNEL.Items
            ImportTunnel3D_Segment(tun_seg, Fenodekey, eleskey)
        Next
    End Sub
    ''' <summary>
    ''' Builds one tunnel segment, choosing the generator from the shape type of the section named
    ''' by the first item's SECTION_TAG: shape 0 uses a circular generator, any other shape the NATM
    ''' generator. When the segment has calculation points they are used with a final argument of
    ''' True; otherwise the segment items are used with False. Items needs at least one entry in
    ''' either case.
    ''' </summary>
    Public Sub ImportTunnel3D_Segment(ByRef TUNNEL_LineSeg As ItemLineModel.ItemLineSegment, ByRef Fenodekey As Integer, ByRef eleskey As Integer)
        Dim isCalcPoint As Boolean = True
        Dim isCalcAtCenterLines As Boolean = True
        If isCalcPoint AndAlso TUNNEL_LineSeg.CalcItemPoints.Count = 0 Then
            isCalcPoint = False
        End If
        If isCalcPoint And TUNNEL_LineSeg.CalcItemPoints.Count > 0 Then
            Select Case TunnelData.TunnelSection.ReturnBasedOnTag(TUNNEL_LineSeg.Items(0).SECTION_TAG, Project.Stages2).SHAPE_TYPE
                Case 0
                    GenerateTunnelCircularSequenceCorrectedCalcItems(TUNNEL_LineSeg.CalcItemPoints, isCalcAtCenterLines, Fenodekey, eleskey, TUNNEL_LineSeg, True)
                Case Else
                    GenerateTunnelAtCenterLinesNATM(TUNNEL_LineSeg.CalcItemPoints, isCalcAtCenterLines, Fenodekey, eleskey, TUNNEL_LineSeg, True)
            End Select
            ' Exit Sub stops the Items-based generation below from running a second time for the
            ' same segment.
            Exit Sub
        End If
        Select Case TunnelData.TunnelSection.ReturnBasedOnTag(TUNNEL_LineSeg.Items(0).SECTION_TAG, Project.Stages2).SHAPE_TYPE
            Case 0
                GenerateTunnelCircularSequenceCorrected(TUNNEL_LineSeg.Items, isCalcAtCenterLines, Fenodekey, eleskey, TUNNEL_LineSeg, False)
            Case Else
                GenerateTunnelAtCenterLinesNATM(TUNNEL_LineSeg.Items, isCalcAtCenterLines, Fenodekey, eleskey, TUNNEL_LineSeg, False)
        End Select
    End Sub
End Class
