' Restores a wall segment's settings from the child elements of its saved XML node, and writes or
' reads the nested DX data block that travels inside it. ReadXML walks each element once, compares
' its local name with the property names produced by NameOf, and either assigns the inner text or
' hands the element's children to the owning object's own reader. Option Compare Text makes the
' Select Case matching case-insensitive, so an element named "wallindex" still matches WallIndex.
' WriteWallSegmentDXtoXML emits the DX block, and ReadWallSegmentDXtoXML, reached from ReadXML,
' feeds that block's IOxml text back into the segment.
Option Compare Text

Imports DeepExLink

Partial Friend Module WallModel

    Partial Public Class WallSegment

        Public Sub ReadXML(ByRef DXMLnodes As Xml.XmlNodeList, ByRef ProgBar As CountryLookup.ProjectModel)

            ' A new manager and a new cut list are created before the loop, so state from an
            ' earlier load is not carried over, and the Cuts branch always finds a list to fill.
            StageManager = New StageActivation.ItemActiveStageManager

            Cuts = New List(Of TunnelData.LiningSegment)
            ' Elements whose names match no case are skipped without error. For the plain
            ' assignments, a repeated element overwrites the value set by an earlier one.
            For Each N As Xml.XmlNode In DXMLnodes

                Select Case N.LocalName
                    Case NameOf(Name)
                        Name = N.InnerText
                    Case NameOf(Tag)
                        Tag = N.InnerText
                    Case NameOf(StartPT)
                        StartPT.ReadXML(N.ChildNodes)
                    Case NameOf(EndPT)
                        EndPT.ReadXML(N.ChildNodes)
                    Case NameOf(StartPT.NodeIndex)
                        StartPT.NodeIndex = N.InnerText
                    Case NameOf(StartPT.IsVAR)
                        StartPT.IsVAR = N.InnerText
                    Case NameOf(EndPT.NodeIndex)
                        EndPT.NodeIndex = N.InnerText
                    Case NameOf(EndPT.IsVAR)
                        EndPT.IsVAR = N.InnerText
                    Case NameOf(Length1)
                        ' Plain assignments rely on implicit conversion from the inner text. Where
                        ' the property is not a string, text that cannot be converted raises an
                        ' exception and stops the read.
                        Length1 = N.InnerText
                    Case NameOf(Length2)
                        Length2 = N.InnerText
                    Case NameOf(ToeType)
                        ToeType = N.InnerText
                    Case NameOf(UseCustomDS)
                        UseCustomDS = N.InnerText
                    Case NameOf(DSindex)
                        DSindex = N.InnerText
                    Case NameOf(WallIndex)
                        WallIndex = N.InnerText
                        ' Indexes below one are clamped, so a stored 0 or -3 loads as 1.
                        If WallIndex < 1 Then WallIndex = 1
                    Case NameOf(UseIndividualElements)
                        UseIndividualElements = N.InnerText
                    Case NameOf(ReadWallSegmentDXtoXML)
                        ' The element name here is the reader method's own name. The writer must
                        ' therefore be called with that PropName for the DX block to be found
                        ' again.
                        ReadWallSegmentDXtoXML(N.ChildNodes, Me, ProgBar)
                    Case NameOf(BracingLines)
                        BracingModel.BracingLine.ReadXMLlist(N.ChildNodes, BracingLines)

                    Case NameOf(ArchMode)
                        ArchMode = N.InnerText
                    Case NameOf(ConsiderArchOnStart)
                        ConsiderArchOnStart = N.InnerText
                    Case NameOf(ConsiderArchOnEnd)
                        ConsiderArchOnEnd = N.InnerText
                    Case NameOf(ArchPercentAtCorner)
                        ArchPercentAtCorner = N.InnerText
                    Case NameOf(ArchPercentAtCenter)
                        ArchPercentAtCenter = N.InnerText
                    Case NameOf(ArchUser_aByH)
                        ArchUser_aByH = N.InnerText

                    Case NameOf(LinkedDSpassWorstLoad)
                        LinkedDSpassWorstLoad = N.InnerText
                    Case NameOf(DoNotLinkToDesignSection)
                        DoNotLinkToDesignSection = N.InnerText
                    Case NameOf(WallSectionTag)
                        WallSectionTag = N.InnerText
                    Case NameOf(WallSectionIndex)
                        WallSectionIndex = N.InnerText

                    Case NameOf(AllignWithNodes)
                        AllignWithNodes = N.InnerText
                    Case NameOf(StageManager)
                        StageManager.ReadXML(N.ChildNodes)
                    Case NameOf(UseCustomElevationStart)
                        UseCustomElevationStart = N.InnerText
                    Case NameOf(StartElevation)
                        StartElevation = N.InnerText
                    Case NameOf(EndElevation)
                        EndElevation = N.InnerText
                    Case NameOf(OverrideInterface)
                        OverrideInterface = N.InnerText
                    Case NameOf(UserInterface)
                        UserInterface = N.InnerText

                    Case NameOf(StartConnection.TYPE)
                        StartConnection.TYPE = N.InnerText
                    Case NameOf(EndConnection.TYPE)
                        EndConnection.TYPE = N.InnerText

                    Case NameOf(SEGS)
                        ' SEGS and MyAreaLoads are replaced with new lists before they are filled,
                        ' which discards whatever an earlier load put there.
                        SEGS = New List(Of WallSegment2)
                        WallSegment2.ReadXMLlist(N.ChildNodes, SEGS)
                    Case NameOf(MyAreaLoads)
                        MyAreaLoads = New List(Of WallAreaLoadModule.WallAreaLoadItem)
                        WallAreaLoadModule.WallAreaLoadItem.ReadXMLlist(N.ChildNodes, MyAreaLoads)

                    Case NameOf(Cuts)
                        If IsNothing(Cuts) = False Then TunnelData.LiningSegment.ReadXMLlist(N.ChildNodes, Cuts)

                    Case NameOf(FEM_MODEL_APPROACH)
                        FEM_MODEL_APPROACH = N.InnerText

                    Case NameOf(StartConnection)
                        StartConnection.ReadXML(N.ChildNodes)

                    Case NameOf(EndConnection)
                        EndConnection.ReadXML(N.ChildNodes)

                    Case NameOf(IgnoreLagging)
                        IgnoreLagging = N.InnerText
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Writes one element named PropName, with str as its Tag attribute and a single IOxml
        ''' child that holds WallSegDX serialized to one-line XML text.
        ''' </summary>
        Public Shared Sub WriteWallSegmentDXtoXML(ByRef O As Xml.XmlWriter, ByRef WallSegDX As WallSegmentDx, ByRef PropName As String, ByRef str As String)
            O.WriteStartElement(PropName)
            O.WriteAttributeString(NameOf(Tag), str)

            'create child node inside each parent nodes
            Dim IOxml As String = Utilities.XML.ExportToSingleLineXmlString(WallSegDX)
            O.WriteElementString(NameOf(IOxml), IOxml)

            O.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Only IOxml children are acted on, and the Tag attribute written alongside them is not
        ''' read back. Each IOxml text goes to UpdateSegmentDxFromXMLstring on the given segment,
        ''' together with True and the progress object.
        ''' </summary>
        Public Shared Sub ReadWallSegmentDXtoXML(ByRef NODES As Xml.XmlNodeList, ByRef input As WallSegment, ByRef ProgBar As CountryLookup.ProjectModel)
            For Each Node As Xml.XmlNode In NODES
                Select Case Node.LocalName
                    Case "IOxml"
                        Dim str As String = Node.InnerText
                        input.UpdateSegmentDxFromXMLstring(str, True, ProgBar)
                End Select
            Next
        End Sub

    End Class

End Module
