Partial Public Class Bent

#Region "Properties"

    ''' <summary>
    ''' id names this bent's recorder files and its 'PierData' location label, and the export
    ''' headers print it as id + 1.
    ''' </summary>
    Public id As Integer
    Public startpoint As pointLornetia 'the point that the element starts LZ
    ''' <summary>
    ''' Length runs downward from startpoint.Z. Draw points and nodes lie between startpoint.Z and
    ''' startpoint.Z - Length, with index 0 at the top.
    ''' </summary>
    Public Length As Double
    ''' <summary>
    ''' Supplies the section at a height through getSectionAt. Elements, performance methods and
    ''' drawings each ask it at the z they need.
    ''' </summary>
    Public SectionEvolution As New PierSectionEvolution
    ''' <summary>
    ''' Number of elements along the pier. generateNodes makes NumMesh + 1 nodes, so the default 5
    ''' gives 6 nodes spaced Length / 5 apart.
    ''' </summary>
    Public NumMesh As Integer = 5
    ''' <summary>
    ''' Integration points per FiberElement. The foot's performance calls use this same number as
    ''' the last integration point, so changing it moves where the foot is monitored.
    ''' </summary>
    Public NumIntg As Integer = 4

    ''' <summary>
    ''' Filled by the constructor, so drawing works before any node exists. Nodes, Elements and
    ''' Disps stay empty until export runs.
    ''' </summary>
    Public DrawPoints As New List(Of NodeLORNETIA)
    Public Nodes As New List(Of NodeLORNETIA)
    Public Elements As New List(Of Object)

    Public fixedFoundation As Boolean = True
    Public foundation

    Public pilegroupFoundation

    ''' <summary>
    ''' When False, drawings drop by a further pierDeckConnection.hp, and displacement recorders are
    ''' also exported through pierDeckConnection.
    ''' </summary>
    Public MonolithicConnection As Boolean = True
    Public pierDeckConnection

    'Displacements
    Public Disps As New List(Of Displacement)
    Public DispScale As Double

    ''' <summary>
    ''' Three-slot strain buffers (indices 0 to 2) for the top and foot sections.
    ''' ImportPerformanceRecorders hands them to the sections, and drawPerformanceComponent and
    ''' drawDeformed read them.
    ''' </summary>
    Public PierTopStrain(2) As Double
    Public PierBottomStrain(2) As Double

    Dim TopStresses 'In the case that we have steel the first element of the vector is the stress of steel layers
    Dim TopStrains 'In the case that we have steel the first element of the vector is the stress of steel layers
    Dim BottomStresses 'In the case that we have steel the first element of the vector is the stress of steel layers
    Dim BottomStrains 'In the case that we have steel the first element of the vector is the stress of steel layers
    ''' <summary>
    ''' GetFragilityChart scales its strain axis by the last entry, so it needs at least one value
    ''' before charting.
    ''' </summary>
    Dim StrainHistory As New List(Of Double)
    'outputs
    Public PierTopStStrain As New StatisticSet
    Public PierTopConStrain As New StatisticSet
    Public PierBottomStStrain As New StatisticSet
    Public PierBottomConStrain As New StatisticSet
    ''' <summary>
    ''' Fitted by importFragility, steel and concrete separately for the top and the foot, and
    ''' plotted by GetFragilityChart.
    ''' </summary>
    Public PierTopSteelFragily As New Fragility
    Public PierTopConFragily As New Fragility
    Public PierBottomSteelFragily As New Fragility
    Public PierBottomConFragily As New Fragility
    ' Performance recorders of the pier at its two monitored locations (GetPerformanceMonitoredLocations): "0" the
    ' top of the pier (first element, first integration point), "1" its foot (last element, last integration point).
    ' The section there writes and reads the recorder files, as the bridge hands each call on.
    Private Function PerformanceElement(ByVal location As Integer)
        If location = 0 Then Return Elements(0)
        ' Any location other than 0, not only 1, maps to the last element.
        Return Elements(Elements.Count - 1)
    End Function
    Private Function PerformanceIntPoint(ByVal location As Integer) As Integer
        If location = 0 Then Return 1
        Return NumIntg
    End Function
    Private Function PerformanceSection(ByVal location As Integer)
        ' The foot uses the second-to-last node because generateElementsFiberModel gives element j
        ' the section at Nodes(j).z. This is therefore the last element's section.
        If location = 0 Then Return SectionEvolution.getSectionAt(Nodes(0).z)
        Return SectionEvolution.getSectionAt(Nodes(Nodes.Count - 2).z)
    End Function

    ''' <summary>
    ''' This and the export methods that follow loop over the top (k = 0) and then the foot (k = 1).
    ''' Each call passes the analysis id, that location's integration point, this bent's id and the
    ''' element's tag.
    ''' </summary>
    Public Sub exportPerformanceFileOpen(analysisID)
        For k = 0 To 1
            PerformanceSection(k).exportPerformanceFileOpen(analysisID, PerformanceIntPoint(k), Me.id, PerformanceElement(k).eletag)
        Next
    End Sub
    Public Sub exportPerformanceRecorders(analysisID)
        For k = 0 To 1
            PerformanceSection(k).exportPerformanceRecorders(analysisID, PerformanceIntPoint(k), Me.id, PerformanceElement(k).eletag)
        Next
    End Sub
    Public Sub exportPerformanceFileClose(analysisID)
        For k = 0 To 1
            PerformanceSection(k).exportPerformanceFileClose(analysisID, PerformanceIntPoint(k), Me.id, PerformanceElement(k).eletag)
        Next
    End Sub
    Public Sub exportFragilityFilesOpen(analysisID)
        For k = 0 To 1
            PerformanceSection(k).exportFragilityFilesOpen(analysisID, PerformanceIntPoint(k), Me.id, PerformanceElement(k).eletag)
        Next
    End Sub
    Public Sub exportFragility(analysisID)
        For k = 0 To 1
            PerformanceSection(k).exportFragility(analysisID, PerformanceIntPoint(k), Me.id, PerformanceElement(k).eletag)
        Next
    End Sub
    Public Sub exportFragilityFiles(analysisID)
        For k = 0 To 1
            PerformanceSection(k).exportFragilityFiles(analysisID, PerformanceIntPoint(k), Me.id, PerformanceElement(k).eletag)
        Next
    End Sub
    ''' <summary>
    ''' Top and foot go into separate buffers, PierTopStrain and PierBottomStrain, which the drawing
    ''' methods read afterwards.
    ''' </summary>
    Public Sub ImportPerformanceRecorders(url, analysisID, timestep)
        PerformanceSection(0).ImportPerformanceRecorders(url, analysisID, Me.id, PerformanceElement(0).eletag, timestep, PierTopStrain)
        PerformanceSection(1).ImportPerformanceRecorders(url, analysisID, Me.id, PerformanceElement(1).eletag, timestep, PierBottomStrain)
    End Sub
    ' The section at the monitored location ("0" top, "1" foot) drawn with the strains of the step last
    ' imported (ImportPerformanceRecorders); it returns the section's damage state.
    Public Function drawPerformanceComponent(illustration As PictureBox, graphics As Drawing.Graphics, PerformanceLocation As Object)
        ' CInt accepts the strings '0' and '1' from GetPerformanceMonitoredLocations, and any
        ' nonzero value draws the foot.
        Dim k As Integer = CInt(PerformanceLocation)
        If k = 0 Then Return PerformanceSection(0).Draw2DSection(illustration, graphics, PierTopStrain)
        Return PerformanceSection(1).Draw2DSection(illustration, graphics, PierBottomStrain)
    End Function
    ' The fragilities of the pier top and foot: for every sampled analysis (ids 0 to samplepoints - 1)
    ' the section's peak steel and concrete strains against the record's PGA, fitted by the log-linear
    ' demand model of Fragility.RegressionApproach.
    Public Sub importFragility(url, samplepoints, PgaData)
        Dim pga As New List(Of Double)
        Dim topSteel As New List(Of Double), topCon As New List(Of Double)
        Dim botSteel As New List(Of Double), botCon As New List(Of Double)
        ' One entry per sampled analysis, ids 0 to samplepoints - 1. PgaData must hold at least
        ' that many values, indexed by the same id.
        For id As Integer = 0 To CInt(samplepoints) - 1
            Dim top = PerformanceSection(0).ImportFragility(url, id, Me.id, PerformanceElement(0).eletag)
            Dim bot = PerformanceSection(1).ImportFragility(url, id, Me.id, PerformanceElement(1).eletag)
            pga.Add(CDbl(PgaData(id)))
            ' Element 0 of each import goes to the concrete list and element 1 to the steel list.
            ' Only magnitudes are kept, so -0.003 enters as 0.003.
            topCon.Add(Math.Abs(CDbl(top(0)))) : topSteel.Add(Math.Abs(CDbl(top(1))))
            botCon.Add(Math.Abs(CDbl(bot(0)))) : botSteel.Add(Math.Abs(CDbl(bot(1))))
        Next
        ' All four fits share the pga list, so each strain list must keep its length and order.
        PierTopSteelFragily.RegressionApproach(pga, topSteel)
        PierTopConFragily.RegressionApproach(pga, topCon)
        PierBottomSteelFragily.RegressionApproach(pga, botSteel)
        PierBottomConFragily.RegressionApproach(pga, botCon)
    End Sub
    ''' <summary>
    ''' Both chart methods choose the section and element by CInt of PerformanceLocation, with
    ''' nonzero meaning the foot, and pass the rest on unchanged.
    ''' </summary>
    Public Sub ChartTHperformance(Chart2, PerformanceLocation, url, analysisid, dt)
        Dim k As Integer = CInt(PerformanceLocation)
        PerformanceSection(k).chartTHperformance(Chart2, PerformanceLocation, url, analysisid, Me.id, PerformanceElement(k).eletag, dt)
    End Sub
    Public Sub getChartSeries(Chart2, PerformanceLocation, url, analysisid, dt, ByRef vlist, ByRef namelist)
        Dim k As Integer = CInt(PerformanceLocation)
        PerformanceSection(k).getChartSeries(Chart2, PerformanceLocation, url, analysisid, Me.id, PerformanceElement(k).eletag, dt, vlist, namelist)
    End Sub

#End Region

#Region "Initialization"

    ''' <summary>
    ''' Only the draw points are made here. InterfaceNodes, the recorders and drawDeformed need
    ''' export to have built the nodes and elements first.
    ''' </summary>
    Public Sub New(startingpoint As pointLornetia, length As Double, id As Integer)
        Me.Length = length
        Me.startpoint = startingpoint
        Me.id = id
        Call generateDrawPoints()

    End Sub

#End Region


#Region "2D graphics"


    ''' <summary>
    ''' Makes 22 points, di 0 to 21, splitting Length into 21 equal steps down from startpoint. For
    ''' Length 10.5 they are 0.5 apart and the last sits at startpoint.Z - 10.5. Calling again
    ''' replaces the old points.
    ''' </summary>
    Public Sub generateDrawPoints()
        DrawPoints.Clear()
        Dim di = 0
        Do Until di > 21
            DrawPoints.Add(New NodeLORNETIA(di, startpoint.X, startpoint.Y, startpoint.Z - (di) * Length / 21, 0, 0, 0, 0))
            di += 1
        Loop
    End Sub

#End Region

#Region "3D DrawWire"

    Public Function InterfaceNodes()
        ' Only the top node connects outward. It throws while Nodes is empty, before generateNodes
        ' has run.
        Return (New List(Of NodeLORNETIA) From {Nodes(0)})
    End Function

    ''' <summary>
    ''' Rebuilds nodes and displacement slots together, so Disps(k) belongs to Nodes(k). Positions
    ''' add xc, yc and zc to startpoint, and nodeid comes back advanced: with NumMesh 5 and nodeid
    ''' 100, the ids run 100 to 105 and the caller gets 106.
    ''' </summary>
    Public Sub generateNodes(ByRef xc As Double, ByRef yc As Double, ByRef zc As Double, ByRef nodeid As Integer)
        'Define nodes
        Nodes.Clear()
        Disps.Clear()

        For j = 0 To NumMesh
            Disps.Add(New Displacement)
            Nodes.Add(New NodeLORNETIA(nodeid, xc + startpoint.X, yc + startpoint.Y, zc + startpoint.Z - j * Length / NumMesh, 0, 0, 0, 0))
            nodeid += 1
        Next

    End Sub
    ''' <summary>
    ''' Builds one element per pair of neighbouring nodes, NumMesh in all. Each takes the section at
    ''' its upper node's z and the distance Li between its nodes. Eleid is advanced per element so
    ''' the caller's numbering continues, and generateNodes must run first.
    ''' </summary>
    Public Sub generateElementsFiberModel(ByRef Eleid As Integer)
        Elements.Clear()
        'create all the elements
        For j = 0 To Nodes.Count - 2
            Dim section = SectionEvolution.getSectionAt(Nodes(j).z)
            Dim Li = Math.Sqrt((Nodes(j).x - Nodes(j + 1).x) ^ 2 + (Nodes(j).y - Nodes(j + 1).y) ^ 2 + (Nodes(j).z - Nodes(j + 1).z) ^ 2)

            ' These form a horizontal vector of length 3 turned by RotationZ before going to
            ' FiberElement. A rotation of zero keeps (0, 3, 0), and pi/2 gives about (3, 0, 0).
            Dim zx0 As Double = 0
            Dim zy0 As Double = 3
            Dim zz0 As Double = 0

            If startpoint.RotationZ <> 0 Then
                zx0 = -zy0 * Math.Sin(-startpoint.RotationZ)
                zy0 = zy0 * Math.Cos(-startpoint.RotationZ)
                zz0 = 0.0
            End If


            Elements.Add(New FiberElement(Eleid, Nodes(j), Nodes(j + 1), Li, section(), NumIntg, zx0, zy0, zz0, section()))
            Eleid += 1
        Next
    End Sub
    Public Sub exportElements()
        For j = 0 To Elements.Count - 1
            Elements(j).export()
        Next
    End Sub

    Public Sub exportNodes()
        For j = 0 To Nodes.Count - 1
            Nodes(j).record()
        Next
    End Sub


    'pier main export function

    Public Sub export(ByRef xc As Double, ByRef yc As Double, ByRef zc As Double, ByRef nodeid As Integer, ByRef elementid As Integer, ByRef sectionid As Integer, ByRef materialid As Integer)

        ' PrintLine writes to file number 1, which the caller must have opened. Every export
        ' rebuilds nodes and elements and moves nodeid and elementid on.
        PrintLine(1, "#start exporting bent " & id + 1)

        Call generateNodes(xc, yc, zc, nodeid)


        ' Only the section at the top, startpoint.Z, is exported, with sectionid and materialid
        ' passed on by reference.
        Dim section = SectionEvolution.getSectionAt(startpoint.Z)
        section.export(sectionid, materialid)


        PrintLine(1, "#nodes of bent " & id + 1)
        Call exportNodes()


        'Define centric columns for the bridge right
        PrintLine(1, "#elements of Bent " & id + 1)

        ' Elements come after the nodes because each joins Nodes(j) to Nodes(j + 1).
        Call generateElementsFiberModel(elementid)
        Call exportElements()

    End Sub


#End Region

#Region "pattern"

    Public Sub exportGravityLoad(q)

        For j = 0 To Elements.Count - 1
            ' Every element gets the same q, with 2 as the second argument.
            Elements(j).addGravityLoad(q, 2)
        Next
    End Sub

#End Region

#Region "Recorders"


    Public Sub exportDisplacementRecorders(analysisID)

        ' The node range runs from the top node's id to the foot's, which works because
        ' generateNodes numbers them consecutively. With -time each row starts with the time, so
        ' the import reads node values from column 1 onward.
        PrintLine(1, "recorder Node -file Results/Bent_" & analysisID & "_DispsFor_" & Me.id & ".txt -precision 16 -time -dT 0.01 -nodeRange " & Nodes(0).id & " " & Nodes(Nodes.Count - 1).id & " -dof 1 2 3 4 5 6 disp")

        If MonolithicConnection = False Then
            'also export the disp of the top
            Call pierDeckConnection.exportDisplacementRecorders(analysisID, Me.id)
        End If
    End Sub

    ''' <summary>
    ''' Reads the row for one step, counting rows from 0, so timestep 2 is the third line. Each node
    ''' has six values after the time, translations then rotations, so node k reads columns 6k + 1
    ''' to 6k + 6. A shorter file leaves Disps unchanged. url must be the folder the recorder wrote
    ''' into.
    ''' </summary>
    Public Sub ImportDisplacementRecorders(url, analysisID, timestep)
        'read file
        Dim filepath As String = url + "\Bent_" & analysisID & "_DispsFor_" & Me.id & ".txt"

        Dim Reader As New System.IO.StreamReader(filepath)
        Dim n() As String
        Dim i = 0
        While Not Reader.EndOfStream
            Dim line As String = Reader.ReadLine

            ' Rows may use commas, tabs or spaces, and RemoveEmptyEntries drops the gaps left by
            ' repeated separators.
            n = line.Split({",", vbTab, " "}, StringSplitOptions.RemoveEmptyEntries)

            i += 1
            If i - 1 = timestep Then
                Dim j As Integer = 1
                For k = 0 To Nodes.Count - 1
                    Disps(k).TranslationX = n(j)
                    Disps(k).TranslationY = n(j + 1)
                    Disps(k).TranslationZ = n(j + 2)

                    Disps(k).RotationX = n(j + 3)

                    Disps(k).RotationY = -n(j + 4) ' That can be also checked: It is correct that I need to assign the negative of the Rz to the Rz of the global system
                    Disps(k).RotationZ = n(j + 5)

                    j = j + 6 'Jump to the next node starting point
                Next
                Exit While
            End If
        End While
        'Finally close the reader
        Reader.Close()
    End Sub

    ' The displacements of the last step recorded in an analysis's displacement file.
    Public Sub importDisplacementsBent(url, analysisID)
        Dim filepath As String = url + "\Bent_" & analysisID & "_DispsFor_" & Me.id & ".txt"
        ' The line count gives the last row's index, steps - 1. An empty file leaves the
        ' displacements untouched.
        Dim steps As Integer = IO.File.ReadAllLines(filepath).Length
        If steps > 0 Then ImportDisplacementRecorders(url, analysisID, steps - 1)
    End Sub

    Public Sub exportModalRecorders(modeid)

        PrintLine(1, "recorder Element -file Results/Mode" & modeid & "Pier" & Me.id & ".out -precision 16 -time -dof 1 2 3 4 5 6 disp")

        ' rec begins with modeid and appends ' id modeid ' per node. With modeid 1 and nodes 100
        ' and 101, it reads '1 100 1  101 1 '.
        Dim rec As String = modeid
        For j = 0 To Nodes.Count - 1
            rec = rec & " " & Nodes(j).id & " " & modeid & " "
        Next
        PrintLine(1, "recorder Node -file Results/ModePierFreq.out -precision 16 -nodeRange " & rec & "  -dof 1 2 3 4 5 6 eigen")

        PrintLine(1, "recorder Element -ele forces_foundation.out force")


    End Sub


    Public Sub ImportModalRecorders(url, modeid)
        'read file

        Call importModalRecordersBents(url, modeid)

    End Sub

    ''' <summary>
    ''' Only the first row is read, since Exit While leaves after one pass. Values split on three
    ''' spaces or tabs, column 0 is skipped, and each node takes six values, as in
    ''' ImportDisplacementRecorders. An empty file leaves Disps unchanged.
    ''' </summary>
    Public Sub importModalRecordersBents(url, modeid)
        'read file
        Dim filepath As String = url + "\Mode" & modeid & "Pier" & Me.id & ".out"

        Dim Reader As New System.IO.StreamReader(filepath)
        Dim n() As String
        Dim i = 0
        While Not Reader.EndOfStream
            Dim line As String = Reader.ReadLine
            n = line.Split({"   ", vbTab}, StringSplitOptions.RemoveEmptyEntries)

            i += 1
            Dim j As Integer = 1
            For k = 0 To Nodes.Count - 1
                Disps(k).TranslationX = n(j)
                Disps(k).TranslationY = n(j + 1)
                Disps(k).TranslationZ = n(j + 2)

                Disps(k).RotationX = n(j + 3)

                Disps(k).RotationY = -n(j + 4) ' That can be also checked: It is correct that I need to assign the negative of the Rz to the Rz of the global system
                Disps(k).RotationZ = n(j + 5)

                j = j + 6 'Jump to the next node starting point
            Next
            Exit While

        End While

        'Finally close the reader
        Reader.Close()


    End Sub

#End Region



    ''' <summary>
    ''' The labels '0' and '1' are the location values the performance methods accept: 0 the top, 1
    ''' the foot.
    ''' </summary>
    Public Function GetPerformanceMonitoredLocations()
        Dim name As String = "PierData" & Me.id

        Dim locations() As String = {"0", "1"}

        Dim NewPerformaceLocation As New PerformanceLocation(name, locations)

        Return NewPerformaceLocation

    End Function

    Public Sub draw2D()
    End Sub
    Public Sub drawFoundation(hc, camera)
        ' The foundation is drawn at the pier's foot, startpoint.Z - Length, lowered a further hc.
        With foundation.draw(startpoint.Y, startpoint.X, startpoint.Z - (Length) - (hc))
            .drawGraphics()
            .drawWire(camera)
        End With
    End Sub

    Public Sub draw(ho As Double, ByVal camera As Object, xm As Double, ym As Double, zm As Double)
        Call drawPierNew(ho, camera, xm, ym, zm)
    End Sub
    ''' <summary>
    ''' Builds one mesh from copies of the section at startpoint.Z, one per draw point, shifted by
    ''' xm, ym and zm and lowered by hp. The arrays are sized per ring from
    ''' Sectioncrosssectionvertices. The cursors s, si, sci and wi carry across rings, so each ring
    ''' appends after the last.
    ''' </summary>
    Public Sub drawPier(ho As Double, ByVal camera As Object, xm As Double, ym As Double, zm As Double)

        Dim hp As Double
        'point of reference for the draw
        If MonolithicConnection = True Then
            hp = ho 'take the monolithic with the topway pier - pile connection
        Else
            hp = ho + pierDeckConnection.hp
        End If

        Dim graphicsObject As New GraphicsObjectLORNETIA()

        'creating the array of vertices of whole pier
        Dim croSectTotal As Integer = Me.DrawPoints.Count
        Dim sc As Object = Me.SectionEvolution.getSectionAt(startpoint.Z)

        Dim sectionvertices(croSectTotal * sc.Sectioncrosssectionvertices - 1) As Single
        Dim sectioncolors(croSectTotal * sc.Sectioncrosssectionvertices - 1) As Single


        ' Index arrays hold one ring's worth per draw point plus one per gap between points. With
        ' 22 points and 60 per ring, that is 1320 + 1260 = 2580 entries.
        Dim sectionindices(croSectTotal * sc.Sectioncrosssectionvertices + (croSectTotal - 1) * sc.Sectioncrosssectionvertices - 1) As Int16
        Dim Wirecolors(croSectTotal * sc.Sectioncrosssectionvertices - 1) As Single
        Dim Wireindices(croSectTotal * sc.Sectioncrosssectionvertices + (croSectTotal - 1) * sc.Sectioncrosssectionvertices - 1) As Int16

        Dim s As Integer = 0
        Dim si As Integer = 0
        Dim sci As Integer = 0
        Dim wi As Integer = 0


        'start inserting information 

        Dim sectionBoundary As SectionGraphicsStorageLORNETIA = sc.getSectionVertices(xm + Me.DrawPoints(0).x, ym + Me.DrawPoints(0).y, zm + Me.DrawPoints(0).z - hp, 0, False, 0, 0, startpoint.RotationZ)
        'create boundary at first point
        graphicsObject.renderingStyle = sectionBoundary.renderingstyle

        ' The first ring is requested with offset 0 and False. It contributes vertices, face
        ' indices and whole-ring wire indices, but no side indices.
        For i = 0 To sectionBoundary.Sectionvertices.Count - 1
            sectionvertices(s) = sectionBoundary.Sectionvertices(i)
            s += 1
            sectioncolors(si) = sectionBoundary.Sectioncolors(i)
            si += 1
        Next


        For i = 0 To sectionBoundary.Sectionindices.Count - 1
            sectionindices(sci) = sectionBoundary.Sectionindices(i)
            sci += 1
        Next

        For i = 0 To sectionBoundary.Wireindices.Count - 1
            Wireindices(wi) = sectionBoundary.Wireindices(i)
            wi += 1
        Next


        'create the rest geometry
        For i = 1 To Me.DrawPoints.Count - 1

            ' Ring i gets the offset (Sectioncrosssectionvertices / 3) * i, written as a first
            ' step plus (i - 1) more. With 60 per ring, ring 2 gets 40.
            Dim sectionBoundary1 As SectionGraphicsStorageLORNETIA = sc.getSectionVertices(xm + Me.DrawPoints(i).x, ym + Me.DrawPoints(i).y, zm + Me.DrawPoints(i).z - hp, (sc.Sectioncrosssectionvertices / 3) + (sc.Sectioncrosssectionvertices / 3) * (i - 1), True, 0, 0, startpoint.RotationZ)

            For j = 0 To sectionBoundary1.Sectionvertices.Count - 1
                sectionvertices(s) = sectionBoundary1.Sectionvertices(j)
                s += 1
                sectioncolors(si) = sectionBoundary1.Sectioncolors(j)
                si += 1
            Next

            For j = 0 To sectionBoundary1.Sectionindices.Count - 1
                sectionindices(sci) = sectionBoundary1.Sectionindices(j)
                sci += 1
            Next

            For j = 0 To sectionBoundary1.SideIndices.Count - 1
                sectionindices(sci) = sectionBoundary1.SideIndices(j)
                sci += 1
            Next

            ' Whole-ring wire indices come only from the first and last rings, while every later
            ' ring adds its WireSideIndices.
            If i = Me.DrawPoints.Count - 1 Then
                For j = 0 To sectionBoundary1.Wireindices.Count - 1
                    Wireindices(wi) = sectionBoundary1.Wireindices(j)
                    wi += 1
                Next
            End If
            For j = 0 To sectionBoundary1.WireSideIndices.Count - 1
                Wireindices(wi) = sectionBoundary1.WireSideIndices(j)
                wi += 1
            Next
        Next

        'create the graphic object of the bent
        graphicsObject.vertices = sectionvertices
        graphicsObject.colors = sectioncolors
        graphicsObject.indices = sectionindices
        graphicsObject.Wirecolors = Wirecolors
        graphicsObject.Wireindices = Wireindices
        Call graphicsObject.drawGraphics()
        Call graphicsObject.drawWire(camera)


    End Sub
    ''' <summary>
    ''' Same assembly as drawPier, but through GraphicsObjectInt and SectionGraphicsStorage with an
    ''' extra final argument 0. Its index arrays are Integer rather than Int16. It calls
    ''' getWireframe on the section first and copies each ring's Wirevertices alongside its
    ''' vertices.
    ''' </summary>
    Public Sub drawPierNew(ho As Double, ByVal camera As Object, xm As Double, ym As Double, zm As Double)
        Dim hp As Double
        'point of reference for the draw
        If MonolithicConnection = True Then
            hp = ho 'take the monolithic with the topway pier - pile connection
        Else
            hp = ho + pierDeckConnection.hp
        End If

        Dim graphicsObject As New GraphicsObjectInt()

        'creating the array of vertices of whole pier
        Dim croSectTotal As Integer = Me.DrawPoints.Count
        Dim sc As Object = Me.SectionEvolution.getSectionAt(startpoint.Z)

        sc.getWireframe()

        Dim sectionvertices(croSectTotal * sc.Sectioncrosssectionvertices - 1) As Single
        Dim Wireframevertices(croSectTotal * sc.Sectioncrosssectionvertices - 1) As Single

        Dim sectioncolors(croSectTotal * sc.Sectioncrosssectionvertices - 1) As Single


        Dim sectionindices(croSectTotal * sc.Sectioncrosssectionvertices + (croSectTotal - 1) * sc.Sectioncrosssectionvertices - 1) As Integer
        Dim Wirecolors(croSectTotal * sc.Sectioncrosssectionvertices - 1) As Single
        Dim Wireindices(croSectTotal * sc.Sectioncrosssectionvertices + (croSectTotal - 1) * sc.Sectioncrosssectionvertices - 1) As Integer

        Dim s As Integer = 0
        Dim si As Integer = 0
        Dim sci As Integer = 0
        Dim wi As Integer = 0

        'start inserting information 

        Dim sectionBoundary As SectionGraphicsStorage = sc.getSectionVertices(xm + Me.DrawPoints(0).x, ym + Me.DrawPoints(0).y, zm + Me.DrawPoints(0).z - hp, 0, False, 0, 0, startpoint.RotationZ, 0)

        'create boundary at first point
        graphicsObject.renderingStyle = sectionBoundary.renderingstyle


        For i = 0 To sectionBoundary.Sectionvertices.Count - 1
            sectionvertices(s) = sectionBoundary.Sectionvertices(i)
            Wireframevertices(s) = sectionBoundary.Wirevertices(i)

            s += 1
            sectioncolors(si) = sectionBoundary.Sectioncolors(i)
            si += 1

        Next


        For i = 0 To sectionBoundary.Sectionindices.Count - 1
            sectionindices(sci) = sectionBoundary.Sectionindices(i)
            sci += 1
        Next

        For i = 0 To sectionBoundary.Wireindices.Count - 1
            Wireindices(wi) = sectionBoundary.Wireindices(i)
            wi += 1
        Next

        'create the rest geometry
        For i = 1 To Me.DrawPoints.Count - 1

            Dim sectionBoundary1 As SectionGraphicsStorage = sc.getSectionVertices(xm + Me.DrawPoints(i).x, ym + Me.DrawPoints(i).y, zm + Me.DrawPoints(i).z - hp, (sc.Sectioncrosssectionvertices / 3) + (sc.Sectioncrosssectionvertices / 3) * (i - 1), True, 0, 0, startpoint.RotationZ, 0)

            For j = 0 To sectionBoundary1.Sectionvertices.Count - 1
                sectionvertices(s) = sectionBoundary1.Sectionvertices(j)
                Wireframevertices(s) = sectionBoundary1.Wirevertices(j)
                s += 1
                sectioncolors(si) = sectionBoundary1.Sectioncolors(j)
                si += 1

            Next

            For j = 0 To sectionBoundary1.Sectionindices.Count - 1
                sectionindices(sci) = sectionBoundary1.Sectionindices(j)
                sci += 1
            Next

            For j = 0 To sectionBoundary1.SideIndices.Count - 1
                sectionindices(sci) = sectionBoundary1.SideIndices(j)
                sci += 1
            Next

            If i = Me.DrawPoints.Count - 1 Then
                For j = 0 To sectionBoundary1.Wireindices.Count - 1
                    Wireindices(wi) = sectionBoundary1.Wireindices(j)
                    wi += 1
                Next
            End If
            For j = 0 To sectionBoundary1.WireSideIndices.Count - 1
                Wireindices(wi) = sectionBoundary1.WireSideIndices(j)
                wi += 1
            Next
        Next

        'create the graphic object of the bent
        graphicsObject.vertices = sectionvertices
        graphicsObject.colors = sectioncolors
        graphicsObject.indices = sectionindices
        graphicsObject.Wirecolors = Wirecolors
        graphicsObject.Wireindices = Wireindices
        Call graphicsObject.drawGraphics()
        Call graphicsObject.drawWire(camera)


    End Sub



    Public Function BoleanDraw()
        'define the boolean operator whether we have to draw at the location or not
        If (IsNothing(Me.SectionEvolution) Or Me.Length = 0.0) Then
            Return (False)
        End If
        Return (True)
    End Function

    ''' <summary>
    ''' Draws on the analysis nodes rather than the draw points. Each ring moves by scale times its
    ''' node's displacement and turns by scale times its rotations, plus startpoint.RotationZ.
    ''' generateNodes and a displacement import must come first. For scale 100, a TranslationX of
    ''' 0.002 shifts a ring by 0.2.
    ''' </summary>
    Public Sub drawDeformed(ho As Object, scale As Object, ByVal camera As Object)

        Dim hp As Double
        'point of reference for the draw
        If MonolithicConnection = True Then
            hp = ho 'take the monolithic with the topway pier - pile connection
        Else
            hp = ho + pierDeckConnection.hp
        End If

        Dim graphicsObject As New GraphicsObjectLORNETIA()

        'creating the array of vertices of whole pier
        Dim croSectTotal As Integer = Me.Nodes.Count
        Dim sc As Object = Me.SectionEvolution.getSectionAt(startpoint.Z)

        Dim sectionvertices(croSectTotal * sc.Sectioncrosssectionvertices - 1) As Single
        Dim sectioncolors(croSectTotal * sc.Sectioncrosssectionvertices - 1) As Single


        Dim sectionindices(croSectTotal * sc.Sectioncrosssectionvertices + (croSectTotal - 1) * sc.Sectioncrosssectionvertices - 1) As Int16
        Dim Wirecolors(croSectTotal * sc.Sectioncrosssectionvertices - 1) As Single
        Dim Wireindices(croSectTotal * sc.Sectioncrosssectionvertices + (croSectTotal - 1) * sc.Sectioncrosssectionvertices - 1) As Int16

        Dim s As Integer = 0
        Dim si As Integer = 0
        Dim sci As Integer = 0
        Dim wi As Integer = 0

        'start inserting information 

        Dim topstrain = sc.getMatState(PierTopStrain)
        Dim BottomStrain = sc.getMatState(PierBottomStrain)

        Dim sectionBoundary As SectionGraphicsStorageLORNETIA = sc.getSectionMatVertices(Me.Nodes(0).x + scale * Disps(0).TranslationX, Me.Nodes(0).y + scale * Disps(0).TranslationY, Me.Nodes(0).z + scale * Disps(0).TranslationZ - hp, 0, False, scale * Disps(0).RotationX, scale * Disps(0).RotationY, scale * Disps(0).RotationZ + startpoint.RotationZ, topstrain)

        'create boundary at first point
        graphicsObject.renderingStyle = sectionBoundary.renderingstyle

        For i = 0 To sectionBoundary.Sectionvertices.Count - 1
            sectionvertices(s) = sectionBoundary.Sectionvertices(i)
            s += 1
            sectioncolors(si) = sectionBoundary.Sectioncolors(i)
            si += 1

        Next


        For i = 0 To sectionBoundary.Sectionindices.Count - 1
            sectionindices(sci) = sectionBoundary.Sectionindices(i)
            sci += 1
        Next

        For i = 0 To sectionBoundary.Wireindices.Count - 1
            Wireindices(wi) = sectionBoundary.Wireindices(i)
            wi += 1
        Next


        'create the rest geometry
        For i = 1 To Me.Nodes.Count - 1

            ' Only this last ring adds whole-ring wire indices besides the first.
            If (i = Me.Nodes.Count - 1) Then
                Dim sectionBoundary1 As SectionGraphicsStorageLORNETIA = sc.getSectionMatVertices(Me.Nodes(i).x + scale * Disps(i).TranslationX, Me.Nodes(i).y + scale * Disps(i).TranslationY, Me.Nodes(i).z + scale * Disps(i).TranslationZ - hp, (sc.Sectioncrosssectionvertices / 3) + (sc.Sectioncrosssectionvertices / 3) * (i - 1), True, scale * Disps(i).RotationX, scale * Disps(i).RotationY, scale * Disps(i).RotationZ + startpoint.RotationZ, BottomStrain)


                For j = 0 To sectionBoundary1.Sectionvertices.Count - 1
                    sectionvertices(s) = sectionBoundary1.Sectionvertices(j)
                    s += 1
                    sectioncolors(si) = sectionBoundary1.Sectioncolors(j)
                    si += 1
                Next

                For j = 0 To sectionBoundary1.Sectionindices.Count - 1
                    sectionindices(sci) = sectionBoundary1.Sectionindices(j)
                    sci += 1
                Next

                For j = 0 To sectionBoundary1.SideIndices.Count - 1
                    sectionindices(sci) = sectionBoundary1.SideIndices(j)
                    sci += 1
                Next

                For j = 0 To sectionBoundary1.Wireindices.Count - 1
                    Wireindices(wi) = sectionBoundary1.Wireindices(j)
                    wi += 1
                Next
                For j = 0 To sectionBoundary1.WireSideIndices.Count - 1
                    Wireindices(wi) = sectionBoundary1.WireSideIndices(j)
                    wi += 1
                Next
            Else
                Dim sectionBoundary1 As SectionGraphicsStorageLORNETIA = sc.getSectionMatVertices(Me.Nodes(i).x + scale * Disps(i).TranslationX, Me.Nodes(i).y + scale * Disps(i).TranslationY, Me.Nodes(i).z + scale * Disps(i).TranslationZ - hp, (sc.Sectioncrosssectionvertices / 3) + (sc.Sectioncrosssectionvertices / 3) * (i - 1), True, scale * Disps(i).RotationX, scale * Disps(i).RotationY, scale * Disps(i).RotationZ + startpoint.RotationZ)


                For j = 0 To sectionBoundary1.Sectionvertices.Count - 1
                    sectionvertices(s) = sectionBoundary1.Sectionvertices(j)
                    s += 1
                    sectioncolors(si) = sectionBoundary1.Sectioncolors(j)
                    si += 1
                Next

                For j = 0 To sectionBoundary1.Sectionindices.Count - 1
                    sectionindices(sci) = sectionBoundary1.Sectionindices(j)
                    sci += 1
                Next

                For j = 0 To sectionBoundary1.SideIndices.Count - 1
                    sectionindices(sci) = sectionBoundary1.SideIndices(j)
                    sci += 1
                Next

                For j = 0 To sectionBoundary1.WireSideIndices.Count - 1
                    Wireindices(wi) = sectionBoundary1.WireSideIndices(j)
                    wi += 1
                Next
            End If
        Next

        'create the graphic object of the bent
        graphicsObject.vertices = sectionvertices
        graphicsObject.colors = sectioncolors
        graphicsObject.indices = sectionindices
        graphicsObject.Wirecolors = Wirecolors
        graphicsObject.Wireindices = Wireindices
        Call graphicsObject.drawGraphics()
        Call graphicsObject.drawWire(camera)


    End Sub

    ''' <summary>
    ''' Plots the fitted fragility and distribution for 'PierTop' or 'PierBottom', and other strings
    ''' draw nothing. limitstate 0 uses the steel fit, while 1 and 2 use the concrete fit. Each
    ''' takes MaterialsMaterialUlsGv(limitstate) from that end's section, with the foot at
    ''' startpoint.Z - Length.
    ''' </summary>
    Public Sub GetFragilityChart(chart1, chart2, location, limitstate)
        Dim u As New List(Of Double)
        ' u holds 45 strains in steps of 1/88 of the last StrainHistory value. For a last value of
        ' 0.088, they run from 0.001 to 0.045.
        For i = 1 To 45
            u.Add(i / 88.0 * StrainHistory(StrainHistory.Count - 1))
        Next
        If (location = "PierTop") Then
            Dim Hingesection = Me.SectionEvolution.getSectionAt(startpoint.Z)
            If (limitstate = 0) Then
                'create the fragility in the high resolution
                Call Me.PierTopSteelFragily.ChartPlotFragility(chart1, "Pier Top Steel Strain", u, Hingesection.MaterialsMaterialUlsGv(limitstate))
                Call Me.PierTopSteelFragily.ChartPlotDistribution(chart2, "Pier Top Steel Strain", u, Hingesection.MaterialsMaterialUlsGv(limitstate))
            ElseIf (limitstate = 1) Then
                'create the fragility in the high resolution
                Call Me.PierTopConFragily.ChartPlotFragility(chart1, "Pier Top Concrete Strain", u, Hingesection.MaterialsMaterialUlsGv(limitstate))
                Call Me.PierTopConFragily.ChartPlotDistribution(chart2, "Pier Top Steel Strain", u, Hingesection.MaterialsMaterialUlsGv(limitstate))
            ElseIf (limitstate = 2) Then
                'create the fragility in the high resolution
                Call Me.PierTopConFragily.ChartPlotFragility(chart1, "Pier Top Concrete Strain", u, Hingesection.MaterialsMaterialUlsGv(limitstate))
                Call Me.PierTopConFragily.ChartPlotDistribution(chart2, "Pier Top Steel Strain", u, Hingesection.MaterialsMaterialUlsGv(limitstate))
            End If
        ElseIf (location = "PierBottom") Then
            Dim Hingesection = Me.SectionEvolution.getSectionAt(startpoint.Z - Length)
            If (limitstate = 0) Then
                'create the fragility in the high resolution
                Call Me.PierBottomSteelFragily.ChartPlotFragility(chart1, "Pier Top Steel Strain", u, Hingesection.MaterialsMaterialUlsGv(limitstate))
                Call Me.PierBottomSteelFragily.ChartPlotDistribution(chart2, "Pier Top Steel Strain", u, Hingesection.MaterialsMaterialUlsGv(limitstate))
            ElseIf (limitstate = 1) Then
                'create the fragility in the high resolution
                Call Me.PierBottomConFragily.ChartPlotFragility(chart1, "Pier Top Concrete Strain", u, Hingesection.MaterialsMaterialUlsGv(limitstate))
                Call Me.PierBottomConFragily.ChartPlotDistribution(chart2, "Pier Top Steel Strain", u, Hingesection.MaterialsMaterialUlsGv(limitstate))
            ElseIf (limitstate = 2) Then
                'create the fragility in the high resolution
                Call Me.PierBottomConFragily.ChartPlotFragility(chart1, "Pier Top Concrete Strain", u, Hingesection.MaterialsMaterialUlsGv(limitstate))
                Call Me.PierBottomConFragily.ChartPlotDistribution(chart2, "Pier Top Steel Strain", u, Hingesection.MaterialsMaterialUlsGv(limitstate))
            End If

        End If
    End Sub




End Class
