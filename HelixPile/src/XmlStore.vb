Imports System.Xml
Imports DeepExLink

Module XmlStore

    ''' <summary>
    ''' Document shared by XmlLoad and XmlSave. Every other routine here either loads its own
    ''' XmlDocument or writes through a caller's XmlWriter, so none of them reads or changes this
    ''' one.
    ''' </summary>
    Private xmlDoc As New XmlDocument
    Private root As XmlElement


    Public Sub XmlLoad(ByVal fileName As String)
        MessageBox.Show("")
        ' Load replaces whatever the shared document held before with the file's content, which
        ' XmlSave later writes out. A missing or malformed file raises the XmlDocument exception
        ' to the caller.
        xmlDoc.Load(fileName)
    End Sub

    ''' <summary>
    ''' Loads the file into a fresh document on each call, so repeated lookups re-read the disk,
    ''' then returns the first node the XPath selects as an element. No match gives Nothing. A path
    ''' that selects an attribute or text node makes DirectCast throw.
    ''' </summary>
    Public Function Return_XML_Element(ByVal fileName As String, ByVal path As String) As XmlElement
        Dim NewDoc As New XmlDocument
        NewDoc.Load(fileName)
        Return DirectCast(NewDoc.SelectSingleNode(path), XmlElement)
    End Function
    ''' <summary>
    ''' Looks up a direct child of ToElement by name, ignoring case and surrounding spaces, and
    ''' returns its text. For example, ColumnValue " factor " matches a child named FACTOR (as in
    ''' XML_KEYS.FACTOR) or Factor. Only direct children are searched and the first match wins.
    ''' </summary>
    Public Function Return_Column_Value(ByVal ToElement As XmlElement, ByVal ColumnValue As String) As String
        If ToElement.HasChildNodes Then
            For i As Integer = 0 To ToElement.ChildNodes.Count - 1
                If Trim(UCase(ToElement.ChildNodes(i).Name)) = Trim(UCase(ColumnValue)) Then
                    Return ToElement.ChildNodes(i).InnerText
                End If
            Next
        End If
        ' Both "no children" and "no matching child" give the empty string, so a caller cannot
        ' tell a missing column from an empty one.
        Return ""
    End Function
    ''' <summary>
    ''' Counterpart of Return_Column_Value with the same trimmed, case-insensitive name matching: it
    ''' overwrites the text of the first matching direct child. If no child matches, nothing is
    ''' written and no element is created, so the column must already exist in ToElement.
    ''' </summary>
    Public Sub Set_Value(ToElement As XmlElement, ColumnName As String, Value As String)
        If ToElement.HasChildNodes Then
            For i As Integer = 0 To ToElement.ChildNodes.Count - 1
                If Trim(UCase(ToElement.ChildNodes(i).Name)) = Trim(UCase(ColumnName)) Then
                    ' Setting InnerText replaces all content of the child, including any nested
                    ' elements, with a single text node.
                    ToElement.ChildNodes(i).InnerText = Value
                    ' Returning here stops after the first match, so later children with the same
                    ' name keep their old text.
                    Return
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes the shared document loaded by XmlLoad to fileName.
    ''' </summary>
    Public Sub XmlSave(ByVal fileName As String)
        xmlDoc.Save(fileName)
    End Sub

    ''' <summary>
    ''' Loads the file afresh and returns every node the XPath selects, in document order; an empty
    ''' list comes back when nothing matches.
    ''' </summary>
    Public Function ReturnXmlNodeList(ByVal FileName As String, ByVal PathName As String) As XmlNodeList
        Dim Xdoc As New XmlDocument()
        Xdoc.Load(FileName)
        Return Xdoc.SelectNodes(PathName)
    End Function
    ''' <summary>
    ''' Returns the same node list as the two-argument overload, and also returns, through
    ''' AttributeValue, the named attribute of the first selected node. AttributeValue is set to the
    ''' empty string both when no node matches and when that node lacks the attribute.
    ''' </summary>
    Public Function ReturnXmlNodeList(ByVal FileName As String, ByVal PathName As String, ByVal Attribute As String, ByRef AttributeValue As String) As XmlNodeList
        Dim Xdoc As New XmlDocument()
        Dim Xdoc2 As New XmlDocument()
        Xdoc2.Load(FileName)
        Dim nl As XmlNodeList = Xdoc2.SelectNodes(PathName)
        Xdoc.Load(FileName)
        ' SelectSingleNode with the same path yields the first node of nl, so the attribute comes
        ' from the list's first entry.
        Dim Nd As XmlNode = Xdoc2.SelectSingleNode(PathName)
        If Nd IsNot Nothing Then
            If Nd.Attributes(Attribute) IsNot Nothing Then
                AttributeValue = Nd.Attributes(Attribute).Value
            Else
                AttributeValue = ""
            End If
        Else
            AttributeValue = ""
        End If

        Return nl
    End Function

#Region "WRITE"
    ''' <summary>
    ''' Writes &lt;XMLname id=...&gt; holding a count element and one Item per point with x and y
    ''' children. The count is the upper bound, not the length: a three-point array writes count 2
    ''' and Items with id 0, 1 and 2. ReadDpointArrayFromXML reads this shape back and places points
    ''' by id.
    ''' </summary>
    Public Sub WriteDpointArrayToXML(ByRef xmlWriter As XmlWriter, ByRef arr() As GraphDrawing2.DataPoint, ByRef XMLname As String, ByRef ID_paret As String)
        xmlWriter.WriteStartElement(XMLname)
        xmlWriter.WriteAttributeString("id", ID_paret)
        Dim Count As Integer
        If arr IsNot Nothing Then
            ' GetUpperBound(0) is length minus one, so an allocated zero-length array gives -1,
            ' the same value written for Nothing.
            Count = arr.GetUpperBound(0)
            xmlWriter.WriteElementString("count", CStr(Count))
            For i As Integer = 0 To Count
                xmlWriter.WriteStartElement("Item")
                xmlWriter.WriteAttributeString("id", CStr(i))
                ' CStr on a Double follows the current culture and the readers parse with CDbl, so
                ' a file read under a culture with a different decimal separator gives different
                ' numbers or fails to parse.
                xmlWriter.WriteElementString("x", CStr(arr(i).X))
                xmlWriter.WriteElementString("y", CStr(arr(i).Y))
                xmlWriter.WriteEndElement()
            Next
        Else
            ' A Nothing array is recorded as count -1 with no Items. The array readers skip
            ' allocation for a negative count.
            xmlWriter.WriteElementString("count", CStr(-1))
        End If
        xmlWriter.WriteEndElement()
    End Sub
    ''' <summary>
    ''' List version of WriteDpointArrayToXML with the same layout. Count is list.Count - 1, so an
    ''' empty list and a Nothing list both write count -1, and the loop from 0 to -1 writes no
    ''' Items.
    ''' </summary>
    Public Sub WriteDpointListToXML(ByRef xmlWriter As XmlWriter, ByRef list As List(Of GraphDrawing2.DataPoint), ByRef XMLname As String, Optional ByRef ID_paret As String = "")
        xmlWriter.WriteStartElement(XMLname)
        xmlWriter.WriteAttributeString("id", ID_paret)
        Dim Count As Integer
        If list IsNot Nothing Then
            Count = list.Count() - 1
            xmlWriter.WriteElementString("count", CStr(Count))
            For i As Integer = 0 To Count
                xmlWriter.WriteStartElement("Item")
                xmlWriter.WriteAttributeString("id", CStr(i))
                xmlWriter.WriteElementString("x", CStr(list.Item(i).X))
                xmlWriter.WriteElementString("y", CStr(list.Item(i).Y))
                xmlWriter.WriteEndElement()
            Next
        Else
            xmlWriter.WriteElementString("count", CStr(-1))
        End If
        xmlWriter.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Writes one point as &lt;XMLname id=...&gt; with x and y children, the shape ReadDpointToXML
    ''' expects.
    ''' </summary>
    Public Sub WriteDpointToXML(ByRef xmlWriter As XmlWriter, ByRef pt As GraphDrawing2.DataPoint, ByRef XMLname As String, ByRef ID_paret As String)
        xmlWriter.WriteStartElement(XMLname)
        xmlWriter.WriteAttributeString("id", ID_paret)
        xmlWriter.WriteElementString("x", CStr(pt.X))
        xmlWriter.WriteElementString("y", CStr(pt.Y))
        xmlWriter.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Reads rather than writes: sets X and Y of readPt from the x and y children of XmlNode. A
    ''' coordinate keeps its current value when its element is absent.
    ''' </summary>
    Public Sub ReadDpointToXML(ByRef XmlNode As XmlNode, ByRef readPt As GraphDrawing2.DataPoint)
        For Each xn As XmlNode In XmlNode.ChildNodes
            Select Case xn.LocalName
                Case "x"
                    readPt.X = CDbl(xn.InnerText)
                Case "y"
                    readPt.Y = CDbl(xn.InnerText)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Writes count (list.Count - 1), then one Item per entry with its index as id and a value
    ''' child. The list must not be Nothing, because Count is read before any check. An empty list
    ''' writes count -1 and no Items.
    ''' </summary>
    Public Sub WriteIntegerListToXML(ByRef xmlWriter As XmlWriter, ByRef XMLname As String, ByRef list As List(Of Integer), Optional ByRef ID_paret As String = "")
        xmlWriter.WriteStartElement(XMLname)
        xmlWriter.WriteAttributeString("id", ID_paret)
        Dim Count As Integer
        Count = list.Count() - 1
        xmlWriter.WriteElementString("count", CStr(Count))
        If Count >= 0 Then
            For children As Integer = 0 To Count
                xmlWriter.WriteStartElement("Item")
                xmlWriter.WriteAttributeString("id", CStr(children))
                xmlWriter.WriteElementString("value", CStr(list(children)))
                xmlWriter.WriteEndElement()
            Next
        End If
        xmlWriter.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Same layout as WriteIntegerListToXML, for doubles. ReadDoubleListFromXML reads it back in
    ''' document order, and the list must not be Nothing.
    ''' </summary>
    Public Sub WriteDoubleListToXML(ByRef xmlWriter As XmlWriter, ByRef XMLname As String, ByRef list As List(Of Double), Optional ByRef ID_paret As String = "")
        xmlWriter.WriteStartElement(XMLname)
        xmlWriter.WriteAttributeString("id", ID_paret)
        Dim Count As Integer
        Count = list.Count() - 1
        xmlWriter.WriteElementString("count", CStr(Count))
        If Count >= 0 Then
            For children As Integer = 0 To Count
                xmlWriter.WriteStartElement("Item")
                xmlWriter.WriteAttributeString("id", CStr(children))
                xmlWriter.WriteElementString("value", CStr(list(children)))
                xmlWriter.WriteEndElement()
            Next
        End If
        xmlWriter.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Booleans are written through CStr as True or False, which CBool in ReadBooleanListFromXML
    ''' parses back. As with the other list writers, the list must not be Nothing.
    ''' </summary>
    Public Sub WriteBooleanListToXML(ByRef xmlWriter As XmlWriter, ByRef XMLname As String, ByRef list As List(Of Boolean), ByRef ID_paret As String)
        xmlWriter.WriteStartElement(XMLname)
        xmlWriter.WriteAttributeString("id", ID_paret)
        Dim Count As Integer
        Count = list.Count() - 1
        xmlWriter.WriteElementString("count", CStr(Count))
        If Count >= 0 Then
            For children As Integer = 0 To Count
                xmlWriter.WriteStartElement("Item")
                xmlWriter.WriteAttributeString("id", CStr(children))
                xmlWriter.WriteElementString("value", CStr(list(children)))
                xmlWriter.WriteEndElement()
            Next
        End If
        xmlWriter.WriteEndElement()
    End Sub
    Public Sub WriteStringListToXML(ByRef xmlWriter As XmlWriter, ByRef XMLname As String, ByRef list As List(Of String), Optional ByRef ID_paret As String = "")
        xmlWriter.WriteStartElement(XMLname)
        xmlWriter.WriteAttributeString("id", ID_paret)
        Dim Count As Integer
        Count = list.Count() - 1
        xmlWriter.WriteElementString("count", CStr(Count))
        If Count >= 0 Then
            For children As Integer = 0 To Count
                xmlWriter.WriteStartElement("Item")
                xmlWriter.WriteAttributeString("id", CStr(children))
                ' Strings are written as given, with no CStr. XmlWriter escapes markup characters
                ' such as < and &, so they round-trip through ReadStringListFromXML.
                xmlWriter.WriteElementString("value", list(children))
                xmlWriter.WriteEndElement()
            Next
        End If
        xmlWriter.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Array counterpart of the list writers. Count starts at -1, so a Nothing array writes count
    ''' -1 and no Items; otherwise count is the upper bound, e.g. a five-element array writes count
    ''' 4 and Items 0 to 4. ReadBooleanArrayFromXML reads this back by id.
    ''' </summary>
    Public Sub WriteBooleanArrayToXM(ByRef xmlWriter As XmlWriter, ByRef XMLname As String, ByRef arr() As Boolean, Optional ByRef ID_paret As String = "")
        xmlWriter.WriteStartElement(XMLname)
        xmlWriter.WriteAttributeString("id", ID_paret)
        Dim Count As Integer = -1
        If arr IsNot Nothing Then
            Count = arr.GetUpperBound(0)
        End If
        xmlWriter.WriteElementString("count", CStr(Count))
        If Count >= 0 Then
            For children As Integer = 0 To Count
                xmlWriter.WriteStartElement("Item")
                xmlWriter.WriteAttributeString("id", CStr(children))
                xmlWriter.WriteElementString("value", CStr(arr(children)))
                xmlWriter.WriteEndElement()
            Next
        End If
        xmlWriter.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Same scheme for doubles. WriteVariableNodearrayToXML also uses it to nest each node's Z
    ''' values.
    ''' </summary>
    Public Sub WriteDoubleArrayToXM(ByRef xmlWriter As XmlWriter, ByRef XMLname As String, ByRef arr() As Double, Optional ByRef ID_paret As String = "")
        xmlWriter.WriteStartElement(XMLname)
        xmlWriter.WriteAttributeString("id", ID_paret)
        Dim Count As Integer = -1
        If arr IsNot Nothing Then
            Count = arr.GetUpperBound(0)
        End If
        xmlWriter.WriteElementString("count", CStr(Count))
        If Count >= 0 Then
            For children As Integer = 0 To Count
                xmlWriter.WriteStartElement("Item")
                xmlWriter.WriteAttributeString("id", CStr(children))
                xmlWriter.WriteElementString("value", CStr(arr(children)))
                xmlWriter.WriteEndElement()
            Next
        End If
        xmlWriter.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Same scheme for integers, matching ReadIntegerArrayFromXML, which sizes the array from count
    ''' and fills it by Item id.
    ''' </summary>
    Public Sub WriteIntegerArrayToXML(ByRef xmlWriter As XmlWriter, ByRef XMLname As String, ByRef arr() As Integer, Optional ByRef ID_paret As String = "")
        xmlWriter.WriteStartElement(XMLname)
        xmlWriter.WriteAttributeString("id", ID_paret)
        Dim Count As Integer = -1
        If arr IsNot Nothing Then
            Count = arr.GetUpperBound(0)
        End If
        xmlWriter.WriteElementString("count", CStr(Count))
        If Count >= 0 Then
            For children As Integer = 0 To Count
                xmlWriter.WriteStartElement("Item")
                xmlWriter.WriteAttributeString("id", CStr(children))
                xmlWriter.WriteElementString("value", CStr(arr(children)))
                xmlWriter.WriteEndElement()
            Next
        End If
        xmlWriter.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Writes a two-dimensional array as countI and countJ, the upper bounds of each dimension,
    ''' followed by one Item per cell. Each Item carries its own countI and countJ coordinates and
    ''' its value. For a 2 x 3 array this is countI 1 and countJ 2, then six Items in row order
    ''' (0,0), (0,1), (0,2), (1,0) and so on. ReadBoolean2ArrayXML places cells by those coordinate
    ''' children, not by the Item id.
    ''' </summary>
    Public Sub WriteBoolean2ArrayToXML(ByRef xmlWriter As XmlWriter, ByRef XMLname As String, ByRef arr(,) As Boolean, Optional ByRef ID_paret As String = "")
        xmlWriter.WriteStartElement(XMLname)
        xmlWriter.WriteAttributeString("id", ID_paret)
        Dim Icount As Integer
        Dim Jcount As Integer
        If arr IsNot Nothing Then
            Icount = arr.GetUpperBound(0)
            Jcount = arr.GetUpperBound(1)
            xmlWriter.WriteElementString("countI", CStr(Icount))
            xmlWriter.WriteElementString("countJ", CStr(Jcount))
        Else
            xmlWriter.WriteElementString("countI", CStr(-1))
            xmlWriter.WriteElementString("countJ", CStr(-1))
            Icount = -1
            Jcount = -1
        End If
        ' Cells are written only when both bounds are non-negative; a Nothing array never
        ' qualifies, since both bounds are set to -1 above.
        If (Icount >= 0) = True And (Jcount >= 0) = True Then
            Dim index As Integer = -1
            For i1 As Integer = 0 To Icount
                For j1 As Integer = 0 To Jcount
                    xmlWriter.WriteStartElement("Item")
                    index += i1
                    xmlWriter.WriteAttributeString("id", CStr(index))
                    xmlWriter.WriteElementString("countI", CStr(i1))
                    xmlWriter.WriteElementString("countJ", CStr(j1))
                    xmlWriter.WriteElementString("value", CStr(arr(i1, j1)))
                    xmlWriter.WriteEndElement()
                Next j1
            Next i1
        End If
        xmlWriter.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Integer version of WriteBoolean2ArrayToXML with the same element layout, read back by
    ''' ReadInteger2ArrayXML.
    ''' </summary>
    Public Sub WriteInteger2ArrayToXML(ByRef xmlWriter As XmlWriter, ByRef XMLname As String, ByRef arr(,) As Integer, Optional ByRef ID_paret As String = "")
        xmlWriter.WriteStartElement(XMLname)
        xmlWriter.WriteAttributeString("id", ID_paret)
        Dim Icount As Integer
        Dim Jcount As Integer
        If arr IsNot Nothing Then
            Icount = arr.GetUpperBound(0)
            Jcount = arr.GetUpperBound(1)
            xmlWriter.WriteElementString("countI", CStr(Icount))
            xmlWriter.WriteElementString("countJ", CStr(Jcount))
        Else
            xmlWriter.WriteElementString("countI", CStr(-1))
            xmlWriter.WriteElementString("countJ", CStr(-1))
            Icount = -1
            Jcount = -1
        End If
        If (Icount >= 0) = True And (Jcount >= 0) = True Then
            Dim index As Integer = -1
            For i1 As Integer = 0 To Icount
                For j1 As Integer = 0 To Jcount
                    xmlWriter.WriteStartElement("Item")
                    index += i1
                    xmlWriter.WriteAttributeString("id", CStr(index))
                    xmlWriter.WriteElementString("countI", CStr(i1))
                    xmlWriter.WriteElementString("countJ", CStr(j1))
                    xmlWriter.WriteElementString("value", CStr(arr(i1, j1)))
                    xmlWriter.WriteEndElement()
                Next j1
            Next i1
        End If
        xmlWriter.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Double version of the same two-dimensional layout, read back by ReadDouble2ArrayXML. Here
    ''' ID_paret has no default and must be passed.
    ''' </summary>
    Public Sub WriteDouble2ArrayToXML(ByRef xmlWriter As XmlWriter, ByRef XMLname As String, ByRef arr(,) As Double, ByRef ID_paret As String)
        xmlWriter.WriteStartElement(XMLname)
        xmlWriter.WriteAttributeString("id", ID_paret)
        Dim Icount As Integer
        Dim Jcount As Integer
        If arr IsNot Nothing Then
            Icount = arr.GetUpperBound(0)
            Jcount = arr.GetUpperBound(1)
            xmlWriter.WriteElementString("countI", CStr(Icount))
            xmlWriter.WriteElementString("countJ", CStr(Jcount))
        Else
            xmlWriter.WriteElementString("countI", CStr(-1))
            xmlWriter.WriteElementString("countJ", CStr(-1))
            Icount = -1
            Jcount = -1
        End If
        If (Icount >= 0) = True And (Jcount >= 0) = True Then
            Dim index As Integer = -1
            For i1 As Integer = 0 To Icount
                For j1 As Integer = 0 To Jcount
                    xmlWriter.WriteStartElement("Item")
                    index += i1
                    xmlWriter.WriteAttributeString("id", CStr(index))
                    xmlWriter.WriteElementString("countI", CStr(i1))
                    xmlWriter.WriteElementString("countJ", CStr(j1))
                    xmlWriter.WriteElementString("value", CStr(arr(i1, j1)))
                    xmlWriter.WriteEndElement()
                Next j1
            Next i1
        End If
        xmlWriter.WriteEndElement()
    End Sub

#Region "WRITE NODES"
    'Node
    Public Sub WriteNodearrayToXML(ByRef xmlWriter As XmlWriter, ByRef arr() As NodeTools.Node, ByRef XMLname As String, ByRef ID_parent As String)
        ' Writes each Node as an Item with name, x, y, z and Placed (taken from IsSurface), after
        ' the usual count element holding the upper bound, or -1 for Nothing.
        xmlWriter.WriteStartElement(XMLname)
        xmlWriter.WriteAttributeString("id", ID_parent)
        If arr IsNot Nothing Then
            Dim Count As Integer = arr.GetUpperBound(0)
            xmlWriter.WriteElementString("count", CStr(Count))
            For i As Integer = 0 To Count
                xmlWriter.WriteStartElement("Item")
                xmlWriter.WriteAttributeString("id", CStr(i))

                ' An empty name is replaced in the caller's array before writing, so saving has a
                ' side effect: an unnamed node at index 4 becomes N4 both in the file and in
                ' memory.
                If arr(i).Name = "" Then
                    arr(i).Name = "N" & CStr(i)
                End If
                xmlWriter.WriteElementString("name", arr(i).Name)
                xmlWriter.WriteElementString("x", CStr(arr(i).X))
                xmlWriter.WriteElementString("y", CStr(arr(i).Y))
                xmlWriter.WriteElementString("z", CStr(arr(i).Z))
                xmlWriter.WriteElementString("Placed", CStr(arr(i).IsSurface))
                xmlWriter.WriteEndElement()
            Next
        Else
            xmlWriter.WriteElementString("count", CStr(-1))
        End If
        xmlWriter.WriteEndElement()
    End Sub
    ''' <summary>
    ''' List version of WriteNodearrayToXML that also writes TAG as Label. ReadNodeListXML matches
    ''' this set of child names, including Placed, which it reads back into IsSurface.
    ''' </summary>
    Public Sub WriteNodeListToXML(ByRef xmlWriter As XmlWriter, ByRef List As List(Of NodeTools.Node), ByRef XMLname As String, ByRef ID_paret As String)
        xmlWriter.WriteStartElement(XMLname)
        xmlWriter.WriteAttributeString("id", ID_paret)
        If List IsNot Nothing Then
            Dim Count As Integer = List.Count() - 1
            xmlWriter.WriteElementString("count", CStr(Count))
            For i As Integer = 0 To Count
                xmlWriter.WriteStartElement("Item")
                xmlWriter.WriteAttributeString("id", CStr(i))
                ' Same in-memory renaming as the array writer: unnamed entries take N followed by
                ' their list position.
                If List(i).Name = "" Then List(i).Name = "N" & CStr(i)
                xmlWriter.WriteElementString("name", List(i).Name)
                xmlWriter.WriteElementString("Label", List(i).TAG)
                xmlWriter.WriteElementString("x", CStr(List(i).X))
                xmlWriter.WriteElementString("y", CStr(List(i).Y))
                xmlWriter.WriteElementString("z", CStr(List(i).Z))
                xmlWriter.WriteElementString("Placed", CStr(List(i).IsSurface))
                xmlWriter.WriteEndElement()
            Next
        Else
            xmlWriter.WriteElementString("count", CStr(-1))
        End If
        xmlWriter.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Rebuilds readArr from a list of sibling nodes, allocating count + 1 slots when a count node
    ''' with a non-negative value is met. The count node must come before the item nodes, because
    ''' items are stored into the array that allocation creates.
    ''' </summary>
    Public Sub ReadNodearrayXML(ByRef XmlNodeList As XmlNodeList, ByRef readArr() As NodeTools.Node)
        ' readArr is cleared first, so input with count -1 leaves readArr as Nothing rather than
        ' as the caller's old array.
        readArr = Nothing
        Dim i As Integer = -1

        For Each xn1 As XmlNode In XmlNodeList
            Select Case xn1.LocalName
                Case "count"
                    Dim count As Integer = CInt(xn1.InnerText)
                    If count >= 0 Then
                        ReDim readArr(count)
                    End If
                Case "item"
                    i += 1
                    If readArr(i) Is Nothing Then readArr(i) = New NodeTools.Node(True)
                    For Each xn2 As XmlNode In xn1.ChildNodes
                        Select Case xn2.LocalName
                            Case "name"
                                readArr(i).Name = xn2.InnerText
                            Case "x"
                                readArr(i).X = CDbl(xn2.InnerText)
                            Case "y"
                                readArr(i).Y = CDbl(xn2.InnerText)
                            Case "z"
                                readArr(i).Z = CDbl(xn2.InnerText)
                        End Select
                    Next
                    ' Items still without a name after reading get N followed by their position,
                    ' the same default the writers apply.
                    If readArr(i).Name = "" Then readArr(i).Name = "N" & CStr(i)
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Builds a new list from sibling nodes. Each item element appends a Node(True) and fills it
    ''' from the name, Label, x, y, z and Placed children. The count node is parsed but does not
    ''' size the list, so the number of entries equals the number of item elements.
    ''' </summary>
    Public Sub ReadNodeListXML(ByRef XmlNodeList As XmlNodeList, ByRef readList As List(Of NodeTools.Node), isReading As Boolean)
        readList = New List(Of NodeTools.Node)
        Dim i As Integer = -1
        For Each xn1 As XmlNode In XmlNodeList
            Select Case xn1.LocalName
                Case "count"
                    Dim count As Integer = CInt(xn1.InnerText)
                Case "item"
                    i += 1
                    ' Entries are appended in document order, so i is both the running item number
                    ' and the index of the entry just added.
                    readList.Add(New NodeTools.Node(True))
                    For Each xn2 As XmlNode In xn1.ChildNodes
                        Select Case xn2.LocalName
                            Case "name"
                                readList.Item(i).Name = xn2.InnerText
                            Case "Label"
                                readList.Item(i).TAG = xn2.InnerText
                            Case "x"
                                readList.Item(i).X = CDbl(xn2.InnerText)
                            Case "y"
                                readList.Item(i).Y = CDbl(xn2.InnerText)
                            Case "z"
                                readList.Item(i).Z = CDbl(xn2.InnerText)
                            Case "Placed"
                                readList.Item(i).IsSurface = CBool(xn2.InnerText)
                        End Select
                    Next
                    If readList.Item(i).Name = "" Then readList.Item(i).Name = "N" & CStr(i)
                    ' When isReading is True, an entry whose TAG is still empty after reading gets
                    ' a fresh tag from NodeTools.Node.SetNextTag. When isReading is False, the
                    ' empty tag is kept.
                    If isReading AndAlso readList.Item(i).TAG = "" Then
                        readList.Item(i).TAG = NodeTools.Node.SetNextTag()
                    End If
            End Select
        Next
    End Sub

    'Variable Node List
    Public Sub WriteVariableNodearrayToXML(ByRef xmlWriter As XmlWriter, ByRef arrList As List(Of GeometryHelpers.NodeWithLayers), ByRef XMLname As String, ByRef ID_paret As String)
        ' Writes NodeWithLayers entries as name, x, y and Label, then nests each node's Z array as
        ' its own element through WriteDoubleArrayToXM, with id ZZ. A Nothing list writes count
        ' -1; an empty list also writes -1, and the inner If skips the loop.
        xmlWriter.WriteStartElement(XMLname)
        xmlWriter.WriteAttributeString("id", ID_paret)
        Dim Count As Integer
        If arrList IsNot Nothing Then
            Count = arrList.Count() - 1
            xmlWriter.WriteElementString("count", CStr(Count))
            If Count >= 0 Then
                For i As Integer = 0 To Count
                    xmlWriter.WriteStartElement("Item")
                    xmlWriter.WriteAttributeString("id", CStr(i))
                    xmlWriter.WriteElementString("name", arrList.Item(i).Name)
                    xmlWriter.WriteElementString("x", CStr(arrList.Item(i).X))
                    xmlWriter.WriteElementString("y", CStr(arrList.Item(i).Y))
                    xmlWriter.WriteElementString("Label", arrList.Item(i).TAG)
                    ' The nested element carries its own count and Items, so each node can hold a
                    ' different number of Z values.
                    WriteDoubleArrayToXM(xmlWriter, "Z", arrList.Item(i).Z, "ZZ")
                    xmlWriter.WriteEndElement()
                Next
            End If
        Else
            xmlWriter.WriteElementString("count", CStr(-1))
        End If
        xmlWriter.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Rebuilds readList from sibling nodes: each item element appends a NodeWithLayers(True) and
    ''' fills its fields. The count node is parsed but does not size the list.
    ''' </summary>
    Public Sub ReadVariableNodearrayXML(ByRef XmlNodeList As XmlNodeList, ByRef readList As List(Of GeometryHelpers.NodeWithLayers))
        readList = New List(Of GeometryHelpers.NodeWithLayers)
        Dim i As Integer = -1
        For Each xn1 As XmlNode In XmlNodeList
            Select Case xn1.LocalName
                Case "count"
                    Dim count As Integer = CInt(xn1.InnerText)

                Case "item"
                    readList.Add(New GeometryHelpers.NodeWithLayers(True))
                    ' Index of the entry just added, kept equal to its list position.
                    i = readList.Count - 1
                    For Each xn2 As XmlNode In xn1.ChildNodes
                        Select Case xn2.LocalName
                            Case "name"
                                readList.Item(i).Name = xn2.InnerText
                                ' The N-plus-index default applies only when a name element is
                                ' present but empty. An item with no name element keeps whatever
                                ' NodeWithLayers(True) set.
                                If readList.Item(i).Name = "" Then readList.Item(i).Name = "N" & CStr(i)
                            Case "x"
                                readList.Item(i).X = CDbl(xn2.InnerText)
                            Case "y"
                                readList.Item(i).Y = CDbl(xn2.InnerText)
                            Case "Label"
                                readList.Item(i).TAG = xn2.InnerText
                            Case "z"
                                ' The Z array is read by ReadDoubleArrayFromXML, which replaces it
                                ' wholesale; a count of -1 sets it to Nothing.
                                ReadDoubleArrayFromXML(xn2, readList.Item(i).Z)
                        End Select
                    Next
                    ' Empty tags are filled from NodeWithLayers.SetNextTag. Unlike
                    ' ReadNodeListXML, this always happens, with no flag to suppress it.
                    If readList.Item(i).TAG = "" Then
                        readList.Item(i).TAG = GeometryHelpers.NodeWithLayers.SetNextTag()
                    End If
            End Select
        Next
    End Sub

    'Node3D List
    Public Sub WriteNode3DListToXML(ByRef xmlWriter As XmlWriter, ByRef list As List(Of SlabReinforcement.SlabPoint), ByRef XMLname As String, ByRef ID_paret As String)
        ' Writes SlabPoint entries as Items with name, label, x, y and z under the usual count
        ' element; ReadNode3DListFromXML uses the same child names. A Nothing list writes count
        ' -1, and an empty one also writes -1 with no Items.
        xmlWriter.WriteStartElement(XMLname)
        xmlWriter.WriteAttributeString("id", ID_paret)

        Dim Count As Integer
        If list IsNot Nothing Then
            Count = list.Count() - 1
            xmlWriter.WriteElementString("count", CStr(Count))
            For i As Integer = 0 To Count
                xmlWriter.WriteStartElement("Item")
                xmlWriter.WriteAttributeString("id", CStr(i))
                xmlWriter.WriteElementString("name", list.Item(i).Name)
                xmlWriter.WriteElementString("label", list.Item(i).TAG)
                xmlWriter.WriteElementString("x", CStr(list.Item(i).X))
                xmlWriter.WriteElementString("y", CStr(list.Item(i).Y))
                xmlWriter.WriteElementString("z", CStr(list.Item(i).Z))
                xmlWriter.WriteEndElement()
            Next
        Else
            xmlWriter.WriteElementString("count", CStr(-1))
        End If
        xmlWriter.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Writes every node as an &lt;n id="i"&gt; element through WriteNode3ToXML, with no count
    ''' element; ReadNode3toXMLlist finds entries by the n element name alone. A Nothing list writes
    ''' just the wrapper element with its id.
    ''' </summary>
    Public Sub WriteNode3toXMLlist(ByRef xmlWriter As XmlWriter, ByRef list As List(Of NodeTools.Node), ByRef XMLname As String, ByRef ID_paret As String)
        xmlWriter.WriteStartElement(XMLname)
        xmlWriter.WriteAttributeString("id", ID_paret)
        If list IsNot Nothing Then
            For Each n As NodeTools.Node In list
                WriteNode3ToXML(xmlWriter, n, "n", "i")
            Next
        End If
        xmlWriter.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Rebuilds readList from sibling nodes, taking only elements named n and ignoring any others.
    ''' Each one is read by ReadNodeFromXML into a fresh Node(True) before being appended.
    ''' </summary>
    Public Sub ReadNode3toXMLlist(ByRef XmlNodeList As XmlNodeList, ByRef readList As List(Of NodeTools.Node))
        readList = New List(Of NodeTools.Node)
        readList.Clear()
        For Each xn As XmlNode In XmlNodeList
            Select Case xn.LocalName
                Case "n"
                    Dim tmp As New NodeTools.Node(True)
                    ReadNodeFromXML(xn, tmp)
                    readList.Add(tmp)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Writes all the Node fields handled here, including IsSurface and Index (stored as
    ''' Index_Diaphragm_Card), under the child names ReadNodeFromXML matches.
    ''' </summary>
    Public Sub WriteNode3ToXML(ByRef xmlWriter As XmlWriter, ByRef node As NodeTools.Node, ByRef XMLname As String, Optional ByRef ID_paret As String = "")
        xmlWriter.WriteStartElement(XMLname)
        xmlWriter.WriteAttributeString("id", ID_paret)
        ' A Nothing node is replaced by Node(True). Because node is ByRef, the caller's variable
        ' receives that new instance, and its default values are what gets written.
        If node Is Nothing Then node = New NodeTools.Node(True)
        xmlWriter.WriteElementString("name", node.Name)
        xmlWriter.WriteElementString("label", node.TAG)
        xmlWriter.WriteElementString("IsSurface", CStr(node.IsSurface))
        xmlWriter.WriteElementString("Index_Diaphragm_Card", CStr(node.Index))
        xmlWriter.WriteElementString("x", CStr(node.X))
        xmlWriter.WriteElementString("y", CStr(node.Y))
        xmlWriter.WriteElementString("z", CStr(node.Z))
        xmlWriter.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Writes one SlabPoint as name, label, x, y and z. ReadNode3DFromXML reads these names and
    ''' also accepts Z.
    ''' </summary>
    Public Sub WriteNode3D(ByRef xmlWriter As XmlWriter, ByRef point As SlabReinforcement.SlabPoint, ByRef XMLname As String, ByRef ID_paret As String)
        xmlWriter.WriteStartElement(XMLname)
        xmlWriter.WriteAttributeString("id", ID_paret)
        xmlWriter.WriteElementString("name", point.Name)
        xmlWriter.WriteElementString("label", point.TAG)
        xmlWriter.WriteElementString("x", CStr(point.X))
        xmlWriter.WriteElementString("y", CStr(point.Y))
        xmlWriter.WriteElementString("z", CStr(point.Z))
        xmlWriter.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Same layout for a NodeDx, whose members are Tag and lower-case x, y and z.
    ''' ReadNode3DXFromXML reads it back.
    ''' </summary>
    Public Sub WriteNodeDx(ByRef xmlWriter As XmlWriter, ByRef node As NodeDx, ByRef XMLname As String, ByRef ID_paret As String)
        xmlWriter.WriteStartElement(XMLname)
        xmlWriter.WriteAttributeString("id", ID_paret)
        xmlWriter.WriteElementString("name", node.Name)
        xmlWriter.WriteElementString("label", node.Tag)
        xmlWriter.WriteElementString("x", CStr(node.x))
        xmlWriter.WriteElementString("y", CStr(node.y))
        xmlWriter.WriteElementString("z", CStr(node.z))
        xmlWriter.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Writes a SlabPoint array as count (the upper bound, or -1 for Nothing), followed by one
    ''' &lt;n&gt; element per entry whose id is its index.
    ''' </summary>
    Public Sub WriteNode3DarrayToXML(ByRef xmlWriter As XmlWriter, ByRef arr() As SlabReinforcement.SlabPoint, ByRef XMLname As String, ByRef ID_paret As String)
        xmlWriter.WriteStartElement(XMLname)
        xmlWriter.WriteAttributeString("id", ID_paret)
        If arr IsNot Nothing Then
            Dim Count As Integer = arr.GetUpperBound(0)
            xmlWriter.WriteElementString("count", CStr(Count))
            For i As Integer = 0 To Count
                ' Nothing entries in the caller's array are filled with new SlabPoints before
                ' writing, so after saving the array no longer holds any Nothing entries.
                If arr(i) Is Nothing Then arr(i) = New SlabReinforcement.SlabPoint()
                WriteNode3D(xmlWriter, arr(i), "n", i)
            Next
        Else
            xmlWriter.WriteElementString("count", CStr(-1))
        End If
        xmlWriter.WriteEndElement()
    End Sub
#End Region

#End Region

#Region "READ"
    ''' <summary>
    ''' Fills readArr from count and Item children. The count child reallocates the array to count +
    ''' 1 slots, and each Item is stored at the index given by its id attribute, so Items may come
    ''' in any order but must follow count. With count -1, readArr is left as the caller passed it.
    ''' An id above count raises IndexOutOfRangeException.
    ''' </summary>
    Public Sub ReadDpointArrayFromXML(ByRef XmlNode As XmlNode, ByRef readArr() As GraphDrawing2.DataPoint)
        Dim count As Integer
        Dim i As Integer
        For Each xn As XmlNode In XmlNode.ChildNodes
            Select Case xn.LocalName
                Case "count"
                    count = CInt(xn.InnerText)
                    If count >= 0 Then
                        ReDim readArr(count)
                    End If
                Case "Item"
                    ' An Item without an id attribute makes this line throw, because
                    ' Attributes("id") is then Nothing.
                    i = CInt(xn.Attributes("id").InnerText)
                    For Each xn2 As XmlNode In xn.ChildNodes
                        Select Case xn2.LocalName
                            Case "x"
                                readArr(i).X = CDbl(xn2.InnerText)
                            Case "y"
                                readArr(i).Y = CDbl(xn2.InnerText)
                        End Select
                    Next
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds readList in document order from Item children, creating the list when it is Nothing
    ''' and clearing it otherwise. The count and id values are parsed, but neither sets positions,
    ''' so entries follow the order of the Items.
    ''' </summary>
    Public Sub ReadDpointListFromXML(ByRef XmlNode As XmlNode, ByRef readList As List(Of GraphDrawing2.DataPoint))
        If readList Is Nothing Then readList = New List(Of GraphDrawing2.DataPoint)
        readList.Clear()
        Dim count As Integer
        Dim id As Integer
        For Each xn As XmlNode In XmlNode.ChildNodes
            Select Case xn.LocalName
                Case "count"
                    count = CInt(xn.InnerText)
                Case "Item"
                    id = CInt(xn.Attributes("id").InnerText)
                    Dim PT As New GraphDrawing2.DataPoint
                    For Each xn2 As XmlNode In xn.ChildNodes
                        Select Case xn2.LocalName
                            Case "x"
                                PT.X = CDbl(xn2.InnerText)
                            Case "y"
                                PT.Y = CDbl(xn2.InnerText)
                        End Select
                    Next
                    readList.Add(PT)
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Same order-based reading for SlabPoints, filling name, label, x, y and z (upper-case Z is
    ''' also accepted). Absent children keep SlabPoint's defaults.
    ''' </summary>
    Public Sub ReadNode3DListFromXML(ByRef XmlNode As XmlNode, ByRef readList As List(Of SlabReinforcement.SlabPoint))
        If readList Is Nothing Then
            readList = New List(Of SlabReinforcement.SlabPoint)
        End If
        readList.Clear()
        Dim count As Integer
        Dim id As Integer
        For Each xn As XmlNode In XmlNode.ChildNodes
            Select Case xn.LocalName
                Case "count"
                    count = CInt(xn.InnerText)
                Case "Item"
                    id = CInt(xn.Attributes("id").InnerText)
                    Dim PT As New SlabReinforcement.SlabPoint
                    For Each xn2 As XmlNode In xn.ChildNodes
                        Select Case xn2.LocalName
                            Case "name"
                                PT.Name = CStr(xn2.InnerText)
                            Case "label"
                                PT.TAG = CStr(xn2.InnerText)
                            Case "x"
                                PT.X = CDbl(xn2.InnerText)
                            Case "y"
                                PT.Y = CDbl(xn2.InnerText)
                            Case "z", "Z"
                                PT.Z = CDbl(xn2.InnerText)
                        End Select
                    Next
                    readList.Add(PT)
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds readArr from count and Item children, placing each new SlabPoint at its id. readArr
    ''' is cleared first, so it stays Nothing if no count element appears; count -1 gives ReDim
    ''' readArr(-1), a zero-length array.
    ''' </summary>
    Public Sub ReadNode3DarrayFromXML(ByRef XmlNode As XmlNode, ByRef readArr() As SlabReinforcement.SlabPoint)
        readArr = Nothing
        Dim count As Integer
        Dim i As Integer = -1
        For Each xn As XmlNode In XmlNode.ChildNodes
            Select Case xn.LocalName
                Case "count"
                    count = CInt(xn.InnerText)
                    ReDim readArr(count)
                Case "Item"
                    i = CInt(xn.Attributes("id").InnerText)
                    ' Each Item replaces any object already in that slot; slots with no Item stay
                    ' Nothing.
                    readArr(i) = New SlabReinforcement.SlabPoint
                    For Each xn2 As XmlNode In xn.ChildNodes
                        Select Case xn2.LocalName
                            Case "name"
                                readArr(i).Name = CStr(xn2.InnerText)
                            Case "label"
                                readArr(i).TAG = CStr(xn2.InnerText)
                            Case "x"
                                readArr(i).X = CDbl(xn2.InnerText)
                            Case "y"
                                readArr(i).Y = CDbl(xn2.InnerText)
                            Case "z"
                                readArr(i).Z = CDbl(xn2.InnerText)
                        End Select
                    Next
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Fills readPt in place from child elements, creating a Node(True) only when readPt is
    ''' Nothing. Fields whose elements are absent keep their current values, so the result can mix
    ''' file data with earlier state.
    ''' </summary>
    Public Sub ReadNodeFromXML(ByRef XmlNode As XmlNode, ByRef readPt As NodeTools.Node)
        If readPt Is Nothing Then
            readPt = New NodeTools.Node(True)
        End If
        For Each xn As XmlNode In XmlNode.ChildNodes
            Select Case xn.LocalName
                Case "name"
                    readPt.Name = CStr(xn.InnerText)
                Case "x"
                    readPt.X = CDbl(xn.InnerText)
                Case "y"
                    readPt.Y = CDbl(xn.InnerText)
                ' Both z and Z are accepted for the same coordinate.
                Case "z", "Z"
                    readPt.Z = CDbl(xn.InnerText)
                Case "label"
                    readPt.TAG = CStr(xn.InnerText)
                Case "IsSurface"
                    readPt.IsSurface = CBool(xn.InnerText)
                Case "Index_Diaphragm_Card"
                    readPt.Index = CInt(xn.InnerText)
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Always replaces readPt with a new SlabPoint before reading, so values from the caller's
    ''' object never carry over.
    ''' </summary>
    Public Sub ReadNode3DFromXML(ByRef XmlNode As XmlNode, ByRef readPt As SlabReinforcement.SlabPoint)
        readPt = New SlabReinforcement.SlabPoint
        For Each xn As XmlNode In XmlNode.ChildNodes
            Select Case xn.LocalName
                Case "name"
                    readPt.Name = CStr(xn.InnerText)
                Case "label"
                    readPt.TAG = CStr(xn.InnerText)
                Case "x"
                    readPt.X = CDbl(xn.InnerText)
                Case "y"
                    readPt.Y = CDbl(xn.InnerText)
                Case "z", "Z"
                    readPt.Z = CDbl(xn.InnerText)
            End Select
        Next
    End Sub
    ''' <summary>
    ''' NodeDx version of ReadNode3DFromXML: a new instance each time, filled from name, label, x, y
    ''' and either z or Z.
    ''' </summary>
    Public Sub ReadNode3DXFromXML(ByRef XmlNode As XmlNode, ByRef readPt As NodeDx)
        readPt = New NodeDx
        For Each xn As XmlNode In XmlNode.ChildNodes
            Select Case xn.LocalName
                Case "name"
                    readPt.Name = CStr(xn.InnerText)
                Case "label"
                    readPt.Tag = CStr(xn.InnerText)
                Case "x"
                    readPt.x = CDbl(xn.InnerText)
                Case "y"
                    readPt.y = CDbl(xn.InnerText)
                Case "z", "Z"
                    readPt.z = CDbl(xn.InnerText)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Reads the layout of WriteBoolean2ArrayToXML from sibling nodes. The array is allocated when
    ''' countJ is seen, using the countI read before it, so countI must precede countJ, as the
    ''' writer emits them. With either bound negative, readArr is left untouched. Each Item sets the
    ''' cell named by its countI and countJ children.
    ''' </summary>
    Public Sub ReadBoolean2ArrayXML(ByRef XmlNodeList As XmlNodeList, ByRef readArr(,) As Boolean)
        Dim countI As Integer
        Dim countJ As Integer
        Dim iindex As Integer
        Dim jindex As Integer
        For Each xn1 As XmlNode In XmlNodeList

            Select Case xn1.LocalName
                Case "countI"
                    countI = CInt(xn1.InnerText)
                Case "countJ"
                    countJ = CInt(xn1.InnerText)
                    If (countI >= 0 = True) And (countJ >= 0 = True) Then
                        ReDim readArr(countI, countJ)
                    End If
                Case "Item"

                    ' iindex and jindex persist across Items, so each Item's value must follow its
                    ' own coordinate children, which is the order the writer uses.
                    For Each xn2 As XmlNode In xn1.ChildNodes
                        Select Case xn2.LocalName
                            Case "countI"
                                iindex = CInt(xn2.InnerText)
                            Case "countJ"
                                jindex = CInt(xn2.InnerText)
                            Case "value"
                                readArr(iindex, jindex) = CBool(xn2.InnerText)
                        End Select
                    Next
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Double version of ReadBoolean2ArrayXML with the same ordering rules: countI before countJ,
    ''' and coordinates before value.
    ''' </summary>
    Public Sub ReadDouble2ArrayXML(ByRef XmlNodeList As XmlNodeList, ByRef readArr(,) As Double)
        Dim countI As Integer
        Dim countJ As Integer
        Dim iindex As Integer
        Dim jindex As Integer
        For Each xn1 As XmlNode In XmlNodeList

            Select Case xn1.LocalName
                Case "countI"
                    countI = CInt(xn1.InnerText)
                Case "countJ"
                    countJ = CInt(xn1.InnerText)
                    If (countI >= 0 = True) And (countJ >= 0 = True) Then
                        ReDim readArr(countI, countJ)
                    End If
                Case "Item"

                    For Each xn2 As XmlNode In xn1.ChildNodes
                        Select Case xn2.LocalName
                            Case "countI"
                                iindex = CInt(xn2.InnerText)
                            Case "countJ"
                                jindex = CInt(xn2.InnerText)
                            Case "value"
                                readArr(iindex, jindex) = CDbl(xn2.InnerText)
                        End Select
                    Next
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Integer version of the same two-dimensional reader, with the same ordering rules.
    ''' </summary>
    Public Sub ReadInteger2ArrayXML(ByRef XmlNodeList As XmlNodeList, ByRef readArr(,) As Integer)
        Dim countI As Integer
        Dim countJ As Integer
        Dim iindex As Integer
        Dim jindex As Integer
        For Each xn1 As XmlNode In XmlNodeList

            Select Case xn1.LocalName
                Case "countI"
                    countI = CInt(xn1.InnerText)
                Case "countJ"
                    countJ = CInt(xn1.InnerText)
                    If (countI >= 0 = True) And (countJ >= 0 = True) Then
                        ReDim readArr(countI, countJ)
                    End If
                Case "Item"

                    For Each xn2 As XmlNode In xn1.ChildNodes
                        Select Case xn2.LocalName
                            Case "countI"
                                iindex = CInt(xn2.InnerText)
                            Case "countJ"
                                jindex = CInt(xn2.InnerText)
                            Case "value"
                                readArr(iindex, jindex) = CInt(xn2.InnerText)
                        End Select
                    Next
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Reads the layout of WriteBooleanArrayToXM. readArr is cleared, allocated to count + 1 slots
    ''' on a non-negative count, and then each Item's value goes to the index in its id attribute.
    ''' For example, count 2 gives three slots, while count -1 leaves readArr as Nothing.
    ''' </summary>
    Public Sub ReadBooleanArrayFromXML(ByRef XmlNode As XmlNode, ByRef readArr() As Boolean)
        Dim count As Integer = -1
        Dim index As Integer

        readArr = Nothing

        For Each xn1 As XmlNode In XmlNode.ChildNodes
            Select Case xn1.LocalName

                Case "count"
                    count = CInt(xn1.InnerText)
                    If count >= 0 Then ReDim readArr(count)
                Case "Item"
                    index = CInt(xn1.Attributes("id").InnerText)
                    For Each xn2 As XmlNode In xn1.ChildNodes
                        Select Case xn2.LocalName
                            Case "value"
                                readArr(index) = CBool(xn2.InnerText)
                        End Select
                    Next
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Appends each Item's value in document order. The count and id values are parsed but ignored
    ''' for placement, so ids do not reorder the list.
    ''' </summary>
    Public Sub ReadIntegerListFromXML(ByRef XmlNode As XmlNode, ByRef readList As List(Of Integer))
        ' readList must be an existing list, because Clear is called on it before any check.
        readList.Clear()
        Dim count As Integer
        Dim index As Integer

        For Each xn1 As XmlNode In XmlNode.ChildNodes
            Select Case xn1.LocalName
                Case "count"
                    count = CInt(xn1.InnerText)
                Case "Item"
                    index = CInt(xn1.Attributes("id").InnerText)
                    For Each xn2 As XmlNode In xn1.ChildNodes
                        Select Case xn2.LocalName
                            Case "value"
                                Dim i1 As Integer = CInt(xn2.InnerText)
                                readList.Add(i1)
                        End Select
                    Next
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Same order-based reading for doubles; readList must not be Nothing.
    ''' </summary>
    Public Sub ReadDoubleListFromXML(ByRef XmlNode As XmlNode, ByRef readList As List(Of Double))
        readList.Clear()
        Dim count As Integer
        Dim index As Integer


        For Each xn1 As XmlNode In XmlNode.ChildNodes
            Select Case xn1.LocalName
                Case "count"
                    count = CInt(xn1.InnerText)
                Case "Item"
                    index = CInt(xn1.Attributes("id").InnerText)
                    For Each xn2 As XmlNode In xn1.ChildNodes
                        Select Case xn2.LocalName
                            Case "value"

                                Dim i1 As Double = CDbl(xn2.InnerText)
                                readList.Add(i1)
                        End Select
                    Next
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Boolean version of the list readers; CBool parses the True and False text that
    ''' WriteBooleanListToXML writes. readList must not be Nothing.
    ''' </summary>
    Public Sub ReadBooleanListFromXML(ByRef XmlNode As XmlNode, ByRef readList As List(Of Boolean))
        readList.Clear()
        Dim count As Integer
        Dim index As Integer


        For Each xn1 As XmlNode In XmlNode.ChildNodes
            Select Case xn1.LocalName
                Case "count"
                    count = CInt(xn1.InnerText)
                Case "Item"
                    index = CInt(xn1.Attributes("id").InnerText)
                    For Each xn2 As XmlNode In xn1.ChildNodes
                        Select Case xn2.LocalName
                            Case "value"
                                Dim i1 As Boolean = CBool(xn2.InnerText)
                                readList.Add(i1)
                        End Select
                    Next
            End Select
        Next

    End Sub
    ''' <summary>
    ''' Integer version of ReadBooleanArrayFromXML: cleared to Nothing, sized by count, and filled
    ''' by Item id.
    ''' </summary>
    Public Sub ReadIntegerArrayFromXML(ByRef XmlNode As XmlNode, ByRef readArr() As Integer)
        Dim count As Integer = -1
        Dim index As Integer
        readArr = Nothing

        For Each xn1 As XmlNode In XmlNode.ChildNodes
            Select Case xn1.LocalName
                Case "count"
                    count = CInt(xn1.InnerText)
                    If count >= 0 Then ReDim readArr(count)
                Case "Item"
                    index = CInt(xn1.Attributes("id").InnerText)
                    For Each xn2 As XmlNode In xn1.ChildNodes
                        Select Case xn2.LocalName
                            Case "value"
                                readArr(index) = CInt(xn2.InnerText)
                        End Select
                    Next
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Double version of the same array reader. It is also used for the nested Z arrays of
    ''' NodeWithLayers, where count -1 leaves Z as Nothing.
    ''' </summary>
    Public Sub ReadDoubleArrayFromXML(ByRef XmlNode As XmlNode, ByRef readArr() As Double)
        Dim count As Integer = -1
        Dim index As Integer
        readArr = Nothing

        For Each xn1 As XmlNode In XmlNode.ChildNodes
            Select Case xn1.LocalName
                Case "count"
                    count = CInt(xn1.InnerText)
                    If count >= 0 Then ReDim readArr(count)
                Case "Item"
                    index = CInt(xn1.Attributes("id").InnerText)
                    For Each xn2 As XmlNode In xn1.ChildNodes
                        Select Case xn2.LocalName
                            Case "value"
                                readArr(index) = CDbl(xn2.InnerText)
                        End Select
                    Next
            End Select
        Next
    End Sub
    ''' <summary>
    ''' String version of the list readers. Values are taken as InnerText with no conversion, and
    ''' readList must not be Nothing.
    ''' </summary>
    Public Sub ReadStringListFromXML(ByRef XmlNode As XmlNode, ByRef readList As List(Of String))
        readList.Clear()
        Dim count As Integer
        Dim index As Integer

        For Each xn1 As XmlNode In XmlNode.ChildNodes
            Select Case xn1.LocalName
                Case "count"
                    count = CInt(xn1.InnerText)
                Case "Item"
                    index = CInt(xn1.Attributes("id").InnerText)
                    For Each xn2 As XmlNode In xn1.ChildNodes
                        Select Case xn2.LocalName
                            Case "value"
                                Dim i1 As String = xn2.InnerText
                                readList.Add(i1)
                        End Select
                    Next
            End Select
        Next
    End Sub

#End Region

End Module
