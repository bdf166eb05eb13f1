''' <summary>
''' Stores one triangular element of a TriangleNet mesh with its result arrays, and reads those
''' results back at any point. The constructor builds three corner vertices, tags them with their
''' ids and places gaussPoint. Elsewhere, the arrays are filled; the methods here use only slots 0
''' to 3. The extrapolate methods overwrite slots 1, 0 and 3 in place, so each should run once per
''' filled result set, since a second call reweights values that have already changed. Every point
''' method computes the same barycentric weights, pairing Nodei with slot 1, SecondNode with slot 0
''' and nodek with slot 3.
''' </summary>
Public Class ResultTriangle
    Public triangleid As Integer
    Public Nodei As TriangleNet.Geometry.Vertex
    Public SecondNode As TriangleNet.Geometry.Vertex
    Public nodek As TriangleNet.Geometry.Vertex
    Public gaussPoint As TriangleNet.Geometry.Vertex
    ''' <summary>
    ''' These three ids are only stored; no method in this class reads them.
    ''' </summary>
    Public LNodeId As Integer
    Public MNodeId As Integer
    Public NNodeId As Integer
    Public active As Boolean
    Public activeWater As Boolean
    Public isYielding As Boolean
    Public state(1) As Integer
    Public undrained As Boolean
    ''' <summary>
    ''' Each of these arrays has 15 slots, but only slots 0 to 3 are used here: slots 1, 0 and 3
    ''' hold corner values, and slot 2 holds the mean written during extrapolation.
    ''' </summary>
    Public Sxx(14) As Double
    Public Szz(14) As Double
    Public SzzTotal(14) As Double
    Public Sxz(14) As Double
    Public ux(14) As Double
    Public uz(14) As Double
    Public Head(14) As Double
    Public Pressure(14) As Double
    Public PressureUn(14) As Double
    ''' <summary>
    ''' Pexces has two more slots than the other result arrays, and nothing in this class reads it.
    ''' </summary>
    Public Pexces(16) As Double
    Public qx(14) As Double
    Public qy(14) As Double
    Public qabs(14) As Double
    Public lodeAngle(14) As Double
    Public failRatio(14) As Double

    ''' <summary>
    ''' The parameters have no type, so they arrive as Object and are converted when passed to
    ''' Vertex or assigned to the typed fields.
    ''' </summary>
    Sub New(triangleid, idi, xi, yi, idj, xj, yj, idk, xk, yk, idl, idm, idn, Optional active = True, Optional activeWater = True, Optional undrained = False)
        Me.triangleid = triangleid

        Nodei = New TriangleNet.Geometry.Vertex(xi, yi)
        SecondNode = New TriangleNet.Geometry.Vertex(xj, yj)
        nodek = New TriangleNet.Geometry.Vertex(xk, yk)
        Me.LNodeId = idl
        Me.MNodeId = idm
        Me.NNodeId = idn

        ' The corner ids are stored on the vertex objects, while the three extra ids stay in the
        ' integer fields.
        Nodei.ID = idi
        SecondNode.ID = idj
        nodek.ID = idk

        Me.active = active
        Me.activeWater = activeWater
        Me.undrained = undrained

        ' The expression reduces to ((xi + xj) / 2, (yi + yj) / 2), so xk and yk cancel out; for
        ' example, xi = 0, xj = 2 and any xk give x = 1.
        gaussPoint = New TriangleNet.Geometry.Vertex((xi - xk) / 2 + (xj - xk) / 2 + xk, (yi - yk) / 2 + (yj - yk) / 2 + yk)
    End Sub

    ''' <summary>
    ''' For Sxx, Szz and Sxz, the new corner values are first collected in a temporary array because
    ''' every formula reads all three old values; writing into the field directly would feed updated
    ''' values into later formulas.
    ''' </summary>
    Sub extrapolateInNodes()
        'for the stresses
        Dim auxSxx(3) As Double

        auxSxx(1) = 2.45 * Sxx(1) + 0.867 * Sxx(0) - 0.317 * Sxx(3)

        auxSxx(0) = 2.45 * Sxx(1) - 0.317 * Sxx(0) + 0.867 * Sxx(3)
        auxSxx(3) = 0.867 * Sxx(1) - 0.317 * Sxx(0) - 0.317 * Sxx(3)

        ' The mean is taken before slots 1, 0 and 3 are overwritten, so it uses the original
        ' values; for example, 3, 6 and 9 give 6.
        Sxx(2) = (Sxx(1) + Sxx(0) + Sxx(3)) / 3

        Sxx(1) = auxSxx(1)
        Sxx(0) = auxSxx(0)
        Sxx(3) = auxSxx(3)

        'for the stresses
        Dim auxSzz(3) As Double

        auxSzz(1) = 2.45 * Szz(1) + 0.867 * Szz(0) - 0.317 * Szz(3)

        auxSzz(0) = 2.45 * Szz(1) - 0.317 * Szz(0) + 0.867 * Szz(3)
        auxSzz(3) = 0.867 * Szz(1) - 0.317 * Szz(0) - 0.317 * Szz(3)

        Szz(2) = (Szz(1) + Szz(0) + Szz(3)) / 3

        Szz(1) = auxSzz(1)
        Szz(0) = auxSzz(0)
        Szz(3) = auxSzz(3)

        Dim auxSxz(3) As Double

        auxSxz(1) = 2.45 * Sxz(1) + 0.867 * Sxz(0) - 0.317 * Sxz(3)

        auxSxz(0) = 2.45 * Sxz(1) - 0.317 * Sxz(0) + 0.867 * Sxz(3)
        auxSxz(3) = 0.867 * Sxz(1) - 0.317 * Sxz(0) - 0.317 * Sxz(3)

        Sxz(2) = (Sxz(1) + Sxz(0) + Sxz(3)) / 3
        Sxz(1) = auxSxz(1)
        Sxz(0) = auxSxz(0)
        Sxz(3) = auxSxz(3)

    End Sub
    ''' <summary>
    ''' Applies the same fixed weights to qx and qy, then derives the flow magnitude at the three
    ''' corners.
    ''' </summary>
    Sub extrapolateInNodesDischarge()
        Dim aux(3) As Double

        aux(1) = 2.45 * qx(1) + 0.867 * qx(0) - 0.317 * qx(3)

        aux(0) = 2.45 * qx(1) - 0.317 * qx(0) + 0.867 * qx(3)
        aux(3) = 0.867 * qx(1) - 0.317 * qx(0) - 0.317 * qx(3)

        qx(2) = (qx(1) + qx(0) + qx(3)) / 3

        qx(1) = aux(1)
        qx(0) = aux(0)
        qx(3) = aux(3)

        Dim auy(3) As Double

        auy(1) = 2.45 * qy(1) + 0.867 * qy(0) - 0.317 * qy(3)

        auy(0) = 2.45 * qy(1) - 0.317 * qy(0) + 0.867 * qy(3)
        auy(3) = 0.867 * qy(1) - 0.317 * qy(0) - 0.317 * qy(3)

        qy(2) = (qy(1) + qy(0) + qy(3)) / 3

        qy(1) = auy(1)
        qy(0) = auy(0)
        qy(3) = auy(3)

        ' The magnitude must come after the component updates because it uses the extrapolated
        ' values; for example, qx = 3 and qy = 4 give 5. qabs(2) is left unchanged.
        qabs(1) = Math.Sqrt(qx(1) ^ 2 + qy(1) ^ 2)
        qabs(0) = Math.Sqrt(qx(0) ^ 2 + qy(0) ^ 2)
        qabs(3) = Math.Sqrt(qx(3) ^ 2 + qy(3) ^ 2)
    End Sub
    ''' <summary>
    ''' Applies the same weights and mean step as the stress extrapolation, but to lodeAngle only.
    ''' </summary>
    Sub extrapolateInNodesLodeAngle()
        Dim auxSzz(3) As Double

        auxSzz(1) = 2.45 * lodeAngle(1) + 0.867 * lodeAngle(0) - 0.317 * lodeAngle(3)

        auxSzz(0) = 2.45 * lodeAngle(1) - 0.317 * lodeAngle(0) + 0.867 * lodeAngle(3)
        auxSzz(3) = 0.867 * lodeAngle(1) - 0.317 * lodeAngle(0) - 0.317 * lodeAngle(3)

        lodeAngle(2) = (lodeAngle(1) + lodeAngle(0) + lodeAngle(3)) / 3

        lodeAngle(1) = auxSzz(1)
        lodeAngle(0) = auxSzz(0)
        lodeAngle(3) = auxSzz(3)
    End Sub


    ''' <summary>
    ''' failRatio is not reweighted; the three values are rotated between slots instead. For
    ''' example, 0.1, 0.2 and 0.3 in slots 0, 1 and 3 end up as 0.1 in slot 1, 0.3 in slot 0 and 0.2
    ''' in slot 3, and the mean of 0.2 goes to slot 2.
    ''' </summary>
    Sub extrapolateInNodesFailureratio()
        Dim auxSzz(3) As Double

        auxSzz(1) = failRatio(0)

        auxSzz(0) = failRatio(3)
        auxSzz(3) = failRatio(1)

        failRatio(2) = (failRatio(1) + failRatio(0) + failRatio(3)) / 3

        failRatio(1) = auxSzz(1)
        failRatio(0) = auxSzz(0)
        failRatio(3) = auxSzz(3)
    End Sub

    ''' <summary>
    ''' Computes barycentric coordinates and treats a point as inside when all three are at least
    ''' -0.00001. Points on an edge or slightly past it therefore count as inside, and a point near
    ''' a shared edge can match both neighbours. For example, with Nodei (1,0), SecondNode (0,1) and
    ''' nodek (0,0), the point (0.25,0.25) gives 0.25, 0.25 and 0.5.
    ''' </summary>
    Function PointInTriangle(ByVal vx, vy)
        Dim coef1 As Double, coef2 As Double, coef3 As Double
        Dim tolerance As Double = 0.00001

        coef1 = ((SecondNode.Y - nodek.Y) * (vx - nodek.X) + (nodek.X - SecondNode.X) * (vy - nodek.Y)) / ((SecondNode.Y - nodek.Y) * (Nodei.X - nodek.X) + (nodek.X - SecondNode.X) * (Nodei.Y - nodek.Y))
        coef2 = ((nodek.Y - Nodei.Y) * (vx - nodek.X) + (Nodei.X - nodek.X) * (vy - nodek.Y)) / ((SecondNode.Y - nodek.Y) * (Nodei.X - nodek.X) + (nodek.X - SecondNode.X) * (Nodei.Y - nodek.Y))
        coef3 = 1.0 - coef1 - coef2

        If coef1 >= -tolerance And coef2 >= -tolerance And coef3 >= -tolerance Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Interpolates linearly with the same weights but does no inside check, so a point outside the
    ''' triangle gets extrapolated values. The parameters Sxz, ux and uz hide the fields of the same
    ''' name, which is why the fields are reached through Me. The optional ByRef parameters let a
    ''' caller skip shear and displacement.
    ''' </summary>
    Sub GetValuesAtPoint(ByVal vx, vy, ByRef sxxValue, ByRef szzValue, ByRef P, Optional ByRef Sxz = 0, Optional ByRef ux = 0, Optional ByRef uz = 0)
        'Get stresses and others variables 
        Dim coef1 As Double, coef2 As Double, coef3 As Double

        coef1 = ((SecondNode.Y - nodek.Y) * (vx - nodek.X) + (nodek.X - SecondNode.X) * (vy - nodek.Y)) / ((SecondNode.Y - nodek.Y) * (Nodei.X - nodek.X) + (nodek.X - SecondNode.X) * (Nodei.Y - nodek.Y))
        coef2 = ((nodek.Y - Nodei.Y) * (vx - nodek.X) + (Nodei.X - nodek.X) * (vy - nodek.Y)) / ((SecondNode.Y - nodek.Y) * (Nodei.X - nodek.X) + (nodek.X - SecondNode.X) * (Nodei.Y - nodek.Y))
        coef3 = 1.0 - coef1 - coef2

        sxxValue = coef1 * Sxx(1) + coef2 * Sxx(0) + coef3 * Sxx(3)
        szzValue = coef1 * Szz(1) + coef2 * Szz(0) + coef3 * Szz(3)
        Sxz = coef1 * Me.Sxz(1) + coef2 * Me.Sxz(0) + coef3 * Me.Sxz(3)
        ux = coef1 * Me.ux(1) + coef2 * Me.ux(0) + coef3 * Me.ux(3)
        uz = coef1 * Me.uz(1) + coef2 * Me.uz(0) + coef3 * Me.uz(3)
        P = coef1 * Pressure(1) + coef2 * Pressure(0) + coef3 * Pressure(3)
    End Sub
    ''' <summary>
    ''' The qx and qy parameters hide the fields, so Me. selects the stored corner values.
    ''' </summary>
    Sub GetDischargeAtPoint(ByVal vx, vy, ByRef qx, ByRef qy)
        Dim coef1 As Double, coef2 As Double, coef3 As Double

        coef1 = ((SecondNode.Y - nodek.Y) * (vx - nodek.X) + (nodek.X - SecondNode.X) * (vy - nodek.Y)) / ((SecondNode.Y - nodek.Y) * (Nodei.X - nodek.X) + (nodek.X - SecondNode.X) * (Nodei.Y - nodek.Y))
        coef2 = ((nodek.Y - Nodei.Y) * (vx - nodek.X) + (Nodei.X - nodek.X) * (vy - nodek.Y)) / ((SecondNode.Y - nodek.Y) * (Nodei.X - nodek.X) + (nodek.X - SecondNode.X) * (Nodei.Y - nodek.Y))
        coef3 = 1.0 - coef1 - coef2
        qx = coef1 * Me.qx(1) + coef2 * Me.qx(0) + coef3 * Me.qx(3)
        qy = coef1 * Me.qy(1) + coef2 * Me.qy(0) + coef3 * Me.qy(3)
    End Sub
    ''' <summary>
    ''' Returns the head interpolated from slots 1, 0 and 3 as an untyped Object.
    ''' </summary>
    Function GetHeadAtPoint(ByVal vx As Double, vy As Double)
        Dim coef1 As Double, coef2 As Double, coef3 As Double

        coef1 = ((SecondNode.Y - nodek.Y) * (vx - nodek.X) + (nodek.X - SecondNode.X) * (vy - nodek.Y)) / ((SecondNode.Y - nodek.Y) * (Nodei.X - nodek.X) + (nodek.X - SecondNode.X) * (Nodei.Y - nodek.Y))
        coef2 = ((nodek.Y - Nodei.Y) * (vx - nodek.X) + (Nodei.X - nodek.X) * (vy - nodek.Y)) / ((SecondNode.Y - nodek.Y) * (Nodei.X - nodek.X) + (nodek.X - SecondNode.X) * (Nodei.Y - nodek.Y))
        coef3 = 1.0 - coef1 - coef2
        Return coef1 * Head(1) + coef2 * Head(0) + coef3 * Head(3)
    End Function
    ''' <summary>
    ''' The coordinates are declared ByRef but are never modified, and the result comes back as an
    ''' untyped Object.
    ''' </summary>
    Function GetValuesAtPointUX(ByRef vx As Double, ByRef vy As Double)
        Dim coef1 As Double, coef2 As Double, coef3 As Double

        coef1 = ((SecondNode.Y - nodek.Y) * (vx - nodek.X) + (nodek.X - SecondNode.X) * (vy - nodek.Y)) / ((SecondNode.Y - nodek.Y) * (Nodei.X - nodek.X) + (nodek.X - SecondNode.X) * (Nodei.Y - nodek.Y))
        coef2 = ((nodek.Y - Nodei.Y) * (vx - nodek.X) + (Nodei.X - nodek.X) * (vy - nodek.Y)) / ((SecondNode.Y - nodek.Y) * (Nodei.X - nodek.X) + (nodek.X - SecondNode.X) * (Nodei.Y - nodek.Y))
        coef3 = 1.0 - coef1 - coef2
        Return coef1 * ux(1) + coef2 * ux(0) + coef3 * ux(3)
    End Function
    ''' <summary>
    ''' The result is interpolated from uz, even though the name ends in UY.
    ''' </summary>
    Function GetValuesAtPointUY(ByRef vx As Double, ByRef vy As Double)
        Dim coef1 As Double, coef2 As Double, coef3 As Double

        coef1 = ((SecondNode.Y - nodek.Y) * (vx - nodek.X) + (nodek.X - SecondNode.X) * (vy - nodek.Y)) / ((SecondNode.Y - nodek.Y) * (Nodei.X - nodek.X) + (nodek.X - SecondNode.X) * (Nodei.Y - nodek.Y))
        coef2 = ((nodek.Y - Nodei.Y) * (vx - nodek.X) + (Nodei.X - nodek.X) * (vy - nodek.Y)) / ((SecondNode.Y - nodek.Y) * (Nodei.X - nodek.X) + (nodek.X - SecondNode.X) * (Nodei.Y - nodek.Y))
        coef3 = 1.0 - coef1 - coef2

        Return coef1 * uz(1) + coef2 * uz(0) + coef3 * uz(3)
    End Function
    ''' <summary>
    ''' Gives the same ux and uz results as the two functions above, with one weight computation
    ''' instead of two.
    ''' </summary>
    Sub GetdispValuesAtPoint(ByVal vx, vy, ByRef dx, ByRef dz)
        Dim coef1 As Double, coef2 As Double, coef3 As Double

        coef1 = ((SecondNode.Y - nodek.Y) * (vx - nodek.X) + (nodek.X - SecondNode.X) * (vy - nodek.Y)) / ((SecondNode.Y - nodek.Y) * (Nodei.X - nodek.X) + (nodek.X - SecondNode.X) * (Nodei.Y - nodek.Y))
        coef2 = ((nodek.Y - Nodei.Y) * (vx - nodek.X) + (Nodei.X - nodek.X) * (vy - nodek.Y)) / ((SecondNode.Y - nodek.Y) * (Nodei.X - nodek.X) + (nodek.X - SecondNode.X) * (Nodei.Y - nodek.Y))
        coef3 = 1.0 - coef1 - coef2

        dx = coef1 * ux(1) + coef2 * ux(0) + coef3 * ux(3)
        dz = coef1 * uz(1) + coef2 * uz(0) + coef3 * uz(3)
    End Sub
End Class
