' Represents a two-node cable (link) element in 3D that stores its end nodes, area and modulus,
' and writes itself as one text line. getValue picks a pair of end values by result index. MNQplot
' turns such a pair into a diagram drawn offset from the element axis, and it switches to a
' crossing shape when the two values differ in sign.
Imports DeepEx
Imports OpenTK
Imports OpenTK.Graphics.OpenGL
Public Class FEcable3D
    Public eleid As Integer
    Public nodei As FEnode3D, nodej As FEnode3D
    Public CrossSectionArea As Double ' Cross-sectional area
    Public YoungsModulus As Double ' Young's modulus

    ''' <summary>
    ''' Two entries, indices 0 and 1, hold the element force at node i and at node j, and getValue
    ''' returns them for result index 0.
    ''' </summary>
    Public ElementForces(1) As Double

    Public Sub New(ByRef eleid As Integer, ByRef nodei As FEnode3D, ByRef nodej As FEnode3D, ByRef A As Double, ByRef E As Double)
        Me.eleid = eleid
        Me.nodei = nodei
        Me.nodej = nodej
        Me.CrossSectionArea = A
        Me.YoungsModulus = E
    End Sub

    Public Sub record(ByRef outputfile As IO.StreamWriter)
        With outputfile
            ' The modulus is written before the area, which is the reverse of the constructor's A,
            ' E argument order.
            .WriteLine("link568 " & nodei.id & "," & nodej.id & "," & YoungsModulus & "," & CrossSectionArea)
        End With
    End Sub

    ''' <summary>
    ''' Index 0 gives the element forces, indices 1 to 5 give qNAN at both ends, and indices 6 to 11
    ''' give the end nodes' ux, uy, uz, rx, ry, rz; any other index leaves v1 and v2 as the caller
    ''' passed them.
    ''' </summary>
    Public Sub getValue(ByRef v1 As Double, ByRef v2 As Double, ByRef resIndex As Integer)

        If resIndex = 0 Then
            v1 = ElementForces(0)
            v2 = ElementForces(1)
        ElseIf resIndex = 1 Then

            v1 = qNAN
            v2 = qNAN
        ElseIf resIndex = 2 Then

            v1 = qNAN
            v2 = qNAN
        ElseIf resIndex = 3 Then

            v1 = qNAN
            v2 = qNAN
        ElseIf resIndex = 4 Then

            v1 = qNAN
            v2 = qNAN
        ElseIf resIndex = 5 Then

            v1 = qNAN
            v2 = qNAN
        ElseIf resIndex = 6 Then
            v1 = nodei.ux
            v2 = nodej.ux
        ElseIf resIndex = 7 Then

            v1 = nodei.uy
            v2 = nodej.uy

        ElseIf resIndex = 8 Then
            v1 = nodei.uz
            v2 = nodej.uz
        ElseIf resIndex = 9 Then
            v1 = nodei.rx
            v2 = nodej.rx
        ElseIf resIndex = 10 Then

            v1 = nodei.ry
            v2 = nodej.ry
        ElseIf resIndex = 11 Then

            v1 = nodei.rz
            v2 = nodej.rz
        End If
    End Sub

    Public Function MNQplot(ByRef v1 As Double, ByRef v2 As Double, ByVal off1() As Double, ByVal off2() As Double, ByRef scale As Double, ByRef resIndex As Integer, ByRef n1() As Double, ByRef n2() As Double, ByRef n3() As Double, ByRef color1 As Color, ByRef color2 As Color) As GraphicsObjectInt
        MNQplot = New GraphicsObjectInt
        Dim pi As Double() = {nodei.x + off1(0), nodei.y + off1(1), nodei.z + off1(2)}
        Dim pj As Double() = {nodej.x + off2(0), nodej.y + off2(1), nodej.z + off2(2)}
        Dim e2() As Double = {-n2(0), -n2(1), -n2(2)}
        ' Each diagram ordinate lies at value times scale along e2, which is the reversed n2
        ' direction.
        Dim pi2 As Double() = {nodei.x + off1(0) + v1 * scale * e2(0), nodei.y + off1(1) + v1 * scale * e2(1), nodei.z + off1(2) + v1 * scale * e2(2)}
        Dim pj2 As Double() = {nodej.x + off2(0) + v2 * scale * e2(0), nodej.y + off2(1) + v2 * scale * e2(1), nodej.z + off2(2) + v2 * scale * e2(2)}

        ' --- NUOVA LOGICA DI DISEGNO ---
        If Math.Sign(v1) = Math.Sign(v2) Then

            MNQplot.CreateMNQ(pi, pj, pi2, pj2, color1, color2)
        Else

            ' The zero crossing comes from linear interpolation: v1 = 3 and v2 = -1 give ratio
            ' 0.75, so pnull lies three quarters of the way from pi to pj. Math.Sign(0) is 0, so a
            ' single zero end also reaches this branch, and pnull then falls on that end.
            Dim ratio As Double = Math.Abs(v1) / (Math.Abs(v1) + Math.Abs(v2))
            Dim pnull() As Double = {pi(0) + ratio * (pj(0) - pi(0)), pi(1) + ratio * (pj(1) - pi(1)), pi(2) + ratio * (pj(2) - pi(2))}
            ' Chiamo la nuova funzione per il doppio triangolo
            MNQplot.CreateMNQCross(pi, pj, pnull, pi2, pj2, color1, color2)
        End If
    End Function

End Class
