Imports HelixPile
Namespace ObbeNia
Public Class sDtmTriangleL
    '*************************************************************
    '*      sDtm_Triangle_L  Module
    '* 
    '*  A simple triangle class for storage format 
    '*  (called L) using indexes for 3 vertexes that 
    '*  encap all the triangles. Super easy to save/export
    '*************************************************************

    Public Property Vertex0 As Long
    Public Property Vertex1 As Long
    Public Property Vertex2 As Long
    '--------------------------------------------------------------------------
    '-- A unique sequencial ID. This is not crucial but nice to assign a unique ID to each 
    '-- triangle when it is loaded. Assigned when triangle added to list (from loader or built)
    Public Property id As Integer = 0

    '-- Sometimes its useful to make triangles inActive (hidden)
    Public Property isActive As Boolean = False

    '-- The cache of acual vertex records (usefull for triangle processing)
    Private vertexCache(15) As sDtmVertexL
    Private cacheLoaded As Boolean = False

    Private gCacheIndex(15) As Integer


    '----subroutines----------------------------------------------------------------

    ''' <summary>
    ''' The cache of acual vertex records (usefull for triangle processing).
    ''' </summary>
    Public Sub initCache(ByRef triang As List(Of sDtmVertexL))
        vertexCache(0) = triang(CInt(Vertex0)).clone()
        vertexCache(1) = triang(CInt(Vertex1)).clone()
        vertexCache(2) = triang(CInt(Vertex2)).clone()
    End Sub

    Friend Function getTrianglePoly(ByRef vList As List(Of sDtmVertexL)) As sPolylineType
        Dim retPoly As sPolylineType = New sPolylineType("", 16)
        retPoly.addVertex(vList(CInt(Vertex0)))
        retPoly.addVertex(vList(CInt(Vertex1)))
        retPoly.addVertex(vList(CInt(Vertex2)))
        '-- You need to close it so you can process things like centroid or area.
        retPoly.closed = True
        Return retPoly
    End Function

    ''' <summary>
    ''' Return the actual vertex for index (0-2). Must supply List of all vertexes
    ''' </summary>
    ''' <param name="index">Value 0 - 2</param>
    ''' <param name="vList">Pass by reference your list of vertexes</param>
    ''' <returns></returns>
    Friend Function getVertex(ByVal index As Integer, ByRef vList As List(Of sDtmVertexL)) As sDtmVertexL
        Dim retVertex As sDtmVertexL
        Dim lMemVal As Integer
        If index >= 0 And index <= vList.Count - 1 Then
            Select Case index
                Case 0
                    lMemVal = CInt(Vertex0)
                Case 1
                    lMemVal = CInt(Vertex1)
                Case 2
                    lMemVal = CInt(Vertex2)
            End Select
            If lMemVal >= 0 And lMemVal <= vList.Count - 1 Then
                retVertex = vList(lMemVal)
            End If
        End If
        Return retVertex
    End Function


    ''' <summary>
    ''' Return the centroid of the triangle (average the 3 vertex 3d value)
    ''' </summary>
    ''' <returns></returns>
    Public Function getCentroid(ByRef terrainPoints As List(Of sDtmVertexL)) As sVertexType
        Return getTrianglePoly(terrainPoints).getCentroid()
    End Function

    ''' <summary>
    ''' Returns the area of the projected triangle on the flat plane
    ''' </summary>
    ''' <returns></returns>
    Friend Function getArea(ByRef vList As List(Of sDtmVertexL)) As Double
        Return getTrianglePoly(vList).getArea()
    End Function

End Class


'-- [class] DTM_LITE -----------------------------------------------------
'--
'-- Simple lightweight DTM class with an indexed vertex coordinate list
'-- and triangle lists. Different from the earlier versions which used the
'-- triangle having the actual coordinates
'--
'--------------------------------------------------------------------------
Public Class sDtmLite

    Public Property vertexList As New List(Of sDtmVertexL)
    Public Property triangleList As New List(Of sDtmTriangleL)
    ''' <summary>
    ''' Dictionary to quickly access a vertex by name. Must be ReGenerated (vertex.name <> "")
    ''' </summary>
    ''' <returns></returns>
    Friend Property VertexNameIndex As New Dictionary(Of String, Integer)
    Public Property initialized As Boolean = True

    '--------------------------------------------------------------
    '-- Process to make sure initialized. ONLY called at end of import
    ''' <summary>
    ''' Process to make sure initialized. ONLY called at end of import. (returns True on Error)
    ''' </summary>
    ''' <returns></returns>
    Friend Function initialize() As Boolean
        '-- translate id 
        Dim t_ht As New Dictionary(Of Integer, Integer)
        Dim errActive As Boolean = False
        For i As Integer = 0 To vertexList.Count - 1
            Dim vtx As sDtmVertexL = vertexList(i)
            t_ht.Add(vtx.id, i)
            '-- Also update to current index (the vertexList()
            vtx.id = i
        Next

        '-- cycle thru triangleList and update to correct index
        For Each tri As sDtmTriangleL In triangleList
            Dim iv0 As Integer = CInt(tri.Vertex0)
            Dim iv1 As Integer = CInt(tri.Vertex1)
            Dim iv2 As Integer = CInt(tri.Vertex2)
            '-- translage id 
            Try
                tri.Vertex0 = t_ht(iv0)
                tri.Vertex1 = t_ht(iv1)
                tri.Vertex2 = t_ht(iv2)
            Catch ex As Exception
                errActive = True
            End Try
        Next
        '-- Now recreate the VertexNameIndex (good for searching the ID by VertexName)
        generateVertexDictionary()

        If Not errActive Then
            initialized = True
        End If
        Return errActive
    End Function
    '--------------------------------------------------------------
    '-- Given a newly senerated VertexNameIndex we can update the vertex
    '-- with the new initialized value (after an import but before init() )  
    ''' <summary>
    ''' Given a newly senerated VertexNameIndex we can update the vertex with the new initialized value (after an import but before init())
    ''' </summary>
    ''' <returns></returns>
    Friend Function generateVertexDictionary() As Boolean
        VertexNameIndex.Clear()
        '-- Some files do not set the initial value. So we rebuild here.
        For i As Integer = 0 To vertexList.Count - 1
            Dim vtx As sDtmVertexL = vertexList(i)
            If vtx.name <> "" AndAlso Not VertexNameIndex.ContainsKey(vtx.name) Then
                VertexNameIndex.Add(vtx.name, i)
            End If
        Next
    End Function

    ''' <summary>
    ''' Retrieve vertex by index.
    ''' </summary>
    ''' <param name="index"></param>
    ''' <returns>returns Nothing on error.</returns>
    Public Function getVertexByIndex(index As Integer) As sDtmVertexL
        Dim useVertex As sDtmVertexL
        If index >= 0 And index <= vertexList.Count - 1 Then
            useVertex = vertexList(index)
        Else
            useVertex = Nothing
        End If
        Return useVertex
    End Function

    ''' <summary>
    ''' Retrieve vertex by names.
    ''' </summary>
    ''' <param name="vertexName"></param>
    ''' <returns>returns Nothing on error.</returns>
    Public Function getVertexByName(vertexName As String) As sDtmVertexL
        Dim useVertex As sDtmVertexL
        If VertexNameIndex.ContainsKey(vertexName) Then
            useVertex = getVertexByIndex(VertexNameIndex(vertexName))
        Else
            useVertex = Nothing
        End If
        Return useVertex
    End Function

    ''' <summary>
    '''  Retrieve triangle by index.
    ''' </summary>
    ''' <param name="index"></param>
    ''' <returns>returns Nothing on error.</returns>
    Public Function getTriangle(index As Integer)
        Dim useTriang
        If index >= 0 And index <= triangleList.Count - 1 Then
            useTriang = triangleList(index)
        Else
            useTriang = Nothing
        End If
        Return useTriang
    End Function

    '-- EXPORT FILE (run the (EXPORT as xml) to save SO you can see what is inside
    ''' <summary>
    ''' Save the model as XML
    ''' </summary>
    ''' <param name="filename">XML file</param>
    Friend Sub exportToXML(filename As String)
        Try
            Dim xmlWriter As System.Xml.Serialization.XmlSerializer = New System.Xml.Serialization.XmlSerializer(Me.GetType)
            Dim writer As New System.IO.StreamWriter(filename)
            xmlWriter.Serialize(writer, Me)
            writer.Close()
        Catch ex As Exception
            Beep()
        End Try
    End Sub

    Friend Function importFromXML(filename As String) As Boolean
        Try
            Dim xmlReader As System.Xml.Serialization.XmlSerializer = New System.Xml.Serialization.XmlSerializer(Me.GetType)
            Dim reader As New System.IO.StreamReader(filename)
            Dim clsData As sDtmLite = xmlReader.Deserialize(reader)
            reader.Close()
            vertexList = clsData.vertexList
            triangleList = clsData.triangleList
            generateVertexDictionary()
            Return False
        Catch ex As Exception
            Return True
        End Try
    End Function

    '-------------------------------------------------------------------------------
    '-- SUPPORTING CLASS TO DRAW Terrain
    '-------------------------------------------------------------------------------
    Private polyCache As List(Of displayPolygon)

    Public Function getPolygonCache() As List(Of displayPolygon)
        'returns the vertex and triangle information for use in the Terrain Model
        Return polyCache
    End Function



    Public Class displayPolygon
        ''' <summary>
        '''  ***  A List of float(3) points ***
        ''' </summary>
        Public vertex As List(Of Single())
        Public Height As Single

        '-- THESE NEED TO BE SINGLE TO COMPLY WITH DIRECTX/OPENGL
        '-- If you want to use double simply create 2 sets, one for each.
    End Class

End Class

End Namespace
