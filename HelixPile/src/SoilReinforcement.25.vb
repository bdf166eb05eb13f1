Partial Module SoilReinforcement

    Partial Public Class SupportStage


        ''' <summary>
        ''' Writes one element named by ID with an empty ID attribute, then writes each stage inside
        ''' it through WriteToXML, so each stage uses the default element name
        ''' SupportStageProperties.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef w As Xml.XmlWriter, ByRef ID As String, ByRef List As List(Of SupportStage))
            w.WriteStartElement(ID)
            w.WriteAttributeString("ID", "")
            ' Starts at -1 so that the first stage gets ID 0, the second 1, and so on in list
            ' order.
            Dim tid As Integer = -1
            For Each stage In List
                tid += 1
                stage.WriteToXML(w, tid)
            Next
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Empties items first, then builds one stage from each node whose local name is c and
        ''' skips all other nodes, so the list keeps document order.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef nodes As Xml.XmlNodeList, ByRef items As List(Of SupportStage))
            items.Clear()

            For Each r As Xml.XmlNode In nodes

                Select Case r.LocalName
                    Case "c"
                        Dim tmpc As New SupportStage
                        tmpc.ReadXML(r.ChildNodes)


                        items.Add(tmpc)
                End Select

            Next
        End Sub
        ''' <summary>
        ''' Writes each field as a child element whose text is the field's value converted to a
        ''' string, so ReadXML can match the elements by name.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional GENNAME As String = "SupportStageProperties")

            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)

            w.WriteElementString("Number", Me.MyN)
            w.WriteElementString("Active", Me.IsActive)
            w.WriteElementString("Prestressed", Me.IsPrestressed)
            w.WriteElementString("Prestress", Me.Prestress)
            w.WriteElementString("ThermalE", Me.ThermalE)
            w.WriteElementString("Temperature", Me.Temperature)
            w.WriteElementString("TreatSlabAsPlug", Me.TreatSlabAsPlug)
            w.WriteElementString("PaccidentH", Me.PaccidentH)
            w.WriteElementString("PaccidentY", Me.PaccidentY)


            w.WriteEndElement()
        End Sub
        Public Sub ReadXML(ByRef nodes As Xml.XmlNodeList)

            ' Tags are matched by name, so their order does not matter. A field whose tag is
            ' absent keeps its current value, and unknown tags are ignored.
            For Each r As Xml.XmlNode In nodes

                Select Case r.LocalName
                    Case "Number" : Me.MyN = r.InnerText
                    Case "Active" : Me.IsActive = r.InnerText
                    Case "Prestressed" : Me.IsPrestressed = r.InnerText
                    Case "Prestress" : Me.Prestress = r.InnerText
                    Case "ThermalE" : Me.ThermalE = r.InnerText
                    Case "Temperature" : Me.Temperature = r.InnerText
                    Case "TreatSlabAsPlug" : Me.TreatSlabAsPlug = r.InnerText
                    Case "PaccidentH" : Me.PaccidentH = r.InnerText
                    Case "PaccidentY" : Me.PaccidentY = r.InnerText

                End Select
            Next
        End Sub
    End Class




End Module
