' Samples a straight segment between two 3D points at evenly spaced points and locates each point
' inside a tetrahedral soil element. It then turns nodal results into one value per point. The
' constructor lays out the points. createNodes must run next to fill each point's element id and
' barycentric weights. updateGraphics then rebuilds the private list of section values from those
' stored weights. A point with no element, or whose element is inactive at the requested stage,
' gets the same fill value, so the list keeps one entry per point.
Imports DeepEx
Public Class LineSectionGraphics
    Public x1 As Double
    Public y1 As Double
    Public z1 As Double

    Public x2 As Double
    Public y2 As Double

    Public z2 As Double
    Public N As Integer = BinaryResources.GetInt(42)
    Public nodes As New List(Of lineSectionNode)
    Private sectionValues As New List(Of Double)
    Public Sub New(ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef z2 As Double, ByRef N As Integer)
        Me.N = N
        Me.x1 = x1
        Me.y1 = y1
        Me.z1 = z1

        Me.x2 = x2
        Me.y2 = y2
        Me.z2 = z2
        For i = BinaryResources.GetInt(1) To N - BinaryResources.GetInt(0)
            ' Each coordinate is the start plus the fraction i over (N minus the offset) of the
            ' span on that axis; for example, with a denominator of 4, i of 2 and x running from 0
            ' to 10, the point lands at x 5.
            nodes.Add(New lineSectionNode(x1 + i / (N - BinaryResources.GetInt(0)) * (x2 - x1), y1 + i / (N - BinaryResources.GetInt(0)) * (y2 - y1), z1 + i / (N - BinaryResources.GetInt(0)) * (z2 - z1)))
        Next
    End Sub
    Friend Sub createNodes(ByRef elements As List(Of FEquadTetrahedral3D), ByRef model As ProjectModel)
        For i = BinaryResources.GetInt(1) To nodes.Count - BinaryResources.GetInt(0)
            For j = BinaryResources.GetInt(1) To elements.Count - BinaryResources.GetInt(0)
                ' The first element that reports the point as inside wins and the search stops, so
                ' a point on a shared face belongs to whichever element comes earlier in the list.
                If elements(j).IsWithin(nodes(i).X, nodes(i).Y, nodes(i).Z) Then
                    nodes(i).eleid = elements(j).ElementId
                    elements(j).ComputeBarycentricCoordinates(New FEnode3D(BinaryResources.GetInt(1), nodes(i).X, nodes(i).Y, nodes(i).Z, BinaryResources.GetInt(1)), nodes(i).Weights(BinaryResources.GetInt(1)), nodes(i).Weights(BinaryResources.GetInt(0)), nodes(i).Weights(BinaryResources.GetInt(3)), nodes(i).Weights(BinaryResources.GetInt(2)))
                    Exit For
                End If
            Next
        Next
    End Sub
    Public Sub updateGraphics(ByRef soilElements As List(Of FEquadTetrahedral3D), ByRef stg As Integer, ByRef Values As List(Of Double), ByRef vmin As Double, ByRef vmax As Double, ByRef reverse As Boolean)
        Me.sectionValues.Clear()
        For i = BinaryResources.GetInt(1) To nodes.Count - BinaryResources.GetInt(0)
            If nodes(i).eleid > -1 Then
                ' eleid, shifted by the offset, is used directly as a list index, so element ids
                ' must match positions in soilElements.
                If soilElements(nodes(i).eleid - BinaryResources.GetInt(0)).Active(stg) Then
                    Dim a As Integer = soilElements(nodes(i).eleid - BinaryResources.GetInt(0)).Node1.id - BinaryResources.GetInt(0)
                    Dim b As Integer = soilElements(nodes(i).eleid - BinaryResources.GetInt(0)).Node2.id - BinaryResources.GetInt(0)
                    Dim c As Integer = soilElements(nodes(i).eleid - BinaryResources.GetInt(0)).Node3.id - BinaryResources.GetInt(0)
                    Dim d As Integer = soilElements(nodes(i).eleid - BinaryResources.GetInt(0)).Node4.id - BinaryResources.GetInt(0)
                    ' Each corner node id, shifted the same way, indexes Values, and the four
                    ' weights scale the four corner values in the same slot order createNodes
                    ' wrote them.
                    Me.sectionValues.Add(Values(a) * nodes(i).Weights(BinaryResources.GetInt(1)) + Values(b) * nodes(i).Weights(BinaryResources.GetInt(0)) + Values(c) * nodes(i).Weights(BinaryResources.GetInt(3)) + Values(d) * nodes(i).Weights(BinaryResources.GetInt(2)))
                Else
                    Me.sectionValues.Add(BinaryResources.GetDouble(8))
                End If
            Else
                Me.sectionValues.Add(BinaryResources.GetDouble(8))
            End If
        Next
    End Sub
End Class
Public Class lineSectionNode
    Public X As Double
    Public Y As Double
    Public Z As Double
    Public eleid As Integer = -1
    Public Weights As Double() = New Double(BinaryResources.GetInt(15) - 1) {}
    Public Sub New(ByRef x As Double, ByRef y As Double, ByRef z As Double)
        Me.X = x
        Me.Y = y
        Me.Z = z
    End Sub
    Public Sub parseEleInfo(ByRef eleid As Integer, ByRef w() As Double)
        Me.eleid = eleid
        ' The caller's array is kept by reference rather than copied, so later changes to it show
        ' up in this node.
        Me.Weights = w
    End Sub
End Class
