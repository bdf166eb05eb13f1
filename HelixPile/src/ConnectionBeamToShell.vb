' Joins beam nodes to coincident nodes of a slab and writes that joint for each analysis stage.
' createInterface keeps only beam nodes inside the slab perimeter and pairs each one with the
' first slab node at the same position. For spring connections it then builds one six-DOF elastic
' connector per pair, using the caller's element counter. record writes the connector definitions,
' and recordStage writes equalDOF ties, removes connectors whose slab node is inactive in the
' stage, or removes all connectors when the connection is off.
Imports System.IO

Public Class ConnectionBeamToShell
#Region "Declarations"
    Public BeamTag As String
    Public ShellTag As String
    Private connectionType As Integer
    Public Const connectionType_rigid As Integer = 0
    Public Const connectionType_translational As Integer = 1
    Public Const connectionType_spring As Integer = 2
    Private Kx As Double
    Private Ky As Double
    Private Kz As Double
    Private Krx As Double
    Private Kry As Double
    Private Krz As Double
    'this is interface with beam stuff
    Public nodei As New List(Of FEnode3D)  'equal size to nodej
    Public nodej As New List(Of FEnode3D)
    Private Connectors As New List(Of FEspring6DOFelastic3D)
#End Region
    ''' <summary>
    ''' With this constructor the stiffnesses keep their default of zero.
    ''' </summary>
    Public Sub New(ByRef beamtag As String, ByRef shellTag As String, ByRef connectionType As Integer)
        Me.BeamTag = beamtag
        Me.ShellTag = shellTag
        Me.connectionType = connectionType
    End Sub
    ''' <summary>
    ''' This constructor always sets the spring type.
    ''' </summary>
    Public Sub New(ByRef beamtag As String, ByRef shellTag As String, ByRef kx As Double, ByRef ky As Double, ByRef kz As Double,
                   ByRef krx As Double, ByRef kry As Double, ByRef krz As Double) 'assumption is that ths being used is a spring
        Me.BeamTag = beamtag
        Me.ShellTag = shellTag
        Me.connectionType = ConnectionBeamToShell.connectionType_spring
        Me.Kx = kx
        Me.Ky = ky
        Me.Kz = kz
        Me.Krx = krx
        Me.Kry = kry
        Me.Krz = krz
    End Sub
    Public Sub createInterface(ByRef beam As FEgenericBeam3D, ByRef shell As FEslab3D, ByRef eleid As Integer)
        For i = 0 To beam.beamNodes.Count - 1
            ' withinperimeter screens each beam node first, so only nodes inside the slab outline
            ' reach the coordinate search.
            If shell.withinperimeter(beam.beamNodes(i).x, beam.beamNodes(i).y, beam.beamNodes(i).z) Then
                ' Only the first slab node within the tolerance on all three axes is paired with
                ' this beam node.
                For j = 0 To shell.slabNodes.Count - 1
                    If (System.Math.Abs(shell.slabNodes(j).x - beam.beamNodes(i).x) <= NumericConstants.GetDouble(426)) AndAlso
                        (System.Math.Abs(shell.slabNodes(j).y - beam.beamNodes(i).y) <= NumericConstants.GetDouble(426)) AndAlso
                        (System.Math.Abs(shell.slabNodes(j).z - beam.beamNodes(i).z) <= NumericConstants.GetDouble(426)) Then
                        nodei.Add(shell.slabNodes(j))
                        nodej.Add(beam.beamNodes(i))
                        Exit For
                    End If
                Next
            End If
        Next
        createELements(eleid)
    End Sub
    ''' <summary>
    ''' Each spring takes eleid + 1 and advances the caller's counter. Example: eleid = 40 with
    ''' three pairs gives ids 41 to 43 and leaves eleid at 43.
    ''' </summary>
    Public Sub createELements(ByRef eleid As Integer)
        If Me.connectionType = connectionType_spring Then
            For i = 0 To Me.nodei.Count - 1
                Me.Connectors.Add(New FEspring6DOFelastic3D(eleid + 1, Me.nodei(i), Me.nodej(i), _
                                                   Me.Kx, Me.Ky, Me.Kz, Me.Krx, Me.Kry, Me.Krz))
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
    Public Sub recordStage(ByRef stg As Integer, ByRef outputfile As StreamWriter, ByRef active As Boolean)
        If active Then
            For i = 0 To Me.nodei.Count - 1
                If Me.connectionType = connectionType_rigid Then
                    outputfile.WriteLine("equalDOF " & Me.nodei(i).id & " " & Me.nodej(i).id)
                ElseIf Me.connectionType = connectionType_translational Then
                    outputfile.WriteLine("equalDOF " & Me.nodei(i).id & " " & Me.nodej(i).id & " 1 2 3")
                ElseIf Me.connectionType = connectionType_spring Then
                    ' Connectors(i) was built from nodei(i), so the shared index links a slab node
                    ' to its own spring, which is dropped when that node is inactive in stage stg.
                    If nodei(i).Active(stg) = False Then
                        outputfile.WriteLine("remove element " & Me.Connectors(i).eleid)
                    End If
                End If
            Next
        Else
            ' Only spring connections have elements to remove.
            If Me.connectionType = connectionType_spring Then
                For i = 0 To Me.Connectors.Count - 1
                    outputfile.WriteLine("remove element " & Me.Connectors(i).eleid)
                Next
            End If
        End If
    End Sub

End Class
