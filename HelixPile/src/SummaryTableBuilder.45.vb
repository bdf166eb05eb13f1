Partial Module SummaryTableBuilder

    Partial Public Class DesignSection

        Public GlobalScale As Double

        ''' <summary>
        ''' The SurfaceLines writer and reader are a pair. The writer emits a count element and then
        ''' one child per line, carrying its index. A Nothing list is written as count -1, so no
        ''' line elements follow.
        ''' </summary>
        Public Sub WriteAllLayerLinesToXML(ByRef writer As Xml.XmlWriter)
            Dim count As Integer
            If SurfaceLines Is Nothing Then
                count = -1
            Else
                count = SurfaceLines.Count - BinaryResources.GetInt(0)
            End If
            writer.WriteStartElement(TextDecoder.Decode("", 60726))
            writer.WriteAttributeString(TextDecoder.Decode("", 60525), TextDecoder.Decode("", 61628))
            writer.WriteElementString(TextDecoder.Decode("", 57931), count)
            ' Lines are written only when the count reaches the start index GetInt(1). This also
            ' skips the Nothing case.
            If count >= BinaryResources.GetInt(1) Then
                For index As Integer = BinaryResources.GetInt(1) To SurfaceLines.Count - BinaryResources.GetInt(0)
                    SurfaceLines(index).WriteToXML(writer, index, TextDecoder.Decode("", 62794))
                Next
            End If
            writer.WriteEndElement()
        End Sub

        ''' <summary>
        ''' The list is cleared and rebuilt in document order. The count element is converted but
        ''' not kept, so non-numeric text there still fails.
        ''' </summary>
        Public Sub ReadAllLayerLinesFromXML(ByRef node As Xml.XmlNode)
            SurfaceLines.Clear()
            For Each child As Xml.XmlNode In node.ChildNodes
                Select Case child.LocalName
                    Case TextDecoder.Decode("", 61172)
                        Dim count As Integer = child.InnerText
                    Case TextDecoder.Decode("", 62213)
                        Dim index As Integer = child.Attributes(TextDecoder.Decode("", 59427)).InnerText
                        ' A blank SurfaceLine is appended before the index attribute is used. This
                        ' means the attribute must name an existing slot; normally that is the one
                        ' just added. An index past the end of the list fails.
                        SurfaceLines.Add(New SurfaceLineModule.SurfaceLine)
                        SurfaceLines(index).ReadFromXML(child)
                End Select
            Next child
        End Sub

        ''' <summary>
        ''' This pair mirrors the layer-line pair but works on AlternateSurfaceLines.
        ''' </summary>
        Public Sub WriteAllPorePressureLinesToXML(ByRef writer As Xml.XmlWriter)
            Dim count As Integer
            If AlternateSurfaceLines Is Nothing Then
                count = -1
            Else
                count = AlternateSurfaceLines.Count - BinaryResources.GetInt(0)
            End If
            writer.WriteStartElement(TextDecoder.Decode("", 60733))
            writer.WriteAttributeString(TextDecoder.Decode("", 58234), TextDecoder.Decode("", 63043))
            writer.WriteElementString(TextDecoder.Decode("", 57627), count)
            If count >= BinaryResources.GetInt(1) Then
                For index As Integer = BinaryResources.GetInt(1) To AlternateSurfaceLines.Count - BinaryResources.GetInt(0)
                    AlternateSurfaceLines(index).WriteToXML(writer, index, TextDecoder.Decode("", 62984))
                Next
            End If
            writer.WriteEndElement()
        End Sub

        ''' <summary>
        ''' The alternate list is rebuilt the same way: a blank entry is appended, then filled at
        ''' the attribute's index.
        ''' </summary>
        Public Sub ReadAllPorePressureLinesFromXML(ByRef node As Xml.XmlNode)
            AlternateSurfaceLines.Clear()
            For Each child As Xml.XmlNode In node.ChildNodes
                Select Case child.LocalName
                    Case TextDecoder.Decode("", 60036)
                        Dim count As Integer = child.InnerText
                    Case TextDecoder.Decode("", 63174)
                        Dim index As Integer = child.Attributes(TextDecoder.Decode("", 61799)).InnerText
                        AlternateSurfaceLines.Add(New SurfaceLineModule.SurfaceLine)
                        AlternateSurfaceLines(index).ReadFromXML(child)
                End Select
            Next child
        End Sub

        ''' <summary>
        ''' Serialising the water data is left to FlowBoundaryHelpers.WaterToXML, wrapped in one
        ''' element with a single attribute.
        ''' </summary>
        Public Sub WriteAllWaterToXML(ByRef writer As Xml.XmlWriter)
            writer.WriteStartElement(TextDecoder.Decode("", 63376))
            writer.WriteAttributeString(TextDecoder.Decode("", 60260), TextDecoder.Decode("", 61081))
            FlowBoundaryHelpers.WaterToXML(writer, Water, TextDecoder.Decode("", 59296))
            writer.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Each water element is handed to WaterFromXML together with the flow settings, the owning
        ''' section and the analysis-options list. ReadFromXML later copies that list into its
        ''' stages. The count element is converted and then dropped.
        ''' </summary>
        Public Sub ReadAllWaterDataFromXML(
            ByRef node As Xml.XmlNode,
            ByRef settings As FlowBoundaryHelpers.FlowSettings,
            ByRef section As DesignSection,
            ByRef analysisOptions As List(Of FlowBoundaryHelpers.AnalysisOptions))
            For Each child As Xml.XmlNode In node.ChildNodes
                Select Case child.LocalName
                    Case TextDecoder.Decode("", 61960)
                        Dim count As Integer = child.InnerText
                    Case TextDecoder.Decode("", 62851)
                        FlowBoundaryHelpers.WaterFromXML(child, settings, section, analysisOptions)
                End Select
            Next child
        End Sub

        ''' <summary>
        ''' Two sibling elements are written from the one Anchors3 count: the load groups, each with
        ''' its anchor index, and then the trap groups.
        ''' </summary>
        Public Sub WriteAllLoadGroupsToXML(ByRef writer As Xml.XmlWriter)

            Dim count As Integer
            Dim index As Integer

            count = Anchors3.Count - BinaryResources.GetInt(0)
            writer.WriteStartElement(TextDecoder.Decode("", 59177))
            writer.WriteAttributeString(TextDecoder.Decode("", 62951), TextDecoder.Decode("", 57534))
            writer.WriteElementString(TextDecoder.Decode("", 60388), count)
            If count >= BinaryResources.GetInt(1) Then
                For index = BinaryResources.GetInt(1) To count
                    Anchors3(index).MyLoads.WriteToXML(writer, index)
                Next
            End If
            writer.WriteEndElement()

            writer.WriteStartElement(TextDecoder.Decode("", 57771))
            writer.WriteElementString(TextDecoder.Decode("", 60388), count)
            If count >= BinaryResources.GetInt(1) Then
                For index = BinaryResources.GetInt(1) To count
                    ' Each trap group is written with the fixed index GetInt(1), not the loop
                    ' index. The reader pairs trap groups with anchors by document order only.
                    Anchors3(index).myLoadsTrap.WriteToXML(writer, BinaryResources.GetInt(1))
                Next
            End If
            writer.WriteEndElement()
        End Sub

        ''' <summary>
        ''' No anchors are created here; each element replaces MyLoads on the Anchors3 entry named
        ''' by its index attribute. The piles therefore have to be loaded first, or the index fails.
        ''' </summary>
        Public Sub ReadAllLoadGroupsFromXML(ByRef node As Xml.XmlNode)

            Dim index As Integer

            For Each child As Xml.XmlNode In node.ChildNodes
                Select Case child.LocalName
                    Case TextDecoder.Decode("", 63146)
                        Dim count As Integer = child.InnerText
                    Case TextDecoder.Decode("", 57536)
                        index = child.Attributes(TextDecoder.Decode("", 60826)).InnerText
                        Anchors3(index).MyLoads = New Loads.LoadGroup
                        Anchors3(index).MyLoads.ReadFromXML(child)
                End Select
            Next child

        End Sub

        Public Sub readAllLoadGroupsTrapFromXML(ByRef node As Xml.XmlNode)

            ' The position counter starts at -1 and is stepped by GetInt(0) for each trap element.
            ' Trap groups are matched to anchors purely by order, and any index written on the
            ' element is not consulted.
            Dim index As Integer = -1

            For Each xmlNode As Xml.XmlNode In node.ChildNodes
                Select Case xmlNode.LocalName
                    Case TextDecoder.Decode("", 61390)
                        index += BinaryResources.GetInt(0)
                        Anchors3(index).myLoadsTrap.ReadFromXML(xmlNode)
                End Select
            Next

        End Sub

        Public Sub WriteAllSurchargesToXML(ByRef writer As Xml.XmlWriter)
            Dim count As Integer
            ' Surcharge count and loop follow the same pattern as the other collection writers.
            ' Here the list is not tested for Nothing.
            count = Surcharges.Count - BinaryResources.GetInt(0)
            writer.WriteStartElement(TextDecoder.Decode("", 61461))
            writer.WriteAttributeString(TextDecoder.Decode("", 61768), TextDecoder.Decode("", 59745))
            writer.WriteElementString(TextDecoder.Decode("", 58196), count)
            If count >= BinaryResources.GetInt(1) Then
                For index As Integer = BinaryResources.GetInt(1) To count
                    Surcharges(index).WriteToXML(writer, index)
                Next
            End If
            writer.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Surcharges are cleared and appended in the order their elements appear. The index
        ''' attribute is still converted, so malformed text fails.
        ''' </summary>
        Public Sub ReadAllSurchargesToXML(ByRef node As Xml.XmlNode)
            Dim index As Integer
            Surcharges.Clear()
            For Each child As Xml.XmlNode In node.ChildNodes
                Select Case child.LocalName
                    Case TextDecoder.Decode("", 60463)
                        Dim count As Integer = child.InnerText
                    Case TextDecoder.Decode("", 62256)
                        index = child.Attributes(TextDecoder.Decode("", 58149)).InnerText
                        Dim surcharge As New SurchargeCalculations.Surcharge
                        surcharge.ReadFromXML(child)
                        Surcharges.Add(surcharge)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' A Nothing Anchors3 is written as count -1 with no pile elements, the same as the
        ''' surface-line writers.
        ''' </summary>
        Public Sub WriteAllHelicalPilesToXML(ByRef writer As Xml.XmlWriter)
            writer.WriteStartElement(TextDecoder.Decode("", 63083))
            writer.WriteAttributeString(TextDecoder.Decode("", 63620), TextDecoder.Decode("", 62013))
            Dim index, count As Integer
            If Anchors3 Is Nothing Then
                count = -1
            Else
                count = Anchors3.Count - BinaryResources.GetInt(0)
            End If
            writer.WriteElementString(TextDecoder.Decode("", 60666), count)
            If count >= BinaryResources.GetInt(1) Then
                For index = BinaryResources.GetInt(1) To count
                    Anchors3(index).MyPile.WriteToXML(writer, index)
                Next
            End If
            writer.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Anchors3 is cleared only when the count element is met. That element must precede the
        ''' pile elements, or piles read before it are wiped. Without it, piles are appended to
        ''' whatever the list already holds.
        ''' </summary>
        Public Sub ReadAllHelicalPilesFromXML(ByRef node As Xml.XmlNode)
            Dim index As Integer
            For Each child As Xml.XmlNode In node.ChildNodes
                Select Case child.LocalName
                    Case TextDecoder.Decode("", 58225)
                        Dim count As Integer = child.InnerText
                        Anchors3.Clear()
                    Case TextDecoder.Decode("", 58907)
                        ' A new Pile is appended and its MyPile is read from the slot derived from
                        ' the new Count. Plate positions are then regenerated straight away from
                        ' the just-read data and Project3D's ExtraSettings.
                        Anchors3.Add(New MOD_PileClass.Pile)
                        index = Anchors3.Count - BinaryResources.GetInt(0)
                        Anchors3(index).MyPile.ReadFromXML(child)
                        Anchors3(index).MyPile.GeneratePlatePositions(BinaryResources.GetInt(0) <> 0, CountryLookup.Project3D.ExtraSettings)
                End Select
            Next child
        End Sub

        ''' <summary>
        ''' The bridge is written only; no reader for it appears here. Its content comes from
        ''' Bridge.WriteXML inside one element.
        ''' </summary>
        Public Sub WriteBridgeToXML(ByRef writer As Xml.XmlWriter)
            writer.WriteStartElement(TextDecoder.Decode("", 63687))
            writer.WriteAttributeString(TextDecoder.Decode("", 61277), BinaryResources.GetInt(1))
            Bridge.WriteXML(writer)
            writer.WriteEndElement()
        End Sub

        Public Sub WriteAllFootingsToXML(ByRef writer As Xml.XmlWriter)
            Dim count As Integer
            count = Footings.Count - BinaryResources.GetInt(0)
            writer.WriteStartElement(TextDecoder.Decode("", 61139))
            writer.WriteAttributeString(TextDecoder.Decode("", 61714), TextDecoder.Decode("", 59806))
            writer.WriteElementString(TextDecoder.Decode("", 59024), count)
            If count >= BinaryResources.GetInt(1) Then
                For index As Integer = BinaryResources.GetInt(1) To count
                    Footings(index).WriteXML(writer, index, TextDecoder.Decode("", 60430))
                Next
            End If
            writer.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Footings are rebuilt in document order and two element names are accepted. Pile
        ''' coordinates are reset afterwards by ReadFromXML, not here.
        ''' </summary>
        Public Sub ReadAllFootingsFromXML(ByRef node As Xml.XmlNode)
            Footings.Clear()
            For Each child As Xml.XmlNode In node.ChildNodes
                Select Case child.LocalName
                    Case TextDecoder.Decode("", 62322), TextDecoder.Decode("", 58077)
                        Dim footing As New FootingModule.Footing(BinaryResources.GetInt(1) <> 0)
                        footing.ReadXML(child)
                        Footings.Add(footing)
                End Select
            Next
        End Sub


        ''' <summary>
        ''' The stage count is written both as an attribute and as an element. There is no count
        ''' guard here: when the count is below the start index, the For loop simply does not run.
        ''' </summary>
        Public Sub WriteAllStagesToXML(ByRef writer As Xml.XmlWriter)
            Dim count As Integer
            count = Stages.Count - BinaryResources.GetInt(0)
            writer.WriteStartElement(TextDecoder.Decode("", 59031))
            writer.WriteAttributeString(TextDecoder.Decode("", 62138), count)
            writer.WriteElementString(TextDecoder.Decode("", 59654), count)
            For index As Integer = BinaryResources.GetInt(1) To count
                UnitConversions.StageToXML(writer, Stages(index), index)
            Next
            writer.WriteEndElement()
        End Sub

        ''' <summary>
        ''' The stage list on wall GetInt(1) is replaced. The count element pre-fills it with
        ''' placeholders up to lastIndex, and each stage element then overwrites the slot named by
        ''' its index attribute. The count must come first; otherwise the indexed assignment hits an
        ''' empty list.
        ''' </summary>
        Public Sub ReadAllStagesFromXML(ByRef node As Xml.XmlNode)
            Dim index As Integer
            Walls(BinaryResources.GetInt(1)).Stages = New List(Of StageListHelpers.StageSettings)
            For Each child As Xml.XmlNode In node.ChildNodes
                Select Case child.LocalName
                    Case TextDecoder.Decode("", 60179)
                        Dim lastIndex As Integer = child.InnerText
                        index = BinaryResources.GetInt(1)
                        Do While index <= lastIndex
                            Walls(BinaryResources.GetInt(1)).Stages.Add(New StageListHelpers.StageSettings)
                            index += BinaryResources.GetInt(0)
                        Loop
                    Case TextDecoder.Decode("", 59031)
                        index = child.Attributes(TextDecoder.Decode("", 58241)).InnerText
                        Walls(BinaryResources.GetInt(1)).Stages(index) = New StageListHelpers.StageSettings
                        UnitConversions.StageFromXML(child, Walls(BinaryResources.GetInt(1)).Stages(index))
                End Select
            Next
        End Sub

        ''' <summary>
        ''' The SPT, CPT and DCP writers serialise lists held on the shared CountryLookup.Project3D,
        ''' not on this section. A missing list is written as count -1.
        ''' </summary>
        Public Sub WriteAllSPTrecordsToXML(ByRef writer As Xml.XmlWriter)
            Dim count As Integer = -1

            writer.WriteStartElement(TextDecoder.Decode("", 61365))
            If CountryLookup.Project3D.SptRecords IsNot Nothing Then
                count = CountryLookup.Project3D.SptRecords.Count - BinaryResources.GetInt(0)
            End If
            writer.WriteAttributeString(TextDecoder.Decode("", 61667), count)
            writer.WriteElementString(TextDecoder.Decode("", 61614), count)
            If count >= BinaryResources.GetInt(1) Then
                For i As Integer = BinaryResources.GetInt(1) To count
                    CountryLookup.Project3D.SptRecords(i).WriteToXML(writer, i)
                Next
            End If
            writer.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Unlike the SPT and DCP writers, this one writes the count only as an element, with no
        ''' attribute.
        ''' </summary>
        Public Sub WriteAllCPTrecordsToXML(ByRef writer As Xml.XmlWriter)
            Dim count As Integer = -1

            writer.WriteStartElement(TextDecoder.Decode("", 57538))
            If CountryLookup.Project3D.CptRecords IsNot Nothing Then
                count = CountryLookup.Project3D.CptRecords.Count - BinaryResources.GetInt(0)
            End If
            writer.WriteElementString(TextDecoder.Decode("", 58583), count)
            If count >= BinaryResources.GetInt(1) Then
                For i As Integer = BinaryResources.GetInt(1) To count
                    CountryLookup.Project3D.CptRecords(i).WriteToXML(writer, i)
                Next
            End If
            writer.WriteEndElement()
        End Sub

        Public Sub WriteAllDCPrecordsToXML(ByRef writer As Xml.XmlWriter)
            Dim count As Integer = -1

            writer.WriteStartElement(TextDecoder.Decode("", 59597))
            If CountryLookup.Project3D.DCP_Records IsNot Nothing Then
                count = CountryLookup.Project3D.DCP_Records.Count - BinaryResources.GetInt(0)
            End If
            writer.WriteAttributeString(TextDecoder.Decode("", 62734), count)
            writer.WriteElementString(TextDecoder.Decode("", 62165), count)
            If count >= BinaryResources.GetInt(1) Then
                For i As Integer = BinaryResources.GetInt(1) To count
                    CountryLookup.Project3D.DCP_Records(i).WriteToXML(writer, i)
                Next
            End If
            writer.WriteEndElement()
        End Sub


        ''' <summary>
        ''' This replaces the project-wide SPT list, which affects every section that uses
        ''' Project3D. Each record is appended and then read at its index attribute.
        ''' </summary>
        Public Sub ReadAllSPTrecords(ByRef node As Xml.XmlNode)

            Dim index As Integer

            CountryLookup.Project3D.SptRecords.Clear()
            For Each xmlNode As Xml.XmlNode In node.ChildNodes
                Select Case xmlNode.LocalName
                    Case TextDecoder.Decode("", 61125)
                        Dim count As Integer = xmlNode.InnerText
                    Case TextDecoder.Decode("", 62846)
                        index = xmlNode.Attributes(TextDecoder.Decode("", 61800)).InnerText
                        CountryLookup.Project3D.SptRecords.Add(New SptAnalysis.BoringRecord)
                        CountryLookup.Project3D.SptRecords(index).ReadFromXML(xmlNode)
                End Select

            Next
        End Sub

        ''' <summary>
        ''' The CPT list is rebuilt purely by document order, with no index attribute. Each sounding
        ''' is constructed with GetInt(1), appended, and then read through the slot derived from the
        ''' new Count.
        ''' </summary>
        Public Sub ReadAllCPTrecords(ByRef node As Xml.XmlNode)

            CountryLookup.Project3D.CptRecords.Clear()
            For Each xmlNode As Xml.XmlNode In node.ChildNodes
                Select Case xmlNode.LocalName
                    Case TextDecoder.Decode("", 62892)
                        CountryLookup.Project3D.CptRecords.Add(New CptAnalysis.CptSounding(BinaryResources.GetInt(1)))
                        CountryLookup.Project3D.CptRecords(CountryLookup.Project3D.CptRecords.Count - BinaryResources.GetInt(0)).ReadFromXML(xmlNode)
                End Select
            Next

        End Sub

    End Class

End Module
