Namespace HelixPile.Tests
    ' The basement walls connected to one slab tag, and the 2D beam elements: their stiffness and
    ' loads assembled at their own nodes, their fixed-end forces kept once when the loads are also
    ' recorded, and the internal forces of a linearly varying distributed load.
    Public Class BaseAndBeamElementTests
        Private Shared Function Nodes(ParamArray xs() As Single) As List(Of Global.HelixPile.FemNode)
            Dim list As New List(Of Global.HelixPile.FemNode)
            For i = 0 To xs.Length - 1
                list.Add(New Global.HelixPile.FemNode With {.x = xs(i), .y = 0, .id = i + 1})
            Next
            Return list
        End Function

        <Fact>
        Public Sub WallsConnectedToASlabAreThoseWithThatTagOnce()
            ' Wall A connects to S1, wall B to S2 and twice to S1, wall C to S2: slab S1 gives A and B.
            Dim walls As New List(Of Global.HelixPile.BasementWallModule.BasementWall)
            For Each tags In New String()() {New String() {"S1"}, New String() {"S2", "S1", "S1"}, New String() {"S2"}}
                Dim w As New Global.HelixPile.BasementWallModule.BasementWall With {.NAME = CStr(walls.Count)}
                For Each t In tags
                    w.SlabConnections.Add(New Global.HelixPile.ConnectorModule.Connector With {.ItemName = t})
                Next
                walls.Add(w)
            Next
            Dim found = Global.HelixPile.BasementWallModule.BasementWall.ListOfBasementwallsConnectedToSlab(walls, "S1")
            Assert.Equal({"0", "1"}, found.Select(Function(w) w.NAME).ToArray())
        End Sub

        <Fact>
        Public Sub BeamStiffnessGoesToTheRowsOfItsOwnNodes()
            ' A beam from node 1 to node 3 (length 2, E = I = A = 1): the start rotation term 4EI/L = 2
            ' sits at DOF 3, the end rotation term at DOF 9, and their coupling 2EI/L = 1 at (3, 9).
            Dim beam As New Global.HelixPile.Beam2D
            beam.inputProperties(Nodes(0, 1, 2), 1, 3, 1, 1, 1)
            Dim k(9, 9) As Single
            beam.AddStiffnessToGlobalMatrix(k)
            Assert.Equal({2.0F, 2.0F, 1.0F, 1.0F}, {k(3, 3), k(9, 9), k(3, 9), k(9, 3)})
        End Sub

        <Fact>
        Public Sub BeamLoadGoesToTheRowsOfItsOwnNodes()
            ' A beam from node 1 to node 3 (length 2) with a point load 4 at mid-span: the fixed-end
            ' forces 2 and -1 go to DOFs 2 and 3 of node 1, 2 and 1 to DOFs 8 and 9 of node 3.
            Dim beam As New Global.HelixPile.Beam2D
            beam.inputProperties(Nodes(0, 1, 2), 1, 3, 1, 1, 1)
            beam.inputPointLoad(1, 4)
            Dim f(9, 1) As Single
            beam.AddLoadToGlobalLoadMatrix(f)
            Assert.Equal({2.0F, -1.0F, 2.0F, 1.0F}, {f(2, 1), f(3, 1), f(8, 1), f(9, 1)})
        End Sub

        <Fact>
        Public Sub RecordingLoadsKeepsTheFixedEndForcesOfAPinnedBeamOnce()
            ' A pinned-start beam of length 2 with a point load 4 at mid-span, assembled, its loads
            ' recorded, then assembled again: its forces stay those of one assembly.
            Dim once As New Global.HelixPile.Beam2DRi, twice As New Global.HelixPile.Beam2DRi
            Dim u(6, 1) As Single
            For Each b In {once, twice}
                b.inputProperties(Nodes(0, 2), 1, 2, 1, 1, 1)
                b.inputPointLoad(1, 4)
                Dim f(6, 1) As Single
                b.AddLoadToGlobalLoadMatrix(f)
                b.updateElements(u)
            Next
            Dim expected As Single(,) = once.GetInternalForces(0.5)
            Dim w As Object = New IO.StringWriter
            twice.recordLoads(w)
            twice.updateElements(u)
            Dim got As Single(,) = twice.GetInternalForces(0.5)
            Assert.Equal(expected, got)
            Dim f2(6, 1) As Single
            twice.AddLoadToGlobalLoadMatrix(f2)
            twice.updateElements(u)
            got = twice.GetInternalForces(0.5)
            Assert.Equal(expected, got)
        End Sub

        <Fact>
        Public Sub RecordingLoadsKeepsTheFixedEndForcesOfAFixedBeamOnce()
            ' The same with a fixed-end beam: recording the loads and assembling again change nothing.
            Dim once As New Global.HelixPile.Beam2D, twice As New Global.HelixPile.Beam2D
            Dim u(6, 1) As Single
            For Each b In {once, twice}
                b.inputProperties(Nodes(0, 2), 1, 2, 1, 1, 1)
                b.inputPointLoad(1, 4)
                Dim f(6, 1) As Single
                b.AddLoadToGlobalLoadMatrix(f)
                b.updateElements(u)
            Next
            Dim expected As Single(,) = once.GetSectionForces(0.5)
            Dim w As Object = New IO.StringWriter
            twice.recordLoads(w)
            twice.updateElements(u)
            Dim got As Single(,) = twice.GetSectionForces(0.5)
            Assert.Equal(expected, got)
            Dim f2(6, 1) As Single
            twice.AddLoadToGlobalLoadMatrix(f2)
            twice.updateElements(u)
            got = twice.GetSectionForces(0.5)
            Assert.Equal(expected, got)
        End Sub

        <Fact>
        Public Sub LinearlyVaryingLoadGivesItsShearAndMoment()
            ' A load rising from 1 at x = 0 to 3 at x = 2 on a beam of length 4, no end forces:
            ' at x = 1 shear 1.5 and moment 2/3; at x = 3 shear 4 and moment 22/3.
            Dim pinned As New Global.HelixPile.Beam2DRi, fixedBeam As New Global.HelixPile.Beam2D
            pinned.inputProperties(Nodes(0, 4), 1, 2, 1, 1, 1)
            fixedBeam.inputProperties(Nodes(0, 4), 1, 2, 1, 1, 1)
            pinned.inputDistributedLoad(0, 2, 1, 3)
            fixedBeam.inputDistributedLoad(0, 2, 1, 3)
            Dim results As New List(Of Single(,)) From {
                pinned.GetInternalForces(1), pinned.GetInternalForcesInclusive(1),
                fixedBeam.GetSectionForces(1), fixedBeam.GetSectionForcesAlternate(1)}
            For Each r In results
                Assert.Equal(1.5, r(2, 1), 4)
                Assert.Equal(2.0 / 3.0, r(3, 1), 4)
            Next
            results = New List(Of Single(,)) From {
                pinned.GetInternalForces(3), pinned.GetInternalForcesInclusive(3),
                fixedBeam.GetSectionForces(3), fixedBeam.GetSectionForcesAlternate(3)}
            For Each r In results
                Assert.Equal(4.0, r(2, 1), 4)
                Assert.Equal(22.0 / 3.0, r(3, 1), 4)
            Next
        End Sub
    End Class
End Namespace
