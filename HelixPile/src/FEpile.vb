Imports DeepEx
Partial Public Class FEpile3D
    Public tag As String
    Public isActive As Boolean()
    Public pileSegments As New List(Of FEgenericBeam3D)
    Sub New(ByRef tag As String, ByRef isActive As Boolean(), ByRef segments As List(Of FEgenericBeam3D))
        Me.tag = tag
        Me.isActive = isActive
        pileSegments = segments
    End Sub
    Sub ConnectSegment()
        For i = 0 To pileSegments.Count - 2
            pileSegments(i).addBeamToBeamConnectionSprings(pileSegments(i + 1).tag, 1000000000, 1000000000, 1000000000, 1000000000, 1000000000, 1000000000)
        Next
    End Sub
    Sub addbeamtospringConnection(ByRef xc As Double, ByRef yc As Double, ByRef zc As Double, ByRef isactive As Boolean(), ByRef uniaxialmats As Integer())
        For i = 0 To pileSegments.Count - 1
            If pileSegments(i).Line.isInLineSegment(xc, yc, zc) Then
                pileSegments(i).addBeamToFixedSpringConnection(xc, yc, zc, isactive, uniaxialmats)
                Return
            End If
        Next
    End Sub
    Sub addImposedDisp(ByRef pointimp As FEpointImposedDisp3D)
        For i = 0 To pileSegments.Count - 1
            If pileSegments(i).Line.isInLineSegment(pointimp.x, pointimp.y, pointimp.z) Then
                pileSegments(i).AddPointImposedDisp(pointimp)
                Return
            End If
        Next
    End Sub
    Sub addpointload(ByRef pointload As FEpointload3D)
        For i = 0 To pileSegments.Count - 1
            If pileSegments(i).Line.isInLineSegment(pointload.x, pointload.y, pointload.z) Then
                pileSegments(i).AddPointLoad(pointload)
                Return
            End If
        Next
    End Sub
    Function hasTag(ByRef tag As String) As Boolean
        If Me.tag = tag Then Return True
        For i = 0 To pileSegments.Count - 1
            If pileSegments(i).tag = tag Then Return True
        Next
        Return False
    End Function
    Function getComponent(ByRef tag As String)
        If tag = Me.tag Then Return Me
        For i = 0 To pileSegments.Count - 1
            If pileSegments(i).tag = tag Then Return pileSegments(i)
        Next
        MsgBox("No such components in this pile: " + tag)
        Return 0
    End Function
    Friend Sub addMesh(ByRef gmesher As Gmsh3D)
        For i = 0 To pileSegments.Count - 1
            pileSegments(i).addMesh(gmesher)
        Next
    End Sub
    Friend Sub ConstructModel(ByRef gmesher As Gmsh3D,
                                  ByRef nodelist As List(Of FEnode3D),
                                   ByRef nodecount As Integer,
                                    ByRef shellnodecount As Integer,
                                     ByRef pilepointloadpriority As Double)
        For i = 0 To pileSegments.Count - 1
            pileSegments(i).ConstructModel(gmesher, nodelist, nodecount, shellnodecount, pilepointloadpriority)
        Next
    End Sub
    Friend Sub ConstructInterfaces(ByRef model As FeModelImporter, ByRef interfacecounts As Integer)
        For i = 0 To pileSegments.Count - 1
            pileSegments(i).ConstructInterfaces(model, interfacecounts)
        Next
    End Sub
    Friend Sub locateSoilInterface(ByRef model As FeModelImporter)
        For i = 0 To pileSegments.Count - 1
            pileSegments(i).locateSoilInterface(model)
        Next
    End Sub
    Friend Sub contructnodes_Edgepoints_additionalConnectionPoints(ByRef model As FeModelImporter)
        For i = 0 To pileSegments.Count - 1
            pileSegments(i).contructnodes_Edgepoints_additionalConnectionPoints(model)
        Next
    End Sub

    Public Sub updateGraphics_Pre()
        For i = 0 To pileSegments.Count - 1
            pileSegments(i).updateGraphics_Pre()
        Next
    End Sub
    Public Sub renderGraphics_Pre()
        For i = 0 To pileSegments.Count - 1
            pileSegments(i).renderGraphics_Pre()
        Next
    End Sub
    Public Sub updateGraphics_Mesh()
        For i = 0 To pileSegments.Count - 1
            pileSegments(i).updateGraphics_Mesh(
                )
        Next
    End Sub
    Public Sub renderGraphics_Mesh()
        For i = 0 To pileSegments.Count - 1
            pileSegments(i).renderGraphics_Mesh()
        Next
    End Sub
    Public Sub updateGraphics_Post(ByRef beamResults As EulerBeamResults3D, ByRef resultIndex As Integer, ByRef showdeform As Boolean, ByRef deformscale As Double)
        For i = 0 To pileSegments.Count - 1
            pileSegments(i).updateGraphics_Post(beamResults, resultIndex, showdeform, deformscale)
        Next
    End Sub
    Public Sub renderGraphics_Post()
        For i = 0 To pileSegments.Count - 1
            pileSegments(i).renderGraphics_Post()
        Next
    End Sub

    Public Sub record(ByRef outputfile As System.IO.StreamWriter)
        For i = 0 To pileSegments.Count - 1
            pileSegments(i).record(outputfile)
        Next
    End Sub
    Public Sub recordInterfaces(ByRef outputfile As System.IO.StreamWriter)
        For i = 0 To pileSegments.Count - 1
            pileSegments(i).recordInterfaces(outputfile)
        Next
    End Sub
    Public Sub recordStage(ByRef outputfile As System.IO.StreamWriter, ByRef stg As Integer, ByRef disablestruct As Boolean)
        For i = 0 To pileSegments.Count - 1
            pileSegments(i).recordStage(outputfile, stg, disablestruct)
        Next
    End Sub
    Public Sub Import(ByRef stg As Integer)
        For i = 0 To pileSegments.Count - 1
            pileSegments(i).Import(stg)
        Next
    End Sub
    Public Sub Import(ByRef stresses As Double(,), ByRef stg As Integer)
        For i = 0 To pileSegments.Count - 1
            pileSegments(i).Import(stresses, stg)
        Next
    End Sub
    Public Sub adjustMinMax(ByRef beamResults As EulerBeamResults3D)
        For i = 0 To pileSegments.Count - 1
            pileSegments(i).adjustMinMax(beamResults)
        Next
    End Sub

End Class
Partial Public Class FEpilegroup3D
    ' Element sizes (m) along a pile for the refinement options; a segment is refined only where
    ' its size is below the soil mesh size, so none never refines.
    Private NotInheritable Class EMeshRefinement
        Public Const none As Double = Double.MaxValue
        Public Const coarser As Double = 1.0
        Public Const course As Double = 0.5
        Public Const fine As Double = 0.25
        Public Const finer As Double = 0.1
    End Class
    Friend Segments As New List(Of FEgenericBeam3D)
    Public slab As FEfoundationslab3D
    Public pilesarefixed As Boolean
    Public Sub New(ByVal pilesarefixed As Boolean)
        Me.pilesarefixed = pilesarefixed
    End Sub
    Friend Sub editMeshRefinement(ByRef refineoption As Integer, ByVal isgeneral As Boolean, ByVal generalrefinement As Double)
        For i = 0 To Segments.Count - 1
            If isgeneral Then
                Segments(i).addMeshRefinement(generalrefinement)
            Else

                Select Case refineoption
                    Case 0 'None
                        Segments(i).addMeshRefinement(EMeshRefinement.none)
                    Case 1 'Coarse
                        Segments(i).addMeshRefinement(EMeshRefinement.coarser)
                    Case 2 'Medium
                        Segments(i).addMeshRefinement(EMeshRefinement.course)
                    Case 3 'Fine
                        Segments(i).addMeshRefinement(EMeshRefinement.fine)
                    Case 4 'Very fine
                        Segments(i).addMeshRefinement(EMeshRefinement.finer)
                End Select
            End If
        Next

    End Sub
End Class

' The pile and the pile group as the 3D soil model of a design section builds them (systematicFEMmodel3D):
' the pile is a line of beam elements along its axis, cut at its helix plates, meshed into the soil volume,
' its nodes tied to the coincident soil nodes; the OpenSees script is written with PrintLine to file
' number 1, which the model has opened, as the pile group's slab writes its own part.
Partial Public Class FEpile3D
    Friend Mypile As MOD_Helical.Helical_Pile
    Public headfix As Boolean
    Public Plates As New List(Of FEhelixPlate3D)
    Public interfaceSoilnodes As New List(Of Integer)
    Dim deformedGraphics As GraphicsObjectInt

    ''' <summary>
    ''' The pile from its head (x, y, z), its inclination from the vertical and its plan angle (degrees)
    ''' and its sections (the length is the sum of their lengths, or the pile's own length).
    ''' </summary>
    Friend Sub New(ByRef pile As MOD_PileClass.Pile, ByVal x As Double, ByVal y As Double, ByVal z As Double, ByVal angle As Double, ByVal anglePlan As Double, ByVal li As List(Of Lsection), ByVal headfix As Boolean)
        Me.Mypile = pile.MyPile
        Me.headfix = headfix
        Me.tag = "FEpile3D " & pile.MyPile.Name
        If pile.MyPile.IsActive IsNot Nothing Then
            Me.isActive = pile.MyPile.IsActive
        Else
            Me.isActive = {True}
        End If
        Dim L As Double = 0
        If li IsNot Nothing Then
            For Each s In li
                L += s.dL
            Next
        End If
        If L = 0 Then L = pile.MyPile.GetLength()
        Dim a As Double = angle * Math.PI / 180
        Dim ap As Double = anglePlan * Math.PI / 180
        Dim ux As Double = Math.Sin(a) * Math.Cos(ap)
        Dim uy As Double = Math.Sin(a) * Math.Sin(ap)
        Dim uz As Double = -Math.Cos(a)
        ' cut points: the helix plates along the axis (their distance from the head in the pile's own
        ' section coordinates X, Z, where GeneratePlatePositioned places them), then the tip
        Dim cuts As New List(Of Double)
        If Mypile.IsHelical AndAlso Mypile.MyPlates IsNot Nothing Then
            For Each p In Mypile.MyPlates
                If p.IsVirtualPlate Then Continue For
                Dim lp As Double = Math.Sqrt((p.X - Mypile.X) ^ 2 + (p.Z - Mypile.Z) ^ 2)
                If lp > 0 AndAlso lp < L Then
                    cuts.Add(lp)
                    Plates.Add(New FEhelixPlate3D(x + ux * lp, y + uy * lp, z + uz * lp, p.D))
                End If
            Next
        End If
        cuts.Sort()
        cuts.Add(L)
        Dim D As Double = pile.MyPile.GetDiameterBasic(0, MOD_3D_Project.Project3D.GeneralInfo)
        Dim l0 As Double = 0
        For k As Integer = 0 To cuts.Count - 1
            If cuts(k) - l0 <= 0 Then Continue For
            Dim seg As New FEgenericBeam3D(tag & " segment" & k, FEgenericBeam3D.MeshType_lineSeg,
                                           x + ux * l0, y + uy * l0, z + uz * l0, x + ux * cuts(k), y + uy * cuts(k), z + uz * cuts(k),
                                           Me.isActive, New Gr3D_Circle(D, 0, Color.IndianRed), False)
            ' elastic section from the pile's axial and bending stiffness (E taken as 1)
            seg.ModifyProperties(1.0, 1.0, Mypile.EA, Mypile.EI, Mypile.EI, Mypile.EI, 0, 0)
            pileSegments.Add(seg)
            l0 = cuts(k)
        Next
        If pile.MyLoads IsNot Nothing AndAlso pile.MyLoads.AxialPrimary IsNot Nothing AndAlso pileSegments.Count > 0 Then addHeadLoads(pile)
    End Sub

    ''' <summary>
    ''' The pile's nodes from head to tip (each segment's nodes, the joints twice).
    ''' </summary>
    Public ReadOnly Property pilenodes As List(Of FEnode3D)
        Get
            Dim n As New List(Of FEnode3D)
            For Each s In pileSegments
                n.AddRange(s.beamNodes)
            Next
            Return n
        End Get
    End Property
    Public ReadOnly Property pileElements As List(Of FEbeamEuler3D)
        Get
            Dim e As New List(Of FEbeamEuler3D)
            For Each s In pileSegments
                e.AddRange(s.beamElements)
            Next
            Return e
        End Get
    End Property

    ''' <summary>
    ''' Nodes and elements numbered on from NodeId and EleId; the soil nodes are only matched, as the
    ''' slab matches them: each pile node is tied to the soil node at the same point.
    ''' </summary>
    Friend Sub ConstructModel(ByRef gmesher As Gmsh3D, ByRef soilnodes As List(Of FEnode3D), ByRef NodeId As Integer, ByRef EleId As Integer, ByRef geotol As Double, ByRef DS As SummaryTableBuilder.DesignSection)
        Dim ownnodes As New List(Of FEnode3D)
        ConstructModel(gmesher, ownnodes, NodeId, EleId, geotol)
        interfaceSoilnodes.Clear()
        Dim nodes As List(Of FEnode3D) = pilenodes
        For i = 0 To nodes.Count - 1
            interfaceSoilnodes.Add(findSoilNode(soilnodes, nodes(i).x, nodes(i).y, nodes(i).z))
        Next
        ' each helix plate: its own nodes at the soil nodes of its disc (the axis node aside), tied
        ' rigidly to the pile node at the plate
        For Each p In Plates
            p.helixnodes.Clear()
            p.soilnodes.Clear()
            p.pilenodeid = -1
            For Each n In nodes
                If Math.Abs(n.x - p.x) <= geotol And Math.Abs(n.y - p.y) <= geotol And Math.Abs(n.z - p.z) <= geotol Then
                    p.pilenodeid = n.id
                    Exit For
                End If
            Next
            For Each s In soilnodes
                Dim r As Double = Math.Sqrt((s.x - p.x) ^ 2 + (s.y - p.y) ^ 2)
                If Math.Abs(s.z - p.z) <= geotol And r > geotol And r <= p.D / 2 Then
                    p.helixnodes.Add(New FEnode3D(NodeId + 1, s.x, s.y, s.z, 6))
                    p.soilnodes.Add(s.id)
                    NodeId += 1
                End If
            Next
        Next
    End Sub
    Private Shared Function findSoilNode(ByRef soilnodes As List(Of FEnode3D), ByVal x As Double, ByVal y As Double, ByVal z As Double) As Integer
        For j = 0 To soilnodes.Count - 1
            If Math.Round(x, 4) = Math.Round(soilnodes(j).x, 4) AndAlso Math.Round(y, 4) = Math.Round(soilnodes(j).y, 4) AndAlso Math.Round(z, 4) = Math.Round(soilnodes(j).z, 4) Then
                Return soilnodes(j).id
            End If
        Next
        Return -1
    End Function

    Public Sub recordNodesOpensees()
        For Each n In pilenodes
            n.recordOpensees()
        Next
        For Each p In Plates
            For Each n In p.helixnodes
                n.recordOpensees()
            Next
        Next
    End Sub
    ''' <summary>
    ''' The beam elements (one geometric transformation a pile, its tag transfTag, which moves on by one),
    ''' the joints of the segments, the ties to the soil, the helix plates and, for a fixed head, the head's
    ''' rotations. nodeCi is the model's node count (no node is added here).
    ''' </summary>
    Public Sub recordElementsOpensees(ByRef nodeCi As Integer, ByRef transfTag As Integer)
        If pileSegments.Count = 0 Then Exit Sub
        Dim s0 As FEgenericBeam3D = pileSegments(0)
        Dim L As Double = Math.Sqrt((s0.xf - s0.xs) ^ 2 + (s0.yf - s0.ys) ^ 2 + (s0.zf - s0.zs) ^ 2)
        ' the local x-z plane holds the global x axis, or z for a pile lying along x
        Dim vecxz As String = "1 0 0"
        If L > 0 AndAlso Math.Abs(s0.xf - s0.xs) / L > 0.99 Then vecxz = "0 0 1"
        PrintLine(1, "geomTransf Linear " & transfTag & " " & vecxz)
        For Each s In pileSegments
            For Each e In s.beamElements
                PrintLine(1, "element elasticBeamColumn " & e.eleid & " " & e.nodei.id & " " & e.nodej.id & " " & e.A & " " & e.E & " " & e.G & " " & e.J & " " & e.Iy & " " & e.Iz & " " & transfTag)
            Next
        Next
        transfTag += 1
        For k = 0 To pileSegments.Count - 2
            If pileSegments(k).beamNodes.Count > 0 And pileSegments(k + 1).beamNodes.Count > 0 Then
                PrintLine(1, "equalDOF " & pileSegments(k).beamNodes.Last.id & " " & pileSegments(k + 1).beamNodes(0).id & " 1 2 3 4 5 6")
            End If
        Next
        Dim nodes As List(Of FEnode3D) = pilenodes
        For i = 0 To nodes.Count - 1
            If i < interfaceSoilnodes.Count AndAlso interfaceSoilnodes(i) > -1 Then
                PrintLine(1, "equalDOF " & nodes(i).id & " " & interfaceSoilnodes(i) & " 1 2 3")
            End If
        Next
        For Each p In Plates
            If p.pilenodeid < 0 Then Continue For
            For h = 0 To p.helixnodes.Count - 1
                PrintLine(1, "rigidLink beam " & p.pilenodeid & " " & p.helixnodes(h).id)
                PrintLine(1, "equalDOF " & p.helixnodes(h).id & " " & p.soilnodes(h) & " 1 2 3")
            Next
        Next
        If headfix AndAlso nodes.Count > 0 Then
            PrintLine(1, "fix " & nodes(0).id & " 0 0 0 1 1 1")
        End If
    End Sub

    ''' <summary>
    ''' The head loads of the stage, as the pile's loads give them (FeModelImporter.addPileLoads), unless
    ''' skipLoads (a pile under a cap, whose loads the slab carries).
    ''' </summary>
    Public Sub recordLoadsOPENSEES(ByRef stg As Integer, ByVal skipLoads As Boolean)
        If skipLoads Then Exit Sub
        For Each s In pileSegments
            For Each p In s.Pointloads
                If p.LoadNode Is Nothing Then Continue For
                Dim k As Integer = Math.Min(stg, p.Px.GetUpperBound(0))
                If p.isActive IsNot Nothing AndAlso Not p.isActive(Math.Min(stg, p.isActive.GetUpperBound(0))) Then Continue For
                PrintLine(1, "load " & p.LoadNode.id & " " & p.Px(k) & " " & p.Py(k) & " " & p.Pz(k) & " " & p.Mx(k) & " " & p.My(k) & " " & p.Mz(k))
            Next
        Next
    End Sub
    ''' <summary>
    ''' The head load of a pile standing alone: its shears, axial force and moments for every stage.
    ''' </summary>
    Friend Sub addHeadLoads(ByRef pile As MOD_PileClass.Pile)
        Dim n As Integer = pile.MyLoads.AxialPrimary.GetUpperBound(0)
        Dim loadX(n), loadY(n), loadZ(n), momentX(n), momentY(n), momentZ(n) As Double
        For stage = 0 To n
            Dim shearX As Double = pile.MyLoads.HorizontalXPrimary(stage)
            If Math.Abs(pile.MyLoads.HorizontalXSecondary(stage)) > shearX Then shearX = pile.MyLoads.HorizontalXSecondary(stage)
            Dim shearY As Double = pile.MyLoads.HorizontalYPrimary(stage)
            If Math.Abs(pile.MyLoads.HorizontalYSecondary(stage)) > shearY Then shearY = pile.MyLoads.HorizontalYSecondary(stage)
            loadX(stage) = shearX
            loadY(stage) = shearY
            loadZ(stage) = -pile.MyLoads.AxialPrimary(stage)
            momentX(stage) = -pile.MyLoads.MomentResults(stage)
            momentY(stage) = -pile.MyLoads.ExtraResultsH(stage)
        Next
        addpointload(New FEpointload3D(pileSegments(0).xs, pileSegments(0).ys, pileSegments(0).zs, loadX, loadY, loadZ, momentX, momentY, momentZ, isActive))
    End Sub

    Private Function resultName(ByVal kind As String, ByVal pileId As Integer, ByVal pilegroupId As Integer, ByVal stgId As String) As String
        Return kind & "PileFEM" & pilegroupId & "_" & pileId & "stg" & stgId & ".txt"
    End Function
    ''' <summary>
    ''' The Tcl lines that write the pile's node displacements and element end forces, one line a node or
    ''' element in the order of pilenodes and pileElements (importResultsOPENSEES reads them back so).
    ''' </summary>
    Public Sub recordResultsOPENSEES(ByVal pileId As Integer, ByVal pilegroupId As Integer, ByRef tclsaveDir As String, ByRef stgId As String)
        Dim nodes As List(Of FEnode3D) = pilenodes
        Dim elements As List(Of FEbeamEuler3D) = pileElements
        If nodes.Count = 0 Then Exit Sub
        Dim ids As String = ""
        For Each n In nodes
            ids &= " " & n.id
        Next
        PrintLine(1, "set Disp  [ open " & """" & tclsaveDir.Replace("\", "/") & resultName("disp", pileId, pilegroupId, stgId) & """" & " w+]")
        PrintLine(1, "foreach i {" & ids & " } {")
        PrintLine(1, "puts $Disp [nodeDisp $i]")
        PrintLine(1, "}")
        PrintLine(1, "close $Disp")
        ids = ""
        For Each e In elements
            ids &= " " & e.eleid
        Next
        PrintLine(1, "set stress  [ open " & """" & tclsaveDir.Replace("\", "/") & resultName("stress", pileId, pilegroupId, stgId) & """" & " w+]")
        PrintLine(1, "foreach i {" & ids & " } {")
        PrintLine(1, "puts $stress ""$i [eleResponse $i localForce]""")
        PrintLine(1, "}")
        PrintLine(1, "close $stress")
    End Sub
    Public Sub importResultsOPENSEES(ByVal pileId As Integer, ByVal pilegroupId As Integer, ByRef tclsaveDir As String, ByRef stgId As String)
        Dim nodes As List(Of FEnode3D) = pilenodes
        Dim elements As List(Of FEbeamEuler3D) = pileElements
        If nodes.Count = 0 Then Exit Sub
        Dim fname As String = tclsaveDir & resultName("disp", pileId, pilegroupId, stgId)
        ModMain.WaitFileToOpen(fname, 0.1, 1.5)
        ModMain.WaitIfFileExists(fname, 0.1, 1.5)
        Dim conv As Double = MOD_3D_Project.GeneralInfo.ConvLD
        Using reader As New System.IO.StreamReader(fname)
            Dim i As Integer = 0
            While Not reader.EndOfStream And i < nodes.Count
                Dim v() As String = reader.ReadLine().Split(New String() {" ", vbTab}, StringSplitOptions.RemoveEmptyEntries)
                If v.Length >= 6 Then
                    nodes(i).ux = CDbl(v(0)) * conv : nodes(i).uy = CDbl(v(1)) * conv : nodes(i).uz = CDbl(v(2)) * conv
                    nodes(i).rx = CDbl(v(3)) : nodes(i).ry = CDbl(v(4)) : nodes(i).rz = CDbl(v(5))
                End If
                i += 1
            End While
        End Using
        If elements.Count = 0 Then Exit Sub
        Dim maxid As Integer = 0
        For Each e In elements
            maxid = Math.Max(maxid, e.eleid)
        Next
        ' rows by element id, column 0 the id and 1 to 12 the end forces, as FEgenericBeam3D.Import reads them
        Dim stresses(maxid - 1, 12) As Double
        fname = tclsaveDir & resultName("stress", pileId, pilegroupId, stgId)
        ModMain.WaitFileToOpen(fname, 0.1, 1.5)
        ModMain.WaitIfFileExists(fname, 0.1, 1.5)
        Using reader As New System.IO.StreamReader(fname)
            While Not reader.EndOfStream
                Dim v() As String = reader.ReadLine().Split(New String() {" ", vbTab}, StringSplitOptions.RemoveEmptyEntries)
                If v.Length < 13 Then Continue While
                Dim id As Integer = CInt(v(0))
                If id < 1 Or id > maxid Then Continue While
                For k = 0 To 12
                    stresses(id - 1, k) = CDbl(v(k))
                Next
            End While
        End Using
        Dim stg As Integer = 0
        Integer.TryParse(stgId, stg)
        Import(stresses, stg)
    End Sub

    Public Sub rendergraphics()
        renderGraphics_Mesh()
        If deformedGraphics IsNot Nothing Then deformedGraphics.drawWire()
    End Sub
    Public Sub updateGraphics(ByVal ShowResults As Boolean, ByVal stg As Integer)
        deformedGraphics = Nothing
        updateGraphics_Mesh()
    End Sub
    ''' <summary>
    ''' The pile's body and, with ShowResults, its axis through the displaced nodes (displacements times scale).
    ''' </summary>
    Public Sub updateGraphicsdeformed(ByVal ShowResults As Boolean, ByVal stg As Integer, ByVal scale As Double)
        updateGraphics_Mesh()
        deformedGraphics = Nothing
        Dim nodes As List(Of FEnode3D) = pilenodes
        If Not ShowResults Or nodes.Count < 2 Then Exit Sub
        Dim xp(nodes.Count - 1), yp(nodes.Count - 1), zp(nodes.Count - 1) As Double
        For i = 0 To nodes.Count - 1
            xp(i) = nodes(i).x + scale * nodes(i).ux
            yp(i) = nodes(i).y + scale * nodes(i).uy
            zp(i) = nodes(i).z + scale * nodes(i).uz
        Next
        deformedGraphics = New GraphicsObjectInt
        deformedGraphics.createPolyLine(xp, yp, zp, Color.Red)
    End Sub
End Class

''' <summary>
''' A helix plate of a pile in the 3D soil model: its centre on the pile axis, its diameter, and its own
''' nodes at the soil nodes of its disc (soilnodes holds their ids), tied to the pile node at the plate.
''' </summary>
Public Class FEhelixPlate3D
    Public x, y, z, D As Double
    Public pilenodeid As Integer = -1
    Public helixnodes As New List(Of FEnode3D)
    Public soilnodes As New List(Of Integer)
    Sub New(ByVal x As Double, ByVal y As Double, ByVal z As Double, ByVal D As Double)
        Me.x = x
        Me.y = y
        Me.z = z
        Me.D = D
    End Sub
End Class

Partial Public Class FEpilegroup3D
    Public piles As New List(Of FEpile3D)

    ''' <summary>
    ''' The design section's refinement option (meshrefinement) on every segment of the group's piles.
    ''' </summary>
    Friend Sub editMeshRefinement(ByRef DS As SummaryTableBuilder.DesignSection)
        Segments.Clear()
        For Each p In piles
            Segments.AddRange(p.pileSegments)
        Next
        editMeshRefinement(DS.meshrefinement, False, 0)
    End Sub
    Friend Sub addMesh(ByRef mesh3d As Gmsh3D, ByRef DS As SummaryTableBuilder.DesignSection)
        slab.addMesh(mesh3d, DS)
        For Each p In piles
            p.addMesh(mesh3d)
        Next
    End Sub
    Friend Sub ConstructModel(ByRef mesh3D As Gmsh3D, ByRef soilnodes As List(Of FEnode3D), ByRef NodeId As Integer, ByRef EleId As Integer, ByRef geotol As Double, ByRef DS As SummaryTableBuilder.DesignSection)
        slab.ConstructModel(mesh3D, soilnodes, NodeId, EleId, geotol)
        For Each p In piles
            p.ConstructModel(mesh3D, soilnodes, NodeId, EleId, geotol, DS)
        Next
    End Sub
    Public Sub recordNodesOPENSEES()
        slab.recordNodesOpensees()
        For Each p In piles
            p.recordNodesOpensees()
        Next
    End Sub
    ''' <summary>
    ''' The slab, the piles, and each pile head tied to the slab node at its point: all six dofs when the
    ''' piles are fixed to the cap, the translations when they are pinned.
    ''' </summary>
    Public Sub recordElementsOPENSEES(ByRef nodeCi As Integer, ByRef transfTag As Integer)
        slab.recordElementsOpensees()
        Dim dofs As String = If(pilesarefixed, " 1 2 3 4 5 6", " 1 2 3")
        For Each p In piles
            p.recordElementsOpensees(nodeCi, transfTag)
            Dim nodes As List(Of FEnode3D) = p.pilenodes
            If nodes.Count = 0 Then Continue For
            For Each s In slab.slabnodes
                If Math.Round(s.x, 4) = Math.Round(nodes(0).x, 4) And Math.Round(s.y, 4) = Math.Round(nodes(0).y, 4) Then
                    PrintLine(1, "equalDOF " & s.id & " " & nodes(0).id & dofs)
                    Exit For
                End If
            Next
        Next
    End Sub
    Public Sub recordLoadsOPENSEES(ByRef stg As Integer)
        slab.recordLoadsOPENSEES(stg)
        For Each p In piles
            p.recordLoadsOPENSEES(stg, True)
        Next
    End Sub
    Public Sub recordDynamicLoadsOPENSEES(ByRef stg As Integer, ByRef loadpatternid As Integer)
        slab.recorddynamicLoadsOPENSEES(stg, loadpatternid)
    End Sub
    Public Sub deleteDynamicLoadsOPENSEES(ByRef stg As Integer, ByRef loadpatternid As Integer)
        slab.deletedynamicLoadsOPENSEES(stg, loadpatternid)
    End Sub
    Public Sub recordResultsOPENSEES(ByVal pilegroupId As Integer, ByRef tclsaveDir As String, ByRef stgId As String)
        slab.recordResultsOPENSEES(pilegroupId, tclsaveDir, stgId)
        For k = 0 To piles.Count - 1
            piles(k).recordResultsOPENSEES(k, pilegroupId, tclsaveDir, stgId)
        Next
    End Sub
    Public Sub importOutputOPENSEES(ByVal pilegroupId As Integer, ByRef tclsaveDir As String, ByRef stgId As String)
        slab.importOutputOPENSEES(pilegroupId, tclsaveDir, stgId)
        For k = 0 To piles.Count - 1
            piles(k).importResultsOPENSEES(k, pilegroupId, tclsaveDir, stgId)
        Next
    End Sub
    Public Sub render3DFEM()
        slab.rendergraphics()
        For Each p In piles
            p.rendergraphics()
        Next
    End Sub
    Public Sub updateGraphics3DFEM(ByVal stg As Integer)
        slab.updateGraphics(True, stg)
        For Each p In piles
            p.updateGraphics(True, stg)
        Next
    End Sub
    Public Sub updateGraphics3DFEMDeformed(ByVal stg As Integer, ByVal scale As Double)
        slab.updateGraphicsDeformed(True, stg, scale)
        For Each p In piles
            p.updateGraphicsdeformed(True, stg, scale)
        Next
    End Sub
End Class
