' Ties nodes of one beam to nodes of another and writes the resulting connection commands. A
' constructor fixes how node pairs are found, either by matching coordinates or by picking beam
' ends, and for springs it also fixes six stiffnesses. createInterface then fills the two parallel
' node lists and, for spring connections, builds one connector per pair while advancing the
' caller's element counter. record writes the connector definitions, and recordStage writes
' equalDOF ties or element removals for each stage, so both must run after createInterface.
Imports System.IO

Public Class ConnectionBeamToBeam
    Public [type] As Integer 'this relates to the way connection mesho is done between the two or more beams
    Public Const type_autoLocationBased As Integer = 0
    Public Const type_sidesBased As Integer = 1
    Public Beam1Tag As String
    ''' <summary>
    ''' A value of 0 picks the first node of beam1.beamNodes and 1 picks the last; any other value
    ''' adds no node.
    ''' </summary>
    Private beam1side As Integer 'this is required only for the sides base connection
    Public Beam2Tag As String
    Private beam2side As Integer 'this is required only for the sides base connection
    Public connectionType As Integer = 0
    Public Const connectionType_rigid As Integer = 0
    Public Const connectionType_translational As Integer = 1
    Public Const connectionType_spring As Integer = 2
    Public Const connectionType_SameNode As Integer = 3
    Private Kx As Double
    Private Ky As Double
    Private Kz As Double
    Private Krx As Double
    Private Kry As Double
    Private Krz As Double
    ''' <summary>
    ''' Entry i of NodesBeam1 is paired with entry i of NodesBeam2, and Connectors(i) is built from
    ''' that pair in createELements.
    ''' </summary>
    Private NodesBeam1 As New List(Of FEnode3D)  'equal size to NodesBeam2
    Private NodesBeam2 As New List(Of FEnode3D)
    Private Connectors As New List(Of FEspring6DOFelastic3D)
    ''' <summary>
    ''' With this constructor Kx through Krz keep their default of zero.
    ''' </summary>
    Public Sub New(ByRef beam1tag As String, ByRef beam2tag As String, ByRef connectiontype As Integer)
        Me.type = type_autoLocationBased
        Me.Beam1Tag = beam1tag
        Me.Beam2Tag = beam2tag
        Me.connectionType = connectiontype
    End Sub
    Public Sub New(ByRef beam1tag As String, ByRef beam2tag As String, ByRef connectiontype As Integer,
                   ByRef kx As Double, ByRef ky As Double, ByRef kz As Double,
                   ByRef krx As Double, ByRef kry As Double, ByRef krz As Double)
        Me.type = type_autoLocationBased
        Me.Beam1Tag = beam1tag
        Me.Beam2Tag = beam2tag
        Me.connectionType = connectiontype
        Me.Kx = kx
        Me.Ky = ky
        Me.Kz = kz
        Me.Krx = krx
        Me.Kry = kry
        Me.Krz = krz
    End Sub
    Public Sub New(ByRef beam1tag As String, ByRef beam1side As Integer, ByRef beam2tag As String, ByRef beam2side As Integer, ByRef connectiontype As Integer)
        Me.type = type_sidesBased
        Me.Beam1Tag = beam1tag
        Me.Beam2Tag = beam2tag
        Me.beam1side = beam1side
        Me.beam2side = beam2side
        Me.connectionType = connectiontype
    End Sub
    ''' <summary>
    ''' eleid is shared by reference with the caller: each spring takes eleid + 1, and the counter
    ''' is left at the last id used.
    ''' </summary>
    Public Sub createInterface(ByRef beam1 As FEgenericBeam3D, ByRef beam2 As FEgenericBeam3D, ByRef eleid As Integer)
        If Me.type = type_autoLocationBased Then
            createInterface_location(beam1, beam2)
        ElseIf Me.type = type_sidesBased Then
            createInterface_side(beam1, beam2)
        End If
        createELements(eleid)
    End Sub
    Public Sub createInterface_location(ByRef beam1 As FEgenericBeam3D, ByRef beam2 As FEgenericBeam3D)
        ' Each beam1 node is paired with the first beam2 node that lies within the
        ' NumericConstants.GetDouble(426) tolerance on all three axes. Exit For leaves only the
        ' inner loop, so a beam1 node pairs at most once, while a beam2 node can pair with several
        ' beam1 nodes.
        For i = 0 To beam1.beamNodes.Count - 1
            For j = 0 To beam2.beamNodes.Count - 1
                If (System.Math.Abs(beam1.beamNodes(i).x - beam2.beamNodes(j).x) <= NumericConstants.GetDouble(426)) AndAlso
                    (System.Math.Abs(beam1.beamNodes(i).y - beam2.beamNodes(j).y) <= NumericConstants.GetDouble(426)) AndAlso
                    (System.Math.Abs(beam1.beamNodes(i).z - beam2.beamNodes(j).z) <= NumericConstants.GetDouble(426)) Then
                    NodesBeam1.Add(beam1.beamNodes(i))
                    NodesBeam2.Add(beam2.beamNodes(j))
                    Exit For
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Adds at most one node for each beam, so a sides-based connection has at most one pair.
    ''' </summary>
    Public Sub createInterface_side(ByRef beam1 As FEgenericBeam3D, ByRef beam2 As FEgenericBeam3D)
        If Me.beam1side = 0 Then
            Me.NodesBeam1.Add(beam1.beamNodes(0))
        ElseIf Me.beam1side = 1 Then
            Me.NodesBeam1.Add(beam1.beamNodes(beam1.beamNodes.Count - 1))
        End If
        If Me.beam2side = 0 Then
            Me.NodesBeam2.Add(beam2.beamNodes(0))
        ElseIf Me.beam2side = 1 Then
            Me.NodesBeam2.Add(beam2.beamNodes(beam2.beamNodes.Count - 1))
        End If
    End Sub
    ''' <summary>
    ''' Only spring connections get elements. Example: eleid = 100 with two pairs gives ids 101 and
    ''' 102 and leaves eleid at 102.
    ''' </summary>
    Public Sub createELements(ByRef eleid As Integer)
        If Me.connectionType = connectionType_spring Then
            For i = 0 To Me.NodesBeam1.Count - 1
                Me.Connectors.Add(New FEspring6DOFelastic3D(eleid + 1, Me.NodesBeam1(i), Me.NodesBeam2(i), _
                                                   Me.Kx, Me.Ky, Me.Kz, Me.Krx, Me.Kry, Me.Krz))
                eleid += 1
            Next
        End If
    End Sub
    Public Sub checkWarnings(ByRef Warnings As List(Of String))
        ' Or evaluates both sides. The warning fires when either list is empty, for example when
        ' no coincident nodes were found.
        If Me.NodesBeam1.Count = 0 Or Me.NodesBeam2.Count = 0 Then
            Warnings.Add("Beam " & Me.Beam1Tag & " do not have connection nodes to " & Me.Beam2Tag)
        End If
    End Sub
    Public Sub record(ByRef outputfile As StreamWriter)
        If Me.connectionType = connectionType_spring Then
            For i = 0 To Me.Connectors.Count - 1
                Me.Connectors(i).record(outputfile)
            Next
        End If
    End Sub
    ''' <summary>
    ''' When Active is True, rigid ties all DOFs and translational ties DOFs 1 2 3, with the beam2
    ''' node id written first; spring pairs need no command because their elements already exist.
    ''' When Active is False, every connector is removed, which writes nothing for non-spring types
    ''' because their Connectors list stays empty.
    ''' </summary>
    Public Sub recordStage(ByRef outputfile As StreamWriter, ByRef Active As Boolean)
        If Active Then
            For i = 0 To NodesBeam1.Count - 1
                If connectionType = ConnectionBeamToBeam.connectionType_rigid Then
                    outputfile.WriteLine("equalDOF " & Me.NodesBeam2(i).id & " " & Me.NodesBeam1(i).id)
                ElseIf connectionType = ConnectionBeamToBeam.connectionType_translational Then
                    outputfile.WriteLine("equalDOF " & Me.NodesBeam2(i).id & " " & Me.NodesBeam1(i).id & " 1 2 3")
                ElseIf connectionType = ConnectionBeamToBeam.connectionType_spring Then
                End If
            Next
        Else
            For i = 0 To Me.Connectors.Count - 1
                outputfile.WriteLine("remove element " & Me.Connectors(i).eleid)
            Next
        End If
    End Sub
End Class
