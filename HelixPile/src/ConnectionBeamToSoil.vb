' Links beam nodes to soil nodes that lie on the beam's line and manages those links for each
' stage. locateSoilInterface must run first to collect the soil nodes on the segment.
' CreateInterface then finds, for each soil node, the beam node at exactly the same coordinates
' and builds three-DOF elastic springs. record writes these springs only for the spring type, and
' recordStage ties, removes or keeps the links for each stage.
Imports System.IO

Public Class connectionBeamToSoil
    'this is soil stuff
    Public BeamTag As String
    Public nodesBeam As New List(Of FEnode3D) 'equal size to nodeSoil
    Public nodesSoil As New List(Of FEnode3D)
    Private Connectors As New List(Of FEspring3DOFelastic3D)
    Private connectionType As Integer
    Public Const connectionType_rigid As Integer = 0
    Public Const connectionType_spring As Integer = 1
    Public Sub New(ByRef beamtag As String, ByRef connectionType As Integer)
        Me.BeamTag = beamtag
        Me.connectionType = connectionType
    End Sub
    Public Sub locateSoilInterface(ByRef beam As FEgenericBeam3D, ByRef soilnodes As List(Of FEnode3D))
        For i = 0 To soilnodes.Count - 1
            If beam.Line.isInLineSegment(soilnodes(i).x, soilnodes(i).y, soilnodes(i).z) Then
                nodesSoil.Add(soilnodes(i))
            End If
        Next
    End Sub
    Public Sub CreateInterface(ByRef beam As FEgenericBeam3D, ByRef eleid As Integer)
        For i = 0 To Me.nodesSoil.Count - 1
            For k = 0 To beam.beamNodes.Count - 1
                ' Coordinates must be exactly equal here; no tolerance is applied.
                If nodesSoil(i).x = beam.beamNodes(k).x AndAlso nodesSoil(i).y = beam.beamNodes(k).y AndAlso
                    nodesSoil(i).z = beam.beamNodes(k).z Then
                    Me.nodesBeam.Add(beam.beamNodes(k))
                    Exit For
                End If
            Next
        Next
        createELements(eleid)
    End Sub
    ''' <summary>
    ''' Springs are built whatever the connection type, each using NumericConstants.GetDouble(3161)
    ''' for all three stiffnesses. Ids run from eleid + 1, and the counter ends at the last id used.
    ''' </summary>
    Public Sub createELements(ByRef eleid As Integer)
        For i = 0 To Me.nodesBeam.Count - 1
            Me.Connectors.Add(New FEspring3DOFelastic3D(eleid + 1, Me.nodesSoil(i), Me.nodesBeam(i), NumericConstants.GetDouble(3161), NumericConstants.GetDouble(3161), NumericConstants.GetDouble(3161)))
            eleid += 1
        Next
    End Sub
    Public Sub record(ByRef outputfile As StreamWriter)
        If Me.connectionType = connectionType_spring Then
            For i = 0 To Me.Connectors.Count - 1
                Me.Connectors(i).record(outputfile)
            Next
        End If
    End Sub

    Public Sub recordStage(ByRef stg As Integer, ByRef outputfile As StreamWriter, ByRef Active As Boolean)
        If Active Then
            For i = 0 To Me.nodesSoil.Count - 1
                If Me.connectionType = connectionType_rigid Then
                    outputfile.WriteLine("equalDOF" & " " & Me.nodesSoil(i).id & " " & Me.nodesBeam(i).id)
                ElseIf Me.connectionType = connectionType_spring Then
                    ' When a soil node is inactive in stage stg, the spring at the same index is
                    ' removed.
                    If Me.nodesSoil(i).Active(stg) = False Then
                        outputfile.WriteLine("remove element" & " " & Me.Connectors(i).eleid)
                    End If
                End If
            Next
        Else
            ' When the connection is inactive, every connector is removed regardless of connection
            ' type.
            For i = 0 To Me.Connectors.Count - 1
                outputfile.WriteLine("remove element" & " " & Me.Connectors(i).eleid)
            Next
        End If
    End Sub
End Class
