Imports csmat

''' <summary>
''' Keeps the building's structural items in five lists and passes each model, output, result and
''' drawing call on to them in list order.
''' </summary>
Public Class FEbuilding3D
    'Object representing a three-dimensional building
    Public tag As String
    ''' <summary>
    ''' Stores the caller's array itself, not a copy, so later changes to that array show here.
    ''' </summary>
    Public isActive() As Boolean ' Active from stage

    Public columns As New List(Of FEgenericBeam3D) ' columns in the structure
    Public beams As New List(Of FEgenericBeam3D) ' beams in the structure
    ''' <summary>
    ''' Walls and slabs share the FEslab3D type but are kept apart. getSlab3DFromTAG searches only
    ''' slabs, and record writes no tag line for walls.
    ''' </summary>
    Public walls As New List(Of FEslab3D)
    Public slabs As New List(Of FEslab3D)
    Public foundations As New List(Of FEfoundation3D)

    Public Sub New(ByRef tag As String,
                   ByRef isActive() As Boolean)
        Me.tag = tag
        Me.isActive = isActive
    End Sub

    Public Sub addColumn(ByRef column As FEgenericBeam3D)
        ' Visual Basic names are case-insensitive, so Columns and Beams refer to the columns and
        ' beams lists.
        Columns.Add(column)
    End Sub

    Public Sub addBeams(ByRef beam As FEgenericBeam3D)
        Beams.Add(beam)
    End Sub

    Public Sub addSlabs(ByRef slab As FEslab3D)
        slabs.Add(slab)
    End Sub

    Public Sub addWall(ByRef slab As FEslab3D)
        walls.Add(slab)
    End Sub

    Public Sub addFoundation(ByRef foundation As FEfoundation3D)
        foundations.Add(foundation)
    End Sub

    Public Function calculatetop() As Double

        ' Returns the top of the first foundation only. With no foundations, the loop never runs
        ' and the function returns the Double default of 0.
        For i = 0 To foundations.Count - 1

            Return foundations(i).calculateTop()

        Next

    End Function

    Public Sub AddBeamToBeamConnections()

        ' Each unordered pair of beams is visited once, because c2 starts at C1 + 1.
        For C1 = 0 To beams.Count - 1


            For c2 = C1 + 1 To beams.Count - 1

                ' The start of beam c2 is tested before its end, so one pair gets at most one
                ' spring set. The springs are stored only on beam C1 and name c2 by its tag, with
                ' the same value 1000000000 for all six components.
                If beams(C1).PointOnEdges(beams(c2).xs, beams(c2).ys, beams(c2).zs) Then
                    beams(C1).addBeamToBeamConnectionSprings(beams(c2).tag, 1000000000, 1000000000, 1000000000, 1000000000, 1000000000, 1000000000)
                ElseIf beams(C1).PointOnEdges(beams(c2).xf, beams(c2).yf, beams(c2).zf) Then
                    beams(C1).addBeamToBeamConnectionSprings(beams(c2).tag, 1000000000, 1000000000, 1000000000, 1000000000, 1000000000, 1000000000)

                End If
            Next
        Next

    End Sub

    Public Sub AddBeamToColumnConnections()

        ' Every column is checked against every beam. A match stores the springs on the column
        ' under the beam's tag, using the same method and values as the beam-to-beam pass.
        For C1 = 0 To columns.Count - 1
            For c2 = 0 To beams.Count - 1

                ' As for beam pairs, the beam's start is tested first and the end only if the
                ' start misses.
                If columns(C1).PointOnEdges(beams(c2).xs, beams(c2).ys, beams(c2).zs) Then
                    columns(C1).addBeamToBeamConnectionSprings(beams(c2).tag, 1000000000, 1000000000, 1000000000, 1000000000, 1000000000, 1000000000)
                ElseIf columns(C1).PointOnEdges(beams(c2).xf, beams(c2).yf, beams(c2).zf) Then
                    columns(C1).addBeamToBeamConnectionSprings(beams(c2).tag, 1000000000, 1000000000, 1000000000, 1000000000, 1000000000, 1000000000)

                End If
            Next
        Next

    End Sub

    Public Function hasTag(ByRef tag As String) As Boolean

        ' The building's own tag counts as a match here, but getComponent never returns the
        ' building itself.
        If Me.tag = tag Then Return True

        For i = 0 To Columns.Count - 1
            If Columns(i).tag = tag Then Return True
        Next

        For i = 0 To beams.Count - 1
            If beams(i).tag = tag Then Return True
        Next

        For i = 0 To walls.Count - 1
            If walls(i).tag = tag Then Return True
        Next

        For i = 0 To Slabs.Count - 1
            If slabs(i).tag = tag Then Return True
        Next

        ' Foundations answer through their own hasTag, so tags of items held inside a foundation
        ' are found as well.
        For i = 0 To foundations.Count - 1
            If foundations(i).hasTag(tag) = True Then Return True
        Next


        Return False

    End Function

    ''' <summary>
    ''' No return type is declared, so the result is Object. The first match in the order columns,
    ''' beams, walls, slabs, foundations wins when tags repeat.
    ''' </summary>
    Public Function getComponent(ByRef tag As String)
        For i = 0 To Columns.Count - 1
            If Columns(i).tag = tag Then Return Columns(i)
        Next

        For i = 0 To beams.Count - 1
            If beams(i).tag = tag Then Return beams(i)
        Next

        For i = 0 To walls.Count - 1
            If walls(i).tag = tag Then Return walls(i)
        Next

        For i = 0 To slabs.Count - 1
            If slabs(i).tag = tag Then Return slabs(i)
        Next

        For i = 0 To foundations.Count - 1
            ' Hands the lookup to the foundation that reports the tag, which returns the nested
            ' item.
            If foundations(i).hasTag(tag) = True Then Return foundations(i).getComponent(tag)
        Next


        ' Nothing tells a caller such as FEanchor3D.ConstructInterfaces that the tag is unknown.
        Return Nothing

    End Function

    Public Function getSlab3DFromTAG(ByRef TAG_TO_MATCH As String) As FEslab3D

        For Each slab In slabs

            If slab.tag = TAG_TO_MATCH Then
                Return slab
            End If

        Next

        Return Nothing

    End Function

#Region "3D FEM"

    ''' <summary>
    ''' Each item adds its own geometry to the shared Gmsh3D mesh, which must be complete before
    ''' constructModel reads nodes from it.
    ''' </summary>
    Friend Sub addMesh(ByRef mesh3D As Gmsh3D)

        For i = 0 To columns.Count - 1
            columns(i).addMesh(mesh3D)
        Next

        For i = 0 To beams.Count - 1
            beams(i).addMesh(mesh3D)
        Next

        For i = 0 To walls.Count - 1
            walls(i).addMesh(mesh3D)
        Next

        For i = 0 To slabs.Count - 1
            slabs(i).addMesh(mesh3D)
        Next

        For i = 0 To foundations.Count - 1
            foundations(i).addMesh(mesh3D)
        Next

    End Sub

    ''' <summary>
    ''' NodeId and EleId are running counters passed by reference. Each item continues from where
    ''' the previous one stopped, so this list order fixes every item's id range.
    ''' </summary>
    Public Sub constructModel(ByRef mesh3D As Gmsh3D, ByRef Nodes As List(Of FEnode3D), ByRef NodeId As Integer, ByRef EleId As Integer, ByRef geotol As Double)

        For i = 0 To columns.Count - 1
            columns(i).ConstructModel(mesh3D, Nodes, NodeId, EleId, geotol)
        Next

        For i = 0 To beams.Count - 1
            beams(i).ConstructModel(mesh3D, Nodes, NodeId, EleId, geotol)
        Next

        For i = 0 To walls.Count - 1
            walls(i).ConstructModel(mesh3D, Nodes, NodeId, EleId, geotol)
        Next

        For i = 0 To slabs.Count - 1
            slabs(i).ConstructModel(mesh3D, Nodes, NodeId, EleId, geotol)
        Next

        For i = 0 To foundations.Count - 1
            foundations(i).ConstructModel(mesh3D, Nodes, NodeId, EleId, geotol)
        Next

    End Sub

    ''' <summary>
    ''' CurrentSoilInterfaceID is a shared counter that each item advances as it creates interface
    ''' elements.
    ''' </summary>
    Friend Sub ConstructInterfaces(ByRef c1 As FeModelImporter, ByRef CurrentSoilInterfaceID As Integer)

        For i = 0 To columns.Count - 1
            columns(i).ConstructInterfaces(c1, CurrentSoilInterfaceID)
        Next

        For i = 0 To beams.Count - 1
            beams(i).ConstructInterfaces(c1, CurrentSoilInterfaceID)
        Next

        For i = 0 To walls.Count - 1
            walls(i).ConstructInterfaces(c1, CurrentSoilInterfaceID)
        Next

        For i = 0 To slabs.Count - 1
            slabs(i).ConstructInterfaces(c1, CurrentSoilInterfaceID)
        Next

        For i = 0 To foundations.Count - 1
            foundations(i).ConstructInterfaces(c1, CurrentSoilInterfaceID)
        Next

    End Sub

    ''' <summary>
    ''' Columns and beams are skipped here; only walls, slabs and foundations locate a soil
    ''' interface.
    ''' </summary>
    Friend Sub locateSoilInterface(ByRef c1 As FeModelImporter)

        For i = 0 To walls.Count - 1
            walls(i).locateSoilInterface(c1)
        Next

        For i = 0 To slabs.Count - 1
            slabs(i).locateSoilInterface(c1)
        Next

        For i = 0 To foundations.Count - 1
            foundations(i).locateSoilInterface(c1)
        Next

    End Sub


    ''' <summary>
    ''' Only walls, slabs and foundations receive the stage count, and columns and beams are not
    ''' called.
    ''' </summary>
    Public Sub defineActivity(ByRef nstages As Integer)

        For i = 0 To walls.Count - 1
            walls(i).defineActivity(nstages)
        Next

        For i = 0 To slabs.Count - 1
            slabs(i).defineActivity(nstages)
        Next

        For i = 0 To foundations.Count - 1
            foundations(i).defineActivity(nstages)
        Next

    End Sub

    'record
    Public Sub record(ByRef outputfile As IO.StreamWriter)

        ' Columns, beams, slabs and foundations each get a header line of a prefix plus their tag
        ' before their data. Beams and slabs share the same prefix.
        For i = 0 To columns.Count - 1
            outputfile.WriteLine(ascii._181 & columns(i).tag)
            columns(i).record(outputfile)
        Next

        For i = 0 To beams.Count - 1
            outputfile.WriteLine(ascii._207 & beams(i).tag)
            beams(i).record(outputfile)
        Next

        ' Walls are written without a header line.
        For i = 0 To walls.Count - 1
            walls(i).record(outputfile)
        Next

        For i = 0 To slabs.Count - 1
            outputfile.WriteLine(ascii._207 & slabs(i).tag)
            slabs(i).record(outputfile)
        Next

        For i = 0 To foundations.Count - 1
            outputfile.WriteLine(ascii._224 & foundations(i).tag)
            foundations(i).record(outputfile)
        Next

    End Sub


    ''' <summary>
    ''' Writes interface data for every item in the same list order used when the interfaces were
    ''' built.
    ''' </summary>
    Friend Sub recordInterfaces(ByRef outputfile As IO.StreamWriter)

        For i = 0 To columns.Count - 1
            columns(i).recordInterfaces(outputfile)
        Next

        For i = 0 To beams.Count - 1
            beams(i).recordInterfaces(outputfile)
        Next

        For i = 0 To walls.Count - 1
            walls(i).recordInterfaces(outputfile)
        Next

        For i = 0 To slabs.Count - 1
            slabs(i).recordInterfaces(outputfile)
        Next

        For i = 0 To foundations.Count - 1
            foundations(i).recordInterfaces(outputfile)
        Next

    End Sub

    ''' <summary>
    ''' stg and disablestruct go unchanged to every item, and each one decides for itself what to
    ''' write for that stage.
    ''' </summary>
    Public Sub recordStage(ByRef outputfile As IO.StreamWriter, ByRef stg As Integer, ByRef disablestruct As Boolean)

        For i = 0 To columns.Count - 1
            columns(i).recordStage(outputfile, stg, disablestruct)
        Next

        For i = 0 To beams.Count - 1
            beams(i).recordStage(outputfile, stg, disablestruct)
        Next

        For i = 0 To walls.Count - 1
            walls(i).recordStage(outputfile, stg, disablestruct)
        Next

        For i = 0 To slabs.Count - 1
            slabs(i).recordStage(outputfile, stg, disablestruct)
        Next

        For i = 0 To foundations.Count - 1
            foundations(i).recordStage(outputfile, stg, disablestruct)
        Next

    End Sub

    ''' <summary>
    ''' The same stress array goes to every item, and each picks its own rows by element id.
    ''' </summary>
    Public Sub Import(ByRef stresses(,) As Double, ByRef stg As Integer)

        For i = 0 To columns.Count - 1
            columns(i).Import(stresses, stg)
        Next

        For i = 0 To beams.Count - 1
            beams(i).Import(stresses, stg)
        Next

        For i = 0 To walls.Count - 1
            walls(i).Import(stresses, stg)
        Next

        For i = 0 To slabs.Count - 1
            slabs(i).Import(stresses, stg)
        Next

        For i = 0 To foundations.Count - 1
            foundations(i).Import(stresses, stg)
        Next

    End Sub
    ''' <summary>
    ''' Each item reads its results for the stage from files; FEanchor3D, for example, opens one
    ''' file per stage.
    ''' </summary>
    Public Sub Import(ByRef stg As Integer)

        For i = 0 To columns.Count - 1
            columns(i).Import(stg)
        Next

        For i = 0 To beams.Count - 1
            beams(i).Import(stg)
        Next

        For i = 0 To walls.Count - 1
            walls(i).Import(stg)
        Next

        For i = 0 To slabs.Count - 1
            slabs(i).Import(stg)
        Next

        For i = 0 To foundations.Count - 1
            foundations(i).Import(stg)
        Next

    End Sub

    ''' <summary>
    ''' Walls and slabs are left out here and enter the shell ranges through adjustMinMaxShells
    ''' instead.
    ''' </summary>
    Public Sub adjustMinMaxbeams(ByRef beamResults As EulerBeamResults3D)

        For i = 0 To columns.Count - 1
            columns(i).adjustMinMax(beamResults)
        Next

        For i = 0 To beams.Count - 1
            beams(i).adjustMinMax(beamResults)
        Next

        For i = 0 To foundations.Count - 1
            foundations(i).adjustMinMaxbeams(beamResults)
        Next

    End Sub

    ''' <summary>
    ''' Columns and beams are left out; foundations forward this to their own shell parts.
    ''' </summary>
    Public Sub adjustMinMaxShells(ByVal ShellResultsCoordinator As shellResultsCoordinator)


        For i = 0 To walls.Count - 1
            walls(i).adjustMinMax(ShellResultsCoordinator)
        Next

        For i = 0 To slabs.Count - 1
            slabs(i).adjustMinMax(ShellResultsCoordinator)
        Next

        For i = 0 To foundations.Count - 1
            foundations(i).adjustMinMaxShells(ShellResultsCoordinator)
        Next

    End Sub

    Public Sub updateGraphics_Pre()

        For i = 0 To columns.Count - 1
            columns(i).updateGraphics_Pre()
        Next

        For i = 0 To beams.Count - 1
            beams(i).updateGraphics_Pre()
        Next

        For i = 0 To walls.Count - 1
            walls(i).updateGraphics_Pre()
        Next

        For i = 0 To slabs.Count - 1
            slabs(i).updateGraphics_Pre()
        Next

        For i = 0 To foundations.Count - 1
            foundations(i).updateGraphics_Pre()
        Next

    End Sub

    ''' <summary>
    ''' Walls and slabs are drawn before columns, beams and foundations, an order that differs from
    ''' the update order.
    ''' </summary>
    Public Sub renderGraphics_Pre()

        For i = 0 To walls.Count - 1
            walls(i).renderGraphics_Pre()
        Next

        For i = 0 To slabs.Count - 1
            slabs(i).renderGraphics_Pre()
        Next

        For i = 0 To columns.Count - 1
            columns(i).renderGraphics_Pre()
        Next

        For i = 0 To beams.Count - 1
            beams(i).renderGraphics_Pre()
        Next

        For i = 0 To foundations.Count - 1
            foundations(i).renderGraphics_Pre()
        Next

    End Sub

    ''' <summary>
    ''' stg and extrudeView reach only walls, slabs and foundations, and columns and beams take no
    ''' arguments.
    ''' </summary>
    Public Sub updateGraphics_Mesh(ByRef stg As Integer, ByRef extrudeView As Boolean)

        For i = 0 To columns.Count - 1
            columns(i).updateGraphics_Mesh()
        Next

        For i = 0 To beams.Count - 1
            beams(i).updateGraphics_Mesh()
        Next

        For i = 0 To walls.Count - 1
            walls(i).updateGraphics_Mesh(stg, extrudeView)
        Next

        For i = 0 To slabs.Count - 1
            slabs(i).updateGraphics_Mesh(stg, extrudeView)
        Next

        For i = 0 To foundations.Count - 1
            foundations(i).updateGraphics_Mesh(stg, extrudeView)
        Next

    End Sub

    Public Sub renderGraphics_Mesh()


        For i = 0 To walls.Count - 1
            walls(i).renderGraphics_Mesh()
        Next

        For i = 0 To slabs.Count - 1
            slabs(i).renderGraphics_Mesh()
        Next

        For i = 0 To columns.Count - 1
            columns(i).renderGraphics_Mesh()
        Next

        For i = 0 To beams.Count - 1
            beams(i).renderGraphics_Mesh()
        Next

        For i = 0 To foundations.Count - 1
            foundations(i).renderGraphics_Mesh()
        Next

    End Sub

    Friend Sub updateGraphics_Post(ByRef stg As Integer, ByRef c1 As FeModelImporter)

        For i = 0 To columns.Count - 1
            ' isActive is indexed directly with stg, so each column's array must cover the stage.
            If columns(i).isActive(stg) Then
                ' An ActiveBeamStage of -1 means undeformed mesh graphics are shown for columns
                ' and beams, with no results.
                If FeModelImporter.ActiveBeamStage = -1 Then
                    columns(i).updateGraphics_Mesh()
                Else
                    columns(i).updateGraphics_Post(c1.BeamResults, FeModelImporter.ActiveBeamStage, c1.ResultsReady, c1.DisplacementScale)
                End If
            End If
        Next

        For i = 0 To beams.Count - 1
            If beams(i).isActive(stg) Then
                If FeModelImporter.ActiveBeamStage = -1 Then
                    beams(i).updateGraphics_Mesh()
                Else
                    beams(i).updateGraphics_Post(c1.BeamResults, FeModelImporter.ActiveBeamStage, c1.ResultsReady, c1.DisplacementScale)
                End If
            End If
        Next

        For i = 0 To walls.Count - 1
            ' Walls receive the stage, the extrude setting, the active layer, the shell results,
            ' the ready flag, the displacement scale and the importer itself.
            If walls(i).isActive(stg) Then walls(i).updateGraphics_Post(stg, c1.Project.ModelProperties.extrudeView, UnitConversions.ActiveLayer, c1.ShellResults, c1.ResultsReady, c1.DisplacementScale, c1)
        Next

        For i = 0 To slabs.Count - 1
            If slabs(i).isActive(stg) Then slabs(i).updateGraphics_Post(stg, c1.Project.ModelProperties.extrudeView, UnitConversions.ActiveLayer, c1.ShellResults, c1.ResultsReady, c1.DisplacementScale, c1)
        Next

        For i = 0 To foundations.Count - 1
            ' Foundations are called without an activity check and receive stg and c1, so each one
            ' decides what to draw.
            foundations(i).updateGraphics_Post(stg, c1)
        Next


    End Sub

    Friend Sub renderGraphics_Post(ByRef stg As Integer, ByRef c1 As FeModelImporter)


        For i = 0 To walls.Count - 1
            If walls(i).isActive(stg) Then walls(i).renderGraphics_Post()
        Next

        For i = 0 To slabs.Count - 1
            If slabs(i).isActive(stg) Then slabs(i).renderGraphics_Post()
        Next

        For i = 0 To columns.Count - 1
            If columns(i).isActive(stg) Then
                ' This matches the choice made in updateGraphics_Post, so the mesh or result
                ' graphics drawn are the ones built there.
                If FeModelImporter.ActiveBeamStage = -1 Then
                    columns(i).renderGraphics_Mesh()
                Else
                    columns(i).renderGraphics_Post()
                End If
            End If
        Next

        For i = 0 To beams.Count - 1
            If beams(i).isActive(stg) Then
                If FeModelImporter.ActiveBeamStage = -1 Then
                    beams(i).renderGraphics_Mesh()
                Else
                    beams(i).renderGraphics_Post()
                End If
            End If
        Next

        For i = 0 To foundations.Count - 1
            ' As in updateGraphics_Post, foundations are called whatever the stage and decide for
            ' themselves.
            foundations(i).renderGraphics_Post(stg, c1)
        Next

    End Sub
#End Region

End Class
