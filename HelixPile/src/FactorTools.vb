''' <summary>
''' Holds six Double factors, each starting from the same binary resource entry, and moves them
''' between instances and XML. Copy fills a target instance, while WriteToXML and ReadFromXML
''' round-trip the factors through child elements named a to f, so the names in the two methods must
''' stay in step.
''' </summary>
Module FactorTools
    Public Class PYgroupFactors
        Public FirstFactor As Double = BinaryResources.GetDouble(9)
        Public SecondFactor As Double = BinaryResources.GetDouble(9)
        Public ThirdFactor As Double = BinaryResources.GetDouble(9)
        Public FourthFactor As Double = BinaryResources.GetDouble(9)
        Public FifthFactor As Double = BinaryResources.GetDouble(9)
        Public SixthFactor As Double = BinaryResources.GetDouble(9)
        Sub Copy(ByRef P2 As PYgroupFactors)
            ' ByRef lets a Nothing argument be replaced by a new instance that the caller then
            ' sees.
            If P2 Is Nothing Then P2 = New PYgroupFactors
            P2.FirstFactor = FirstFactor
            P2.SecondFactor = SecondFactor
            P2.ThirdFactor = ThirdFactor
            P2.FourthFactor = FourthFactor
            P2.FifthFactor = FifthFactor
            P2.SixthFactor = SixthFactor
        End Sub

        Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef MyID As String)
            w.WriteStartElement("PYgroupFactors")
            w.WriteAttributeString("ID", MyID)
            ' The Double is implicitly converted to text using the current culture.
            w.WriteElementString("a", FirstFactor)
            w.WriteElementString("b", SecondFactor)
            w.WriteElementString("c", ThirdFactor)
            w.WriteElementString("d", FourthFactor)
            w.WriteElementString("e", FifthFactor)
            w.WriteElementString("f", SixthFactor)
            w.WriteEndElement()
        End Sub

        Sub ReadFromXML(ByRef xL As System.Xml.XmlNode)
            ' Unknown children are ignored, and missing ones leave their factor unchanged.
            For Each e As System.Xml.XmlNode In xL.ChildNodes
                Select Case e.LocalName
                    ' Implicit String-to-Double conversion throws InvalidCastException on
                    ' non-numeric text.
                    Case "a" : FirstFactor = e.InnerText
                    Case "b" : SecondFactor = e.InnerText
                    Case "c" : ThirdFactor = e.InnerText
                    Case "d" : FourthFactor = e.InnerText
                    Case "e" : FifthFactor = e.InnerText
                    Case "f" : SixthFactor = e.InnerText
                End Select
            Next
        End Sub


    End Class


End Module
