''' <summary>
''' The free (tendon) part of an anchor in the 3D FE model: one axial cable element from the node
''' of the item at its head (TagConnection) to the node of the item at its end (TagEnd: the grouted
''' body of a tieback, or a second waler), optionally prestressed at installation.
''' </summary>
Public Class FEanchor3D

    ''' <summary>
    ''' Identifies this anchor; TagConnection and TagEnd are looked up through the importer's
    ''' getComponent in ConstructInterfaces to find the two items whose nodes the cable joins.
    ''' </summary>
    Public Tag As String
    Public TagConnection As String
    Public TagEnd As String
    Public xs, ys, zs, xf, yf, zf As Double
    ''' <summary>
    ''' Holds one flag per stage. StageIsActive clamps the stage index into this array, so the last
    ''' entry also applies to every later stage.
    ''' </summary>
    Public isActive() As Boolean
    Public E As Double
    Public A As Double
    Public IsPrestressed As Boolean
    Public PrestressForce As Double
    Public N As Double                 'axial force of the current stage
    ''' <summary>
    ''' Stays Nothing until ConstructInterfaces finds both end nodes. Every later method checks for
    ''' Nothing and then does nothing or draws only the input geometry.
    ''' </summary>
    Public cable As FEcable3D
    Dim GraphicsBody As GraphicsObjectInt
    Dim BodyColor As Color = Color.Orange

    Public Sub New(ByRef Tag As String, ByRef TagConnection As String, ByRef TagEnd As String,
                   ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double,
                   ByRef x2 As Double, ByRef y2 As Double, ByRef z2 As Double, ByRef isActive() As Boolean)
        Me.Tag = Tag
        Me.TagConnection = TagConnection
        Me.TagEnd = TagEnd
        xs = x1 : ys = y1 : zs = z1
        xf = x2 : yf = y2 : zf = z2
        ' Cloning means later edits to the caller's array have no effect here. A Nothing array
        ' becomes a single True, which the clamp in StageIsActive turns into active in every
        ' stage.
        Me.isActive = If(isActive Is Nothing, New Boolean() {True}, DirectCast(isActive.Clone(), Boolean()))
    End Sub

    Public Sub modifyProperties(ByRef E As Double, ByRef A As Double)
        Me.E = E
        Me.A = A
        ' In a single-line If, both statements after Then are conditional. Before the cable
        ' exists, only the stored E and A change, and ConstructInterfaces uses them when it
        ' creates the cable.
        If cable IsNot Nothing Then cable.YoungsModulus = E : cable.CrossSectionArea = A
    End Sub

    Public Sub AddPrestressAtInstallation(ByRef PrestressForce As Double)
        ' Only stores the flag and force; recordStage writes them for each active stage.
        IsPrestressed = True
        Me.PrestressForce = PrestressForce
    End Sub

    Private Function StageIsActive(ByVal stg As Integer) As Boolean
        If isActive Is Nothing OrElse isActive.Length = 0 Then Return True
        ' Clamp example: with three flags, stage 5 reads index 2 and stage -1 reads index 0.
        Return isActive(Math.Min(Math.Max(stg, 0), isActive.GetUpperBound(0)))
    End Function

    ''' <summary>The cable's ends are nodes of the items it connects; it adds no point to the soil mesh.</summary>
    Friend Sub addMesh(ByRef mesh As Gmsh3D)
    End Sub

    ''' <summary>Creates the cable element between the node of the head item and the node of the end item.</summary>
    Friend Sub ConstructInterfaces(ByRef importer As FeModelImporter, ByRef EleId As Integer)
        Dim head = importer.getComponent(TagConnection)
        Dim tail = importer.getComponent(TagEnd)
        ' If either tag matches no component, no cable is created and the anchor is left out of
        ' the model.
        If head Is Nothing OrElse tail Is Nothing Then Exit Sub
        ' getNode returns Object, so TryCast gives Nothing for any result that is not an FEnode3D,
        ' and the same early exit follows.
        Dim nodei As FEnode3D = TryCast(head.getNode(xs, ys, zs), FEnode3D)
        Dim nodej As FEnode3D = TryCast(tail.getNode(xf, yf, zf), FEnode3D)
        If nodei Is Nothing OrElse nodej Is Nothing Then Exit Sub
        ' EleId is a counter shared with the other items and only advances when the cable is
        ' created. The cable takes the new value as its element id, which both Import overloads
        ' use to find its row.
        EleId += 1
        cable = New FEcable3D(EleId, nodei, nodej, A, E)
    End Sub

    Public Sub recordInterfaces(ByRef outputfile As System.IO.StreamWriter)
        If cable IsNot Nothing Then cable.record(outputfile)
    End Sub

    Public Sub recordStage(ByRef outputfile As System.IO.StreamWriter, ByRef stg As Integer, ByRef disablestruct As Boolean)
        If cable Is Nothing Then Exit Sub
        ' A disabled structure or an inactive stage writes the PROP_addBeam line. An active
        ' prestressed anchor writes the prestressing line with its force, and an active anchor
        ' without prestress writes nothing.
        If disablestruct OrElse Not StageIsActive(stg) Then
            outputfile.WriteLine("PROP_addBeam#" & cable.eleid)
        ElseIf IsPrestressed Then
            outputfile.WriteLine("PROP_addPrestressingCable#" & cable.eleid & "#" & PrestressForce)
        End If
    End Sub

    Private Sub CreateBody(ByVal x1 As Double, ByVal y1 As Double, ByVal z1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal z2 As Double)
        GraphicsBody = New GraphicsObjectInt
        GraphicsBody.createPolyLine({x1, x2}, {y1, y2}, {z1, z2}, BodyColor)
    End Sub

    Public Sub updateGraphics_Pre()
        CreateBody(xs, ys, zs, xf, yf, zf)
    End Sub
    Public Sub renderGraphics_Pre()
        If GraphicsBody IsNot Nothing Then GraphicsBody.drawWire()
    End Sub
    Public Sub updateGraphics_Mesh()
        CreateBody(xs, ys, zs, xf, yf, zf)
    End Sub
    Public Sub renderGraphics_Mesh()
        If GraphicsBody IsNot Nothing Then GraphicsBody.drawWire()
    End Sub

    ''' <summary>Draws the cable between its displaced end nodes.</summary>
    Public Sub updateGraphics_Post(ByRef beamResults As EulerBeamResults3D, ByRef resultIndex As Integer)
        If cable Is Nothing Then
            CreateBody(xs, ys, zs, xf, yf, zf)
        Else
            ' Each drawn end is the node coordinate plus its displacement, with no scale factor
            ' applied.
            CreateBody(cable.nodei.x + cable.nodei.ux, cable.nodei.y + cable.nodei.uy, cable.nodei.z + cable.nodei.uz,
                       cable.nodej.x + cable.nodej.ux, cable.nodej.y + cable.nodej.uy, cable.nodej.z + cable.nodej.uz)
        End If
    End Sub
    Public Sub renderGraphics_Post()
        If GraphicsBody IsNot Nothing Then GraphicsBody.drawWire()
    End Sub

    ''' <summary>Reads the cable's axial force of the stage from the beam results file.</summary>
    Public Sub Import(ByRef stg As Integer)
        If cable Is Nothing Then Exit Sub
        ' Stages are 0-based but file numbers are 1-based, so stage 0 reads the file ending in
        ' "Element 1.txt".
        Dim filename As String = UnitConversions.ColumnHeaderText & "Stress beams3D Element " & stg + 1 & ".txt"
        If Not IO.File.Exists(filename) Then Exit Sub
        Using sr As New IO.StreamReader(filename)
            ' Reads sequentially, because line k of the file belongs to element k. If the file
            ' ends early, the method exits with the previous forces unchanged.
            For lineNo As Integer = 1 To cable.eleid
                Dim line As String = sr.ReadLine()
                If line Is Nothing Then Exit Sub
                If lineNo = cable.eleid Then
                    Dim v() As String = line.Split(New String() {vbTab, " "}, StringSplitOptions.RemoveEmptyEntries)
                    ' Column 1 is negated and column 2 is taken as it is, the same sign rule the
                    ' array overload uses.
                    SetForces(-CDbl(v(1)), CDbl(v(2)))
                End If
            Next
        End Using
    End Sub

    Public Sub Import(ByRef stresses(,) As Double, ByRef stg As Integer)
        If cable Is Nothing Then Exit Sub
        ' Rows are 0-based and element ids 1-based, hence eleid - 1. For example, element 12 reads
        ' row 11.
        SetForces(-stresses(cable.eleid - 1, 1), stresses(cable.eleid - 1, 2))
    End Sub

    Private Sub SetForces(ByVal Ni As Double, ByVal Nj As Double)
        cable.ElementForces(0) = Ni
        cable.ElementForces(1) = Nj
        ' N takes the larger end magnitude and the sign of the sum. Example: Ni = -50 and Nj = 48
        ' give 50 with sum -2, so N = -50. A zero sum gives a positive N.
        N = Math.Max(Math.Abs(Ni), Math.Abs(Nj)) * If(Ni + Nj < 0, -1, 1)
    End Sub

    Public Sub adjustMinMax(beamResults As EulerBeamResults3D)
        If cable Is Nothing Then Exit Sub
        beamResults.updateDuMinMax(cable.nodei.ux, cable.nodei.uy, cable.nodei.uz, cable.nodei.rx, cable.nodei.ry, cable.nodei.rz)
        beamResults.updateDuMinMax(cable.nodej.ux, cable.nodej.uy, cable.nodej.uz, cable.nodej.rx, cable.nodej.ry, cable.nodej.rz)
        Dim zero() As Double = {0, 0}
        ' The cable's two end forces fill the first set, and the other five sets are two-entry
        ' zero arrays.
        beamResults.updatestressMinMax(cable.ElementForces, zero, zero, zero, zero, zero)
    End Sub

End Class
