''' <summary>
''' Models one bridge span between StartPosition and EndPosition. SectionEvolution records how the
''' cross-section varies along the span, and the span builds a chain of beam nodes and elements from
''' it. The span writes those nodes and elements, plus their recorders, to the output file opened as
''' number 1. It reads recorded displacements back into Disps and builds graphics buffers for the
''' undeformed and deformed shapes. Nodes must be added with addNodeStick before
''' generateEelementsStick runs, and Disps grows in step with Nodes so the import and
''' deformed-drawing routines can index both lists by the same position. save and load write and
''' read the same line layout.
''' </summary>
Public Class BridgeSpan

    ''' <summary>
    ''' Positions measured along the bridge; their difference is the span length used by
    ''' modifySection and by load when rescaling fractional section positions.
    ''' </summary>
    Public StartPosition As Double
    Public EndPosition As Double

    Public id As Integer

    ''' <summary>
    ''' Only save writes these flags and only load sets them from text; nothing else here reads
    ''' them.
    ''' </summary>
    Public contineousStart As Boolean = False
    Public contineousEnd As Boolean = False

    ''' <summary>
    ''' Set to True by modifySection and False by modifySectionNPrismatic; save uses it to choose
    ''' between the one-line and the block section format.
    ''' </summary>
    Public Prismatic As Boolean = False
    ''' <summary>
    ''' Filled only by modifySection and CopyMe; drawing, element generation and saving take their
    ''' section data from SectionEvolution.
    ''' </summary>
    Public sectionIds As New List(Of Integer)
    Public SectionEvolution As New SectionEvolution

    ''' <summary>
    ''' Points used only by drawSpan; each point's L picks the section drawn there.
    ''' </summary>
    Public DrawPoints As New List(Of NodeLORNETIA)
    ''' <summary>
    ''' Analysis nodes in order along the span; Disps holds one entry per node at the same index.
    ''' </summary>
    Public Nodes As New List(Of NodeLORNETIA)
    ''' <summary>
    ''' Typed as Object, so AddLocalLoad and exportElement are resolved at run time.
    ''' </summary>
    Public Elements As New List(Of Object)
    Public Disps As New List(Of Displacement)
    Public DispScale As Double

    Public Sub New(ByRef id As Integer,
                   ByRef li As Double,
                   ByRef lf As Double,
                   sections As List(Of Object),
                   xi As List(Of Point))

        Me.id = id
        Me.StartPosition = li
        Me.EndPosition = lf

    End Sub
    Public Sub New(ByRef id As Integer,
        ByRef li As Double,
        ByRef lf As Double,
        sections As Object)

        Me.id = id
        Me.StartPosition = li
        Me.EndPosition = lf

    End Sub

    Public Sub New(ByRef id As Integer, ByRef li As Double, ByRef lf As Double)

        Me.id = id
        Me.StartPosition = li
        Me.EndPosition = lf

    End Sub
    ''' <summary>
    ''' Replaces id and the end positions only; SectionEvolution, Nodes and Elements keep what they
    ''' held.
    ''' </summary>
    Public Sub modifyBasicProperties(ByRef id As Integer, ByRef li As Double, ByRef lf As Double)
        Me.id = id
        Me.StartPosition = li
        Me.EndPosition = lf
    End Sub
    ''' <summary>
    ''' The copy gets id, positions, sectionIds and SectionEvolution.CopyMe; Prismatic, the
    ''' continuity flags, draw points, nodes, elements and displacements stay at their defaults in
    ''' the copy.
    ''' </summary>
    Public Function CopyMe()

        Dim ss As New BridgeSpan(id, StartPosition, EndPosition)
        ss.StartPosition = StartPosition
        ss.EndPosition = EndPosition

        For i = 0 To sectionIds.Count - 1
            ss.sectionIds.Add(sectionIds(i))
        Next
        ss.SectionEvolution = SectionEvolution.CopyMe

        Return ss

    End Function
    ''' <summary>
    ''' Makes the span prismatic with a single section entry whose position is the span length, with
    ''' an empty transition type; a span from 10 to 35 stores 25.
    ''' </summary>
    Public Sub modifySection(sectionId As Integer)

        SectionEvolution.clear()
        SectionEvolution.sectionIds.Add(sectionId)
        SectionEvolution.Positions.Add(EndPosition - StartPosition)
        SectionEvolution.TypeToNext.Add("")

        sectionIds.Clear()
        sectionIds.Add(sectionId)
        Prismatic = True

    End Sub
    ''' <summary>
    ''' Replaces the section variation entry by entry; l and type must hold at least as many items
    ''' as sectionIds. Positions are stored as given, so callers pass them in span coordinates, as
    ''' load does. CalculatesParabolaData runs after all entries are added.
    ''' </summary>
    Public Sub modifySectionNPrismatic(ByRef sectionIds As List(Of Integer), ByRef l As List(Of Double), ByRef type As List(Of String))

        SectionEvolution.clear()
        For i = 0 To sectionIds.Count - 1
            SectionEvolution.Positions.Add(l(i))
            SectionEvolution.TypeToNext.Add(type(i))
            SectionEvolution.sectionIds.Add(sectionIds(i))
        Next
        SectionEvolution.CalculatesParabolaData()


        Me.Prismatic = False

    End Sub
    ''' <summary>
    ''' Draw points get id 0 and zero for the last two node arguments; drawSpan reads only their
    ''' coordinates, L and Rz.
    ''' </summary>
    Public Sub DefineDrawPoint(x As Double, y As Double, z As Double, L As Double, Rz As Double)


        DrawPoints.Add(New NodeLORNETIA(0, x, y, z, L, Rz, 0, 0))

    End Sub
    ''' <summary>
    ''' Adds a node together with an empty displacement so Disps stays aligned with Nodes; Nodeid is
    ''' advanced by reference so the caller's numbering continues across calls.
    ''' </summary>
    Public Sub addNodeStick(ByRef Nodeid As Integer, x As Double, y As Double, z As Double, L As Double, Rz As Double)

        Disps.Add(New Displacement)
        Nodes.Add(New NodeLORNETIA(Nodeid, x, y, z, L, Rz, 0, 0))
        Nodeid += 1

    End Sub
    ''' <summary>
    ''' Rebuilds one element between each pair of consecutive nodes, so 5 nodes give 4 elements;
    ''' Eleid is advanced by reference. Each element takes the section found at its first node's L.
    ''' </summary>
    Public Sub generateEelementsStick(ByRef Eleid As Integer)

        Elements.Clear()
        For i = 0 To Nodes.Count - 2

            Dim St = SectionEvolution.getSectionAt(Nodes(i).L)
            Elements.Add(New ElasticBeam(Eleid, Nodes(i), Nodes(i + 1), St.A, St.Igz, St.Igy, St.J, St.Eall, St.Gall, 0, 0, 1, St.Eall + 2))

            Eleid += 1

        Next

    End Sub
    ''' <summary>
    ''' Passes -q and dir to every element's AddLocalLoad; with no generated elements nothing is
    ''' added.
    ''' </summary>
    Public Sub exportGravityLoad(q, dir)

        For i = 0 To Elements.Count - 1

            Elements(i).AddLocalLoad(-q, dir)

        Next

    End Sub
    Public Sub exportElements()

        For i = 0 To Elements.Count - 1

            Elements(i).exportElement()

        Next

    End Sub
    Public Sub exportNodes()

        For i = 0 To Nodes.Count - 1

            Nodes(i).record()

        Next

    End Sub
    ''' <summary>
    ''' Writes a recorder for the node id range from the first to the last node, six degrees of
    ''' freedom, to the file name ImportDisplacementRecorders opens. The range relies on consecutive
    ''' node ids as addNodeStick assigns them, and needs at least one node.
    ''' </summary>
    Public Sub exportDisplacementRecorders(analysisID)
        PrintLine(1, "recorder Node -file " & analysisID & "_" & id & "_Node_Disp.csv -time -nodeRange " & Nodes(0).id & " " & Nodes(Nodes.Count - 1).id & " -dof 1 2 3 4 5 6 disp")
    End Sub
    ''' <summary>
    ''' Writes an eigen recorder to modeid_id_Node_disp.csv, the name ImportModalRecorders opens,
    ''' then a braced node list and a closing line. With modeid 2 and nodes 7 and 8 the braced line
    ''' is {2 -node 7 -dof 1 2 3 4 5 6 2 -node 8 -dof 1 2 3 4 5 6 2}.
    ''' </summary>
    Public Sub exportModalRecorders(modeid)


        PrintLine(1, "recorder Node -file " & modeid & "_" & id & "_Node_disp.csv -time -dof 1 2 3 4 5 6 eigen " & Chr(34) & "")

        Dim strr As String = modeid
        For i = 0 To Nodes.Count - 1
            strr = strr & " -node " & Nodes(i).id & " -dof 1 2 3 4 5 6 " & modeid & ""
        Next
        PrintLine(1, "{" & strr & "}")
        PrintLine(1, "recorder end")

    End Sub
    ''' <summary>
    ''' Reads only the first line of the modal file, split on double quotes and spaces. Field 0 is
    ''' skipped, and node j then reads fields 1+6j to 6+6j, converted implicitly from text.
    ''' </summary>
    Public Sub ImportModalRecorders(url, modeid)

        ' VB strings have no escapes, so two backslash characters are placed between folder and
        ' file name.
        Dim loc As String = url + "\\" & modeid & "_" & id & "_Node_disp.csv"

        Dim sr As IO.StreamReader = New IO.StreamReader(loc)

        Dim words As String()
        Dim i As Integer = 0

        Do While Not sr.EndOfStream


            Dim sCurrentLine As String = sr.ReadLine
            words = sCurrentLine.Split(New String() {ChrW(34), " "}, StringSplitOptions.RemoveEmptyEntries)

            i += 1
            Dim ii = 1

            For j = 0 To Nodes.Count - 1

                Disps(j).TranslationX = words(ii)
                Disps(j).TranslationY = words(ii + 1)
                Disps(j).TranslationZ = words(ii + 2)
                Disps(j).RotationX = words(ii + 3)
                Disps(j).RotationY = -words(ii + 4)
                Disps(j).RotationZ = words(ii + 5)

                ii += 6
            Next

            Exit Do

        Loop

        sr.Close()

    End Sub
    ''' <summary>
    ''' Loads the row whose zero-based line index equals timestep, so timestep 3 takes the fourth
    ''' line. If the file is shorter, Disps keeps its previous values. Fields are split on commas
    ''' and spaces, field 0 is skipped and six values follow per node in node order.
    ''' </summary>
    Public Sub ImportDisplacementRecorders(url, analysisID, timestep)


        Dim loc As String = url + "\\" & analysisID & "_" & id & "_Node_Disp.csv"

        Dim sr As IO.StreamReader = New IO.StreamReader(loc)

        Dim words As String()
        Dim i As Integer = 0
        Do While sr.Peek() >= 0


            Dim sCurrentLine As String = sr.ReadLine



            words = sCurrentLine.Split(New String() {",", " "}, StringSplitOptions.RemoveEmptyEntries)

            i += 1

            ' i is incremented before this test, so i - 1 is the zero-based index of the current
            ' line.
            If i - 1 = timestep Then

                Dim ii = 1

                For j = 0 To Nodes.Count - 1

                    Disps(j).TranslationX = words(ii)
                    Disps(j).TranslationY = words(ii + 1)
                    Disps(j).TranslationZ = words(ii + 2)
                    Disps(j).RotationX = words(ii + 3)
                    ' The Y rotation is stored negated, unlike the other five components, here and
                    ' in ImportModalRecorders.
                    Disps(j).RotationY = -words(ii + 4)
                    Disps(j).RotationZ = words(ii + 5)

                    ii += 6
                Next



                Exit Do
            End If

        Loop

        sr.Close()

    End Sub
    ''' <summary>
    ''' Returns the span's first node in a one-item list; Nodes must not be empty.
    ''' </summary>
    Public Function InterfaceStart()
        Return New List(Of NodeLORNETIA) From {Nodes(0)}
    End Function
    Public Function InterfaceEnd()
        Return New List(Of NodeLORNETIA) From {Nodes(Nodes.Count - 1)}
    End Function
    ''' <summary>
    ''' True means there is nothing to draw: no section entries, no draw points or zero length.
    ''' drawSpan needs the opposite, since it reads DrawPoints(0) and a section at once.
    ''' </summary>
    Public Function BoleanDraw()

        If SectionEvolution.sectionIds.Count = 0 Or DrawPoints.Count = 0 Or EndPosition - StartPosition = 0 Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Same test for the deformed view, checking Nodes instead of DrawPoints.
    ''' </summary>
    Public Function BoleanDrawDeformed()

        If SectionEvolution.sectionIds.Count = 0 Or Nodes.Count = 0 Or EndPosition - StartPosition = 0 Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Stacks the section outline drawn at each draw point, offset by xm, ym and zm, into one
    ''' graphics object. Array sizes assume every point's section has the counts of the first
    ''' section's first girder. Each point adds vertices, colours and face indices. Later points
    ''' also add side indices to the previous point, and the first and last points add their end
    ''' wire indices.
    ''' </summary>
    Public Function drawSpan(ByRef xm As Double, ByRef ym As Double, ByRef zm As Double)

        Dim St As DeckSection = SectionEvolution.getSectionAt(DrawPoints(0).L)
        Dim Go As New GraphicsObjectInt


        Dim cantinterpol As Integer = DrawPoints.Count
        Dim vr(cantinterpol * St.girders(0).numVertex - 1) As Single
        Dim vGr(cantinterpol * St.girders(0).numVertex - 1) As Single
        Dim clr(cantinterpol * St.girders(0).numVertex - 1) As Single
        ' Side index sets exist only between neighbouring points, so 3 points need 3 face sets
        ' plus 2 side sets.
        Dim ir(cantinterpol * St.girders(0).numIndices + (cantinterpol - 1) * St.girders(0).numSideNdices - 1) As Integer


        Dim vrW(cantinterpol * St.girders(0).numVertex - 1) As Single
        Dim irW(cantinterpol * St.girders(0).numWireIndices + (cantinterpol - 1) * St.girders(0).numWireSideIndices - 1) As Integer

        Dim cant2 As Integer
        Dim cant3 As Integer
        Dim cant4 As Integer
        Dim cant5 As Integer

        Dim sectionGraphicsStorage As SectionGraphicsStorage = St.girders(0).DrawSection(xm + DrawPoints(0).x, ym + DrawPoints(0).y, zm + DrawPoints(0).z, 0, False, 0, 0, DrawPoints(0).Rz)

        For i = 0 To sectionGraphicsStorage.Sectionvertices.Count - 1
            vr(cant2) = sectionGraphicsStorage.Sectionvertices(i)
            vGr(cant2) = sectionGraphicsStorage.Sectionvertices(i)
            cant2 += 1

            clr(cant4) = sectionGraphicsStorage.Sectioncolors(i)
            cant4 += 1
        Next
        For i = 0 To sectionGraphicsStorage.Sectionindices.Count - 1
            ir(cant3) = sectionGraphicsStorage.Sectionindices(i)
            cant3 += 1
        Next
        For i = 0 To sectionGraphicsStorage.Wireindices.Count - 1


            irW(cant5) = sectionGraphicsStorage.Wireindices(i)
            cant5 += 1
        Next

        For j = 1 To DrawPoints.Count - 1

            St = SectionEvolution.getSectionAt(DrawPoints(j).L)


            ' The fourth argument gives 23, 46 and 69 for j = 1, 2 and 3 and goes with True, while
            ' the first point passes 0 and False.
            sectionGraphicsStorage = St.girders(0).DrawSection(xm + DrawPoints(j).x, ym + DrawPoints(j).y, zm + DrawPoints(j).z, 23 + 23 * (j - 1), True, 0, 0, DrawPoints(j).Rz)

            For i = 0 To sectionGraphicsStorage.Sectionvertices.Count - 1
                vr(cant2) = sectionGraphicsStorage.Sectionvertices(i)
                vGr(cant2) = sectionGraphicsStorage.Sectionvertices(i)
                cant2 += 1

                clr(cant4) = sectionGraphicsStorage.Sectioncolors(i)
                cant4 += 1
            Next

            For i = 0 To sectionGraphicsStorage.Sectionindices.Count - 1
                ir(cant3) = sectionGraphicsStorage.Sectionindices(i)
                cant3 += 1
            Next


            For i = 0 To sectionGraphicsStorage.SideIndices.Count - 1
                ir(cant3) = sectionGraphicsStorage.SideIndices(i)
                cant3 += 1
            Next


            If j = DrawPoints.Count - 1 Then
                For i = 0 To sectionGraphicsStorage.Wireindices.Count - 1

                    irW(cant5) = sectionGraphicsStorage.Wireindices(i)
                    cant5 += 1
                Next
            End If
            For i = 0 To sectionGraphicsStorage.WireSideIndices.Count - 1
                irW(cant5) = sectionGraphicsStorage.WireSideIndices(i)
                cant5 += 1
            Next


        Next

        Go.vertices = vr
        ' Wirevertices receives the same vertex values as vertices.
        Go.Wirevertices = vGr
        Go.colors = clr
        Go.indices = ir

        Go.Wirecolors = vrW
        Go.Wireindices = irW

        Return Go

    End Function
    ''' <summary>
    ''' Uses the same stacking as drawSpan, but at the analysis nodes: each section is moved by
    ''' scale times its node's translations and turned by scaled rotations, with Z added to the
    ''' node's Rz. Scale 0 draws the mesh undeformed. Sizes come from the section itself rather than
    ''' from a girder.
    ''' </summary>
    Public Function drawDeformedSpan(scale)

        Dim St = SectionEvolution.getSectionAt(Nodes(0).L)
        Dim Go As New GraphicsObjectLORNETIA


        Dim cantinterpol As Integer = Nodes.Count
        Dim vr(cantinterpol * St.numVertex - 1) As Single
        Dim clr(cantinterpol * St.numVertex - 1) As Single
        Dim ir(cantinterpol * St.numIndices + (cantinterpol - 1) * St.numSideNdices - 1) As Short


        Dim vrW(cantinterpol * St.numVertex - 1) As Single
        Dim irW(cantinterpol * St.numWireIndices + (cantinterpol - 1) * St.numWireSideIndices - 1) As Short

        Dim cant2 As Integer
        Dim cant3 As Integer
        Dim cant4 As Integer
        Dim cant5 As Integer

        Dim sectionGraphicsStorage As SectionGraphicsStorageLORNETIA = St.DrawDeformedSection(Nodes(0).x + scale * Disps(0).TranslationX, Nodes(0).y + scale * Disps(0).TranslationY, Nodes(0).z + scale * Disps(0).TranslationZ, 0, False, scale * Disps(0).RotationX, scale * Disps(0).RotationY, Nodes(0).Rz + scale * Disps(0).RotationZ)

        For i = 0 To sectionGraphicsStorage.Sectionvertices.Count - 1
            vr(cant2) = sectionGraphicsStorage.Sectionvertices(i)
            cant2 += 1

            clr(cant4) = sectionGraphicsStorage.Sectioncolors(i)
            cant4 += 1
        Next
        For i = 0 To sectionGraphicsStorage.Sectionindices.Count - 1
            ir(cant3) = sectionGraphicsStorage.Sectionindices(i)
            cant3 += 1
        Next
        For i = 0 To sectionGraphicsStorage.Wireindices.Count - 1


            irW(cant5) = sectionGraphicsStorage.Wireindices(i)
            cant5 += 1
        Next

        For j = 1 To Nodes.Count - 1

            St = SectionEvolution.getSectionAt(Nodes(j).L)


            sectionGraphicsStorage = St.DrawDeformedSection(Nodes(j).x + scale * Disps(j).TranslationX, Nodes(j).y + scale * Disps(j).TranslationY, Nodes(j).z + scale * Disps(j).TranslationZ, 23 + 23 * (j - 1), True, scale * Disps(j).RotationX, scale * Disps(j).RotationY, Nodes(j).Rz + scale * Disps(j).RotationZ)

            For i = 0 To sectionGraphicsStorage.Sectionvertices.Count - 1
                vr(cant2) = sectionGraphicsStorage.Sectionvertices(i)
                cant2 += 1

                clr(cant4) = sectionGraphicsStorage.Sectioncolors(i)
                cant4 += 1
            Next

            For i = 0 To sectionGraphicsStorage.Sectionindices.Count - 1
                ir(cant3) = sectionGraphicsStorage.Sectionindices(i)
                cant3 += 1
            Next


            For i = 0 To sectionGraphicsStorage.SideIndices.Count - 1
                ir(cant3) = sectionGraphicsStorage.SideIndices(i)
                cant3 += 1
            Next


            If j = Nodes.Count - 1 Then
                For i = 0 To sectionGraphicsStorage.Wireindices.Count - 1

                    irW(cant5) = sectionGraphicsStorage.Wireindices(i)
                    cant5 += 1
                Next
            End If
            For i = 0 To sectionGraphicsStorage.WireSideIndices.Count - 1
                irW(cant5) = sectionGraphicsStorage.WireSideIndices(i)
                cant5 += 1
            Next


        Next

        Go.vertices = vr
        Go.colors = clr
        Go.indices = ir

        Go.Wirecolors = vrW
        Go.Wireindices = irW

        Return Go

    End Function
    ''' <summary>
    ''' Writes the header and flags, then either one section line when prismatic or a sections block
    ''' of id, transition type and position per entry, ended by end; load reads this layout back.
    ''' </summary>
    Public Sub save()

        PrintLine(1, "span " & id)
        PrintLine(1, "contineousStart " & contineousStart)
        PrintLine(1, "contineousEnd " & contineousEnd)

        If Prismatic Then
            PrintLine(1, "section " & SectionEvolution.sectionIds(0))
            Return
        End If

        PrintLine(1, "sections")
        For i = 0 To SectionEvolution.sectionIds.Count - 1
            PrintLine(1, SectionEvolution.sectionIds(i) & "," & SectionEvolution.TypeToNext(i) & "," & SectionEvolution.Positions(i))
        Next
        PrintLine(1, "end")


    End Sub
    ''' <summary>
    ''' Expects sr at the span line written by save; that line is read and discarded, so id is not
    ''' restored. Flags convert from their text, and a single section goes through modifySection.
    ''' </summary>
    Public Sub load(sr)


        Dim words As String() = sr.ReadLine.Split(New String() {" ", ","}, StringSplitOptions.RemoveEmptyEntries)

        words = sr.ReadLine.Split(New String() {" ", ","}, StringSplitOptions.RemoveEmptyEntries)
        contineousStart = words(1)

        words = sr.ReadLine.Split(New String() {" ", ","}, StringSplitOptions.RemoveEmptyEntries)
        contineousEnd = words(1)

        words = sr.ReadLine.Split(New String() {" ", ","}, StringSplitOptions.RemoveEmptyEntries)

        If words(0) = "section" Then

            modifySection(words(1))
        ElseIf words(0) = "sections" Then

            Dim l As New List(Of Double)
            Dim ids As New List(Of Integer)
            Dim typ As New List(Of String)
            Do While words(0) <> "end"
                words = sr.ReadLine.Split(New String() {" ", ","}, StringSplitOptions.RemoveEmptyEntries)

                If words(0) = "end" Then
                    Exit Do
                End If

                ' Each block line is id, transition type, position, converted implicitly from
                ' text.
                ids.Add(words(0))
                typ.Add(words(1))
                l.Add(words(2))

            Loop
            ' The block must hold at least one entry, since l(0) is read. Fractions from 0 to 1
            ' are mapped onto the span: start 10, end 30 and fractions 0, 0.5, 1 become 10, 20,
            ' 30. Other lists pass through unchanged.
            If l(0) = 0 And l(l.Count - 1) = 1 Then

                'recorrect
                For j = 0 To l.Count - 1
                    l(j) = StartPosition + (EndPosition - StartPosition) * l(j)
                Next
                modifySectionNPrismatic(ids, l, typ)

            Else
                modifySectionNPrismatic(ids, l, typ)
            End If
        End If

    End Sub

End Class
