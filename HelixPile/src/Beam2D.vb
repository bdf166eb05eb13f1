''' <summary>
''' Models a two-node plane frame element with three degrees of freedom per node: axial, transverse
''' and rotation. inputProperties fixes the geometry and section, and the load methods collect point
''' and trapezoidal loads along the element. AddStiffnessToGlobalMatrix and
''' AddLoadToGlobalLoadMatrix then add the rotated element stiffness and fixed-end load vector into
''' global arrays, where zero-based node n owns rows 3n+1 to 3n+3. After the global solve,
''' updateElements or updateElementsFEM pull the element's displacements back and combine them with
''' the stored fixed-end forces Po into end forces N, which GetSectionForces and GetU use to report
''' internal forces and deflection at a position x. Po is filled only by GlobalForce or recordLoads,
''' so one of them must run before the update for N to include the member loads. All matrices are
''' indexed from 1, and row and column 0 stay unused.
''' </summary>
Public Class Beam2D
    Public type As Integer = 1
    ''' <summary>
    ''' StartNode and EndNode are zero-based node indices; nifem is a zero-based start index that
    ''' updateElementsFEM, record and recordLoads use in place of StartNode.
    ''' </summary>
    Public StartNode, EndNode, nifem As Integer
    Dim E, Area, Iy, Length, theta As Single
    Dim PointLoads As New List(Of FemPointLoad)
    Dim DistributedLoads As New List(Of FemDistributedLoad)
    ''' <summary>
    ''' Displacements of the six element degrees of freedom gathered from the global solution: 1 to
    ''' 3 at the start node, 4 to 6 at the end node.
    ''' </summary>
    Dim U(6, 1) As Single
    ''' <summary>
    ''' Transverse displacement and negated rotation at each end, in the order GetU's shape
    ''' functions expect.
    ''' </summary>
    Dim D(4, 1) As Single
    ''' <summary>
    ''' Local end forces from stiffness times transformed displacements, before the fixed-end forces
    ''' are combined with them.
    ''' </summary>
    Dim NUT(6, 1) As Single
    ''' <summary>
    ''' Fixed-end forces from the member loads, set by GlobalForce or recordLoads; entries 1 and 4
    ''' are never written and stay zero.
    ''' </summary>
    Dim Po(6, 1) As Single
    ''' <summary>
    ''' Final element end forces read by GetSectionForces: entries 1 to 4 add NUT to Po, while
    ''' entries 5 and 6 subtract NUT from Po.
    ''' </summary>
    Dim N(6, 1) As Single

    Public Function getL()
        Return Length
    End Function
    ''' <summary>
    ''' Node numbers arrive one-based and are stored zero-based; when nifem is omitted it defaults
    ''' to the start node, so both start indices match.
    ''' </summary>
    Public Sub inputProperties(ByRef nodes, ni, nj, E, I, A, Optional nifem = -1)
        Me.StartNode = ni - 1
        Me.EndNode = nj - 1
        Me.E = E
        Me.Area = A
        Me.Iy = I
        If nifem = -1 Then
            Me.nifem = ni - 1
        Else
            Me.nifem = nifem - 1
        End If
        ' Length and the inclination theta come from the node coordinates; theta uses Math.Atan of
        ' dy/dx, so it lies between -pi/2 and pi/2.
        Length = Math.Sqrt((nodes(Me.EndNode).x - nodes(Me.StartNode).x) ^ 2 + (nodes(Me.EndNode).Y - nodes(Me.StartNode).Y) ^ 2)
        theta = Math.Atan((nodes(Me.EndNode).Y - nodes(Me.StartNode).Y) / (nodes(Me.EndNode).x - nodes(Me.StartNode).x))
    End Sub
    ''' <summary>
    ''' x is measured from the start node along the element, and P is added directly to the shear by
    ''' GetSectionForces once x is passed.
    ''' </summary>
    Public Sub inputPointLoad(x, P)
        Dim FemPointLoad As New FemPointLoad
        FemPointLoad.X = x
        FemPointLoad.P = P
        Me.PointLoads.Add(FemPointLoad)
    End Sub
    ''' <summary>
    ''' Trapezoidal load from x1 to x2 varying linearly from w1 to w2; the nodal-force code skips a
    ''' load whose x1 equals x2.
    ''' </summary>
    Public Sub inputDistributedLoad(x1, x2, w1, w2)
        Dim FemDistributedLoad As New FemDistributedLoad
        FemDistributedLoad.x1 = x1
        FemDistributedLoad.x2 = x2
        FemDistributedLoad.w1 = w1
        FemDistributedLoad.w2 = w2
        Me.DistributedLoads.Add(FemDistributedLoad)
    End Sub
    Public Overloads Sub clearLoads()
        Me.PointLoads.Clear()
        Me.DistributedLoads.Clear()
    End Sub
    Public Overloads Sub AddStiffnessToGlobalMatrix(ByRef GlobalK)
        GlobalKbeam(GlobalK)
    End Sub
    Public Overloads Sub AddLoadToGlobalLoadMatrix(ByRef GlobalF)
        GlobalForce(GlobalF)
    End Sub
    ''' <summary>
    ''' Runs after the global system is solved and copies the start and end node blocks of Ug (rows
    ''' 3n+1 to 3n+3), so StartNode 2 reads rows 7 to 9.
    ''' </summary>
    Public Overloads Sub updateElements(ByRef Ug(,) As Single)
        U(1, 1) = Ug(3 * StartNode + 1, 1)
        U(2, 1) = Ug(3 * StartNode + 2, 1)
        U(3, 1) = Ug(3 * StartNode + 3, 1)
        U(4, 1) = Ug(3 * EndNode + 1, 1)
        U(5, 1) = Ug(3 * EndNode + 2, 1)
        U(6, 1) = Ug(3 * EndNode + 3, 1)

        ' Only the transverse and rotational terms feed GetU, with the rotation sign flipped.
        D(1, 1) = U(2, 1)
        D(2, 1) = -U(3, 1)
        D(3, 1) = U(5, 1)
        D(4, 1) = -U(6, 1)

        ' End forces follow as local K times T times U; Po must already hold this element's
        ' fixed-end forces, or N carries displacement forces only.
        NUT = MatrixOperations.multiplyMatrix(getLocalK, MatrixOperations.multiplyMatrix(getLocalT, U))
        Me.N(1, 1) = Po(1, 1) + Me.NUT(1, 1)
        Me.N(2, 1) = Po(2, 1) + Me.NUT(2, 1)
        Me.N(3, 1) = Po(3, 1) + Me.NUT(3, 1)
        Me.N(4, 1) = Po(4, 1) + Me.NUT(4, 1)
        Me.N(5, 1) = Po(5, 1) - Me.NUT(5, 1)
        Me.N(6, 1) = Po(6, 1) - Me.NUT(6, 1)
    End Sub

    ''' <summary>
    ''' Same as updateElements, except the start block is read at nifem instead of StartNode.
    ''' </summary>
    Public Overloads Sub updateElementsFEM(ByRef Ug(,) As Single)
        U(1, 1) = Ug(3 * nifem + 1, 1)
        U(2, 1) = Ug(3 * nifem + 2, 1)
        U(3, 1) = Ug(3 * nifem + 3, 1)
        U(4, 1) = Ug(3 * EndNode + 1, 1)
        U(5, 1) = Ug(3 * EndNode + 2, 1)
        U(6, 1) = Ug(3 * EndNode + 3, 1)

        D(1, 1) = U(2, 1)
        D(2, 1) = -U(3, 1)
        D(3, 1) = U(5, 1)
        D(4, 1) = -U(6, 1)

        NUT = MatrixOperations.multiplyMatrix(getLocalK, MatrixOperations.multiplyMatrix(getLocalT, U))
        Me.N(1, 1) = Po(1, 1) + Me.NUT(1, 1)
        Me.N(2, 1) = Po(2, 1) + Me.NUT(2, 1)
        Me.N(3, 1) = Po(3, 1) + Me.NUT(3, 1)
        Me.N(4, 1) = Po(4, 1) + Me.NUT(4, 1)
        Me.N(5, 1) = Po(5, 1) - Me.NUT(5, 1)
        Me.N(6, 1) = Po(6, 1) - Me.NUT(6, 1)
    End Sub

    ''' <summary>
    ''' Writes one element line carrying nifem and EndNode in one-based form, followed by E, Area
    ''' and Iy.
    ''' </summary>
    Public Sub record(ByRef outputfile)
        outputfile.WriteLine("*ELEMENT," & "type=B21" & ",ELSET=Beam" & nifem + 1 & "," & Me.EndNode + 1 & "," & E & "," & Area & "," & Iy)
    End Sub
    ''' <summary>
    ''' Repeats GlobalForce's load accumulation and also sets Po, but writes the global nodal loads
    ''' as two *Cload lines instead of adding them to a global vector.
    ''' </summary>
    Public Sub recordLoads(ByRef outputfile)
        Dim GlbOut(6, 1) As Single
        Dim Glb(6, 1) As Single
        Dim LoadItem As Integer
        Dim tempLocalOut(,) As Single
        For LoadItem = 1 To Me.PointLoads.Count
            tempLocalOut = GetEquivNodalForcesPoint(Me.PointLoads(LoadItem - 1).X, Me.PointLoads(LoadItem - 1).P)
            Glb(2, 1) = Glb(2, 1) - tempLocalOut(2, 1)
            Glb(3, 1) = Glb(3, 1) - tempLocalOut(3, 1)
            Glb(5, 1) = Glb(5, 1) - tempLocalOut(5, 1)
            Glb(6, 1) = Glb(6, 1) - tempLocalOut(6, 1)
        Next
        Dim tempLocalLoad(,) As Single
        For LoadItem = 1 To Me.DistributedLoads.Count
            If DistributedLoads(LoadItem - 1).x1 <> DistributedLoads(LoadItem - 1).x2 Then
                tempLocalLoad = GetEquivNodalForcesDist(Length, DistributedLoads(LoadItem - 1).x1, DistributedLoads(LoadItem - 1).x2, DistributedLoads(LoadItem - 1).w1, DistributedLoads(LoadItem - 1).w2)
                Glb(2, 1) = Glb(2, 1) - tempLocalLoad(2, 1)
                Glb(3, 1) = Glb(3, 1) - tempLocalLoad(3, 1)
                Glb(5, 1) = Glb(5, 1) - tempLocalLoad(5, 1)
                Glb(6, 1) = Glb(6, 1) - tempLocalLoad(6, 1)
            End If
        Next
        Po(2, 1) = -Glb(2, 1)
        Po(3, 1) = -Glb(3, 1)
        Po(5, 1) = Glb(5, 1)
        Po(6, 1) = Glb(6, 1)

        If theta <> 0 Then
            GlbOut = MatrixOperations.multiplyMatrix(MatrixOperations.TransposeMatrix(getLocalT), Glb)
        Else
            GlbOut = Glb
        End If

        ' The start-node line uses nifem and the end-node line uses EndNode, each with its three
        ' global components.
        outputfile.WriteLine("*Cload" & "," & "op = New" & "," & Me.nifem + 1 & ",2," & GlbOut(1, 1) & ",2," & GlbOut(2, 1) & ",2," & GlbOut(3, 1))
        outputfile.WriteLine("*Cload" & "," & "op = New" & "," & Me.EndNode + 1 & ",2," & GlbOut(4, 1) & ",2," & GlbOut(5, 1) & ",2," & GlbOut(6, 1))
    End Sub
    ''' <summary>
    ''' Returns a 3x1 array of axial force, shear and moment at distance x from the start, built
    ''' from the start end forces in N plus every load lying before x.
    ''' </summary>
    Public Overloads Function GetSectionForces(x)
        Dim output(3, 1) As Single
        output(1, 1) = N(1, 1)
        output(2, 1) = N(2, 1)
        output(3, 1) = N(3, 1) + N(2, 1) * x
        Dim LoadItem As Integer
        Dim tempFx As Single
        For LoadItem = 1 To PointLoads.Count
            tempFx = PointLoads(LoadItem - 1).X
            ' A point load exactly at x counts as already passed.
            If x >= tempFx Then
                output(2, 1) = output(2, 1) + (PointLoads(LoadItem - 1).P)
                output(3, 1) = output(3, 1) + PointLoads(LoadItem - 1).P * (x - tempFx)
            End If
        Next
        Dim tempx1, tempx2, tempw1, tempw2 As Single
        For LoadItem = 1 To DistributedLoads.Count
            tempx1 = DistributedLoads(LoadItem - 1).x1
            tempx2 = DistributedLoads(LoadItem - 1).x2
            tempw1 = DistributedLoads(LoadItem - 1).w1
            tempw2 = DistributedLoads(LoadItem - 1).w2
            If x < tempx1 Then
                output(2, 1) = output(2, 1)
                output(3, 1) = output(3, 1)
            ElseIf x >= tempx1 And x <= tempx2 And tempx1 <> tempx2 Then
                Dim tempInterpX As Single = tempw1 + (tempw2 - tempw1) * (x - tempx1) / (tempx2 - tempx1)
                output(2, 1) = output(2, 1) + tempw1 * (x - tempx1) + (tempInterpX - tempw1) * (x - tempx1) / 2
                output(3, 1) = output(3, 1) + tempw1 * (x - tempx1) * (x - tempx1) / 2 + (tempInterpX - tempw1) * (x - tempx1) / 2 * (x - tempx1) / 3
            ElseIf x > tempx2 Then
                output(2, 1) = output(2, 1) + tempw1 * (tempx2 - tempx1) + (tempw2 - tempw1) * (tempx2 - tempx1) / 2
                output(3, 1) = output(3, 1) + tempw1 * (tempx2 - tempx1) * ((tempx2 - tempx1) / 2 + (x - tempx2)) + (tempw2 - tempw1) * (tempx2 - tempx1) / 2 * ((tempx2 - tempx1) / 3 + (x - tempx2))
            End If
        Next
        Return output
    End Function
    ''' <summary>
    ''' Identical to GetSectionForces except that a point load slightly past x is included: with x =
    ''' 10, a load at 10.005 counts because 10.01 is at least 10.005.
    ''' </summary>
    Public Overloads Function GetSectionForcesAlternate(x)
        Dim output(3, 1) As Single
        output(1, 1) = N(1, 1)
        output(2, 1) = N(2, 1)
        output(3, 1) = N(3, 1) + N(2, 1) * x
        Dim LoadItem As Integer
        Dim tempFx As Single
        For LoadItem = 1 To PointLoads.Count
            tempFx = PointLoads(LoadItem - 1).X
            If 1.001 * x >= tempFx Then
                output(2, 1) = output(2, 1) + (PointLoads(LoadItem - 1).P)
                output(3, 1) = output(3, 1) + PointLoads(LoadItem - 1).P * (x - tempFx)
            End If
        Next
        Dim tempx1, tempx2, tempw1, tempw2 As Single
        For LoadItem = 1 To DistributedLoads.Count
            tempx1 = DistributedLoads(LoadItem - 1).x1
            tempx2 = DistributedLoads(LoadItem - 1).x2
            tempw1 = DistributedLoads(LoadItem - 1).w1
            tempw2 = DistributedLoads(LoadItem - 1).w2
            If x < tempx1 Then
                output(2, 1) = output(2, 1)
                output(3, 1) = output(3, 1)
            ElseIf x >= tempx1 And x <= tempx2 And tempx1 <> tempx2 Then
                Dim tempInterpX As Single = tempw1 + (tempw2 - tempw1) * (x - tempx1) / (tempx2 - tempx1)
                output(2, 1) = output(2, 1) + tempw1 * (x - tempx1) + (tempInterpX - tempw1) * (x - tempx1) / 2
                output(3, 1) = output(3, 1) + tempw1 * (x - tempx1) * (x - tempx1) / 2 + (tempInterpX - tempw1) * (x - tempx1) / 2 * (x - tempx1) / 3
            ElseIf x > tempx2 Then
                output(2, 1) = output(2, 1) + tempw1 * (tempx2 - tempx1) + (tempw2 - tempw1) * (tempx2 - tempx1) / 2
                output(3, 1) = output(3, 1) + tempw1 * (tempx2 - tempx1) * ((tempx2 - tempx1) / 2 + (x - tempx2)) + (tempw2 - tempw1) * (tempx2 - tempx1) / 2 * ((tempx2 - tempx1) / 3 + (x - tempx2))
            End If
        Next
        Return output
    End Function
    ''' <summary>
    ''' Transverse deflection at x from cubic Hermite shape functions over Length: at x = 0 the
    ''' first function is 1 and the others 0, and at x = Length the third is 1. D must be set by an
    ''' update call first, and this local N hides the end-force field.
    ''' </summary>
    Public Function GetU(ByVal x)
        Dim N(1, 4) As Single
        N(1, 1) = (2 * x ^ 3 - 3 * x ^ 2 * Length + Length ^ 3) / Length ^ 3
        N(1, 2) = (x ^ 3 * Length - 2 * x ^ 2 * Length ^ 2 + x * Length ^ 3) / Length ^ 3
        N(1, 3) = (-2 * x ^ 3 + 3 * x ^ 2 * Length) / Length ^ 3
        N(1, 4) = (x ^ 3 * Length - x ^ 2 * Length ^ 2) / Length ^ 3

        Return MatrixOperations.multiplyMatrix(N, D)(1, 1)
    End Function
    ''' <summary>
    ''' Rotates the local stiffness to global as T transposed times K times T, skipping the products
    ''' when theta is zero, then adds each entry at the rows of its node block; with EndNode 3,
    ''' local index 5 maps to row 11.
    ''' </summary>
    Public Sub GlobalKbeam(ByRef GlobalK)
        Dim LocalK(,) As Single = getLocalK()
        Dim tempLocalK(6, 6) As Single
        If theta <> 0 Then
            Dim LocalT(,) As Single = getLocalT()
            tempLocalK = MatrixOperations.multiplyMatrix(MatrixOperations.multiplyMatrix(MatrixOperations.TransposeMatrix(LocalT), LocalK), LocalT)
        Else
            tempLocalK = LocalK
        End If
        Dim i, j, m, k As Integer
        For j = 1 To 6
            For k = 1 To 6
                If j <= 3 Then
                    m = StartNode * 3 + j
                Else
                    m = EndNode * 3 + j - 3
                End If
                If k <= 3 Then
                    i = StartNode * 3 + k
                Else
                    i = EndNode * 3 + k - 3
                End If
                ' Adds rather than assigns, so elements sharing a node sum their stiffness into
                ' the same entries.
                GlobalK(m, i) = GlobalK(m, i) + tempLocalK(j, k)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Sums the fixed-end forces of all loads into Glb with flipped sign, stores them in Po for the
    ''' later update, rotates them to global and adds them to GlobalF at the StartNode and EndNode
    ''' blocks.
    ''' </summary>
    Public Sub GlobalForce(ByRef GlobalF)
        Dim Glb(6, 1) As Single
        Dim Glbo(6, 1) As Single
        Dim LoadItem As Integer
        Dim tempLocalOut(,) As Single
        For LoadItem = 1 To Me.PointLoads.Count
            tempLocalOut = GetEquivNodalForcesPoint(Me.PointLoads(LoadItem - 1).X, Me.PointLoads(LoadItem - 1).P)
            Glb(2, 1) = Glb(2, 1) - tempLocalOut(2, 1)
            Glb(3, 1) = Glb(3, 1) - tempLocalOut(3, 1)
            Glb(5, 1) = Glb(5, 1) - tempLocalOut(5, 1)
            Glb(6, 1) = Glb(6, 1) - tempLocalOut(6, 1)
        Next
        Dim tempLocalLoad(,) As Single
        ' Only the count of warning is checked, so a single message box appears however many NaN
        ' entries occur.
        Dim warning As New List(Of String)
        For LoadItem = 1 To Me.DistributedLoads.Count
            If DistributedLoads(LoadItem - 1).x1 <> DistributedLoads(LoadItem - 1).x2 Then
                tempLocalLoad = GetEquivNodalForcesDist(Length, DistributedLoads(LoadItem - 1).x1, DistributedLoads(LoadItem - 1).x2, DistributedLoads(LoadItem - 1).w1, DistributedLoads(LoadItem - 1).w2)
                If Double.IsNaN(tempLocalLoad(2, 1)) Then
                    warning.Add(LoadItem & " has NAN(3,0)")
                End If
                If Double.IsNaN(tempLocalLoad(3, 1)) Then
                    warning.Add(LoadItem & " has NAN(2,0)")
                End If
                If Double.IsNaN(tempLocalLoad(5, 1)) Then
                    warning.Add(LoadItem & " has NAN(16,0)")
                End If
                If Double.IsNaN(tempLocalLoad(6, 1)) Then
                    warning.Add(LoadItem & " has NAN(17,0)")
                End If
                Glb(2, 1) = Glb(2, 1) - tempLocalLoad(2, 1)
                Glb(3, 1) = Glb(3, 1) - tempLocalLoad(3, 1)
                Glb(5, 1) = Glb(5, 1) - tempLocalLoad(5, 1)
                Glb(6, 1) = Glb(6, 1) - tempLocalLoad(6, 1)
            End If
        Next
        If warning.Count > 0 Then
            MsgBox("Warning: NAN value appeared while calculating equilavent nodal load!", MsgBoxStyle.OkOnly, UnitConversions.AppTitle & " defines error ")
        End If
        ' Po keeps the summed start entries as returned by the nodal-force functions and the end
        ' entries negated, matching how updateElements combines them with NUT.
        Po(2, 1) = -Glb(2, 1)
        Po(3, 1) = -Glb(3, 1)
        Po(5, 1) = Glb(5, 1)
        Po(6, 1) = Glb(6, 1)

        If theta <> 0 Then
            Glbo = MatrixOperations.multiplyMatrix(MatrixOperations.TransposeMatrix(getLocalT), Glb)
        Else
            Glbo = Glb
        End If
        Dim j As Integer
        For LoadItem = 1 To 6
            If LoadItem <= 3 Then
                j = StartNode * 3 + LoadItem
            Else
                j = EndNode * 3 + LoadItem - 3
            End If
            GlobalF(j, 1) = GlobalF(j, 1) + Glbo(LoadItem, 1)
        Next
    End Sub
    ''' <summary>
    ''' Euler-Bernoulli frame stiffness in local axes: EA/L terms couple entries 1 and 4, and the
    ''' bending terms 12EI/L^3, 6EI/L^2, 4EI/L and 2EI/L fill the rest; every off-diagonal entry is
    ''' mirrored, so the matrix is symmetric.
    ''' </summary>
    Public Function getLocalK()
        Dim LocalK(6, 6) As Single
        LocalK(1, 1) = E * Area / Length
        LocalK(2, 2) = 12 * E * Iy / Length ^ 3
        LocalK(3, 3) = 4 * E * Iy / Length
        LocalK(4, 4) = LocalK(1, 1)
        LocalK(5, 5) = LocalK(2, 2)
        LocalK(6, 6) = LocalK(3, 3)

        LocalK(1, 4) = -E * Area / Length
        LocalK(4, 1) = LocalK(1, 4)
        LocalK(2, 3) = 6 * E * Iy / Length ^ 2
        LocalK(3, 2) = LocalK(2, 3)

        LocalK(2, 5) = -12 * E * Iy / Length ^ 3
        LocalK(5, 2) = LocalK(2, 5)

        LocalK(2, 6) = 6 * E * Iy / Length ^ 2
        LocalK(6, 2) = LocalK(2, 6)

        LocalK(3, 5) = -6 * E * Iy / Length ^ 2
        LocalK(5, 3) = LocalK(3, 5)

        LocalK(3, 6) = 2 * E * Iy / Length
        LocalK(6, 3) = LocalK(3, 6)

        LocalK(5, 6) = -6 * E * Iy / Length ^ 2
        LocalK(6, 5) = LocalK(5, 6)
        Return LocalK
    End Function
    ''' <summary>
    ''' Rotation by theta applied to both translation pairs, leaving rotations 3 and 6 unchanged.
    ''' </summary>
    Public Function getLocalT()
        Dim LocalT(6, 6) As Single
        LocalT(1, 1) = Math.Cos(theta)
        LocalT(2, 2) = Math.Cos(theta)
        LocalT(1, 2) = Math.Sin(theta)
        LocalT(2, 1) = -Math.Sin(theta)
        LocalT(3, 3) = 1
        LocalT(4, 4) = LocalT(1, 1)
        LocalT(5, 5) = LocalT(2, 2)
        LocalT(4, 5) = LocalT(1, 2)
        LocalT(5, 4) = LocalT(2, 1)
        LocalT(6, 6) = 1
        Return LocalT
    End Function
    ''' <summary>
    ''' Fixed-end forces of a trapezoidal load by the force method: first the simply supported
    ''' reactions, then the end-rotation terms q1 and q2 of that beam, then the end moments that
    ''' cancel them. Callers skip loads with x1 equal to x2 because c appears in denominators.
    ''' </summary>
    Public Function GetEquivNodalForcesDist(ByVal l, ByRef x1, ByRef x2, ByRef w1, ByRef w2)
        Dim z(6, 1) As Single
        Dim a, b, c As Single
        Dim w, m1, xp, q1, q2 As Single

        a = x1
        b = l - a - b
        c = x2 - x1

        ' w is minus the end reaction of the simply supported span, found as the load's moment
        ' about the start divided by l; m1 is the start reaction with the same sign, so w plus m1
        ' equals minus the total load.
        w = -(w1 * c * (c / 2 + a) + (w2 - w1) * c / 2 * (2 * c / 3 + a)) / l
        m1 = -(w1 + (w2 - w1) / 2) * c - w

        ' q1 and q2 are integrals over 0 to a, a to a+c and a+c to l, each evaluated as the
        ' antiderivative at the upper bound minus the antiderivative at the lower bound.
        q1 = 0
        xp = a
        q1 = q1 + m1 * xp ^ 3 / (3 * l)
        xp = 0
        q1 = q1 - m1 * xp ^ 3 / (3 * l)
        xp = a + c
        q1 = q1 + xp ^ 2 * ((w1 - w2) * (10 * a ^ 3 - 20 * a ^ 2 * xp + 15 * a * xp ^ 2 - 4 * xp ^ 3) + 5 * c * (6 * a ^ 2 * w1 - 8 * a * w1 * xp + xp * (8 * m1 + 3 * w1 * xp))) / (120 * c * l)
        xp = a
        q1 = q1 - xp ^ 2 * ((w1 - w2) * (10 * a ^ 3 - 20 * a ^ 2 * xp + 15 * a * xp ^ 2 - 4 * xp ^ 3) + 5 * c * (6 * a ^ 2 * w1 - 8 * a * w1 * xp + xp * (8 * m1 + 3 * w1 * xp))) / (120 * c * l)
        xp = l
        q1 = q1 + (-(c * (3 * a * (w1 + w2) + c * (w1 + 2 * w2)) * xp ^ 2) / 2 + (2 * m1 + c * (w1 + w2)) * xp ^ 3) / (6 * l)
        xp = a + c
        q1 = q1 - (-(c * (3 * a * (w1 + w2) + c * (w1 + 2 * w2)) * xp ^ 2) / 2 + (2 * m1 + c * (w1 + w2)) * xp ^ 3) / (6 * l)

        q2 = 0
        xp = a
        q2 = q2 + m1 * (3 * l - 2 * xp) * xp ^ 2 / (6 * l)
        xp = 0
        q2 = q2 - m1 * (3 * l - 2 * xp) * xp ^ 2 / (6 * l)
        xp = a + c
        q2 = q2 + xp * (5 * c * (4 * l * (3 * a ^ 2 * w1 + 3 * m1 * xp - 3 * a * w1 * xp + w1 * xp ^ 2) - xp * (6 * a ^ 2 * w1 + 8 * m1 * xp - 8 * a * w1 * xp + 3 * w1 * xp ^ 2)) + (w1 - w2) * (-5 * l * (-4 * a ^ 3 + 6 * a ^ 2 * xp - 4 * a * xp ^ 2 + xp ^ 3) + xp * (-10 * a ^ 3 + 20 * a ^ 2 * xp - 15 * a * xp ^ 2 + 4 * xp ^ 3))) / (120 * c * l)
        xp = a
        q2 = q2 - xp * (5 * c * (4 * l * (3 * a ^ 2 * w1 + 3 * m1 * xp - 3 * a * w1 * xp + w1 * xp ^ 2) - xp * (6 * a ^ 2 * w1 + 8 * m1 * xp - 8 * a * w1 * xp + 3 * w1 * xp ^ 2)) + (w1 - w2) * (-5 * l * (-4 * a ^ 3 + 6 * a ^ 2 * xp - 4 * a * xp ^ 2 + xp ^ 3) + xp * (-10 * a ^ 3 + 20 * a ^ 2 * xp - 15 * a * xp ^ 2 + 4 * xp ^ 3))) / (120 * c * l)
        xp = l
        q2 = q2 + -(xp * (c ^ 2 * (w1 + 2 * w2) * (2 * l - xp) + 2 * m1 * xp * (-3 * l + 2 * xp) + c * (w1 + w2) * (6 * l * a - 3 * l * xp - 3 * a * xp + 2 * xp ^ 2))) / (12 * l)
        xp = a + c
        q2 = q2 - -(xp * (c ^ 2 * (w1 + 2 * w2) * (2 * l - xp) + 2 * m1 * xp * (-3 * l + 2 * xp) + c * (w1 + w2) * (6 * l * a - 3 * l * xp - 3 * a * xp + 2 * xp ^ 2))) / (12 * l)

        ' l/3 and l/6 are the end rotations of a simple span under a unit end moment, with EI
        ' factored out. The next two lines solve fab*Mi + fb*Mj = -q1 and fa*Mi + fab*Mj = -q2;
        ' the denominator fab - fa*fb/fab equals -l/2, for example -3 when l = 6.
        Dim fa As Single = l / 3
        Dim fab As Single = l / 6
        Dim fb As Single = l / 3
        Dim Mi As Single
        Dim Mj As Single = (fa * q1 / fab - q2) / (fab - fa * fb / fab)
        Mi = (-fb * Mj - q1) / fab

        ' The end moments add a shear couple (Mj - Mi)/l with opposite signs at the two ends, and
        ' the end moment Mj is stored negated.
        z(2, 1) = m1 + (Mj - Mi) / l
        z(3, 1) = Mi
        z(5, 1) = w - (Mj - Mi) / l
        z(6, 1) = -Mj
        Return z
    End Function

    ''' <summary>
    ''' Fixed-end forces of a point load P at distance X from the start. For Length 4, X 1 and P 8:
    ''' z(2) = -6.75, z(3) = 4.5, z(5) = -1.25, z(6) = -1.5, and the two shears sum to -P.
    ''' </summary>
    Public Function GetEquivNodalForcesPoint(ByVal X, ByVal P)
        Dim a, b As Single
        a = X
        b = Length - a
        Dim z(6, 1) As Single
        z(2, 1) = z(2, 1) + -1 * P * b ^ 2 / Length ^ 3 * (Length + 2 * a)
        z(3, 1) = z(3, 1) + P * a * b ^ 2 / Length ^ 2
        z(5, 1) = z(5, 1) + -1 * P * a ^ 2 / Length ^ 3 * (Length + 2 * b)
        z(6, 1) = z(6, 1) + -P * b * a ^ 2 / Length ^ 2

        Return z

    End Function


End Class
