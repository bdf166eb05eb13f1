' Serializes one wall segment into a single XML element whose name and ID attribute come from the
' caller. Scalar settings are written as child text elements in a fixed order. Nested parts (end
' points, bracing lines, stages, sub-segments, area loads, cuts and connections) are handed to
' their own types' writers, which add children inside the same element. Child element names come
' from TextDecoder.Decode with numeric keys. The project model is used only to look up the
' segment's DX data.
Partial Module WallModel
    Partial Public Class WallSegment

        Public Sub WriteToXML(ByRef wn As Xml.XmlWriter, ByRef GENNAME As String, ByRef ID As String, ByRef P3 As CountryLookup.ProjectModel) 'add one at the end if you need more variables


            ' Everything written until WriteEndElement becomes a child of this element. The ID
            ' attribute has to come straight after the start tag, because XmlWriter accepts
            ' attributes only before any child content.
            wn.WriteStartElement(GENNAME)
            wn.WriteAttributeString(TextDecoder.Decode("", 62758), ID)


            wn.WriteElementString(TextDecoder.Decode("", 60403), Name)
            wn.WriteElementString(TextDecoder.Decode("", 61822), Tag)
            ' Each point writes its own nested element and receives the same decoded name for both
            ' of its arguments.
            StartPT.WriteToXML(wn, TextDecoder.Decode("", 58114), TextDecoder.Decode("", 58114))
            EndPT.WriteToXML(wn, TextDecoder.Decode("", 59522), TextDecoder.Decode("", 59522))
            ' Values are turned into text with CStr, so Booleans are stored as "True" or "False".
            wn.WriteElementString(TextDecoder.Decode("", 61778), CStr(Length1))
            wn.WriteElementString(TextDecoder.Decode("", 57614), CStr(Length2))

            wn.WriteElementString(TextDecoder.Decode("", 57433), CStr(ToeType))

            wn.WriteElementString(TextDecoder.Decode("", 60247), CStr(UseCustomDS))
            wn.WriteElementString(TextDecoder.Decode("", 60082), CStr(DSindex))
            wn.WriteElementString(TextDecoder.Decode("", 60873), CStr(WallIndex))
            wn.WriteElementString(TextDecoder.Decode("", 62560), CStr(UseIndividualElements))

            ' The DX data is looked up in the project model on each save rather than kept on the
            ' segment. When the lookup returns Nothing, that element is left out entirely.
            Dim ws As DeepExLink.WallSegmentDx = GetSegmentDx(P3)

            If ws IsNot Nothing Then
                WriteWallSegmentDXtoXML(wn, ws, TextDecoder.Decode("", 61249), TextDecoder.Decode("", 58175))
            End If

            ' Bracing lines are written without a Nothing check, unlike the optional collections
            ' further down.
            BracingModel.BracingLine.WriteXMLlist(wn, TextDecoder.Decode("", 61684), TextDecoder.Decode("", 59863), BracingLines)

            wn.WriteElementString(TextDecoder.Decode("", 62309), CStr(ArchMode))
            wn.WriteElementString(TextDecoder.Decode("", 58143), CStr(ConsiderArchOnStart))
            wn.WriteElementString(TextDecoder.Decode("", 62956), CStr(ConsiderArchOnEnd))
            wn.WriteElementString(TextDecoder.Decode("", 63523), CStr(ArchPercentAtCorner))
            wn.WriteElementString(TextDecoder.Decode("", 57906), CStr(ArchPercentAtCenter))
            wn.WriteElementString(TextDecoder.Decode("", 57536), CStr(ArchUser_aByH))
            wn.WriteElementString(TextDecoder.Decode("", 59389), CStr(LinkedDSpassWorstLoad))
            wn.WriteElementString(TextDecoder.Decode("", 57633), CStr(DoNotLinkToDesignSection))
            wn.WriteElementString(TextDecoder.Decode("", 62127), WallSectionTag)
            wn.WriteElementString(TextDecoder.Decode("", 60545), CStr(WallSectionIndex))
            wn.WriteElementString(TextDecoder.Decode("", 59849), CStr(AllignWithNodes))

            ' The stage element is skipped when there is no stage manager.
            If StageManager IsNot Nothing Then StageManager.WriteToXML(wn, TextDecoder.Decode("", 61270), TextDecoder.Decode("", 61270))
            wn.WriteElementString(TextDecoder.Decode("", 61006), CStr(UseCustomElevationStart))
            wn.WriteElementString(TextDecoder.Decode("", 57390), CStr(StartElevation))
            wn.WriteElementString(TextDecoder.Decode("", 60376), CStr(EndElevation))

            wn.WriteElementString(TextDecoder.Decode("", 59045), CStr(OverrideInterface))
            wn.WriteElementString(TextDecoder.Decode("", 57473), CStr(UserInterface))

            ' Both fixity values come from method calls, so they are computed at save time and not
            ' read from stored fields.
            wn.WriteElementString(TextDecoder.Decode("", 61987), CStr(ConnectionStartFixityType()))
            wn.WriteElementString(TextDecoder.Decode("", 62352), CStr(ConnectionEndFixityType()))

            ' Sub-segments, area loads and cuts are each left out when their collection is
            ' Nothing.
            If SEGS IsNot Nothing Then
                WallSegment2.WriteToXMLlist(wn, SEGS, TextDecoder.Decode("", 61900))
            End If


            If MyAreaLoads IsNot Nothing Then
                WallAreaLoadModule.WallAreaLoadItem.WriteXMLlist(wn, TextDecoder.Decode("", 60638), MyAreaLoads)
            End If
            If Cuts IsNot Nothing Then
                TunnelData.LiningSegment.WriteXMLlist(wn, Cuts, TextDecoder.Decode("", 59128))
            End If

            wn.WriteElementString(TextDecoder.Decode("", 58172), CStr(FEM_MODEL_APPROACH))
            ' Each connection gets two different decoded names, where the points received the same
            ' name twice.
            StartConnection.WriteToXML(wn, TextDecoder.Decode("", 60994), TextDecoder.Decode("", 58844))
            EndConnection.WriteToXML(wn, TextDecoder.Decode("", 59202), TextDecoder.Decode("", 60571))
            wn.WriteElementString(TextDecoder.Decode("", 58592), CStr(IgnoreLagging))

            ' Closes the element opened at the start, leaving the caller's writer back at the
            ' parent level.
            wn.WriteEndElement()
        End Sub

    End Class

End Module
