Imports System.Reflection

Module FoundationModels
    Public Function ShallowFoundationModel(ByVal Z, ByVal Y, ByVal X1, ByVal X2, ByVal X3, ByVal Modules, ByRef coreAtu, ByVal Slab, ByVal outputPath)
        ' Division counts, edge and side settings, and the enlarged plan extents all come from
        ' BinaryResources, so the whole mesh density changes with those entries and not with the
        ' arguments; bZ and bY are the outer plan sizes, each scaled from Z and Y by the same
        ' resource factor.
        Dim nndiv = BinaryResources.GetInt(15)
        Dim nydiv = BinaryResources.GetInt(15)
        Dim nnside = BinaryResources.GetInt(1)
        Dim nnedge = BinaryResources.GetInt(1)
        Dim bZ As Double = BinaryResources.GetInt(17) * Z
        Dim bY As Double = BinaryResources.GetInt(17) * Y


        ' The inner footprint size is kept separately because ReadjustMeshQuadratic below needs it
        ' after bZ and bY have been derived.
        Dim holeOutx = Z
        Dim holeOuty = Y

        ' The footprint mesh covers Z by Y; its node and element tables feed the bricks, the plate
        ' quads and the equal-DOF links later, so its numbering must stay stable.
        Dim meshoutside As HelixPile.MeshLORNETIA = HelixPile.StructuredMeshing.MeshGrid(Z, Y, nndiv, nydiv, nnedge, nnside)
        ' The surrounding mesh spans bZ by bY with a hole a few element widths larger than the
        ' footprint, where the widths are Z/nndiv and Y/nydiv, so the two meshes can be merged
        ' without overlapping nodes.
        Dim meshInside As HelixPile.MeshLORNETIA = HelixPile.StructuredMeshing.MeshGridHole(bZ, bY, nndiv, nydiv, Z + BinaryResources.GetInt(3) * Z / nndiv, Y + BinaryResources.GetInt(3) * Y / nydiv, nnedge, nnside)

        ' Node coordinates of the surrounding mesh are remapped so that a point at the hole size
        ' stays where it is and a point at bZ/GetDouble(11) (or bY) moves to the target distance
        ' given by the last two arguments; this grades the element sizes outward.
        ReadjustMeshQuadratic(meshInside.Nodes, holeOutx / BinaryResources.GetInt(3), holeOuty / BinaryResources.GetInt(3), bZ / BinaryResources.GetDouble(11), bY / BinaryResources.GetDouble(11), BinaryResources.GetInt(42) * holeOutx / BinaryResources.GetInt(3), BinaryResources.GetInt(42) * holeOuty / BinaryResources.GetInt(3))


        Dim MeshCtoCut As New HelixPile.MeshLORNETIA
        ' From here on, every solid layer is a copy of this merged plan mesh, so the ids read from
        ' MeshCtoCut.Nodes drive all later node numbering.
        MeshCtoCut.CombineMesh(meshoutside, meshInside)

        ' Ym is a System.Math function, chosen by name through TextDecoder.Decode and reflection,
        ' applied to the two scaled element widths; it sets the vertical division size used for
        ' the layer count below.
        Dim Ym As Double = GetType(System.Math).InvokeMember(TextDecoder.Decode("", 59847), BindingFlags.InvokeMethod Or BindingFlags.Public Or BindingFlags.Static, Nothing, Nothing, New Object() {BinaryResources.GetInt(3) * Z / nndiv, BinaryResources.GetInt(3) * Y / nydiv})

        ' The layer count comes from a value read by name from one coreAtu entry, divided by Ym
        ' and truncated with CInt, then clamped between two resource bounds so a very thin or very
        ' thick value cannot give too few or too many layers.
        Dim slabThick = Math.Min(Math.Max(CInt(GetType(System.Math).InvokeMember(TextDecoder.Decode("", 60704), BindingFlags.InvokeMethod Or BindingFlags.Public Or BindingFlags.Static, Nothing, Nothing, New Object() {CallByName(coreAtu(CallByName(coreAtu, TextDecoder.Decode("", 62054), CallType.Get) - BinaryResources.GetInt(0)), TextDecoder.Decode("", 61937), CallType.Get)}) / Ym), BinaryResources.GetInt(17)), BinaryResources.GetInt(23))


        ' The element height divides the same coreAtu value evenly by slabThick, so the top
        ' elevation in AtZlist ends up equal to that value plus the base elevation.
        Dim eleSlabThick As Double = CallByName(coreAtu(CallByName(coreAtu, TextDecoder.Decode("", 62054), CallType.Get) - BinaryResources.GetInt(0)), TextDecoder.Decode("", 61937), CallType.Get) / slabThick

        ' Create a list at Z height
        Dim AtZlist As New List(Of Double)
        Dim AtYlist As New List(Of Double)
        Dim AtXlist As New List(Of Double)
        ' set point
        AtZlist.Add(BinaryResources.GetDouble(8))
        ' Each pass appends the previous elevation plus eleSlabThick, so AtZlist holds evenly
        ' spaced elevations that start from the base value added just above.
        For i = BinaryResources.GetInt(0) To slabThick
            AtZlist.Add(AtZlist(i - BinaryResources.GetInt(0)) + eleSlabThick)
        Next


        Dim femModel As New HelixPile.FEMssi3D
        ' nodeIndexCheck maps a layered node id (layer offset plus plan id) to the node's position
        ' in femModel.Nodes; it is sized from the largest plan id times the number of levels so
        ' that every id built in the loops below has a slot.
        Dim nodeIndexCheck(MeshCtoCut.Nodes(MeshCtoCut.Nodes.GetUpperBound(BinaryResources.GetInt(1)), BinaryResources.GetInt(1)) * AtZlist.Count) As Integer


        ' Each coreAtu entry becomes one elastic material, numbered by its loop index plus a
        ' resource offset; the brick mass below reads only the material at the first index.
        For i = BinaryResources.GetInt(1) To CallByName(coreAtu, TextDecoder.Decode("", 62054), CallType.Get) - BinaryResources.GetInt(0)
            femModel.ndMaterials.Add(New HelixPile.ndElastic(i + BinaryResources.GetInt(0), coreAtu(i).fcprime, CallByName(coreAtu(i), TextDecoder.Decode("", 61992), CallType.Get), coreAtu(i).shearEspecificWeight))
        Next


        ' Each level repeats every plan node at that level's elevation; the id is the last plan id
        ' times the level index plus the plan id, so ids from different levels cannot collide as
        ' long as plan ids do not exceed the last one.
        For jj = BinaryResources.GetInt(1) To AtZlist.Count - BinaryResources.GetInt(0)
            For i = BinaryResources.GetInt(1) To MeshCtoCut.Nodes.GetUpperBound(BinaryResources.GetInt(1))
                femModel.Nodes.Add(New HelixPile.NodeLORNETIA(MeshCtoCut.Nodes(MeshCtoCut.Nodes.GetUpperBound(BinaryResources.GetInt(1)), BinaryResources.GetInt(1)) * jj + MeshCtoCut.Nodes(i, BinaryResources.GetInt(1)), MeshCtoCut.Nodes(i, BinaryResources.GetInt(0)), MeshCtoCut.Nodes(i, BinaryResources.GetInt(3)), AtZlist(jj), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1)))
                ' The map stores the position just appended, so any later lookup through
                ' nodeIndexCheck returns a node whose id matches the key.
                nodeIndexCheck(MeshCtoCut.Nodes(MeshCtoCut.Nodes.GetUpperBound(BinaryResources.GetInt(1)), BinaryResources.GetInt(1)) * jj + MeshCtoCut.Nodes(i, BinaryResources.GetInt(1))) = femModel.Nodes.Count - BinaryResources.GetInt(0)
            Next
        Next
        ' The same counter numbers bricks and then boundary elements, so the two kinds of element
        ' share one sequence of ids.
        Dim counterNdBricks As Integer = BinaryResources.GetInt(0)
        ' Bricks fill the gaps between consecutive levels, so the loop stops one resource offset
        ' short of the last level.
        For jj = BinaryResources.GetInt(1) To AtZlist.Count - BinaryResources.GetInt(3)
            For i = BinaryResources.GetInt(1) To MeshCtoCut.Elements.GetUpperBound(BinaryResources.GetInt(1))

                ' The first four corners take plan element vertices on level jj; the next four
                ' take the same vertices one level up, giving the hexahedron ordering (bottom
                ' face, then top face) that the face tests below depend on.
                Dim nd1 As Integer = MeshCtoCut.Elements(i, BinaryResources.GetInt(0)) + MeshCtoCut.Nodes(MeshCtoCut.Nodes.GetUpperBound(BinaryResources.GetInt(1)), BinaryResources.GetInt(1)) * jj
                Dim nd2 As Integer = MeshCtoCut.Elements(i, BinaryResources.GetInt(15)) + MeshCtoCut.Nodes(MeshCtoCut.Nodes.GetUpperBound(BinaryResources.GetInt(1)), BinaryResources.GetInt(1)) * jj
                Dim nd3 As Integer = MeshCtoCut.Elements(i, BinaryResources.GetInt(2)) + MeshCtoCut.Nodes(MeshCtoCut.Nodes.GetUpperBound(BinaryResources.GetInt(1)), BinaryResources.GetInt(1)) * jj
                Dim nd4 As Integer = MeshCtoCut.Elements(i, BinaryResources.GetInt(3)) + MeshCtoCut.Nodes(MeshCtoCut.Nodes.GetUpperBound(BinaryResources.GetInt(1)), BinaryResources.GetInt(1)) * jj
                Dim nd5 As Integer = MeshCtoCut.Elements(i, BinaryResources.GetInt(0)) + MeshCtoCut.Nodes(MeshCtoCut.Nodes.GetUpperBound(BinaryResources.GetInt(1)), BinaryResources.GetInt(1)) * (jj + BinaryResources.GetInt(0))
                Dim nd6 As Integer = MeshCtoCut.Elements(i, BinaryResources.GetInt(15)) + MeshCtoCut.Nodes(MeshCtoCut.Nodes.GetUpperBound(BinaryResources.GetInt(1)), BinaryResources.GetInt(1)) * (jj + BinaryResources.GetInt(0))
                Dim nd7 As Integer = MeshCtoCut.Elements(i, BinaryResources.GetInt(2)) + MeshCtoCut.Nodes(MeshCtoCut.Nodes.GetUpperBound(BinaryResources.GetInt(1)), BinaryResources.GetInt(1)) * (jj + BinaryResources.GetInt(0))
                Dim nd8 As Integer = MeshCtoCut.Elements(i, BinaryResources.GetInt(3)) + MeshCtoCut.Nodes(MeshCtoCut.Nodes.GetUpperBound(BinaryResources.GetInt(1)), BinaryResources.GetInt(1)) * (jj + BinaryResources.GetInt(0))

                ' The plan outline of the brick's bottom face is built from the already placed FEM
                ' nodes, so its coordinates include the ReadjustMeshQuadratic remapping.
                Dim x1points As New HelixPile.polygon(BinaryResources.GetInt(0))
                x1points.addPoint(New HelixPile.point2d(femModel.Nodes(nodeIndexCheck(nd1)).x, femModel.Nodes(nodeIndexCheck(nd1)).y))
                x1points.addPoint(New HelixPile.point2d(femModel.Nodes(nodeIndexCheck(nd2)).x, femModel.Nodes(nodeIndexCheck(nd2)).y))
                x1points.addPoint(New HelixPile.point2d(femModel.Nodes(nodeIndexCheck(nd3)).x, femModel.Nodes(nodeIndexCheck(nd3)).y))
                x1points.addPoint(New HelixPile.point2d(femModel.Nodes(nodeIndexCheck(nd4)).x, femModel.Nodes(nodeIndexCheck(nd4)).y))
                ' The stored "Vol" is material density times the plan area times the layer height
                ' taken from node4 to node8, so it is in fact a mass; Abs keeps the height
                ' positive whichever level is higher.
                Dim Vol As Double = femModel.ndMaterials(BinaryResources.GetInt(1)).rho * getArea(x1points) * System.Math.Abs(femModel.Nodes(nodeIndexCheck(nd4)).z - femModel.Nodes(nodeIndexCheck(nd8)).z)
                ' The brick keeps the layered ids, not the list positions, so every later use maps
                ' them back through nodeIndexCheck.
                femModel.bricks.Add(New HelixPile.Brick(counterNdBricks, nd1, nd2, nd3, nd4, nd5, nd6, nd7, nd8, BinaryResources.GetInt(0), Vol))

                counterNdBricks += BinaryResources.GetInt(0)
            Next
        Next
        ' Each brick is checked for faces on the outer boundary; the X pair and the Y pair are
        ' separate If blocks, so a corner brick can receive both an X face and a Y face, plus a
        ' top face.
        For i = BinaryResources.GetInt(1) To femModel.bricks.Count - BinaryResources.GetInt(0)
            'end points X
            If System.Math.Round(femModel.Nodes(nodeIndexCheck(femModel.bricks(i).node5)).x, BinaryResources.GetInt(16)) = -bZ / BinaryResources.GetDouble(11) Then
                ' R is the distance of node5 from the coordinate origin, passed to the boundary
                ' element together with the first material's properties.
                Dim R As Double = System.Math.Sqrt(System.Math.Pow(femModel.Nodes(nodeIndexCheck(femModel.bricks(i).node5)).z, BinaryResources.GetDouble(11)) + System.Math.Pow(femModel.Nodes(nodeIndexCheck(femModel.bricks(i).node5)).x, BinaryResources.GetDouble(11)) + System.Math.Pow(femModel.Nodes(nodeIndexCheck(femModel.bricks(i).node5)).y, BinaryResources.GetDouble(11)))
                ' The face on the negative X side uses corners 4, 1, 5 and 8; the direction code
                ' passed here matches the projection code given to getArea just after, so both see
                ' the same plane.
                femModel.boundaryelements.Add(New HelixPile.boundaryelement(counterNdBricks, femModel.bricks(i).node4, femModel.bricks(i).Node1, femModel.bricks(i).node5, femModel.bricks(i).node8, coreAtu(BinaryResources.GetInt(1)).fcprime, coreAtu(BinaryResources.GetInt(1)).Eprime, coreAtu(BinaryResources.GetInt(1)).shearEspecificWeight, R, BinaryResources.GetInt(0), BinaryResources.GetDouble(250), BinaryResources.GetDouble(383), BinaryResources.GetInt(0) <> 0))
                ' The element just added is fetched back through the list count so its area can be
                ' set after construction.
                Dim A1 = femModel.boundaryelements(femModel.boundaryelements.Count - BinaryResources.GetInt(0))
                ' Direction code GetInt(0) makes getArea project the face onto the y-z plane,
                ' which is the plane of an X-boundary face.
                Dim area As Object = getArea(femModel.Nodes(nodeIndexCheck(femModel.bricks(i).node4)), femModel.Nodes(nodeIndexCheck(femModel.bricks(i).Node1)), femModel.Nodes(nodeIndexCheck(femModel.bricks(i).node5)), femModel.Nodes(nodeIndexCheck(femModel.bricks(i).node8)), BinaryResources.GetInt(0))
                A1.Area = area
                counterNdBricks += BinaryResources.GetInt(0)
            ElseIf System.Math.Round(femModel.Nodes(nodeIndexCheck(femModel.bricks(i).node7)).x, BinaryResources.GetInt(16)) = bZ / BinaryResources.GetDouble(11) Then
                Dim R As Double = System.Math.Sqrt(System.Math.Pow(femModel.Nodes(nodeIndexCheck(femModel.bricks(i).node7)).z, BinaryResources.GetDouble(11)) + System.Math.Pow(femModel.Nodes(nodeIndexCheck(femModel.bricks(i).node7)).x, BinaryResources.GetDouble(11)) + System.Math.Pow(femModel.Nodes(nodeIndexCheck(femModel.bricks(i).node7)).y, BinaryResources.GetDouble(11)))
                femModel.boundaryelements.Add(New HelixPile.boundaryelement(counterNdBricks, femModel.bricks(i).node3, femModel.bricks(i).node2, femModel.bricks(i).node6, femModel.bricks(i).node7, coreAtu(BinaryResources.GetInt(1)).fcprime, coreAtu(BinaryResources.GetInt(1)).Eprime, coreAtu(BinaryResources.GetInt(1)).shearEspecificWeight, R, BinaryResources.GetInt(0), BinaryResources.GetDouble(250), BinaryResources.GetDouble(383), BinaryResources.GetInt(0) <> 0))
                Dim A1 = femModel.boundaryelements(femModel.boundaryelements.Count - BinaryResources.GetInt(0))
                Dim area As Object = getArea(femModel.Nodes(nodeIndexCheck(femModel.bricks(i).node3)), femModel.Nodes(nodeIndexCheck(femModel.bricks(i).node2)), femModel.Nodes(nodeIndexCheck(femModel.bricks(i).node6)), femModel.Nodes(nodeIndexCheck(femModel.bricks(i).node7)), BinaryResources.GetInt(0))
                A1.Area = area
                counterNdBricks += BinaryResources.GetInt(0)
            End If

            ' end points Y
            If System.Math.Round(femModel.Nodes(nodeIndexCheck(femModel.bricks(i).node5)).y, BinaryResources.GetInt(16)) = -bY / BinaryResources.GetDouble(11) Then
                Dim R As Double = System.Math.Sqrt(System.Math.Pow(femModel.Nodes(nodeIndexCheck(femModel.bricks(i).node5)).z, BinaryResources.GetDouble(11)) + System.Math.Pow(femModel.Nodes(nodeIndexCheck(femModel.bricks(i).node5)).x, BinaryResources.GetDouble(11)) + System.Math.Pow(femModel.Nodes(nodeIndexCheck(femModel.bricks(i).node5)).y, BinaryResources.GetDouble(11)))
                femModel.boundaryelements.Add(New HelixPile.boundaryelement(counterNdBricks, femModel.bricks(i).Node1, femModel.bricks(i).node5, femModel.bricks(i).node6, femModel.bricks(i).node2, coreAtu(BinaryResources.GetInt(1)).fcprime, coreAtu(BinaryResources.GetInt(1)).Eprime, coreAtu(BinaryResources.GetInt(1)).shearEspecificWeight, R, BinaryResources.GetInt(3), BinaryResources.GetDouble(250), BinaryResources.GetDouble(383), BinaryResources.GetInt(0) <> 0))
                Dim A1 = femModel.boundaryelements(femModel.boundaryelements.Count - BinaryResources.GetInt(0))
                Dim area As Object = getArea(femModel.Nodes(nodeIndexCheck(femModel.bricks(i).Node1)), femModel.Nodes(nodeIndexCheck(femModel.bricks(i).node5)), femModel.Nodes(nodeIndexCheck(femModel.bricks(i).node6)), femModel.Nodes(nodeIndexCheck(femModel.bricks(i).node2)), BinaryResources.GetInt(3))
                A1.Area = area
                counterNdBricks += BinaryResources.GetInt(0)
            ElseIf System.Math.Round(femModel.Nodes(nodeIndexCheck(femModel.bricks(i).node7)).y, BinaryResources.GetInt(16)) = bY / BinaryResources.GetDouble(11) Then
                Dim R As Double = System.Math.Sqrt(System.Math.Pow(femModel.Nodes(nodeIndexCheck(femModel.bricks(i).node5)).z, BinaryResources.GetDouble(11)) + System.Math.Pow(femModel.Nodes(nodeIndexCheck(femModel.bricks(i).node7)).x, BinaryResources.GetDouble(11)) + System.Math.Pow(femModel.Nodes(nodeIndexCheck(femModel.bricks(i).node7)).y, BinaryResources.GetDouble(11)))
                femModel.boundaryelements.Add(New HelixPile.boundaryelement(counterNdBricks, femModel.bricks(i).node4, femModel.bricks(i).node8, femModel.bricks(i).node7, femModel.bricks(i).node3, coreAtu(BinaryResources.GetInt(1)).fcprime, coreAtu(BinaryResources.GetInt(1)).Eprime, coreAtu(BinaryResources.GetInt(1)).shearEspecificWeight, R, BinaryResources.GetInt(3), BinaryResources.GetDouble(250), BinaryResources.GetDouble(383), BinaryResources.GetInt(0) <> 0))
                Dim A1 = femModel.boundaryelements(femModel.boundaryelements.Count - BinaryResources.GetInt(0))
                Dim area As Object = getArea(femModel.Nodes(nodeIndexCheck(femModel.bricks(i).node4)), femModel.Nodes(nodeIndexCheck(femModel.bricks(i).node8)), femModel.Nodes(nodeIndexCheck(femModel.bricks(i).node7)), femModel.Nodes(nodeIndexCheck(femModel.bricks(i).node3)), BinaryResources.GetInt(3))
                A1.Area = area
                counterNdBricks += BinaryResources.GetInt(0)
            End If
            ' top Z
            If System.Math.Round(femModel.Nodes(nodeIndexCheck(femModel.bricks(i).node5)).z, BinaryResources.GetInt(16)) = AtZlist(AtZlist.Count - BinaryResources.GetInt(0)) Then
                ' R for the top face again uses node5, which lies on that face.
                Dim R As Double = System.Math.Sqrt(System.Math.Pow(femModel.Nodes(nodeIndexCheck(femModel.bricks(i).node5)).z, BinaryResources.GetDouble(11)) + System.Math.Pow(femModel.Nodes(nodeIndexCheck(femModel.bricks(i).node5)).x, BinaryResources.GetDouble(11)) + System.Math.Pow(femModel.Nodes(nodeIndexCheck(femModel.bricks(i).node5)).y, BinaryResources.GetDouble(11)))
                ' The Slab flag picks between two parameter sets: one reuses the first material's
                ' unit weight and the resource values given to the side faces, the other uses
                ' fixed resource values and a different final flag.
                If Slab = (BinaryResources.GetInt(1) <> 0) Then
                    femModel.boundaryelements.Add(New HelixPile.boundaryelement(counterNdBricks, femModel.bricks(i).node5, femModel.bricks(i).node6, femModel.bricks(i).node7, femModel.bricks(i).node8, coreAtu(BinaryResources.GetInt(1)).fcprime, coreAtu(BinaryResources.GetInt(1)).Eprime, coreAtu(BinaryResources.GetInt(1)).shearEspecificWeight, R, BinaryResources.GetInt(2), BinaryResources.GetDouble(250), BinaryResources.GetDouble(383), BinaryResources.GetInt(0) <> 0))
                Else
                    femModel.boundaryelements.Add(New HelixPile.boundaryelement(counterNdBricks, femModel.bricks(i).node5, femModel.bricks(i).node6, femModel.bricks(i).node7, femModel.bricks(i).node8, coreAtu(BinaryResources.GetInt(1)).fcprime, coreAtu(BinaryResources.GetInt(1)).Eprime, BinaryResources.GetInt(719), R, BinaryResources.GetInt(2), BinaryResources.GetInt(1381), BinaryResources.GetInt(1381), BinaryResources.GetInt(1) <> 0))
                End If

                Dim A1 = femModel.boundaryelements(femModel.boundaryelements.Count - BinaryResources.GetInt(0))
                ' Direction code GetInt(2) projects the top face onto the x-y plane.
                Dim area As Object = getArea(femModel.Nodes(nodeIndexCheck(femModel.bricks(i).node5)), femModel.Nodes(nodeIndexCheck(femModel.bricks(i).node6)), femModel.Nodes(nodeIndexCheck(femModel.bricks(i).node7)), femModel.Nodes(nodeIndexCheck(femModel.bricks(i).node8)), BinaryResources.GetInt(2))
                A1.Area = area


                counterNdBricks += BinaryResources.GetInt(0)
            End If

        Next
        ' One elastic plate section is built from X1, X2, X3 and Modules; the quads below refer to
        ' it by its resource id.
        femModel.sections.Add(New HelixPile.PlateElasticSection(BinaryResources.GetInt(0), X2, X3, X1, Modules))


        ' nodeqe keeps the plan id of the one footprint node whose coordinates match the test
        ' below, and nodep1 keeps the id given to its plate copy; both are read again when
        ' building quads and reordering DOFs.
        Dim nodeqe As Integer
        Dim nodep1 As Integer
        ' Every footprint node gets a companion plate node with an offset id, tied to the solid
        ' node of the same plan id through equalDOF, so the plate and the top of the solid move
        ' together.
        For i = BinaryResources.GetInt(1) To meshoutside.Nodes.GetUpperBound(BinaryResources.GetInt(1))
            ' The node whose x and y both equal the same resource constant used as the base
            ' elevation gets a special id, placed after all the offset plate ids, instead of the
            ' plain offset.
            If meshoutside.Nodes(i, BinaryResources.GetInt(0)) = BinaryResources.GetDouble(8) And meshoutside.Nodes(i, BinaryResources.GetInt(3)) = BinaryResources.GetDouble(8) Then
                nodeqe = meshoutside.Nodes(i, BinaryResources.GetInt(1))
                nodep1 = BinaryResources.GetInt(3266) + meshoutside.Nodes.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(3)
                femModel.Nodes3dof.Add(New HelixPile.NodeLORNETIA(nodep1, meshoutside.Nodes(i, BinaryResources.GetInt(0)), meshoutside.Nodes(i, BinaryResources.GetInt(3)), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1)))
                femModel.equalDOF.Add(New HelixPile.equalDOF(nodep1, meshoutside.Nodes(i, BinaryResources.GetInt(1))))
            Else
                ' All other plate nodes take the plan id plus a fixed resource offset, and the
                ' equalDOF link pairs that offset id with the plain plan id.
                femModel.Nodes3dof.Add(New HelixPile.NodeLORNETIA(BinaryResources.GetDouble(942) + meshoutside.Nodes(i, BinaryResources.GetInt(1)), meshoutside.Nodes(i, BinaryResources.GetInt(0)), meshoutside.Nodes(i, BinaryResources.GetInt(3)), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1)))
                femModel.equalDOF.Add(New HelixPile.equalDOF(meshoutside.Nodes(i, BinaryResources.GetInt(1)) + BinaryResources.GetDouble(942), meshoutside.Nodes(i, BinaryResources.GetInt(1))))
            End If
        Next

        ' Plate quads reuse the footprint elements, with every vertex id shifted by a resource
        ' offset.
        For i = BinaryResources.GetInt(1) To meshoutside.Elements.GetUpperBound(BinaryResources.GetInt(1))
            Dim nodeq0 = BinaryResources.GetInt(3266) + meshoutside.Elements(i, BinaryResources.GetInt(0))
            Dim nodeq1 = BinaryResources.GetInt(3266) + meshoutside.Elements(i, BinaryResources.GetInt(3))
            Dim nodeq2 = BinaryResources.GetInt(3266) + meshoutside.Elements(i, BinaryResources.GetInt(2))
            Dim nodeq3 = BinaryResources.GetInt(3266) + meshoutside.Elements(i, BinaryResources.GetInt(15))
            ' A vertex that is the special node is redirected to nodep1, so quads touching it
            ' connect to the plate node created for it instead of an offset id that was never
            ' created.
            If meshoutside.Elements(i, BinaryResources.GetInt(0)) = nodeqe Then
                nodeq0 = nodep1
            End If
            If meshoutside.Elements(i, BinaryResources.GetInt(3)) = nodeqe Then
                nodeq1 = nodep1
            End If
            If meshoutside.Elements(i, BinaryResources.GetInt(2)) = nodeqe Then
                nodeq2 = nodep1
            End If
            If meshoutside.Elements(i, BinaryResources.GetInt(15)) = nodeqe Then
                nodeq3 = nodep1
            End If

            ' The quad id is the shifted plan element id, and its corners are taken in the order
            ' 0, 3, 2, 15 of the resource column indices, which need not match the order of the
            ' solid face.
            femModel.quads.Add(New HelixPile.QuadElement(BinaryResources.GetInt(3266) + meshoutside.Elements(i, BinaryResources.GetInt(1)), nodeq0, nodeq1, nodeq2, nodeq3, BinaryResources.GetInt(0)))
        Next

        ' The model is written out before the DOF lists below are computed; those lists only read
        ' femModel and do not change it.
        femModel.record(outputPath, "Node Mesh DOF")


        ' EquivNumbering is a permutation of DOF positions: entry k says which slot of the
        ' per-node arrays (Volumes, alphaC) fills output position k, so both output files follow
        ' the same order.
        Dim EquivNumbering As New List(Of Integer)

        ' It is first filled with one placeholder value per DOF, three per solid node and three
        ' per plate node by the resource multiplier, so indexed writes below land on existing
        ' entries.
        For i = BinaryResources.GetInt(1) To BinaryResources.GetInt(2) * femModel.Nodes.Count + BinaryResources.GetInt(2) * femModel.Nodes3dof.Count - BinaryResources.GetInt(0)
            EquivNumbering.Add(BinaryResources.GetInt(1))
        Next

        ' counter walks the DOFs of plain solid nodes; counter6dof walks the footprint nodes in
        ' table order, which works only because those nodes appear in femModel.Nodes in that same
        ' order.
        Dim counter As Integer = BinaryResources.GetInt(1)
        Dim counter6dof As Integer = BinaryResources.GetInt(1)

        For i = BinaryResources.GetInt(1) To femModel.Nodes.Count - BinaryResources.GetInt(0)
            ' Once every footprint node has been matched, all remaining solid nodes take the plain
            ' branch.
            If counter6dof <= meshoutside.Nodes.GetUpperBound(BinaryResources.GetInt(1)) Then
                ' When solid node i is the footprint node being waited for, its three solid DOFs
                ' and the three DOFs of its plate companion are placed together in the block
                ' reserved for footprint nodes near the end.
                If nodeIndexCheck(meshoutside.Nodes(counter6dof, BinaryResources.GetInt(1))) = i Then
                    EquivNumbering(BinaryResources.GetInt(2) * (femModel.Nodes.Count) - BinaryResources.GetInt(2) * (meshoutside.Nodes.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0)) + counter6dof * BinaryResources.GetInt(17)) = BinaryResources.GetInt(2) * i
                    EquivNumbering(BinaryResources.GetInt(2) * (femModel.Nodes.Count) - BinaryResources.GetInt(2) * (meshoutside.Nodes.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0)) + counter6dof * BinaryResources.GetInt(17) + BinaryResources.GetInt(0)) = BinaryResources.GetInt(2) * i + BinaryResources.GetInt(0)
                    EquivNumbering(BinaryResources.GetInt(2) * (femModel.Nodes.Count) - BinaryResources.GetInt(2) * (meshoutside.Nodes.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0)) + counter6dof * BinaryResources.GetInt(17) + BinaryResources.GetInt(3)) = BinaryResources.GetInt(2) * i + BinaryResources.GetInt(3)

                    ' The plate companion's DOFs point past all the solid DOFs, at the block
                    ' indexed by counter6dof.
                    EquivNumbering(BinaryResources.GetInt(2) * (femModel.Nodes.Count) - BinaryResources.GetInt(2) * (meshoutside.Nodes.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0)) + counter6dof * BinaryResources.GetInt(17) + BinaryResources.GetInt(2)) = BinaryResources.GetInt(2) * (femModel.Nodes.Count) + counter6dof * BinaryResources.GetInt(2)
                    EquivNumbering(BinaryResources.GetInt(2) * (femModel.Nodes.Count) - BinaryResources.GetInt(2) * (meshoutside.Nodes.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0)) + counter6dof * BinaryResources.GetInt(17) + BinaryResources.GetInt(15)) = BinaryResources.GetInt(2) * (femModel.Nodes.Count) + counter6dof * BinaryResources.GetInt(2) + BinaryResources.GetInt(0)
                    EquivNumbering(BinaryResources.GetInt(2) * (femModel.Nodes.Count) - BinaryResources.GetInt(2) * (meshoutside.Nodes.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0)) + counter6dof * BinaryResources.GetInt(17) + BinaryResources.GetInt(16)) = BinaryResources.GetInt(2) * (femModel.Nodes.Count) + counter6dof * BinaryResources.GetInt(2) + BinaryResources.GetInt(3)
                    counter6dof += BinaryResources.GetInt(0)
                    counter += BinaryResources.GetInt(2)

                Else

                    ' Plain solid nodes get three consecutive entries, shifted back by the size of
                    ' the footprint block so they come before it.
                    EquivNumbering(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(2) * (meshoutside.Nodes.GetUpperBound(BinaryResources.GetInt(1))) - BinaryResources.GetInt(2)) = counter
                    EquivNumbering(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(2) * (meshoutside.Nodes.GetUpperBound(BinaryResources.GetInt(1))) - BinaryResources.GetInt(3)) = counter + BinaryResources.GetInt(0)
                    EquivNumbering(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(2) * (meshoutside.Nodes.GetUpperBound(BinaryResources.GetInt(1))) - BinaryResources.GetInt(0)) = counter + BinaryResources.GetInt(3)

                    counter += BinaryResources.GetInt(2)
                End If

            Else
                EquivNumbering(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(2) * (meshoutside.Nodes.GetUpperBound(BinaryResources.GetInt(1))) - BinaryResources.GetInt(2)) = counter
                EquivNumbering(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(2) * (meshoutside.Nodes.GetUpperBound(BinaryResources.GetInt(1))) - BinaryResources.GetInt(3)) = counter + BinaryResources.GetInt(0)
                EquivNumbering(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(2) * (meshoutside.Nodes.GetUpperBound(BinaryResources.GetInt(1))) - BinaryResources.GetInt(0)) = counter + BinaryResources.GetInt(3)

                counter += BinaryResources.GetInt(2)

            End If
        Next
        ' The six entries belonging to the special node nodeqe are cut out and added again at the
        ' end, matching the id placed after all the others that was given to its plate node.
        RemoveAndAddatBottom(EquivNumbering, BinaryResources.GetInt(2) * femModel.Nodes.Count - BinaryResources.GetInt(2) * femModel.Nodes3dof.Count + (nodeqe - BinaryResources.GetInt(0)) * BinaryResources.GetInt(17), BinaryResources.GetInt(17))

        ' Volumes gathers lumped nodal masses by original DOF position: three entries per node,
        ' indexed through nodeIndexCheck.
        Dim Volumes(BinaryResources.GetInt(2) * femModel.Nodes.Count + BinaryResources.GetInt(2) * femModel.Nodes3dof.Count - BinaryResources.GetInt(0)) As Double
        For jji = BinaryResources.GetInt(1) To femModel.bricks.Count - BinaryResources.GetInt(0)
            ' A brick whose stored mass falls below the base constant raises a message box but is
            ' still added in; the loop does not stop.
            If femModel.bricks(jji).Volume < BinaryResources.GetDouble(8) Then
                MsgBox("volumen minimo" & jji, CType(BinaryResources.GetInt(1), MsgBoxStyle))
            End If

            ' Each brick's mass is split evenly by a resource divisor and added to all three DOFs
            ' of each of its eight corners, so shared nodes collect contributions from every brick
            ' around them.
            Volumes(BinaryResources.GetInt(2) * nodeIndexCheck(femModel.bricks(jji).Node1)) += femModel.bricks(jji).Volume / BinaryResources.GetDouble(93)
            Volumes(BinaryResources.GetInt(2) * nodeIndexCheck(femModel.bricks(jji).Node1) + BinaryResources.GetInt(0)) += femModel.bricks(jji).Volume / BinaryResources.GetDouble(93)
            Volumes(BinaryResources.GetInt(2) * nodeIndexCheck(femModel.bricks(jji).Node1) + BinaryResources.GetInt(3)) += femModel.bricks(jji).Volume / BinaryResources.GetDouble(93)
            Volumes(BinaryResources.GetInt(2) * nodeIndexCheck(femModel.bricks(jji).node2)) += femModel.bricks(jji).Volume / BinaryResources.GetDouble(93)
            Volumes(BinaryResources.GetInt(2) * nodeIndexCheck(femModel.bricks(jji).node2) + BinaryResources.GetInt(0)) += femModel.bricks(jji).Volume / BinaryResources.GetDouble(93)
            Volumes(BinaryResources.GetInt(2) * nodeIndexCheck(femModel.bricks(jji).node2) + BinaryResources.GetInt(3)) += femModel.bricks(jji).Volume / BinaryResources.GetDouble(93)
            Volumes(BinaryResources.GetInt(2) * nodeIndexCheck(femModel.bricks(jji).node3)) += femModel.bricks(jji).Volume / BinaryResources.GetDouble(93)
            Volumes(BinaryResources.GetInt(2) * nodeIndexCheck(femModel.bricks(jji).node3) + BinaryResources.GetInt(0)) += femModel.bricks(jji).Volume / BinaryResources.GetDouble(93)
            Volumes(BinaryResources.GetInt(2) * nodeIndexCheck(femModel.bricks(jji).node3) + BinaryResources.GetInt(3)) += femModel.bricks(jji).Volume / BinaryResources.GetDouble(93)
            Volumes(BinaryResources.GetInt(2) * nodeIndexCheck(femModel.bricks(jji).node4)) += femModel.bricks(jji).Volume / BinaryResources.GetDouble(93)
            Volumes(BinaryResources.GetInt(2) * nodeIndexCheck(femModel.bricks(jji).node4) + BinaryResources.GetInt(0)) += femModel.bricks(jji).Volume / BinaryResources.GetDouble(93)
            Volumes(BinaryResources.GetInt(2) * nodeIndexCheck(femModel.bricks(jji).node4) + BinaryResources.GetInt(3)) += femModel.bricks(jji).Volume / BinaryResources.GetDouble(93)
            Volumes(BinaryResources.GetInt(2) * nodeIndexCheck(femModel.bricks(jji).node5)) += femModel.bricks(jji).Volume / BinaryResources.GetDouble(93)
            Volumes(BinaryResources.GetInt(2) * nodeIndexCheck(femModel.bricks(jji).node5) + BinaryResources.GetInt(0)) += femModel.bricks(jji).Volume / BinaryResources.GetDouble(93)
            Volumes(BinaryResources.GetInt(2) * nodeIndexCheck(femModel.bricks(jji).node5) + BinaryResources.GetInt(3)) += femModel.bricks(jji).Volume / BinaryResources.GetDouble(93)
            Volumes(BinaryResources.GetInt(2) * nodeIndexCheck(femModel.bricks(jji).node6)) += femModel.bricks(jji).Volume / BinaryResources.GetDouble(93)
            Volumes(BinaryResources.GetInt(2) * nodeIndexCheck(femModel.bricks(jji).node6) + BinaryResources.GetInt(0)) += femModel.bricks(jji).Volume / BinaryResources.GetDouble(93)
            Volumes(BinaryResources.GetInt(2) * nodeIndexCheck(femModel.bricks(jji).node6) + BinaryResources.GetInt(3)) += femModel.bricks(jji).Volume / BinaryResources.GetDouble(93)
            Volumes(BinaryResources.GetInt(2) * nodeIndexCheck(femModel.bricks(jji).node7)) += femModel.bricks(jji).Volume / BinaryResources.GetDouble(93)
            Volumes(BinaryResources.GetInt(2) * nodeIndexCheck(femModel.bricks(jji).node7) + BinaryResources.GetInt(0)) += femModel.bricks(jji).Volume / BinaryResources.GetDouble(93)
            Volumes(BinaryResources.GetInt(2) * nodeIndexCheck(femModel.bricks(jji).node7) + BinaryResources.GetInt(3)) += femModel.bricks(jji).Volume / BinaryResources.GetDouble(93)
            Volumes(BinaryResources.GetInt(2) * nodeIndexCheck(femModel.bricks(jji).node8)) += femModel.bricks(jji).Volume / BinaryResources.GetDouble(93)
            Volumes(BinaryResources.GetInt(2) * nodeIndexCheck(femModel.bricks(jji).node8) + BinaryResources.GetInt(0)) += femModel.bricks(jji).Volume / BinaryResources.GetDouble(93)
            Volumes(BinaryResources.GetInt(2) * nodeIndexCheck(femModel.bricks(jji).node8) + BinaryResources.GetInt(3)) += femModel.bricks(jji).Volume / BinaryResources.GetDouble(93)
        Next


        ' Volumes1 is Volumes put into EquivNumbering order; any position the permutation never
        ' wrote still holds the placeholder from the fill loop and reads that slot.
        Dim Volumes1(BinaryResources.GetInt(2) * femModel.Nodes.Count + BinaryResources.GetInt(2) * femModel.Nodes3dof.Count - BinaryResources.GetInt(0)) As Double
        For ii = BinaryResources.GetInt(1) To Volumes1.GetUpperBound(BinaryResources.GetInt(1))
            Volumes1(ii) = Volumes(EquivNumbering(ii))
        Next
        ' File number GetInt(0) with a resource open mode writes the reordered masses one value
        ' per line; FileClose must run before the same file number is opened again for the next
        ' file.
        FileOpen(BinaryResources.GetInt(0), outputPath & "InertialLoads.dat", CType(BinaryResources.GetInt(3), OpenMode))


        For ii = BinaryResources.GetInt(1) To Volumes1.GetUpperBound(BinaryResources.GetInt(1))
            PrintLine(BinaryResources.GetInt(0), Volumes1(ii))
        Next

        FileClose(BinaryResources.GetInt(0))
        ' alphaC collects boundary coefficients per DOF: for each boundary element, getC is called
        ' with three resource arguments, one per DOF direction, and the results are added to each
        ' of its four corner nodes.
        Dim alphaC(BinaryResources.GetInt(2) * femModel.Nodes.Count + BinaryResources.GetInt(2) * femModel.Nodes3dof.Count - BinaryResources.GetInt(0)) As Double


        For jji = BinaryResources.GetInt(1) To femModel.boundaryelements.Count - BinaryResources.GetInt(0)
            alphaC(BinaryResources.GetInt(2) * nodeIndexCheck(femModel.boundaryelements(jji).n1)) += femModel.boundaryelements(jji).getC(BinaryResources.GetDouble(9))
            alphaC(BinaryResources.GetInt(2) * nodeIndexCheck(femModel.boundaryelements(jji).n1) + BinaryResources.GetInt(0)) += femModel.boundaryelements(jji).getC(BinaryResources.GetDouble(11))
            alphaC(BinaryResources.GetInt(2) * nodeIndexCheck(femModel.boundaryelements(jji).n1) + BinaryResources.GetInt(3)) += femModel.boundaryelements(jji).getC(BinaryResources.GetDouble(43))
            alphaC(BinaryResources.GetInt(2) * nodeIndexCheck(femModel.boundaryelements(jji).n2)) += femModel.boundaryelements(jji).getC(BinaryResources.GetDouble(9))
            alphaC(BinaryResources.GetInt(2) * nodeIndexCheck(femModel.boundaryelements(jji).n2) + BinaryResources.GetInt(0)) += femModel.boundaryelements(jji).getC(BinaryResources.GetDouble(11))
            alphaC(BinaryResources.GetInt(2) * nodeIndexCheck(femModel.boundaryelements(jji).n2) + BinaryResources.GetInt(3)) += femModel.boundaryelements(jji).getC(BinaryResources.GetDouble(43))
            alphaC(BinaryResources.GetInt(2) * nodeIndexCheck(femModel.boundaryelements(jji).n3)) += femModel.boundaryelements(jji).getC(BinaryResources.GetDouble(9))
            alphaC(BinaryResources.GetInt(2) * nodeIndexCheck(femModel.boundaryelements(jji).n3) + BinaryResources.GetInt(0)) += femModel.boundaryelements(jji).getC(BinaryResources.GetDouble(11))
            alphaC(BinaryResources.GetInt(2) * nodeIndexCheck(femModel.boundaryelements(jji).n3) + BinaryResources.GetInt(3)) += femModel.boundaryelements(jji).getC(BinaryResources.GetDouble(43))
            alphaC(BinaryResources.GetInt(2) * nodeIndexCheck(femModel.boundaryelements(jji).n4)) += femModel.boundaryelements(jji).getC(BinaryResources.GetDouble(9))
            alphaC(BinaryResources.GetInt(2) * nodeIndexCheck(femModel.boundaryelements(jji).n4) + BinaryResources.GetInt(0)) += femModel.boundaryelements(jji).getC(BinaryResources.GetDouble(11))
            alphaC(BinaryResources.GetInt(2) * nodeIndexCheck(femModel.boundaryelements(jji).n4) + BinaryResources.GetInt(3)) += femModel.boundaryelements(jji).getC(BinaryResources.GetDouble(43))

        Next

        ' The coefficients are put into the same EquivNumbering order as the masses, so the two
        ' files line up entry by entry.
        Dim alphaCh As Double()
        ReDim alphaCh(BinaryResources.GetInt(2) * femModel.Nodes.Count + BinaryResources.GetInt(2) * femModel.Nodes3dof.Count - BinaryResources.GetInt(0))
        For ii = BinaryResources.GetInt(1) To alphaCh.GetUpperBound(BinaryResources.GetInt(1))
            alphaCh(ii) = alphaC(EquivNumbering(ii))
        Next

        FileOpen(BinaryResources.GetInt(0), outputPath & "AlphaCK.dat", CType(BinaryResources.GetInt(3), OpenMode))


        For ii = BinaryResources.GetInt(1) To alphaCh.GetUpperBound(BinaryResources.GetInt(1))
            PrintLine(BinaryResources.GetInt(0), alphaCh(ii))
        Next

        FileClose(BinaryResources.GetInt(0))
        ' The caller receives only the model's graphics component; the FEM data reaches it through
        ' the record call and the two .dat files.
        Return femModel.GraphicsComponent

    End Function
    ''' <summary>
    ''' The signed area of a four-node face projected onto one coordinate plane: e selects x-y, x-z
    ''' or y-z, and an e matching none of the three adds no points.
    ''' </summary>
    Public Function getArea(ByRef a, ByRef b, ByRef c, ByRef d, ByVal e)
        Dim a0 As New HelixPile.polygon(BinaryResources.GetInt(0))
        Dim area As Double = BinaryResources.GetDouble(8)

        If e = BinaryResources.GetInt(2) Then
            a0.addPoint(New HelixPile.point2d(a.x, a.y))
            a0.addPoint(New HelixPile.point2d(b.x, b.y))
            a0.addPoint(New HelixPile.point2d(c.x, c.y))
            a0.addPoint(New HelixPile.point2d(d.x, d.y))
        ElseIf e = BinaryResources.GetInt(3) Then
            a0.addPoint(New HelixPile.point2d(a.x, a.z))
            a0.addPoint(New HelixPile.point2d(b.x, b.z))
            a0.addPoint(New HelixPile.point2d(c.x, c.z))
            a0.addPoint(New HelixPile.point2d(d.x, d.z))
        ElseIf e = BinaryResources.GetInt(0) Then
            a0.addPoint(New HelixPile.point2d(a.y, a.z))
            a0.addPoint(New HelixPile.point2d(b.y, b.z))
            a0.addPoint(New HelixPile.point2d(c.y, c.z))
            a0.addPoint(New HelixPile.point2d(d.y, d.z))
        End If

        ' Shoelace-style sum over consecutive vertices: each edge adds (x_i − x_next)(y_i +
        ' y_next), scaled by resource factors, so the sign follows the vertex winding.
        For i = BinaryResources.GetInt(1) To a0.points2d.Count - BinaryResources.GetInt(3)
            area += BinaryResources.GetDouble(9) * (a0.points2d(i).x - a0.points2d(i + BinaryResources.GetInt(0)).x) * (a0.points2d(i).y + a0.points2d(i + BinaryResources.GetInt(0)).y) / BinaryResources.GetDouble(11)
        Next
        ' The closing edge from the last point back to the first completes the loop; without it,
        ' the sum would leave out one side of the quadrilateral.
        area += BinaryResources.GetDouble(9) * (a0.points2d(a0.points2d.Count - BinaryResources.GetInt(0)).x - a0.points2d(BinaryResources.GetInt(1)).x) * (a0.points2d(a0.points2d.Count - BinaryResources.GetInt(0)).y + a0.points2d(BinaryResources.GetInt(1)).y) / BinaryResources.GetDouble(11)
        Return area
    End Function
    ''' <summary>
    ''' The same edge sum applied to a polygon that has already been built; the brick mass uses it
    ''' with the bottom-face outline.
    ''' </summary>
    Public Function getArea(ByVal a As HelixPile.polygon)
        Dim area As Double = BinaryResources.GetDouble(8)

        For i = BinaryResources.GetInt(1) To a.points2d.Count - BinaryResources.GetInt(3)
            area += BinaryResources.GetDouble(9) * (a.points2d(i).x - a.points2d(i + BinaryResources.GetInt(0)).x) * (a.points2d(i).y + a.points2d(i + BinaryResources.GetInt(0)).y) / BinaryResources.GetDouble(11)
        Next
        area += BinaryResources.GetDouble(9) * (a.points2d(a.points2d.Count - BinaryResources.GetInt(0)).x - a.points2d(BinaryResources.GetInt(1)).x) * (a.points2d(a.points2d.Count - BinaryResources.GetInt(0)).y + a.points2d(BinaryResources.GetInt(1)).y) / BinaryResources.GetDouble(11)
        Return area
    End Function
    ''' <summary>
    ''' Swaps two entries of a indexed by b and c through a Double temporary, so integer entries are
    ''' converted on the way through.
    ''' </summary>
    Public Sub RePlace(ByRef a, ByVal b, ByVal c)
        Dim TEMPA As Double = a(b)
        a(b) = a(c)
        a(c) = TEMPA
    End Sub
    ''' <summary>
    ''' Moves a run of c entries starting at index b to the end of a: the values are copied first,
    ''' because the late-bound RemoveArray call drops them before addArray appends the copies in
    ''' their original order.
    ''' </summary>
    Public Sub RemoveAndAddatBottom(ByRef a, ByVal b, ByVal c)

        Dim val As New List(Of Integer)
        For jji = BinaryResources.GetInt(0) To c Step BinaryResources.GetInt(0)
            val.Add(a(b + jji - BinaryResources.GetInt(0)))
        Next

        a.RemoveArray(b, c)
        For jji = BinaryResources.GetInt(0) To c Step BinaryResources.GetInt(0)
            a.addArray(val(jji - BinaryResources.GetInt(0)))
        Next
    End Sub
    ''' <summary>
    ''' Grades node coordinates in columns GetInt(0) and GetInt(3) of the node table with a power
    ''' law; each coefficient pair is solved from two conditions on one axis.
    ''' </summary>
    Public Sub ReadjustMeshQuadratic(ByRef MeshCtoCut, ByVal CCT, ByVal TTC, ByVal S1, ByVal S2, ByVal d1, ByVal b2)
        ' Cz and C0 make Cz·t^p + C0 equal CCT at t = CCT and d1 at t = S1, where p is the
        ' resource exponent; for example, with t = S1 the value is CCT − Cz(CCT^p − S1^p) = CCT −
        ' (CCT − d1) = d1.
        Dim Cz = (CCT - d1) / (CCT ^ BinaryResources.GetInt(3) - S1 ^ BinaryResources.GetInt(3))
        Dim C0 = CCT - Cz * CCT ^ BinaryResources.GetInt(3)

        ' The same two conditions are solved for the second axis with TTC, S2 and b2; CCT must
        ' differ from S1 and TTC from S2, or the denominators become zero.
        Dim Cy = (TTC - b2) / (TTC ^ BinaryResources.GetInt(3) - S2 ^ BinaryResources.GetInt(3))
        Dim C00 = TTC - Cy * TTC ^ BinaryResources.GetInt(3)

        ' Each node's coordinate is replaced by a System.Math function, chosen by name through
        ' reflection, of the old value, times the power law of the old value; both columns read
        ' their pre-update values, because each is updated only once.
        For jjj = BinaryResources.GetInt(1) To MeshCtoCut.GetUpperBound(BinaryResources.GetInt(1))
            MeshCtoCut(jjj, BinaryResources.GetInt(0)) = GetType(System.Math).InvokeMember(TextDecoder.Decode("", 57764), BindingFlags.InvokeMethod Or BindingFlags.Public Or BindingFlags.Static, Nothing, Nothing, New Object() {MeshCtoCut(jjj, BinaryResources.GetInt(0))}) * (Cz * MeshCtoCut(jjj, BinaryResources.GetInt(0)) ^ BinaryResources.GetInt(3) + C0)
            MeshCtoCut(jjj, BinaryResources.GetInt(3)) = GetType(System.Math).InvokeMember(TextDecoder.Decode("", 57764), BindingFlags.InvokeMethod Or BindingFlags.Public Or BindingFlags.Static, Nothing, Nothing, New Object() {MeshCtoCut(jjj, BinaryResources.GetInt(3))}) * (Cy * MeshCtoCut(jjj, BinaryResources.GetInt(3)) ^ BinaryResources.GetInt(3) + C00)
        Next
    End Sub

End Module
