Partial Friend Module BuildingDamageAnalysis
    Partial Public Class Building
        Public Const BuildingTypeFirst As Integer = 0

        ''' <summary>
        ''' Reads the building from XML child nodes, matched by element name. Names with no Case are
        ''' ignored, and tag names need not match field names: qLL fills LiveLoad and qDL fills
        ''' DeadLoad. Values are assigned straight from InnerText through Visual Basic implicit
        ''' conversion to each field's type, so text that cannot convert throws out of this method
        ''' and the remaining elements go unread. After the loop it derives TopEL when needed,
        ''' applies surcharges and makes sure Ground has status sets.
        ''' </summary>
        Public Sub ReadFromXML(ByRef ww As System.Xml.XmlNodeList, ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            For Each w As System.Xml.XmlNode In ww
                Select Case w.LocalName
                    Case Is = "Name"
                        Name = w.InnerText
                    Case Is = "GoogleID"
                        GoogleID = w.InnerText
                    Case Is = "BaseEL"
                        BaseEL = w.InnerText
                    Case Is = "Tslab"
                        Tslab = w.InnerText
                    Case Is = "qLL"
                        LiveLoad = w.InnerText
                    Case Is = "qDL"
                        DeadLoad = w.InnerText
                    Case Is = "Hfloor"
                        Hfloor = w.InnerText
                    Case Is = "gWall"
                        gWall = w.InnerText
                    Case Is = "tWall"
                        tWall = w.InnerText
                    Case Is = "qMax"
                        qMax = w.InnerText
                    Case Is = "TopEL"
                        TopEL = w.InnerText
                    Case Is = "AveLocation"
                        Call XmlStore.ReadNodeFromXML(w, AveLocation)
                    Case Is = "Radius"
                        Radius = w.InnerText
                    Case Is = "Deactivate"
                        Deactivate = w.InnerText
                    Case Is = "KeepExternalWalls"
                        KeepExternalWalls = w.InnerText
                    Case Is = "InputMesh"
                        ' The mesh text replaces ElevationPoints, Nodes and Triangles wholesale,
                        ' and the TopEL fallback and the surcharge call after the loop work on
                        ' what it leaves.
                        Call ImportSerializedMeshFromString(w.InnerText)
                    Case Is = "Walls"
                        Call Wall2.ReadListXML(w.ChildNodes, Walls)
                    Case Is = "UseUserSpecifiedFootingPressure"
                        UseUserSpecifiedFootingPressure = w.InnerText
                    Case Is = "UseUserSpecifiedSlabPressure"
                        UseUserSpecifiedSlabPressure = w.InnerText
                    Case Is = "BasementH"
                        BasementH = w.InnerText
                    Case Is = "qFOOT"
                        qFOOT = w.InnerText
                    Case Is = "qSLAB"
                        qSLAB = w.InnerText
                    Case Is = "BuildingType"
                        BuildingType = w.InnerText
                    Case Is = "DamageAnalysisMode"
                        DamageAnalysisMode = w.InnerText
                    Case Is = "DSindex"
                        DSindex = w.InnerText
                    Case Is = "eCrit"
                        eCrit = w.InnerText
                    Case Is = "ExtWallCritMatIndex"
                        ExtWallCritMatIndex = w.InnerText
                    Case Is = "ScoreClassification"
                        CategoryScore.ReadXML(w.ChildNodes)
                    Case Is = "Basic_Displacement_Limits"
                        BasicDisplacementLimits.ReadXML(w.ChildNodes)
                    Case Is = "StrainBasedAction"
                        StrainActionLimits.ReadXML(w.ChildNodes)
                    Case Is = "WallDamage"
                        WallDamageSummary.ReadXML(w.ChildNodes)
                    Case Is = "DamageStageCosts"
                        Call BuildingDamageCosts.CostAtStrain.ReadXMLlist(w.ChildNodes, DamageStageCosts)
                End Select
            Next
            ' When the base and top elevations read from XML are equal, TopEL is replaced by the
            ' highest Z among ElevationPoints. Example: Z values of 3, 12 and 7 give 12. The loop
            ' visits every point, so starting from Item(1) does not skip any. With one point or
            ' none, the Count > 1 guard leaves TopEL unchanged.
            If BaseEL = TopEL Then
                ' Any exception here is swallowed, leaving TopEL at whatever value it had reached.
                Try
                    If ElevationPoints.Count > 1 Then
                        TopEL = ElevationPoints.Item(1).Z
                        For Each w In ElevationPoints
                            TopEL = Math.Max(TopEL, w.Z)
                        Next
                    End If
                Catch ex As Exception

                End Try
            End If
            ' Runs only after every element has been read, so it sees the fully loaded mesh and
            ' field values.
            Call SetUniformSurchargesForNonWallTriangles(MyI)
            Try
                ' Ground receives its default status sets only when none were loaded, and failures
                ' are swallowed so the read still completes.
                If Ground.Sets.Count = 0 Then Call Ground.SetDefaultStatusSets()
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Packs Nodes as the geo-coordinate vertices and ElevationPoints as the project vertices,
        ''' the same split ImportSerializedMeshFromString reverses. With no As clause, the XML
        ''' string is returned typed as Object.
        ''' </summary>
        Public Function ReturnMeshSerializedForSave()
            Dim bd = CreateBuildingMesh(Nodes, ElevationPoints, Triangles)
            Return ExportToXmlString(bd, False)
        End Function

        ''' <summary>
        ''' Reverses ReturnMeshSerializedForSave: vertexList goes back to ElevationPoints and
        ''' vertexGeoCoordList to Nodes. All three lists are replaced, not merged.
        ''' </summary>
        Public Sub ImportSerializedMeshFromString(ByVal meshXml As String)
            Dim sIN = ImportFromXml(meshXml)
            ElevationPoints = GetProjectNodeListFromBuildingMesh(sIN)
            Nodes = GetLatLongNodeListFromBuildingMesh(sIN)
            Triangles = GetTriangleListFromBuildingMesh(sIN)
        End Sub

        Public Function ExportToXmlString(ByRef mesh As ObbeNiaMark2.Dtm.sMeshBuilding, suppressConstructor As Boolean) As String
            Return DeepExLink.Utilities.XML.ExportToXMLstring(mesh, suppressConstructor)
        End Function

        Public Function ImportFromXml(ByVal meshXml As String) As ObbeNiaMark2.Dtm.sMeshBuilding
            Return DeepExLink.Utilities.XML.ImportFromXMLString(Of ObbeNiaMark2.Dtm.sMeshBuilding)(meshXml)
        End Function

        ''' <summary>
        ''' Copies the data field by field into the serialisable mesh. Triangle values go into
        ''' differently named slots: Width, Height and Depth into H1 to H3, the stresses into Q1 to
        ''' Q3, Weight, Cohesion and Friction into Color1 to Color3, and Centroid into Normal.
        ''' GetTriangleListFromBuildingMesh reads the same slots back, so a field added on one side
        ''' must also be added on the other.
        ''' </summary>
        Public Function CreateBuildingMesh(ByRef latLongNodes As List(Of NodeTools.Node), ByRef projectNodes As List(Of NodeTools.Node), ByRef triangleList As List(Of Triangle)) As ObbeNiaMark2.Dtm.sMeshBuilding
            Dim d As New ObbeNiaMark2.Dtm.sMeshBuilding
            Dim i As Integer
            For Each w In latLongNodes
                Dim v As New ObbeNiaMark2.Dtm.sDtmVertexL
                v.x = w.X
                v.y = w.Y
                v.z = w.Z
                v.Name = w.Name
                v.id = w.Index
                d.vertexGeoCoordList.Add(v)
            Next
            For Each w In projectNodes
                Dim v As New ObbeNiaMark2.Dtm.sDtmVertexL
                v.x = w.X
                v.y = w.Y
                v.z = w.Z
                v.Name = w.Name
                v.id = w.Index
                d.vertexList.Add(v)
            Next
            For Each e In triangleList
                ' The centroid is stored in the Normal slot, and GetTriangleListFromBuildingMesh
                ' restores it as Centroid.
                Dim dir = New ObbeNiaMark2.sVector3(e.Centroid.X, e.Centroid.Y, e.Centroid.Z)
                Dim t As New ObbeNiaMark2.Dtm.sBuildingMeshTriangleL
                t.v0 = e.N1
                t.v1 = e.N2
                t.v2 = e.N3
                t.H1 = e.Width
                t.H2 = e.Height
                t.H3 = e.Depth
                t.Q1 = e.Stress1
                t.Q2 = e.Stress2
                t.Q3 = e.Stress3
                t.Color1 = e.Weight
                t.Color2 = e.Cohesion
                t.Color3 = e.Friction
                t.id = i
                t.Type = e.TYPE
                t.Normal = dir
                d.triangleList.Add(t)
            Next
            Return d
        End Function

        ''' <summary>
        ''' Rebuilds nodes from the geo-coordinate vertex list, copying coordinates, name and id one
        ''' for one and keeping their order.
        ''' </summary>
        Public Function GetLatLongNodeListFromBuildingMesh(ByRef mesh As ObbeNiaMark2.Dtm.sMeshBuilding) As List(Of NodeTools.Node)
            Dim latNODE As Boolean = True
            Dim d As New List(Of NodeTools.Node)
            For Each w In mesh.vertexGeoCoordList
                Dim newNode As New NodeTools.Node(latNODE)
                newNode.X = w.x
                newNode.Y = w.y
                newNode.Z = w.z
                newNode.Name = w.Name
                newNode.Index = w.id
                d.Add(newNode)
            Next
            Return d
        End Function

        ''' <summary>
        ''' Same copy as GetLatLongNodeListFromBuildingMesh, but taken from vertexList, which
        ''' CreateBuildingMesh fills from the project nodes.
        ''' </summary>
        Public Function GetProjectNodeListFromBuildingMesh(ByRef mesh As ObbeNiaMark2.Dtm.sMeshBuilding) As List(Of NodeTools.Node)
            Dim latNODE As Boolean = True
            Dim d As New List(Of NodeTools.Node)
            For Each w In mesh.vertexList
                Dim newNode As New NodeTools.Node(latNODE)
                newNode.X = w.x
                newNode.Y = w.y
                newNode.Z = w.z
                newNode.Name = w.Name
                newNode.Index = w.id
                d.Add(newNode)
            Next
            Return d
        End Function

        Public Function GetTriangleListFromBuildingMesh(ByRef mesh As ObbeNiaMark2.Dtm.sMeshBuilding) As List(Of Triangle)
            Dim d As New List(Of Triangle)
            For Each w In mesh.triangleList
                ' The stored Normal vector is turned back into a Node so it can serve as the
                ' triangle's centroid.
                Dim dir = New NodeTools.Node(True) With {.X = w.Normal.x, .Y = w.Normal.y, .Z = w.Normal.z}
                Dim e As New Triangle With {
                    .N1 = w.v0,
                    .N2 = w.v1,
                    .N3 = w.v2,
                    .Width = w.H1,
                    .Height = w.H2,
                    .Depth = w.H3,
                    .Stress1 = w.Q1,
                    .Stress2 = w.Q2,
                    .Stress3 = w.Q3,
                    .Weight = w.Color1,
                    .Cohesion = w.Color2,
                    .Friction = w.Color3,
                    .TYPE = w.Type,
                    .Centroid = dir
                    }
                d.Add(e)
            Next
            Return d
        End Function

        ''' <summary>
        ''' Draws this building's triangles on the map by handing a translucent yellow brush and
        ''' wRedide to DrawTriangleLatitude. When the caller omits wRedide, -1 is passed on.
        ''' </summary>
        Public Sub DrawOnGMAP(ByRef GMAP1 As GMap.NET.WindowsForms.GMapControl,
                            ByRef MainPen As System.Drawing.Pen,
                            ByRef formgraphics1 As System.Drawing.Graphics, ByRef SA As GraphDrawing2.GraphSettings, ByRef Xc As Integer, ByRef Yc As Integer, Optional ByVal wRedide As Integer = -1)
            Dim b As New System.Drawing.SolidBrush(Color.Orange)
            Dim b2 As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(UnitConversions.GetTransparentColor(0.2, Color.Yellow))
            ' Drawing.Path is replaced by a new empty GraphicsPath on every call, discarding any
            ' earlier path before DrawTriangleLatitude runs.
            Drawing.Path = New System.Drawing.Drawing2D.GraphicsPath()
            Call DrawTriangleLatitude(GMAP1, MainPen, formgraphics1, b2, wRedide)
        End Sub
    End Class
End Module
