''' <summary>
''' Writes mesh-size field commands to an output writer, as lines of script text. Each
''' MeshFieldedge3D emits a pair of fields, an Attractor and a Threshold that reads from it, so mesh
''' size grows from meshnear at distance Lnear to meshfar at distance Lfar. MeshFieldFval writes a
''' field built from a slope over a given distance. MeshLineloop3D only collects segments in the
''' order they are added.
''' </summary>
Public Class MeshFieldedge3D
    Private Lnear As Double
    Private Lfar As Double
    Private meshnear As Double
    Private meshfar As Double
    Private id As Integer
    Private edgelist As New List(Of Integer)
    Private xi As Double
    Private yi As Double
    Private zi As Double
    Private xf As Double
    Private yf As Double
    Private zf As Double


    ''' <summary>
    ''' The list reference itself is stored, so later changes the caller makes to the list appear in
    ''' the EdgesList that recordField writes.
    ''' </summary>
    Sub New(id As Integer, ByRef edgelist As List(Of Integer), meshnear As Double, meshfar As Double, Lnear As Double, Lfar As Double)
        Me.meshnear = meshnear
        Me.meshfar = meshfar
        Me.Lnear = Lnear
        Me.Lfar = Lfar
        Me.id = id
        Me.edgelist = edgelist

    End Sub
    ''' <summary>
    ''' The edgelist stays an empty new list with this constructor, so its objects fit
    ''' recordFieldOpenCascade, which takes the edge number from id.
    ''' </summary>
    Sub New(id As Integer, ByRef xi As Double, ByRef yi As Double, ByRef zi As Double,
            ByRef xf As Double, ByRef yf As Double, ByRef zf As Double, meshnear As Double, meshfar As Double, Lnear As Double, Lfar As Double)
        Me.meshnear = meshnear
        Me.meshfar = meshfar
        Me.Lnear = Lnear
        Me.Lfar = Lfar
        Me.id = id
        Me.xi = xi
        Me.yi = yi
        Me.zi = zi
        Me.xf = xf
        Me.yf = yf
        Me.zf = zf

    End Sub
    ''' <summary>
    ''' Needs at least one edge, since edgelist(0) is read first. Field numbers pair up per id: id 3
    ''' gives Attractor 5 and Threshold 6, so distinct positive ids never share a field number.
    ''' </summary>
    Sub recordField(ByVal outputfile)
        Dim edgptstr As String = edgelist(0)
        For pp = 1 To edgelist.Count - 1

            edgptstr = edgptstr & "," & edgelist(pp)
        Next
        outputfile.WriteLine("Field[" & 2 * (id - 1) + 1 & "] = Attractor;")
        outputfile.WriteLine("Field[" & 2 * (id - 1) + 1 & "].NNodesByEdge = 500;")
        outputfile.WriteLine("Field[" & 2 * (id - 1) + 1 & "].EdgesList = {" & edgptstr & "};")
        outputfile.WriteLine("Field[" & 2 * (id - 1) + 2 & "] = Threshold;")
        outputfile.WriteLine("Field[" & 2 * (id - 1) + 2 & "].IField = " & 2 * (id - 1) + 1 & ";")
        outputfile.WriteLine("Field[" & 2 * (id - 1) + 2 & "].LcMin = " & meshnear & ";")
        outputfile.WriteLine("Field[" & 2 * (id - 1) + 2 & "].LcMax = " & meshfar & ";")
        outputfile.WriteLine("Field[" & 2 * (id - 1) + 2 & "].DistMin = " & Lnear & ";")
        outputfile.WriteLine("Field[" & 2 * (id - 1) + 2 & "].DistMax = " & Lfar & ";")
    End Sub
    ''' <summary>
    ''' Math.Min and Math.Max order the corners regardless of endpoint direction: xi 2 and xf -1
    ''' give an x range of -1 to 2.
    ''' </summary>
    Sub recordFieldOpenCascade(ByVal outputfile)
        outputfile.WriteLine("#Element look like Edge_10 = newl; Box(" & id & ") = " & Math.Min(xi, xf) & "," & Math.Min(yi, yf) & "," & Math.Min(zi, zf) & "," & Math.Max(xi, xf) & "," & Math.Max(yi, yf) & "," & Math.Max(zi, zf) & ";")
        outputfile.WriteLine("Field[" & 2 * (id - 1) + 1 & "] = Attractor;")
        outputfile.WriteLine("Field[" & 2 * (id - 1) + 1 & "].NNodesByEdge = 500;")
        outputfile.WriteLine("Field[" & 2 * (id - 1) + 1 & "].EdgesList = {" & id & "};")
        outputfile.WriteLine("Field[" & 2 * (id - 1) + 2 & "] = Threshold;")
        outputfile.WriteLine("Field[" & 2 * (id - 1) + 2 & "].IField = " & 2 * (id - 1) + 1 & ";")
        outputfile.WriteLine("Field[" & 2 * (id - 1) + 2 & "].LcMin = " & meshnear & ";")
        outputfile.WriteLine("Field[" & 2 * (id - 1) + 2 & "].LcMax = " & meshfar & ";")
        outputfile.WriteLine("Field[" & 2 * (id - 1) + 2 & "].DistMin = " & Lnear & ";")
        outputfile.WriteLine("Field[" & 2 * (id - 1) + 2 & "].DistMax = " & Lfar & ";")
    End Sub


End Class

''' <summary>
''' Keeps one origin point plus near and far lengths, and turns them into a single field line.
''' </summary>
Public Class MeshFieldFval
    Private id As Integer
    Private xo As Double
    Private yo As Double
    Private zo As Double
    Private nearLength As Double
    Private farLength As Double
    Private VLNear As Double = 0.005

    Private Based As Double
    Private Slope As Double = 0.005

    Sub New(id As Integer, xo As Double, yo As Double, zo As Double, lnear As Double, lfar As Double, distance As Double)
        Me.id = id
        Me.xo = xo
        Me.yo = yo
        Me.zo = zo
        Me.nearLength = lnear
        Me.farLength = lfar


        ' Example: lnear 0.1, lfar 1 and distance 9 give a slope of 0.1. A zero distance gives an
        ' infinite or NaN Double rather than an exception.
        Slope = (lfar - lnear) / distance

    End Sub
    ''' <summary>
    ''' The caller supplies the field number i, so this method does no index arithmetic of its own.
    ''' </summary>
    Sub recordField(ByVal i, ByVal outputfile)

        outputfile.WriteLine("Attractor Field" & i & ";")
        ' ChrW(34) writes a double quote, so the slope, the P-prefixed coordinates and the lengths
        ' end up inside one quoted string.
        outputfile.WriteLine("Field" & i & "=newv;View[3]=" & ChrW(34) & Slope & ";P" & xo & ";P" & yo & ";P" & zo & ";1;" & VLNear & ";" & nearLength & ChrW(34) & ";")

    End Sub

End Class

Public Class MeshLineloop3D
    Public id As Integer
    Public lines As New List(Of MeshSegment3D)
    Sub New(id)
        Me.id = id
    End Sub
    ''' <summary>
    ''' Segments are appended in call order, and that order is the order the loop's lines are kept.
    ''' </summary>
    Sub addSegment(ByRef segment As MeshSegment3D)
        lines.Add(segment)
    End Sub

End Class
