' Builds a finite-element model from lists of nodes, bricks, quads, constraints, materials and
' sections. It can write that model to a text file, or turn it into vertex, color and index arrays
' for drawing. InputMOdifiedColors fills the private per-node color lists and sets colorenabler
' when the bricks carry more than one matTag. GraphicsComponent reads those lists by node
' position, so InputMOdifiedColors must run first whenever colorenabler is meant to take effect.
' Both methods translate element node ids into list positions through a lookup array, and quads
' are drawn from Nodes3dof, whose vertices come after those of Nodes.
Imports DeepEx.OpenGL
Public Class FEMssi3D
    Public Nodes As New List(Of NodeLORNETIA)
    ''' <summary>
    ''' Red channel per node, indexed by position in Nodes rather than by node id; gnode and bnode
    ''' hold the green and blue channels in step with it.
    ''' </summary>
    Private rnode As New List(Of Double)
    Private gnode As New List(Of Double)
    Private bnode As New List(Of Double)
    Public Nodes3dof As New List(Of NodeLORNETIA)
    Public bricks As New List(Of Brick)
    Public quads As New List(Of QuadElement)
    Public equalDOF As New List(Of equalDOF)
    Public boundaryelements As New List(Of boundaryelement)
    Public ndMaterials As New List(Of ndElastic)
    ''' <summary>
    ''' Set only by InputMOdifiedColors; when true, GraphicsComponent takes node colors from rnode,
    ''' gnode and bnode instead of fixed resource values.
    ''' </summary>
    Public colorenabler As Boolean = 0
    Public sections As New List(Of PlateElasticSection)
    Public Mass() As Double
    Public Damping() As Double
    ''' <summary>
    ''' Gives every node a base color, then darkens the nodes of each brick by a factor that falls
    ''' as the brick's matTag rises, so that materials can be told apart.
    ''' </summary>
    Public Sub InputMOdifiedColors()
        Dim maxcoupling As Integer
        ' Maps a node id to its position in Nodes; for ids 3, 7 and 10 this gives newpoints(3)=0,
        ' newpoints(7)=1 and newpoints(10)=2. The array is sized from the last node's id, so no
        ' node id may exceed it.
        Dim newpoints(Nodes(Nodes.Count - 1).id) As Integer
        For i = 0 To Nodes.Count - 1
            newpoints(Nodes(i).id) = i
            ' Each node starts at the undarkened base color; the colors are appended in Nodes
            ' order, so rnode(i) belongs to Nodes(i).
            rnode.Add(BinaryResources.GetDouble(155))
            gnode.Add(BinaryResources.GetDouble(22))
            bnode.Add(BinaryResources.GetDouble(82))
        Next
        ' maxcoupling starts at zero, so an empty brick list leaves it at zero and skips the
        ' darkening.
        For i = 0 To bricks.Count - 1
            maxcoupling = Math.Max(maxcoupling, bricks(i).matTag)
        Next
        ' A single material (every matTag at most 1) leaves the base colors and colorenabler
        ' unchanged.
        If maxcoupling > 1 Then
            colorenabler = 1
            For i = 0 To bricks.Count - 1
                ' Gathers the brick's eight corner nodes as list positions, so they can index the
                ' color lists directly.
                Dim mynodes(BinaryResources.GetInt(19) - 1) As Integer
                mynodes(0) = newpoints(bricks(i).Node1)
                mynodes(1) = newpoints(bricks(i).node2)
                mynodes(2) = newpoints(bricks(i).node3)
                mynodes(3) = newpoints(bricks(i).node4)
                mynodes(BinaryResources.GetInt(15)) = newpoints(bricks(i).node5)
                mynodes(BinaryResources.GetInt(16)) = newpoints(bricks(i).node6)
                mynodes(BinaryResources.GetInt(17)) = newpoints(bricks(i).node7)
                mynodes(BinaryResources.GetInt(18)) = newpoints(bricks(i).node8)
                For j As Integer = 0 To BinaryResources.GetInt(18)
                    Dim k As Integer = mynodes(j)
                    ' Each channel is scaled by (maxcoupling - matTag + 1) / maxcoupling. With
                    ' maxcoupling 3, matTag 3 gives 1/3 and matTag 1 gives 3/3, which leaves red
                    ' equal rather than lower, so that node is not changed. Only red is compared,
                    ' and a node shared by several bricks keeps the darkest color any of them
                    ' gives it.
                    If rnode(k) > BinaryResources.GetDouble(155) * (maxcoupling - bricks(i).matTag + 1) / maxcoupling Then
                        rnode(k) = BinaryResources.GetDouble(155) * (maxcoupling - bricks(i).matTag + 1) / maxcoupling
                        gnode(k) = BinaryResources.GetDouble(22) * (maxcoupling - bricks(i).matTag + 1) / maxcoupling
                        bnode(k) = BinaryResources.GetDouble(82) * (maxcoupling - bricks(i).matTag + 1) / maxcoupling
                    End If
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Writes the model in a fixed order: header lines, then materials, nodes, bricks, boundary
    ''' elements, sections, 3-dof nodes, equalDOF constraints and quads, each after its own heading
    ''' line, and then trailing lines.
    ''' </summary>
    Sub record(url As Object, name As Object)
        ' File number 1 is opened for output, which replaces any existing file; the path is joined
        ' from url, decoded text and name.
        FileOpen(1, url & TextDecoder.Decode("", 57577) & name & TextDecoder.Decode("", 59994), OpenMode.Output)
        PrintLine(1, TextDecoder.Decode("", 60276))
        PrintLine(1, TextDecoder.Decode("", 59563))
        Dim i As Integer
        ' Each item's record call runs while file 1 is open, so anything it writes there lands
        ' under the heading just printed.
        For i = 0 To ndMaterials.Count - 1
            ndMaterials(i).record()
        Next
        PrintLine(1, TextDecoder.Decode("", 57454))
        For i = 0 To Nodes.Count - 1
            Nodes(i).record()
        Next
        PrintLine(1, TextDecoder.Decode("", 60549))
        For i = 0 To bricks.Count - 1
            bricks(i).record()
        Next
        PrintLine(1, TextDecoder.Decode("", 57479))
        For i = 0 To boundaryelements.Count - 1
            boundaryelements(i).record()
        Next
        PrintLine(1, TextDecoder.Decode("", 60878))
        PrintLine(1, TextDecoder.Decode("", 62227))
        PrintLine(1, TextDecoder.Decode("", 63005))
        For i = 0 To sections.Count - 1
            sections(i).record()
        Next
        PrintLine(1, TextDecoder.Decode("", 60679))
        For i = 0 To Nodes3dof.Count - 1
            Nodes3dof(i).record()
        Next
        PrintLine(1, TextDecoder.Decode("", 57657))
        For i = 0 To equalDOF.Count - 1
            equalDOF(i).record()
        Next
        PrintLine(1, TextDecoder.Decode("", 59301))
        For i = 0 To quads.Count - 1
            quads(i).record()
        Next
        PrintLine(1, TextDecoder.Decode("", 57603))
        PrintLine(1, TextDecoder.Decode("", 61761))
        PrintLine(1, TextDecoder.Decode("", 59887))
        PrintLine(1, TextDecoder.Decode("", 60396))
        PrintLine(1, TextDecoder.Decode("", 59721))
        PrintLine(1, TextDecoder.Decode("", 60369))
        PrintLine(1, TextDecoder.Decode("", 61862))
        PrintLine(1, TextDecoder.Decode("", 63019))
        PrintLine(1, TextDecoder.Decode("", 57591))
        PrintLine(1, TextDecoder.Decode("", 57351))
        ' The file stays open until this point; an exception in any record call would leave file
        ' number 1 open.
        FileClose(1)
    End Sub
    ''' <summary>
    ''' Returns a graphics object whose vertices list Nodes first and then Nodes3dof, three floats
    ''' per node. Its indices give brick faces and quads as groups of four vertex references, and
    ''' its Wireindices give their edges as pairs.
    ''' </summary>
    Function GraphicsComponent()
        Dim Graphicss As New GraphicsObjectIntLORNETIA
        Dim maxid As Integer
        ' Maps a Nodes id to its vertex number, and newnodes3dof does the same for Nodes3dof ids;
        ' both lookups are filled during the vertex loops.
        Dim newpoints(Nodes(Nodes.Count - 1).id) As Integer
        For i = 0 To Nodes3dof.Count - 1
            maxid = Math.Max(maxid, Nodes3dof(i).id)
        Next
        Dim newnodes3dof(maxid) As Integer
        Graphicss.vertices = New Single(3 * (Nodes.Count + Nodes3dof.Count) - 1) {}
        Graphicss.colors = New Single(3 * (Nodes.Count + Nodes3dof.Count) - 1) {}
        Dim k As Integer = 0
        For i = 0 To Nodes.Count - 1
            Graphicss.vertices(k) = Nodes(i).x
            Graphicss.vertices(k + 1) = Nodes(i).y
            Graphicss.vertices(k + 2) = Nodes(i).z
            ' With colorenabler set, this uses the colors InputMOdifiedColors computed for the
            ' same position i; otherwise every node gets one fixed color.
            If colorenabler Then
                Graphicss.colors(k) = rnode(i)
                Graphicss.colors(k + 1) = gnode(i)
                Graphicss.colors(k + 2) = bnode(i)
            Else
                Graphicss.colors(k) = BinaryResources.GetFloat(68)
                Graphicss.colors(k + 1) = BinaryResources.GetFloat(46)
                Graphicss.colors(k + 2) = BinaryResources.GetFloat(69)
            End If
            k += 3
            newpoints(Nodes(i).id) = i
        Next
        For i = 0 To Nodes3dof.Count - 1
            Graphicss.vertices(k) = Nodes3dof(i).x
            Graphicss.vertices(k + 1) = Nodes3dof(i).y
            ' 3-dof nodes are drawn raised along z by a fixed resource offset and share a single
            ' color value across all three channels.
            Graphicss.vertices(k + 2) = Nodes3dof(i).z + BinaryResources.GetDouble(16)
            Graphicss.colors(k) = BinaryResources.GetFloat(60)
            Graphicss.colors(k + 1) = BinaryResources.GetFloat(60)
            Graphicss.colors(k + 2) = BinaryResources.GetFloat(60)
            k += 3
            ' Vertices of 3-dof nodes follow all of Nodes; with 5 nodes in Nodes, the first 3-dof
            ' node (id 12) becomes vertex 5, so newnodes3dof(12)=5.
            newnodes3dof(Nodes3dof(i).id) = i + Nodes.Count
        Next
        ' The array holds one fixed-size block of face references per brick, followed by one block
        ' of four references per quad.
        Graphicss.indices = New Integer(BinaryResources.GetInt(70) * (bricks.Count) + BinaryResources.GetInt(15) * (quads.Count) - 1) {}

        k = 0
        ' Each brick gives six faces in this order: 1-2-3-4, 5-6-7-8, 1-2-6-5, 2-3-7-6, 3-4-8-7
        ' and 4-1-5-8.
        For i = 0 To bricks.Count - 1
            Graphicss.indices(k) = newpoints(bricks(i).Node1)
            Graphicss.indices(k + 1) = newpoints(bricks(i).node2)
            Graphicss.indices(k + 2) = newpoints(bricks(i).node3)
            Graphicss.indices(k + 3) = newpoints(bricks(i).node4)
            Graphicss.indices(k + BinaryResources.GetInt(15)) = newpoints(bricks(i).node5)
            Graphicss.indices(k + BinaryResources.GetInt(16)) = newpoints(bricks(i).node6)
            Graphicss.indices(k + BinaryResources.GetInt(17)) = newpoints(bricks(i).node7)
            Graphicss.indices(k + BinaryResources.GetInt(18)) = newpoints(bricks(i).node8)
            Graphicss.indices(k + BinaryResources.GetInt(19)) = newpoints(bricks(i).Node1)
            Graphicss.indices(k + BinaryResources.GetInt(20)) = newpoints(bricks(i).node2)
            Graphicss.indices(k + BinaryResources.GetInt(21)) = newpoints(bricks(i).node6)
            Graphicss.indices(k + BinaryResources.GetInt(22)) = newpoints(bricks(i).node5)
            Graphicss.indices(k + BinaryResources.GetInt(23)) = newpoints(bricks(i).node2)
            Graphicss.indices(k + BinaryResources.GetInt(24)) = newpoints(bricks(i).node3)
            Graphicss.indices(k + BinaryResources.GetInt(25)) = newpoints(bricks(i).node7)
            Graphicss.indices(k + BinaryResources.GetInt(26)) = newpoints(bricks(i).node6)
            Graphicss.indices(k + BinaryResources.GetInt(27)) = newpoints(bricks(i).node3)
            Graphicss.indices(k + BinaryResources.GetInt(28)) = newpoints(bricks(i).node4)
            Graphicss.indices(k + BinaryResources.GetInt(14)) = newpoints(bricks(i).node8)
            Graphicss.indices(k + BinaryResources.GetInt(66)) = newpoints(bricks(i).node7)
            Graphicss.indices(k + BinaryResources.GetInt(42)) = newpoints(bricks(i).node4)
            Graphicss.indices(k + BinaryResources.GetInt(67)) = newpoints(bricks(i).Node1)
            Graphicss.indices(k + BinaryResources.GetInt(68)) = newpoints(bricks(i).node5)
            Graphicss.indices(k + BinaryResources.GetInt(69)) = newpoints(bricks(i).node8)
            k += BinaryResources.GetInt(70)
        Next
        ' Quad node ids are looked up among the 3-dof nodes, not among Nodes.
        For i = 0 To quads.Count - 1
            Graphicss.indices(k) = newnodes3dof(quads(i).Node1)
            Graphicss.indices(k + 1) = newnodes3dof(quads(i).node2)
            Graphicss.indices(k + 2) = newnodes3dof(quads(i).node3)
            Graphicss.indices(k + 3) = newnodes3dof(quads(i).node4)
            k += BinaryResources.GetInt(15)
        Next
        Graphicss.Wirecolors = New Single(3 * (Nodes.Count + Nodes3dof.Count) - 1) {}
        Graphicss.Wireindices = New Integer(BinaryResources.GetInt(70) * (bricks.Count) + BinaryResources.GetInt(19) * (quads.Count) - 1) {}
        k = 0
        ' Each brick gives twelve edges as pairs: the four edges of face 1-2-3-4, the four of face
        ' 5-6-7-8, and the four joining them (1-5, 2-6, 3-7, 4-8).
        For i = 0 To bricks.Count - 1
            Graphicss.Wireindices(k) = newpoints(bricks(i).Node1)
            Graphicss.Wireindices(k + 1) = newpoints(bricks(i).node2)
            Graphicss.Wireindices(k + 2) = newpoints(bricks(i).node2)
            Graphicss.Wireindices(k + 3) = newpoints(bricks(i).node3)
            Graphicss.Wireindices(k + BinaryResources.GetInt(15)) = newpoints(bricks(i).node3)
            Graphicss.Wireindices(k + BinaryResources.GetInt(16)) = newpoints(bricks(i).node4)
            Graphicss.Wireindices(k + BinaryResources.GetInt(17)) = newpoints(bricks(i).node4)
            Graphicss.Wireindices(k + BinaryResources.GetInt(18)) = newpoints(bricks(i).Node1)
            Graphicss.Wireindices(k + BinaryResources.GetInt(19)) = newpoints(bricks(i).node5)
            Graphicss.Wireindices(k + BinaryResources.GetInt(20)) = newpoints(bricks(i).node6)
            Graphicss.Wireindices(k + BinaryResources.GetInt(21)) = newpoints(bricks(i).node6)
            Graphicss.Wireindices(k + BinaryResources.GetInt(22)) = newpoints(bricks(i).node7)
            Graphicss.Wireindices(k + BinaryResources.GetInt(23)) = newpoints(bricks(i).node7)
            Graphicss.Wireindices(k + BinaryResources.GetInt(24)) = newpoints(bricks(i).node8)
            Graphicss.Wireindices(k + BinaryResources.GetInt(25)) = newpoints(bricks(i).node8)
            Graphicss.Wireindices(k + BinaryResources.GetInt(26)) = newpoints(bricks(i).node5)
            Graphicss.Wireindices(k + BinaryResources.GetInt(27)) = newpoints(bricks(i).Node1)
            Graphicss.Wireindices(k + BinaryResources.GetInt(28)) = newpoints(bricks(i).node5)
            Graphicss.Wireindices(k + BinaryResources.GetInt(14)) = newpoints(bricks(i).node2)
            Graphicss.Wireindices(k + BinaryResources.GetInt(66)) = newpoints(bricks(i).node6)
            Graphicss.Wireindices(k + BinaryResources.GetInt(42)) = newpoints(bricks(i).node3)
            Graphicss.Wireindices(k + BinaryResources.GetInt(67)) = newpoints(bricks(i).node7)
            Graphicss.Wireindices(k + BinaryResources.GetInt(68)) = newpoints(bricks(i).node4)
            Graphicss.Wireindices(k + BinaryResources.GetInt(69)) = newpoints(bricks(i).node8)
            k += BinaryResources.GetInt(70)
        Next
        ' Each quad gives its four edges as the pairs 1-2, 2-3, 3-4 and 4-1.
        For i = 0 To quads.Count - 1
            Graphicss.Wireindices(k) = newnodes3dof(quads(i).Node1)
            Graphicss.Wireindices(k + 1) = newnodes3dof(quads(i).node2)
            Graphicss.Wireindices(k + 2) = newnodes3dof(quads(i).node2)
            Graphicss.Wireindices(k + 3) = newnodes3dof(quads(i).node3)
            Graphicss.Wireindices(k + BinaryResources.GetInt(15)) = newnodes3dof(quads(i).node3)
            Graphicss.Wireindices(k + BinaryResources.GetInt(16)) = newnodes3dof(quads(i).node4)
            Graphicss.Wireindices(k + BinaryResources.GetInt(17)) = newnodes3dof(quads(i).node4)
            Graphicss.Wireindices(k + BinaryResources.GetInt(18)) = newnodes3dof(quads(i).Node1)
            k += BinaryResources.GetInt(19)
        Next
        Return Graphicss
    End Function

End Class
