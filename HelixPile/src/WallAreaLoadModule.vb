''' <summary>
''' Holds named wall area loads, each with a comment and an AreaLoad, and copies them deeply through
''' Clone and CloneList. Unit changes are passed on to the load. WriteXMLlist wraps every item in
''' one list element, and each item is written by WriteToXML with an ID attribute. ReadXMLlist takes
''' the child nodes of such an element, clears the target list, and rebuilds items through ReadXML.
''' ReturnFromMatchingTags filters a list by exact name and comment.
''' </summary>
Friend Module WallAreaLoadModule

    Public Class WallAreaLoadItem

        Public Name As String
        Public Comment As String
        Public Load As AreaLoads.AreaLoad

        Public Sub New()
            Me.Load = New AreaLoads.AreaLoad
        End Sub

        ''' <summary>
        ''' Strings are copied and the load is cloned through Load.Clone. This relies on Load being
        ''' set, which the constructor ensures.
        ''' </summary>
        Public Function Clone() As WallAreaLoadItem
            Return New WallAreaLoadItem() With {
                .Name = Name,
                .Comment = Me.Comment,
                .Load = Me.Load.Clone()
            }
        End Function

        ''' <summary>
        ''' Clones every item in order into a new list, and an empty input gives an empty list.
        ''' Items in the result are never shared with the input.
        ''' </summary>
        Public Shared Function CloneList(ByRef _Input As List(Of WallAreaLoadItem)) As List(Of WallAreaLoadItem)
            Dim tmp As New List(Of WallAreaLoadItem)
            For Each uls As WallAreaLoadItem In _Input
                tmp.Add(uls.Clone)
            Next
            Return tmp
        End Function

        Public Sub ModifyUnits(ByVal u As UnitConversions.UnitConversion, ByVal DoRound As Boolean)
            Me.Load.ModifyUnits(u, DoRound)
        End Sub

        Public Shared Sub WriteXMLlist(ByRef _xmlw As Xml.XmlWriter, ByRef _Name As String, ByRef _list As List(Of WallAreaLoadItem))
            _xmlw.WriteStartElement(_Name)
            _xmlw.WriteAttributeString(TextDecoder.Decode("", 63443), TextDecoder.Decode("", 60127))
            ' The index starts at -1 and grows by a resource step on each item. It is passed on as
            ' the item's string ID.
            Dim itemIndex As Integer = -1
            For Each item As WallAreaLoadItem In _list
                itemIndex += BinaryResources.GetInt(0)
                item.WriteToXML(_xmlw, itemIndex, TextDecoder.Decode("", 59135))
            Next
            _xmlw.WriteEndElement()
        End Sub

        Public Shared Sub ReadXMLlist(ByRef _ln As Xml.XmlNodeList, ByRef _newlist As List(Of WallAreaLoadItem))
            ' The target list is cleared first, so its old contents are lost even when no node
            ' matches. Nodes with any other LocalName are ignored.
            _newlist.Clear()
            For Each xlm As Xml.XmlNode In _ln
                Select Case xlm.LocalName
                    Case TextDecoder.Decode("", 57878)
                        Dim tmp As New WallAreaLoadItem
                        tmp.ReadXML(xlm.ChildNodes)
                        _newlist.Add(tmp)
                End Select
            Next
        End Sub

        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByVal ID As String,
                              Optional ByVal GENNAME As String = "WallAreaLoad3D")

            w.WriteStartElement(GENNAME)
            w.WriteAttributeString(TextDecoder.Decode("", 59316), ID)
            w.WriteElementString(TextDecoder.Decode("", 59850), Name)
            w.WriteElementString(TextDecoder.Decode("", 62153), Me.Comment)
            ' A Nothing Load is simply not written. Reading such an item back leaves the default
            ' Load created by the constructor.
            If Me.Load IsNot Nothing Then
                Me.Load.WriteToXml(w, TextDecoder.Decode("", 61734))
            End If
            w.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Only fields whose elements appear are set, and missing elements keep their current
        ''' values. Load is replaced by a new instance read from its node.
        ''' </summary>
        Public Sub ReadXML(ByRef nodes As Xml.XmlNodeList)
            For Each xlm As Xml.XmlNode In nodes
                Select Case xlm.LocalName
                    Case TextDecoder.Decode("", 60329)
                        Me.Name = xlm.InnerText
                    Case TextDecoder.Decode("", 57719)
                        Me.Comment = xlm.InnerText
                    ' Sets UnitConversions.ApplyScaleFactor to True only when the marker file
                    ' exists in UnitConversions.ProjectFolder. It never sets the flag to False, so
                    ' a True value set earlier stays.
                    Case TextDecoder.Decode("", 58199)
                        Me.Load = New AreaLoads.AreaLoad
                        Me.Load.ReadFromXML(xlm)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Returns the matching items themselves rather than clones, so changes affect the source
        ''' list's items. And evaluates both comparisons, and no match gives an empty list.
        ''' </summary>
        Public Shared Function ReturnFromMatchingTags(ByRef tagName As String, ByRef tagComment As String,
                                                      ByRef _List As List(Of WallAreaLoadItem)) As List(Of WallAreaLoadItem)
            Dim tmp As New List(Of WallAreaLoadItem)
            For Each ls As WallAreaLoadItem In _List
                If ls.Name = tagName And ls.Comment = tagComment Then
                    tmp.Add(ls)
                End If
            Next
            Return tmp
        End Function

    End Class
End Module
