''' <summary>
''' Joins two shell slabs at the nodes they share, then builds six-DOF elastic springs for those
''' pairs or writes per-stage text lines for them. createInterface must run first. It takes each
''' shell1 node inside shell2's perimeter and pairs it with the first shell2 node that lies within
''' 0.00001 on every axis. It then calls createELements, which for the spring type builds one spring
''' per pair. ContactN1, ContactN2 and springElements share indices, so record and recordStage walk
''' them in step. Rigid and translational types build no elements; recordStage writes node-pair
''' lines for them instead.
''' </summary>
Public Class ConnectionShellToShell
    Public ShellTag1, ShellTag2 As String
    Dim connectionType As Integer
    Public Const connectionType_rigid As Integer = 0
    Public Const connectionType_translational As Integer = 1
    Public Const connectionType_spring As Integer = 2
    ''' <summary>
    ''' Stiffnesses are set only by the spring constructor, so a spring connection built with the
    ''' type-only constructor keeps the default value of zero for all six.
    ''' </summary>
    Dim stiffnessX, stiffnessY, stiffnessZ, krx, kry, krz As Double
    Dim ContactN1 As New List(Of FEnode3D)
    Dim ContactN2 As New List(Of FEnode3D)
    Dim springElements As New List(Of FEspring6DOFelastic3D)

    Public Sub New(ByRef shelltag1 As String, ByRef shellTag2 As String, ByRef connectionType As Integer)
        Me.ShellTag1 = shelltag1
        Me.ShellTag2 = shellTag2
        Me.connectionType = connectionType
    End Sub
    Public Sub New(ByRef shelltag1 As String, ByRef shellTag2 As String, ByRef kx As Double, ByRef ky As Double, ByRef kz As Double, ByRef krx As Double, ByRef kry As Double, ByRef krz As Double)
        Me.ShellTag1 = shelltag1
        Me.ShellTag2 = shellTag2
        Me.connectionType = connectionType_spring
        Me.stiffnessX = kx
        Me.stiffnessY = ky
        Me.stiffnessZ = kz
        Me.krx = krx
        Me.kry = kry
        Me.krz = krz
    End Sub
    Public Sub createInterface(ByRef shell1 As FEslab3D, ByRef shell2 As FEslab3D, ByRef eleid As Integer)
        For i As Integer = 0 To shell1.slabNodes.Count - 1
            If shell2.withinperimeter(shell1.slabNodes(i).x, shell1.slabNodes(i).y, shell1.slabNodes(i).z) Then
                For j As Integer = 0 To shell2.slabNodes.Count - 1
                    ' Exit For keeps only the first shell2 node that matches, so each shell1 node
                    ' gets at most one partner.
                    If Math.Abs(shell2.slabNodes(j).x - shell1.slabNodes(i).x) <= 0.00001 Then
                        If Math.Abs(shell2.slabNodes(j).y - shell1.slabNodes(i).y) <= 0.00001 Then
                            If Math.Abs(shell2.slabNodes(j).z - shell1.slabNodes(i).z) <= 0.00001 Then
                                ' Both lists grow together, which keeps ContactN1(i) and
                                ' ContactN2(i) one pair at every index.
                                ContactN2.Add(shell2.slabNodes(j))
                                ContactN1.Add(shell1.slabNodes(i))
                                Exit For
                            End If
                        End If
                    End If
                Next
            End If
        Next
        createELements(eleid)
    End Sub
    ''' <summary>
    ''' eleid works as a running counter. With eleid = 10 and three pairs, the springs get ids 11,
    ''' 12 and 13, and the caller sees 13 afterwards.
    ''' </summary>
    Public Sub createELements(ByRef eleid As Integer)
        If connectionType = connectionType_spring Then
            For i As Integer = 0 To ContactN1.Count - 1
                springElements.Add(New FEspring6DOFelastic3D(eleid + 1, ContactN1(i), ContactN2(i), stiffnessX, stiffnessY, stiffnessZ, krx, kry, krz))
                eleid = eleid + 1
            Next
        End If
    End Sub
    Public Sub record(ByRef outputfile As IO.StreamWriter)
        If connectionType = connectionType_spring Then
            For i As Integer = 0 To springElements.Count - 1
                springElements(i).record(outputfile)
            Next
        End If
    End Sub
    ''' <summary>
    ''' With active set, rigid and translational pairs always get a node-pair line, and springs are
    ''' listed only when either node is inactive at stage stg. Without it, every spring id is
    ''' written and other types write nothing.
    ''' </summary>
    Public Sub recordStage(ByVal stg As Integer, ByRef outputfile As IO.StreamWriter, ByRef active As Boolean)
        If active Then
            For i As Integer = 0 To ContactN1.Count - 1
                If connectionType = connectionType_rigid Then
                    outputfile.WriteLine("spring 1 node i=" + ContactN1(i).id.ToString + " j=" + ContactN2(i).id.ToString)
                ElseIf connectionType = connectionType_translational Then
                    outputfile.WriteLine("spring 1 node i=" + ContactN1(i).id.ToString + " j=" + ContactN2(i).id.ToString + "")
                ElseIf connectionType = connectionType_spring Then
                    If ContactN1(i).Active(stg) = False Or ContactN2(i).Active(stg) = False Then
                        outputfile.WriteLine("element spring6DOFElastic " + springElements(i).eleid.ToString)
                    End If
                End If
            Next
        Else
            If connectionType = connectionType_spring Then
                For i As Integer = 0 To springElements.Count - 1
                    outputfile.WriteLine("element spring6DOFElastic " + springElements(i).eleid.ToString)
                Next
            End If
        End If
    End Sub
End Class
