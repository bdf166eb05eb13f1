' Writes one soil nail to XML and rebuilds a list of soil nails from XML nodes. WriteToXML opens a
' single element, puts the ID attribute on it, writes the scalar properties as child elements,
' then writes one nested element per index of the per-stage arrays. Before writing those, it
' resizes several arrays to match IsActive, so saving can change the object's array lengths.
' ReadXMLlist clears the target list and adds a new SoilNail for each node whose local name
' matches the resource string, leaving the field parsing to ReadFromXML.
Imports DeepExCloud
Imports TC = HelixPile.My.Resources.Strings

Partial Friend Module SlopeStability2
    Partial Public Class SoilNail

        'results

        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)
            'property
            w.WriteStartElement(TextDecoder.Decode("", 58754))
            ' The attribute has to be written right after WriteStartElement and before any child
            ' element, because attributes belong to the start tag.
            w.WriteAttributeString(TextDecoder.Decode("", 60460), ID)
            ' Non-string values such as numbers and booleans are turned into their string form by
            ' implicit conversion when passed to WriteElementString.
            w.WriteElementString(TextDecoder.Decode("", 62488), Name)
            w.WriteElementString(TextDecoder.Decode("", 61002), TiebackIndex)
            w.WriteElementString(TextDecoder.Decode("", 61853), Ltotal)
            w.WriteElementString(TextDecoder.Decode("", 61798), Lfree)
            w.WriteElementString(TextDecoder.Decode("", 60119), Lfix)
            w.WriteElementString(TextDecoder.Decode("", 63335), Angle)
            w.WriteElementString(TextDecoder.Decode("", 62540), AnglePlate)
            w.WriteElementString(TextDecoder.Decode("", 62668), Spacing)
            w.WriteElementString(TextDecoder.Decode("", 60769), Emat)

            w.WriteElementString(TextDecoder.Decode("", 57682), IsPermanent)
            w.WriteElementString(TextDecoder.Decode("", 58662), ExamineInternal)
            w.WriteElementString(TextDecoder.Decode("", 59665), IncludeShear)
            'new in v10
            w.WriteElementString(TextDecoder.Decode("", 60577), AnchorX)
            w.WriteElementString(TextDecoder.Decode("", 60705), AnchorZ)
            w.WriteElementString(TextDecoder.Decode("", 61017), StartX)
            w.WriteElementString(TextDecoder.Decode("", 57887), StartZ)
            w.WriteElementString(TextDecoder.Decode("", 58926), EndX)
            w.WriteElementString(TextDecoder.Decode("", 59362), EndZ)
            w.WriteElementString(TextDecoder.Decode("", 60044), nDIV)
            w.WriteElementString(TextDecoder.Decode("", 61035), DesignLoad)
            'new in v12
            w.WriteElementString(TextDecoder.Decode("", 60918), ConnectToFacing)
            w.WriteElementString(TextDecoder.Decode("", 60667), FacingIndex)
            w.WriteElementString(TextDecoder.Decode("", 63394), UsePlate)
            w.WriteElementString(TextDecoder.Decode("", 57510), PlateIndex)
            w.WriteElementString(TextDecoder.Decode("", 63485), PlatePositionOption)
            w.WriteElementString(TextDecoder.Decode("", 60037), PlateConnectOffset)
            w.WriteElementString(TextDecoder.Decode("", 61720), PlateLocation.X)
            w.WriteElementString(TextDecoder.Decode("", 57408), PlateLocation.Y)
            w.WriteElementString(TextDecoder.Decode("", 59232), PlateUseUserStrength)
            'new in V15
            w.WriteElementString(TextDecoder.Decode("", 63089), PlateUseUserStrength)
            'new in V18
            w.WriteElementString(TextDecoder.Decode("", 58187), UsePercentageLoss)
            Dim i As Integer
            ' The upper bound of IsActive sets how many per-index elements are written, and it is
            ' saved ahead of them as its own element.
            Dim jmax As Integer = IsActive.GetUpperBound(0)
            'new in V18
            w.WriteElementString(TextDecoder.Decode("", 57411), jmax)
            'new in V18
            If CapLoss.GetUpperBound(0) <> jmax Then
                ReDim Preserve CapLoss(jmax)
            End If
            If Tcorroded.GetUpperBound(0) <> jmax Then
                ReDim Preserve Tcorroded(jmax)
            End If
            'new in V18
            If CustomCap.GetUpperBound(0) <> jmax Then
                ReDim Preserve CustomCap(jmax)
            End If
            'new in V18
            If UseCustomCap.GetUpperBound(0) <> jmax Then
                ReDim Preserve UseCustomCap(jmax)
            End If
            ' The loop runs from 0 through jmax inclusive, so an upper bound of 3 writes four
            ' elements, each tagged with its index as an attribute.
            For i = 0 To jmax
                w.WriteStartElement(TextDecoder.Decode("", 61956))
                w.WriteAttributeString(TextDecoder.Decode("", 61932), i)
                w.WriteElementString(TextDecoder.Decode("", 63409), IsActive(i))
                w.WriteElementString(TextDecoder.Decode("", 57442), UseCapacityLoss(i))
                w.WriteElementString(TextDecoder.Decode("", 60730), CapLoss(i))
                w.WriteElementString(TextDecoder.Decode("", 60402), Tcorroded(i))
                w.WriteElementString(TextDecoder.Decode("", 57818), UseCustomCap(i))
                w.WriteElementString(TextDecoder.Decode("", 57396), CustomCap(i))
                w.WriteEndElement()
            Next
            ' This closes the outer element opened at the start, so all per-index elements end up
            ' nested inside it.
            w.WriteEndElement()

        End Sub
        Public Shared Sub ReadXMLlist(ByRef nodes As Xml.XmlNodeList, ByRef items As List(Of SoilNail))
            ' Any items already in the list are discarded, so afterwards it holds only what these
            ' nodes produce.
            items.Clear()
            For Each node As Xml.XmlNode In nodes
                ' Nodes whose local name doesn't match are skipped without error.
                Select Case node.LocalName
                    Case TC.Model_Supports_tieback
                        Dim item As New SoilNail
                        item.ReadFromXML(node)
                        items.Add(item)
                End Select
            Next
        End Sub
    End Class
End Module
