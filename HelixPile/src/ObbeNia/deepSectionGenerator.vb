' Collects the inputs of a deep-excavation section (topographic points, three sequences of
' geological surfaces, water surfaces, supports, densifiers) together with side extents and wall
' parameters, and turns them into drawable geometry. generateFromProperties is the main step: it
' reduces each surface sequence to an upper envelope through generateEnvelope, recolours and
' gathers the input polylines, adds two vertical side lines, rebuilds outerBound from the
' envelopes and wall tops, and outlines the walls and supports. The results are appended to the
' Friend lists, which are never cleared here, so each call adds another copy. The extents and
' Wall0, plus Wall1 when useRightWall is set, must be filled in first. The whole object can be
' written to or read from XML, and PointListVertexProvider exposes a topographic point list
' through vertexProvider.
Imports HelixPile
Imports System.IO
Imports System.Xml.Serialization

Namespace ObbeNia
'''<summary>This class takes input from the dataCollector and generates DTMs for paths as needed</summary>
Public Class deepSectionGenerator

#Region "INFORMATION FROM DC"

    '''<summary>array of topo points </summary>
    Public Property pointArray As New List(Of sTopoPointType)
    '''<summary>outer bound of the deep analysis</summary>
    Public Property outerBound As New sPolylineType

    '''<summary>all geological surfaces added by dataCollector.addGeoSurface, follow in the Left geotechnical sequence</summary>
    Public Property surfacesLeft As New List(Of sPolylineType)
    '''<summary>all geological surfaces added by dataCollector.addGeoSurface, follow in the Center Geotechnical Sequence</summary>
    Public Property surfacesMid As New List(Of sPolylineType)
    '''<summary>all geological surfaces added by dataCollector.addGeoSurface, follow in the Right Geotechnical Sequence</summary>
    Public Property surfacesRight As New List(Of sPolylineType)

    '''<summary>all water surfaces added by dataCollector.addWaterSurface</summary>
    Public Property waterSurfaces As New List(Of sPolylineType)

    '''<summary>all supports used in relevant computations</summary>
    Public Property supports As New List(Of generatorSupport)
    '''<summary>all densifier used in relevant computations</summary>
    Public Property densifiers As New List(Of LinearDensifier)

#End Region

#Region "PRECOMPUTED VALUES"

    ''' <summary>
    ''' generateFromProperties uses piLeft and piRight as the x of the two vertical side lines and
    ''' of the first and last outer-boundary vertices, and piBottom as their lower y.
    ''' </summary>
    Public Property piLeft As Double
    Public Property piRight As Double
    Public Property piTop As Double
    Public Property piBottom As Double

    '''<summary>The wall in which LEFT is a real number and RIGHT is Nothing(refer to documentation)</summary>
    Public Property Wall0 As generatorWall
    '''<summary>The wall in which LEFT is Nothing and RIGHT is a real number (refer to documentation)</summary>
    Public Property Wall1 As generatorWall
    ''' <summary>
    ''' When set, Wall1 and the right envelope are added to the outer boundary and wall outlines,
    ''' and the right side line takes its top from the right envelope instead of the middle one.
    ''' </summary>
    Public Property useRightWall As Boolean
#End Region

#Region "DTM GENERATING DATA"

    ''' <summary>
    ''' Backing fields start from a shared constant, and the setters below store any value without
    ''' range checks.
    ''' </summary>
    Private _stepHorizontal As Double = NumberConstants.GetDouble(101)
    Private _stepVertical As Double = NumberConstants.GetDouble(101)

    ''' <summary>
    ''' Defaults for the densification steps, kept apart from the DTM steps so that each pair can be
    ''' tuned on its own.
    ''' </summary>
    Private _stepDensifyHorizontal As Double = NumberConstants.GetDouble(101)
    Private _stepDensifyVertical As Double = NumberConstants.GetDouble(101)

    '''<summary>The horizontal step for DTM generation</summary>
    Public Property stepHorizontal As Double
        Get
            Return _stepHorizontal
        End Get
        Set(value As Double)
            _stepHorizontal = value
        End Set
    End Property

    '''<summary>The vertical step for DTM generation</summary>
    Public Property stepVertical As Double
        Get
            Return _stepVertical
        End Get
        Set(value As Double)
            _stepVertical = value
        End Set
    End Property


    '''<summary>The horizontal step for densification generation</summary>
    Public Property stepDensifyHorizontal As Double
        Get
            Return _stepDensifyHorizontal
        End Get
        Set(value As Double)
            _stepDensifyHorizontal = value
        End Set
    End Property

    '''<summary>The vertical step for densification generation</summary>
    Public Property stepDensifyVertical As Double
        Get
            Return _stepDensifyVertical
        End Get
        Set(value As Double)
            _stepDensifyVertical = value
        End Set
    End Property


    '''<summary>if true a simplified DTM will be generated instead of a complete overpressure case</summary>
    Public Property generateSimpleDTM As Boolean = CBool(NumberConstants.GetInt(1))

#End Region

#Region "MAIN GENERATION FUNCTIONS"

    ''' <summary>
    ''' Output collections filled only by appending in generateFromProperties; they are Friend, so
    ''' XmlSerializer does not write them.
    ''' </summary>
    Friend _allPolylines As New List(Of sPolylineType)
    Friend _lineSegments As New List(Of slineType)
    Friend _wallPolylines As New List(Of sPolylineType)
    Friend _auxPolylines As New List(Of sPolylineType)


    ''' <summary>
    ''' Gets the upper envelope of a set of polylines: it gathers every vertex and every crossing
    ''' between segments of different polylines, sorts them by x, and keeps the highest y at each
    ''' distinct x. Each pair of polylines is visited in both orders, so crossings can appear twice;
    ''' the max-y merge makes duplicates harmless.
    ''' </summary>
    Friend Function generateEnvelope(ByRef baset As List(Of sPolylineType)) As List(Of sVertexType)
        Dim tempPoints As New List(Of sTopoPointType)

        For Each bst In baset
            For Each vertex As sVertexType In bst.vertex
                Dim pt1 As New sTopoPointType(vertex)
                tempPoints.Add(pt1)
            Next

            For Each bst2 In baset
                If bst IsNot bst2 Then
                    For j As Integer = NumberConstants.GetInt(1) To bst.maxVertex - NumberConstants.GetInt(0)
                        Dim sBst As slineType = bst.getSegmentFromIndex(j)
                        For k As Integer = NumberConstants.GetInt(1) To bst2.maxVertex - NumberConstants.GetInt(0)
                            Dim sBst2 As slineType = bst2.getSegmentFromIndex(k)
                            ' A Nothing result means the two segments do not meet under the given
                            ' options, and nothing is added.
                            Dim vert1 As sVertexType = sBst.calcIntersectionWithLineContained(sBst2, CBool(NumberConstants.GetInt(0)), NumberConstants.GetInt(2))
                            If vert1 IsNot Nothing Then
                                Dim pt1 As New sTopoPointType(vert1)
                                tempPoints.Add(pt1)
                            End If
                        Next
                    Next
                End If
            Next
        Next

        '' Order the points as X, ceiling of Y
        Dim dicte As New List(Of VertexSorter.SortedVertex)
        ' Each record keeps its index into tempPoints, so sorting the records gives a visiting
        ' order without reordering tempPoints.
        For j As Integer = NumberConstants.GetInt(1) To tempPoints.Count - NumberConstants.GetInt(0)
            Dim pnt As sTopoPointType = tempPoints(j)
            Dim vertt As sVertexType = pnt.position
            Dim tempREC As New VertexSorter.SortedVertex(vertt, j)
            pnt.position = vertt

            dicte.Add(tempREC)
        Next

        '' Sort it
        Dim sortedListIndices As New List(Of Integer)

        ' List.Sort is not stable, but points with equal x are merged by Math.Max, which gives the
        ' same result in any order.
        dicte.Sort(Function(p1, p2) p1.x.CompareTo(p2.x))
        For Each decVertShort In dicte
            sortedListIndices.Add(decVertShort.id)
        Next

        Dim outList As New List(Of sVertexType)

        Dim xtmp As Double
        Dim ytmp As Double
        ' xtmp and ytmp stay at the Double default of zero when there are too few points for a
        ' seed; otherwise they start from one point of tempPoints.
        If tempPoints.Count > NumberConstants.GetInt(1) Then
            xtmp = tempPoints(NumberConstants.GetInt(1)).position.x
            ytmp = tempPoints(NumberConstants.GetInt(1)).position.y
        End If

        For Each act In sortedListIndices

            Dim newVert As sVertexType = tempPoints(act).position
            ' Only a strictly larger x closes the current run. With the seed at (0,1) and sorted
            ' points (0,1), (0,3), (2,2), (5,4), the sweep emits (0,3) and then (2,2), and leaves
            ' (5,4) pending.
            If newVert.x > xtmp Then
                Dim newVertt As New sVertexType(xtmp, ytmp, NumberConstants.GetDouble(8))
                outList.Add(newVertt)

                xtmp = newVert.x
                ytmp = newVert.y
            Else
                ytmp = Math.Max(ytmp, newVert.y)
            End If


        Next

        ' The last run is still held in xtmp and ytmp after the loop, so it is appended only if
        ' its x lies past the compared outList vertex.
        If outList.Count > NumberConstants.GetInt(1) Then
            If xtmp > outList(outList.Count - NumberConstants.GetInt(0)).x Then
                Dim newVertt As New sVertexType(xtmp, ytmp, NumberConstants.GetDouble(8))
                outList.Add(newVertt)
            End If

        End If

        Return outList


    End Function

    ''' <summary>This function compiles the structures</summary>
    Friend Sub generateFromProperties()

        ''' SETS THE STANDARD SURFACE
        Dim mainBoundaryLeft As New sPolylineType With {
            .color = CStr(NumberConstants.GetInt(20)),
            .lineWeight = CShort(NumberConstants.GetInt(76))
            }
        ' All three envelopes are built first because the side lines and the outer boundary below
        ' index into their vertices, so each envelope must be non-empty.
        mainBoundaryLeft.addVertexArray(generateEnvelope(surfacesLeft))

        Dim mainBoundaryMid As New sPolylineType With {
            .color = CStr(NumberConstants.GetInt(20)),
            .lineWeight = CShort(NumberConstants.GetInt(76))
            }
        mainBoundaryMid.addVertexArray(generateEnvelope(surfacesMid))

        Dim mainBoundaryRight As New sPolylineType With {
            .color = CStr(NumberConstants.GetInt(20)),
            .lineWeight = CShort(NumberConstants.GetInt(76))
            }
        mainBoundaryRight.addVertexArray(generateEnvelope(surfacesRight))

        ' sPolylineType is a reference type (the envelope code compares it with IsNot), so these
        ' colour changes also apply to the objects held in the caller's surface lists.
        For Each srf In surfacesLeft
            srf.color = CStr(NumberConstants.GetInt(2))
            _allPolylines.Add(srf)
        Next

        For Each srf In surfacesMid
            srf.color = CStr(NumberConstants.GetInt(1582))
            _allPolylines.Add(srf)
        Next

        For Each srf In surfacesRight
            srf.color = CStr(NumberConstants.GetInt(76))
            _allPolylines.Add(srf)
        Next

        For Each srf In waterSurfaces
            srf.color = CStr(NumberConstants.GetInt(16))
            _allPolylines.Add(srf)
        Next

        ''' SETS UP TERRAIN EXTREMES
        Dim lineProvider0 As New slineType(piLeft, piBottom, piLeft, mainBoundaryLeft.vertex(NumberConstants.GetInt(1)).y,
                                           StringConstants.Decode("", 58020), StringConstants.Decode("", 63294))
        ' The left side line rises to a fixed-index vertex of the left envelope, and the right one
        ' rises to the last vertex of the right or middle envelope, depending on useRightWall.
        Dim est As Double

        If useRightWall Then
            est = mainBoundaryRight.vertex(mainBoundaryRight.maxVertex).y
        Else
            est = mainBoundaryMid.vertex(mainBoundaryMid.maxVertex).y
        End If
        Dim lineProvider1 As New slineType(piRight, piBottom, piRight, est,
                                           StringConstants.Decode("", 58020), StringConstants.Decode("", 63294))
        _lineSegments.Add(lineProvider0)
        _lineSegments.Add(lineProvider1)

        ''' SETS THE OUTER BOUNDARY
        Dim outerBoundary As New sPolylineType
        ' Vertex order runs from bottom-left, through the left envelope, across the top edge of
        ' Wall0 and the middle envelope, optionally across Wall1 and the right envelope, down to
        ' bottom-right, so the envelopes must run in increasing x to give a simple outline.
        outerBoundary.addVertex(piLeft, piBottom, NumberConstants.GetDouble(8))
        outerBoundary.addVertexArray(mainBoundaryLeft.vertex)
        outerBoundary.addVertex(Wall0.XPosition, Wall0.TopLevel, NumberConstants.GetDouble(8))
        outerBoundary.addVertex(Wall0.XPosition + Wall0.Width, Wall0.TopLevel, NumberConstants.GetDouble(8))
        outerBoundary.addVertexArray(mainBoundaryMid.vertex)
        If useRightWall Then
            outerBoundary.addVertex(Wall1.XPosition, Wall1.TopLevel, NumberConstants.GetDouble(8))
            outerBoundary.addVertex(Wall1.XPosition + Wall1.Width, Wall1.TopLevel, NumberConstants.GetDouble(8))
            outerBoundary.addVertexArray(mainBoundaryRight.vertex)
        End If
        outerBoundary.addVertex(piRight, piBottom, NumberConstants.GetDouble(8))
        outerBoundary.closed = CBool(NumberConstants.GetInt(0))
        outerBoundary.color = CStr(NumberConstants.GetInt(1102))
        Me.outerBound = outerBoundary


        '''' ADDS THE TWO DIAPHRAGM WALLS
        Dim wall0Path As New sPolylineType(StringConstants.Decode("", 58463), StringConstants.Decode("", 63294))
        ' Outline order is top-left, top-right, bottom-right, bottom-left: Width runs toward
        ' positive x from XPosition and Length runs downward from TopLevel.
        wall0Path.addVertex(Wall0.XPosition, Wall0.TopLevel, NumberConstants.GetDouble(8))
        wall0Path.addVertex(Wall0.XPosition + Wall0.Width, Wall0.TopLevel, NumberConstants.GetDouble(8))
        wall0Path.addVertex(Wall0.XPosition + Wall0.Width, Wall0.TopLevel - Wall0.Length, NumberConstants.GetDouble(8))
        wall0Path.addVertex(Wall0.XPosition, Wall0.TopLevel - Wall0.Length, NumberConstants.GetDouble(8))
        wall0Path.closed = CBool(NumberConstants.GetInt(0))
        _wallPolylines.Add(wall0Path)

        If useRightWall Then
            Dim wall1Path As New sPolylineType(StringConstants.Decode("", 58463), StringConstants.Decode("", 63294))
            wall1Path.addVertex(Wall1.XPosition, Wall1.TopLevel, NumberConstants.GetDouble(8))
            wall1Path.addVertex(Wall1.XPosition + Wall1.Width, Wall1.TopLevel, NumberConstants.GetDouble(8))
            wall1Path.addVertex(Wall1.XPosition + Wall1.Width, Wall1.TopLevel - Wall1.Length, NumberConstants.GetDouble(8))
            wall1Path.addVertex(Wall1.XPosition, Wall1.TopLevel - Wall1.Length, NumberConstants.GetDouble(8))
            wall1Path.closed = CBool(NumberConstants.GetInt(0))
            _wallPolylines.Add(wall1Path)
        End If

        ''' ADD THE SUPPORTS
        For Each supp In supports
            ' The support angle is converted into the angle convention passed to themA_deg; both
            ' calls below start at the support head and use this same angle, with distances Lfree
            ' and Lfree + Lfix.
            Dim angleI As Double = NumberConstants.GetDouble(719) - (supp.angle + NumberConstants.GetDouble(198))
            Dim spoint1 As New sVertexType(supp.XPosition, supp.YPosition, NumberConstants.GetDouble(8))
            Dim spoint2 As sVertexType = spoint1.themA_deg(angleI, supp.Lfree)
            Dim spoint3 As sVertexType = spoint1.themA_deg(angleI, supp.Lfree + supp.Lfix)
            Dim sPoly As New sPolylineType With {.layer = StringConstants.Decode("", 58394), .color = CStr(NumberConstants.GetInt(19))}
            sPoly.addVertex(spoint1)
            sPoly.addVertex(spoint2)
            sPoly.addVertex(spoint3)
            ' Supports go into _allPolylines together with the surfaces, and are told apart only
            ' by their layer and colour.
            _allPolylines.Add(sPoly)
        Next


    End Sub

    ''' <summary>This class embeds the information on the generator of the 2D section</summary>
    Class generatorWall
        ''' <summary>
        ''' As used by generateFromProperties, XPosition is the wall's left x and TopLevel its top
        ''' y. The wall extends Width to the right and Length downward.
        ''' </summary>
        Public Property XPosition As Double
        Public Property TopLevel As Double

        Public Property Length As Double
        Public Property Width As Double
    End Class

    ''' <summary>This class embeds the information on the supports</summary>
    Public Class generatorSupport
        Public Property SupportType As Integer
        ''' <summary>
        ''' XPosition and YPosition give the support head where its polyline starts. Lfree and Lfix
        ''' are the lengths of its two parts, laid end to end along the converted angle.
        ''' </summary>
        Public Property XPosition As Double
        Public Property YPosition As Double
        Public Property angle As Double
        Public Property Lfree As Double
        Public Property Lfix As Double
        Public Property Weight As Double
    End Class

#End Region

#Region "DENSIFIER"

    ''' <summary>This class embeds the information on the densifiers</summary>
    Public Class LinearDensifier

        ''' <summary>
        ''' Public fields with constant defaults, so that XmlSerializer writes and reads them along
        ''' with the generator.
        ''' </summary>
        Public startPoint As New sVertexType
        Public endPoint As New sVertexType

        Public FirstLayerDistance As Double = NumberConstants.GetDouble(60)
        Public FirstLayerDensity As Double = NumberConstants.GetDouble(9)
        Public InitialLayerDistance As Double = NumberConstants.GetDouble(9)
        Public NumberOfLayers As Integer = NumberConstants.GetInt(16)
        Public Falloff As Double = NumberConstants.GetDouble(2)

        Public generateRadialStart As Boolean = CBool(NumberConstants.GetInt(0))
        Public generateRadialEnd As Boolean = CBool(NumberConstants.GetInt(0))
        Public generateBothSides As Boolean = CBool(NumberConstants.GetInt(0))

    End Class

#End Region

#Region "IMPORT/EXPORT IN XML UNENCRYPT"

    ''' <summary>This method exports the parameters in an XML file</summary>
    Friend Function exportToXML(ByVal path As String) As Boolean
        ' XmlSerializer writes only public properties and fields, including the nested support and
        ' densifier lists. The method returns one constant Boolean on success and another on any
        ' exception, after a beep.
        Try
            Dim mySerializer As New XmlSerializer(Me.GetType())
            Dim myWriter As New StreamWriter(path)
            mySerializer.Serialize(myWriter, Me)
            myWriter.Close()
            exportToXML = CBool(NumberConstants.GetInt(0))
        Catch exc As Exception
            Beep()
            exportToXML = CBool(NumberConstants.GetInt(1))
        End Try

    End Function

    ''' <summary>This method imports the parameters from an XML file</summary>
    Friend Shared Function importFromXML(ByVal path As String) As deepSectionGenerator
        ' Any failure to open or parse the file is caught, and the method returns Nothing after a
        ' beep, so callers must check the result before use.
        Try
            Dim mySerializer As New XmlSerializer(GetType(deepSectionGenerator))
            Dim sourceFile As New StreamReader(path)
            importFromXML = CType(mySerializer.Deserialize(sourceFile), deepSectionGenerator)
            sourceFile.Close()
        Catch exc As Exception
            Beep()
            importFromXML = Nothing
        End Try

    End Function

#End Region

    ''' <summary>
    ''' Adapts a topographic point list to vertexProvider by keeping a reference to the caller's
    ''' list, so later changes to that list show through getPointByIndex.
    ''' </summary>
    Friend Class PointListVertexProvider
        Implements vertexProvider

        Private sectionPoints As List(Of sTopoPointType)
        Public Sub New(ByRef sectionPoints As List(Of sTopoPointType))
            Me.sectionPoints = sectionPoints
        End Sub
        Public Function getPointByIndex(index As Integer) As searchableByPosition Implements vertexProvider.getPointByIndex
            Return sectionPoints(index)
        End Function
        Public Function getPointIndicesList() As List(Of Integer) Implements vertexProvider.getPointIndicesList
            Dim indices As New List(Of Integer)
            ' The index list is rebuilt on every call from the list's current Count, so it
            ' reflects points added after construction.
            For i As Integer = NumberConstants.GetInt(1) To sectionPoints.Count - NumberConstants.GetInt(0)
                indices.Add(i)
            Next
            Return indices
        End Function
    End Class

End Class
End Namespace
