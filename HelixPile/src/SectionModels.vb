' Holds section settings: an on/off flag, a spacing value and a flag for an alternate mode.
' SetDefault and ModifyUnits change only Spacing, the first by unit choice and the second by a
' conversion factor. The XML pair writes the three values as child elements and reads them back by
' matching child names.
Partial Friend Module SectionModels
    Public Class SectionParams
        Public Enabled As Boolean
        Public Spacing As Double = BinaryResources.GetDouble(60)
        Public UseAlternate As Boolean
        Public Function Clone() As SectionParams
            Dim n As New SectionParams
            n.Enabled = Me.Enabled
            n.Spacing = Me.Spacing
            n.UseAlternate = Me.UseAlternate
            Return n
        End Function
        Public Sub SetDefault(ByRef LenUnit As Integer)
            Spacing = BinaryResources.GetDouble(60)
            ' A LenUnit above the threshold selects the second default; values at or below it keep
            ' the first.
            If LenUnit > BinaryResources.GetInt(0) Then Spacing = BinaryResources.GetDouble(83)

        End Sub
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement(TextDecoder.Decode("", 62384))
            w.WriteAttributeString(TextDecoder.Decode("", 58328), ID)
            ' The Boolean and Double values are passed where strings are expected and are
            ' converted implicitly.
            w.WriteElementString(TextDecoder.Decode("", 59044), Enabled)
            w.WriteElementString(TextDecoder.Decode("", 58838), Spacing)
            w.WriteElementString(TextDecoder.Decode("", 61053), UseAlternate)
            w.WriteEndElement()
        End Sub
        Public Sub ReadXML(ByRef nodes As System.Xml.XmlNodeList)
            For Each nod1 As System.Xml.XmlNode In nodes
                Select Case nod1.LocalName
                    Case TextDecoder.Decode("", 60671)
                        ' InnerText is converted implicitly, so text that does not parse as the
                        ' field's type throws. Unmatched child names are skipped, and their fields
                        ' keep their values.
                        Enabled = nod1.InnerText
                    Case TextDecoder.Decode("", 61462)
                        Spacing = nod1.InnerText
                    Case TextDecoder.Decode("", 58458)
                        UseAlternate = nod1.InnerText
                End Select
            Next
        End Sub
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            Spacing *= U.h
            If DoRound = True Then
                ' U.h serves as the digit count for rounding as well as the scale factor.
                Spacing = Math.Round(Spacing, U.h)
            End If
        End Sub

    End Class

End Module
