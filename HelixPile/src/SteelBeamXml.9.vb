' Serializes a SteelBeamSection's identity, flags, colour, material and geometric properties to
' XML as one element holding a name attribute and a flat list of child elements, and fills a
' section back from such an element's children. The writer emits every child in a fixed order,
' while the reader walks whatever children exist and matches each by local name, so child order
' does not matter when reading. Both sides get their element and attribute names at run time from
' TextDecoder.Decode with a numeric key rather than from literals.
Imports System.Xml


Partial Module SteelBeamXml

    ''' <summary>
    ''' Writes one complete, closed element at the writer's current position, so the caller must
    ''' have the writer where an element is allowed, such as inside an open parent element.
    ''' SectionNodeName lets the same layout be written under another element name and defaults to
    ''' SteelBeamSection.
    ''' </summary>
    Public Sub WriteSteelBeamToXML(ByRef section As SteelBeamSection, ByRef writer As XmlWriter, ByRef WriteSectionName As String, Optional ByRef SectionNodeName As String = "SteelBeamSection")
        ' Everything written up to the matching WriteEndElement becomes an attribute or child of
        ' this element, and attributes must be written before any child content or XmlWriter
        ' throws.
        writer.WriteStartElement(SectionNodeName)
        ' WriteSectionName goes into an attribute rather than a child element, and the reader
        ' below walks only child nodes, so it does not assign this value.
        writer.WriteAttributeString(TextDecoder.Decode("", 59732), WriteSectionName)
        ' WriteElementString takes string values, so any property that is not a String is turned
        ' into text here by Visual Basic's implicit conversion.
        writer.WriteElementString(TextDecoder.Decode("", 58620), section.DES)
        writer.WriteElementString(TextDecoder.Decode("", 58021), section.Name)
        writer.WriteElementString(TextDecoder.Decode("", 63213), section.Section)
        writer.WriteElementString(TextDecoder.Decode("", 58195), section.Type)
        writer.WriteElementString(TextDecoder.Decode("", 61869), section.IsCustom)
        writer.WriteElementString(TextDecoder.Decode("", 59598), section.IsComposite)
        writer.WriteElementString(TextDecoder.Decode("", 63373), section.WebIsCompact)
        writer.WriteElementString(TextDecoder.Decode("", 59750), section.WebIsCompactB)
        writer.WriteElementString(TextDecoder.Decode("", 62170), section.FlangeIsCompact)
        writer.WriteElementString(TextDecoder.Decode("", 61546), section.FlangeIsCompactB)
        ' Colour is stored as one signed 32-bit ARGB integer, so opaque red with alpha 255, red
        ' 255, green 0 and blue 0 is 0xFFFF0000 and is written as -65536.
        writer.WriteElementString(TextDecoder.Decode("", 59743), section.MyColor.ToArgb)
        writer.WriteElementString(TextDecoder.Decode("", 63613), section.Rotation)
        writer.WriteElementString(TextDecoder.Decode("", 58658), section.IsFlat)
        ' Floating-point values are written in the form the implicit conversion produces, which
        ' follows the current culture, so 29000.5 may be written as 29000,5 under a culture that
        ' uses a comma decimal separator.
        writer.WriteElementString(TextDecoder.Decode("", 59994), section.E)
        writer.WriteElementString(TextDecoder.Decode("", 58145), section.Ixx)
        writer.WriteElementString(TextDecoder.Decode("", 59461), section.Iyy)
        writer.WriteElementString(TextDecoder.Decode("", 59098), section.Sxx)
        writer.WriteElementString(TextDecoder.Decode("", 60030), section.Syy)
        writer.WriteElementString(TextDecoder.Decode("", 61078), section.A)
        writer.WriteElementString(TextDecoder.Decode("", 58448), section.D)
        writer.WriteElementString(TextDecoder.Decode("", 59150), section.tP)
        writer.WriteElementString(TextDecoder.Decode("", 62355), section.bf)
        writer.WriteElementString(TextDecoder.Decode("", 57628), section.tf)
        writer.WriteElementString(TextDecoder.Decode("", 58641), section.tw)
        writer.WriteElementString(TextDecoder.Decode("", 58629), section.T)
        writer.WriteElementString(TextDecoder.Decode("", 62938), section.k)
        writer.WriteElementString(TextDecoder.Decode("", 61157), section.Fy)
        writer.WriteElementString(TextDecoder.Decode("", 60000), section.Fall)
        writer.WriteElementString(TextDecoder.Decode("", 58455), section.Fmax)
        writer.WriteElementString(TextDecoder.Decode("", 58088), section.rX)
        writer.WriteElementString(TextDecoder.Decode("", 57638), section.rY)
        writer.WriteElementString(TextDecoder.Decode("", 60500), section.rT)
        writer.WriteElementString(TextDecoder.Decode("", 57797), section.J)
        writer.WriteElementString(TextDecoder.Decode("", 59318), section.W)
        writer.WriteElementString(TextDecoder.Decode("", 63244), section.Cw)
        writer.WriteElementString(TextDecoder.Decode("", 61214), section.Zxx)
        writer.WriteElementString(TextDecoder.Decode("", 63634), section.Zyy)
        writer.WriteElementString(TextDecoder.Decode("", 58942), section.Standard)
        writer.WriteElementString(TextDecoder.Decode("", 62379), section.IsWelded)
        writer.WriteElementString(TextDecoder.Decode("", 59732), section.IsColdFormed)
        ' Closes the element opened at the start, leaving the writer ready for further siblings.
        writer.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Updates section in place from the direct children of node, and any property with no matching
    ''' child keeps the value it already had. If a name appears twice, the later child overwrites
    ''' the earlier one.
    ''' </summary>
    Public Sub ReadSteelBeamFromXML(ByRef section As SteelBeamSection, ByRef node As XmlNode)
        ' ChildNodes also yields text, whitespace and comment nodes, and their local names such as
        ' #text or #comment match no case and are skipped.
        For Each childNode As XmlNode In node.ChildNodes
            ' Case expressions are evaluated top to bottom until one equals the local name, so one
            ' child can cost a Decode call for each case before it matches or is skipped.
            ' LocalName ignores any namespace prefix.
            Select Case childNode.LocalName
                Case TextDecoder.Decode("", 62844)
                    ' InnerText joins all text inside the child, so an empty element sets an empty
                    ' string rather than leaving the property untouched.
                    section.DES = childNode.InnerText
                Case TextDecoder.Decode("", 60245)
                    section.Name = childNode.InnerText
                Case TextDecoder.Decode("", 61271)
                    section.Section = childNode.InnerText
                Case TextDecoder.Decode("", 60274)
                    section.Type = childNode.InnerText
                Case TextDecoder.Decode("", 58872)
                    ' Where the property is not a String, the text is converted implicitly, and
                    ' text that does not convert, such as an empty string for a Boolean, throws
                    ' InvalidCastException and ends the loop with the properties set so far
                    ' already changed.
                    section.IsCustom = childNode.InnerText
                Case TextDecoder.Decode("", 57523)
                    section.IsComposite = childNode.InnerText
                Case TextDecoder.Decode("", 63574)
                    section.WebIsCompact = childNode.InnerText
                Case TextDecoder.Decode("", 58475)
                    section.WebIsCompactB = childNode.InnerText
                Case TextDecoder.Decode("", 58249)
                    section.FlangeIsCompact = childNode.InnerText
                Case TextDecoder.Decode("", 59911)
                    section.FlangeIsCompactB = childNode.InnerText
                Case TextDecoder.Decode("", 59176)
                    ' The text is converted implicitly to an Integer for Color.FromArgb, so -65536
                    ' gives opaque red again, alpha included because the stored value carries it.
                    section.MyColor = Color.FromArgb(childNode.InnerText)
                Case TextDecoder.Decode("", 62621)
                    section.Rotation = childNode.InnerText
                Case TextDecoder.Decode("", 59510)
                    section.IsFlat = childNode.InnerText
                Case TextDecoder.Decode("", 58974)
                    ' Numeric text is parsed with the current culture, so a value written under
                    ' one decimal separator may fail to convert, or convert to a different number,
                    ' under another.
                    section.E = childNode.InnerText
                Case TextDecoder.Decode("", 58403)
                    section.Ixx = childNode.InnerText
                Case TextDecoder.Decode("", 58137)
                    section.Iyy = childNode.InnerText
                Case TextDecoder.Decode("", 62761)
                    section.Sxx = childNode.InnerText
                Case TextDecoder.Decode("", 58882)
                    section.Syy = childNode.InnerText
                Case TextDecoder.Decode("", 62050)
                    section.A = childNode.InnerText
                Case TextDecoder.Decode("", 60312)
                    section.D = childNode.InnerText
                Case TextDecoder.Decode("", 60236)
                    section.tP = childNode.InnerText
                Case TextDecoder.Decode("", 58120)
                    section.bf = childNode.InnerText
                Case TextDecoder.Decode("", 60816)
                    section.tf = childNode.InnerText
                Case TextDecoder.Decode("", 61893)
                    section.tw = childNode.InnerText
                Case TextDecoder.Decode("", 60187)
                    section.T = childNode.InnerText
                Case TextDecoder.Decode("", 57540)
                    section.k = childNode.InnerText
                Case TextDecoder.Decode("", 58230)
                    section.Fy = childNode.InnerText
                Case TextDecoder.Decode("", 61032)
                    section.Fall = childNode.InnerText
                Case TextDecoder.Decode("", 58983)
                    section.Fmax = childNode.InnerText
                Case TextDecoder.Decode("", 61094)
                    section.rX = childNode.InnerText
                Case TextDecoder.Decode("", 58671)
                    section.rY = childNode.InnerText
                Case TextDecoder.Decode("", 62207)
                    section.rT = childNode.InnerText
                Case TextDecoder.Decode("", 61874)
                    section.J = childNode.InnerText
                Case TextDecoder.Decode("", 62776)
                    section.W = childNode.InnerText
                Case TextDecoder.Decode("", 58364)
                    section.Cw = childNode.InnerText
                Case TextDecoder.Decode("", 63236)
                    section.Zxx = childNode.InnerText
                Case TextDecoder.Decode("", 60561)
                    section.Zyy = childNode.InnerText
                Case TextDecoder.Decode("", 59541)
                    section.Standard = childNode.InnerText
                Case TextDecoder.Decode("", 57903)
                    section.IsWelded = childNode.InnerText
                Case TextDecoder.Decode("", 58298)
                    ' After the loop, section holds a mix of read and prior values, and nothing
                    ' checks that every expected child was present.
                    section.IsColdFormed = childNode.InnerText
            End Select
        Next
    End Sub
End Module
