''' <summary>
''' Splits soil nodes that lie inside the slabs named by slabTags into node pairs, then writes stage
''' commands for those pairs. AdjustsoilNodesElements runs first. It duplicates each matching node,
''' offsets the two copies on either side of the slab perimeter, rewires tetra elements inside the
''' perimeter to the duplicate, and then calls CalculateSlabTags. soilnodesN1, soilnodesN2,
''' slabTagConn and springElements are read in parallel by index, so entry i in each refers to one
''' node pair. recordStage and recordStagenew then check slab activity at a stage to decide which
''' pairs get an equalDOF tie or a spring removal line.
''' </summary>
Public Class InterfaceGroupFE3D
    Public tag As String
    Public isActive() As Boolean
    ''' <summary>
    ''' soilnodesN1 holds the original nodes that were split and soilnodesN2 the duplicate made for
    ''' each, in the same order, so index i in both names one pair.
    ''' </summary>
    Public soilnodesN1 As New List(Of FEnode3D)
    Public soilnodesN2 As New List(Of FEnode3D)
    ''' <summary>
    ''' slabTagConn(i) lists every slab tag whose perimeter holds soilnodesN1(i); the array is
    ''' Nothing until CalculateSlabTags runs.
    ''' </summary>
    Public slabTagConn() As List(Of String)
    ''' <summary>
    ''' recordStagenew reads springElements(i) for soil node i, so this list must hold at least as
    ''' many entries as soilnodesN1, in the same order.
    ''' </summary>
    Public springElements As New List(Of FEspring3DOFelastic3D)
    Public perimeter As FEperimeter3D
    Public slabTags As New List(Of String)
    ''' <summary>
    ''' Me.slabTags takes the caller's list object itself and replaces the empty list from the field
    ''' initializer, so later changes to that list show up here.
    ''' </summary>
    Sub New(ByRef tag As String, ByRef perimeter As FEperimeter3D, ByRef slabtags As List(Of String))
        Me.tag = tag
        Me.perimeter = perimeter
        Me.slabTags = slabtags
    End Sub
    Friend Overridable Sub AdjustsoilNodesElements(ByRef SAPmodel As FeModelImporter)
        ' The bound Nodes2.Count - 1 is evaluated once when the loop starts, so duplicates
        ' appended inside the loop are not visited and split again.
        For i = 0 To SAPmodel.Nodes2.Count - 1
            For j = 0 To slabTags.Count - 1
                ' A tag that names something other than an FEslab3D throws InvalidCastException at
                ' this cast.
                If CType(SAPmodel.getComponent(slabTags(j)), FEslab3D).withinperimeter(SAPmodel.Nodes2(i).x, SAPmodel.Nodes2(i).y, SAPmodel.Nodes2(i).z) Then
                    soilnodesN1.Add(SAPmodel.Nodes2(i))
                    SAPmodel.Nodes2(i).hasVirtualCoord = True
                    ' R is the horizontal distance to the perimeter centroid and ignores z. A node
                    ' exactly on the centroid gives R = 0, and the Double divisions below then
                    ' yield NaN instead of throwing.
                    Dim R As Double = Math.Sqrt((perimeter.XCentroid - SAPmodel.Nodes2(i).x) ^ 2 + (perimeter.YCentroid - SAPmodel.Nodes2(i).y) ^ 2)
                    ' The original node's virtual position moves 0.2 away from the centroid along
                    ' the radial line. With the centroid at (0, 0) and a node at (3, 4), R is 5
                    ' and the virtual point is (3.12, 4.16).
                    Dim xv As Double = SAPmodel.Nodes2(i).x - 0.2 * (perimeter.XCentroid - SAPmodel.Nodes2(i).x) / R
                    Dim yv As Double = SAPmodel.Nodes2(i).y - 0.2 * (perimeter.YCentroid - SAPmodel.Nodes2(i).y) / R
                    Dim zv As Double = SAPmodel.Nodes2(i).z
                    SAPmodel.Nodes2(i).AddVirtualCoord(xv, yv, zv)

                    ' The duplicate gets id Count + 1, computed before the Add, so with 120 nodes
                    ' it gets 121. It copies the real coordinates and Ndof of the original.
                    Dim newnode As New FEnode3D(SAPmodel.Nodes2.Count + 1, SAPmodel.Nodes2(i).x, SAPmodel.Nodes2(i).y, SAPmodel.Nodes2(i).z, SAPmodel.Nodes2(i).Ndof)
                    newnode.hasVirtualCoord = True
                    ' The duplicate is pushed 0.2 toward the centroid instead, to (2.88, 3.84) in
                    ' the same example, so the pair straddles the node's real position.
                    xv = SAPmodel.Nodes2(i).x + 0.2 * (perimeter.XCentroid - SAPmodel.Nodes2(i).x) / R
                    yv = SAPmodel.Nodes2(i).y + 0.2 * (perimeter.YCentroid - SAPmodel.Nodes2(i).y) / R
                    zv = SAPmodel.Nodes2(i).z
                    newnode.AddVirtualCoord(xv, yv, zv)
                    SAPmodel.Nodes2.Add(newnode)
                    soilnodesN2.Add(newnode)
                    ' Each element is rewired only in the first slot whose id matches, checked
                    ' from Node1 to Node10. Elements whose centroid lies inside the perimeter take
                    ' the duplicate, which sits on the inner side; the rest keep the original.
                    For k = 0 To SAPmodel.TetraElements.Count - 1
                        If SAPmodel.TetraElements(k).Node1.id = SAPmodel.Nodes2(i).id Then
                            If perimeter.withinperimeterHorizontal(SAPmodel.TetraElements(k).CentroidX, SAPmodel.TetraElements(k).CentroidY) Then
                                SAPmodel.TetraElements(k).Node1 = newnode
                            Else
                                SAPmodel.TetraElements(k).Node1 = SAPmodel.Nodes2(i)
                            End If

                        ElseIf SAPmodel.TetraElements(k).Node2.id = SAPmodel.Nodes2(i).id Then
                            If perimeter.withinperimeterHorizontal(SAPmodel.TetraElements(k).CentroidX, SAPmodel.TetraElements(k).CentroidY) Then
                                SAPmodel.TetraElements(k).Node2 = newnode
                            Else
                                SAPmodel.TetraElements(k).Node2 = SAPmodel.Nodes2(i)
                            End If

                        ElseIf SAPmodel.TetraElements(k).Node3.id = SAPmodel.Nodes2(i).id Then
                            If perimeter.withinperimeterHorizontal(SAPmodel.TetraElements(k).CentroidX, SAPmodel.TetraElements(k).CentroidY) Then
                                SAPmodel.TetraElements(k).Node3 = newnode
                            Else

                                SAPmodel.TetraElements(k).Node3 = SAPmodel.Nodes2(i)
                            End If

                        ElseIf SAPmodel.TetraElements(k).Node4.id = SAPmodel.Nodes2(i).id Then
                            If perimeter.withinperimeterHorizontal(SAPmodel.TetraElements(k).CentroidX, SAPmodel.TetraElements(k).CentroidY) Then
                                SAPmodel.TetraElements(k).Node4 = newnode
                            Else
                                SAPmodel.TetraElements(k).Node4 = SAPmodel.Nodes2(i)
                            End If

                        ElseIf SAPmodel.TetraElements(k).Node5.id = SAPmodel.Nodes2(i).id Then
                            If perimeter.withinperimeterHorizontal(SAPmodel.TetraElements(k).CentroidX, SAPmodel.TetraElements(k).CentroidY) Then
                                SAPmodel.TetraElements(k).Node5 = newnode
                            Else
                                SAPmodel.TetraElements(k).Node5 = SAPmodel.Nodes2(i)
                            End If

                        ElseIf SAPmodel.TetraElements(k).Node6.id = SAPmodel.Nodes2(i).id Then
                            If perimeter.withinperimeterHorizontal(SAPmodel.TetraElements(k).CentroidX, SAPmodel.TetraElements(k).CentroidY) Then
                                SAPmodel.TetraElements(k).Node6 = newnode
                            Else
                                SAPmodel.TetraElements(k).Node6 = SAPmodel.Nodes2(i)
                            End If

                        ElseIf SAPmodel.TetraElements(k).Node7.id = SAPmodel.Nodes2(i).id Then
                            If perimeter.withinperimeterHorizontal(SAPmodel.TetraElements(k).CentroidX, SAPmodel.TetraElements(k).CentroidY) Then
                                SAPmodel.TetraElements(k).Node7 = newnode
                            Else
                                SAPmodel.TetraElements(k).Node7 = SAPmodel.Nodes2(i)
                            End If

                        ElseIf SAPmodel.TetraElements(k).Node8.id = SAPmodel.Nodes2(i).id Then
                            If perimeter.withinperimeterHorizontal(SAPmodel.TetraElements(k).CentroidX, SAPmodel.TetraElements(k).CentroidY) Then
                                SAPmodel.TetraElements(k).Node8 = newnode
                            Else
                                SAPmodel.TetraElements(k).Node8 = SAPmodel.Nodes2(i)
                            End If

                        ElseIf SAPmodel.TetraElements(k).Node9.id = SAPmodel.Nodes2(i).id Then
                            If perimeter.withinperimeterHorizontal(SAPmodel.TetraElements(k).CentroidX, SAPmodel.TetraElements(k).CentroidY) Then
                                SAPmodel.TetraElements(k).Node9 = newnode
                            Else
                                SAPmodel.TetraElements(k).Node9 = SAPmodel.Nodes2(i)
                            End If

                        ElseIf SAPmodel.TetraElements(k).Node10.id = SAPmodel.Nodes2(i).id Then
                            If perimeter.withinperimeterHorizontal(SAPmodel.TetraElements(k).CentroidX, SAPmodel.TetraElements(k).CentroidY) Then
                                SAPmodel.TetraElements(k).Node10 = newnode
                            Else
                                SAPmodel.TetraElements(k).Node10 = SAPmodel.Nodes2(i)
                            End If

                        End If
                    Next
                    ' Leaving the slab loop here splits a node only once even when several slabs
                    ' contain it; CalculateSlabTags records all of those slabs afterwards.
                    Exit For
                End If
            Next
        Next
        ' This has to run after the splitting, so that slabTagConn is sized to the final count of
        ' soilnodesN1.
        CalculateSlabTags(SAPmodel)
    End Sub
    Friend Sub CalculateSlabTags(ByRef SAPmodel As FeModelImporter)
        ' With no split nodes the bound is -1, which gives an empty array rather than Nothing.
        ReDim slabTagConn(soilnodesN1.Count - 1)
        For j = 0 To soilnodesN1.Count - 1
            slabTagConn(j) = New List(Of String)
            For ks As Integer = 0 To slabTags.Count - 1
                If CType(SAPmodel.getComponent(slabTags(ks)), FEslab3D).withinperimeter(soilnodesN1(j).x, soilnodesN1(j).y, soilnodesN1(j).z) Then
                    slabTagConn(j).Add(slabTags(ks))
                End If
            Next
        Next
    End Sub
    Public Sub constructModel(ByRef eleid As Integer)
        For i = 0 To soilnodesN1.Count - 1
        Next
    End Sub
    Public Sub record(ByRef outputfile As IO.StreamWriter)
        For i = 0 To springElements.Count - 1
        Next
    End Sub
    Friend Sub recordStagenew(ByRef SAPmodel As FeModelImporter, ByRef outputfile As IO.StreamWriter, ByRef stage As Integer, ByRef active As Boolean)
        ' Only an inactive group removes springs; an active group writes nothing here.
        If active = False Then
            For i = 0 To soilnodesN1.Count - 1 'loop over free nodes
                Dim slabActive As Boolean = False
                ' slabTagConn must already be filled by CalculateSlabTags. A node counts as
                ' supported if any one of its slabs is active at this stage.
                For j = 0 To slabTagConn(i).Count - 1
                    If CType(SAPmodel.getComponent(slabTagConn(i)(j)), FEslab3D).isActive(stage) Then
                        slabActive = True
                        Exit For
                    End If
                Next
                If slabActive = False Then
                    ' The spring for node i is removed only when none of its slabs is active at
                    ' this stage.
                    outputfile.WriteLine("remove element " + CStr(springElements(i).eleid))
                End If

            Next
        End If
    End Sub

    Friend Sub recordStage(ByRef SAPmodel As FeModelImporter, ByRef outputfile As IO.StreamWriter, ByRef stage As Integer, ByRef active As Boolean)

        ' An active group ties every pair with equalDOF regardless of slab state.
        If active Then
            For i = 0 To soilnodesN1.Count - 1
                outputfile.WriteLine("equalDOF" + " " + CStr(soilnodesN1(i).id) + " " + CStr(soilnodesN2(i).id))
            Next
        Else
            ' Otherwise a pair is tied only when at least one of its slabs is active, the opposite
            ' test to the removal in recordStagenew. For example, a node in slabs A and B with
            ' only B active at stage 2 gets an equalDOF line here and no remove line there.
            For i = 0 To soilnodesN1.Count - 1
                Dim slabActive As Boolean = False
                For j = 0 To slabTagConn(i).Count - 1
                    If CType(SAPmodel.getComponent(slabTagConn(i)(j)), FEslab3D).isActive(stage) Then
                        slabActive = True
                        Exit For
                    End If
                Next
                If slabActive Then
                    outputfile.WriteLine("equalDOF" + " " + CStr(soilnodesN1(i).id) + " " + CStr(soilnodesN2(i).id))
                End If
            Next
        End If

    End Sub


End Class
