''' <summary>
''' Models a straight cap beam between two end nodes: it keeps 11 evenly spaced points for drawing,
''' a section evolution that gives the section along the span, and the finite-element nodes and
''' fiber elements written out for analysis. export runs the analysis path in a fixed order:
''' generateNodes builds and numbers FEM_Nodes, the section at position 0 is recorded, the nodes are
''' recorded, generateElementsFiberModel joins consecutive nodes into elements, and those elements
''' are recorded, with headers written through PrintLine to file number 27. exportGravityLoad and
''' InterfaceNodes read the lists left by that path, so they find them empty before it runs. draw
''' builds one mesh from sections placed at DRAW_Nodes.
''' </summary>
Public Class CapBeam

#Region "Π.Ιδιότητες"

    ''' <summary>
    ''' Node Αρχής του φορέα
    ''' </summary>
    ''' <remarks></remarks>
    Public startingNode As NodeLORNETIA ''Node Αρχής του φορέα


    ''' <summary>
    ''' Node Τέλους του φορέα
    ''' </summary>
    ''' <remarks></remarks>
    Public FinalNode As NodeLORNETIA ''Node Τέλους του φορέα

    ''' <summary>
    ''' Eleven points from startingNode to FinalNode, rebuilt by generateDrawPoints; draw places one
    ''' section at each.
    ''' </summary>
    Public DRAW_Nodes As New List(Of NodeLORNETIA)

    ''' <summary>
    ''' Analysis nodes, shifted by the export offset and numbered by generateNodes; consecutive
    ''' pairs become elements.
    ''' </summary>
    Public FEM_Nodes As New List(Of NodeLORNETIA)

    ''' <summary>
    ''' Held as Object, so record and ExportVerticalBeamForce are resolved late at run time; filled
    ''' by generateElementsFiberModel.
    ''' </summary>
    Public FEM_Elements As New List(Of Object)

    ''' <summary>
    ''' Gives the section used along the span; export and draw read only the section at position 0.
    ''' </summary>
    Public SectionEvolution As New PierSectionEvolution
#End Region


#Region "Π.Λειτουργίες"
    ''' <summary>
    ''' Δημιουργεί ένα αντικείμενο φορέα
    ''' </summary>
    ''' <param name="nodei">Node πρώτου ορίου</param>
    ''' <param name="nodej">Node δεύτερου ορίου</param>
    Public Sub New(ByRef nodei As NodeLORNETIA, ByRef nodej As NodeLORNETIA)
        startingNode = nodei
        FinalNode = nodej
        generateDrawPoints()

    End Sub

    Public Sub generateDrawPoints()
        DRAW_Nodes.Clear()
        For I = 0 To 10 Step 1
            Dim W = startingNode.x + I * (FinalNode.x - startingNode.x) / 10
            Dim o = startingNode.y + I * (FinalNode.y - startingNode.y) / 10
            Dim k = startingNode.z + I * (FinalNode.z - startingNode.z) / 10

            ' The loop index becomes the first constructor argument; the last four arguments are
            ' zero.
            Dim p As New NodeLORNETIA(I, W, o, k, 0, 0, 0, 0)
            DRAW_Nodes.Add(p)

        Next

    End Sub

    Public Sub modifySection(section As Integer)
        ' Replaces any earlier segments with a single one running from 0 to the length
        ' NodeGeometry.BRAISnodeDistance returns for the two end nodes.
        SectionEvolution.clear()
        SectionEvolution.sectionIds.Add(section)
        SectionEvolution.StartLocations.Add(0)
        SectionEvolution.EndLocations.Add(NodeGeometry.BRAISnodeDistance(startingNode, FinalNode))

        generateDrawPoints()

    End Sub

    Public Sub modifyProperties(sectionevolution As PierSectionEvolution)
        Me.SectionEvolution = sectionevolution
        generateDrawPoints()
    End Sub

    ''' <summary>
    ''' The copy gets new end nodes with the same coordinates and first argument 0, so its
    ''' DRAW_Nodes are rebuilt by the constructor, while its FEM_Nodes and FEM_Elements start empty
    ''' until it is exported; its section evolution comes from SectionEvolution.CopyMe.
    ''' </summary>
    Public Function copyMe()
        Dim newStartNode As New NodeLORNETIA(0, startingNode.x, startingNode.y, startingNode.z, 0, 0, 0, 0)
        Dim endingnode As New NodeLORNETIA(0, FinalNode.x, FinalNode.y, FinalNode.z, 0, 0, 0, 0)
        Dim copyelem As New CapBeam(newStartNode, endingnode)

        copyelem.SectionEvolution = CType(SectionEvolution.CopyMe, PierSectionEvolution)


        Return copyelem
    End Function

    ''' <summary>
    ''' Επιστρέφει τους κόμβους αλληλεπίδρασης του με τμήματα σε Composite Links
    ''' </summary>
    ''' <remarks>Χρήσιμο για τα Cap Beam και τον κόμβο των Pier.
    ''' Για δοκούς δεν επιστρέφονται κόμβους καθώς το πεδίο αναζήτησης είναι ήδη ορισμένο</remarks>
    ''' <returns></returns>
    Public Function InterfaceNodes()
        ' Builds a new list holding the FEM_Nodes entries in their current order, so adding or
        ' removing items in the result leaves FEM_Nodes unchanged; it is empty before
        ' generateNodes runs.
        Dim su As New List(Of NodeLORNETIA)
        Dim kf As Integer

        For kf = 0 To FEM_Nodes.Count - 1 Step 1
            su.Add(FEM_Nodes(kf))
        Next
        Return su
    End Function
    ''' <summary>
    ''' Δημιουργεί τους κόμβους για την H/E
    ''' </summary>
    ''' <param name="xc">Μετατόπιεση Χ</param>
    ''' <param name="yc">Μετατόπιση Υ</param>
    ''' <param name="nodeid">Ομη Αρίθμησης</param>
    ''' <param name="additionalnodes">Έχδρομοι κόμβοι για διαχωρισμό του δοκαριού</param>
    Public Sub generateNodes(ByRef xc As Double, ByRef yc As Double, ByRef zc As Double, ByRef nodeid As Integer, ByRef additionalnodes As List(Of NodeLORNETIA))

        ' Both end nodes are shifted by (xc, yc, zc) before the extra split nodes are merged in
        ' through NodeGeometry.AddNodeNonDiplicate.
        FEM_Nodes.Clear()
        FEM_Nodes.Add(New NodeLORNETIA(0, xc + startingNode.x, yc + startingNode.y, zc + startingNode.z, 0, 0, 0, 0))
        FEM_Nodes.Add(New NodeLORNETIA(0, xc + FinalNode.x, yc + FinalNode.y, zc + FinalNode.z, 0, 0, 0, 0))

        For i = 0 To additionalnodes.Count - 1 Step 1
            NodeGeometry.AddNodeNonDiplicate(additionalnodes(i).x, additionalnodes(i).y, additionalnodes(i).z, FEM_Nodes)
        Next

        ' Sorting by distance from the shifted start node happens before numbering, so ids follow
        ' the sorted order, and neighbouring list entries become the element ends in
        ' generateElementsFiberModel.
        NodeGeometry.SortBydistanceWithId(xc + startingNode.x, yc + startingNode.y, zc + startingNode.z, FEM_Nodes)

        ' nodeid is ByRef and is advanced past the last id used; e.g. nodeid 100 with three nodes
        ' gives ids 100, 101, 102 and leaves the caller's counter at 103.
        For i = 0 To FEM_Nodes.Count - 1 Step 1
            FEM_Nodes(i).id = nodeid
            nodeid += 1
        Next

    End Sub
    ''' <summary>
    ''' Αρίθμηση Node
    ''' </summary>
    ''' <param name="Eleid"></param>
    Public Sub generateElementsFiberModel(ByRef Eleid As Integer)
        FEM_Elements.Clear()
        ' One element for each consecutive node pair, so N nodes give N-1 elements; with fewer
        ' than two nodes the loop does not run and the list stays empty.
        For i = 0 To FEM_Nodes.Count - 2 Step 1

            ' The section is looked up by the z coordinate of the segment's first node.
            Dim sect = SectionEvolution.getSectionAt(FEM_Nodes(i).z)

            ' Straight-line length between the two nodes; e.g. (0,0,0) to (3,4,0) gives 5.
            Dim Li As Double = Math.Sqrt((FEM_Nodes(i).x - FEM_Nodes(i + 1).x) ^ 2 + (FEM_Nodes(i).y - FEM_Nodes(i + 1).y) ^ 2 + (FEM_Nodes(i).z - FEM_Nodes(i + 1).z) ^ 2)
            Dim inick As Double = 0
            Dim inovz As Double = 0
            Dim inovy As Double = 0.8
            ' Each element takes cx and cy from the looked-up section and fixed values for the
            ' other arguments; Eleid is ByRef and ends one past the last id used.
            FEM_Elements.Add(New FiberElement(Eleid, FEM_Nodes(i), FEM_Nodes(i + 1), Li, sect.cx, 4, inick, inovz, inovy, sect.cy))
            Eleid += 1
        Next
    End Sub
    ''' <summary>
    ''' Εξαγωγή Στοιχείων
    ''' </summary>
    Public Sub exportElements()
        ' Each record call is late bound, so an entry without a record method fails only at run
        ' time.
        For i = 0 To FEM_Elements.Count - 1 Step 1
            FEM_Elements(i).record()
        Next
    End Sub
    ''' <summary>
    ''' Eξαγωγή Κόμβων. Σήμανση Κόμβου
    ''' </summary>
    Public Sub exportNodes()
        For i = 0 To FEM_Nodes.Count - 1 Step 1
            FEM_Nodes(i).record()
        Next
    End Sub

    ''' <summary>
    ''' 1) Εξαγωγή κόμβων,
    ''' Δημιουργία στοιχείων,
    ''' Εξαγωγή στοιχείων με προσθήκη φορτίων και βαρών με βάση πρόβολο
    ''' </summary>
    ''' <param name="xc"></param>
    ''' <param name="yc"></param>
    ''' <param name="nodeid"></param>
    ''' <param name="elementid"></param>
    Public Sub export(ByRef xc As Double, ByRef yc As Double, ByRef zc As Double, ByRef nodeid As Integer, ByRef elementid As Integer, ByRef sectionid As Integer, ByRef materialid As Integer, ByRef additionalNodes As List(Of NodeLORNETIA))
        'Δημιουργία Node Pier Start
        PrintLine(27, "#__________________Start CapBeam Nodes_________________")
        ' Must run before elements are generated, because generateElementsFiberModel reads
        ' FEM_Nodes; it also advances the caller's nodeid.
        generateNodes(xc, yc, zc, nodeid, additionalNodes)

        'Εξαγωγή Section
        PrintLine(27, "#___________________CapBeam Section____________________")
        ' Only the section at position 0 is recorded, under the given sectionid and materialid.
        SectionEvolution.getSectionAt(0).record(sectionid, materialid)

        ' Εξαγωγή Κόμβων. Σήμανση Κόμβου
        PrintLine(27, "#___________________CapBeam Fem Nodes____________________")
        exportNodes()
        'Δημιουργία Στοιχείων με Fiber
        generateElementsFiberModel(elementid)
        ' Like the other headers here, PrintLine writes to file number 27, which must already be
        ' open through FileOpen.
        PrintLine(27, "#___________________CapBeam Fem Elements____________________")
        exportElements()
    End Sub
    ''' <summary>
    ''' Εξαγωγή Εντολών για Φορτίο 
    ''' </summary>
    ''' <param name="q"></param>
    Public Sub exportGravityLoad(ByVal q As Double)
        ' Works on the elements left by the last export; before any export the list is empty and
        ' nothing is written.
        For i = 0 To FEM_Elements.Count - 1 Step 1
            With FEM_Elements(i)

                ' Late bound per element; q and the fixed value 3 are passed on unchanged.
                .ExportVerticalBeamForce(q, 3)

            End With
        Next
    End Sub
    ''' <summary>
    ''' Εξαγωγή Εντολών για Recorders Μετατόπισης
    ''' </summary>
    ''' <param name="analysisID"></param>
    Public Sub exportDisplacementRecorders(ByVal analysisID)

    End Sub
    ''' <summary>
    ''' Εισαγωγή μετατοπίσεων σε κόμβους για τα Cap Beam και τα Pier
    ''' </summary>
    ''' <param name="url">Φάκελος όπου φορτώνονται οι εντολές</param>
    ''' <param name="analysisid">Αναγνωριστικό Ανάλυσης Ιστορικού</param>
    Public Sub ImportDisplacementRecorders(ByVal url, ByVal analysisid, ByVal timestep)
        ImportDisplacementRecordersPier(url, analysisid, timestep)

    End Sub
    Public Sub ImportDisplacementRecordersPier(ByVal url, ByVal analysisID, ByVal timestep)

    End Sub




    Public Sub exportModalRecorders(ByVal modeid)

    End Sub

    Public Sub ImportModalRecorders(ByVal url, ByVal modeid)
        Call importModalRecordersBents(url, modeid)

    End Sub

    Public Sub importModalRecordersBents(ByVal url, ByVal modeid)

    End Sub


#End Region

    Public Sub draw(ho As Double, camera As Object, xm As Double, ym As Double, zm As Double)
        Dim s As New GraphicsObjectInt

        ' After generateDrawPoints this is 11, one section per draw point.
        Dim count = DRAW_Nodes.Count

        With SectionEvolution


            .getSectionAt(0).drawGraphics()
            ' VB array bounds are upper bounds, so each array holds count times the vertex count
            ' of section 0; e.g. 11 points and 24 vertices give 264 entries.
            Dim partialvertices0((count * .getSectionAt(0).Sectionvertices.Count - 1)) As Single
            Dim partialvertices01((count * .getSectionAt(0).Sectionvertices.Count - 1)) As Single
            Dim partialcolors0((count * .getSectionAt(0).Sectionvertices.Count - 1)) As Single
            ' Sized from count times the vertex count plus count-1 times the side index count of
            ' section 0, since the loop below adds side indices only for points after the first.
            Dim partialindices0((count * .getSectionAt(0).Sectionvertices.Count + (count - 1) * .getSectionAt(0).SideIndices.Count - 1)) As Integer

            Dim partialvertices1((count * .getSectionAt(0).Sectionvertices.Count - 1)) As Single
            ' Sized for count sets of wire indices plus count-1 sets of wire side indices.
            Dim partialindices1((count * .getSectionAt(0).Wireindices.Count + (count - 1) * .getSectionAt(0).WireSideIndices.Count - 1)) As Integer


            With SectionEvolution.getSectionAt(0)
                ' The first section sits at DRAW_Nodes(0) shifted by (xm, ym, zm) and lowered by
                ' ho in y, with startingNode.Rz passed through and fourth argument 1.
                Dim section0 As SectionGraphicsStorage = .drawsection(xm + DRAW_Nodes(0).x, ym + DRAW_Nodes(0).y - ho, zm + DRAW_Nodes(0).z, 1, True, 6, 1, startingNode.Rz, 1)

                s.renderingStyle = section0.renderingstyle


                ' m00 and m0 count written vertices and colors, m1 face indices and m2 wire
                ' indices; all keep running through the loop below, so each section's data follows
                ' the previous one's.
                Dim m0 As Integer = 0
                Dim m00 As Integer = 0
                For j = 0 To section0.Sectionvertices.Count - 1 Step 1
                    partialvertices0(m00) = section0.Sectionvertices(j)
                    partialvertices01(m00) = section0.Wirevertices(j)

                    m00 = m00 + 1
                    partialcolors0(m0) = section0.Sectioncolors(j)
                    m0 = m0 + 1
                Next
                Dim m1 As Integer = 0
                For j = 0 To section0.Sectionindices.Count - 1 Step 1
                    partialindices0(m1) = section0.Sectionindices(j)
                    m1 = m1 + 1
                Next
                Dim m2 As Integer = 0
                For j = 0 To section0.Wireindices.Count - 1 Step 1
                    partialindices1(m2) = section0.Wireindices(j)
                    m2 = m2 + 1
                Next

                For j = 1 To DRAW_Nodes.Count - 1 Step 1
                    ' The fourth argument grows with j as 1 + (cy/2)(j-1); e.g. cy 0.4 at j = 3
                    ' gives 1.4, while j = 1 gives 1, the same as the first section.
                    Dim section As SectionGraphicsStorage = .drawsection(xm + DRAW_Nodes(j).x, ym + DRAW_Nodes(j).y - ho, zm + DRAW_Nodes(j).z, 1 + (.cy / 2) * (j - 1), True, 6, 1, startingNode.Rz, 1)
                    For k = 0 To section.Sectionvertices.Count - 1 Step 1
                        partialvertices0(m00) = section.Sectionvertices(k)
                        partialvertices01(m00) = section.Wirevertices(k)

                        m00 = m00 + 1

                        partialcolors0(m0) = section.Sectioncolors(k)
                        m0 = m0 + 1
                    Next
                    For k = 0 To section.Sectionindices.Count - 1 Step 1
                        partialindices0(m1) = section.Sectionindices(k)
                        m1 = m1 + 1
                    Next
                    ' Side indices are added only from the second point on, which is why the
                    ' sizing above counts count-1 sets of them.
                    For k = 0 To section.SideIndices.Count - 1 Step 1
                        partialindices0(m1) = section.SideIndices(k)
                        m1 = m1 + 1
                    Next

                    ' Wire indices come from the first and last sections only, while the wire side
                    ' indices below come from every section after the first.
                    If j = count - 1 Then
                        For k = 0 To section.Wireindices.Count - 1 Step 1
                            partialindices1(m2) = section.Wireindices(k)
                            m2 = m2 + 1
                        Next

                    End If


                    For k = 0 To section.WireSideIndices.Count - 1 Step 1
                        partialindices1(m2) = section.WireSideIndices(k)
                        m2 = m2 + 1
                    Next

                Next
                s.vertices = partialvertices0
                s.colors = partialcolors0
                s.indices = partialindices0


                ' The wire vertex positions gathered in partialvertices01 are handed over as
                ' Wirecolors.
                s.Wirecolors = partialvertices01
                s.Wireindices = partialindices1
                ' The face mesh is drawn before the wireframe, which uses the camera.
                s.drawGraphics()
                s.drawWire(camera)


            End With


        End With

    End Sub


    Public Sub drawDeformed(ho, scale, camera)


    End Sub


    Public Function BoleanDraw()
        ' Returns True only when SectionEvolution is Nothing.
        If IsNothing(SectionEvolution) Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
