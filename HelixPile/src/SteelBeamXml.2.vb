' Reads a steel beam section's properties from the child elements of an XML node, and converts a
' beam check record to a separator-joined string and back. SteelBeamFromXML walks the children
' once and copies each element's text into the field named by its element name. BeamCheckToString
' writes twelve fields in a fixed order. StringToBeamCheck reads them back in that same order from
' a starting index and returns where the record ended, so the write order and the read order must
' change together.
Imports System.Xml

Partial Module SteelBeamXml
    ' *****************************************************************************************
    ' IMPORT SECTIONS
    ' *****************************************************************************************
    Public Sub SteelBeamFromXML(ByRef parentNode As XmlNode, ByRef UsedFolder As String, ByRef SectionToImport As SteelBeamSection)
        ' Element names with no matching Case are ignored. A field whose element is missing keeps
        ' whatever value SectionToImport already had, and if an element appears twice, the later
        ' one wins.
        For Each node As XmlNode In parentNode.ChildNodes
            Select Case node.LocalName
                Case "GodName"
                    ' Each assignment converts the element text implicitly to the field's declared
                    ' type. Text that does not fit that type throws, which ends the loop with the
                    ' fields before it already set.
                    SectionToImport.DES = node.InnerText
                Case "UserName"
                    SectionToImport.Name = node.InnerText
                Case "GodSection"
                    SectionToImport.Section = node.InnerText
                Case "Type"
                    SectionToImport.Type = node.InnerText
                Case "CustomSection"
                    SectionToImport.IsCustom = node.InnerText
                Case "IsComposite"
                    SectionToImport.IsComposite = node.InnerText
                Case "WebIsCompact"
                    SectionToImport.WebIsCompact = node.InnerText
                Case "WebIsCompactB"
                    SectionToImport.WebIsCompactB = node.InnerText
                Case "FlangeIsCompact"
                    SectionToImport.FlangeIsCompact = node.InnerText
                Case "FlangeIsCompactB"
                    SectionToImport.FlangeIsCompactB = node.InnerText
                Case "MyColor"
                    ' The colour is stored as a single packed ARGB integer. FromArgb splits it
                    ' into alpha, red, green and blue bytes. For example, -16776961 (hex FF0000FF)
                    ' gives opaque blue. Non-numeric text makes CInt throw.
                    Dim iRed As Integer = CInt(node.InnerText)
                    SectionToImport.MyColor = Color.FromArgb(iRed)
                    '''''''''''''''''''''''''''''''''''''''''
                    '''''''''' Geometric Properties
                    '''''''''''''''''''''''''''''''''''''''''
                Case "Rotation"
                    ' Geometric and material values are matched case-sensitively by exact element
                    ' name, so "T" and "tP" are separate entries.
                    SectionToImport.Rotation = node.InnerText
                Case "IsFlat"
                    SectionToImport.IsFlat = node.InnerText
                Case "E"
                    SectionToImport.E = node.InnerText
                Case "Ixx"
                    SectionToImport.Ixx = node.InnerText
                Case "Iyy"
                    SectionToImport.Iyy = node.InnerText
                Case "Sxx"
                    SectionToImport.Sxx = node.InnerText
                Case "Syy"
                    SectionToImport.Syy = node.InnerText
                Case "A"
                    SectionToImport.A = node.InnerText
                Case "D"
                    SectionToImport.D = node.InnerText
                Case "tP"
                    SectionToImport.tP = node.InnerText
                Case "bf"
                    SectionToImport.bf = node.InnerText
                Case "tf"
                    SectionToImport.tf = node.InnerText
                Case "tw"
                    SectionToImport.tw = node.InnerText
                Case "T"
                    SectionToImport.T = node.InnerText
                Case "k"
                    SectionToImport.k = node.InnerText
                Case "Fy"
                    SectionToImport.Fy = node.InnerText
                Case "Fall"
                    SectionToImport.Fall = node.InnerText
                Case "Fmax"
                    SectionToImport.Fmax = node.InnerText
                Case "rX"
                    SectionToImport.rX = node.InnerText
                Case "rY"
                    SectionToImport.rY = node.InnerText
                Case "rT"
                    SectionToImport.rT = node.InnerText
                Case "J"
                    SectionToImport.J = node.InnerText
                Case "W"
                    SectionToImport.W = node.InnerText
                Case "Cw"
                    SectionToImport.Cw = node.InnerText
                Case "Zxx"
                    SectionToImport.Zxx = node.InnerText
                Case "Zyy"
                    SectionToImport.Zyy = node.InnerText

                ' The trailing fields are read the same way. A document without them leaves these
                ' fields unchanged.
                Case "Standard"
                    SectionToImport.Standard = node.InnerText

                Case "IsWelded"
                    SectionToImport.IsWelded = node.InnerText

                Case "IsColdFormed"
                    SectionToImport.IsColdFormed = node.InnerText

            End Select
        Next
    End Sub
    ''' <summary>
    ''' A is appended to rather than replaced, so a caller can build one string from several pieces.
    ''' Values are separated by Separator, with none after Ly, and each value is written with its
    ''' default ToString.
    ''' </summary>
    Public Sub BeamCheckToString(ByRef A As String, ByRef SC As BeamCheckData, ByRef Separator As String)
        A = A &
        SC.AppliedLoad & Separator & SC.PhiFactor & Separator & SC.IsBraced & Separator &
         SC.Eccentricity & Separator & SC.FlexuralCapacity & Separator & SC.ShearCapacity & Separator &
         SC.IsSwayFrame & Separator
        A = A &
        SC.Kx & Separator & SC.Ky & Separator & SC.Lb & Separator &
         SC.Lx & Separator & SC.Ly & ""
    End Sub
    ''' <summary>
    ''' Parsing is positional. After each field, i moves forward by the length of that value's
    ''' ToString plus one for the separator. For example, with A = "12,0.9,..." and i = 0,
    ''' AppliedLoad becomes 12, i becomes 3, and PhiFactor is read from "0.9". This only stays
    ''' aligned when each value's ToString has exactly the length of its text in A.
    ''' </summary>
    Public Function StringToBeamCheck(ByRef A As String, ByVal i As Integer, ByRef SC As BeamCheckData, ByRef Separator As String) As Integer
        Dim Strings As String
        ' Last valid index of A, passed as the reading limit for every field.
        Dim length As Integer = A.Length - 1
        SC.AppliedLoad = UnitConversions.GetTextToChar(A, i, length, Separator, True)
        Strings = SC.AppliedLoad.ToString
        i = i + Strings.Length + 1
        SC.PhiFactor = UnitConversions.GetTextToChar(A, i, length, Separator, True)
        Strings = SC.PhiFactor.ToString
        i = i + Strings.Length + 1
        SC.IsBraced = UnitConversions.GetTextToChar(A, i, length, Separator, True)
        Strings = SC.IsBraced.ToString
        i = i + Strings.Length + 1
        SC.Eccentricity = UnitConversions.GetTextToChar(A, i, length, Separator, True)
        Strings = SC.Eccentricity.ToString
        i = i + Strings.Length + 1
        SC.FlexuralCapacity = UnitConversions.GetTextToChar(A, i, length, Separator, True)
        Strings = SC.FlexuralCapacity.ToString
        i = i + Strings.Length + 1
        SC.ShearCapacity = UnitConversions.GetTextToChar(A, i, length, Separator, True)
        Strings = SC.ShearCapacity.ToString
        i = i + Strings.Length + 1
        SC.IsSwayFrame = UnitConversions.GetTextToChar(A, i, length, Separator, True)
        Strings = SC.IsSwayFrame.ToString
        i = i + Strings.Length + 1
        SC.Kx = UnitConversions.GetTextToChar(A, i, length, Separator, True)
        Strings = SC.Kx.ToString
        i = i + Strings.Length + 1
        SC.Ky = UnitConversions.GetTextToChar(A, i, length, Separator, True)
        Strings = SC.Ky.ToString
        i = i + Strings.Length + 1
        SC.Lb = UnitConversions.GetTextToChar(A, i, length, Separator, True)
        Strings = SC.Lb.ToString
        i = i + Strings.Length + 1
        SC.Lx = UnitConversions.GetTextToChar(A, i, length, Separator, True)
        Strings = SC.Lx.ToString
        i = i + Strings.Length + 1
        ' Ly is the final field written by BeamCheckToString, so no separator follows it and an
        ' empty string is passed instead.
        SC.Ly = UnitConversions.GetTextToChar(A, i, length, "", True)
        Strings = SC.Ly.ToString
        ' This adds two rather than one, so the returned index moves one character past the
        ' character right after Ly. A caller continues reading any further data from that returned
        ' index.
        i = i + Strings.Length + 2
        Return i
    End Function

End Module
