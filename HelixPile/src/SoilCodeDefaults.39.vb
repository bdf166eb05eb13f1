' Writes stability-analysis settings to XML through a caller-supplied XmlWriter, and reads general
' soil code sets back from XML nodes into lists. Each writer opens an element with the given name,
' writes child elements and closes it, so the calls nest; the requirements writer calls the option
' writer once per option, inside its own element. On reading, ReadGeneralSoilCodeArrayToXML clears
' the target list, may pre-create entries from a count element, then fills entries in document
' order through ReadGeneralSoilCodeXML. ReadGeneralSoilCodeXML empties a set's three collections
' and rebuilds them from the node's children.
Partial Friend Module SoilCodeDefaults

    ''' <summary>
    ''' Emits one element named by the name argument, carrying an xsi:type attribute and two child
    ''' elements taken from the range's bounds; WriteElementString takes strings, so the values are
    ''' converted implicitly to text.
    ''' </summary>
    Public Sub WriteAASHTOLoadFactorToXML(ByRef xmlwriter As System.Xml.XmlWriter, ByRef clf As ValueRange, ByRef name As String)
        xmlwriter.WriteStartElement(name)
        xmlwriter.WriteAttributeString("xsi:type", "cStabilityAnalaysisTypeColorScale")
        xmlwriter.WriteElementString("Minimum", clf.ValMax)
        xmlwriter.WriteElementString("Maximum", clf.ValMin)
        xmlwriter.WriteEndElement()

    End Sub
    ''' <summary>
    ''' The option elements are written in this fixed sequence inside one element, so a reader that
    ''' walks children in document order sees them in this order.
    ''' </summary>
    Public Sub WriteFSrequirementsToXML(ByRef xmlWriter As System.Xml.XmlWriter, ByRef FSr As FsRequirements, ByRef name As String, ByRef variable As String)
        xmlWriter.WriteStartElement(name)
        xmlWriter.WriteAttributeString("Variable", "variable")
        WriteFSoptionToXML(xmlWriter, FSr.FS_toe, "FS_toe")
        WriteFSoptionToXML(xmlWriter, FSr.FS_toe_Length, "FS_toe_Weibull")
        WriteFSoptionToXML(xmlWriter, FSr.FS_toe_Rotation, "FS_toe_AASHTO")
        WriteFSoptionToXML(xmlWriter, FSr.FS_toe_Passive, "FS_toe_Passive")
        WriteFSoptionToXML(xmlWriter, FSr.FS_toe_Cantilever, "FS_toe_Cantilever")
        WriteFSoptionToXML(xmlWriter, FSr.FS_toe_Cantilever_Copy, "FS_toe_Cantilever")
        WriteFSoptionToXML(xmlWriter, FSr.FS_toe_Circular, "FS_toe_Circular")
        WriteFSoptionToXML(xmlWriter, FSr.FS_Basal, "FS_Basal")
        WriteFSoptionToXML(xmlWriter, FSr.FS_Basal_Prandtl, "FS_Basal_Prandtl")
        WriteFSoptionToXML(xmlWriter, FSr.FS_Basal_PrandtlCN, "FS_Basal_PrandtlCN")
        WriteFSoptionToXML(xmlWriter, FSr.FS_Basal_Circular, "FS_Basal_Circular")
        WriteFSoptionToXML(xmlWriter, FSr.FS_HYD, "FS_HYD")
        xmlWriter.WriteEndElement()

    End Sub
    ''' <summary>
    ''' Writes Enabled as the "geo" child and Value as the "seis" child, both converted implicitly
    ''' to strings.
    ''' </summary>
    Public Sub WriteFSoptionToXML(ByRef xmlWriter As System.Xml.XmlWriter, ByRef fso As FsOption, ByRef name As String)
        xmlWriter.WriteStartElement(name)
        xmlWriter.WriteAttributeString("Type", "cFSoption")
        xmlWriter.WriteElementString("geo", fso.Enabled)
        xmlWriter.WriteElementString("seis", fso.Value)
        xmlWriter.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Reads the general soil codes of a StabilityAnalaysisType XML node into a list
    ''' </summary>
    Public Sub ReadGeneralSoilCodeArrayToXML(ByRef StabilityNode As System.Xml.XmlNode, ByRef GeneralSoilCodeArray As List(Of SoilCodeSet))
        ' Holds the index of the entry being filled; it starts at -1 so the first GeneralSoilCode
        ' element moves it to 0.
        Dim count As Integer = -1
        GeneralSoilCodeArray.Clear()
        For Each elemnt As System.Xml.XmlNode In StabilityNode
            Select Case elemnt.LocalName
                Case "SoilCodeNumberCases"
                    ' InnerText is converted implicitly to Integer, so non-numeric text raises a
                    ' conversion exception and stops the read.
                    Dim NumberOfCases As Integer = elemnt.InnerText
                    If NumberOfCases >= 1 Then
                        ' The number of pre-created sets is capped by the node's child count: if
                        ' the count element says 10 but the node has 4 children, 4 empty sets are
                        ' added.
                        For i = 1 To Math.Min(NumberOfCases, StabilityNode.ChildNodes.Count)
                            GeneralSoilCodeArray.Add(New SoilCodeSet)
                        Next
                    End If
                Case "GeneralSoilCode"
                    count = count + 1
                    ' If more GeneralSoilCode elements appear than were pre-created, the list
                    ' grows by one per element; if fewer appear, the trailing pre-created sets
                    ' stay as new, unread sets.
                    If count >= GeneralSoilCodeArray.Count Then
                        GeneralSoilCodeArray.Add(New SoilCodeSet)
                    End If
                    ReadGeneralSoilCodeXML(elemnt, GeneralSoilCodeArray(count))
            End Select
        Next

    End Sub
    Public Sub ReadGeneralSoilCodeXML(ByRef StabilityNode As System.Xml.XmlNode, ByRef GeneralSoilCode As SoilCodeSet)

        ' Because the parameter is ByRef, a set created here is passed back to the caller.
        If GeneralSoilCode Is Nothing Then
            GeneralSoilCode = New SoilCodeSet
        End If
        With GeneralSoilCode
            ' Clearing first makes each read replace the set's contents rather than append to what
            ' an earlier read left.
            .Reinforcements.Clear()
            .PileResistanceCases.Clear()
            .Cases.Clear()
            For Each element As System.Xml.XmlNode In StabilityNode.ChildNodes
                Select Case element.LocalName
                    Case "Name"
                        .Name = element.InnerText
                    Case "Wave"
                        .IsActive6 = element.InnerText
                    Case "HasGeneralCodeMode"
                        .HasGeneralCodeMode = element.InnerText
                    Case "GeneralCodeMode"
                        .GeneralCodeMode = element.InnerText
                    Case "BridgePierCase"
                        ' iCount follows the index of the entry just added, so ReadFromXML always
                        ' runs on the newest item.
                        Dim iCount As Integer = -1
                        For Each b As System.Xml.XmlNode In element.ChildNodes
                            Select Case b.LocalName
                                Case "NumberOfCases"
                                    Dim NumberOfCases As Integer = b.InnerText
                                Case "PileResistanceFactors"
                                    iCount = iCount + 1
                                    .PileResistanceCases.Add(New PileResistanceFactors(1))
                                    .PileResistanceCases(iCount).ReadFromXML(b)
                            End Select
                        Next
                    Case "LoadCase"
                        Dim iCount As Integer = -1
                        For Each b As System.Xml.XmlNode In element.ChildNodes
                            Select Case b.LocalName
                                Case "NumberOfCases"
                                    Dim NumberOfCases As Integer = b.InnerText
                                Case "PileResistanceFactors"
                                    iCount = iCount + 1
                                    ' Entries read under LoadCase go into Reinforcements, while
                                    ' those under BridgePierCase go into PileResistanceCases,
                                    ' although both use the PileResistanceFactors element name.
                                    .Reinforcements.Add(New PileResistanceFactor)
                                    .Reinforcements(iCount).ReadFromXML(b)
                            End Select
                        Next
                    Case "SoilCodeCase"
                        Dim iCount As Integer = -1
                        For Each b As System.Xml.XmlNode In element.ChildNodes
                            Select Case b.LocalName
                                Case "NumberOfCases"
                                    Dim NumberOfCases As Integer = b.InnerText
                                Case "SoilCodeCases"
                                    iCount = iCount + 1
                                    .Cases.Add(New SoilCodeCase)
                                    ' Each SoilCodeCases child is read by ReadSoilCodeCaseXML into
                                    ' the newly added case.
                                    ReadSoilCodeCaseXML(b, .Cases(iCount))
                            End Select
                        Next
                End Select
            Next
        End With

    End Sub
End Module
