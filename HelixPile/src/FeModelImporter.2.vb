Partial Friend Class FeModelImporter

    ''' <summary>
    ''' Builds one FE foundation for a pile group: a cap slab on the footing outline at
    ''' BaseElevation, one multi-segment pile per entry of pilegroup.Piles tied to that slab, then
    ''' the group's loads, and appends it to Foundations. ImportPilegroupProperties later reads the
    ''' piles back by the same kp index, so the pile order built here must keep following
    ''' pilegroup.Piles.
    ''' </summary>
    Friend Sub addPilegroup(ByRef grdmodel As SummaryTableBuilder.DesignSection, ByRef pilegroup As FootingModule.Footing)
        ' dgt is the number of decimal places used when rounding every pile segment end coordinate
        ' further down.
        Dim dgt As Integer = BinaryResources.GetInt(3)

        Dim slabPTSX(), slabPTSY() As Double
        pilegroup.GeneratePathPTS(slabPTSX, slabPTSY, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0)

        'piles connecting point
        Dim slabPTS As New List(Of FEnode3D)
        ' Reads the outline arrays from the upper bound downwards (upper bound minus i), so
        ' slabPTS holds the path in the reverse of the order GeneratePathPTS produced; every node
        ' sits at the cap's BaseElevation.
        For i As Integer = BinaryResources.GetInt(1) To slabPTSX.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
            slabPTS.Add(New FEnode3D(BinaryResources.GetInt(1), slabPTSX(slabPTSX.GetUpperBound(BinaryResources.GetInt(1)) - i), slabPTSY(slabPTSX.GetUpperBound(BinaryResources.GetInt(1)) - i), pilegroup.BaseElevation, BinaryResources.GetInt(1)))
        Next

        ' The slab stiffness scale is the stored gravity, except in the unit system matched on the
        ' next line, where it is derived from UnitScale raised to a resource exponent;
        ' ListOfPileElements applies the same rule to its grav value.
        Dim weightScale As Double = CountryLookup.GeneralInfo.Gravity
        If CountryLookup.GeneralInfo.UnitSystem = BinaryResources.GetInt(0) Then weightScale = BinaryResources.GetDouble(9) / Math.Pow(CountryLookup.GeneralInfo.UnitScale, BinaryResources.GetDouble(11))
        Dim sl As New WallDesign.UserPlate
        ' The factor multiplies the concrete unit weight handed to the slab, and
        ' IgnorePileCapWeight swaps in the alternative factor, so cap self-weight is controlled
        ' here without touching the Concrete table.
        Dim soilSamplePlaneFraction As Double = BinaryResources.GetDouble(9)
        If pilegroup.IgnorePileCapWeight = True Then
            soilSamplePlaneFraction = BinaryResources.GetDouble(8)
        End If

        ' Here the mesh size depends only on the refinement setting, whereas
        ' getPilegroupFESlabforPY also scales it by the slab size through getDmesh; a user mesh
        ' overrides both with meshraftFEM.
        Dim meshSlabFraction As Double = BinaryResources.GetDouble(92) / (grdmodel.meshrefinement + BinaryResources.GetInt(0))
        If grdmodel.userMesh = True Then meshSlabFraction = grdmodel.meshraftFEM

        ' Two direction vectors of resource-defined length, each with a single component set, give
        ' the slab its local in-plane axes.
        Dim firstVector(BinaryResources.GetInt(2) - 1) As Double
        firstVector(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(3)
        Dim secondVector(BinaryResources.GetInt(2) - 1) As Double
        secondVector(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(3)
        ' The slab is named by the footing TAG plus a decoded suffix, while the foundation below
        ' takes the bare TAG; pile connections later refer to the slab by this tag.
        Dim padConnectSlab As New FEslab3D(pilegroup.TAG & TextDecoder.Decode("", 62098), slabPTS, pilegroup.Thickness, weightScale * CountryLookup.Concrete(pilegroup.ConcMatIndex).E, CountryLookup.Concrete(pilegroup.ConcMatIndex).v, soilSamplePlaneFraction * CountryLookup.Concrete(pilegroup.ConcMatIndex).g, meshSlabFraction, pilegroup.IsActive, pilegroup.TreatAsPileRaft, firstVector, secondVector)
        Dim pad As New FEfoundation3D(pilegroup.TAG, padConnectSlab, BinaryResources.GetInt(0) <> 0)

        'piles
        For kp As Integer = BinaryResources.GetInt(1) To pilegroup.Piles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
            'pile elements
            Dim pileSegments As New List(Of FEgenericBeam3D)
            Dim segmentSecs As New List(Of Graphics3DbeamSection)
            Dim beamelements As List(Of FEbeamEuler3D)
            Dim beamSections As List(Of Lsection)
            'beam euler------------
            If pilegroup.Piles(kp).Element.MyPile.IsHelical = True Then
                ' Helical piles take their data from the anchor table, and the call must fill
                ' segmentSecs and beamSections as well as return the elements, because
                ' beamSections is assigned nowhere else on this branch.
                Dim helAnchors As MOD_Helical.Helical_Anchor = CountryLookup.HelicalAnchors(pilegroup.Piles(kp).Element.MyPile.Index)
                beamelements = ListOfPileElementsHelical(helAnchors, segmentSecs, pilegroup.Piles(kp).Element.MyPile, beamSections)
            Else
                beamelements = ListOfPileElements(pilegroup.Piles(kp).Element.MyPile) 'list of pile elements ..divided by sections
                ' ListOfPileElements returns one element per entry of Li in list order, so
                ' beamelements, beamSections and segmentSecs stay index-aligned for the segment
                ' loop below.
                beamSections = pilegroup.Piles(kp).Element.MyPile.Li
                For i As Integer = BinaryResources.GetInt(1) To beamelements.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    segmentSecs.Add(getPileGraphicOjbject(CountryLookup.Project3D.NonHelicalSections(pilegroup.Piles(kp).Element.MyPile.Li(i).NonHelicalIndex), System.Drawing.Color.IndianRed))
                Next
            End If

            ' Each element becomes one segment whose end points are the pile nodes at its
            ' section's lower and upper bounds along the pile.
            For i As Integer = BinaryResources.GetInt(1) To beamelements.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                Dim Sp As FEnode3D = pilegroup.Piles(kp).Element.MyPile.getNodeAtL(beamSections(i).LowerBound)
                Dim Ep As FEnode3D = pilegroup.Piles(kp).Element.MyPile.getNodeAtL(beamSections(i).UpperBound)
                ' Both ends are shifted by the gap between cap base and pile elevation so the pile
                ' hangs from the slab; for example Z = 100 and BaseElevation = 98 move every
                ' segment down by 2.
                Sp.z += pilegroup.BaseElevation - pilegroup.Piles(kp).Element.MyPile.Z
                Ep.z += pilegroup.BaseElevation - pilegroup.Piles(kp).Element.MyPile.Z

                Dim S As Graphics3DbeamSection = segmentSecs(i)
                ' Segment names join a decoded prefix, kp, a decoded separator and i; the pile
                ' built below uses the same prefix with kp alone.
                Dim segment As New FEgenericBeam3D(TextDecoder.Decode("", 62597) & kp & TextDecoder.Decode("", 61367) & i, BinaryResources.GetInt(0), Math.Round(Sp.x, dgt), Math.Round(Sp.y, dgt), Math.Round(Sp.z, dgt), Math.Round(Ep.x, dgt), Math.Round(Ep.y, dgt), Math.Round(Ep.z, dgt), pilegroup.IsActive, S, BinaryResources.GetInt(0) <> 0)
                ' The analysis stiffness is replaced by the Euler element's E, G, A, Iy, Iz and J,
                ' so these values, not those carried by S, govern the segment.
                segment.ModifyProperties(beamelements(i).E, beamelements(i).G, beamelements(i).A, beamelements(i).Iy, beamelements(i).Iz, beamelements(i).J, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                pileSegments.Add(segment)
            Next

            Dim pile As New FEpile3D(TextDecoder.Decode("", 62597) & kp, pilegroup.IsActive, pileSegments)
            pile.ConnectSegment()
            ' Only the first entry of pileSegments is tied to the slab by its tag; fixed piles get
            ' the slot-407 value for all six connection terms, other piles take slot 85 for the
            ' last three.
            If pilegroup.Piles(kp).PileIsFixed = True Then
                pile.pileSegments(BinaryResources.GetInt(1)).addBeamToSlabConnection(pad.slab.tag, BinaryResources.GetInt(3), BinaryResources.GetDouble(407), BinaryResources.GetDouble(407), BinaryResources.GetDouble(407), BinaryResources.GetDouble(407), BinaryResources.GetDouble(407), BinaryResources.GetDouble(407))
            Else
                pile.pileSegments(BinaryResources.GetInt(1)).addBeamToSlabConnection(pad.slab.tag, BinaryResources.GetInt(3), BinaryResources.GetDouble(407), BinaryResources.GetDouble(407), BinaryResources.GetDouble(407), BinaryResources.GetDouble(85), BinaryResources.GetDouble(85), BinaryResources.GetDouble(85))
            End If

            pad.AddPile(pile)
        Next

        ' Loads are attached while pad is still local and it joins Foundations only afterwards;
        ' DKlegacyRedim runs last on the footing.
        addPilegroupLoads(pilegroup, grdmodel, pad)
        Foundations.Add(pad)
        DKlegacyRedim(pilegroup)
    End Sub
    ''' <summary>
    ''' Builds the same cap slab as addPilegroup but returns it with no piles and without adding it
    ''' to Foundations; loads for entry Index are applied to it through addPilegroupLoadsPY before
    ''' return.
    ''' </summary>
    Friend Function getPilegroupFESlabforPY(ByRef grdmodel As SummaryTableBuilder.DesignSection, ByRef pilegroup As FootingModule.Footing, ByRef Index As Integer) As FEslab3D
        Dim slabPTSX(), slabPTSY() As Double
        pilegroup.GeneratePathPTS(slabPTSX, slabPTSY, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0)

        'pile node
        Dim slabPTS As New List(Of FEnode3D)
        For i As Integer = BinaryResources.GetInt(1) To slabPTSX.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
            slabPTS.Add(New FEnode3D(BinaryResources.GetInt(1), slabPTSX(slabPTSX.GetUpperBound(BinaryResources.GetInt(1)) - i), slabPTSY(slabPTSX.GetUpperBound(BinaryResources.GetInt(1)) - i), pilegroup.BaseElevation, BinaryResources.GetInt(1)))
        Next

        Dim weightScale As Double = CountryLookup.GeneralInfo.Gravity
        If CountryLookup.GeneralInfo.UnitSystem = BinaryResources.GetInt(0) Then weightScale = BinaryResources.GetDouble(9) / Math.Pow(CountryLookup.GeneralInfo.UnitScale, BinaryResources.GetDouble(11))
        Dim sl As New WallDesign.UserPlate
        Dim soilSamplePlaneFraction As Double = BinaryResources.GetDouble(9)
        If pilegroup.IgnorePileCapWeight = True Then
            soilSamplePlaneFraction = BinaryResources.GetDouble(8)
        End If

        ' Mesh size follows the slab's plan size from getDmesh, divided by refinement plus a
        ' resource constant and then by a further resource divisor, so at equal refinement a
        ' larger cap gets a larger element size.
        Dim meshSlabFraction As Double = getDmesh(slabPTS) / (grdmodel.meshrefinement + BinaryResources.GetInt(0)) / BinaryResources.GetDouble(11)
        If grdmodel.userMesh = True Then meshSlabFraction = grdmodel.meshraftFEM

        Dim firstVector(BinaryResources.GetInt(2) - 1) As Double
        firstVector(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(3)
        Dim secondVector(BinaryResources.GetInt(2) - 1) As Double
        secondVector(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(3)
        Dim padConnectSlab As New FEslab3D(pilegroup.TAG & TextDecoder.Decode("", 59909), slabPTS, pilegroup.Thickness, weightScale * CountryLookup.Concrete(pilegroup.ConcMatIndex).E, CountryLookup.Concrete(pilegroup.ConcMatIndex).v, soilSamplePlaneFraction * CountryLookup.Concrete(pilegroup.ConcMatIndex).g, meshSlabFraction, pilegroup.IsActive, pilegroup.TreatAsPileRaft, firstVector, secondVector)
        addPilegroupLoadsPY(pilegroup, grdmodel, Index, padConnectSlab)

        Return padConnectSlab
    End Function
    ''' <summary>
    ''' Returns a characteristic plan size of the outline: the shorter side of its bounding box,
    ''' possibly raised for elongated shapes.
    ''' </summary>
    Public Function getDmesh(ByRef slabPTS As List(Of FEnode3D)) As Double
        ' The four extents start at 0, the Double default, so the box always includes the origin;
        ' points whose x runs from 5 to 8 give a width of 8, not 3.
        Dim minX As Double
        Dim minY As Double
        Dim maxX As Double
        Dim maxY As Double

        For i As Integer = BinaryResources.GetInt(1) To slabPTS.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
            minX = Math.Min(minX, slabPTS(i).x)
            maxX = Math.Max(maxX, slabPTS(i).x)
            minY = Math.Min(minY, slabPTS(i).y)
            maxY = Math.Max(maxY, slabPTS(i).y)
        Next

        Dim Dmax As Double = Math.Max(maxX - minX, maxY - minY)
        Dim Dmin As Double = Math.Min(maxX - minX, maxY - minY)

        Dim Dmesh As Double = Math.Min(maxX - minX, maxY - minY)

        ' An elongated box, whose shorter side times the slot-93 factor is still below the longer
        ' side, takes the larger of Dmin and Dmin divided by the ArgSlotFifteen value; e.g. a 2 by
        ' 10 box starts at 2 and, when 2 times that factor is under 10, returns Max(2, 2 / that
        ' divisor).
        If Dmin * BinaryResources.GetDouble(93) < Dmax Then
            Dmesh = Math.Max(Dmesh, Dmin / BinaryResources.GetDouble(ArgSlotFifteen))
        End If

        Return Dmesh
    End Function
    ''' <summary>
    ''' Copies FE results of step nStep into each pile's stress points, pairing pilegroup.Piles(kp)
    ''' with piles(kp) of one fixed Foundations entry, which relies on addPilegroup having built
    ''' that foundation with the piles in the same order.
    ''' </summary>
    Friend Sub ImportPilegroupProperties(ByRef grdmodel As SummaryTableBuilder.DesignSection, ByRef nStep As Integer, ByRef pilegroup As FootingModule.Footing)
        For kp As Integer = BinaryResources.GetInt(1) To pilegroup.Piles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
            ParsePilePropertiesToStressPoint(pilegroup.Piles(kp).Element.MyRes.StressPoints(nStep), Foundations(BinaryResources.GetInt(1)).piles(kp))
        Next
    End Sub
    ''' <summary>
    ''' Same transfer for a standalone pile, reading the FE pile from one fixed entry of Piles.
    ''' </summary>
    Friend Sub ImportPileProperties(ByRef grdmodel As SummaryTableBuilder.DesignSection, ByRef nStep As Integer, ByRef pile As MOD_PileClass.Pile)
        ParsePilePropertiesToStressPoint(pile.MyRes.StressPoints(nStep), Piles(BinaryResources.GetInt(1)))
    End Sub
    ''' <summary>
    ''' For each stress point, finds the FE segment that holds it and fills its PYpileRES entry with
    ''' axial force, top and bottom moments and shears, displacements and rotations from that
    ''' segment.
    ''' </summary>
    Sub ParsePilePropertiesToStressPoint(ByRef PYmodel As MOD_HelicalPileResults.StressPoint, ByRef Pile As FEpile3D)
        ' Offset along the segment: TOP values are read at vpc minus it and BOT values at vpc plus
        ' it.
        Dim distance_to_section_z As Double = BinaryResources.GetDouble(241)

        For i As Integer = BinaryResources.GetInt(1) To PYmodel.X.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
            ' vpcT is the point's distance from the stress point at the loop's starting index
            ' divided by that point's distance to the last one; a point 4 along a 10-long line
            ' gives 0.4. When the last point coincides with the reference, the divisor is 0.
            Dim vpcT As Double = Math.Sqrt((PYmodel.X(i) - PYmodel.X(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11) + (PYmodel.Y(i) - PYmodel.Y(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11) + (PYmodel.Z(i) - PYmodel.Z(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11)) / Math.Sqrt((PYmodel.X.Last - PYmodel.X(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11) + (PYmodel.Y.Last - PYmodel.Y(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11) + (PYmodel.Z.Last - PYmodel.Z(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11))
            ' The fraction is laid onto the FE pile as a straight line from the first segment's
            ' start to the last segment's end, giving xpc, ypc, zpc as the matching FE position
            ' even though the two models use separate coordinates.
            Dim xpc As Double = Pile.pileSegments(BinaryResources.GetInt(1)).xs + vpcT * (Pile.pileSegments.Last.xf - Pile.pileSegments(BinaryResources.GetInt(1)).xs)
            Dim ypc As Double = Pile.pileSegments(BinaryResources.GetInt(1)).ys + vpcT * (Pile.pileSegments.Last.yf - Pile.pileSegments(BinaryResources.GetInt(1)).ys)
            Dim zpc As Double = Pile.pileSegments(BinaryResources.GetInt(1)).zs + vpcT * (Pile.pileSegments.Last.zf - Pile.pileSegments(BinaryResources.GetInt(1)).zs)

            For Each segm As FEgenericBeam3D In Pile.pileSegments
                ' vpc, the distance passed to every result getter, runs from the stress point's
                ' own coordinates to the segment start, not from the mapped FE position.
                Dim vpc As Double = Math.Sqrt((PYmodel.X(i) - segm.xs) ^ BinaryResources.GetDouble(11) + (PYmodel.Y(i) - segm.ys) ^ BinaryResources.GetDouble(11) + (PYmodel.Z(i) - segm.zs) ^ BinaryResources.GetDouble(11))
                ' The first segment whose line contains the mapped position supplies all results
                ' and the search stops; a point matched by no segment keeps its earlier values.
                If segm.Line.isInLineSegment(xpc, ypc, zpc) = True Then
                    ' Axial force is stored with its sign flipped, and the same value goes to both
                    ' the top and bottom fields.
                    PYmodel.PYpileRES(i).Paxial = -segm.GetN(vpc)
                    PYmodel.PYpileRES(i).PaxialBot = -segm.GetN(vpc)
                    ' XX moments come from GetM1 and XX shears from GetQ2, while YY uses GetM2 and
                    ' GetQ1; keep this pairing when adding fields.
                    PYmodel.PYpileRES(i).MBOT_XX = segm.GetM1(vpc + distance_to_section_z)
                    PYmodel.PYpileRES(i).MTOP_XX = segm.GetM1(vpc - distance_to_section_z)
                    PYmodel.PYpileRES(i).VBOT_XX = segm.GetQ2(vpc + distance_to_section_z)
                    PYmodel.PYpileRES(i).VTOP_XX = segm.GetQ2(vpc - distance_to_section_z)
                    PYmodel.PYpileRES(i).MBOT_YY = segm.GetM2(vpc + distance_to_section_z)
                    PYmodel.PYpileRES(i).MTOP_YY = segm.GetM2(vpc - distance_to_section_z)
                    PYmodel.PYpileRES(i).VBOT_YY = segm.GetQ1(vpc + distance_to_section_z)
                    PYmodel.PYpileRES(i).VTOP_YY = segm.GetQ1(vpc - distance_to_section_z)
                    PYmodel.PYpileRES(i).DX = segm.GetDX(vpc)
                    PYmodel.PYpileRES(i).DY = segm.GetDY(vpc)
                    PYmodel.PYpileRES(i).DZ = segm.GetDZ(vpc)
                    PYmodel.PYpileRES(i).RX = segm.GetRX(vpc)
                    PYmodel.PYpileRES(i).RY = segm.GetRY(vpc)
                    PYmodel.PYpileRES(i).RZ = segm.GetRZ(vpc)
                    Exit For
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Builds one Euler beam element per Lsection of Pile.Li, in list order, carrying only section
    ''' stiffness and mass: the material index is -1 and both nodes are Nothing, since addPilegroup
    ''' supplies geometry later through getNodeAtL.
    ''' </summary>
    Public Function ListOfPileElements(ByRef Pile As MOD_Helical.Helical_Pile) As List(Of FEbeamEuler3D)
        Dim lp As New List(Of FEbeamEuler3D)
        Dim pilematIndex As Integer = -1
        Dim startNode As FEnode3D = Nothing
        Dim endNode As FEnode3D = Nothing
        For Each Sec As Lsection In Pile.Li
            Dim pSEC As ParentSection = CountryLookup.Project3D.NonHelicalSections(Sec.NonHelicalIndex)
            ' These unit factors depend only on project settings, so every section gets the same
            ' values.
            Dim slopecor As Double = Math.Pow(CountryLookup.Project3D.GeneralInfo.UnitScale, BinaryResources.GetDouble(ArgSlotFifteen))
            Dim uLength As Double = Math.Pow(CountryLookup.Project3D.GeneralInfo.UnitScale, BinaryResources.GetDouble(11))
            Dim lumpMassW As Double = CountryLookup.Project3D.GeneralInfo.UnitScale
            Dim grav As Double
            ' Uses the same unit-system rule as the slab's weightScale: a derived gravity for the
            ' matched system, otherwise the stored Gravity.
            If CountryLookup.Project3D.GeneralInfo.UnitSystem = BinaryResources.GetInt(0) Then
                grav = BinaryResources.GetDouble(9) / Math.Pow(CountryLookup.Project3D.GeneralInfo.UnitScale, BinaryResources.GetDouble(11))
            Else
                grav = CountryLookup.Project3D.GeneralInfo.Gravity
            End If
            Dim uElasticSect As ElasticSection = pSEC.getElasticSection(BinaryResources.GetInt(1), uLength, lumpMassW, grav, slopecor, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1), BinaryResources.GetInt(1))
            Dim E As Double = uElasticSect.getE
            ' G comes from E and a fixed resource ratio, not from the section's own data.
            Dim G As Double = E / BinaryResources.GetDouble(890)
            Dim I2 As Double = uElasticSect.getIy
            Dim I3 As Double = uElasticSect.GetIz
            Dim A As Double = uElasticSect.getA
            ' J is derived from I2 and I3 only.
            Dim J As Double = Math.Sqrt(I2 ^ BinaryResources.GetDouble(11) + I3 ^ BinaryResources.GetDouble(11))
            Dim BE As New FEbeamEuler3D(pilematIndex, startNode, endNode, A, E, G, I2, I3, J, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
            ' Mass uses the unit weight of one fixed Concrete entry, whatever the pile's own
            ' material.
            BE.Mass = A * CountryLookup.Project3D.Concrete(BinaryResources.GetInt(1)).g
            lp.Add(BE)
        Next
        Return lp
    End Function
End Class
