''' <summary>
''' Finds the nodes that two extruded volumes share and writes the coupling between them as text
''' commands, either as equalDOF ties or as three-stiffness spring elements. createInterface takes
''' each vol1 node that lies inside vol2 and pairs it with the first vol2 node within 1e-6 of it,
''' adding both to the parallel lists node1 and node2, so the same index always names one pair. It
''' then calls createELements, which adds springs only for spring connections. record writes those
''' springs. recordStage writes equalDOF lines for rigid pairs when active, and writes grid lines
''' carrying the spring ids when not active. Calling createInterface a second time appends duplicate
''' pairs and springs.
''' </summary>
Public Class ConnectionVolumeToVolume
    Public volTag1 As String
    Public volTag2 As String
    Dim connectionType As Integer
    Public Const connectionType_rigid = 0
    Public Const connectionType_spring = 2
    Dim springKx As Double
    Dim springKy As Double
    Dim springKz As Double
    Dim node1 As New List(Of FEnode3D)
    Dim node2 As New List(Of FEnode3D)
    Dim spring As New List(Of FEspring3DOFelastic3D)
    Sub New(ByRef voltag1 As String, ByRef volTag2 As String, ByRef connectionType As Integer)
        Me.volTag1 = voltag1
        Me.volTag2 = volTag2
        Me.connectionType = connectionType
    End Sub
    Sub New(ByRef voltag1 As String, ByRef volTag2 As String, ByRef kx As Double, ByRef ky As Double, ByRef kz As Double)
        Me.volTag1 = voltag1
        Me.volTag2 = volTag2
        ' Sets 2, the value of connectionType_spring, so this constructor always makes a spring
        ' connection.
        Me.connectionType = 2
        Me.springKx = kx
        Me.springKy = ky
        Me.springKz = kz
    End Sub
    Public Sub createInterface(ByRef vol1 As FEgenericExtrudedVolume3D, ByRef vol2 As FEgenericExtrudedVolume3D, ByRef eleid As Integer)
        For i = 0 To vol1.volumeNodes.Count - 1
            If vol2.pointInVolume(vol1.volumeNodes(i).x, vol1.volumeNodes(i).y, vol1.volumeNodes(i).z) Then
                For j = 0 To vol2.volumeNodes.Count - 1
                    ' A vol2 node matches only if it is within 1e-6 of the vol1 node on x, y and z
                    ' separately; an offset of 5e-7 on each axis passes, while 2e-6 on any one
                    ' axis fails.
                    If Math.Abs(vol2.volumeNodes(j).x - vol1.volumeNodes(i).x) <= 10 ^ -6 AndAlso Math.Abs(vol2.volumeNodes(j).y - vol1.volumeNodes(i).y) <= 10 ^ -6 AndAlso Math.Abs(vol2.volumeNodes(j).z - vol1.volumeNodes(i).z) <= 10 ^ -6 Then
                        node2.Add(vol2.volumeNodes(j))
                        node1.Add(vol1.volumeNodes(i))
                        ' Keeps only the first match, so each vol1 node is paired at most once.
                        Exit For
                    End If
                Next
            End If
        Next
        createELements(eleid)
    End Sub
    Public Sub createELements(ByRef eleid As Integer)
        If connectionType = connectionType_spring Then
            For i = 0 To node1.Count - 1
                ' Ids run from eleid+1 upward, and eleid is passed ByRef, so the caller sees the
                ' last id used: with eleid 10 and three pairs, the springs get 11, 12 and 13 and
                ' eleid ends at 13.
                spring.Add(New FEspring3DOFelastic3D(eleid + 1, node1(i), node2(i), springKx, springKy, springKz))
                eleid = eleid + 1
            Next
        End If
    End Sub
    Public Sub record(ByRef outputfile As IO.StreamWriter)
        If connectionType = connectionType_spring Then
            For i = 0 To spring.Count - 1
                spring(i).record(outputfile)
            Next
        End If
    End Sub
    Public Sub recordStage(ByRef outputfile As IO.StreamWriter, ByRef active As Boolean)
        If active Then
            For i = 0 To node1.Count - 1
                ' Spring pairs write nothing in this branch, because their elements are written by
                ' record.
                If connectionType = connectionType_rigid Then
                    outputfile.WriteLine("equalDOF" + " " + CStr(node1(i).id) + " " + CStr(node2(i).id))
                End If
            Next
        Else
            If connectionType = connectionType_spring Then
                For i = 0 To spring.Count - 1
                    outputfile.WriteLine("grid" + " " + CStr(spring(i).eleid))
                Next
            End If
        End If
    End Sub


End Class
