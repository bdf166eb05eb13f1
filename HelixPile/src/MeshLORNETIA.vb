''' <summary>
''' Holds a mesh as a table of node rows (doubles) and element rows (integers), plus a list of
''' interface node numbers. CombineMesh fills this mesh from two others: it copies mesh1's rows,
''' then mesh2's, then adds joining elements built from the two interface lists. WritePlotFile and
''' outputMesh only read Nodes and Elements, so they need either CombineMesh or direct assignment of
''' the arrays first. Both writers open and close the same file number taken from BinaryResources,
''' so each must finish before another file uses that number.
''' </summary>
Public Class MeshLORNETIA
    Public Nodes(,) As Double, Elements(,) As Integer, interfaceNodes() As Integer
    ''' <summary>
    ''' Writes nodes and elements into one text file under url, with a header line before each
    ''' table, for plotting.
    ''' </summary>
    Sub WritePlotFile(url, filename)
        FileOpen(BinaryResources.GetInt(0), url & TextDecoder.Decode("", 58170) & filename & TextDecoder.Decode("", 60628), BinaryResources.GetInt(3))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 58875))
        ' Writes three columns per node row, separated by the same decoded separator.
        For i = BinaryResources.GetInt(1) To Nodes.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
            PrintLine(BinaryResources.GetInt(0), Nodes(i, BinaryResources.GetInt(1)) & TextDecoder.Decode("", 63186) & Nodes(i, BinaryResources.GetInt(0)) & TextDecoder.Decode("", 63186) & Nodes(i, BinaryResources.GetInt(3)))
        Next
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 60015))
        ' Writes four columns per element row, skipping the column that CombineMesh fills with the
        ' row's own id.
        For i = BinaryResources.GetInt(1) To Elements.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
            PrintLine(BinaryResources.GetInt(0), Elements(i, BinaryResources.GetInt(0)) & TextDecoder.Decode("", 63186) & Elements(i, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 63186) & Elements(i, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 63186) & Elements(i, BinaryResources.GetInt(15)))
        Next
        FileClose(BinaryResources.GetInt(0))
    End Sub
    ''' <summary>
    ''' Replaces this mesh's arrays and leaves mesh1 and mesh2 unchanged. Both meshes need Nodes,
    ''' Elements and interfaceNodes set, and mesh2.interfaceNodes must reach at least mesh1's upper
    ''' bound.
    ''' </summary>
    Sub CombineMesh(ByVal mesh1 As MeshLORNETIA, ByVal mesh2 As MeshLORNETIA)
        ' The node table is sized from both source upper bounds plus extra rows, so it holds every
        ' node row of both meshes.
        ReDim Nodes(mesh1.Nodes.GetUpperBound(BinaryResources.GetInt(1)) + mesh2.Nodes.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0) + BinaryResources.GetInt(0), BinaryResources.GetInt(2))
        ' Besides both element tables, this reserves one row per interface entry for the joining
        ' elements in the loops below.
        ReDim Elements(mesh1.Elements.GetUpperBound(BinaryResources.GetInt(1)) + mesh2.Elements.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0) + mesh1.interfaceNodes.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0) + BinaryResources.GetInt(0), BinaryResources.GetInt(16))
        ' n is the shared write cursor: the node loops advance it, and it is reset before the
        ' element copies.
        Dim n As Integer = BinaryResources.GetInt(1)
        For i = BinaryResources.GetInt(1) To mesh1.Nodes.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
            Nodes(n, BinaryResources.GetInt(1)) = mesh1.Nodes(i, BinaryResources.GetInt(1))
            Nodes(n, BinaryResources.GetInt(0)) = mesh1.Nodes(i, BinaryResources.GetInt(0))
            Nodes(n, BinaryResources.GetInt(3)) = mesh1.Nodes(i, BinaryResources.GetInt(3))
            n += BinaryResources.GetInt(0)
        Next
        ' mesh2's nodes are appended directly after mesh1's because n carries on from the first
        ' loop.
        For i = BinaryResources.GetInt(1) To mesh2.Nodes.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
            Nodes(n, BinaryResources.GetInt(1)) = mesh2.Nodes(i, BinaryResources.GetInt(1))
            Nodes(n, BinaryResources.GetInt(0)) = mesh2.Nodes(i, BinaryResources.GetInt(0))
            Nodes(n, BinaryResources.GetInt(3)) = mesh2.Nodes(i, BinaryResources.GetInt(3))
            n += BinaryResources.GetInt(0)
        Next
        n = BinaryResources.GetInt(1)
        ' Five columns are copied per element row, one more than the writers print.
        For i = BinaryResources.GetInt(1) To mesh1.Elements.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
            Elements(n, BinaryResources.GetInt(1)) = mesh1.Elements(i, BinaryResources.GetInt(1))
            Elements(n, BinaryResources.GetInt(0)) = mesh1.Elements(i, BinaryResources.GetInt(0))
            Elements(n, BinaryResources.GetInt(3)) = mesh1.Elements(i, BinaryResources.GetInt(3))
            Elements(n, BinaryResources.GetInt(2)) = mesh1.Elements(i, BinaryResources.GetInt(2))
            Elements(n, BinaryResources.GetInt(15)) = mesh1.Elements(i, BinaryResources.GetInt(15))
            n += BinaryResources.GetInt(0)
        Next
        For i = BinaryResources.GetInt(1) To mesh2.Elements.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
            Elements(n, BinaryResources.GetInt(1)) = mesh2.Elements(i, BinaryResources.GetInt(1))
            Elements(n, BinaryResources.GetInt(0)) = mesh2.Elements(i, BinaryResources.GetInt(0))
            Elements(n, BinaryResources.GetInt(3)) = mesh2.Elements(i, BinaryResources.GetInt(3))
            Elements(n, BinaryResources.GetInt(2)) = mesh2.Elements(i, BinaryResources.GetInt(2))
            Elements(n, BinaryResources.GetInt(15)) = mesh2.Elements(i, BinaryResources.GetInt(15))
            n += BinaryResources.GetInt(0)
        Next
        ' The loop starts one index above the copy loops because each joining element pairs entry
        ' i with entry i - 1. For example, entries 3 and 4 give an element with corners mesh1(4),
        ' mesh1(3), mesh2(3), mesh2(4).
        For i = BinaryResources.GetInt(0) To mesh1.interfaceNodes.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
            ' The id column is derived from the row index, so joining elements are numbered
            ' continuously after the copied ones.
            Elements(n, BinaryResources.GetInt(1)) = n + BinaryResources.GetInt(0)
            Elements(n, BinaryResources.GetInt(0)) = mesh1.interfaceNodes(i)
            Elements(n, BinaryResources.GetInt(3)) = mesh1.interfaceNodes(i - BinaryResources.GetInt(0))
            Elements(n, BinaryResources.GetInt(2)) = mesh2.interfaceNodes(i - BinaryResources.GetInt(0))
            Elements(n, BinaryResources.GetInt(15)) = mesh2.interfaceNodes(i)
            n += BinaryResources.GetInt(0)
        Next
        ' This closing element joins the first and last interface entries of both lists so the
        ' joining strip wraps around.
        Elements(n, BinaryResources.GetInt(1)) = n + BinaryResources.GetInt(0)
        Elements(n, BinaryResources.GetInt(0)) = mesh1.interfaceNodes(BinaryResources.GetInt(1))
        Elements(n, BinaryResources.GetInt(3)) = mesh1.interfaceNodes(mesh1.interfaceNodes.GetUpperBound(BinaryResources.GetInt(1)))
        ' mesh1's upper bound is used to index mesh2 as well, which requires both interface lists
        ' to have the same length.
        Elements(n, BinaryResources.GetInt(2)) = mesh2.interfaceNodes(mesh1.interfaceNodes.GetUpperBound(BinaryResources.GetInt(1)))
        Elements(n, BinaryResources.GetInt(15)) = mesh2.interfaceNodes(BinaryResources.GetInt(1))
        n += BinaryResources.GetInt(0)
    End Sub
    ''' <summary>
    ''' Writes the same columns as WritePlotFile, but as two separate files built from url, with no
    ''' header lines and a different separator.
    ''' </summary>
    Sub outputMesh(ByVal url)
        FileOpen(BinaryResources.GetInt(0), url & TextDecoder.Decode("", 59732), BinaryResources.GetInt(3))
        For i = BinaryResources.GetInt(1) To Nodes.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
            PrintLine(BinaryResources.GetInt(0), Nodes(i, BinaryResources.GetInt(1)) & TextDecoder.Decode("", 60944) & Nodes(i, BinaryResources.GetInt(0)) & TextDecoder.Decode("", 60944) & Nodes(i, BinaryResources.GetInt(3)))
        Next
        FileClose(BinaryResources.GetInt(0))
        ' The node file is closed before this open, because both files reuse one file number.
        FileOpen(BinaryResources.GetInt(0), url & TextDecoder.Decode("", 60738), BinaryResources.GetInt(3))
        For i = BinaryResources.GetInt(1) To Elements.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
            PrintLine(BinaryResources.GetInt(0), Elements(i, BinaryResources.GetInt(0)) & TextDecoder.Decode("", 60944) & Elements(i, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 60944) & Elements(i, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60944) & Elements(i, BinaryResources.GetInt(15)))
        Next
        FileClose(BinaryResources.GetInt(0))
    End Sub
End Class
