Partial Module WallStressCalculator

    Partial Public Class Gallery
        ''' <summary>
        ''' Each gallery is written as a DrainageGallery element under one GENNAME wrapper. Its ID
        ''' is its position in the list, so the order of the list is the order in the XML.
        ''' </summary>
        Shared Sub WriteXMLlist(ByRef w As Xml.XmlWriter, ByRef GENNAME As String, ByRef DATA As List(Of Gallery))
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("count", "DATA.Count")
            ' i starts at -1 and is raised before each write, so IDs run 0, 1, 2 and so on. The
            ' integer is converted to the String that WriteToXML expects.
            Dim i As Int32 = -1
            For Each t As Gallery In DATA
                i += 1
                t.WriteToXML(w, i, "DrainageGallery")
            Next
            w.WriteEndElement()
        End Sub


        ''' <summary>
        ''' The list is emptied before reading, so a node list with no DrainageGallery children
        ''' leaves it empty. Other node names are skipped, and galleries are added in document
        ''' order.
        ''' </summary>
        Shared Sub ReadXMLlist(ByRef wn As Xml.XmlNodeList, ByRef DATA As List(Of Gallery))
            DATA.Clear()
            Dim i As Int32 = -1
            For Each node As Xml.XmlNode In wn
                Dim st As String = node.LocalName
                Select Case st
                    Case "DrainageGallery"
                        Dim t As New Gallery
                        i += 1
                        t.ReadFromXML(node.ChildNodes)
                        DATA.Add(t)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' The element names x, y, r and Heads must match the Case labels in ReadFromXML, or the
        ''' values will not load back.
        ''' </summary>
        Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional ByVal GENNAME As String = "DrainageGallery")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)
            'base properties
            w.WriteElementString("x", CenterX)
            w.WriteElementString("y", CenterY)
            w.WriteElementString("r", Radius)
            XmlStore.WriteDoubleListToXML(w, "Heads", Samples, "Value")
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Children with unknown names are ignored. A missing child leaves its field as the new
        ''' instance set it, so partial elements still load.
        ''' </summary>
        Sub ReadFromXML(ByRef wn As Xml.XmlNodeList)

            For Each xNode As Xml.XmlNode In wn
                Dim st As String = xNode.LocalName
                Select Case st
                    Case "x"
                        CenterX = xNode.InnerText
                    Case "y"
                        CenterY = xNode.InnerText
                    Case "r"
                        Radius = xNode.InnerText
                    Case "Heads"
                        ' The Heads element is read by the XmlStore helper that pairs with
                        ' WriteDoubleListToXML in WriteToXML.
                        XmlStore.ReadDoubleListFromXML(xNode, Samples)


                End Select
            Next

        End Sub
    End Class

    ''' <summary>
    ''' None of these arrays is created here, so each one is Nothing until a caller assigns it.
    ''' </summary>
    Public Structure PileAnalysisData
        Public SeriesA, SeriesNvd, SeriesC, SeriesD, SeriesE, SeriesF, SeriesG, SeriesH As Double()
        Public SeriesI, SeriesJ, SeriesK, SeriesL, SeriesM, SeriesN, SeriesO, SeriesP As Double()
        Public SeriesQ, SeriesR, SeriesS, SeriesT, SeriesU, SeriesV, SeriesW, SeriesX As Double()
        Public SeriesY, SeriesZ As Double()
        Public SeriesAa, SeriesAb, SeriesAc, SeriesAd, SeriesAe, SeriesAf, SeriesAg, SeriesAh As Double()
        Public SeriesAi, SeriesAj, SeriesAk, SeriesAl, SeriesAm, SeriesAn, SeriesAo, SeriesAp As Double()
        Public SeriesAq, SeriesAr, SeriesAs, SeriesAt, SeriesAu, SeriesAv, SeriesAw, SeriesAx As Double()
        Public SeriesAy, SeriesAz As Double()
        Public SeriesBa, SeriesBb, SeriesBc, SeriesBd, SeriesBe, SeriesBf, SeriesBg, SeriesBh As Double()
        Public SeriesBi, SeriesBj, SeriesBk, SeriesBl, SeriesBm, SeriesBn, SeriesBo, SeriesBp As Double()
        Public SeriesBq, SeriesBr, SeriesBs, SeriesBt, SeriesBu, SeriesBv, SeriesBw, SeriesBx As Double()
        Public SeriesBy, SeriesBz As Double()
        Public qMax As Double()
        Public SeriesCa, SeriesCb, SeriesCc, SeriesCd, SeriesCe, SeriesCf, SeriesCg, SeriesCh As Double()
        Public SeriesCi, SeriesCj, SeriesCk, SeriesCl As Double()
        Public FSbear As Double()
        Public Sections As SectionGeometry.RtLine()
        Public Junctions As MOD_HelicalPileResults.HelicalPileResults()
        Public Links() As MOD_HelicalPileResults.PYresponse
    End Structure

    ''' <summary>
    ''' All three arrays start as Nothing, and nothing here ties their lengths to each other.
    ''' </summary>
    Public Structure RebarData
        Public XValues, YValues, DValues As Double()
    End Structure


End Module
