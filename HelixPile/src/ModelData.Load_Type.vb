''' <summary>
''' Holds model items and their node lists, with deep copies and XML persistence.
''' ModelItem.WriteToXML writes an "a" element and nests its nodes through ModelNode.WriteListToXML.
''' ModelItem.ReadXML reads the same element names back and passes "ActingLoads" to
''' ModelNode.ReadXMLlist, so a round trip needs the names on both sides to stay in step. Clone
''' builds new node objects through CloneList. GetDescription builds a label from TYPE and Title.
''' ForceCalculator.Calculate branches on the TYPE values 0, 1 and 2.
''' </summary>
Module ModelData
    Public Class ModelItem
        Public TYPE As Integer
        Public Const KindSupport As Integer = 0
        Public Const KindWaler As Integer = 1
        Public Const KindBeam As Integer = 2
        Public Const KindPile As Integer = 3
        Public Const KindAnchor As Integer = 4

        Public Const ExtendedKindFirst As Integer = 1000
        Public Const ExtendedKindSecond As Integer = 1001
        Public Const ExtendedKindThird As Integer = 1002
        Public Const ExtendedKindFourth As Integer = 1003
        Public Const ExtendedKindFifth As Integer = 1004
        Public Const ExtendedKindSixth As Integer = 1005

        Public Tag, Title, Name As String
        Public Nodes As New List(Of ModelData.ModelNode)
        Public Order As Integer

        Public Const SubKindZero As Integer = 0
        Public Const SubKindOne As Integer = 1
        Public Const SubKindTwo As Integer = 2

        ''' <summary>
        ''' Strings are shared, which is harmless because they are immutable; Nodes are rebuilt one
        ''' by one, and a null Nodes list stays Nothing.
        ''' </summary>
        Public Function Clone() As ModelData.ModelItem
            Return New ModelData.ModelItem With {.TYPE = TYPE, .Name = Name, .Title = Title, .Tag = Tag, .Order = Order, .Nodes = ModelData.ModelNode.CloneList(Nodes)}
        End Function


        ''' <summary>
        ''' Order is stored under "LoadID", Tag under "B", Name under "C" and Title under "A";
        ''' ReadXML must use the same names.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement("a")

            'Write the Element
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("Type", TYPE)
            w.WriteElementString("B", Tag)
            w.WriteElementString("C", Name)
            w.WriteElementString("LoadID", Order)
            w.WriteElementString("A", Title)

            ' The fourth argument becomes the list's Num attribute, not an element name; each node
            ' is written as a "Load_Levels" element.
            ModelData.ModelNode.WriteListToXML(w, Nodes, "ActingLoads", "Load")
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Elements with unknown names are ignored and missing ones leave fields unchanged;
        ''' non-numeric text for Type or LoadID fails the conversion to Integer.
        ''' </summary>
        Public Sub ReadXML(ByRef xmlNodes As System.Xml.XmlNodeList)

            For Each ChildNode As System.Xml.XmlNode In xmlNodes

                Select Case ChildNode.LocalName
                    Case "Type" : TYPE = ChildNode.InnerText
                    Case "B" : Tag = ChildNode.InnerText
                    Case "A" : Title = ChildNode.InnerText
                    Case "C" : Name = ChildNode.InnerText
                    Case "LoadID" : Order = ChildNode.InnerText
                    Case "ActingLoads" : ModelData.ModelNode.ReadXMLlist(ChildNode.ChildNodes, Nodes)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' The Count attribute gets the string passed in and is not computed from items; child IDs
        ''' run 0, 1, 2 in list order, and a null list writes an empty element.
        ''' </summary>
        Public Shared Sub WriteListToXML(ByRef writer As System.Xml.XmlWriter, ByRef items As List(Of ModelData.ModelItem), ByRef listName As String, ByRef attributeValue As String)
            writer.WriteStartElement(listName)
            writer.WriteAttributeString("Count", attributeValue)
            Dim int_MyId As Integer = -1
            If items Is Nothing = False Then
                For Each MyTag In items
                    int_MyId += 1
                    MyTag.WriteToXML(writer, int_MyId)
                Next
            End If
            writer.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Replaces the caller's list with a new one and reads only "a" children.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef xmlNodes As System.Xml.XmlNodeList, ByRef items As List(Of ModelData.ModelItem))
            items = New List(Of ModelData.ModelItem)
            For Each xChildNode As System.Xml.XmlNode In xmlNodes
                Select Case xChildNode.LocalName
                    Case "a"
                        Dim NewMyArea As New ModelData.ModelItem
                        NewMyArea.ReadXML(xChildNode.ChildNodes)
                        items.Add(NewMyArea)
                End Select
            Next

        End Sub

        'UiString
        Public Function GetDescription() As String
            ' Unmatched types, including KindAnchor and the extended kinds, give no prefix.
            Dim desc As String = ""
            Select Case TYPE
                Case KindSupport : desc = "Earth Pressure Load"
                Case KindWaler : desc = "Self Weight Load"
                Case KindBeam : desc = "Concentrated Force Load"
                Case KindPile : desc = "Wall Reaction Load"
            End Select

            ' Title is appended with no separator: TYPE 1 with Title "X" gives "Self Weight
            ' LoadX".
            desc &= Title
            Return desc
        End Function

    End Class

    Public Class ModelNode
        Public Label As String
        ''' <summary>
        ''' Stays -1 until it is set or read from an "o" element.
        ''' </summary>
        Public Ordinal As Integer = -1
        Public IsFixed As Boolean
        Public Node As New DeepExLink.NodeDx
        Public Factor As Double = BinaryResources.GetDouble(9)

        ''' <summary>
        ''' The new instance owns its own NodeDx from the field initializer and copies coordinates,
        ''' Tag and Name into it, so the clone shares no node object.
        ''' </summary>
        Public Function Clone() As ModelData.ModelNode
            Dim NewClone As New ModelData.ModelNode With {.Label = Label}
            NewClone.Node.x = Node.x
            NewClone.Node.y = Node.y
            NewClone.Node.z = Node.z
            NewClone.Node.Tag = Node.Tag
            NewClone.Node.Name = Node.Name
            NewClone.IsFixed = IsFixed
            NewClone.Factor = Factor
            NewClone.Ordinal = Ordinal
            Return NewClone
        End Function
        ''' <summary>
        ''' Null input gives Nothing; otherwise each node is cloned in order.
        ''' </summary>
        Public Shared Function CloneList(ByRef items As List(Of ModelData.ModelNode)) As List(Of ModelData.ModelNode)
            If items Is Nothing Then Return Nothing

            Dim NewClone As New List(Of ModelData.ModelNode)
            For Each MyLoad_b In items
                NewClone.Add(MyLoad_b.Clone)
            Next
            Return NewClone
        End Function

        ''' <summary>
        ''' Coordinates go under "n" through XmlStore, matching the "n" case in ReadXML.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement("Load_Levels")
            'Write the Element
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("A", Label)
            w.WriteElementString("c", IsFixed)
            w.WriteElementString("o", Ordinal)
            'Write 3D Point
            XmlStore.WriteNodeDx(w, Node, "n", "D")
            w.WriteEndElement()
        End Sub
        Public Sub ReadXML(ByRef xmlNodes As System.Xml.XmlNodeList)

            For Each ChildNode As System.Xml.XmlNode In xmlNodes

                Select Case ChildNode.LocalName
                    Case "A" : Label = ChildNode.InnerText
                    Case "c" : IsFixed = ChildNode.InnerText
                    Case "o" : Ordinal = ChildNode.InnerText
                    ' A fresh NodeDx is created before reading, so a previous node object is never
                    ' overwritten in place.
                    Case "n"
                        Node = New DeepExLink.NodeDx
                        XmlStore.ReadNode3DXFromXML(ChildNode, Node)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' IDs are zero-based list positions, and the passed string becomes the Num attribute.
        ''' </summary>
        Public Shared Sub WriteListToXML(ByRef writer As System.Xml.XmlWriter, ByRef items As List(Of ModelData.ModelNode), ByRef listName As String, ByRef attributeValue As String)
            writer.WriteStartElement(listName)
            writer.WriteAttributeString("Num", attributeValue)
            Dim int_MyId As Integer = -1
            If items Is Nothing = False Then
                For Each MyTag In items
                    int_MyId += 1
                    MyTag.WriteToXML(writer, int_MyId)
                Next
                writer.WriteEndElement()
            End If
        End Sub
        ''' <summary>
        ''' Replaces the caller's list and reads only "Load_Levels" children, the element name
        ''' WriteToXML uses.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef xmlNodes As System.Xml.XmlNodeList, ByRef items As List(Of ModelData.ModelNode))
            items = New List(Of ModelData.ModelNode)
            For Each xChildNode As System.Xml.XmlNode In xmlNodes
                Select Case xChildNode.LocalName
                    Case "Load_Levels"
                        Dim NewMyArea As New ModelData.ModelNode
                        NewMyArea.ReadXML(xChildNode.ChildNodes)
                        items.Add(NewMyArea)
                End Select
            Next

        End Sub

    End Class


End Module
