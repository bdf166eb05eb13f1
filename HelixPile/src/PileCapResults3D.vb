''' <summary>
''' Results of a pile cap slab of the 3D FE model, node by node: displacements, the smoothed
''' shear forces (q1, q2) and moments (m11, m22), the reactions, their ranges, and the pushover
''' curve of the pile group (Spush force, Upush displacement). Kept apart from
''' DeformationPlotHelpers.DeformationPlot, which holds the 2D pile-group mesh results.
''' </summary>
Public Class PileCapResults3D

    Public Dx As New List(Of Double)
    Public Dy As New List(Of Double)
    Public Dz As New List(Of Double)
    Public q1 As New List(Of Double)
    Public q2 As New List(Of Double)
    Public m11 As New List(Of Double)
    Public m22 As New List(Of Double)
    Public Reaction As New List(Of Double)
    Public Spush As New List(Of Double)
    Public Upush As New List(Of Double)

    Public Dxmax, Dxmin, Dymax, Dymin, Dzmax, Dzmin As Double
    Public q1max, q1min, q2max, q2min As Double
    Public m11max, m11min, m22max, m22min As Double
    Public Recmax, Recmin As Double

    ''' <summary>Ranges of the displacements.</summary>
    Public Sub getDuMinMax()
        Range(Dx, Dxmin, Dxmax)
        Range(Dy, Dymin, Dymax)
        Range(Dz, Dzmin, Dzmax)
    End Sub

    ''' <summary>Ranges of the shear forces, moments and reactions.</summary>
    Public Sub getStressMinMax()
        Range(q1, q1min, q1max)
        Range(q2, q2min, q2max)
        Range(m11, m11min, m11max)
        Range(m22, m22min, m22max)
        Range(Reaction, Recmin, Recmax)
    End Sub

    ''' <summary>Lower end of the colour bar for the slab result that SLabFEMresults selects (1-3 displacements,
    ''' 4-5 shear forces, 6-7 moments, 8 reactions, as the slab colours its nodes).</summary>
    Public Function getminValue() As Double
        Select Case SLabFEMresults
            Case 1 : Return Dxmin
            Case 2 : Return Dymin
            Case 3 : Return Dzmin
            Case 4 : Return q1min
            Case 5 : Return q2min
            Case 6 : Return m11min
            Case 7 : Return m22min
            Case 8 : Return Recmin
        End Select
        Return 0
    End Function

    ''' <summary>Upper end of the colour bar for the slab result that SLabFEMresults selects.</summary>
    Public Function getmaxValue() As Double
        Select Case SLabFEMresults
            Case 1 : Return Dxmax
            Case 2 : Return Dymax
            Case 3 : Return Dzmax
            Case 4 : Return q1max
            Case 5 : Return q2max
            Case 6 : Return m11max
            Case 7 : Return m22max
            Case 8 : Return Recmax
        End Select
        Return 0
    End Function

    Private Shared Sub Range(ByRef values As List(Of Double), ByRef min As Double, ByRef max As Double)
        If values.Count = 0 Then min = 0 : max = 0 : Exit Sub
        min = values(0) : max = values(0)
        For Each v In values
            min = Math.Min(min, v) : max = Math.Max(max, v)
        Next
    End Sub

    ''' <summary>
    ''' Node values of the shear forces and moments: the mean of the values that the elements
    ''' meeting at the node give for it (corner 3 of an element is its Node1, 2 its Node2, 1 its Node3).
    ''' </summary>
    Public Sub SmoothingStresses(ByRef slabnodes As List(Of FEnode3D), ByRef slabElements As List(Of FElinearTriangle3D))
        Dim n As Integer = slabnodes.Count
        Dim count(Math.Max(n - 1, 0)) As Integer
        q1 = New List(Of Double)(New Double(n - 1) {})
        q2 = New List(Of Double)(New Double(n - 1) {})
        m11 = New List(Of Double)(New Double(n - 1) {})
        m22 = New List(Of Double)(New Double(n - 1) {})
        If Reaction.Count <> n Then Reaction = New List(Of Double)(New Double(n - 1) {})
        If n = 0 Then Exit Sub
        Dim firstId As Integer = slabnodes(0).id
        For Each el In slabElements
            Dim corners() As FEnode3D = {el.Node1, el.Node2, el.Node3}
            For k As Integer = 0 To 2
                Dim ix As Integer = corners(k).id - firstId
                Dim c As Integer = 3 - k
                If ix < 0 OrElse ix >= n Then Continue For
                q1(ix) += el.ShearForce1(c)
                q2(ix) += el.ShearForce2(c)
                m11(ix) += el.Membrane11(c)
                m22(ix) += el.Membrane22(c)
                count(ix) += 1
            Next
        Next
        For i As Integer = 0 To n - 1
            If count(i) > 1 Then
                q1(i) /= count(i) : q2(i) /= count(i)
                m11(i) /= count(i) : m22(i) /= count(i)
            End If
        Next
    End Sub

End Class
