' StageTopo2 stores a set of topographic points tied to one stage (MyStage) together with a
' SourceIndex. It provides cloning, XML write and read, filling from nodes, and nearest-point and
' box queries over its points. The shared lookups choose, for a requested stage, either the exact
' item or the latest earlier item. WriteXMLlist and ReadXMLlist wrap single items in a parent
' element carrying a ListType attribute.
Imports System.Xml

Partial Module SurfaceModel

    Public Class StageTopo2
        Public MyStage As Integer
        ''' <summary>
        ''' Written to XML as STATUS; ReturnStageTopoForStage only falls back to earlier items whose
        ''' value is 0.
        ''' </summary>
        Public SourceIndex As Integer = 0
        Public Const KindNone = 0
        Public Const KindPerimeter = 1
        Public TopoPoints As ObbeNiaMark2.TopoPointCollection

        Public Sub New()
        End Sub

        ''' <summary>
        ''' A Nothing TopoPoints stays Nothing in the clone.
        ''' </summary>
        Public Function Clone() As StageTopo2
            Dim NS As New StageTopo2
            NS.MyStage = MyStage
            NS.SourceIndex = SourceIndex
            If TopoPoints IsNot Nothing Then
                NS.TopoPoints = DeepExLink.Utilities.XML.CloneThroughSerialization(TopoPoints)
            End If
            Return NS
        End Function

        ''' <summary>
        ''' Returns the index of the item with the largest MyStage not above N, e.g. stages {0, 3,
        ''' 5} with N = 4 give index 1; -1 for Nothing, an empty list or no such item. On equal
        ''' MyStage the first item is kept, negative stages never qualify, and SourceIndex is not
        ''' checked.
        ''' </summary>
        Public Shared Function ReturnEffectiveItemIndex(ByRef N As Integer, ByRef STL As List(Of StageTopo2)) As Integer
            If STL Is Nothing Then Return -1
            If STL.Count = 0 Then Return -1
            Dim maxx As Integer = -1
            Dim maxx0 As Integer = -1
            For i = 0 To STL.Count - 1
                If (STL(i).MyStage > N) = False And STL(i).MyStage > maxx Then
                    maxx = STL(i).MyStage
                    maxx0 = i
                End If
            Next
            Return maxx0
        End Function

        ''' <summary>
        ''' Writes one item as an element named GENNAME with an ID attribute; MyStage and
        ''' SourceIndex become text elements, and points go in STP only when present.
        ''' </summary>
        Public Sub WriteToXML(ByRef WN As XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "TOPOSTAGECOLLECTION")

            WN.WriteStartElement(GENNAME)
            WN.WriteAttributeString("ID", ID)

            WN.WriteElementString("MyStage", MyStage)
            WN.WriteElementString("STATUS", SourceIndex)
            If TopoPoints IsNot Nothing Then
                WN.WriteElementString("STP", HelixPile.DxLinkTopoPointWrapper.ExportToXmlString(TopoPoints, True))
            End If


            WN.WriteEndElement()

        End Sub
        ''' <summary>
        ''' Reads child elements by local name, converting text implicitly; unknown elements are
        ''' ignored and missing ones keep their current values.
        ''' </summary>
        Public Sub ReadXML(ByRef nodelist As XmlNodeList)
            Dim VAL As String
            For Each node As XmlNode In nodelist
                VAL = node.LocalName
                Select Case VAL

                    Case "MyStage"
                        MyStage = node.InnerText
                    Case "STATUS"
                        SourceIndex = node.InnerText
                    Case "STP"
                        TopoPoints = HelixPile.DxLinkTopoPointWrapper.ImportFromXml(node.InnerText)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Items are written with their list position as ID and with the default element name of
        ''' WriteToXML.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef WR As XmlWriter, ByRef GENNAME As String, ByRef List As List(Of StageTopo2))

            WR.WriteStartElement(GENNAME)
            WR.WriteAttributeString("ListType", "SURFACE3D_STAGETOPO")

            Dim i As Integer = -1
            For Each l In List
                i = i + 1
                l.WriteToXML(WR, i)
            Next

            WR.WriteEndElement()

        End Sub
        ''' <summary>
        ''' Clears List first, then adds one item for each child element named SURFACE3D_STAGETOPO;
        ''' other children are skipped.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef nodelist As XmlNodeList, ByRef List As List(Of StageTopo2))

            List.Clear()
            For Each node As XmlNode In nodelist

                Select Case node.LocalName
                    Case "SURFACE3D_STAGETOPO"
                        Dim S3d As New StageTopo2
                        S3d.ReadXML(node.ChildNodes)
                        List.Add(S3d)
                End Select
            Next

        End Sub

        ''' <summary>
        ''' NEW0 True replaces the collection; otherwise points are appended, creating the
        ''' collection if missing. Each node gives one point with its own X, Y and Z.
        ''' </summary>
        Public Sub AddNodesToTopoPoints(ByRef NODELIST As List(Of NodeTools.Node), ByVal NEW0 As Boolean)

            If NEW0 Then
                TopoPoints = New ObbeNiaMark2.TopoPointCollection
                TopoPoints.Points.Clear()
            End If
            If TopoPoints Is Nothing Then TopoPoints = New ObbeNiaMark2.TopoPointCollection

            For Each nd In NODELIST

                TopoPoints.Points.Add(New ObbeNiaMark2.Entities.sTopoPoint With {.X = nd.X, .Y = nd.Y, .z = nd.Z})
            Next


        End Sub
        ''' <summary>
        ''' Same as the other overload, but every point gets the elevation Z instead of the node's
        ''' Z.
        ''' </summary>
        Public Sub AddNodesToTopoPoints(ByRef NODELIST As List(Of NodeTools.Node), ByVal NEW0 As Boolean, ByVal Z As Double)

            If NEW0 Then
                TopoPoints = New ObbeNiaMark2.TopoPointCollection
                TopoPoints.Points.Clear()
            End If
            If TopoPoints Is Nothing Then TopoPoints = New ObbeNiaMark2.TopoPointCollection

            For Each nd In NODELIST

                TopoPoints.Points.Add(New ObbeNiaMark2.Entities.sTopoPoint With {.X = nd.X, .Y = nd.Y, .z = Z})
            Next


        End Sub

        ''' <summary>
        ''' An item whose MyStage equals N wins; otherwise the item with the highest MyStage below N
        ''' and SourceIndex 0 is returned, or Nothing. Example: items at stage 1 (SourceIndex 0) and
        ''' stage 2 (SourceIndex 1) with N = 4 return the stage 1 item.
        ''' </summary>
        Public Shared Function ReturnStageTopoForStage(ByRef N As Integer, ByRef STL As List(Of StageTopo2)) As StageTopo2
            If STL Is Nothing Then Return Nothing
            If STL.Count = 0 Then Return Nothing
            For Each STA In STL
                If STA.MyStage = N Then
                    Return STA
                End If
            Next
            'find the closest stagetopo before stage
            Dim lis As New List(Of Integer)
            Dim maxx As Integer = -1
            Dim maxx0 As Integer = -1
            For i = 0 To STL.Count - 1
                If (STL(i).MyStage < N) And (STL(i).SourceIndex = 0) Then
                    lis.Add(i)
                    If STL(i).MyStage > maxx Then
                        maxx = STL(i).MyStage
                        maxx0 = i
                    End If
                End If
            Next

            If maxx < 0 Then
                Return Nothing
            Else
                Return STL(maxx0)

            End If

        End Function


        ''' <summary>
        ''' An empty collection reaches the end of the function and returns the default False.
        ''' </summary>
        Public Function HasPoints() As Boolean
            If Me.TopoPoints Is Nothing Then Return False
            If Me.TopoPoints.Points Is Nothing Then Return False
            If Me.TopoPoints.Points.Count > 0 Then Return True
        End Function
        ''' <summary>
        ''' Same inclusive box filter as Surface3D.TopoPointsWithinBoxPerimeter, applied to this
        ''' stage's points.
        ''' </summary>
        Public Function TopoPointsWithinBoxPerimeter(ByRef XminO As Double, ByRef YminO As Double, ByRef XmaxO As Double, ByRef YmaxO As Double) As List(Of SlabReinforcement.SlabPoint)
            If TopoPoints Is Nothing Then Return Nothing
            If TopoPoints.Points.Count = 0 Then Return Nothing
            Dim LP1 As New List(Of SlabReinforcement.SlabPoint)
            For Each p In TopoPoints.Points
                If (p.X >= XminO = True) And (p.X <= XmaxO = True) Then
                    If (p.Y <= YmaxO = True) And (p.Y >= YminO = True) Then
                        LP1.Add(New SlabReinforcement.SlabPoint With {.X = p.X, .Y = p.Y, .Z = p.z})
                    End If
                End If
            Next
            Return LP1
        End Function
        Public Function GetClosestPoint(ByRef XO As Double, ByRef YO As Double, Optional ByRef RangeL As Double = -1) As SlabReinforcement.SlabPoint

            RangeL = -1

            If TopoPoints Is Nothing Then Return Nothing
            If TopoPoints.Points.Count = 0 Then Return Nothing
            Dim Ds As Double = Double.MaxValue
            Dim Dist As Double = 0
            Dim PS1 As SlabReinforcement.SlabPoint
            For Each p In TopoPoints.Points
                Dist = Math.Sqrt((p.X - XO) ^ 2 + (p.Y - YO) ^ 2)
                If Dist < Ds Then
                    PS1 = New SlabReinforcement.SlabPoint With {.X = p.X, .Y = p.Y, .Z = p.z}

                    Ds = Dist
                End If

            Next

            Return PS1

        End Function
        ''' <summary>
        ''' Gives the elevation of the nearest topo point, not an interpolated value; TopoPoints
        ''' must hold at least one point, since GetClosestPoint otherwise returns Nothing.
        ''' </summary>
        Public Function GetElevationAtPoint(ByRef XO As Double, ByRef YO As Double) As Double
            Return Me.GetClosestPoint(XO, YO).Z

        End Function

    End Class


End Module
