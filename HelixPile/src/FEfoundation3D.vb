''' <summary>
''' Groups one foundation, a slab plus its piles, and forwards each model-building, output,
''' result-import and drawing call to those parts. The constructor that is called fixes simType. One
''' choice is a shell slab with beam piles in slab and piles. The other is extruded volumes in
''' VolumeSlab and VolumePiles. Every method branches on simType and touches only the matching pair.
''' Calls reach the slab first and then the piles in list order, so shared ByRef counters and the
''' order of written output follow that sequence. hasTag and getComponent search the parts in the
''' same order to resolve a tag.
''' </summary>
Public Class FEfoundation3D
    Public tag As String 'for easy access.
    ''' <summary>
    ''' Selects which pair of members the methods use; the pair of the other mode is left unset or
    ''' empty.
    ''' </summary>
    Public simType As Integer = simType_shell_beams
    Public Const simType_shell_beams As Integer = 0
    Public Const simType_volumes As Integer = 1
    Public slab As FEslab3D
    Public piles As New List(Of FEpile3D)
    Public VolumeSlab As FEgenericExtrudedVolume3D
    Public VolumePiles As New List(Of FEgenericExtrudedVolume3D)
    ''' <summary>
    ''' Shell/beam mode: only slab is set here, so piles added later through AddPile form the rest
    ''' of the foundation.
    ''' </summary>
    Public Sub New(ByRef tag As String, ByRef slab As FEslab3D, ByVal pilesarefixed As Boolean)
        Me.tag = tag
        Me.simType = simType_shell_beams

        Me.slab = slab
    End Sub
    ''' <summary>
    ''' Volume mode: only VolumeSlab is set, and piles, slab and the pile list of the other mode
    ''' stay unused.
    ''' </summary>
    Public Sub New(ByRef tag As String, ByRef slab As FEgenericExtrudedVolume3D, ByVal pilesarefixed As Boolean)
        Me.tag = tag
        Me.simType = simType_volumes

        Me.VolumeSlab = slab
    End Sub
    ''' <summary>
    ''' Appends to piles, the list read in shell/beam mode only.
    ''' </summary>
    Public Sub AddPile(ByRef pile As FEpile3D)
        Me.piles.Add(pile)
    End Sub

    ''' <summary>
    ''' Shell mode links the first segment of each pile to the slab using all six stiffnesses, so
    ''' each pile needs at least one segment. Volume mode passes only kx, ky and kz, so the
    ''' rotational values have no effect there.
    ''' </summary>
    Public Sub ConnectAllPilesToSlab(ByRef kx As Double, ByRef ky As Double, ByRef kz As Double, ByRef krx As Double, ByRef kry As Double, ByRef krz As Double)
        If simType = simType_shell_beams Then
            For k = 0 To Me.piles.Count - 1
                Me.piles(k).pileSegments(0).addBeamToSlabConnection(Me.slab.tag, 3, kx, ky, kz, krx, kry, krz)
            Next
        ElseIf simType = simType_volumes Then
            For k = 0 To Me.VolumePiles.Count - 1
                Me.VolumePiles(k).addVolumeToVolumeConnection(Me.VolumeSlab.tag, 3, kx, ky, kz)
            Next

        End If
    End Sub

    ''' <summary>
    ''' Starts from a value read from BinaryResources. In volume mode it raises that value to the
    ''' highest top of the slab and the volume piles. In shell mode the starting value is returned
    ''' unchanged.
    ''' </summary>
    Public Function calculateTop()
        Dim ans As Double
        ans = BinaryResources.GetDouble(797)
        If simType = simType_volumes Then
            ans = Math.Max(ans, Me.VolumeSlab.calculateTop)
            For i = 0 To Me.VolumePiles.Count - 1
                ans = Math.Max(ans, Me.VolumePiles(i).calculateTop)
            Next
        End If

        Return ans
    End Function
    ''' <summary>
    ''' Matches the foundation's own tag first, then the slab, then the piles. Beam piles answer
    ''' through their own hasTag, so tags of their inner parts also match. Volume piles match only
    ''' their own tag.
    ''' </summary>
    Public Function hasTag(ByRef tag As String) As Boolean
        If Me.tag = tag Then
            Return True
        End If
        If simType = simType_shell_beams Then

            If Me.slab.tag = tag Then
                Return True
            End If

            For i = 0 To piles.Count - 1
                If piles(i).hasTag(tag) Then
                    Return True
                End If
            Next
        ElseIf simType = simType_volumes Then
            If Me.VolumeSlab.tag = tag Then
                Return True
            End If
            For i = 0 To Me.VolumePiles.Count - 1
                If Me.VolumePiles(i).tag = tag Then
                    Return True
                End If
            Next
        End If
        Return False
    End Function
    ''' <summary>
    ''' Returns the first part whose tag matches, searching the slab and then the piles. The
    ''' foundation's own tag is not checked here, so passing it reaches the not-found path.
    ''' </summary>
    Public Function getComponent(ByRef tag As String)
        If simType = simType_shell_beams Then
            If Me.slab.tag = tag Then
                Return slab
            End If

            For i = 0 To piles.Count - 1
                ' The pile resolves the tag itself, so the result may be one of its inner parts
                ' rather than the pile.
                If piles(i).hasTag(tag) Then
                    Return piles(i).getComponent(tag)
                End If
            Next
        ElseIf simType = simType_volumes Then
            If Me.VolumeSlab.tag = tag Then
                Return VolumeSlab
            End If
            For i = 0 To Me.VolumePiles.Count - 1
                If Me.VolumePiles(i).tag = tag Then
                    Return Me.VolumePiles(i)
                End If
            Next
        End If

        ' On no match it shows a message box and returns the integer 1 instead of a part, so a
        ' caller gets a non-component value.
        MsgBox("Tag " & tag & " not found!")
        Return 1
    End Function

    Friend Sub addMesh(ByRef mesh As Gmsh3D)
        If simType = simType_shell_beams Then

            Me.slab.addMesh(mesh)
            For i = 0 To piles.Count - 1
                Me.piles(i).addMesh(mesh)
            Next
        ElseIf simType = simType_volumes Then
            Me.VolumeSlab.AddMesh(mesh)
            For i = 0 To Me.VolumePiles.Count - 1
                Me.VolumePiles(i).AddMesh(mesh)
            Next

        End If
    End Sub

    ''' <summary>
    ''' nodeIndex and elementIndex go ByRef through each part in turn, so any advance one part makes
    ''' is seen by the next. Reordering these calls changes the node and element numbering.
    ''' </summary>
    Friend Sub ConstructModel(ByRef mesh As Gmsh3D, ByRef nodes As List(Of FEnode3D), ByRef nodeIndex As Integer, ByRef elementIndex As Integer, ByRef meshSize As Double)

        If simType = simType_shell_beams Then
            Me.slab.ConstructModel(mesh, nodes, nodeIndex, elementIndex, meshSize)
            For i = 0 To piles.Count - 1
                Me.piles(i).ConstructModel(mesh, nodes, nodeIndex, elementIndex, meshSize)
            Next
        ElseIf simType = simType_volumes Then
            Me.VolumeSlab.ConstructModel(mesh, nodes, nodeIndex, elementIndex, meshSize)
            For i = 0 To Me.VolumePiles.Count - 1
                Me.VolumePiles(i).ConstructModel(mesh, nodes, nodeIndex, elementIndex, meshSize)
            Next

        End If
    End Sub

    ''' <summary>
    ''' interfaceIndex is shared ByRef in the same slab-then-piles order, so that order decides
    ''' interface numbering.
    ''' </summary>
    Friend Sub ConstructInterfaces(ByRef importer As FeModelImporter, ByRef interfaceIndex As Integer)
        If simType = simType_shell_beams Then

            Me.slab.ConstructInterfaces(importer, interfaceIndex)
            For i = 0 To piles.Count - 1
                Me.piles(i).ConstructInterfaces(importer, interfaceIndex)
            Next
        ElseIf simType = simType_volumes Then
            Me.VolumeSlab.ConstructInterfaces(importer, interfaceIndex)
            For i = 0 To Me.VolumePiles.Count - 1
                Me.VolumePiles(i).ConstructInterfaces(importer, interfaceIndex)
            Next

        End If
    End Sub

    Friend Sub locateSoilInterface(ByRef importer As FeModelImporter)

        If simType = simType_shell_beams Then

            Me.slab.locateSoilInterface(importer)
            For i = 0 To piles.Count - 1
                Me.piles(i).locateSoilInterface(importer)
            Next
        ElseIf simType = simType_volumes Then
            Me.VolumeSlab.locateSoilInterface(importer)
            For i = 0 To Me.VolumePiles.Count - 1
                Me.VolumePiles(i).locateSoilInterface(importer)
            Next

        End If
    End Sub
    ''' <summary>
    ''' Only the slab in shell mode receives the stage count; piles and volume parts are not given
    ''' it here.
    ''' </summary>
    Public Sub defineActivity(ByRef nstages As Integer)
        If simType = simType_shell_beams Then


            Me.slab.defineActivity(nstages)

        End If
    End Sub
    ''' <summary>
    ''' Writes the slab's data before the piles', so the file follows the same part order as model
    ''' construction.
    ''' </summary>
    Public Sub record(ByRef outputfile As IO.StreamWriter)
        If simType = simType_shell_beams Then
            Me.slab.record(outputfile)
            For i = 0 To piles.Count - 1
                Me.piles(i).record(outputfile)
            Next
        ElseIf simType = simType_volumes Then
            Me.VolumeSlab.record(outputfile)
            For i = 0 To VolumePiles.Count - 1
                Me.VolumePiles(i).record(outputfile)
            Next
        End If
    End Sub

    Public Sub recordStage(ByRef outputfile As IO.StreamWriter, ByRef stg As Integer, ByRef disablestruct As Boolean)
        If simType = simType_shell_beams Then

            Me.slab.recordStage(outputfile, stg, disablestruct)
            For i = 0 To piles.Count - 1
                Me.piles(i).recordStage(outputfile, stg, disablestruct)
            Next
        ElseIf simType = simType_volumes Then
            Me.VolumeSlab.recordStage(outputfile, stg, disablestruct)
            For i = 0 To VolumePiles.Count - 1
                Me.VolumePiles(i).recordStage(outputfile, stg, disablestruct)
            Next

        End If
    End Sub
    Public Sub recordInterfaces(ByRef outputfile As IO.StreamWriter)
        If simType = simType_shell_beams Then
            Me.slab.recordInterfaces(outputfile)
            For i = 0 To piles.Count - 1
                Me.piles(i).recordInterfaces(outputfile)
            Next
        ElseIf simType = simType_volumes Then
            Me.VolumeSlab.recordInterfaces(outputfile)
            For i = 0 To VolumePiles.Count - 1
                Me.VolumePiles(i).recordInterfaces(outputfile)
            Next
        End If
    End Sub

    ''' <summary>
    ''' This overload hands one shared stress array to every part for stage stg; the overload below
    ''' passes only the stage.
    ''' </summary>
    Public Sub Import(ByRef stresses(,) As Double, ByRef stg As Integer)
        If simType = simType_shell_beams Then

            Me.slab.Import(stresses, stg)
            For i = 0 To piles.Count - 1
                Me.piles(i).Import(stresses, stg)
            Next
        ElseIf simType = simType_volumes Then
            Me.VolumeSlab.Import(stresses, stg)
            For i = 0 To Me.VolumePiles.Count - 1
                Me.VolumePiles(i).Import(stresses, stg)
            Next

        End If
    End Sub
    Public Sub Import(ByRef stg As Integer)
        If simType = simType_shell_beams Then

            Me.slab.Import(stg)
            For i = 0 To piles.Count - 1
                Me.piles(i).Import(stg)
            Next
        ElseIf simType = simType_volumes Then
            Me.VolumeSlab.Import(stg)
            For i = 0 To Me.VolumePiles.Count - 1
                Me.VolumePiles(i).Import(stg)
            Next

        End If
    End Sub

    ''' <summary>
    ''' Only the shell slab feeds the shell min/max range; volume mode leaves the coordinator
    ''' unchanged.
    ''' </summary>
    Public Sub adjustMinMaxShells(shellResultsCoordinator As shellResultsCoordinator)
        If simType = simType_shell_beams Then

            Me.slab.adjustMinMax(shellResultsCoordinator)
        End If
    End Sub
    ''' <summary>
    ''' Beam piles widen the beam result range one after another; volume mode contributes nothing.
    ''' </summary>
    Public Sub adjustMinMaxbeams(ByRef beamResults As EulerBeamResults3D)
        If simType = simType_shell_beams Then

            For i = 0 To piles.Count - 1
                Me.piles(i).adjustMinMax(beamResults)
            Next
        End If
    End Sub

    Public Sub updateGraphics_Pre()
        If simType = simType_shell_beams Then

            Me.slab.updateGraphics_Pre()
            For i = 0 To piles.Count - 1
                Me.piles(i).updateGraphics_Pre()
            Next
        ElseIf simType = simType_volumes Then
            ' Volume parts are redrawn in their own Mycolor.
            Me.VolumeSlab.updateGraphics(Me.VolumeSlab.Mycolor)
            For i = 0 To Me.VolumePiles.Count - 1
                Me.VolumePiles(i).updateGraphics(Me.VolumePiles(i).Mycolor)
            Next

        End If
    End Sub

    Public Sub renderGraphics_Pre()
        If simType = simType_shell_beams Then

            Me.slab.renderGraphics_Pre()
            For i = 0 To piles.Count - 1
                Me.piles(i).renderGraphics_Pre()
            Next
        ElseIf simType = simType_volumes Then
            Me.VolumeSlab.renderGraphics()
            For i = 0 To Me.VolumePiles.Count - 1
                Me.VolumePiles(i).renderGraphics()
            Next

        End If

    End Sub
    ''' <summary>
    ''' stg and extrudeview reach only the slab; piles and volume parts rebuild their mesh without
    ''' them.
    ''' </summary>
    Public Sub updateGraphics_Mesh(ByRef stg As Integer, ByRef extrudeview As Boolean)
        If simType = simType_shell_beams Then

            Me.slab.updateGraphics_Mesh(stg, extrudeview)
            For i = 0 To piles.Count - 1
                Me.piles(i).updateGraphics_Mesh()
            Next
        ElseIf simType = simType_volumes Then
            Me.VolumeSlab.updateGraphics_Mesh()
            For i = 0 To Me.VolumePiles.Count - 1
                Me.VolumePiles(i).updateGraphics_Mesh()
            Next

        End If
    End Sub
    Public Sub renderGraphics_Mesh()
        If simType = simType_shell_beams Then

            Me.slab.renderGraphics_Mesh()
            For i = 0 To piles.Count - 1
                Me.piles(i).renderGraphics_Mesh()
            Next
        ElseIf simType = simType_volumes Then
            Me.VolumeSlab.renderGraphics_Mesh()
            For i = 0 To Me.VolumePiles.Count - 1
                Me.VolumePiles(i).renderGraphics_Mesh()
            Next

        End If
    End Sub

    Friend Sub updateGraphics_Post(ByRef stage As Integer, ByRef importer As FeModelImporter)
        If simType = simType_shell_beams Then

            ' A slab inactive at this stage keeps its previous graphics. Slab results are picked
            ' for UnitConversions.ActiveLayer.
            If Me.slab.isActive(stage) Then
                Me.slab.updateGraphics_Post(stage, importer.Project.ModelProperties.extrudeView, importer.DeepfndTodEEPEXslabresults(UnitConversions.ActiveLayer), importer.ShellResults, importer.ResultsReady, importer.DisplacementScale, importer)
            End If


            For i As Integer = 0 To Me.piles.Count - 1
                If Me.piles(i).isActive(stage) Then
                    If FeModelImporter.ActiveBeamStage = -1 Then 'the mesh was NOT updated after reading in results
                        Me.piles(i).updateGraphics_Mesh()
                    Else
                        ' Beams are drawn for FeModelImporter.ActiveBeamStage rather than the
                        ' stage argument, which here only decides whether a pile is active.
                        Me.piles(i).updateGraphics_Post(importer.BeamResults, FeModelImporter.ActiveBeamStage, importer.ResultsReady, importer.DisplacementScale)
                    End If
                End If
            Next
        ElseIf simType = simType_volumes Then
            ' Volume mode falls back to plain mesh graphics.
            Me.VolumeSlab.updateGraphics_Mesh() 'not implemented for volumes
            For i = 0 To VolumePiles.Count - 1
                Me.VolumePiles(i).updateGraphics_Mesh() 'not implemented for volumes
            Next


        End If
    End Sub

    ''' <summary>
    ''' Unlike the update step, neither the slab nor the piles are checked for activity here. The
    ''' mesh-or-results choice for piles mirrors updateGraphics_Post, so the two stay consistent.
    ''' </summary>
    Friend Sub renderGraphics_Post(ByRef stage As Integer, ByRef importer As FeModelImporter)
        If simType = simType_shell_beams Then
            Me.slab.renderGraphics_Post()
            For i As Integer = 0 To piles.Count - 1
                If FeModelImporter.ActiveBeamStage = -1 Then 'the mesh was NOT updated after reading in results
                    Me.piles(i).renderGraphics_Mesh()
                Else
                    Me.piles(i).renderGraphics_Post()
                End If
            Next
        ElseIf simType = simType_volumes Then
            Me.VolumeSlab.renderGraphics_Mesh() 'not implemented for volumes
            For i = 0 To VolumePiles.Count - 1
                Me.VolumePiles(i).renderGraphics_Mesh() 'not implemented for volumes
            Next


        End If
    End Sub
End Class
