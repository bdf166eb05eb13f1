' Holds two process-wide settings, a maximum displacement and an on/off flag, shared by every
' settlement drawing. WriteToXML writes them as one element with two children, and ReadFromXML
' reads them back by child name through implicit conversion of the element text.
Partial Module Settlements
    Public Class GlobalSettlementSettings
        Public Shared MaxDisplacement As Double
        Public Shared IsEnabled As Boolean

        Public Shared Sub WriteToXML(ByRef w As System.Xml.XmlWriter)
            w.WriteStartElement("DEEPSheet")
            w.WriteAttributeString("ID", "DEEPsheet")
            w.WriteElementString("MaxDH", MaxDisplacement) 'v9.650
            w.WriteElementString("DXYarrows", IsEnabled) 'v9.520
            w.WriteEndElement()
        End Sub

        Public Shared Sub ReadFromXML(ByRef wl As System.Xml.XmlNodeList)
            For Each node As System.Xml.XmlNode In wl
                Select Case node.LocalName
                    Case "MaxDH" : MaxDisplacement = node.InnerText
                    Case "DXYarrows" : IsEnabled = node.InnerText
                End Select
            Next

        End Sub

    End Class
End Module
