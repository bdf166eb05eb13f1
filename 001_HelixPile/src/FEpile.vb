Imports DeepEx
Partial Public Class FEpile3D
    Public tag As String
    Public isActive As Boolean()
    Public pileSegments As New List(Of FEgenericBeam3D)
    Sub New(ByRef tag As String, ByRef isActive As Boolean(), ByRef segments As List(Of FEgenericBeam3D))
        Me.tag = tag
        Me.isActive = isActive
        pileSegments = segments
    End Sub
    Sub ConnectSegment()
        For i = 0 To pileSegments.Count - 2
            pileSegments(i).addBeamToBeamConnectionSprings(pileSegments(i + 1).tag, 1000000000, 1000000000, 1000000000, 1000000000, 1000000000, 1000000000)
        Next
    End Sub
    Sub addbeamtospringConnection(ByRef xc As Double, ByRef yc As Double, ByRef zc As Double, ByRef isactive As Boolean(), ByRef uniaxialmats As Integer())
        For i = 0 To pileSegments.Count - 1
            If pileSegments(i).Line.isInLineSegment(xc, yc, zc) Then
                pileSegments(i).addBeamToFixedSpringConnection(xc, yc, zc, isactive, uniaxialmats)
                Return
            End If
        Next
    End Sub
    Sub addImposedDisp(ByRef pointimp As FEpointImposedDisp3D)
        For i = 0 To pileSegments.Count - 1
            If pileSegments(i).Line.isInLineSegment(pointimp.x, pointimp.y, pointimp.z) Then
                pileSegments(i).AddPointImposedDisp(pointimp)
                Return
            End If
        Next
    End Sub
    Sub addpointload(ByRef pointload As FEpointload3D)
        For i = 0 To pileSegments.Count - 1
            If pileSegments(i).Line.isInLineSegment(pointload.x, pointload.y, pointload.z) Then
                pileSegments(i).AddPointLoad(pointload)
                Return
            End If
        Next
    End Sub
    Function hasTag(ByRef tag As String) As Boolean
        If Me.tag = tag Then Return True
        For i = 0 To pileSegments.Count - 1
            If pileSegments(i).tag = tag Then Return True
        Next
        Return False
    End Function
    Function getComponent(ByRef tag As String)
        If tag = Me.tag Then Return Me
        For i = 0 To pileSegments.Count - 1
            If pileSegments(i).tag = tag Then Return pileSegments(i)
        Next
        MsgBox("No such components in this pile: " + tag)
        Return 0
    End Function
    Friend Sub addMesh(ByRef gmesher As Gmsh3D)
        For i = 0 To pileSegments.Count - 1
            pileSegments(i).addMesh(gmesher)
        Next
    End Sub
    Friend Sub ConstructModel(ByRef gmesher As Gmsh3D,
                                  ByRef nodelist As List(Of FEnode3D),
                                   ByRef nodecount As Integer,
                                    ByRef shellnodecount As Integer,
                                     ByRef pilepointloadpriority As Double)
        For i = 0 To pileSegments.Count - 1
            pileSegments(i).ConstructModel(gmesher, nodelist, nodecount, shellnodecount, pilepointloadpriority)
        Next
    End Sub
    Friend Sub ConstructInterfaces(ByRef model As FeModelImporter, ByRef interfacecounts As Integer)
        For i = 0 To pileSegments.Count - 1
            pileSegments(i).ConstructInterfaces(model, interfacecounts)
        Next
    End Sub
    Friend Sub locateSoilInterface(ByRef model As FeModelImporter)
        For i = 0 To pileSegments.Count - 1
            pileSegments(i).locateSoilInterface(model)
        Next
    End Sub
    Friend Sub contructnodes_Edgepoints_additionalConnectionPoints(ByRef model As FeModelImporter)
        For i = 0 To pileSegments.Count - 1
            pileSegments(i).contructnodes_Edgepoints_additionalConnectionPoints(model)
        Next
    End Sub

    Public Sub updateGraphics_Pre()
        For i = 0 To pileSegments.Count - 1
            pileSegments(i).updateGraphics_Pre()
        Next
    End Sub
    Public Sub renderGraphics_Pre()
        For i = 0 To pileSegments.Count - 1
            pileSegments(i).renderGraphics_Pre()
        Next
    End Sub
    Public Sub updateGraphics_Mesh()
        For i = 0 To pileSegments.Count - 1
            pileSegments(i).updateGraphics_Mesh(
                )
        Next
    End Sub
    Public Sub renderGraphics_Mesh()
        For i = 0 To pileSegments.Count - 1
            pileSegments(i).renderGraphics_Mesh()
        Next
    End Sub
    Public Sub updateGraphics_Post(ByRef beamResults As EulerBeamResults3D, ByRef resultIndex As Integer, ByRef showdeform As Boolean, ByRef deformscale As Double)
        For i = 0 To pileSegments.Count - 1
            pileSegments(i).updateGraphics_Post(beamResults, resultIndex, showdeform, deformscale)
        Next
    End Sub
    Public Sub renderGraphics_Post()
        For i = 0 To pileSegments.Count - 1
            pileSegments(i).renderGraphics_Post()
        Next
    End Sub

    Public Sub record(ByRef outputfile As System.IO.StreamWriter)
        For i = 0 To pileSegments.Count - 1
            pileSegments(i).record(outputfile)
        Next
    End Sub
    Public Sub recordInterfaces(ByRef outputfile As System.IO.StreamWriter)
        For i = 0 To pileSegments.Count - 1
            pileSegments(i).recordInterfaces(outputfile)
        Next
    End Sub
    Public Sub recordStage(ByRef outputfile As System.IO.StreamWriter, ByRef stg As Integer, ByRef disablestruct As Boolean)
        For i = 0 To pileSegments.Count - 1
            pileSegments(i).recordStage(outputfile, stg, disablestruct)
        Next
    End Sub
    Public Sub Import(ByRef stg As Integer)
        For i = 0 To pileSegments.Count - 1
            pileSegments(i).Import(stg)
        Next
    End Sub
    Public Sub Import(ByRef stresses As Double(,), ByRef stg As Integer)
        For i = 0 To pileSegments.Count - 1
            pileSegments(i).Import(stresses, stg)
        Next
    End Sub
    Public Sub adjustMinMax(ByRef beamResults As EulerBeamResults3D)
        For i = 0 To pileSegments.Count - 1
            pileSegments(i).adjustMinMax(beamResults)
        Next
    End Sub

End Class
Partial Public Class FEpilegroup3D
    ' Element sizes (m) along a pile for the refinement options; a segment is refined only where
    ' its size is below the soil mesh size, so none never refines.
    Private NotInheritable Class EMeshRefinement
        Public Const none As Double = Double.MaxValue
        Public Const coarser As Double = 1.0
        Public Const course As Double = 0.5
        Public Const fine As Double = 0.25
        Public Const finer As Double = 0.1
    End Class
    Friend Segments As New List(Of FEgenericBeam3D)
    Public slab As FEfoundationslab3D
    Public pilesarefixed As Boolean
    Public Sub New(ByVal pilesarefixed As Boolean)
        Me.pilesarefixed = pilesarefixed
    End Sub
    Friend Sub editMeshRefinement(ByRef refineoption As Integer, ByVal isgeneral As Boolean, ByVal generalrefinement As Double)
        For i = 0 To Segments.Count - 1
            If isgeneral Then
                Segments(i).addMeshRefinement(generalrefinement)
            Else

                Select Case refineoption
                    Case 0 'None
                        Segments(i).addMeshRefinement(EMeshRefinement.none)
                    Case 1 'Coarse
                        Segments(i).addMeshRefinement(EMeshRefinement.coarser)
                    Case 2 'Medium
                        Segments(i).addMeshRefinement(EMeshRefinement.course)
                    Case 3 'Fine
                        Segments(i).addMeshRefinement(EMeshRefinement.fine)
                    Case 4 'Very fine
                        Segments(i).addMeshRefinement(EMeshRefinement.finer)
                End Select
            End If
        Next

    End Sub
End Class
