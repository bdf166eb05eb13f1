''' <summary>
''' Holds a two-node 3D Euler beam element, either elastic with explicit section constants or
''' inelastic with a fiber section id. Its end results (axial force, two shears, torque, two
''' moments) are stored as pairs indexed 0 at nodei and 1 at nodej. The element writes itself and
''' its uniform line load gw to a comma-separated stream, and can fold that load into the stored end
''' forces. Shear and moment along the span are rebuilt from the nodei values plus gw, and the
''' plotting methods draw them as diagrams offset along local axis n2 or n3.
''' AdjustForEquivalentWorkNodalLoads changes the stored arrays in place, so it should run once,
''' after the results are filled and before the span getters are read.
''' </summary>
Public Class FEbeamEuler3D
    Public eleid As Integer
    Public nodei As FEnode3D
    Public nodej As FEnode3D
    Public A As Double
    Public E As Double
    Public G As Double
    Public Iy As Double
    Public Iz As Double
    Public J As Double
    Public Mass As Double
    Public gw As Double
    Public Theta As Double
    ''' <summary>
    ''' The constructors assign 0 or 1, which converts to False or True; record uses it to choose
    ''' which line format to write.
    ''' </summary>
    Public IsInelastic As Boolean = 0
    ' Begin Inelastic behavior
    Public FiberSectionId As Integer = 0
    Public IntegrationType As Integer = 0
    Public NintegrationPoints As Integer = 5
    ''' <summary>
    ''' Each result array has two slots: index 0 for the nodei end and 1 for the nodej end, as
    ''' getValue pairs them with the node displacements.
    ''' </summary>
    Public N(1) As Double
    Public Q3(1) As Double
    Public Q2(1) As Double
    Public T(1) As Double
    Public M3(1) As Double
    Public M2(1) As Double
    Public Const N_ref As Double = 10.0
    ' End Inelastic behaviour
    Sub New(ByRef eleid As Integer, ByRef nodei As FEnode3D, ByRef nodej As FEnode3D,
            ByRef A As Double, ByRef E As Double, ByRef G As Double, ByRef Iy As Double, ByRef Iz As Double, ByRef J As Double, ByRef theta As Double, ByRef gw As Double)
        ' A, E, G, Iy, Iz and J are kept only on this elastic path. Neither constructor sets Mass,
        ' so it stays 0 until assigned from outside.
        IsInelastic = 0
        Me.eleid = eleid
        Me.nodei = nodei
        Me.nodej = nodej
        Me.A = A
        Me.E = E
        Me.G = G
        Me.Iy = Iy
        Me.Iz = Iz
        Me.J = J
        Me.Theta = theta
        Me.gw = gw
    End Sub
    Sub New(ByRef eleid As Integer, ByRef nodei As FEnode3D, ByRef nodej As FEnode3D,
           ByRef fibersectionid As Integer, ByRef theta As Double, ByRef gw As Double)
        ' This path leaves A, E, G and the inertias at 0 and relies on FiberSectionId instead.
        IsInelastic = 1
        Me.eleid = eleid
        Me.nodei = nodei
        Me.nodej = nodej
        Me.FiberSectionId = fibersectionid
        Me.Theta = theta
        Me.gw = gw
    End Sub
    ''' <summary>
    ''' Writes one line per element that refers to nodes by id. Double values become text through
    ''' string concatenation, which follows the current culture's number format.
    ''' </summary>
    Sub record(ByRef outputfile As IO.StreamWriter)
        If IsInelastic Then
            outputfile.WriteLine("FECBeam3DInelastic," & nodei.id & "," & nodej.id & "," & FiberSectionId & "," & Theta & "," & Mass & "," & NintegrationPoints & "," & IntegrationType)
        Else
            ' Field order differs from the constructor: E and G come before A here.
            outputfile.WriteLine("Beam3DEB," & nodei.id & "," & nodej.id & "," & E & "," & G & "," & A & "," & Iy & "," & Iz & "," & J & "," & Theta & "," & Mass)
        End If
    End Sub


    ''' <summary>
    ''' Adds the fixed-end reactions of a uniform load gw along global z to the stored end forces.
    ''' n2(2) and n3(2) are the z components of the local axes, so gw*n2(2) and gw*n3(2) are the
    ''' load parts across n2 and n3. A second call adds the correction again.
    ''' </summary>
    Sub AdjustForEquivalentWorkNodalLoads(ByRef n2() As Double, ByRef n3() As Double)
        Dim L As Double = Math.Sqrt((nodei.x - nodej.x) ^ 2 + (nodei.y - nodej.y) ^ 2 + (nodei.z - nodej.z) ^ 2)
        ' Each end takes half the span load, wL/2, with opposite signs at the two ends. For gw=2,
        ' n2(2)=1 and L=6, Q2(0) falls by 6 and Q2(1) rises by 6.
        Q2(0) -= Me.gw * n2(2) * L / 2.0
        Q2(1) += Me.gw * n2(2) * L / 2.0
        Q3(0) -= Me.gw * n3(2) * L / 2.0
        Q3(1) += Me.gw * n3(2) * L / 2.0
        ' The fixed-end moment wL^2/12 is subtracted at both ends with the same sign. With the
        ' numbers above, M3(0) and M3(1) each fall by 2*1*36/12 = 6.
        M2(0) -= Me.gw * n3(2) * L ^ 2.0 / 12.0
        M2(1) -= Me.gw * n3(2) * L ^ 2.0 / 12.0
        M3(0) -= Me.gw * n2(2) * L ^ 2.0 / 12.0
        M3(1) -= Me.gw * n2(2) * L ^ 2.0 / 12.0
    End Sub

    ''' <summary>
    ''' Writes the same load as two per-node records and leaves the stored forces unchanged.
    ''' </summary>
    Sub recordBodyLoad(ByRef outputfile As IO.StreamWriter, ByRef n2() As Double, ByRef n3() As Double)
        Dim L As Double = Math.Sqrt((nodei.x - nodej.x) ^ 2 + (nodei.y - nodej.y) ^ 2 + (nodei.z - nodej.z) ^ 2)
        ' Half of the total span load gw*L, with its sign flipped, goes to each node; for gw=2 and
        ' L=6 both nodes get -6.
        Dim Wx As Double = L * (-Me.gw) / 2.0
        Dim M2p As Double = -Me.gw * n3(2) * L ^ 2.0 / 12.0
        Dim M3p As Double = -Me.gw * n2(2) * L ^ 2.0 / 12.0
        Dim fcor(2) As Double

        ' The two fixed-end moments act about n2 and n3, so scaling each axis by its moment and
        ' summing gives the moment as a global x, y, z vector.
        fcor(0) = M2p * n2(0) + M3p * n3(0)
        fcor(1) = M2p * n2(1) + M3p * n3(1)
        fcor(2) = M2p * n2(2) + M3p * n3(2)
        outputfile.WriteLine("homogeneousloadAtNode," & nodei.id & "," & Wx & "," & fcor(0) & "," & fcor(1) & "," & fcor(2))
        ' The nodej record carries the negated moment vector, while Wx keeps the same sign at both
        ' nodes.
        outputfile.WriteLine("homogeneousloadAtNode," & nodej.id & "," & Wx & "," & -fcor(0) & "," & -fcor(1) & "," & -fcor(2))
    End Sub


    ''' <summary>
    ''' Gives the shear across n2 at distance L from nodei; here L is a position along the span, not
    ''' the element length. The value is linear in that distance.
    ''' </summary>
    Function getQ2(ByRef L As Double, ByRef n2() As Double)
        Return Q2(0) + Me.gw * n2(2) * (L)
    End Function

    ''' <summary>
    ''' Sums the nodei moment, the nodei shear times the distance, and the load term w*x^2/2. With
    ''' M3(0)=-6, Q2(0)=-6, w=2 and x=3 this gives -6-18+9 = -15.
    ''' </summary>
    Function getM3(ByRef L As Double, ByRef n2() As Double)
        Return M3(0) + Q2(0) * (L) + Me.gw * n2(2) * L ^ 2.0 / 2.0
    End Function

    Function getQ3(ByRef L As Double, ByRef n3() As Double)
        Return Q3(0) + Me.gw * n3(2) * (L)
    End Function

    ''' <summary>
    ''' Unlike getM3, the nodei moment enters with a minus sign here.
    ''' </summary>
    Function getM2(ByRef L As Double, ByRef n3() As Double)
        Return -M2(0) + Q3(0) * (L) + Me.gw * n3(2) * L ^ 2.0 / 2.0
    End Function

    ''' <summary>
    ''' Samples getQ2 at 11 points from x=0 to x=L in steps of L/10, seeded with the stored nodei
    ''' value. A peak between samples is only approximated. The other max/min methods repeat this
    ''' pattern with their own getter.
    ''' </summary>
    Function getQ2max(ByRef n2() As Double)
        Dim L As Double = Math.Sqrt((nodei.x - nodej.x) ^ 2 + (nodei.y - nodej.y) ^ 2 + (nodei.z - nodej.z) ^ 2)
        Dim v As Double = Q2(0)
        For i = 0 To 10
            v = Math.Max(v, getQ2(i * L / 10, n2))
        Next i
        Return (v)
    End Function

    Function getQ2min(ByRef n2() As Double)
        Dim L As Double = Math.Sqrt((nodei.x - nodej.x) ^ 2 + (nodei.y - nodej.y) ^ 2 + (nodei.z - nodej.z) ^ 2)
        Dim v As Double = Q2(0)
        For i = 0 To 10
            v = Math.Min(v, getQ2(i * L / 10, n2))
        Next i
        Return (v)
    End Function

    Function getQ3max(ByRef n3() As Double)
        Dim L As Double = Math.Sqrt((nodei.x - nodej.x) ^ 2 + (nodei.y - nodej.y) ^ 2 + (nodei.z - nodej.z) ^ 2)
        Dim v As Double = Q3(0)
        For i = 0 To 10
            v = Math.Max(v, getQ3(i * L / 10, n3))
        Next i
        Return (v)
    End Function

    Function getQ3min(ByRef n3() As Double)
        Dim L As Double = Math.Sqrt((nodei.x - nodej.x) ^ 2 + (nodei.y - nodej.y) ^ 2 + (nodei.z - nodej.z) ^ 2)
        Dim v As Double = Q3(0)
        For i = 0 To 10
            v = Math.Min(v, getQ3(i * L / 10, n3))
        Next i
        Return (v)
    End Function

    Function getM2max(ByRef n3() As Double)
        Dim L As Double = Math.Sqrt((nodei.x - nodej.x) ^ 2 + (nodei.y - nodej.y) ^ 2 + (nodei.z - nodej.z) ^ 2)
        Dim v As Double = M2(0)
        For i = 0 To 10
            v = Math.Max(v, getM2(i * L / 10, n3))
        Next i
        Return (v)
    End Function

    Function getM2min(ByRef n3() As Double)
        Dim L As Double = Math.Sqrt((nodei.x - nodej.x) ^ 2 + (nodei.y - nodej.y) ^ 2 + (nodei.z - nodej.z) ^ 2)
        Dim v As Double = M2(0)
        For i = 0 To 10
            v = Math.Min(v, getM2(i * L / 10, n3))
        Next i
        Return (v)
    End Function

    Function getM3max(ByRef n2() As Double)
        Dim L As Double = Math.Sqrt((nodei.x - nodej.x) ^ 2 + (nodei.y - nodej.y) ^ 2 + (nodei.z - nodej.z) ^ 2)
        Dim v As Double = M3(0)
        For i = 0 To 10
            v = Math.Max(v, getM3(i * L / 10, n2))
        Next i
        Return (v)
    End Function

    Function getM3min(ByRef n2() As Double)
        Dim L As Double = Math.Sqrt((nodei.x - nodej.x) ^ 2 + (nodei.y - nodej.y) ^ 2 + (nodei.z - nodej.z) ^ 2)
        Dim v As Double = M3(0)
        For i = 0 To 10
            v = Math.Min(v, getM3(i * L / 10, n2))
        Next i
        Return (v)
    End Function

    ''' <summary>
    ''' Copies the nodei and nodej values of the chosen result into v1 and v2. For an index outside
    ''' 0 to 11 neither is assigned, so the caller's values pass through unchanged.
    ''' </summary>
    Sub getValue(ByRef v1 As Double, ByRef v2 As Double, ByRef resIndex As Integer)
        ' resIndex=0 - Axial force N
        ' resIndex=1 - Shear force Vy
        ' resIndex=2 - Shear force Vz
        ' resIndex=3 - Torque T
        ' resIndex=4 - Bending moment M3
        ' resIndex=5 - Bending moment M2
        ' resIndex=6; 7 and 8 - Displacements ux, uy, uz
        ' resIndex=9; 10 and 11 - Rotations rx, ry, rz

        Select Case resIndex
            Case 0
                v1 = Me.N(0)
                v2 = Me.N(1)
            ' Index 1 maps to Q2 and index 2 to Q3, in line with the plotting methods, which draw
            ' index 2 along n3.
            Case 2
                v1 = Me.Q3(0)
                v2 = Me.Q3(1)
            Case 1
                v1 = Me.Q2(0)
                v2 = Me.Q2(1)
            Case 3
                v1 = Me.T(0)
                v2 = Me.T(1)
            Case 4
                v1 = Me.M3(0)
                v2 = Me.M3(1)
            Case 5
                v1 = Me.M2(0)
                v2 = Me.M2(1)
            ' Indices 6 to 11 read the node objects' current displacements and rotations, not
            ' arrays held by the element.
            Case 6
                v1 = Me.nodei.ux
                v2 = Me.nodej.ux
            Case 7
                v1 = Me.nodei.uy
                v2 = Me.nodej.uy
            Case 8
                v1 = Me.nodei.uz
                v2 = Me.nodej.uz
            Case 9
                v1 = Me.nodei.rx
                v2 = Me.nodej.rx
            Case 10
                v1 = Me.nodei.ry
                v2 = Me.nodej.ry
            Case 11
                v1 = Me.nodei.rz
                v2 = Me.nodej.rz
        End Select
    End Sub

    ''' <summary>
    ''' Builds one graphics object for the whole element: a baseline between the offset node
    ''' positions and a diagram edge displaced by value*scale along a local axis.
    ''' </summary>
    Function MNQplot(ByRef v1 As Double, ByRef v2 As Double, ByVal off1() As Double, ByVal off2() As Double, ByRef scale As Double, ByRef resIndex As Integer,
                       ByRef n1() As Double, ByRef n2() As Double, ByRef n3() As Double, ByRef color1 As Color, ByRef color2 As Color,
                       ByRef textMNQ As List(Of DigitalText), ByRef textMNQ_a As List(Of GenText3D), ByRef font As font3D) As GraphicsObjectInt
        '***********************************************
        '* Use this function to plot M,N,Q,T on beam   *
        '* Start                                       *
        '***********************************************
        Dim go1 As New GraphicsObjectInt
        '***********************************************
        '* End                                         *
        '***********************************************


        Dim xyz1(2) As Double
        xyz1(0) = nodei.x + off1(0)
        xyz1(1) = nodei.y + off1(1)
        xyz1(2) = nodei.z + off1(2)
        Dim xyz2(2) As Double
        xyz2(0) = nodej.x + off2(0)
        xyz2(1) = nodej.y + off2(1)
        xyz2(2) = nodej.z + off2(2)
        Dim n0() As Double
        ' Indices 2 and 5 are drawn along n3; every other index, including displacements, is drawn
        ' along n2.
        Select Case resIndex
            Case 0
                n0 = n2
            Case 1
                n0 = n2
            Case 2
                n0 = n3
            Case 3
                n0 = n2
            Case 4
                n0 = n2
            Case 5
                n0 = n3
            Case Else
                n0 = n2
        End Select

        Dim xyzr1(2) As Double
        xyzr1(0) = nodei.x + off1(0) + (v1 * scale * n0(0))
        xyzr1(1) = nodei.y + off1(1) + (v1 * scale * n0(1))
        xyzr1(2) = nodei.z + off1(2) + (v1 * scale * n0(2))
        Dim xyzr2(2) As Double
        xyzr2(0) = nodej.x + off2(0) + (v2 * scale * n0(0))
        xyzr2(1) = nodej.y + off2(1) + (v2 * scale * n0(1))
        xyzr2(2) = nodej.z + off2(2) + (v2 * scale * n0(2))
        ' Math.Sign returns 0 for zero. Equal signs, including both zero, give one trapezoid; a
        ' sign change or a single zero end takes the crossing branch.
        If (Math.Sign(v1) = Math.Sign(v2)) Then
            go1.CreateMNQ(xyz1, xyz2, xyzr1, xyzr2, color1, color2)
        Else
            ' Gives the fraction of the span where the line from v1 to v2 reaches zero. For v1=3
            ' and v2=-1, a=0.75, so f lies three quarters of the way from nodei. The denominator
            ' cannot be zero here, because the both-zero case takes the other branch.
            Dim a As Double = Math.Abs(v1) / (Math.Abs(v1) + Math.Abs(v2))
            Dim f(2) As Double
            f(0) = xyz1(0) + a * (xyz2(0) - xyz1(0))
            f(1) = xyz1(1) + a * (xyz2(1) - xyz1(1))
            f(2) = xyz1(2) + a * (xyz2(2) - xyz1(2))
            go1.CreateMNQCross(xyz1, xyz2, f, xyzr1, xyzr2, color1, color2)
        End If
        Return (go1)
    End Function

    ''' <summary>
    ''' Splits the element into ten equal segments and appends one graphics object per segment,
    ''' colouring each segment end by its value through beamresults.getColor.
    ''' </summary>
    Sub MNQplotMultiPoints(ByRef graphics As List(Of GraphicsObjectInt), ByRef beamresults As EulerBeamResults3D, ByRef v1 As Double, ByRef v2 As Double, ByVal off1() As Double, ByVal off2() As Double, ByRef scale As Double, ByRef resIndex As Integer,
                       ByRef n1() As Double, ByRef n2() As Double, ByRef n3() As Double, ByRef color1 As Color, ByRef color2 As Color,
                       ByRef textMNQ As List(Of DigitalText), ByRef textMNQ_a As List(Of GenText3D), ByRef font As font3D)
        '***********************************************
        '* Use this function to plot M,N,Q,T on beam   *
        '* Start                                       *
        '***********************************************

        '***********************************************
        '* End                                         *
        '***********************************************
        '* Defining local systems                      *
        '***********************************************
        ' n1, n2, n3 local systems
        '***********************************************

        Dim xyz1(2) As Double
        xyz1(0) = nodei.x + off1(0)
        xyz1(1) = nodei.y + off1(1)
        xyz1(2) = nodei.z + off1(2)
        Dim xyz2(2) As Double
        xyz2(0) = nodej.x + off2(0)
        xyz2(1) = nodej.y + off2(1)
        xyz2(2) = nodej.z + off2(2)
        Dim n0() As Double
        Select Case resIndex
            Case 0
                n0 = n2
            Case 1
                n0 = n2
            Case 2
                n0 = n3
            Case 3
                n0 = n2
            Case 4
                n0 = n2
            Case 5
                n0 = n3
            Case Else
                n0 = n2
        End Select

        Dim xyzr1(2) As Double
        xyzr1(0) = nodei.x + off1(0) + (v1 * scale * n0(0))
        xyzr1(1) = nodei.y + off1(1) + (v1 * scale * n0(1))
        xyzr1(2) = nodei.z + off1(2) + (v1 * scale * n0(2))
        Dim xyzr2(2) As Double
        xyzr2(0) = nodej.x + off2(0) + (v2 * scale * n0(0))
        xyzr2(1) = nodej.y + off2(1) + (v2 * scale * n0(1))
        xyzr2(2) = nodej.z + off2(2) + (v2 * scale * n0(2))
        ' Segment ix runs from x=ix*L/10 to (ix+1)*L/10, so the ten segments cover the whole
        ' element.
        For ix = 0 To 9

            '***********************************************
            '* Start                                       *
            '* Creating an instance of 3d graphics         *
            '* object, which will contain the data         *
            '* (vertices + faces + lines + colors + ...)   *
            '***********************************************
            Dim go1 As New GraphicsObjectInt

            Dim v10, v20 As Double
            Dim L As Double = Math.Sqrt((nodei.x - nodej.x) ^ 2 + (nodei.y - nodej.y) ^ 2 + (nodei.z - nodej.z) ^ 2)
            ' For indices 1, 2, 4 and 5 the segment ends come from the span formulas, which
            ' include gw, so v1 and v2 are not used and the diagram can curve. For L=6, segment
            ' ix=2 samples x=1.2 and x=1.8.
            Select Case resIndex
                Case 1
                    v10 = getQ2(L * ix / 10, n2)
                    v20 = getQ2(L * (ix + 1) / 10, n2)
                Case 2
                    v10 = getQ3(L * ix / 10, n3)
                    v20 = getQ3(L * (ix + 1) / 10, n3)
                Case 4
                    v10 = getM3(L * ix / 10, n2)
                    v20 = getM3(L * (ix + 1) / 10, n2)
                Case 5
                    v10 = getM2(L * ix / 10, n3)
                    v20 = getM2(L * (ix + 1) / 10, n3)
                ' Other results are interpolated linearly between v1 and v2; with v1=0 and v2=10,
                ' segment ix=3 runs from 3 to 4.
                Case Else
                    v10 = v1 + (v2 - v1) * ix / 10.0
                    v20 = v1 + (v2 - v1) * (ix + 1) / 10.0
            End Select

            Dim xyz10(), xyz20() As Double
            xyz10 = {xyz1(0) + ix * (xyz2(0) - xyz1(0)) / 10.0, xyz1(1) + ix * (xyz2(1) - xyz1(1)) / 10.0, xyz1(2) + ix * (xyz2(2) - xyz1(2)) / 10.0}
            xyz20 = {xyz1(0) + (ix + 1) * (xyz2(0) - xyz1(0)) / 10.0, xyz1(1) + (ix + 1) * (xyz2(1) - xyz1(1)) / 10.0, xyz1(2) + (ix + 1) * (xyz2(2) - xyz1(2)) / 10.0}

            Dim color10 = beamresults.getColor(v10, resIndex)
            Dim color20 = beamresults.getColor(v20, resIndex)

            Dim xyzr10() As Double = {xyz10(0) + (v10 * scale * n0(0)), xyz10(1) + (v10 * scale * n0(1)), xyz10(2) + (v10 * scale * n0(2))}
            Dim xyzr20() As Double = {xyz20(0) + (v20 * scale * n0(0)), xyz20(1) + (v20 * scale * n0(1)), xyz20(2) + (v20 * scale * n0(2))}


            ' Applies the same sign test per segment, so a zero inside a segment is placed by
            ' linear interpolation between its two sampled values.
            If (Math.Sign(v10) = Math.Sign(v20)) Then
                go1.CreateMNQ(xyz10, xyz20, xyzr10, xyzr20, color10, color20)
            Else
                Dim a As Double = Math.Abs(v10) / (Math.Abs(v10) + Math.Abs(v20))
                Dim f() As Double = {xyz10(0) + a * (xyz20(0) - xyz10(0)), xyz10(1) + a * (xyz20(1) - xyz10(1)), xyz10(2) + a * (xyz20(2) - xyz10(2))}
                go1.CreateMNQCross(xyz10, xyz20, f, xyzr10, xyzr20, color10, color20)
            End If
            ' The list is only appended to, so a second call for the same element adds ten more
            ' objects.
            graphics.Add(go1)

            '***********************************************
            '* End                                         *
            '***********************************************

        Next

        '***********************************************
        '* End                                         *
        '***********************************************
    End Sub
End Class
