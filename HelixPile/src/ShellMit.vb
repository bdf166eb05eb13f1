' Models a four-node MITC4 shell element for an OpenSees-style text script: the constructor stores
' its tag, corner node ids and material tag, and record writes the element command. Before any
' load is converted, getShapefunctions must copy the four corner coordinates from the slab node
' list into the private x and y fields, because getShapeFunctionsN reads them. RecordLineLoad
' samples a linearly varying line load at three points and maps each point to local coordinates
' through getShapeFunctionsN. It then writes the weighted corner shares as nodal load lines.
Imports HelixPile.NumericConstants

Public Class ShellMit
    Public eletag As Integer
    Public Node1 As Integer
    Public node2 As Integer
    Public node3 As Integer
    Public node4 As Integer
    Public matTag As Integer


    ''' <summary>
    ''' Corner coordinates, filled only by getShapefunctions; until that call they are all zero.
    ''' </summary>
    Dim x1 As Double
    Dim x2 As Double
    Dim x3 As Double
    Dim x4 As Double

    Dim y1 As Double
    Dim y2 As Double
    Dim y3 As Double
    Dim y4 As Double

    ''' <summary>
    ''' Turns each corner node id into a list index by subtracting a constant and the offset diff.
    ''' diff is taken from the id of the node at position GetInt(1). This finds the right node only
    ''' when the ids in slabnodes run consecutively in list order.
    ''' </summary>
    Public Sub getShapefunctions(slabnodes As List(Of meshNodePY))

        Dim diff As Integer = slabnodes(GetInt(1)).id - GetFloat(0) '为直接读取节点行号做准备,在OpenSees中，第一个节点编号一定是定点
        Dim i1 As Integer = Me.Node1 - GetInt(0) - diff
        Dim i2 As Integer = Me.node2 - GetInt(0) - diff
        Dim i3 As Integer = Me.node3 - GetInt(0) - diff
        Dim i4 As Integer = Me.node4 - GetInt(0) - diff

        x1 = slabnodes(i1).x
        x2 = slabnodes(i2).x
        x3 = slabnodes(i3).x
        x4 = slabnodes(i4).x

        y1 = slabnodes(i1).y
        y2 = slabnodes(i2).y
        y3 = slabnodes(i3).y
        y4 = slabnodes(i4).y

    End Sub


    ''' <summary>
    ''' Spreads a line load running from (xi, yi) to (xf, yf) onto the four corners. The intensity
    ''' varies linearly from qi to qf. The integral is approximated by three weighted samples at
    ''' constant fractions of the segment, and the sum is scaled by the length L. forcetype picks
    ''' which slot of the load command receives the values.
    ''' </summary>
    Sub RecordLineLoad(ByVal xi As Double, ByVal yi As Double, ByVal xf As Double, ByVal yf As Double,
                           ByVal qi As Double, ByVal qf As Double, ByVal forcetype As Integer)
        Dim L As Double
        ' L is also the divisor in the intensity interpolation, so a zero-length segment leaves
        ' every qx undefined.
        L = Math.Sqrt((xf - xi) ^ GetDouble(11) + (yf - yi) ^ GetDouble(11))
        Dim phi(GetInt(15) - 1) As Double

        Dim px1 As Double
        Dim py1 As Double
        Dim px2 As Double
        Dim py2 As Double
        Dim px3 As Double
        Dim py3 As Double
        Dim qx1 As Double
        Dim qx2 As Double
        Dim qx3 As Double
        Dim rr As Double
        Dim p2 As Double
        Dim p3 As Double
        Dim p1 As Double

        px1 = xi + GetDouble(1644) * (xf - xi)
        py1 = yi + GetDouble(1644) * (yf - yi)
        ' Intensity at a sample grows with its distance from the start: with qi = 2, qf = 6 and
        ' the sample at half of L, qx1 = 2 + (L/2)·4/L = 4.
        qx1 = qi + Math.Sqrt((px1 - xi) ^ GetDouble(11) + (py1 - yi) ^ GetDouble(11)) * (qf - qi) / L
        ' phi holds the corner weights at this sample. p1, p2, p3 and rr read its entries in the
        ' same index order that getShapeFunctionsN fills them, so p1 gets the first of its four
        ' formulas and rr the last.
        phi = getShapeFunctionsN(px1, py1)
        ' The first and third samples share weight GetDouble(1645); the middle sample uses
        ' GetDouble(1646).
        p1 = p1 + GetDouble(1645) * phi(GetInt(1)) * qx1
        p2 = p2 + GetDouble(1645) * phi(GetInt(0)) * qx1
        p3 = p3 + GetDouble(1645) * phi(GetInt(3)) * qx1
        rr = rr + GetDouble(1645) * phi(GetInt(2)) * qx1

        px2 = xi + GetDouble(17) * (xf - xi)
        py2 = yi + GetDouble(17) * (yf - yi)
        qx2 = qi + Math.Sqrt((px2 - xi) ^ GetDouble(11) + (py2 - yi) ^ GetDouble(11)) * (qf - qi) / L
        phi = getShapeFunctionsN(px2, py2)
        p1 = p1 + GetDouble(1646) * phi(GetInt(1)) * qx2
        p2 = p2 + GetDouble(1646) * phi(GetInt(0)) * qx2
        p3 = p3 + GetDouble(1646) * phi(GetInt(3)) * qx2
        rr = rr + GetDouble(1646) * phi(GetInt(2)) * qx2

        px3 = xi + GetDouble(1647) * (xf - xi)
        py3 = yi + GetDouble(1647) * (yf - yi)
        qx3 = qi + Math.Sqrt((px3 - xi) ^ GetDouble(11) + (py3 - yi) ^ GetDouble(11)) * (qf - qi) / L
        phi = getShapeFunctionsN(px3, py3)
        p1 = p1 + GetDouble(1645) * phi(GetInt(1)) * qx3
        p2 = p2 + GetDouble(1645) * phi(GetInt(0)) * qx3
        p3 = p3 + GetDouble(1645) * phi(GetInt(3)) * qx3
        rr = rr + GetDouble(1645) * phi(GetInt(2)) * qx3

        ' Multiplying by L turns the weighted sum over the line into a total per corner.
        p1 = p1 * L
        p2 = p2 * L
        p3 = p3 * L
        rr = rr * L


        ' Each branch writes one load line per corner to file number GetInt(0), which must already
        ' be open. Only the chosen slot carries the corner share, and the other slots get
        ' GetInt(1). Branches are tested in order, so the first match wins. The literal 0 branch
        ' negates the values and puts them in the third slot. A forcetype that matches no branch
        ' writes nothing.
        If forcetype = 0 Then
            '记录节点力
            PrintLine(GetInt(0), vbTab & "load" & vbTab & Node1 & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & -p1 & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1))
            PrintLine(GetInt(0), vbTab & "load" & vbTab & node2 & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & -p2 & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1))
            PrintLine(GetInt(0), vbTab & "load" & vbTab & node3 & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & -p3 & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1))
            PrintLine(GetInt(0), vbTab & "load" & vbTab & node4 & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & -rr & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1))
        ElseIf forcetype = GetInt(3) Then
            PrintLine(GetInt(0), vbTab & "load" & vbTab & Node1 & vbTab & p1 & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1))
            PrintLine(GetInt(0), vbTab & "load" & vbTab & node2 & vbTab & p2 & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1))
            PrintLine(GetInt(0), vbTab & "load" & vbTab & node3 & vbTab & p3 & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1))
            PrintLine(GetInt(0), vbTab & "load" & vbTab & node4 & vbTab & rr & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1))

        ElseIf forcetype = GetInt(0) Then
            PrintLine(GetInt(0), vbTab & "load" & vbTab & Node1 & vbTab & GetInt(1) & vbTab & p1 & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1))
            PrintLine(GetInt(0), vbTab & "load" & vbTab & node2 & vbTab & GetInt(1) & vbTab & p2 & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1))
            PrintLine(GetInt(0), vbTab & "load" & vbTab & node3 & vbTab & GetInt(1) & vbTab & p3 & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1))
            PrintLine(GetInt(0), vbTab & "load" & vbTab & node4 & vbTab & GetInt(1) & vbTab & rr & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1))

        ElseIf forcetype = GetInt(2) Then
            PrintLine(GetInt(0), vbTab & "load" & vbTab & Node1 & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & p1 & vbTab & GetInt(1) & vbTab & GetInt(1))
            PrintLine(GetInt(0), vbTab & "load" & vbTab & node2 & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & p2 & vbTab & GetInt(1) & vbTab & GetInt(1))
            PrintLine(GetInt(0), vbTab & "load" & vbTab & node3 & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & p3 & vbTab & GetInt(1) & vbTab & GetInt(1))
            PrintLine(GetInt(0), vbTab & "load" & vbTab & node4 & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & rr & vbTab & GetInt(1) & vbTab & GetInt(1))
        ElseIf forcetype = GetInt(15) Then
            PrintLine(GetInt(0), vbTab & "load" & vbTab & Node1 & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & p1 & vbTab & GetInt(1))
            PrintLine(GetInt(0), vbTab & "load" & vbTab & node2 & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & p2 & vbTab & GetInt(1))
            PrintLine(GetInt(0), vbTab & "load" & vbTab & node3 & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & p3 & vbTab & GetInt(1))
            PrintLine(GetInt(0), vbTab & "load" & vbTab & node4 & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & rr & vbTab & GetInt(1))
        ElseIf forcetype = GetInt(16) Then
            PrintLine(GetInt(0), vbTab & "load" & vbTab & Node1 & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & p1)
            PrintLine(GetInt(0), vbTab & "load" & vbTab & node2 & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & p2)
            PrintLine(GetInt(0), vbTab & "load" & vbTab & node3 & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & p3)
            PrintLine(GetInt(0), vbTab & "load" & vbTab & node4 & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & GetInt(1) & vbTab & rr)
        End If


    End Sub


    ''' <summary>
    ''' Inverts the bilinear map of the quadrilateral: for a global point (xp, yp) it finds local
    ''' coordinates and returns the four corner weights. The x and y equations are combined to give
    ''' eta = eta2·delta + eta1. Substituting that into the x equation yields a quadratic in delta
    ''' with coefficients Ac, Ab and Aa. No return type is declared, so the array comes back as
    ''' Object.
    ''' </summary>
    Function getShapeFunctionsN(ByVal xp As Double, ByVal yp As Double)

        Dim phi(GetInt(15) - 1) As Double
        Dim xa12 As Double
        Dim xa34 As Double
        Dim xa14 As Double
        Dim xar As Double
        Dim ya12 As Double
        Dim ya34 As Double
        Dim ya14 As Double
        Dim yar As Double
        Dim eta1 As Double
        Dim eta2 As Double
        Dim Aa As Double
        Dim Ab As Double
        Dim Ac As Double
        Dim delta1 As Double
        Dim delta2 As Double

        xa12 = Me.x3 + Me.x4 - x1 - Me.x2
        xa34 = Me.x2 + Me.x3 - x1 - Me.x4
        xa14 = x1 - Me.x2 + Me.x3 - Me.x4
        xar = x1 + x2 + x3 + x4 - GetDouble(15) * xp

        ya12 = y3 + Me.y4 - y1 - Me.y2
        ya34 = y2 + y3 - y1 - Me.y4
        ya14 = y1 - y2 + y3 - Me.y4
        yar = y1 + y2 + y3 + Me.y4 - GetDouble(15) * yp

        ' Multiplying the x equation by ya14/xa14 and subtracting the y equation cancels the
        ' product term, leaving eta linear in delta; this relies on xa14 being nonzero.
        eta2 = -(ya14 / xa14 * xa34 - ya34) / (ya14 / xa14 * xa12 - ya12)
        eta1 = -(ya14 / xa14 * xar - yar) / (ya14 / xa14 * xa12 - ya12)

        Ac = xa14 * eta2
        Ab = xa34 + eta2 * xa12 + xa14 * eta1
        Aa = xar + eta1 * xa12

        ' The two square-root branches give two candidate roots. Ac is built from eta2, so this
        ' step needs both eta2 and xa14 to be nonzero.
        delta1 = (-Ab + Math.Sqrt(Ab ^ GetDouble(11) - GetDouble(15) * Ac * Aa)) / GetDouble(11) / Ac
        delta2 = (-Ab - Math.Sqrt(Ab ^ GetDouble(11) - GetDouble(15) * Ac * Aa)) / GetDouble(11) / Ac

        Dim eta_a As Double
        Dim eta_b As Double
        eta_a = eta2 * delta1 + eta1
        eta_b = eta2 * delta2 + eta1

        Dim delta_a As Double
        Dim delta_b As Double
        ' A root is accepted only when it and its eta both lie between GetDouble(3) and
        ' GetDouble(9), with the delta1 branch taking precedence. If delta1 is in range but eta_a
        ' is not, delta2 is not tried. Whenever nothing is assigned, including after the message,
        ' delta_a and delta_b keep their default zero.
        If delta1 >= GetDouble(3) And delta1 <= GetDouble(9) Then
            If eta_a >= GetDouble(3) And eta_a <= GetDouble(9) Then
                ' delta_a receives the eta value and delta_b the delta value, and the phi formulas
                ' below use them in that order.
                delta_a = eta_a
                delta_b = delta1
            End If
        Else
            If delta2 >= GetDouble(3) And delta2 <= GetDouble(9) Then
                If eta_b >= GetDouble(3) And eta_b <= GetDouble(9) Then
                    delta_a = eta_b
                    delta_b = delta2
                End If
            Else
                MsgBox("error in mesh divideing", CType(GetInt(27), MsgBoxStyle))
            End If
        End If
        ' Each weight is a scaled expansion of a product of two factors in delta_a and delta_b,
        ' with a different sign pattern per corner. The four indices are filled in the order that
        ' p1, p2, p3 and rr read them.
        phi(GetInt(1)) = GetDouble(1) * (GetDouble(9) - delta_a - delta_b + delta_a * delta_b)
        phi(GetInt(0)) = GetDouble(1) * (GetDouble(9) - delta_a + delta_b - delta_a * delta_b)
        phi(GetInt(3)) = GetDouble(1) * (GetDouble(9) + delta_a + delta_b + delta_a * delta_b)
        phi(GetInt(2)) = GetDouble(1) * (GetDouble(9) + delta_a - delta_b - delta_a * delta_b)

        '输出最终结果
        Return phi
    End Function

    ''' <summary>
    ''' The parameters are untyped, so each is converted on assignment to its Integer field; a
    ''' non-numeric value fails at that point.
    ''' </summary>
    Public Sub New(ByVal eletag, ByVal node1, ByVal node2, ByVal node3, ByVal node4, ByVal mattag)
        Me.eletag = eletag
        Me.Node1 = node1
        Me.node2 = node2
        Me.node3 = node3
        Me.node4 = node4
        Me.matTag = mattag
    End Sub

    Public Sub record()

        ' Writes the element line to the same file number as the load lines: the tag, the four
        ' nodes in stored order, then the material tag.
        PrintLine(GetInt(0), "element MITC4 " & eletag & vbTab & Node1 & vbTab & node2 & vbTab & node3 & vbTab & node4 & vbTab & matTag)
    End Sub
End Class
