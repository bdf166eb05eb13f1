''' <summary>
''' Keeps a list of entries, each holding a type code, a reference, a tag and a steel beam section.
''' Tags are decimal strings drawn from one shared counter, and the list operations find entries by
''' tag. Lists go to and from XML, and the counter is saved and restored with them so that tags
''' issued after a reload continue from the saved value. Weight is the section area times a density,
''' chosen by type code and looked up in the project, then scaled by a unit-system divisor.
''' </summary>
Module PageCache
    Public Class Entry
        ''' <summary>
        ''' Shared by every Entry and starting at -1, so the first tag issued is "0".
        ''' </summary>
        Public Shared _nextTagIndex As Integer = -1
        Sub New(Optional assignTag As Boolean = False)
            TYPE = 0
            Reference = ""
            TAG = ""
            Section.Type = 1
            ' Only entries built with True draw a tag; the rest keep an empty TAG.
            If assignTag Then
                TAG = GetNextTag()
            End If
        End Sub
        ''' <summary>
        ''' Each copy keeps its source's tag, so both lists then hold entries with the same tags,
        ''' and the tag lookups return the first match in whichever list they search.
        ''' </summary>
        Public Shared Function CloneList(ByRef source As List(Of Entry)) As List(Of Entry)
            Dim result As New List(Of Entry)

            For Each item In source
                result.Add(item.Clone(True))
            Next
            Return result
        End Function
        Public Function Clone(keepTag As Boolean) As Entry
            ' With keepTag True the constructor draws a fresh tag and advances the shared counter,
            ' and that tag is then overwritten below; with False the clone's TAG is empty.
            Dim result As New Entry(keepTag)
            result.TYPE = Me.TYPE
            result.Reference = Me.Reference
            result.Section = Me.Section
            If keepTag Then
                result.TAG = Me.TAG
            End If
            Return result

        End Function
        Public Shared Function GetNextTag() As String
            ' Increment first, then convert: from -1 the first call yields "0" and the next yields
            ' "1".
            _nextTagIndex += 1
            Return "" & _nextTagIndex
        End Function

        Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional GENNAME As String = "UtilitySection")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)

            w.WriteElementString("TYPE", TYPE)
            w.WriteElementString("Normtip", "Normtip")
            w.WriteElementString("TAG", TAG)
            Call SteelBeamXml.WriteSteelBeamToXML(Section, w, TextDecoder.Decode("", 63529), TextDecoder.Decode("", 57503))

            w.WriteEndElement()

        End Sub
        Sub ReadXML(ByRef nodes As Xml.XmlNodeList)
            ' Children are matched by local name; unrecognised names are skipped, and CInt throws
            ' if TYPE is not numeric.
            For Each Node As Xml.XmlNode In nodes
                Dim Name As String = Node.LocalName
                Select Case Name
                    Case "TYPE"
                        TYPE = CInt(Node.InnerText)
                    Case "Normtip"
                        Reference = Node.InnerText
                    Case "TAG"
                        TAG = Node.InnerText
                    Case "SteelBeam"
                        Call SteelBeamXml.ReadSteelBeamFromXML(Me.Section, Node)
                End Select
            Next
        End Sub

        Public Shared Sub WriteXMLlist(ByRef writer As Xml.XmlWriter, ByRef list As List(Of Entry), Optional ByRef elementName As String = "UtilitySectionList")
            writer.WriteStartElement(elementName)
            writer.WriteAttributeString("ID", "UniqueList")
            ' The counter is written before the items, and ReadXMLlist restores it whenever it
            ' meets this element.
            writer.WriteElementString("UniqueCounter", Entry._nextTagIndex)
            Dim i As Integer

            If list IsNot Nothing Then
                i = -1
                For Each p In list
                    i += 1
                    ' Each item's ID is its position as text, starting at "0"; ReadXMLlist does
                    ' not read it back.
                    p.WriteToXML(writer, i, "UtilitySection")
                Next
            End If
            writer.WriteEndElement()
        End Sub
        Public Shared Sub ReadXMLlist(ByRef nodes As Xml.XmlNodeList, ByRef list As List(Of Entry))
            ' Always replaces the caller's list, so it ends up holding only what was read.
            list = New List(Of Entry)
            For Each Node As Xml.XmlNode In nodes
                Dim Name As String = Node.LocalName
                Select Case Name
                    Case "UniqueCounter"
                        Entry._nextTagIndex = CInt(Node.InnerText)
                    Case "UtilitySection"
                        Dim t As New Entry(False)
                        t.ReadXML(Node.ChildNodes)
                        list.Add(t)
                End Select
            Next

        End Sub
        Public Shared Function ReturnFromTag(ByRef list As List(Of Entry), ByRef tag As String) As Entry
            If list Is Nothing Then Return Nothing
            For Each p As Entry In list
                If p.TAG = tag Then Return p
            Next
            Return Nothing
        End Function
        Public Shared Function ReturnFromTag(ByRef list As Entry(), ByRef tag As String) As Entry
            If list Is Nothing Then Return Nothing
            For Each p As Entry In list
                If p.TAG = tag Then Return p
            Next

            Return Nothing
        End Function
        ''' <summary>
        ''' Returns -1 both for a Nothing list and when no entry has the tag.
        ''' </summary>
        Public Shared Function ReturnIndexFromTag(ByRef list As List(Of Entry), ByRef tag As String) As Integer
            If list Is Nothing Then Return -1
            For I = 0 To list.Count - 1
                If list(I).TAG = tag Then Return I
            Next
            Return -1
        End Function
        Public Function ReturnWeight(ByRef project As CountryLookup.ProjectModel) As Double
            Dim area, density As Double
            area = Me.Section.A
            ' Any TYPE other than 0 or 1 leaves density at 0, so the weight comes out as 0.
            Select Case Me.TYPE
                Case 0
                    density = project.Steel(0).g
                Case 1
                    Dim index As Integer = MaterialData.Material.ReturnIndexFromTag(project.Materials, Me.Reference)
                    ' A negative index means the reference matched no material, so a value from
                    ' project data is used instead.
                    If index >= 0 Then
                        density = project.Materials(index).ReferenceValue
                    Else
                        density = project.DesignSections(0).Water(0).Height * project.GeneralInfo.v * BinaryResources.GetDouble(248)
                    End If
            End Select

            ' Unit system 1 divides by a fixed constant; any other value divides by GeneralInfo.z
            ' raised to a stored power.
            If project.GeneralInfo.UnitSystem = 1 Then
                Return area * density / BinaryResources.GetDouble(305)
            Else
                Return area * density / project.GeneralInfo.z ^ BinaryResources.GetDouble(11)
            End If
        End Function
        Public Function ReturnThermalExpansionCoefficient(ByRef materialIndex As Integer) As Double
            ' Only index 1 selects the first value; every other index, including 0, gets the
            ' second. The entry's own fields play no part.
            If materialIndex = 1 Then Return BinaryResources.GetDouble(238) Else Return BinaryResources.GetDouble(3059)
        End Function

        ''' <summary>
        ''' Type code: 0 takes density from the first steel entry, and 1 takes it from the material
        ''' named by Reference.
        ''' </summary>
        Public TYPE As Integer
        Public Reference As String
        Public Section As SteelBeamXml.SteelBeamSection
        Public TAG As String

    End Class

End Module
