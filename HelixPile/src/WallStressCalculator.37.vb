Imports DevExpress.Utils.Helpers
Imports DevExpress.Utils.Text.Internal
Imports System.Xml
Imports System.IO

Partial Module WallStressCalculator
    Partial Public Class WallData
        ''' <summary>
        ''' Serializes FootingPiles to an XML string in memory, with each pile writing its own
        ''' element. Any exception returns an empty string instead of partial XML.
        ''' </summary>
        Function writePilesXMLString() As String
            Dim xmlString As New Text.StringBuilder
            Try
                Dim settings As New XmlWriterSettings
                settings.Indent = True
                settings.IndentChars = ""
                settings.Encoding = New Text.UTF8Encoding()
                Dim writer As XmlWriter = XmlWriter.Create(xmlString, settings)
                writer.WriteStartElement("")
                writer.WriteAttributeString("", UnitConversions.MyVersion)
                For i As Integer = 0 To FootingPiles.Count - 1
                    FootingPiles.Item(i).WriteToXML(writer)
                Next
                writer.WriteEndElement()
                ' The writer is flushed and closed before ToString is called, so all buffered
                ' output has reached the StringBuilder.
                writer.Flush()
                writer.Close()
            Catch ex As Exception
                Return ""
            End Try
            Return xmlString.ToString
        End Function

        ''' <summary>
        ''' Parses the XML text and rebuilds FootingPiles from the selected nodes, returning True on
        ''' success. A load failure returns False before the list is cleared, so the existing piles
        ''' are kept. A failure while reading a pile leaves only the piles added so far.
        ''' </summary>
        Function readXMLString(ByRef xmlText As String) As Boolean

            Try
                Dim xmlFile As XmlReader
                xmlFile = XmlReader.Create(New IO.StringReader(xmlText), Nothing)
                Dim doc As XmlDocument = New XmlDocument()
                doc.Load(xmlFile)
                Dim nodeList As XmlNodeList
                nodeList = doc.SelectNodes("")
                ' The list is cleared only after doc.Load succeeds, so malformed text cannot empty
                ' it.
                FootingPiles.Clear()
                For Each node As XmlNode In nodeList
                    Select Case node.LocalName
                        Case ""
                            For Each child As XmlNode In node.ChildNodes
                                Select Case child.LocalName
                                    Case ""
                                        Dim Pl As New FootingModule.FootingPile
                                        Pl.ReadFromXML(child)
                                        FootingPiles.Add(Pl)
                                End Select
                            Next
                    End Select
                Next
                xmlFile.Close()
            Catch ex As Exception
                Return False
            End Try
            Return True
        End Function
        ''' <summary>
        ''' Serializes InfillZones the same way as the pile writer, passing each zone its position
        ''' in the list.
        ''' </summary>
        Function WriteInfillZonesXMLstring() As String
            Dim xmlString As New Text.StringBuilder
            Try
                Dim settings As New XmlWriterSettings
                settings.Indent = True
                settings.IndentChars = ""
                settings.Encoding = New Text.UTF8Encoding()
                Dim writer As XmlWriter = XmlWriter.Create(xmlString, settings)
                writer.WriteStartElement("")
                writer.WriteAttributeString("", UnitConversions.MyVersion)
                For i As Integer = 0 To InfillZones.Count - 1
                    InfillZones(i).WriteToXML(writer, i)
                Next
                writer.WriteEndElement()
                writer.Flush()
                writer.Close()
            Catch ex As Exception
                Return ""
            End Try
            Return xmlString.ToString
        End Function

        ''' <summary>
        ''' Rebuilds InfillZones from XML text in the same way as the pile reader, and returns False
        ''' when parsing fails.
        ''' </summary>
        Function readXMLStringInfillZones(ByRef xmlText As String) As Boolean

            Try
                Dim xmlFile As XmlReader
                xmlFile = XmlReader.Create(New IO.StringReader(xmlText), Nothing)
                Dim doc As XmlDocument = New XmlDocument()
                doc.Load(xmlFile)
                Dim nodeList As XmlNodeList
                nodeList = doc.SelectNodes("")
                InfillZones.Clear()
                For Each node As XmlNode In nodeList
                    Select Case node.LocalName
                        Case ""
                            For Each child As XmlNode In node.ChildNodes
                                Select Case child.LocalName
                                    Case ""
                                        Dim Zone As New FillZoneTools.FillZone
                                        ' Each zone reads from its node's child collection rather
                                        ' than from the node itself.
                                        Zone.ReadXML(child.ChildNodes)
                                        InfillZones.Add(Zone)
                                End Select
                            Next
                    End Select
                Next
                xmlFile.Close()
            Catch ex As Exception
                Return False
            End Try
            Return True
        End Function

    End Class

End Module
