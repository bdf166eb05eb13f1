''' <summary>
''' Holds the data of finite-element elements, materials and sections and writes each as one or two
''' text command lines to file number 1 with PrintLine, which the caller must have opened before any
''' record or printmaterial call. Elements refer to nodes, materials and sections only by integer
''' tags, so the caller must write the materials and sections with matching tags. The three uniaxial
''' material classes share id from materialLORNETIA, and each printmaterial sets id just before
''' writing, so id stays 0 until the material has been written. Numbers are joined by string
''' concatenation, so their text follows the current culture.
''' </summary>
Public Class FiberElement
    Public eletag As Integer
    Dim Node1 As Integer
    Dim Node2 As Integer
    Public sectag As Integer
    Dim dirx As Double
    Dim diry As Double
    Dim dirz As Double
    Dim mass As Double
    Dim intg As Double
    Dim L As Double
    ''' <summary>
    ''' Parameters are untyped; Nodei and Nodej must be objects with a nodetag member, read
    ''' late-bound, whereas GapElement and LinkElement take the node tags themselves.
    ''' </summary>
    Public Sub New(eletag, Nodei, Nodej, L, sectag, intg, dirx, diry, dirz, mass)
        Me.L = L
        Me.eletag = eletag
        Node1 = Nodei.nodetag
        Node2 = Nodej.nodetag
        Me.sectag = sectag
        Me.dirx = dirx
        Me.diry = diry
        Me.dirz = dirz
        Me.mass = mass
        Me.intg = intg

    End Sub
    ''' <summary>
    ''' P = mass · 9.81 + q. For dir "1" or "2" each end node gets −P · L / 11 in the third load
    ''' component; for example mass 1, q 1.19 and L 2 give P = 11 and −2 per node. Dir "3" and any
    ''' other value write nothing.
    ''' </summary>
    Sub recordGravityLoad(q, dir)
        Dim g As Double = 9.81 ' gravity, as ElasticBeam.recordGravityLoad takes it
        Dim P = mass * g + q

        If dir = "2" Or dir = "1" Then
            PrintLine(1, "load " & Node1 & " 0 0 " & -P * L / 11 & " 0 0 0")
            PrintLine(1, "load " & Node2 & " 0 0 " & -P * L / 11 & " 0 0 0")
        ElseIf dir = "3" Then
        End If
    End Sub
    Sub record()
        ' First writes a line with the element tag and the direction vector, then the element line
        ' with its nodes, intg, sectag, the element tag again and mass.
        PrintLine(1, "element nonlinearBeamColumn " & eletag & ", " & dirx & ", " & diry & ", " & dirz) ' seth local axis
        PrintLine(1, "element disp " & eletag & ", " & Node1 & ", " & Node2 & ", " & intg & ", " & sectag & ", " & eletag & ", " & mass) ' disp-beam element with different geometric transformation

    End Sub


End Class
Public Class GapElement
    Public eletag As Integer
    Dim Node1 As Integer
    Dim Node2 As Integer
    Dim matid As Integer
    Dim E As Double
    Dim Fy As Double
    Dim gap As Double
    Dim dir As Double
    Public Sub New(eletag, Nodei, Nodej, matid, E, Fy, gap, dir)
        Me.eletag = eletag
        Node1 = Nodei
        Node2 = Nodej
        Me.E = E
        Me.Fy = Fy
        Me.dir = dir
        Me.gap = gap
        Me.matid = matid
    End Sub
    ''' <summary>
    ''' Writes the gap material before the element that uses it, under matid, so matid must not
    ''' clash with other materials in the file.
    ''' </summary>
    Public Sub record()
        PrintLine(1, "uniaxialMaterial ElasticPPGap " & matid & " " & E & " " & Fy & " " & gap)
        PrintLine(1, "element zeroLength " & eletag & "  " & Node1 & " " & Node2 & " " & "-mat " & matid & " -dir " & dir)

    End Sub
End Class
Public Class LinkElement
    Public eletag As Integer
    Dim Node1 As Integer
    Dim Node2 As Integer
    Dim matxid As Integer
    Dim matyid As Integer
    Dim matzid As Integer

    Public Sub New(eletag, Nodei, Nodej, matxid, matyid, matzid)
        Me.eletag = eletag
        Node1 = Nodei
        Node2 = Nodej
        Me.matxid = matxid
        Me.matyid = matyid
        Me.matzid = matzid


    End Sub
    Public Sub record()
        ' One material tag per direction, for directions 1, 2 and 3 in that order.
        PrintLine(1, "element twoNodeLink  " & eletag & "  " & Node1 & " " & Node2 & " " & "-mat " & matxid & "  " & matyid & "  " & matzid & " -dir 1 2 3 ")

    End Sub
End Class
Public Class QuadElement
    Dim eletag As Integer

    Public Node1 As Integer
    Public node2 As Integer
    Public node3 As Integer
    Public node4 As Integer
    Dim mattag As Integer
    Public Sub New(eletag, node1, node2, node3, node4, mattag)
        Me.eletag = eletag
        Me.Node1 = node1
        Me.node2 = node2
        Me.node3 = node3
        Me.node4 = node4
        Me.mattag = mattag
    End Sub
    Public Sub record()
        PrintLine(1, "element quad  " & eletag & " " & Node1 & " " & node2 & " " & node3 & " " & node4 & " " & mattag)

    End Sub
End Class
Public Class concPopovicLORNETIA 'uniaxialMaterial Concrete04 1 -3.3e+4 -0.00189417 -0.005 26000000 0.1 0.3220119 5 -3000
    Inherits materialLORNETIA
    Public fc As Single
    Public ec As Single
    Public E As Single
    Public ecu As Single
    Public rho As Double
    Public Sub New(fc, ec, ecu, Eyoung, rho)
        Me.fc = fc
        Me.ec = ec
        Me.E = Eyoung
        Me.ecu = ecu
        Me.rho = rho
    End Sub
    Public Sub New()
    End Sub
    Overloads Sub printmaterial(id)
        Me.id = id
        ' The three values are written negated, so positive input for strength and strains appears
        ' as negative numbers; rho is kept but not written.
        PrintLine(1, "uniaxialMaterial Concrete04" & " " & id & " " & -fc & " " & -ec & " " & -ecu & " " & E)


    End Sub
End Class

Public Class materialLORNETIA
    Public id As Integer
    Public Sub New()

    End Sub
End Class
Public Class steel01LORNETIA
    Inherits materialLORNETIA
    Public Es As Single
    Public Fy As Single
    Public _hardeningRatio As Single
    Public rho As Double
    Public Sub New(Fy, Es, rho)
        Me.Es = Es
        Me.Fy = Fy
        ' The hardening ratio is fixed at 0.02 here; the parameterless constructor leaves it, Fy
        ' and Es at 0.
        _hardeningRatio = 0.02
        Me.rho = rho
    End Sub

    Public Sub New()

    End Sub
    Overloads Sub printmaterial(id)
        Me.id = id
        PrintLine(1, "uniaxialMaterial Steel01" & " " & id & " " & Fy & " " & Es & " " & _hardeningRatio) ' unaxial steel material
    End Sub
End Class
Public Class UniaxialElasticLORNETIA
    Inherits materialLORNETIA
    Public E As Double
    Public Coefficient As Double

    Public Sub New(E, C)
        Me.E = E
        Me.Coefficient = C
    End Sub

    Public Sub New()
    End Sub
    Overloads Sub printmaterial(id)
        Me.id = id
        PrintLine(1, "uniaxialMaterial Elastic" & " " & id & " " & E & " " & Coefficient)
    End Sub
End Class
Public Class ndElastic
    Public id As Integer
    Public E As Double
    Public v As Double
    Public G As Double
    Public rho As Double

    Public Sub New(id, E, v, rho)
        Me.id = id
        Me.v = v
        Me.E = E
        ' G = E / (2 (1 + v)); for example E 200 and v 0.25 give G = 80. G is kept but is not part
        ' of the written line.
        Me.G = E / 2 / (1 + v)
        Me.rho = rho
    End Sub

    Public Sub record()
        PrintLine(1, "nDMaterial ElasticIsotropic" & " " & Me.id & " " & E & " " & v & " " & rho)
    End Sub

End Class
Public Class PlateElasticSection
    Public sectag As Integer
    Public E As Double
    Public v As Double
    Public h As Double
    Public rho As Double
    Public Sub New(sectag, E, v, h, rho)
        Me.sectag = sectag
        Me.E = E
        Me.v = v
        Me.h = h
        Me.rho = rho
    End Sub
    Public Sub record()
        ' Writes E, v, h and rho after the section tag.
        PrintLine(1, "section PlateFiber " & sectag & " " & E & " " & v & " " & h & " " & rho)
    End Sub
End Class
