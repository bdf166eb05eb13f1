''' <summary>
''' Models a bridge deck as an ordered list of spans cut from a plan geometry and a vertical
''' geometry at interior span locations. The constructors, modifyProperties and loadDeck turn those
''' locations into a boundary list of 0, the locations, then the deck length, and build or reshape
''' one BridgeSpan per pair of neighbouring boundaries. Points on the deck are found by getxyFromLi,
''' which serves both draw points and analysis nodes. Export writes OpenSees nodes, elements and
''' equalDOF ties to file number 1, and the optimization routines rebuild one span at several mesh
''' counts, run OpenSees and compare the results. The shared meshCount field is overwritten by
''' SECOPTgetAccuracy, so later node generation uses the last mesh tried.
''' </summary>
Public Class Deck
    Public spans As New List(Of BridgeSpan)
    Public DeckIsDefined As Boolean = False
    Public DeckPlanGeometry As New XYdeckGeometry
    Public DeckVerticalGeometry As New VerticalGeometry
    Public initialPoint As New pointLornetia(0, 0, 0, 0)
    ''' <summary>
    ''' Number of cells per span for analysis nodes; the node loops run from 0 to meshCount
    ''' inclusive, so each span gets meshCount + 1 nodes.
    ''' </summary>
    Private meshCount As Integer = 21
    Sub New()

    End Sub
    ''' <summary>
    ''' Interior locations become span bounds, for example {30, 60} with deck length 100 gives spans
    ''' 0-30, 30-60 and 60-100; an empty list gives one span over the whole deck. Every span starts
    ''' with the first entry of AppState.DeckSections, and the locations are used in the given order
    ''' without checks.
    ''' </summary>
    Sub New(XYdeckGeometry As XYdeckGeometry, verticalGeometry As VerticalGeometry, SpanIntLocs As List(Of Double))
        DeckPlanGeometry = XYdeckGeometry
        DeckVerticalGeometry = verticalGeometry
        spans.Clear()
        Dim deckPoints As New List(Of Double)
        deckPoints.Add(0)
        For istart = 0 To SpanIntLocs.Count - 1
            deckPoints.Add(SpanIntLocs.Item(istart))
        Next
        deckPoints.Add(DeckPlanGeometry.decklength)

        For iendspan = 1 To deckPoints.Count - 1
            spans.Add(New BridgeSpan(iendspan - 1, deckPoints(iendspan - 1), deckPoints(iendspan), AppState.DeckSections.sections.Item(0)))
        Next
        generateDrawPoints()
    End Sub

#Region "Modify Deck and spans"
    Public Sub modifyProperties(decklength As Double, curvature As Double, elevation As Double, SpanIntLocs As List(Of Double), continueity As Boolean)
        'In this sub spans are only changed from size to size... no new sections are checked
        DeckPlanGeometry = New XYdeckGeometry(curvature, decklength)
        DeckVerticalGeometry = New VerticalGeometry(elevation)
        ' The span count is compared with the new count (interior locations + 1), for example 3
        ' spans and 2 locations take the equal branch, so existing spans and their sections are
        ' reused where possible.
        If spans.Count = SpanIntLocs.Count + 1 Then
            'Only length changes
            DeckChangeEqualSpans(SpanIntLocs)
        ElseIf spans.Count > SpanIntLocs.Count + 1 Then
            DeckChangeLessSpans(SpanIntLocs)
        ElseIf spans.Count < SpanIntLocs.Count + 1 Then
            DeckChangeMoreSpans(SpanIntLocs)
        End If

        generateDrawPoints()

    End Sub
    ''' <summary>
    ''' Rewrites index and bounds of each span in place, leaving their sections as they were.
    ''' </summary>
    Sub DeckChangeEqualSpans(SpanIntLocs)
        Dim deckPoints As New List(Of Double)
        deckPoints.Add(0)
        For istart = 0 To SpanIntLocs.Count - 1
            deckPoints.Add(SpanIntLocs(istart))
        Next
        deckPoints.Add(DeckPlanGeometry.decklength)
        For iendspan = 1 To deckPoints.Count - 1
            spans(iendspan - 1).modifyBasicProperties(iendspan - 1, deckPoints(iendspan - 1), deckPoints(iendspan))
        Next
    End Sub
    ''' <summary>
    ''' Existing spans keep their sections while the extra ones get section 0. Example: 2 spans and
    ''' locations {25, 50, 75} give points 0, 25, 50, 75, 100; spans 0 and 1 are updated, then spans
    ''' 50-75 and 75-100 are added.
    ''' </summary>
    Sub DeckChangeMoreSpans(SpanIntLocs)
        Dim deckPoints As New List(Of Double)
        deckPoints.Add(0)
        For istart = 0 To SpanIntLocs.Count - 1
            deckPoints.Add(SpanIntLocs(istart))
        Next
        deckPoints.Add(DeckPlanGeometry.decklength)
        'first the existing spans
        For iendspan = 1 To spans.Count
            spans(iendspan - 1).modifyBasicProperties(iendspan - 1, deckPoints(iendspan - 1), deckPoints(iendspan))
        Next
        'then add the new ones
        For iendspan = spans.Count + 1 To deckPoints.Count - 1
            spans.Add(New BridgeSpan(iendspan - 1, deckPoints(iendspan - 1), deckPoints(iendspan)))
            spans(spans.Count - 1).modifySection(0)
        Next
    End Sub
    ''' <summary>
    ''' Only the leading spans are updated, then spans are removed from the end until the count
    ''' matches. Example: 4 spans and locations {50} give points 0, 50, 100; spans 0 and 1 become
    ''' 0-50 and 50-100, then spans 3 and 2 are removed.
    ''' </summary>
    Sub DeckChangeLessSpans(SpanIntLocs)
        Dim deckPoints As New List(Of Double)
        deckPoints.Add(0)
        For istart = 0 To SpanIntLocs.Count - 1
            deckPoints.Add(SpanIntLocs(istart))
        Next
        deckPoints.Add(DeckPlanGeometry.decklength)
        'first the existing spans
        For iendspan = 1 To deckPoints.Count - 1
            spans(iendspan - 1).modifyBasicProperties(iendspan - 1, deckPoints(iendspan - 1), deckPoints(iendspan))
        Next
        'then remove the surplus ones
        For idele = 0 To spans.Count - 1
            spans.RemoveAt(spans.Count - 1)
            If spans.Count = SpanIntLocs.Count + 1 Then
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Interior locations are rebuilt from the start of every span after the first, then the new
    ''' deck's default spans are replaced by copies of these spans so their sections carry over.
    ''' </summary>
    Public Function copyMe()
        Dim copydeck As Deck, SpanIntLocs As New List(Of Double)
        For isec = 1 To spans.Count - 1
            SpanIntLocs.Add(spans.Item(isec).StartPosition)
        Next
        copydeck = New Deck(DeckPlanGeometry.copyme(), DeckVerticalGeometry.copyme(), SpanIntLocs)
        For isec = 0 To spans.Count - 1
            copydeck.spans(isec) = spans.Item(isec).CopyMe()
        Next
        copydeck.generateDrawPoints()
        Return copydeck
    End Function
#End Region

#Region "Draw Points"
    ''' <summary>
    ''' Samples 22 points per span at fractions incell/21 of its length, both ends included; a span
    ''' 30-60 gets points at 30, about 31.43, and so on up to 60. Spans with zero or negative length
    ''' get no points. The count here is fixed and does not follow meshCount.
    ''' </summary>
    Public Sub generateDrawPoints()
        For ispan = 0 To spans.Count - 1
            spans(ispan).DrawPoints.Clear()
            Dim currentSpanLength As Double
            currentSpanLength = spans(ispan).EndPosition - spans(ispan).StartPosition
            If currentSpanLength > 0.0 Then
                For incell = 0 To 21
                    Dim drawPoint As pointLornetia
                    drawPoint = getxyFromLi(spans(ispan).StartPosition + currentSpanLength * incell / 21)
                    spans(ispan).DefineDrawPoint(drawPoint.X, drawPoint.Y, drawPoint.Z, drawPoint.Length, drawPoint.RotationZ)
                Next
            End If
        Next
    End Sub
#End Region

#Region "Sections Property Modification"
    ''' <summary>
    ''' Assigns section 0 to every span.
    ''' </summary>
    Public Sub AddZeroSection()
        For i = 0 To spans.Count - 1
            modifySpanSection(i, 0)
        Next
    End Sub
    Public Sub modifySpanSection(i, sectionId)
        spans(i).modifySection(sectionId)
    End Sub
    Public Sub modifySpanSectionNPrismatic(ByRef i As Integer, ByRef sectionIds As List(Of Integer), ByRef l As List(Of Double), ByRef type As List(Of String))
        spans(i).modifySectionNPrismatic(sectionIds, l, type)
    End Sub
#End Region

#Region "Export to opensees"
    ''' <summary>
    ''' Writes to file number 1, which must already be open. Nodes are generated before elements and
    ''' before the equalDOF ties, because the ties read the Nodes lists that node generation fills.
    ''' nodeid and elementid are passed by reference to the span methods.
    ''' </summary>
    Public Sub Export(ByRef nodeid As Integer, ByRef elementid As Integer, ByRef sectionid As Integer, ByRef materialid As Integer)

        PrintLine(1, "# -----------------------------------------Vertical DECK---------------------------------------------")
        PrintLine(1, "# ---------------------------------------------------------------------------------------------------")

        generateNodesSingleBernulli(nodeid)
        exportNodes()
        generateElementsSingleBernulli(elementid)
        exportElements()
        exportConnectionSingleBernulli()

    End Sub
    ''' <summary>
    ''' Example: meshCount 21 and a span of 42 units give nodes every 2 units. Neighbouring spans
    ''' each place a node at their shared boundary, so that coordinate appears twice and is tied
    ''' later by exportConnectionSingleBernulli.
    ''' </summary>
    Public Sub generateNodesSingleBernulli(ByRef nodeid As Integer)

        For ispan = 0 To spans.Count - 1
            spans(ispan).Nodes.Clear()
            spans(ispan).Disps.Clear()
            Dim currentSpanLength As Double
            currentSpanLength = spans(ispan).EndPosition - spans(ispan).StartPosition
            'Node data coming from new sections
            For Incell = 0 To meshCount
                Dim drawPoint As pointLornetia
                drawPoint = getxyFromLi(spans(ispan).StartPosition + currentSpanLength * Incell / meshCount)
                spans(ispan).addNodeStick(nodeid, drawPoint.X, drawPoint.Y, drawPoint.Z, drawPoint.Length, drawPoint.RotationZ)
            Next
        Next

    End Sub
    Public Sub generateElementsSingleBernulli(ByRef ELEid As Integer)
        For ispan = 0 To spans.Count - 1
            spans(ispan).Elements.Clear()
            spans(ispan).generateEelementsStick(ELEid)
        Next
    End Sub
    Public Sub exportNodes()
        For ispan = 0 To spans.Count - 1
            PrintLine(1, "# Span " & (ispan + 1) & _
                      "  -----------------------------------Nodes -------------------------------")
            spans(ispan).exportNodes()

        Next
    End Sub
    Public Sub exportElements()
        For ispan = 0 To spans.Count - 1

            PrintLine(1, "# ------------------------------------Elements ------------------------------------------")
            PrintLine(1, "# Span " & (ispan + 1) & "-----------------------------------")
            spans(ispan).exportElements()
        Next
    End Sub
    Public Sub exportConnectionSingleBernulli()

        PrintLine(1, " ")
        PrintLine(1, "# -----then to avoid potential mobile part no equal projections")

        ' The loop stops at Count - 2 so that ispan + 1 exists; a single-span deck writes no ties.
        ' A tie joins the last node of a span to the first node of the next in DOFs 1 and 3, only
        ' when both spans are flagged continuous at that joint.
        For ispan = 0 To spans.Count - 2


            If spans(ispan).contineousEnd = True And spans(ispan + 1).contineousStart = True Then
                PrintLine(1, _
                                "equalDOF " & _
                                spans(ispan).Nodes.Item(spans(ispan).Nodes.Count - 1).id & _
                                " " & spans(ispan + 1).Nodes.Item(0).id & _
                                " 1 3" & _
                                vbCrLf)
            End If

        Next

    End Sub

#End Region

#Region "General Get Values"
    ''' <summary>
    ''' Passes q to each span together with the fixed argument 2.
    ''' </summary>
    Public Sub exportGravityLoad(q)
        For ispan = 0 To spans.Count - 1
            spans(ispan).exportGravityLoad(q, 2)
        Next

    End Sub
    Public Sub exportDisplacementRecorders(analysisID)

        For ispan = 0 To spans.Count - 1
            spans(ispan).exportDisplacementRecorders(analysisID)
        Next

    End Sub
    Public Sub exportModalRecorders(modalid)

        For ispan = 0 To spans.Count - 1
            spans(ispan).exportModalRecorders(modalid)
        Next

    End Sub
    ''' <summary>
    ''' Builds a point at deck length Li, lets the plan geometry and then the vertical geometry fill
    ''' it, and only then shifts X, Y and Z by initialPoint, so both geometries work relative to the
    ''' deck start.
    ''' </summary>
    Public Function getxyFromLi(Li) As pointLornetia
        getxyFromLi = New pointLornetia(0, 0, 0, 0)
        getxyFromLi.Length = Li
        DeckPlanGeometry.getPoint(getxyFromLi)
        DeckVerticalGeometry.getPoint(getxyFromLi)
        getxyFromLi.X = initialPoint.X + getxyFromLi.X
        getxyFromLi.Y = initialPoint.Y + getxyFromLi.Y
        getxyFromLi.Z = initialPoint.Z + getxyFromLi.Z
    End Function
    ''' <summary>
    ''' Coordinates of the deck end, at the full deck length.
    ''' </summary>
    Public Function getLastNodexyz()
        getLastNodexyz = getxyFromLi(DeckPlanGeometry.decklength)
    End Function
    ''' <summary>
    ''' start = 0 takes the section depth at the span start; any other value takes it at the span
    ''' end.
    ''' </summary>
    Public Function getSectionDepth(loc As Integer, start As Integer)
        If start = 0 Then
            getSectionDepth = spans(loc).SectionEvolution.getDepthAt(spans(loc).StartPosition)
        Else
            getSectionDepth = spans(loc).SectionEvolution.getDepthAt(spans(loc).EndPosition)
        End If
    End Function

#End Region

#Region "Beam Single Bernulli"
    ''' <summary>
    ''' Same node generation as generateNodesSingleBernulli, but for one span only.
    ''' </summary>
    Public Sub GenerateNodesSPan(spanid, nodeid)
        spans(spanid).Nodes.Clear()
        spans(spanid).Disps.Clear()
        Dim currentSpanLength As Double
        currentSpanLength = spans(spanid).EndPosition - spans(spanid).StartPosition
        'Node data coming from new sections
        For Incell = 0 To meshCount
            Dim GPP As pointLornetia
            GPP = getxyFromLi(spans(spanid).StartPosition + currentSpanLength * Incell / meshCount)
            spans(spanid).addNodeStick(nodeid, GPP.X, GPP.Y, GPP.Z, GPP.Length, GPP.RotationZ)
        Next
    End Sub
    Public Sub GenerateElementsSpan(spanid, eleid)
        spans(spanid).Elements.Clear()
        spans(spanid).generateEelementsStick(eleid)
    End Sub

#End Region

#Region "Optimization"
    Sub optimize()


    End Sub
    ''' <summary>
    ''' The mesh of 37 serves as the reference solution, and each mesh from 15 to 37 is written with
    ''' its objective value as one line of singleBernulli.plt in file number 2. meshCount is left at
    ''' 37 afterwards.
    ''' </summary>
    Function getGridValues(url, spanid)
        'Open the File
        FileOpen(2, url & "singleBernulli.plt", OpenMode.Output)
        Dim val1 = SECOPTgetAccuracy(url, 37, spanid) 'solution at 37
        Dim val2 As New List(Of Object)
        For design As Integer = 15 To 37
            Dim objValue = ObjectiveFunction(url, design, val1, spanid)
            PrintLine(2, design & _
                      "          " & objValue)
        Next
        FileClose(2)
        Return val2
    End Function
    ''' <summary>
    ''' Sum of the relative differences of three values against the target. Example: target (10, 20,
    ''' 40) and trial (9, 20, 44) give 0.1 + 0 + 0.1 = 0.2.
    ''' </summary>
    Function ObjectiveFunction(url, Nmesh, tarVal, spanid)
        Dim u121 = SECOPTgetAccuracy(url, Nmesh, spanid)
        ObjectiveFunction = Math.Abs((tarVal(0) - u121(0)) / tarVal(0)) + _
            Math.Abs((tarVal(1) - u121(1)) / tarVal(1)) + _
            Math.Abs((tarVal(2) - u121(2)) / tarVal(2))
    End Function
    ''' <summary>
    ''' Writes Pier.tcl for one span with node and element numbering starting from 0, fixes both end
    ''' nodes, appends the load and analysis lines, then runs OpenSees and reads back three values.
    ''' meshCount keeps the new value after this returns.
    ''' </summary>
    Function SECOPTgetAccuracy(url, NMesh, spanid)
        FileOpen(1, url & "Pier.tcl", OpenMode.Output)
        PrintLine(1, "wipe")
        meshCount = NMesh
        GenerateNodesSPan(spanid, 0)
        GenerateElementsSpan(spanid, 0)
        spans(spanid).exportNodes()
        spans(spanid).exportElements()
        PrintLine(1, _
                "fix " & spans(spanid).Nodes(0).id & " 1 1 1 1 1 ")
        PrintLine(1, _
                "fix " & spans(spanid).Nodes(spans(spanid).Nodes.Count - 1).id & " 1 1 1 1 1 ")
        PierOPTcreateTcl()
        FileClose(1)
        OpenSeesRunner.RunOpenSees(url, "\Pier.tcl")
        Return SECOPTgetvalueT(url)
    End Function
    ''' <summary>
    ''' Fixed Tcl text; the variables $bscale and $q_gravity are not set in this method and must
    ''' exist in the script when OpenSees runs it.
    ''' </summary>
    Public Sub PierOPTcreateTcl()
        PrintLine(1, "set loadSeriesId_Linear 2020")
        PrintLine(1, "Path Series -filePath BridgeLoad.txt -dt 0.005 -factor $bscale -tag $loadSeriesId_Linear")
        PrintLine(1, "pattern Plain 20202020 $loadSeriesId_Linear {")
        PrintLine(1, "  eleLoad -ele 30256 -type -beamUniform $q_gravity")
        PrintLine(1, "}")
        PrintLine(1, "")
        PrintLine(1, "")
        PrintLine(1, "")
        PrintLine(1, "")
        PrintLine(1, "changeAnalysis 1006")
        PrintLine(1, "")
        PrintLine(1, "analyze 20")

    End Sub
    ''' <summary>
    ''' Reads the first three lines of singleBernulli.plt and keeps the first token of each after
    ''' splitting on spaces. The strings are converted implicitly to Double, and a file with fewer
    ''' than three lines makes ReadLine return Nothing, so the Split fails.
    ''' </summary>
    Function SECOPTgetvalueT(url)
        Dim datafile As String = url + "singleBernulli.plt"
        Dim STREAMING_FILE As New System.IO.StreamReader(datafile)
        Dim values As New List(Of Double), strval As String()
        Dim LINRADER_STR_READ As String, array_SPLIT(1) As String

        For iline = 1 To 3
            LINRADER_STR_READ = STREAMING_FILE.ReadLine
            array_SPLIT(0) = " " : array_SPLIT(1) = "          "
            strval = LINRADER_STR_READ.Split(array_SPLIT, StringSplitOptions.RemoveEmptyEntries)
            values.Add(strval(0))
        Next
        STREAMING_FILE.Close()
        SECOPTgetvalueT = New Double() {values(0), values(1), values(2)}

    End Function

#End Region

#Region "Save-load"
    ''' <summary>
    ''' Only the start of every span after the first is written, because the first span always
    ''' starts at 0 and the last always ends at the deck length. loadDeck relies on this layout:
    ''' header, plan geometry, vertical geometry, a heading line, the locations, then the end
    ''' marker.
    ''' </summary>
    Public Sub saveDeck()
        PrintLine(1, "#Save Deck_______________________________________________")
        'First save the planar geometry
        DeckPlanGeometry.save()
        DeckVerticalGeometry.save()
        'Only save where the spans start
        PrintLine(1, "#and end of spans___________________________________________")
        For isec = 1 To spans.Count - 1
            PrintLine(1, spans.Item(isec).StartPosition)
        Next
        PrintLine(1, "#end of span locations___________________________________________")
    End Sub
    Sub saveSpans()
        For ispan = 0 To spans.Count - 1
            spans.Item(ispan).save()
        Next
    End Sub
    ''' <summary>
    ''' The first ReadLine skips the save header. After the geometries, the heading line read before
    ''' the loop is not added as a location. Each later line is added until one equals the marker
    ''' text. Spans get section 0 here and draw points are not regenerated.
    ''' </summary>
    Public Sub loadDeck(ByVal sr)

        Dim lineFromStreamReader As String() = sr.ReadLine.Split(vbCrLf, StringSplitOptions.RemoveEmptyEntries)

        'Load geometrical properties
        DeckPlanGeometry.load(sr)
        DeckVerticalGeometry.load(sr)
        'make spans be of correct count
        spans.Clear()

        'Load total deck
        'first define length of spans
        Dim deckPoints As New List(Of Double)
        deckPoints.Add(0)
        lineFromStreamReader = sr.ReadLine.Split(vbCrLf, StringSplitOptions.RemoveEmptyEntries)
        While Not lineFromStreamReader(0) = "#end of span locations"
            lineFromStreamReader = sr.ReadLine.Split(vbCrLf, StringSplitOptions.RemoveEmptyEntries)
            If lineFromStreamReader(0) = "#end of span locations" Then Exit While
            deckPoints.Add(lineFromStreamReader(0))
        End While
        deckPoints.Add(DeckPlanGeometry.decklength)

        For iendspan = 1 To deckPoints.Count - 1
            spans.Add(New BridgeSpan(iendspan - 1, deckPoints(iendspan - 1), deckPoints(iendspan), AppState.DeckSections.sections.Item(0)))
        Next

    End Sub
    ''' <summary>
    ''' Loads each span in list order, so the count built by loadDeck must match what saveSpans
    ''' wrote.
    ''' </summary>
    Public Sub loadSpans(ByVal sr)
        For ispan = 0 To spans.Count - 1
            spans.Item(ispan).load(sr)
        Next
    End Sub
#End Region


End Class
