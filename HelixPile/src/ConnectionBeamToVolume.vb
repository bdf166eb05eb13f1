' Couples beam nodes that sit inside an extruded volume to coincident volume nodes.
' createInterface tests each beam node against the volume's bounding box, then against the volume
' itself, and then pairs it with the first volume node within tolerance. For spring connections it
' builds one three-DOF elastic connector per pair while advancing the caller's element counter.
' recordStage writes equalDOF ties for rigid connections, or removes the springs when the
' connection is off.
Imports System.IO

Public Class ConnectionBeamToVolume
    Public VolTag As String
    Public BeamTag As String
    Public Kx As Double
    Public Ky As Double
    Public Kz As Double
    Private nodesVolume As New List(Of FEnode3D) 'equal size to nodesBeam
    Private nodesBeam As New List(Of FEnode3D)
    Private Connectors As New List(Of FEspring3DOFelastic3D)
    Private connectionType As Integer
    Public Const connectionType_rigid As Integer = 0
    Public Const connectionType_spring As Integer = 1
    ''' <summary>
    ''' With this constructor VolTag and the stiffnesses keep their defaults.
    ''' </summary>
    Public Sub New(ByRef beamtag As String, ByRef connectionType As Integer)
        Me.BeamTag = beamtag
        Me.connectionType = connectionType
    End Sub
    Public Sub New(ByRef beamtag As String, ByRef VolTag As String, ByRef kx As Double, ByRef ky As Double, ByRef kz As Double) 'assumption is that this is being used for a spring connector
        Me.BeamTag = beamtag
        Me.VolTag = VolTag
        Me.connectionType = connectionType_spring
        Me.Kx = kx
        Me.Ky = ky
        Me.Kz = kz
    End Sub
    Public Sub createInterface(ByRef beam As FEgenericBeam3D, ByRef volume As FEgenericExtrudedVolume3D, ByRef eleid As Integer)
        For i = 0 To beam.beamNodes.Count - 1
            ' The cheaper bounding-box test runs first, so pointInVolume is called only for nodes
            ' inside the box.
            If volume.InMinMaxBox(beam.beamNodes(i).x, beam.beamNodes(i).y, beam.beamNodes(i).z) Then
                If volume.pointInVolume(beam.beamNodes(i).x, beam.beamNodes(i).y, beam.beamNodes(i).z) Then
                    For j = 0 To volume.volumeNodes.Count - 1
                        If (System.Math.Abs(volume.volumeNodes(j).x - beam.beamNodes(i).x) <= NumericConstants.GetDouble(426)) AndAlso
                            (System.Math.Abs(volume.volumeNodes(j).y - beam.beamNodes(i).y) <= NumericConstants.GetDouble(426)) AndAlso
                            (System.Math.Abs(volume.volumeNodes(j).z - beam.beamNodes(i).z) <= NumericConstants.GetDouble(426)) Then
                            Me.nodesVolume.Add(volume.volumeNodes(j))
                            Me.nodesBeam.Add(beam.beamNodes(i))
                            Exit For
                        End If
                    Next
                End If
            End If
        Next
        createELements(eleid)
    End Sub
    ''' <summary>
    ''' Example: eleid = 7 with two pairs gives ids 8 and 9 and leaves eleid at 9.
    ''' </summary>
    Public Sub createELements(ByRef eleid As Integer)
        If Me.connectionType = connectionType_spring Then
            For i = 0 To Me.nodesVolume.Count - 1
                Me.Connectors.Add(New FEspring3DOFelastic3D(eleid + 1, Me.nodesVolume(i), Me.nodesBeam(i),
                                                            Me.Kx, Me.Ky, Me.Kz))
                eleid += 1
            Next
        End If
    End Sub
    Public Sub record(ByRef outputfile As StreamWriter)
        If Me.connectionType = connectionType_spring Then
            For i = 0 To Me.Connectors.Count - 1
                Me.Connectors(i).record(outputfile)
            Next
        End If
    End Sub
    Public Sub recordStage(ByRef outputfile As StreamWriter, ByRef active As Boolean)
        If active Then
            For i = 0 To Me.nodesVolume.Count - 1
                ' Rigid ties all DOFs, with the volume node id written first; active springs need
                ' no command.
                If Me.connectionType = connectionType_rigid Then
                    outputfile.WriteLine("equalDOF " & Me.nodesVolume(i).id & " " & Me.nodesBeam(i).id)
                End If
            Next
        Else
            If Me.connectionType = connectionType_spring Then
                For i = 0 To Me.Connectors.Count - 1
                    outputfile.WriteLine("remove element " & Me.Connectors(i).eleid)
                Next
            End If
        End If
    End Sub
End Class
