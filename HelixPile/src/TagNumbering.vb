''' <summary>
''' Keeps three running counters that build tags for supports, support elements and heel blocks in a
''' SummaryTableBuilder.DesignSection, and finds section items by tag. A counter starts at -1 and is
''' advanced before its tag is read, so callers advance first and then call the matching
''' ReturnCurrent function. Duplicate support tags are renamed using the support element counter.
''' The counters round-trip through XML: writeToXMLString wraps WriteToXML in an outer element, and
''' readXMLString loads the text and hands the matching nodes to ReadFromXML.
''' </summary>
Module TagNumbering
#Region "Support"
    Public Class TagCounters
        ''' <summary>
        ''' Each counter holds the number used in the latest tag of its kind; -1 means it has not
        ''' been advanced on this instance yet.
        ''' </summary>
        Public SupportTagCounter As Integer = -1, HeelBlockTagCounter As Integer = -1, SupportElementTagCounter As Integer = -1
        ''' <summary>
        ''' Copies all three counters into a new instance, so the copy can be advanced without
        ''' touching this one.
        ''' </summary>
        Public Function Clone() As TagNumbering.TagCounters
            Return New TagNumbering.TagCounters() With {.HeelBlockTagCounter = HeelBlockTagCounter, .SupportTagCounter = SupportTagCounter, .SupportElementTagCounter = SupportElementTagCounter}
        End Function
        ''' <summary>
        ''' Advances the support counter by the step read from BinaryResources; the tag itself is
        ''' built afterwards by ReturnCurrentSupportTag.
        ''' </summary>
        Public Function SetNextTagSupport() As Integer
            SupportTagCounter += BinaryResources.GetInt(0)
        End Function
        ''' <summary>
        ''' Same pattern as SetNextTagSupport, for the heel block counter.
        ''' </summary>
        Public Function SetNextTagHeelBlock() As Integer
            HeelBlockTagCounter += BinaryResources.GetInt(0)
        End Function
        ''' <summary>
        ''' Same pattern again, for the support element counter.
        ''' </summary>
        Public Function SetNextTagSupportElement() As Integer
            SupportElementTagCounter += BinaryResources.GetInt(0)
        End Function
        ''' <summary>
        ''' Joins a decoded prefix with the counter as it stands, without advancing it; called
        ''' before any advance it yields the prefix followed by -1.
        ''' </summary>
        Public Function ReturnCurrentSupportTag() As String
            Return TextDecoder.Decode("", 63282) & CStr(SupportTagCounter)
        End Function
        Public Function ReturnCurrentSupportElementTag() As String
            Return TextDecoder.Decode("", 63030) & CStr(SupportElementTagCounter)
        End Function
        Public Function ReturnCurrentHeelBlockTag() As String
            Return TextDecoder.Decode("", 63447) & CStr(HeelBlockTagCounter)
        End Function
        Public Sub SetLastSupportTagAndIndex(ByRef section As SummaryTableBuilder.DesignSection)
            ' The entry at Count minus the BinaryResources step is tagged, so the section must
            ' already hold that entry when this runs.
            Dim lastIndex As Integer = section.Supports2.Count - BinaryResources.GetInt(0)
            SetNextTagSupport()
            section.Supports2(lastIndex).Tag = ReturnCurrentSupportTag()
        End Sub
        ''' <summary>
        ''' Advances and formats in one call, with a prefix from a different Decode argument than
        ''' ReturnCurrentSupportElementTag uses.
        ''' </summary>
        Public Function ReturnSetNextSupportElementTag() As String
            SupportElementTagCounter += BinaryResources.GetInt(0)
            Return TextDecoder.Decode("", 61339) & CStr(SupportElementTagCounter)
        End Function
        ''' <summary>
        ''' Advances the heel block counter and returns the new tag; nothing is written into the
        ''' section.
        ''' </summary>
        Public Function SetLastHeelBlockTagAndIndex(ByRef section As SummaryTableBuilder.DesignSection) As String
            SetNextTagHeelBlock()
            Return ReturnCurrentHeelBlockTag()
        End Function
        ''' <summary>
        ''' Returns the first support whose tag matches ignoring case, or Nothing for an empty list
        ''' or no match; the loop converts each item to SoilReinforcement.Support.
        ''' </summary>
        Public Function ReturnSupportFromTag(ByRef section As SummaryTableBuilder.DesignSection, ByRef tag As String) As Object
            If section.Supports2.Count = 0 Then Return Nothing
            For Each item As SoilReinforcement.Support In section.Supports2
                If item.Tag.ToUpper = tag.ToUpper Then
                    Return item
                End If
            Next
            Return Nothing
        End Function
        Public Sub AdjustAllSupportTagAndCounterIfNotUnique(ByRef section As SummaryTableBuilder.DesignSection)
            If section.Supports2.Count <= BinaryResources.GetInt(0) Then Exit Sub
            ' Walks Supports2 from the back toward the front; each entry's Tag is passed by
            ' reference, so a rename made by the called method lands on that argument.
            For index = section.Supports2.Count - BinaryResources.GetInt(0) To BinaryResources.GetInt(1) Step -1
                AdjustSupportTagAndCounterIfNotUnique(section, section.Supports2(index).Tag)
            Next
        End Sub
        Public Sub AdjustSupportTagAndCounterIfNotUnique(ByRef section As SummaryTableBuilder.DesignSection, ByRef tag As String)
            ' The tag list is rebuilt on every call, so renames made for entries checked earlier
            ' in the walk are seen here.
            Dim tags As New List(Of String)
            For Each support In section.Supports2
                tags.Add(support.Tag)
            Next
            ' List.Contains uses exact string equality, unlike the ToUpper comparisons in the
            ' lookup functions.
            If tags.Contains(tag) Then
                ' The tally starts from one BinaryResources entry and grows by another per match;
                ' when it ends equal to that per-match step the tag is left unchanged.
                Dim matchCount = BinaryResources.GetInt(1)
                For Each existingTag In tags
                    If existingTag = tag Then matchCount += BinaryResources.GetInt(0)
                Next
                If matchCount = BinaryResources.GetInt(0) Then Exit Sub
                Dim newTag = tag
                ' Keeps advancing the support element counter until the generated tag is absent
                ' from the snapshot; the snapshot itself is never updated with the new tag.
                Do While tags.Contains(newTag)
                    SupportElementTagCounter += BinaryResources.GetInt(0)
                    newTag = TextDecoder.Decode("", 57991) & CStr(SupportElementTagCounter)
                Loop
                tag = newTag
            End If
        End Sub
        ''' <summary>
        ''' Same lookup as ReturnSupportFromTag over DistributedLoads, with each item converted to
        ''' TunnelData.TunnelModel.
        ''' </summary>
        Public Function ReturnTunnelInstanceFromTag(ByRef section As SummaryTableBuilder.DesignSection, ByRef tag As String) As Object
            If section.DistributedLoads.Count = 0 Then Return Nothing
            For Each item As TunnelData.TunnelModel In section.DistributedLoads
                If item.Tag.ToUpper = tag.ToUpper Then
                    Return item
                End If
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' Tests the prefixes in order with case-sensitive StartsWith and returns the code for the
        ''' first match, or -1; the second prefix comes from the same Decode call used when renaming
        ''' duplicate supports, so renamed tags fall in that branch.
        ''' </summary>
        Public Shared Function ItemTypeFromTag(ByRef tag As String) As Integer
            If tag.StartsWith(TextDecoder.Decode("", 58062)) Then
                Return BinaryResources.GetInt(33)
            ElseIf tag.StartsWith(TextDecoder.Decode("", 57991)) Then
                Return BinaryResources.GetInt(34)
            ElseIf tag.StartsWith(TextDecoder.Decode("", 59508)) Then
                Return BinaryResources.GetInt(35)
            ElseIf tag.StartsWith(TextDecoder.Decode("", 62444)) Then
                Return BinaryResources.GetInt(36)
            End If
            Return -1
        End Function
        ''' <summary>
        ''' Same lookup over Surcharges2, with each item converted to
        ''' SupportElements.SupportElement.
        ''' </summary>
        Public Function ReturnSupportElementFromTag(ByRef section As SummaryTableBuilder.DesignSection, ByRef tag As String) As Object
            If section.Surcharges2.Count = 0 Then Return Nothing
            For Each item As SupportElements.SupportElement In section.Surcharges2
                If item.Tag.ToUpper = tag.ToUpper Then
                    Return item
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Writes one element carrying an attribute and the three counters as children, in the
        ''' order support, support element, heel block; the caller owns the writer and any enclosing
        ''' elements.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter)

            w.WriteStartElement(TextDecoder.Decode("", 63460)) 'Writes the root element.
            w.WriteAttributeString(TextDecoder.Decode("", 63110), TextDecoder.Decode("", 61262))
            w.WriteElementString(TextDecoder.Decode("", 59383), CStr(SupportTagCounter))
            w.WriteElementString(TextDecoder.Decode("", 62413), CStr(SupportElementTagCounter))
            w.WriteElementString(TextDecoder.Decode("", 63704), CStr(HeelBlockTagCounter))

            w.WriteEndElement()

        End Sub
        ''' <summary>
        ''' Sets a counter for each node whose local name matches one of three names and ignores the
        ''' rest; CInt throws on non-numeric text, which readXMLString catches.
        ''' </summary>
        Public Sub ReadFromXML(ByRef nodes As System.Xml.XmlNodeList)
            For Each node As Xml.XmlNode In nodes
                Select Case node.LocalName
                    Case TextDecoder.Decode("", 61800)
                        SupportTagCounter = CInt(node.InnerText)
                    Case TextDecoder.Decode("", 59850)
                        SupportElementTagCounter = CInt(node.InnerText)
                    Case TextDecoder.Decode("", 57865)
                        HeelBlockTagCounter = CInt(node.InnerText)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Returns the XML text, or an empty string if any step throws, so callers should treat an
        ''' empty result as failure.
        ''' </summary>
        Public Shared Function writeToXMLString(ByRef counters As TagNumbering.TagCounters) As String
            Dim builder As New Text.StringBuilder
            Try
                Dim settings As New System.Xml.XmlWriterSettings
                settings.Indent = CBool(BinaryResources.GetInt(0))
                settings.IndentChars = TextDecoder.Decode("", 57761)
                settings.Encoding = New Text.UTF8Encoding
                Dim ws As System.Xml.XmlWriter = Xml.XmlWriter.Create(builder, settings)
                ws.WriteStartElement(TextDecoder.Decode("", 61666))
                ws.WriteAttributeString(TextDecoder.Decode("", 57943), TextDecoder.Decode("", 58197))
                counters.WriteToXML(ws)
                ws.WriteEndElement()

                ' Flushing and closing before reading the builder ensures all buffered output has
                ' reached it.
                ws.Flush()

                ws.Close()
            Catch ex As Exception
                Return ""
            End Try
            Return builder.ToString
        End Function
        Public Shared Function readXMLString(ByRef xmlText As String, ByRef counters As TagNumbering.TagCounters) As Boolean
            ' counters is replaced first, so after a failure the caller holds -1 defaults or
            ' whatever was read before the error.
            counters = New TagNumbering.TagCounters
            Try
                Dim ws As System.Xml.XmlReader = Xml.XmlReader.Create(New IO.StringReader(xmlText))
                Dim document As New Xml.XmlDocument
                document.Load(ws)
                Dim nodes As Xml.XmlNodeList
                ' Only nodes picked by this XPath query are examined; ReadFromXML receives the
                ' children of the inner matching node, two levels below them.
                nodes = document.SelectNodes(TextDecoder.Decode("", 59145))

                For Each node As Xml.XmlNode In nodes
                    Select Case node.LocalName
                        Case TextDecoder.Decode("", 58391)
                            For Each childNode As Xml.XmlNode In node.ChildNodes
                                Select Case childNode.LocalName
                                    Case TextDecoder.Decode("", 60059)
                                        counters.ReadFromXML(childNode.ChildNodes)
                                End Select
                            Next
                    End Select
                Next

                ws.Close()
            Catch ex As Exception
                ' Failure and success return distinct BinaryResources entries converted with
                ' CBool.
                Return CBool(BinaryResources.GetInt(1))
            End Try
            Return CBool(BinaryResources.GetInt(0))
        End Function
    End Class
#End Region

End Module
