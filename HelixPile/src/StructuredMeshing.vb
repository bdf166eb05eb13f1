' Builds structured two-dimensional quadrilateral meshes centred on the origin: a plain
' rectangular grid, and a rectangle with a rectangular hole whose hole edge is graded to match the
' outer border band. Both grid builders number nodes and elements from running counters passed
' ByRef and advance those counters on return, so consecutive calls produce non-overlapping IDs.
' Each grid builder gathers its boundary node IDs into interfaceNodes and passes them to
' PseudosortPoints for reordering. PilegroupMesh derives the outer sizes of a pile-centred region
' from pile spacing and hands them to MeshCircle, which lays out rings of integer node coordinates
' around a circle.
Imports Microsoft.VisualBasic.CompilerServices

Public Module StructuredMeshing
    ''' <summary>
    ''' Parameters are untyped, so the arithmetic is late-bound on Object. Per-pile spacing is the
    ''' footprint less both edge distances and half a diameter, split over the pile count. For
    ''' example, Bx=10, hcx=1, D=1 and NxPiles=2 give innerxgap=(10-2-0.5)/2=3.75.
    ''' </summary>
    Public Sub PilegroupMesh(PileDiameter, NxPiles, NyPiles, Bx, By, hcx, hcy)
        Dim TotalNodes As Integer = NxPiles * NyPiles
        Dim innerxgap As Double = (Bx - 2 * hcx - PileDiameter / 2) / NxPiles
        Dim inneryGap As Double = (By - 2 * hcy - PileDiameter / 2) / NyPiles
        ' Each side passed on is the smaller of the edge-distance width and the scaled spacing,
        ' with four ring layers and material IDs 1 (inner) and 2 (outer).
        MeshCircle(4, PileDiameter,
           Math.Min(CDbl(2 * hcx + PileDiameter), BinaryResources.GetDouble(155) * innerxgap),
           Math.Min(CDbl(2 * hcy + PileDiameter), BinaryResources.GetDouble(155) * inneryGap), 1, 2)
    End Sub


    ''' <summary>
    ''' Returns a grid spanning -Lx/2..Lx/2 by -Ly/2..Ly/2 with Nx by Ny cells. Node IDs start at
    ''' nodei+1 and element IDs at elementi+1. For example, Nx=2 and Ny=1 give 6 nodes and 2
    ''' elements.
    ''' </summary>
    Public Function MeshGrid(Lx, Ly, Nx, Ny, ByRef nodei, ByRef elementi)
        Dim MeshLocal = New MeshLORNETIA()
        Dim xGap, yGap
        xGap = Lx / Nx
        yGap = Ly / Ny

        Dim TotalNodes = (Nx + 1) * (Ny + 1)
        Dim totalElems = Nx * Ny
        ' Node columns are 0 = global ID, 1 = x, 2 = y.
        ReDim MeshLocal.Nodes(TotalNodes - 1, 2)
        ReDim MeshLocal.Elements(totalElems - 1, BinaryResources.GetInt(16) - 1)

        ' Because VB array bounds are upper bounds, these arrays hold Nx+1 and Ny+1 coordinates,
        ' starting from the left and bottom edges.
        Dim widthSplots(Nx), heightSplits(Ny) As Double
        widthSplots(0) = -Lx / 2
        heightSplits(0) = -Ly / 2

        For i = 1 To Nx
            ' Each split accumulates from the previous one plus the gap, so any error carries
            ' along the row; the step goes through a Math member resolved at run time.
            widthSplots(i) = NewLateBinding.LateGet(Nothing, GetType(Math), TextDecoder.Decode("", 61239), New Object() {widthSplots(i - 1) + xGap, BinaryResources.GetInt(16)}, Nothing, Nothing, Nothing)
        Next

        For i = 1 To Ny
            heightSplits(i) = NewLateBinding.LateGet(Nothing, GetType(Math), TextDecoder.Decode("", 61239), New Object() {heightSplits(i - 1) + yGap, BinaryResources.GetInt(16)}, Nothing, Nothing, Nothing)
        Next

        Dim nodeloc As Integer
        nodeloc = 1

        ' Nodes are numbered with x in the outer loop and y in the inner loop, so (i,J) gets local
        ' number i*(Ny+1)+J+1. With Ny=1 that gives (0,0)->1, (0,1)->2 and (1,0)->3.
        For i = 0 To Nx
            For J = 0 To Ny

                MeshLocal.Nodes(nodeloc - 1, 0) = nodei + nodeloc
                MeshLocal.Nodes(nodeloc - 1, 1) = widthSplots(i)
                MeshLocal.Nodes(nodeloc - 1, 2) = heightSplits(J)
                nodeloc += 1

            Next
        Next

        Dim wlocin As Integer
        Dim i2 As Integer
        Dim J2 As Integer
        J2 = 0

        For i = 0 To heightSplits.GetUpperBound(0) - 1
            For J = 0 To widthSplots.GetUpperBound(0) - 1
                ' Corner numbers use a row length of Nx+1. For Nx=2 the first cell (i=0, J=0) gets
                ' wlocin=1 and i2=4, giving corners 1, 2, 5 and 4.
                wlocin = i * (widthSplots.GetUpperBound(0) + 1) + J + 1
                i2 = (i + 1) * (widthSplots.GetUpperBound(0) + 1) + J + 1

                ' Column 0 holds the element ID and columns 1-4 hold the four corner node IDs,
                ' both offset by the incoming counters.
                MeshLocal.Elements(J2, 0) = elementi + J2 + 1
                MeshLocal.Elements(J2, 1) = nodei + wlocin
                MeshLocal.Elements(J2, 2) = nodei + wlocin + 1
                MeshLocal.Elements(J2, 3) = nodei + i2 + 1
                MeshLocal.Elements(J2, 4) = nodei + i2
                J2 += 1

            Next
        Next

        Dim wlocbot As Integer
        wlocbot = 0
        ' Perimeter node count is 2(Nx+1)+2(Ny+1)-4, so each corner counts once. For example, Nx=2
        ' and Ny=1 give 6.
        ReDim MeshLocal.interfaceNodes((Nx + 1) * 2 + (Ny + 1) * 2 - 4 - 1)
        For i = 0 To MeshLocal.Nodes.GetUpperBound(0)
            ' The equality test is exact, so a node lands here only when its stored coordinate
            ' equals the half-length exactly.
            If Math.Abs(MeshLocal.Nodes(i, 1)) = Lx / 2 Or Math.Abs(MeshLocal.Nodes(i, 2)) = Ly / 2 Then
                MeshLocal.interfaceNodes(wlocbot) = MeshLocal.Nodes(i, 0)
                wlocbot += 1
            End If

        Next
        MeshLocal.interfaceNodes = PseudosortPoints(Nx, Ny, MeshLocal.interfaceNodes)
        ' Advancing both counters by this mesh's counts lets the next call continue numbering
        ' after it.
        elementi = elementi + MeshLocal.Elements.GetUpperBound(0) + 1
        nodei = nodei + MeshLocal.Nodes.GetUpperBound(0) + 1


        Return MeshLocal
    End Function


    ''' <summary>
    ''' Reorders boundary IDs into a fixed-size array using two cursors: counti fills from the front
    ''' and b fills from the last slot backwards. The first nx+1 entries go to the front in order.
    ''' In the middle range each entry goes to the back and the following entry goes to the front,
    ''' and the extra i increment skips that consumed entry. Anything later goes to the back.
    ''' </summary>
    Public Function PseudosortPoints(nx, ny, interacenodes)
        Dim mynodes() As Integer
        ReDim mynodes((nx + 1) * 2 + (ny + 1) * 2 - 4 - 1)
        Dim b

        b = (nx + 1) * 2 + (ny + 1) * 2 - 4 - 1

        Dim counti = 0
        For i = 0 To interacenodes.GetLowerBound(0)
            If i + 1 <= nx + 1 Then
                mynodes(counti) = interacenodes(i)
                counti += 1
            ElseIf i + 1 <= nx + 1 + 2 * (ny + 1) - 4 Then

                mynodes(b) = interacenodes(i)
                b -= 1

                mynodes(counti) = interacenodes(i + 1)
                counti = counti + 1
                i = i + 1

            Else
                mynodes(b) = interacenodes(i)
                b -= 1
            End If

        Next

        Return mynodes
    End Function

    Public Function MeshGridHole(Lx, Ly, NxIn, NyIn, Lxin, Lyin, ByRef nodei, ByRef elementi)
        Dim MeshLocal = New MeshLORNETIA()
        Dim xGap, yGap
        xGap = Lxin / NxIn
        yGap = Lyin / NyIn
        Dim xGap1, yGap1

        ' Band width (Lx-Lxin)/2 is divided by a count taken from a late-bound Math call on the
        ' band-to-gap ratio, so the band splits evenly. For example, Lx=10, Lxin=4 and NxIn=4 give
        ' xGap=1 and a ratio of 3; a count of 3 gives xGap1=1 and Nx1=3.
        xGap1 = (Lx - Lxin) / 2 / NewLateBinding.LateGet(Nothing, GetType(Math), TextDecoder.Decode("", 58750), New Object() {(Lx - Lxin) / 2 / xGap, 0}, Nothing, Nothing, Nothing)
        yGap1 = (Ly - Lyin) / 2 / NewLateBinding.LateGet(Nothing, GetType(Math), TextDecoder.Decode("", 58750), New Object() {(Ly - Lyin) / 2 / yGap, 0}, Nothing, Nothing, Nothing)
        Dim Nx1, Ny1
        Nx1 = (Lx - Lxin) / 2 / xGap1
        Ny1 = (Ly - Lyin) / 2 / yGap1

        ' Counts are the full grid minus the hole's strictly interior nodes and its cells. With
        ' Nx1=Ny1=3 and NxIn=NyIn=4 that is 121-9=112 nodes and 100-16=84 elements.
        Dim TotalNodes = (Nx1 * 2 + NxIn + 1) * (Ny1 * 2 + NyIn + 1) - (NxIn - 1) * (NyIn - 1)
        Dim totalElems = (Nx1 * 2 + NxIn) * (Ny1 * 2 + NyIn) - NxIn * NyIn
        ReDim MeshLocal.Nodes(TotalNodes - 1, 2)
        ReDim MeshLocal.Elements(totalElems - 1, BinaryResources.GetInt(16) - 1)

        Dim widthSplots((Nx1 * 2 + NxIn + 1) - 1), heightSplits((Ny1 * 2 + NyIn + 1) - 1) As Double
        widthSplots(0) = -Lx / 2
        heightSplits(0) = -Ly / 2
        Dim wlocin As Integer
        Dim i2 As Integer

        ' Splits run through Ny1 border steps, then NyIn inner steps, then Ny1 border steps, so
        ' the hole's edges fall after index Ny1 and Ny1+NyIn.
        For i = 1 To Ny1 * 2 + NyIn

            If i <= Ny1 Then

                heightSplits(i) = heightSplits(i - 1) + yGap1
            ElseIf i <= Ny1 + NyIn Then
                heightSplits(i) = heightSplits(i - 1) + yGap

            Else
                heightSplits(i) = heightSplits(i - 1) + yGap1

            End If

        Next

        For i = 1 To Nx1 * 2 + NxIn

            If i <= Nx1 Then

                widthSplots(i) = widthSplots(i - 1) + xGap1
            ElseIf i <= Nx1 + NxIn Then
                widthSplots(i) = widthSplots(i - 1) + xGap

            Else
                widthSplots(i) = widthSplots(i - 1) + xGap1

            End If

        Next


        Dim nodeloc As Integer
        nodeloc = 0
        Dim nodeloc2 As Integer
        nodeloc2 = 1


        For i = 0 To Nx1 * 2 + NxIn

            For J = 0 To Ny1 * 2 + NyIn
                ' A node is kept when its rounded |x| or |y| reaches the hole's half-size, so
                ' nodes on the hole edge stay. nodeloc2 still advances for skipped interior nodes,
                ' so IDs follow full-grid positions and leave gaps.
                If Math.Round(Math.Abs(widthSplots(i)), BinaryResources.GetInt(16)) >= Lxin / 2 Or Math.Round(Math.Abs(heightSplits(J)), BinaryResources.GetInt(16)) >= Lyin / 2 Then
                    MeshLocal.Nodes(nodeloc, 0) = nodei + nodeloc2
                    MeshLocal.Nodes(nodeloc, 1) = widthSplots(i)
                    MeshLocal.Nodes(nodeloc, 2) = heightSplits(J)
                    nodeloc += 1
                    nodeloc2 += 1
                Else
                    nodeloc2 += 1

                End If

            Next
        Next

        nodeloc = 0
        For J = 0 To heightSplits.GetUpperBound(0) - 1
            For i = 0 To widthSplots.GetUpperBound(0) - 1
                ' A cell is kept when its centre lies outside the hole in x or y. With Lxin=4, a
                ' cell from 2 to 3 has centre 2.5 and is kept; a cell from 1 to 2 is dropped when
                ' its y centre is also inside.
                If Math.Abs(widthSplots(i) + widthSplots(i + 1)) / 2 >= Lxin / 2 Or Math.Abs(heightSplits(J) + heightSplits(J + 1)) / 2 >= Lyin / 2 Then


                    ' Corners use the same full-grid index formula as MeshGrid, so they refer to
                    ' full-grid numbers rather than to the compacted row in Nodes.
                    wlocin = J * (widthSplots.GetUpperBound(0) + 1) + i + 1
                    i2 = (J + 1) * (widthSplots.GetUpperBound(0) + 1) + i + 1
                    MeshLocal.Elements(nodeloc, 0) = elementi + nodeloc + 1
                    MeshLocal.Elements(nodeloc, 1) = nodei + wlocin
                    MeshLocal.Elements(nodeloc, 2) = nodei + wlocin + 1
                    MeshLocal.Elements(nodeloc, 3) = nodei + i2 + 1
                    MeshLocal.Elements(nodeloc, 4) = nodei + i2
                    nodeloc += 1

                End If

            Next
        Next


        Dim wlocbot As Integer
        wlocbot = 0
        ReDim MeshLocal.interfaceNodes((NxIn + 1) * 2 + (NyIn + 1) * 2 - 4 - 1)
        For i = 0 To MeshLocal.Nodes.GetUpperBound(0)
            ' Hole-edge nodes are those on a vertical edge within the y range, or on a horizontal
            ' edge within the x range. The ElseIf stops the four corners from being added twice.
            If Math.Round(Math.Abs(MeshLocal.Nodes(i, 1)), BinaryResources.GetInt(16)) = Lxin / 2 And Math.Round(Math.Abs(MeshLocal.Nodes(i, 2)), BinaryResources.GetInt(16)) <= Lyin / 2 Then
                MeshLocal.interfaceNodes(wlocbot) = MeshLocal.Nodes(i, 0)
                wlocbot += 1
            ElseIf Math.Round(Math.Abs(MeshLocal.Nodes(i, 1)), BinaryResources.GetInt(16)) <= Lxin / 2 And Math.Round(Math.Abs(MeshLocal.Nodes(i, 2)), BinaryResources.GetInt(16)) = Lyin / 2 Then
                MeshLocal.interfaceNodes(wlocbot) = MeshLocal.Nodes(i, 0)
                wlocbot += 1
            End If

        Next
        MeshLocal.interfaceNodes = PseudosortPoints(NxIn, NyIn, MeshLocal.interfaceNodes)
        elementi = elementi + MeshLocal.Elements.GetUpperBound(0) + 1
        nodei = nodei + MeshLocal.Nodes.GetUpperBound(0) + 1


        Return MeshLocal
    End Function


    ''' <summary>
    ''' Fills NodeList with integer x,y pairs ring by ring: an inner ring at half the diameter, a
    ''' ring at the diameter, NumOflayers-1 intermediate rings, then an outer ring scaled separately
    ''' by sideX and SideY.
    ''' </summary>
    Public Sub MeshCircle(NumOflayers As Integer, diameter As Double, sideX As Double, SideY As Double, MaterialIdInner As Integer, MaterialIdOuter As Integer)

        Dim TotalNodes As Integer = BinaryResources.GetInt(71) + NumOflayers * BinaryResources.GetInt(23)

        Dim TotalElems As Integer = BinaryResources.GetInt(14) + NumOflayers * BinaryResources.GetInt(23)
        Dim NodeList As Integer(,), ElementList As Integer(,)
        ReDim NodeList(TotalNodes, 1)
        ReDim ElementList(TotalElems, BinaryResources.GetInt(16) - 1)
        Dim wlocbot As Integer

        wlocbot = 0


        Dim MinXsize As Double
        MinXsize = Math.Min(sideX, SideY)

        For i = 1 To BinaryResources.GetInt(16)
            ' CInt rounds each coordinate to the nearest whole number, with ties going to the even
            ' value.
            NodeList(wlocbot, 0) = CInt(diameter / 2 * Math.Cos(2 * i * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(92)))
            NodeList(wlocbot, 1) = CInt(diameter / 2 * Math.Sin(2 * i * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(92)))
            wlocbot = wlocbot + 1

        Next


        For i = 1 To BinaryResources.GetInt(22)
            NodeList(wlocbot, 0) = CInt(diameter * Math.Cos(2 * i * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(95)))
            NodeList(wlocbot, 1) = CInt(diameter * Math.Sin(2 * i * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(95)))
            wlocbot = wlocbot + 1

        Next

        For i2 = 1 To NumOflayers - 1
            For i = 1 To BinaryResources.GetInt(22)
                ' Intermediate radii step linearly from the diameter toward the smaller side. For
                ' example, D=1, MinXsize=5 and NumOflayers=4 give radii 2, 3 and 4.
                NodeList(wlocbot, 0) = CInt((diameter + (MinXsize - diameter) * i2 / (NumOflayers)) * Math.Cos(2 * i * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(95)))
                NodeList(wlocbot, 1) = CInt((diameter + (MinXsize - diameter) * i2 / (NumOflayers)) * Math.Sin(2 * i * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(95)))
                wlocbot = wlocbot + 1

            Next
        Next
        Dim coef As Single
        For i = 1 To BinaryResources.GetInt(22)
            coef = BinaryResources.GetDouble(9) / (Math.Abs(Math.Cos(2 * i * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(95))) + Math.Abs(Math.Sin(2 * i * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(95))))
            ' The outer ring uses sideX for x and SideY for y, so it becomes elliptical when they
            ' differ, and its angles are shifted by a constant offset.
            NodeList(wlocbot, 0) = CInt((sideX) * Math.Cos(2 * i * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(95) + BinaryResources.GetDouble(231)))
            NodeList(wlocbot, 1) = CInt((SideY) * Math.Sin(2 * i * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(95) + BinaryResources.GetDouble(231)))
            wlocbot = wlocbot + 1

        Next


    End Sub
End Module
