''' <summary>
''' Holds one four-node quadrilateral element for result display. It keeps the corner coordinates,
''' arrays of per-corner results filled in by callers, and the coefficients of the bilinear map from
''' a reference square to the element. The constructor stores the corners and derives a1–a4 and
''' b1–b4, and allocateStressesandRotate then rewrites the force and moment arrays in place through
''' a fixed four-by-four corner mixing. PointInQuad tests whether a model point lies in the element,
''' and each GetValuesAtPoint function inverts the bilinear map to interpolate one array at that
''' point. The Plot routines project the corners to screen pixels and either outline the element or
''' fill it with a gradient coloured from the corner values.
''' </summary>
Public Class PlotterQuad
    ''' <summary>
    ''' Corner nodes in order i, j, k, l. The shape functions below place i at reference (-1,-1), j
    ''' at (1,-1), k at (1,1) and l at (-1,1), so the four nodes must follow each other around the
    ''' element's boundary.
    ''' </summary>
    Public Nodei As MeshNode
    Public nodej As MeshNode
    Public nodek As MeshNode
    Public nodel As MeshNode
    'primary outputs
    Public S11g(4) As Double 'SxGP,SxxGP
    Public S22g(4) As Double 'SyGP,SyyGP
    Public S12g(4) As Double 'TxyGP,SxyGP
    Public M11g(4) As Double 'MxGP,MxxGP
    Public M22g(4) As Double 'MyGP,MyyGP
    Public M12g(4) As Double 'MxyGP
    Public Q1g(4) As Double 'Qx
    Public Q2g(4) As Double 'Qy
    ''' <summary>
    ''' Dx and Dy shift the corners in PlotDeformedMesh. Dz and Rec are interpolated and
    ''' colour-plotted directly, with no extrapolation step applied to them.
    ''' </summary>
    Public Dx(4) As Double 'mx
    Public Dy(4) As Double 'my
    Public Dz(4) As Double 'mz
    Public Rec(4) As Double 'mRec
    Public Rx(4) As Double
    Public Ry(4) As Double
    Public Rz(4) As Double
    ''' <summary>
    ''' Coefficients of the bilinear map x = a1 + a2*n + a3*e + a4*n*e and y = b1 + b2*n + b3*e +
    ''' b4*n*e. They are set once in the constructor from the corner coordinates and read by every
    ''' GetValuesAtPoint function.
    ''' </summary>
    Public a1 As Double
    Public b1 As Double
    Public c1 As Double
    Public d1 As Double
    Public a2 As Double
    Public b2 As Double
    Public c2 As Double
    Public d2 As Double
    Public a3 As Double
    Public b3 As Double
    Public c3 As Double
    Public d3 As Double
    Public a4 As Double
    Public b4 As Double
    Public c4 As Double
    Public d4 As Double
    ''' <summary>
    ''' The parameters carry no declared type, so they arrive as Object and are converted when each
    ''' MeshNode is built; the coordinates are then read back from the nodes as Double.
    ''' </summary>
    Public Sub New(idi, xi, yi, idj, xj, yj,
                   idk, xk, yk, idl, xl, yl) 'input for one element
        Nodei = New MeshNode(idi, xi, yi, 0)
        nodej = New MeshNode(idj, xj, yj, 0)
        nodek = New MeshNode(idk, xk, yk, 0)
        nodel = New MeshNode(idl, xl, yl, 0)
        Dim x1 As Double = Nodei.x
        Dim x2 As Double = nodej.x
        Dim x3 As Double = nodek.x
        Dim x4 As Double = nodel.x
        Dim y1 As Double = Nodei.y
        Dim y2 As Double = nodej.y
        Dim y3 As Double = nodek.y
        Dim y4 As Double = nodel.y
        ' Each coefficient is the sum of the corner x values weighted by the signs of the matching
        ' shape-function term, divided by 4. Example: corners (0,0), (4,0), (3,2), (1,2) give a1 =
        ' 2, a2 = 1.5, a3 = 0, a4 = -0.5.
        a1 = x1 / 4 + x2 / 4 + x3 / 4 + x4 / 4
        a2 = x2 / 4 - x1 / 4 + x3 / 4 - x4 / 4
        a3 = x3 / 4 - x2 / 4 - x1 / 4 + x4 / 4
        a4 = x1 / 4 - x2 / 4 + x3 / 4 - x4 / 4
        ' Same pattern for y. The same trapezoid gives b1 = 1, b2 = 0, b3 = 1, b4 = 0, so the
        ' reference centre n = e = 0 maps to (2,1), the mean of the four corners.
        b1 = y1 / 4 + y2 / 4 + y3 / 4 + y4 / 4
        b2 = y2 / 4 - y1 / 4 + y3 / 4 - y4 / 4
        b3 = y3 / 4 - y2 / 4 - y1 / 4 + y4 / 4
        b4 = y1 / 4 - y2 / 4 + y3 / 4 - y4 / 4
    End Sub
    ''' <summary>
    ''' Runs the in-place corner mixing once on each of the eight force and moment arrays and leaves
    ''' Dx, Dy, Dz and Rec unchanged. Each routine overwrites its inputs, so calling this twice
    ''' applies the mixing twice. Plots and point queries made before the call show the caller's
    ''' original values.
    ''' </summary>
    Public Sub allocateStressesandRotate()
        extrapolateM11()
        extrapolateM22()
        extrapolateM12()
        extrapolateS11()
        extrapolateS22()
        extrapolateS12()
        extrapolateQ1()
        extrapolateQ2()
    End Sub
    ''' <summary>
    ''' Replaces the four corner values with fixed linear combinations: 1.732 times the value at the
    ''' same index, -0.732 times each of the two cyclically adjacent indices, and 0.366 times the
    ''' opposite index. Example: inputs (10, 0, 0, 0) become (17.32, -7.32, 3.66, -7.32).
    ''' </summary>
    Public Sub extrapolateM11()
        ' The originals are copied first because the four assignments below overwrite the same
        ' array. Reading M11g directly would feed already-updated values into the later rows.
        Dim ip(4) As Double
        ip(0) = M11g(0)
        ip(1) = M11g(1)
        ip(2) = M11g(2)
        ip(3) = M11g(3)
        M11g(0) = (1 + 0.732) * ip(0) - 0.732 * ip(1) + 0.366 * ip(2) - 0.732 * ip(3)
        M11g(1) = (-0.732) * ip(0) + (1 + 0.732) * ip(1) - 0.732 * ip(2) + 0.366 * ip(3)
        M11g(2) = 0.366 * ip(0) - 0.732 * ip(1) + (1 + 0.732) * ip(2) - 0.732 * ip(3)
        M11g(3) = (-0.732) * ip(0) + 0.366 * ip(1) - 0.732 * ip(2) + (1 + 0.732) * ip(3)
    End Sub
    ''' <summary>
    ''' Same corner mixing as extrapolateM11, applied to M12g, with the inputs copied to ip before
    ''' any slot is overwritten.
    ''' </summary>
    Public Sub extrapolateM12()
        Dim ip(4) As Double
        ip(0) = M12g(0)
        ip(1) = M12g(1)
        ip(2) = M12g(2)
        ip(3) = M12g(3)
        M12g(0) = (1 + 0.732) * ip(0) - 0.732 * ip(1) + 0.366 * ip(2) - 0.732 * ip(3)
        M12g(1) = (-0.732) * ip(0) + (1 + 0.732) * ip(1) - 0.732 * ip(2) + 0.366 * ip(3)
        M12g(2) = 0.366 * ip(0) - 0.732 * ip(1) + (1 + 0.732) * ip(2) - 0.732 * ip(3)
        M12g(3) = (-0.732) * ip(0) + 0.366 * ip(1) - 0.732 * ip(2) + (1 + 0.732) * ip(3)
    End Sub
    ''' <summary>
    ''' Same corner mixing, applied to M22g.
    ''' </summary>
    Public Sub extrapolateM22()
        Dim ip(4) As Double
        ip(0) = M22g(0)
        ip(1) = M22g(1)
        ip(2) = M22g(2)
        ip(3) = M22g(3)
        M22g(0) = (1 + 0.732) * ip(0) - 0.732 * ip(1) + 0.366 * ip(2) - 0.732 * ip(3)
        M22g(1) = (-0.732) * ip(0) + (1 + 0.732) * ip(1) - 0.732 * ip(2) + 0.366 * ip(3)
        M22g(2) = 0.366 * ip(0) - 0.732 * ip(1) + (1 + 0.732) * ip(2) - 0.732 * ip(3)
        M22g(3) = (-0.732) * ip(0) + 0.366 * ip(1) - 0.732 * ip(2) + (1 + 0.732) * ip(3)
    End Sub
    ''' <summary>
    ''' Same corner mixing, applied to S11g; the same index-0 input pattern (10, 0, 0, 0) again
    ''' yields (17.32, -7.32, 3.66, -7.32).
    ''' </summary>
    Public Sub extrapolateS11()
        Dim ip(4) As Double
        ip(0) = S11g(0)
        ip(1) = S11g(1)
        ip(2) = S11g(2)
        ip(3) = S11g(3)
        S11g(0) = (1 + 0.732) * ip(0) - 0.732 * ip(1) + 0.366 * ip(2) - 0.732 * ip(3)
        S11g(1) = (-0.732) * ip(0) + (1 + 0.732) * ip(1) - 0.732 * ip(2) + 0.366 * ip(3)
        S11g(2) = 0.366 * ip(0) - 0.732 * ip(1) + (1 + 0.732) * ip(2) - 0.732 * ip(3)
        S11g(3) = (-0.732) * ip(0) + 0.366 * ip(1) - 0.732 * ip(2) + (1 + 0.732) * ip(3)
    End Sub
    ''' <summary>
    ''' Same corner mixing, applied to S12g.
    ''' </summary>
    Public Sub extrapolateS12()
        Dim ip(4) As Double
        ip(0) = S12g(0)
        ip(1) = S12g(1)
        ip(2) = S12g(2)
        ip(3) = S12g(3)
        S12g(0) = (1 + 0.732) * ip(0) - 0.732 * ip(1) + 0.366 * ip(2) - 0.732 * ip(3)
        S12g(1) = (-0.732) * ip(0) + (1 + 0.732) * ip(1) - 0.732 * ip(2) + 0.366 * ip(3)
        S12g(2) = 0.366 * ip(0) - 0.732 * ip(1) + (1 + 0.732) * ip(2) - 0.732 * ip(3)
        S12g(3) = (-0.732) * ip(0) + 0.366 * ip(1) - 0.732 * ip(2) + (1 + 0.732) * ip(3)
    End Sub
    ''' <summary>
    ''' Same corner mixing, applied to S22g.
    ''' </summary>
    Public Sub extrapolateS22()
        Dim ip(4) As Double
        ip(0) = S22g(0)
        ip(1) = S22g(1)
        ip(2) = S22g(2)
        ip(3) = S22g(3)
        S22g(0) = (1 + 0.732) * ip(0) - 0.732 * ip(1) + 0.366 * ip(2) - 0.732 * ip(3)
        S22g(1) = (-0.732) * ip(0) + (1 + 0.732) * ip(1) - 0.732 * ip(2) + 0.366 * ip(3)
        S22g(2) = 0.366 * ip(0) - 0.732 * ip(1) + (1 + 0.732) * ip(2) - 0.732 * ip(3)
        S22g(3) = (-0.732) * ip(0) + 0.366 * ip(1) - 0.732 * ip(2) + (1 + 0.732) * ip(3)
    End Sub
    ''' <summary>
    ''' Same corner mixing, applied to Q1g.
    ''' </summary>
    Public Sub extrapolateQ1()
        Dim ip(4) As Double
        ip(0) = Q1g(0)
        ip(1) = Q1g(1)
        ip(2) = Q1g(2)
        ip(3) = Q1g(3)
        Q1g(0) = (1 + 0.732) * ip(0) - 0.732 * ip(1) + 0.366 * ip(2) - 0.732 * ip(3)
        Q1g(1) = (-0.732) * ip(0) + (1 + 0.732) * ip(1) - 0.732 * ip(2) + 0.366 * ip(3)
        Q1g(2) = 0.366 * ip(0) - 0.732 * ip(1) + (1 + 0.732) * ip(2) - 0.732 * ip(3)
        Q1g(3) = (-0.732) * ip(0) + 0.366 * ip(1) - 0.732 * ip(2) + (1 + 0.732) * ip(3)
    End Sub
    ''' <summary>
    ''' Same corner mixing, applied to Q2g; this is the last of the eight calls made by
    ''' allocateStressesandRotate.
    ''' </summary>
    Public Sub extrapolateQ2()
        Dim ip(4) As Double
        ip(0) = Q2g(0)
        ip(1) = Q2g(1)
        ip(2) = Q2g(2)
        ip(3) = Q2g(3)
        Q2g(0) = (1 + 0.732) * ip(0) - 0.732 * ip(1) + 0.366 * ip(2) - 0.732 * ip(3)
        Q2g(1) = (-0.732) * ip(0) + (1 + 0.732) * ip(1) - 0.732 * ip(2) + 0.366 * ip(3)
        Q2g(2) = 0.366 * ip(0) - 0.732 * ip(1) + (1 + 0.732) * ip(2) - 0.732 * ip(3)
        Q2g(3) = (-0.732) * ip(0) + 0.366 * ip(1) - 0.732 * ip(2) + (1 + 0.732) * ip(3)
    End Sub
    ''' <summary>
    ''' Splits the quadrilateral along the diagonal from node i to node k and tests the point
    ''' against triangle i-j-k, then triangle i-l-k, using barycentric weights. A point is inside a
    ''' triangle when all three weights are zero or more, so points on edges and corners count as
    ''' inside. The function returns a Boolean inside an Object because no return type is declared.
    ''' </summary>
    Public Function PointInQuad(vx, vy)
        ' ch2 is the weight of node i, ch3 below is the weight of node j, and ch4 is the weight of
        ' node k. The shared denominator is twice the signed area of triangle i-j-k. Example: for
        ' triangle (0,0), (4,0), (3,2) and point (2,1), the denominator is 8, ch2 = 0.375, ch3 =
        ' 0.125 and ch4 = 0.5, so the point is inside.
        Dim ch2 As Double = ((nodej.y - nodek.y) * (vx - nodek.x) + (nodek.x - nodej.x) * (vy - nodek.y)) / ((nodej.y - nodek.y) * (Nodei.x - nodek.x) + (nodek.x - nodej.x) * (Nodei.y - nodek.y))
        Dim ch3 As Double = ((nodek.y - Nodei.y) * (vx - nodek.x) + (Nodei.x - nodek.x) * (vy - nodek.y)) / ((nodej.y - nodek.y) * (Nodei.x - nodek.x) + (nodek.x - nodej.x) * (Nodei.y - nodek.y))
        ' If i, j and k are collinear the denominator is zero, and the weights come out as NaN or
        ' infinite. NaN fails every >= test below.
        Dim ch4 As Double = 1 - ch2 - ch3
        If (ch2 >= 0 And ch3 >= 0 And ch4 >= 0) Then
            Return True
        Else
            ' This test runs only when the first triangle rejects the point. Node l takes the
            ' place of node j: ch2 is again the weight of i, ch3 the weight of l and ch4 the
            ' weight of k.
            ch2 = ((nodel.y - nodek.y) * (vx - nodek.x) + (nodek.x - nodel.x) * (vy - nodek.y)) / ((nodel.y - nodek.y) * (Nodei.x - nodek.x) + (nodek.x - nodel.x) * (Nodei.y - nodek.y))
            ch3 = ((nodek.y - Nodei.y) * (vx - nodek.x) + (Nodei.x - nodek.x) * (vy - nodek.y)) / ((nodel.y - nodek.y) * (Nodei.x - nodek.x) + (nodek.x - nodel.x) * (Nodei.y - nodek.y))
            ch4 = 1 - ch2 - ch3
            If (ch2 >= 0 And ch3 >= 0 And ch4 >= 0) Then
                Return True
            Else
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' Inverts the bilinear map to find the reference coordinates (n, e) of the model point (vx,
    ''' vy), then blends the four M11g corner values with the bilinear shape functions. Eliminating
    ''' n from the x and y equations leaves alfa*e^2 + beta*e + gamma = 0. The code takes the root
    ''' with +Sqrt, and n follows back from the x equation.
    ''' </summary>
    Public Function GetValuesAtPointMxx(vx, vy)
        Dim val As Double
        Dim alfa As Double = Me.a4 * Me.b3 - Me.a3 * Me.b4
        Dim beta As Double = Me.a4 * Me.b1 - Me.a1 * Me.b4 + Me.a2 * Me.b3 - Me.a3 * Me.b2 + vx * Me.b4 - vy * Me.a4
        Dim gamma As Double = Me.a2 * Me.b1 - Me.a1 * Me.b2 + vx * Me.b2 - vy * Me.a2
        ' The division needs a nonzero alfa, that is a4*b3 different from a3*b4. For a
        ' parallelogram a4 and b4 are both 0, so alfa is 0 and e becomes NaN or infinite in Double
        ' arithmetic. Example with the trapezoid above and point (3,2): alfa = -0.5, beta = 2,
        ' gamma = -1.5 and the discriminant is 1, so e = 1.
        Dim e As Double = (-beta + Math.Sqrt(beta ^ 2 - 4 * alfa * gamma)) / (2 * alfa)
        ' Solves x = a1 + a2*n + a3*e + a4*n*e for n once e is known; in the example n = (3 - 2 -
        ' 0) / (1.5 - 0.5) = 1. The result is not finite when a2 + a4*e is 0.
        Dim n As Double = (vx - Me.a1 - Me.a3 * e) / (Me.a2 + Me.a4 * e)
        ' The four weights sum to 1 for any n and e. Each equals 1 at its own corner and 0 at the
        ' other three, so (n, e) = (1, 1) returns exactly the index-2 value for node k, and at the
        ' centre every weight is 0.25.
        Dim fi1 As Double = (1 - n) * (1 - e) / 4
        Dim fi2 As Double = (1 + n) * (1 - e) / 4
        Dim fi3 As Double = (1 + n) * (1 + e) / 4
        Dim fi4 As Double = (1 - n) * (1 + e) / 4
        ' Reads M11g as it stands, so the result depends on whether allocateStressesandRotate has
        ' already run.
        val = fi1 * M11g(0) + fi2 * M11g(1) + fi3 * M11g(2) + fi4 * M11g(3)
        Return val
    End Function
    ''' <summary>
    ''' Same inversion and blending as GetValuesAtPointMxx, applied to M22g.
    ''' </summary>
    Public Function GetValuesAtPointMyy(vx, vy)
        Dim val As Double
        Dim alfa As Double = Me.a4 * Me.b3 - Me.a3 * Me.b4
        Dim beta As Double = Me.a4 * Me.b1 - Me.a1 * Me.b4 + Me.a2 * Me.b3 - Me.a3 * Me.b2 + vx * Me.b4 - vy * Me.a4
        Dim gamma As Double = Me.a2 * Me.b1 - Me.a1 * Me.b2 + vx * Me.b2 - vy * Me.a2
        ' Same root choice and the same need for a nonzero alfa as in GetValuesAtPointMxx.
        Dim e As Double = (-beta + Math.Sqrt(beta ^ 2 - 4 * alfa * gamma)) / (2 * alfa)
        Dim n As Double = (vx - Me.a1 - Me.a3 * e) / (Me.a2 + Me.a4 * e)
        Dim fi1 As Double = (1 - n) * (1 - e) / 4
        Dim fi2 As Double = (1 + n) * (1 - e) / 4
        Dim fi3 As Double = (1 + n) * (1 + e) / 4
        Dim fi4 As Double = (1 - n) * (1 + e) / 4
        val = fi1 * M22g(0) + fi2 * M22g(1) + fi3 * M22g(2) + fi4 * M22g(3)
        Return val
    End Function
    ''' <summary>
    ''' Same inversion and blending, applied to Q1g.
    ''' </summary>
    Public Function GetValuesAtPointqx(vx, vy)
        Dim val As Double
        Dim alfa As Double = Me.a4 * Me.b3 - Me.a3 * Me.b4
        Dim beta As Double = Me.a4 * Me.b1 - Me.a1 * Me.b4 + Me.a2 * Me.b3 - Me.a3 * Me.b2 + vx * Me.b4 - vy * Me.a4
        Dim gamma As Double = Me.a2 * Me.b1 - Me.a1 * Me.b2 + vx * Me.b2 - vy * Me.a2
        Dim e As Double = (-beta + Math.Sqrt(beta ^ 2 - 4 * alfa * gamma)) / (2 * alfa)
        Dim n As Double = (vx - Me.a1 - Me.a3 * e) / (Me.a2 + Me.a4 * e)
        Dim fi1 As Double = (1 - n) * (1 - e) / 4
        Dim fi2 As Double = (1 + n) * (1 - e) / 4
        Dim fi3 As Double = (1 + n) * (1 + e) / 4
        Dim fi4 As Double = (1 - n) * (1 + e) / 4
        val = fi1 * Q1g(0) + fi2 * Q1g(1) + fi3 * Q1g(2) + fi4 * Q1g(3)
        Return val
    End Function
    ''' <summary>
    ''' Same inversion and blending, applied to Q2g.
    ''' </summary>
    Public Function GetValuesAtPointqy(vx, vy)
        Dim val As Double
        Dim alfa As Double = Me.a4 * Me.b3 - Me.a3 * Me.b4
        Dim beta As Double = Me.a4 * Me.b1 - Me.a1 * Me.b4 + Me.a2 * Me.b3 - Me.a3 * Me.b2 + vx * Me.b4 - vy * Me.a4
        Dim gamma As Double = Me.a2 * Me.b1 - Me.a1 * Me.b2 + vx * Me.b2 - vy * Me.a2
        Dim e As Double = (-beta + Math.Sqrt(beta ^ 2 - 4 * alfa * gamma)) / (2 * alfa)
        Dim n As Double = (vx - Me.a1 - Me.a3 * e) / (Me.a2 + Me.a4 * e)
        Dim fi1 As Double = (1 - n) * (1 - e) / 4
        Dim fi2 As Double = (1 + n) * (1 - e) / 4
        Dim fi3 As Double = (1 + n) * (1 + e) / 4
        Dim fi4 As Double = (1 - n) * (1 + e) / 4
        val = fi1 * Q2g(0) + fi2 * Q2g(1) + fi3 * Q2g(2) + fi4 * Q2g(3)
        Return val
    End Function
    ''' <summary>
    ''' Same inversion and blending, applied to Dz. No extrapolate routine touches Dz, so the
    ''' interpolation uses the values exactly as assigned.
    ''' </summary>
    Public Function GetValuesAtPointDz(vx, vy)
        Dim val As Double
        Dim alfa As Double = Me.a4 * Me.b3 - Me.a3 * Me.b4
        Dim beta As Double = Me.a4 * Me.b1 - Me.a1 * Me.b4 + Me.a2 * Me.b3 - Me.a3 * Me.b2 + vx * Me.b4 - vy * Me.a4
        Dim gamma As Double = Me.a2 * Me.b1 - Me.a1 * Me.b2 + vx * Me.b2 - vy * Me.a2
        Dim e As Double = (-beta + Math.Sqrt(beta ^ 2 - 4 * alfa * gamma)) / (2 * alfa)
        Dim n As Double = (vx - Me.a1 - Me.a3 * e) / (Me.a2 + Me.a4 * e)
        Dim fi1 As Double = (1 - n) * (1 - e) / 4
        Dim fi2 As Double = (1 + n) * (1 - e) / 4
        Dim fi3 As Double = (1 + n) * (1 + e) / 4
        Dim fi4 As Double = (1 - n) * (1 + e) / 4
        val = fi1 * Dz(0) + fi2 * Dz(1) + fi3 * Dz(2) + fi4 * Dz(3)
        Return val
    End Function
    ''' <summary>
    ''' Same inversion and blending, applied to Rec, which is also never rewritten in this class.
    ''' </summary>
    Public Function GetValuesAtPointReaction(vx, vy)
        Dim val As Double
        Dim alfa As Double = Me.a4 * Me.b3 - Me.a3 * Me.b4
        Dim beta As Double = Me.a4 * Me.b1 - Me.a1 * Me.b4 + Me.a2 * Me.b3 - Me.a3 * Me.b2 + vx * Me.b4 - vy * Me.a4
        Dim gamma As Double = Me.a2 * Me.b1 - Me.a1 * Me.b2 + vx * Me.b2 - vy * Me.a2
        Dim e As Double = (-beta + Math.Sqrt(beta ^ 2 - 4 * alfa * gamma)) / (2 * alfa)
        Dim n As Double = (vx - Me.a1 - Me.a3 * e) / (Me.a2 + Me.a4 * e)
        Dim fi1 As Double = (1 - n) * (1 - e) / 4
        Dim fi2 As Double = (1 + n) * (1 - e) / 4
        Dim fi3 As Double = (1 + n) * (1 + e) / 4
        Dim fi4 As Double = (1 - n) * (1 + e) / 4
        val = fi1 * Rec(0) + fi2 * Rec(1) + fi3 * Rec(2) + fi4 * Rec(3)
        Return val
    End Function
    ''' <summary>
    ''' Draws the element outline in black at its undeformed position. Each corner maps to pixels as
    ''' X = Myxo + (x - Myg.XPage) * Sclp and Y = Myyo + (Myg.YPage - y) * Sclp. The subtraction in
    ''' Y flips the axis so a larger model y appears higher on screen. Example: with Myxo = 50, Myyo
    ''' = 400, XPage = 0, YPage = 10 and Sclp = 20, model point (3, 2) lands at pixel (110, 560).
    ''' </summary>
    Public Sub PlotOriginal(Myxo, Myyo, Myg, Sclp, g)
        ' Point holds integer coordinates, so each computed position is rounded to a whole pixel
        ' when stored.
        Dim ptsi(0 To 5 - 1) As Point
        ptsi(0).X = Myxo + (Nodei.x - Myg.XPage) * Sclp
        ptsi(0).Y = Myyo + (Myg.YPage - Nodei.y) * Sclp
        ptsi(1).X = Myxo + (nodej.x - Myg.XPage) * Sclp
        ptsi(1).Y = Myyo + (Myg.YPage - nodej.y) * Sclp
        ptsi(2).X = Myxo + (nodek.x - Myg.XPage) * Sclp
        ptsi(2).Y = Myyo + (Myg.YPage - nodek.y) * Sclp
        ptsi(3).X = Myxo + (nodel.x - Myg.XPage) * Sclp
        ptsi(3).Y = Myyo + (Myg.YPage - nodel.y) * Sclp
        Dim myPath As New Drawing2D.GraphicsPath
        myPath.AddLines(ptsi)
        ' Closes the figure back to its first point so the drawn outline is a closed shape.
        myPath.CloseFigure()
        g.drawPath(Pens.Black, myPath)
    End Sub
    ''' <summary>
    ''' Draws the outline in slate grey, with each corner shifted by its Dx and Dy values multiplied
    ''' by scale before the same screen mapping as PlotOriginal. The Dy shift is subtracted inside
    ''' the Y term because of the axis flip. Example: scale = 100 and Dx(0) = 0.01 move node i one
    ''' model unit right, which is Sclp pixels on screen.
    ''' </summary>
    Public Sub PlotDeformedMesh(Myxo, Myyo, Myg, Sclp, g, scale)
        Dim ptsi(0 To 5 - 1) As Point
        ptsi(0).X = Myxo + (Nodei.x + scale * Dx(0) - Myg.XPage) * Sclp
        ptsi(0).Y = Myyo + (Myg.YPage - Nodei.y - scale * Dy(0)) * Sclp
        ptsi(1).X = Myxo + (nodej.x + scale * Dx(1) - Myg.XPage) * Sclp
        ptsi(1).Y = Myyo + (Myg.YPage - nodej.y - scale * Dy(1)) * Sclp
        ptsi(2).X = Myxo + (nodek.x + scale * Dx(2) - Myg.XPage) * Sclp
        ptsi(2).Y = Myyo + (Myg.YPage - nodek.y - scale * Dy(2)) * Sclp
        ptsi(3).X = Myxo + (nodel.x + scale * Dx(3) - Myg.XPage) * Sclp
        ptsi(3).Y = Myyo + (Myg.YPage - nodel.y - scale * Dy(3)) * Sclp
        Dim myPath As New Drawing2D.GraphicsPath
        myPath.AddLines(ptsi)
        myPath.CloseFigure()
        g.drawPath(Pens.SlateGray, myPath)
    End Sub
    ''' <summary>
    ''' Fills the element with a path gradient. Each corner takes the colour ColorMath.getColor
    ''' returns for its Dx value within dxmin..dxmax. The centre takes the colour of the average of
    ''' the four corners.
    ''' </summary>
    Public Sub PlotDx(Myxo, Myyo, Myg, Sclp, g, dxmin, dxmax)
        Dim ptsi(0 To 5 - 1) As Point
        ptsi(0).X = Myxo + (Nodei.x - Myg.XPage) * Sclp
        ptsi(0).Y = Myyo + (Myg.YPage - Nodei.y) * Sclp
        ptsi(1).X = Myxo + (nodej.x - Myg.XPage) * Sclp
        ptsi(1).Y = Myyo + (Myg.YPage - nodej.y) * Sclp
        ptsi(2).X = Myxo + (nodek.x - Myg.XPage) * Sclp
        ptsi(2).Y = Myyo + (Myg.YPage - nodek.y) * Sclp
        ptsi(3).X = Myxo + (nodel.x - Myg.XPage) * Sclp
        ptsi(3).Y = Myyo + (Myg.YPage - nodel.y) * Sclp
        Dim myPath As New Drawing2D.GraphicsPath
        myPath.AddLines(ptsi)
        myPath.CloseFigure()
        ' Any exception from building the brush, computing colours or filling is caught and
        ' discarded. An element that fails is left unfilled, and the caller carries on with the
        ' remaining elements.
        Try
            Dim myBrush As New Drawing2D.PathGradientBrush(myPath)
            Dim myColors() As Color
            ReDim myColors(0 To 5 - 1)
            myColors(0) = ColorMath.getColor(Dx(0), dxmin, dxmax, False)
            myColors(1) = ColorMath.getColor(Dx(1), dxmin, dxmax, False)
            myColors(2) = ColorMath.getColor(Dx(2), dxmin, dxmax, False)
            myColors(3) = ColorMath.getColor(Dx(3), dxmin, dxmax, False)
            ' Centre colour example: corner values 1, 2, 3 and 6 average to 3, which is the value
            ' passed to getColor for the centre.
            myBrush.CenterColor = ColorMath.getColor((Dx(0) + Dx(1) + Dx(2) + Dx(3)) / 4, dxmin, dxmax, False)
            myBrush.SurroundColors = myColors
            g.fillPath(myBrush, myPath)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same gradient fill as PlotDx, coloured from Dy within dymin..dymax, with failures likewise
    ''' swallowed.
    ''' </summary>
    Public Sub PlotDy(Myxo, Myyo, Myg, Sclp, g, dymin, dymax)
        Dim ptsi(0 To 5 - 1) As Point
        ptsi(0).X = Myxo + (Nodei.x - Myg.XPage) * Sclp
        ptsi(0).Y = Myyo + (Myg.YPage - Nodei.y) * Sclp
        ptsi(1).X = Myxo + (nodej.x - Myg.XPage) * Sclp
        ptsi(1).Y = Myyo + (Myg.YPage - nodej.y) * Sclp
        ptsi(2).X = Myxo + (nodek.x - Myg.XPage) * Sclp
        ptsi(2).Y = Myyo + (Myg.YPage - nodek.y) * Sclp
        ptsi(3).X = Myxo + (nodel.x - Myg.XPage) * Sclp
        ptsi(3).Y = Myyo + (Myg.YPage - nodel.y) * Sclp
        Dim myPath As New Drawing2D.GraphicsPath
        myPath.AddLines(ptsi)
        myPath.CloseFigure()
        Try
            Dim myBrush As New Drawing2D.PathGradientBrush(myPath)
            Dim myColors() As Color
            ReDim myColors(0 To 5 - 1)
            myColors(0) = ColorMath.getColor(Dy(0), dymin, dymax, False)
            myColors(1) = ColorMath.getColor(Dy(1), dymin, dymax, False)
            myColors(2) = ColorMath.getColor(Dy(2), dymin, dymax, False)
            myColors(3) = ColorMath.getColor(Dy(3), dymin, dymax, False)
            myBrush.CenterColor = ColorMath.getColor((Dy(0) + Dy(1) + Dy(2) + Dy(3)) / 4, dymin, dymax, False)
            myBrush.SurroundColors = myColors
            g.fillPath(myBrush, myPath)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same gradient fill, coloured from Dz. Unlike every other fill routine in this class, it
    ''' passes True as the last argument to ColorMath.getColor.
    ''' </summary>
    Public Sub PlotDz(Myxo, Myyo, Myg, Sclp, g, dzmin, dzmax)
        Dim ptsi(0 To 5 - 1) As Point
        ptsi(0).X = Myxo + (Nodei.x - Myg.XPage) * Sclp
        ptsi(0).Y = Myyo + (Myg.YPage - Nodei.y) * Sclp
        ptsi(1).X = Myxo + (nodej.x - Myg.XPage) * Sclp
        ptsi(1).Y = Myyo + (Myg.YPage - nodej.y) * Sclp
        ptsi(2).X = Myxo + (nodek.x - Myg.XPage) * Sclp
        ptsi(2).Y = Myyo + (Myg.YPage - nodek.y) * Sclp
        ptsi(3).X = Myxo + (nodel.x - Myg.XPage) * Sclp
        ptsi(3).Y = Myyo + (Myg.YPage - nodel.y) * Sclp
        Dim myPath As New Drawing2D.GraphicsPath
        myPath.AddLines(ptsi)
        myPath.CloseFigure()
        Try
            Dim myBrush As New Drawing2D.PathGradientBrush(myPath)
            Dim myColors() As Color
            ReDim myColors(0 To 5 - 1)
            myColors(0) = ColorMath.getColor(Dz(0), dzmin, dzmax, True)
            myColors(1) = ColorMath.getColor(Dz(1), dzmin, dzmax, True)
            myColors(2) = ColorMath.getColor(Dz(2), dzmin, dzmax, True)
            myColors(3) = ColorMath.getColor(Dz(3), dzmin, dzmax, True)
            myBrush.CenterColor = ColorMath.getColor((Dz(0) + Dz(1) + Dz(2) + Dz(3)) / 4, dzmin, dzmax, True)
            myBrush.SurroundColors = myColors
            g.fillPath(myBrush, myPath)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same gradient fill, coloured from S11g. After allocateStressesandRotate the corner colours
    ''' show the mixed values rather than the caller's originals.
    ''' </summary>
    Public Sub PlotS11(Myxo, Myyo, Myg, Sclp, g, S11min, S11max)
        Dim ptsi(0 To 5 - 1) As Point
        ptsi(0).X = Myxo + (Nodei.x - Myg.XPage) * Sclp
        ptsi(0).Y = Myyo + (Myg.YPage - Nodei.y) * Sclp
        ptsi(1).X = Myxo + (nodej.x - Myg.XPage) * Sclp
        ptsi(1).Y = Myyo + (Myg.YPage - nodej.y) * Sclp
        ptsi(2).X = Myxo + (nodek.x - Myg.XPage) * Sclp
        ptsi(2).Y = Myyo + (Myg.YPage - nodek.y) * Sclp
        ptsi(3).X = Myxo + (nodel.x - Myg.XPage) * Sclp
        ptsi(3).Y = Myyo + (Myg.YPage - nodel.y) * Sclp
        Dim myPath As New Drawing2D.GraphicsPath
        myPath.AddLines(ptsi)
        myPath.CloseFigure()
        Try
            Dim myBrush As New Drawing2D.PathGradientBrush(myPath)
            Dim myColors() As Color
            ReDim myColors(0 To 5 - 1)
            myColors(0) = ColorMath.getColor(S11g(0), S11min, S11max, False)
            myColors(1) = ColorMath.getColor(S11g(1), S11min, S11max, False)
            myColors(2) = ColorMath.getColor(S11g(2), S11min, S11max, False)
            myColors(3) = ColorMath.getColor(S11g(3), S11min, S11max, False)
            myBrush.CenterColor = ColorMath.getColor((S11g(0) + S11g(1) + S11g(2) + S11g(3)) / 4, S11min, S11max, False)
            myBrush.SurroundColors = myColors
            g.fillPath(myBrush, myPath)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same gradient fill, coloured from S22g within Smin..Smax.
    ''' </summary>
    Public Sub PlotS22(Myxo, Myyo, Myg, Sclp, g, Smin, Smax)
        Dim ptsi(0 To 5 - 1) As Point
        ptsi(0).X = Myxo + (Nodei.x - Myg.XPage) * Sclp
        ptsi(0).Y = Myyo + (Myg.YPage - Nodei.y) * Sclp
        ptsi(1).X = Myxo + (nodej.x - Myg.XPage) * Sclp
        ptsi(1).Y = Myyo + (Myg.YPage - nodej.y) * Sclp
        ptsi(2).X = Myxo + (nodek.x - Myg.XPage) * Sclp
        ptsi(2).Y = Myyo + (Myg.YPage - nodek.y) * Sclp
        ptsi(3).X = Myxo + (nodel.x - Myg.XPage) * Sclp
        ptsi(3).Y = Myyo + (Myg.YPage - nodel.y) * Sclp
        Dim myPath As New Drawing2D.GraphicsPath
        myPath.AddLines(ptsi)
        myPath.CloseFigure()
        Try
            Dim myBrush As New Drawing2D.PathGradientBrush(myPath)
            Dim myColors() As Color
            ReDim myColors(0 To 5 - 1)
            myColors(0) = ColorMath.getColor(S22g(0), Smin, Smax, False)
            myColors(1) = ColorMath.getColor(S22g(1), Smin, Smax, False)
            myColors(2) = ColorMath.getColor(S22g(2), Smin, Smax, False)
            myColors(3) = ColorMath.getColor(S22g(3), Smin, Smax, False)
            myBrush.CenterColor = ColorMath.getColor((S22g(0) + S22g(1) + S22g(2) + S22g(3)) / 4, Smin, Smax, False)
            myBrush.SurroundColors = myColors
            g.fillPath(myBrush, myPath)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same gradient fill, coloured from S12g within Smin..Smax.
    ''' </summary>
    Public Sub PlotS12(Myxo, Myyo, Myg, Sclp, g, Smin, Smax)
        Dim ptsi(0 To 5 - 1) As Point
        ptsi(0).X = Myxo + (Nodei.x - Myg.XPage) * Sclp
        ptsi(0).Y = Myyo + (Myg.YPage - Nodei.y) * Sclp
        ptsi(1).X = Myxo + (nodej.x - Myg.XPage) * Sclp
        ptsi(1).Y = Myyo + (Myg.YPage - nodej.y) * Sclp
        ptsi(2).X = Myxo + (nodek.x - Myg.XPage) * Sclp
        ptsi(2).Y = Myyo + (Myg.YPage - nodek.y) * Sclp
        ptsi(3).X = Myxo + (nodel.x - Myg.XPage) * Sclp
        ptsi(3).Y = Myyo + (Myg.YPage - nodel.y) * Sclp
        Dim myPath As New Drawing2D.GraphicsPath
        myPath.AddLines(ptsi)
        myPath.CloseFigure()
        Try
            Dim myBrush As New Drawing2D.PathGradientBrush(myPath)
            Dim myColors() As Color
            ReDim myColors(0 To 5 - 1)
            myColors(0) = ColorMath.getColor(S12g(0), Smin, Smax, False)
            myColors(1) = ColorMath.getColor(S12g(1), Smin, Smax, False)
            myColors(2) = ColorMath.getColor(S12g(2), Smin, Smax, False)
            myColors(3) = ColorMath.getColor(S12g(3), Smin, Smax, False)
            myBrush.CenterColor = ColorMath.getColor((S12g(0) + S12g(1) + S12g(2) + S12g(3)) / 4, Smin, Smax, False)
            myBrush.SurroundColors = myColors
            g.fillPath(myBrush, myPath)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same gradient fill, coloured from M11g. These are the same corner values that
    ''' GetValuesAtPointMxx blends.
    ''' </summary>
    Public Sub Plotm11(Myxo, Myyo, Myg, Sclp, g, Smin, Smax)
        Dim ptsi(0 To 5 - 1) As Point
        ptsi(0).X = Myxo + (Nodei.x - Myg.XPage) * Sclp
        ptsi(0).Y = Myyo + (Myg.YPage - Nodei.y) * Sclp
        ptsi(1).X = Myxo + (nodej.x - Myg.XPage) * Sclp
        ptsi(1).Y = Myyo + (Myg.YPage - nodej.y) * Sclp
        ptsi(2).X = Myxo + (nodek.x - Myg.XPage) * Sclp
        ptsi(2).Y = Myyo + (Myg.YPage - nodek.y) * Sclp
        ptsi(3).X = Myxo + (nodel.x - Myg.XPage) * Sclp
        ptsi(3).Y = Myyo + (Myg.YPage - nodel.y) * Sclp
        Dim myPath As New Drawing2D.GraphicsPath
        myPath.AddLines(ptsi)
        myPath.CloseFigure()
        Try
            Dim myBrush As New Drawing2D.PathGradientBrush(myPath)
            Dim myColors() As Color
            ReDim myColors(0 To 5 - 1)
            myColors(0) = ColorMath.getColor(M11g(0), Smin, Smax, False)
            myColors(1) = ColorMath.getColor(M11g(1), Smin, Smax, False)
            myColors(2) = ColorMath.getColor(M11g(2), Smin, Smax, False)
            myColors(3) = ColorMath.getColor(M11g(3), Smin, Smax, False)
            myBrush.CenterColor = ColorMath.getColor((M11g(0) + M11g(1) + M11g(2) + M11g(3)) / 4, Smin, Smax, False)
            myBrush.SurroundColors = myColors
            g.fillPath(myBrush, myPath)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same gradient fill, coloured from M22g, matching the values blended by GetValuesAtPointMyy.
    ''' </summary>
    Public Sub Plotm22(Myxo, Myyo, Myg, Sclp, g, Smin, Smax)
        Dim ptsi(0 To 5 - 1) As Point
        ptsi(0).X = Myxo + (Nodei.x - Myg.XPage) * Sclp
        ptsi(0).Y = Myyo + (Myg.YPage - Nodei.y) * Sclp
        ptsi(1).X = Myxo + (nodej.x - Myg.XPage) * Sclp
        ptsi(1).Y = Myyo + (Myg.YPage - nodej.y) * Sclp
        ptsi(2).X = Myxo + (nodek.x - Myg.XPage) * Sclp
        ptsi(2).Y = Myyo + (Myg.YPage - nodek.y) * Sclp
        ptsi(3).X = Myxo + (nodel.x - Myg.XPage) * Sclp
        ptsi(3).Y = Myyo + (Myg.YPage - nodel.y) * Sclp
        Dim myPath As New Drawing2D.GraphicsPath
        myPath.AddLines(ptsi)
        myPath.CloseFigure()
        Try
            Dim myBrush As New Drawing2D.PathGradientBrush(myPath)
            Dim myColors() As Color
            ReDim myColors(0 To 5 - 1)
            myColors(0) = ColorMath.getColor(M22g(0), Smin, Smax, False)
            myColors(1) = ColorMath.getColor(M22g(1), Smin, Smax, False)
            myColors(2) = ColorMath.getColor(M22g(2), Smin, Smax, False)
            myColors(3) = ColorMath.getColor(M22g(3), Smin, Smax, False)
            myBrush.CenterColor = ColorMath.getColor((M22g(0) + M22g(1) + M22g(2) + M22g(3)) / 4, Smin, Smax, False)
            myBrush.SurroundColors = myColors
            g.fillPath(myBrush, myPath)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same gradient fill, coloured from M12g within Smin..Smax.
    ''' </summary>
    Public Sub Plotm12(Myxo, Myyo, Myg, Sclp, g, Smin, Smax)
        Dim ptsi(0 To 5 - 1) As Point
        ptsi(0).X = Myxo + (Nodei.x - Myg.XPage) * Sclp
        ptsi(0).Y = Myyo + (Myg.YPage - Nodei.y) * Sclp
        ptsi(1).X = Myxo + (nodej.x - Myg.XPage) * Sclp
        ptsi(1).Y = Myyo + (Myg.YPage - nodej.y) * Sclp
        ptsi(2).X = Myxo + (nodek.x - Myg.XPage) * Sclp
        ptsi(2).Y = Myyo + (Myg.YPage - nodek.y) * Sclp
        ptsi(3).X = Myxo + (nodel.x - Myg.XPage) * Sclp
        ptsi(3).Y = Myyo + (Myg.YPage - nodel.y) * Sclp
        Dim myPath As New Drawing2D.GraphicsPath
        myPath.AddLines(ptsi)
        myPath.CloseFigure()
        Try
            Dim myBrush As New Drawing2D.PathGradientBrush(myPath)
            Dim myColors() As Color
            ReDim myColors(0 To 5 - 1)
            myColors(0) = ColorMath.getColor(M12g(0), Smin, Smax, False)
            myColors(1) = ColorMath.getColor(M12g(1), Smin, Smax, False)
            myColors(2) = ColorMath.getColor(M12g(2), Smin, Smax, False)
            myColors(3) = ColorMath.getColor(M12g(3), Smin, Smax, False)
            myBrush.CenterColor = ColorMath.getColor((M12g(0) + M12g(1) + M12g(2) + M12g(3)) / 4, Smin, Smax, False)
            myBrush.SurroundColors = myColors
            g.fillPath(myBrush, myPath)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same gradient fill, coloured from Q1g, matching the values blended by GetValuesAtPointqx.
    ''' </summary>
    Public Sub PlotQ1(Myxo, Myyo, Myg, Sclp, g, Smin, Smax)
        Dim ptsi(0 To 5 - 1) As Point
        ptsi(0).X = Myxo + (Nodei.x - Myg.XPage) * Sclp
        ptsi(0).Y = Myyo + (Myg.YPage - Nodei.y) * Sclp
        ptsi(1).X = Myxo + (nodej.x - Myg.XPage) * Sclp
        ptsi(1).Y = Myyo + (Myg.YPage - nodej.y) * Sclp
        ptsi(2).X = Myxo + (nodek.x - Myg.XPage) * Sclp
        ptsi(2).Y = Myyo + (Myg.YPage - nodek.y) * Sclp
        ptsi(3).X = Myxo + (nodel.x - Myg.XPage) * Sclp
        ptsi(3).Y = Myyo + (Myg.YPage - nodel.y) * Sclp
        Dim myPath As New Drawing2D.GraphicsPath
        myPath.AddLines(ptsi)
        myPath.CloseFigure()
        Try
            Dim myBrush As New Drawing2D.PathGradientBrush(myPath)
            Dim myColors() As Color
            ReDim myColors(0 To 5 - 1)
            myColors(0) = ColorMath.getColor(Q1g(0), Smin, Smax, False)
            myColors(1) = ColorMath.getColor(Q1g(1), Smin, Smax, False)
            myColors(2) = ColorMath.getColor(Q1g(2), Smin, Smax, False)
            myColors(3) = ColorMath.getColor(Q1g(3), Smin, Smax, False)
            myBrush.CenterColor = ColorMath.getColor((Q1g(0) + Q1g(1) + Q1g(2) + Q1g(3)) / 4, Smin, Smax, False)
            myBrush.SurroundColors = myColors
            g.fillPath(myBrush, myPath)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same gradient fill, coloured from Q2g, matching the values blended by GetValuesAtPointqy.
    ''' </summary>
    Public Sub PlotQ2(Myxo, Myyo, Myg, Sclp, g, Smin, Smax)
        Dim ptsi(0 To 5 - 1) As Point
        ptsi(0).X = Myxo + (Nodei.x - Myg.XPage) * Sclp
        ptsi(0).Y = Myyo + (Myg.YPage - Nodei.y) * Sclp
        ptsi(1).X = Myxo + (nodej.x - Myg.XPage) * Sclp
        ptsi(1).Y = Myyo + (Myg.YPage - nodej.y) * Sclp
        ptsi(2).X = Myxo + (nodek.x - Myg.XPage) * Sclp
        ptsi(2).Y = Myyo + (Myg.YPage - nodek.y) * Sclp
        ptsi(3).X = Myxo + (nodel.x - Myg.XPage) * Sclp
        ptsi(3).Y = Myyo + (Myg.YPage - nodel.y) * Sclp
        Dim myPath As New Drawing2D.GraphicsPath
        myPath.AddLines(ptsi)
        myPath.CloseFigure()
        Try
            Dim myBrush As New Drawing2D.PathGradientBrush(myPath)
            Dim myColors() As Color
            ReDim myColors(0 To 5 - 1)
            myColors(0) = ColorMath.getColor(Q2g(0), Smin, Smax, False)
            myColors(1) = ColorMath.getColor(Q2g(1), Smin, Smax, False)
            myColors(2) = ColorMath.getColor(Q2g(2), Smin, Smax, False)
            myColors(3) = ColorMath.getColor(Q2g(3), Smin, Smax, False)
            myBrush.CenterColor = ColorMath.getColor((Q2g(0) + Q2g(1) + Q2g(2) + Q2g(3)) / 4, Smin, Smax, False)
            myBrush.SurroundColors = myColors
            g.fillPath(myBrush, myPath)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same gradient fill, coloured from Rec within recmin..recmax. Rec is never altered in this
    ''' class, so the corner colours come straight from the assigned values.
    ''' </summary>
    Public Sub PlotRec(Myxo, Myyo, Myg, Sclp, g, recmin, recmax)
        Dim ptsi(0 To 5 - 1) As Point
        ptsi(0).X = Myxo + (Nodei.x - Myg.XPage) * Sclp
        ptsi(0).Y = Myyo + (Myg.YPage - Nodei.y) * Sclp
        ptsi(1).X = Myxo + (nodej.x - Myg.XPage) * Sclp
        ptsi(1).Y = Myyo + (Myg.YPage - nodej.y) * Sclp
        ptsi(2).X = Myxo + (nodek.x - Myg.XPage) * Sclp
        ptsi(2).Y = Myyo + (Myg.YPage - nodek.y) * Sclp
        ptsi(3).X = Myxo + (nodel.x - Myg.XPage) * Sclp
        ptsi(3).Y = Myyo + (Myg.YPage - nodel.y) * Sclp
        Dim myPath As New Drawing2D.GraphicsPath
        myPath.AddLines(ptsi)
        myPath.CloseFigure()
        Try
            Dim myBrush As New Drawing2D.PathGradientBrush(myPath)
            Dim myColors() As Color
            ReDim myColors(0 To 5 - 1)
            myColors(0) = ColorMath.getColor(Rec(0), recmin, recmax, False)
            myColors(1) = ColorMath.getColor(Rec(1), recmin, recmax, False)
            myColors(2) = ColorMath.getColor(Rec(2), recmin, recmax, False)
            myColors(3) = ColorMath.getColor(Rec(3), recmin, recmax, False)
            myBrush.CenterColor = ColorMath.getColor((Rec(0) + Rec(1) + Rec(2) + Rec(3)) / 4, recmin, recmax, False)
            myBrush.SurroundColors = myColors
            g.fillPath(myBrush, myPath)
        Catch ex As Exception
        End Try
    End Sub
End Class
