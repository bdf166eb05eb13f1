' Holds one road as a polyline of nodes together with its drawing flag, type, base elevation and
' width, and moves it to and from XML. SaveToXML writes a "Road" element whose children ReadXML
' reads back, with writeXMLTempPoint and ReadXMLTempPoint handling each "Point" child.
' ImportFromDXF turns geographic vertices into local coordinates through GenerateProjectVertices
' and then sets width and name from RoadType, so RoadType must already hold its final value when
' it is called. Move and scale change the points afterwards; scale replaces each node rather than
' editing it.
Partial Friend Module RoadNetwork
    Public Class RoadSegment
        Public Name As String
        Public GoogleID As String
        Public Draw As Boolean = True
        Public RoadType As Integer = 0
        Public BaseEL As Double
        Public Points As New List(Of NodeTools.Node)
        Public Width As Double
        ''' <summary>
        ''' RoadTypeAlt, RoadTypeCode and RoadTypeDefault are the values
        ''' RoadProject.ImportRoadsFromDxf assigns to RoadType for the layers SecondaryRoads,
        ''' PrimaryRoads and PedestrainRoads respectively.
        ''' </summary>
        Public RoadTypeAlt As Integer = 0
        Public RoadTypeCode As Integer = 1
        Public RoadTypeDefault As Integer = 2
        ''' <summary>
        ''' Numbers reach WriteElementString through VB's implicit conversion to String, which
        ''' follows the current culture, and ReadXML converts the text back the same way, so both
        ''' sides depend on the current culture's number format.
        ''' </summary>
        Public Sub SaveToXML(ByRef writer As Xml.XmlWriter)
            writer.WriteStartElement("Road")
            writer.WriteElementString("Name", Name)
            writer.WriteElementString("GoogleID", GoogleID)
            writer.WriteElementString("Base_EL", BaseEL)
            If Draw = True Then
                writer.WriteElementString("Draw", "true")
            Else
                writer.WriteElementString("Draw", "flase")
            End If
            writer.WriteElementString("RoadType", RoadType)
            writer.WriteElementString("Width", Width)
            For Each nl In Points
                writeXMLTempPoint(writer, nl)
            Next
            writer.WriteEndElement()
        End Sub
        Public Sub writeXMLTempPoint(ByRef writer As Xml.XmlWriter, ByRef p As NodeTools.Node)
            writer.WriteStartElement("Point")
            writer.WriteElementString("X", p.X)
            writer.WriteElementString("Y", p.Y)
            writer.WriteElementString("Z", p.Z)
            writer.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Fills this segment from the children of a "Road" element; names it does not know are
        ''' skipped. Points are appended without clearing the list, so reading into a segment that
        ''' already has points keeps the old ones in front. RoadType is taken from a "Diaf" child.
        ''' </summary>
        Public Sub ReadXML(ByRef xmlnodlist As Xml.XmlNodeList)
            For Each n As Xml.XmlNode In xmlnodlist
                Select Case n.LocalName
                    Case "Name"
                        Name = n.InnerText
                    Case "GoogleID"
                        GoogleID = n.InnerText
                    Case "Base_EL"
                        BaseEL = n.InnerText
                    Case "Diaf"
                        RoadType = n.InnerText
                    Case "Draw"
                        ' Any text other than "true", in any letter case, leaves Draw False.
                        If n.InnerText.ToLower = "true" Then
                            Draw = True
                        Else
                            Draw = False
                        End If
                    Case "Width"
                        Width = n.InnerText
                    Case "Point"
                        Dim tempPoint As NodeTools.Node
                        tempPoint = ReadXMLTempPoint(n.ChildNodes)

                        Points.Add(tempPoint)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Declared without a return type, so it returns Object; a coordinate missing from the
        ''' element keeps the value the new Node(False) starts with.
        ''' </summary>
        Public Function ReadXMLTempPoint(ByRef Xmllst As Xml.XmlNodeList)
            Dim tempPoint As New NodeTools.Node(False)

            For Each n As Xml.XmlNode In Xmllst
                Select Case n.LocalName
                    Case "X"
                        tempPoint.X = n.InnerText
                    Case "Y"
                        tempPoint.Y = n.InnerText
                    Case "Z"
                        tempPoint.Z = n.InnerText
                End Select
            Next
            Return tempPoint
        End Function
        ''' <summary>
        ''' Only Poitnlist5 is used: its vertices are projected against the reference latitude and
        ''' longitude of CountryLookup.Project3D.MapRef and against Project3D.GeneralInfo, not
        ''' against projectInfo, and the result replaces Points.
        ''' </summary>
        Public Sub ImportFromDXF(ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef Master As CountryLookup.ProjectModel, ByRef Poitnlist5 As List(Of NodeTools.Node), ByRef poinlist13 As List(Of NodeTools.Node))

            Dim templistfunction As List(Of NodeTools.Node) = Poitnlist5
            Me.Points = GenerateProjectVertices(templistfunction, CountryLookup.Project3D.MapRef.RefLatitude, CountryLookup.Project3D.MapRef.RefLongitude, CountryLookup.Project3D.GeneralInfo)

            ' Width and Name depend on RoadType as it is at this moment; a RoadType of 0, 1 or 2
            ' picks one of the names below, any other value keeps the current Name.
            SetDefaultLoads(projectInfo, RoadType)
            Select Case RoadType
                Case 0
                    Name = "Primary_Road"
                Case 1
                    Name = "Secondary_Road"
                Case 2
                    Name = "Pedestrain_Road"
            End Select

            If templistfunction Is Nothing Then
                MsgBox("")
            End If

        End Sub
        ''' <summary>
        ''' Converts geographic vertices to local lengths around (Lat, Lon): X is the longitude
        ''' offset from Lon turned into a length at the vertex's own latitude, Y is the length of
        ''' the vertex latitude minus that of Lat, and Z is copied. A vertex lying exactly on
        ''' latitude Lat therefore gets Y = 0. VertexList must carry longitude in X and latitude in
        ''' Y.
        ''' </summary>
        Public Shared Function GenerateProjectVertices(ByRef VertexList As List(Of NodeTools.Node), ByRef Lat As Double, ByRef Lon As Double, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2) As List(Of NodeTools.Node)

            Dim templist As New List(Of NodeTools.Node)
            Dim BaseMultidy1 As Double
            MapDataHelpers.MapData.LongitudeToLength(Lon, projectInfo, Lat)
            BaseMultidy1 = MapDataHelpers.MapData.LatitudeToLength(Lat, projectInfo)
            For Each vertices1 As NodeTools.Node In VertexList
                Dim Ts2 As New NodeTools.Node(False)
                Ts2.X = MapDataHelpers.MapData.LongitudeToLength(vertices1.X - Lon, projectInfo, vertices1.Y)
                Ts2.Y = MapDataHelpers.MapData.LatitudeToLength(vertices1.Y, projectInfo) - BaseMultidy1

                Ts2.Z = vertices1.Z
                templist.Add(Ts2)
            Next
            Return templist
        End Function
        ''' <summary>
        ''' Width is a base value times (1 + idx4): GetDouble(2847) when UnitSystem is above 1,
        ''' otherwise GetInt(23). For idx4 = 2 the width is three times the base.
        ''' </summary>
        Public Sub SetDefaultLoads(ByRef Info As ProjectInfoHelper.ProjectInfo2, ByRef idx4 As Integer)
            If Info.UnitSystem > 1 Then
                Width = BinaryResources.GetDouble(2847) + BinaryResources.GetDouble(2847) * idx4
            Else
                Width = BinaryResources.GetInt(23) + BinaryResources.GetInt(23) * idx4
            End If
        End Sub

        ''' <summary>
        ''' Moves each node in place through GeometryHelpers, X and Y by dx and dy and Z by dz; any
        ''' other list holding the same node objects sees the move too.
        ''' </summary>
        Public Sub Move(ByRef dx As Double, ByRef dy As Double, ByRef dz As Double)
            If Me.Points.Count <> 0 Then
                For i = 0 To Me.Points.Count - 1
                    GeometryHelpers.MoveNode(Me.Points(i), dx, dy)
                    GeometryHelpers.MoveNodeZ(Me.Points(i), dz)
                Next
            End If

        End Sub

        ''' <summary>
        ''' Multiplies X and Y by units1 and keeps Z; each node is replaced by a new one, so lists
        ''' still holding the old node objects keep the unscaled values.
        ''' </summary>
        Public Sub scale(ByRef units1 As Double)
            If Me.Points.Count <> 0 Then
                For i = 0 To Me.Points.Count - 1
                    Me.Points(i) = New NodeTools.Node(False) With {.X = Me.Points(i).X * units1, .Y = Me.Points(i).Y * units1, .Z = Me.Points(i).Z}
                Next
            End If

        End Sub

    End Class
End Module
