' Describes where roads cross: a center point, the crossing nodes it was averaged from, a type
' code in Oid, the indices of the roads in RoadProject.Roads that meet there and their direction
' angles. The parameterised constructor takes those lists by reference and derives Center;
' SaveToXML writes an "IntersectionPoint" element and ReadXML reads one back with the Read helpers
' for the center and each node. Move shifts and scale stretches the center and the nodes together
' so they stay consistent with each other.
Partial Friend Module RoadNetwork
    Public Class RoadIntersection
        Public Center As New NodeTools.Node(False)
        Public Points As New List(Of NodeTools.Node)
        Public Oid As Integer = 0
        ''' <summary>
        ''' Field1 to Field6 hold the same six codes RoadProject.GetintersectionType returns for the
        ''' type pairs 0-0, 0-1, 1-1, 0-2, 1-2 and 2-2.
        ''' </summary>
        Public Field1 As Integer = 0
        Public Field2 As Integer = 1

        Public Field3 As Integer = 2

        Public Field4 As Integer = BinaryResources.GetInt(2)

        Public Field5 As Integer = BinaryResources.GetInt(15)

        Public Field6 As Integer = BinaryResources.GetInt(16)

        Public RoadIndices As New List(Of Integer)
        Public Angles As New List(Of Double)

        Public Sub New()
        End Sub
        ''' <summary>
        ''' The lists are stored, not copied, so later changes by the caller show up here. Center is
        ''' the mean X and Y of nodePoints, with Z left as the new Center's: nodes (0,0) and (4,2)
        ''' give (2,1). An empty nodePoints leaves Center untouched rather than dividing by zero.
        ''' </summary>
        Public Sub New(ByRef roadIndexes As List(Of Integer), ByRef intersectionType As Integer, ByRef nodePoints As List(Of NodeTools.Node), ByRef angleList As List(Of Double))
            Me.Points = nodePoints
            Me.Oid = intersectionType
            Me.RoadIndices = roadIndexes
            Me.Angles = angleList
            If nodePoints.Count > 0 Then
                Dim tempstorage As New NodeTools.Node(False)
                For Each q1 As NodeTools.Node In nodePoints
                    tempstorage.X += q1.X
                    tempstorage.Y += q1.Y
                Next
                Me.Center.X = tempstorage.X / nodePoints.Count
                Me.Center.Y = tempstorage.Y / nodePoints.Count

            End If
        End Sub

        Public Sub SaveToXML(ByRef writer As Xml.XmlWriter)
            writer.WriteStartElement("IntersectionPoint")

            ' Oid is written under the name "RoadType", which ReadXML maps back into Oid.
            writer.WriteElementString("RoadType", Oid)


            writer.WriteStartElement("Center")
            writer.WriteElementString("X", Center.X)
            writer.WriteElementString("Y", Center.Y)
            writer.WriteElementString("Z", Center.Z)
            writer.WriteEndElement()

            For Each u As NodeTools.Node In Points
                writer.WriteStartElement("IntersectionNode")
                writer.WriteElementString("X", u.X)
                writer.WriteElementString("Y", u.Y)
                writer.WriteElementString("Z", u.Z)
                writer.WriteEndElement()

            Next

            XmlStore.WriteIntegerListToXML(writer, "RoadIndexes", RoadIndices, "")
            XmlStore.WriteDoubleListToXML(writer, "Valueangle", Angles, "")

            writer.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Adds the nodes, road indices and angles it finds to the existing lists, so it expects a
        ''' freshly constructed intersection; Center is overwritten field by field.
        ''' </summary>
        Public Sub ReadXML(ByRef nodeList As Xml.XmlNodeList)

            For Each n As Xml.XmlNode In nodeList
                Select Case n.LocalName
                    Case "Center"
                        ReadRoadscenter(n.ChildNodes)
                    Case "RoadType"
                        Oid = n.InnerText
                    Case "IntersectionNode"
                        Dim TempPoint As NodeTools.Node = ReadRoadsInterSectionPoint(n.ChildNodes)
                        Me.Points.Add(TempPoint)
                    Case "RoadIndexes"
                        XmlStore.ReadIntegerListFromXML(n, Me.RoadIndices)
                    Case "Valueangle"
                        XmlStore.ReadDoubleListFromXML(n, Me.Angles)

                End Select

            Next
        End Sub

        ''' <summary>
        ''' Accepts angle values under either child name, "ValueAngle" or "Value", converting the
        ''' text to Double implicitly.
        ''' </summary>
        Public Sub ReadroadsAngle(ByRef nodeList As Xml.XmlNodeList)

            For Each t As Xml.XmlNode In nodeList
                Select Case t.LocalName
                    Case "ValueAngle"
                        Me.Angles.Add(t.InnerText)
                    Case "Value"
                        Me.Angles.Add(t.InnerText)
                End Select
            Next
        End Sub
        Public Sub ReadRoadsIndicator(ByRef nodeList As Xml.XmlNodeList)

        End Sub
        Public Sub ReadRoadscenter(ByRef nodeList As Xml.XmlNodeList)
            For Each t As Xml.XmlNode In nodeList
                Select Case t.LocalName
                    Case "X"
                        Me.Center.X = t.InnerText
                    Case "Y"
                        Me.Center.Y = t.InnerText
                    Case "Z"
                        Me.Center.Z = t.InnerText
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Returns Object since no return type is declared; coordinates absent from the XML keep
        ''' the new Node's values.
        ''' </summary>
        Public Function ReadRoadsInterSectionPoint(ByRef nodeList As Xml.XmlNodeList)

            Dim temp As New NodeTools.Node(False)
            For Each t As Xml.XmlNode In nodeList
                Select Case t.LocalName
                    Case "X"
                        temp.X = t.InnerText
                    Case "Y"
                        temp.Y = t.InnerText
                    Case "Z"
                        temp.Z = t.InnerText
                End Select
            Next
            Return temp
        End Function
        Public Sub Move(ByRef dx As Double, ByRef dy As Double, ByRef dz As Double)
            GeometryHelpers.MoveNode(Center, dx, dy)
            GeometryHelpers.MoveNodeZ(Center, dz)
            For Each togf In Points
                GeometryHelpers.MoveNode(togf, dx, dy)
                GeometryHelpers.MoveNodeZ(togf, dz)
            Next
        End Sub
        ''' <summary>
        ''' Center and each node are rebuilt with X and Y times units1 and Z kept, so node objects
        ''' shared with other lists are not changed.
        ''' </summary>
        Public Sub scale(ByRef units1 As Double)
            Me.Center = New NodeTools.Node(False) With {.X = Me.Center.X * units1, .Y = Me.Center.Y * units1, .Z = Me.Center.Z}

            If Me.Points.Count > 0 Then
                For i = 0 To Me.Points.Count - 1
                    Me.Points(i) = New NodeTools.Node(False) With {.X = Me.Points(i).X * units1, .Y = Me.Points(i).Y * units1, .Z = Me.Points(i).Z}
                Next
            End If

        End Sub

    End Class
End Module
