''' <summary>
''' Combines a grouted beam and a prestressable cable into one tieback, and forwards meshing, model
''' building, recording, result import and graphics calls to them. The cable runs from the first
''' point, tied to the element named by tagEle, to the second point, where it meets the grouted
''' beam. The grouted beam runs from the second point to the third. Both parts share one per-stage
''' activity array sized to nSTMAX+1. Model construction, node lookup and soil interface location go
''' only to the grouted beam, while interfaces, stage recording, import and graphics go to both,
''' grout first.
''' </summary>
Public Class FEtieback3D

    Public Tag As String
    Public IsActive As Boolean()
    Public TagConnection As String

    Public cable As FEanchor3D
    Public GroutedBeam As FEgenericBeam3D

    Public Sub New(ByRef Tag As String, ByRef tagEle As String, ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef z2 As Double, ByRef x3 As Double, ByRef y3 As Double, ByRef z3 As Double, ByRef isactive1 As Boolean(), ByRef groutGraphics As Graphics3DbeamSection, ByRef nSTMAX As Integer)

        Me.Tag = Tag
        Me.TagConnection = tagEle

        ' ReDim to nSTMAX gives stages 0 to nSTMAX inclusive.
        ReDim Me.IsActive(nSTMAX)
        ' Copies as many given flags as fit, then repeats the last copied flag. With input flags
        ' for stages 0 to 2 and nSTMAX 5, stages 3 to 5 take stage 2's value; a longer input is
        ' cut at nSTMAX.
        Dim n = Math.Min(isactive1.GetUpperBound(0), nSTMAX)
        For i = 0 To n
            Me.IsActive(i) = isactive1(i)
        Next i
        If n < nSTMAX Then
            For i = n + 1 To nSTMAX
                Me.IsActive(i) = Me.IsActive(n)
            Next
        End If

        ' The grout is built first because the cable constructor takes its tag as the cable's
        ' second connection; both parts receive the same IsActive array object.
        GroutedBeam = New FEgenericBeam3D(Tag & "-G", 1, x2, y2, z2, x3, y3, z3, Me.IsActive, groutGraphics, True)
        cable = New FEanchor3D(Tag & "-c", TagConnection, GroutedBeam.tag, x1, y1, z1, x2, y2, z2, Me.IsActive)

    End Sub

    Public Sub AddPrestressAtInstallation(ByRef PrestressFoce As Double)
        ' The prestress goes only to the cable; the grouted beam is not given any.
        cable.AddPrestressAtInstallation(PrestressFoce)
    End Sub
    Public Sub ModifyGroutingProperties(ByRef E As Double, ByRef G As Double, ByRef A As Double, ByRef Iy As Double, ByRef Iz As Double, ByRef J As Double, ByRef theta As Double)
        GroutedBeam.ModifyProperties(E, G, A, Iy, Iz, J, theta, 1)
    End Sub
    Public Sub ModifyCableProperties(ByRef E As Double, ByRef A As Double)
        cable.modifyProperties(E, A)
    End Sub

    Public Function hasTag(ByRef tag As String) As Boolean
        If Me.Tag = tag Then
            Return True
        ElseIf GroutedBeam.tag = tag Then
            Return True
        ElseIf cable.Tag = tag Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function getComponent(ByRef tag As String)
        ' Checks the tieback, grout and cable tags in that order and returns the first match. With
        ' no match it shows a message box and returns 0, so callers get an Object that may be the
        ' Integer 0.
        If Me.Tag = tag Then
            Return Me
        ElseIf GroutedBeam.tag = tag Then
            Return Me.GroutedBeam
        ElseIf cable.Tag = tag Then
            Return Me.cable
        Else
            MsgBox("Component with tag '" & tag & "' not found!")
            Return 0
        End If
    End Function

    Friend Sub addMesh(ByRef mesh As Gmsh3D)
        GroutedBeam.addMesh(mesh)
        cable.addMesh(mesh)
    End Sub


    Friend Sub locateSoilInterface(ByRef importer As FeModelImporter)
        GroutedBeam.locateSoilInterface(importer)
    End Sub

    Public Sub ConstructModel(ByRef mesh3D As Gmsh3D, ByRef nodes As List(Of FEnode3D), ByRef NodeId As Integer, ByRef EleId As Integer, ByRef geotol As Double)
        ' Only the grouted beam becomes mesh nodes and elements; the counters are passed on ByRef,
        ' so any advance it makes reaches the caller.
        GroutedBeam.ConstructModel(mesh3D, nodes, NodeId, EleId, geotol)
    End Sub

    Public Function getNode(ByRef x As Double, ByRef y As Double, ByRef z As Double)
        ' Node lookup searches only the grout's nodes.
        getNode = GroutedBeam.getNode(x, y, z)
    End Function

    Friend Sub ConstructInterfaces(ByRef importer As FeModelImporter, ByRef interfaceId As Integer)
        GroutedBeam.ConstructInterfaces(importer, interfaceId)
        cable.ConstructInterfaces(importer, interfaceId)
    End Sub

    Public Sub record(ByRef outputfile As System.IO.StreamWriter)
        ' Only the grout writes model records; the cable contributes through the interface and
        ' stage records below.
        GroutedBeam.record(outputfile)
    End Sub


    Public Sub recordInterfaces(ByRef outputfile As System.IO.StreamWriter)
        GroutedBeam.recordInterfaces(outputfile)
        cable.recordInterfaces(outputfile)
    End Sub

    Public Sub recordStage(ByRef outputfile As System.IO.StreamWriter, ByRef stg As Integer, ByRef disablestruct As Boolean)
        GroutedBeam.recordStage(outputfile, stg, disablestruct)
        cable.recordStage(outputfile, stg, disablestruct)
    End Sub

    Public Sub updateGraphics_Pre()
        GroutedBeam.updateGraphics_Pre()
        cable.updateGraphics_Pre()
    End Sub

    Public Sub renderGraphics_Pre()
        GroutedBeam.renderGraphics_Pre()
        cable.renderGraphics_Pre()
    End Sub

    Public Sub updateGraphics_Mesh()
        GroutedBeam.updateGraphics_Mesh()
        cable.updateGraphics_Mesh()
    End Sub

    Public Sub renderGraphics_Mesh()
        GroutedBeam.renderGraphics_Mesh()
        cable.renderGraphics_Mesh()
    End Sub

    Public Sub updateGraphics_Post(ByRef beamResults As EulerBeamResults3D, ByRef resultIndex As Integer, ByRef ShowDeform As Boolean, ByRef DeformScale As Double)
        GroutedBeam.updateGraphics_Post(beamResults, resultIndex, ShowDeform, DeformScale)
        ' The cable receives no deformation flag or scale.
        cable.updateGraphics_Post(beamResults, resultIndex)
    End Sub

    Public Sub updateGraphics_PostMNQ(ByRef beamResults As EulerBeamResults3D, ByRef resultIndex As Integer)
    End Sub

    Public Sub renderGraphics_Post()
        GroutedBeam.renderGraphics_Post()
        cable.renderGraphics_Post()
    End Sub

    Public Sub Import(ByRef stg As Integer)
        GroutedBeam.Import(stg)
        cable.Import(stg)
    End Sub
    Public Sub Import(ByRef stresses(,) As Double, ByRef stg As Integer)
        GroutedBeam.Import(stresses, stg)
        cable.Import(stresses, stg)
    End Sub

    Public Sub adjustMinMax(beamResults As EulerBeamResults3D)
        GroutedBeam.adjustMinMax(beamResults)
        cable.adjustMinMax(beamResults)
    End Sub
End Class
