''' <summary>
''' Describes one mesh size field that keeps elements small near some edges or a point and lets them
''' grow farther away, and writes it as Gmsh script lines to a writer passed in. The edge-list
''' constructor feeds recordField, while the coordinate constructor feeds recordFieldOpenCascade.
''' Each id claims field number 3*(id-1)+1 for a Distance field and 3*(id-1)+2 for the Threshold
''' field that reads it, so distinct positive ids get distinct numbers.
''' </summary>
Public Class MeshFieldedge

    ' the definition of mesh size field 
    ' edges: the mesh sizes will vary from near to far 
    Dim Lnear, Lfar, meshnear, meshfar As Double
    Private id As Integer
    Private edgelist As New List(Of Integer)
    Dim xi, yi, zi, xf, yf, zf As Double

    ''' <summary>
    ''' The list is kept by reference, so later changes the caller makes to it show up in
    ''' recordField's output.
    ''' </summary>
    Public Sub New(ByVal id As Integer, ByRef edgelist As List(Of Integer), ByVal meshnear As Double, ByVal meshfar As Double, ByVal Lnear As Double, ByVal Lfar As Double)
        Me.meshnear = meshnear
        Me.meshfar = meshfar
        Me.Lnear = Lnear
        Me.Lfar = Lfar
        Me.id = id
        Me.edgelist = edgelist
    End Sub

    Public Sub New(ByVal id As Integer, ByRef xi As Double, ByRef yi As Double, ByRef zi As Double, ByRef xf As Double, ByRef yf As Double, ByRef zf As Double, ByVal meshnear As Double, ByVal meshfar As Double, ByVal Lnear As Double, ByVal Lfar As Double)
        Me.meshnear = meshnear
        Me.meshfar = meshfar
        Me.Lnear = Lnear
        Me.Lfar = Lfar
        Me.id = id
        Me.xi = xi : Me.yi = yi : Me.zi = zi
        Me.xf = xf : Me.yf = yf : Me.zf = zf
    End Sub

    ''' <summary>
    ''' recordField needs at least one edge, because edgelist(0) fails on an empty list. Edges
    ''' {3,7,9} are joined as "3,7,9".
    ''' </summary>
    Public Sub recordField(ByVal outputfile)
        Dim str As String = edgelist(0)
        For i = 1 To edgelist.Count - 1
            str = str & "," & edgelist(i)
        Next

        outputfile.WriteLine("Field[" & 3 * (id - 1) + 1 & "] = Distance;")
        outputfile.WriteLine("Field[" & 3 * (id - 1) + 1 & "].EdgesList = {" & str & "};")

        ' Gmsh uses size LcMin within DistMin of the edges, LcMax beyond DistMax, and blends
        ' between them in the range from DistMin to DistMax.
        outputfile.WriteLine("Field[" & 3 * (id - 1) + 2 & "] = Threshold;")
        outputfile.WriteLine("Field[" & 3 * (id - 1) + 2 & "].IField = " & 3 * (id - 1) + 1 & ";")
        outputfile.WriteLine("Field[" & 3 * (id - 1) + 2 & "].LcMin = " & meshnear & ";")
        outputfile.WriteLine("Field[" & 3 * (id - 1) + 2 & "].LcMax = " & meshfar & ";")
        outputfile.WriteLine("Field[" & 3 * (id - 1) + 2 & "].DistMin = " & Lnear & ";")
        outputfile.WriteLine("Field[" & 3 * (id - 1) + 2 & "].DistMax = " & Lfar & ";")

    End Sub

    Public Sub recordFieldOpenCascade(ByVal outputfile)


        ' The point takes the same number as id, so the Distance field can refer to it by id in
        ' PointsList.
        outputfile.WriteLine("Point(" & id & ") = {" & xi & "," & yi & "," & zi & "};")
        outputfile.WriteLine("Field[" & 3 * (id - 1) + 1 & "] = Distance;")
        outputfile.WriteLine("Field[" & 3 * (id - 1) + 1 & "].PointsList = {" & id & "};")

        outputfile.WriteLine("Field[" & 3 * (id - 1) + 2 & "] = Threshold;")
        outputfile.WriteLine("Field[" & 3 * (id - 1) + 2 & "].IField = " & 3 * (id - 1) + 1 & ";")
        outputfile.WriteLine("Field[" & 3 * (id - 1) + 2 & "].LcMin = " & meshnear & ";")
        outputfile.WriteLine("Field[" & 3 * (id - 1) + 2 & "].LcMax = " & meshfar & ";")
        outputfile.WriteLine("Field[" & 3 * (id - 1) + 2 & "].DistMin = " & Lnear & ";")
        outputfile.WriteLine("Field[" & 3 * (id - 1) + 2 & "].DistMax = " & Lfar & ";")
    End Sub

End Class
