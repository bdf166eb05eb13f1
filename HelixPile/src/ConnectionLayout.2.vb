Imports System.Xml

Partial Module ConnectionLayout
    Partial Public Class SteelConnection
        ''' <summary>
        ''' Writes one connection as an element with fixed child tag names. Several tags differ from
        ''' the field they hold: STUD_TAG holds SECTION_TAG, StudNum holds SectionModulus,
        ''' Connection holds ConnectionBeamType and STUD holds Beam. ReadXML must use the same
        ''' spellings, or saved data will silently fail to load.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String)
            w.WriteStartElement("SteelConnectioInstance")
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("NAME", NAME)
            w.WriteElementString("STUD_TAG", SECTION_TAG)
            w.WriteElementString("WeldDesignation", WeldDesignation)
            w.WriteElementString("STRUT_TAG", STRUT_TAG)
            w.WriteElementString("STRUT_TAG_TYPE", STRUT_TAG_TYPE)
            w.WriteElementString("WALER_TAG", WALER_TAG)
            w.WriteElementString("StudNum", SectionModulus)
            w.WriteElementString("WebsAreNormal", WebsAreNormal)
            w.WriteElementString("StiffenerWeld", StiffenerWeld)
            w.WriteElementString("BaseWeld", BaseWeld)
            w.WriteElementString("BasePlateWeld", BasePlateWeld)
            w.WriteElementString("Stub_L", Stub_L)
            w.WriteElementString("Stub_C", Stub_C)
            w.WriteElementString("AngHOR", AngHOR)
            w.WriteElementString("AngVER", AngVER)
            w.WriteElementString("ConnectorWeld", ConnectorWeld)
            ' Each weld and stiffener list is written as a wrapper element. ReadXML switches on
            ' that element's name to hand its children to the matching ReadList.
            Global.HelixPile.SteelConnection.Weld.WriteList(w, BasePlateWelds, "BASE_PLATE_WELDS")
            Global.HelixPile.SteelConnection.Weld.WriteList(w, StrutWelds, "STRUT_WELDS")
            Global.HelixPile.SteelConnection.Weld.WriteList(w, ConnectorWelds, "ConnectorWelds")
            Global.HelixPile.SteelConnection.StiffenerPlate.WriteList(w, Stiffeners, "STIFFENERS")
            w.WriteElementString("Connection", ConnectionBeamType)
            SteelBeamXml.WriteSteelBeamToXML(Beam, w, "STUD")
            w.WriteElementString("CoverPlate", CoverPlateTag)
            w.WriteElementString("ConsiderMomen", ConsiderMoment)
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Dispatches on each node's LocalName, so element order does not matter. Unknown tags are
        ''' skipped, and a missing tag leaves the field at its current value. Non-string fields are
        ''' assigned from InnerText through VB's implicit conversion.
        ''' </summary>
        Public Sub ReadXML(ByRef nodes As XmlNodeList)
            For Each xN As XmlNode In nodes
                Select Case xN.LocalName
                    Case "NAME" : NAME = xN.InnerText
                    Case "STUD_TAG" : SECTION_TAG = xN.InnerText
                    Case "WeldDesignation" : WeldDesignation = xN.InnerText
                    Case "STRUT_TAG" : STRUT_TAG = xN.InnerText
                    Case "STRUT_TAG_TYPE" : STRUT_TAG_TYPE = xN.InnerText
                    Case "WALER_TAG" : WALER_TAG = xN.InnerText
                    Case "StudNum" : SectionModulus = xN.InnerText
                    Case "WebsAreNormal" : WebsAreNormal = xN.InnerText
                    Case "StiffenerWeld" : StiffenerWeld = xN.InnerText
                    Case "BaseWeld" : BaseWeld = xN.InnerText
                    Case "BasePlateWeld" : BasePlateWeld = xN.InnerText
                    Case "AngHOR" : AngHOR = xN.InnerText
                    Case "AngVER" : AngVER = xN.InnerText
                    Case "BASE_PLATE_WELDS" : Global.HelixPile.SteelConnection.Weld.ReadList(xN.ChildNodes, BasePlateWelds)
                    Case "STRUT_WELDS" : Global.HelixPile.SteelConnection.Weld.ReadList(xN.ChildNodes, StrutWelds)
                    Case "STIFFENERS" : Global.HelixPile.SteelConnection.StiffenerPlate.ReadList(xN.ChildNodes, Stiffeners)
                    Case "Connection" : ConnectionBeamType = xN.InnerText
                    ' The STUD element is passed whole to the beam reader rather than as
                    ' InnerText, because it carries the nested beam data written by
                    ' WriteSteelBeamToXML.
                    Case "STUD" : SteelBeamXml.ReadSteelBeamFromXML(Beam, xN)
                    Case "ConnectorWeld" : ConnectorWeld = xN.InnerText
                    Case "ConnectorWelds" : Global.HelixPile.SteelConnection.Weld.ReadList(xN.ChildNodes, ConnectorWelds)
                    Case "Stub_L" : Stub_L = xN.InnerText
                    Case "Stub_C" : Stub_C = xN.InnerText
                    Case "CoverPlate" : CoverPlateTag = xN.InnerText
                    Case "ConsiderMomen" : ConsiderMoment = xN.InnerText

                End Select
            Next
        End Sub

        ''' <summary>
        ''' Writes each connection's results in list order, with ids 0, 1, 2 and so on taken from
        ''' the running counter. ReadXMLresultList pairs them back by position alone, so the list
        ''' must be in the same order when reading.
        ''' </summary>
        Public Shared Sub WriteXMLresultList(ByRef writer As XmlWriter, ByRef connections As List(Of SteelConnection), Optional ByRef elementName As String = "SteelConnectionResults")
            writer.WriteStartElement(elementName)
            writer.WriteAttributeString("version", "8.0")
            Dim i As Integer = -1
            For Each cc In connections
                i += 1
                cc.WriteXMLresults(writer, i)
            Next
            writer.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Matches the Nth SteelConnectionInstanceResults element to connections(N) and ignores the
        ''' ID attribute; other element names are skipped. For example, with three connections and
        ''' four result elements, the fourth is dropped because i reaches 3 while n is 2. With fewer
        ''' elements, the remaining connections keep their current results.
        ''' </summary>
        Public Shared Sub ReadXMLresultList(ByRef nodes As XmlNodeList, ByRef connections As List(Of SteelConnection))
            Dim i As Integer = -1
            Dim n As Integer = connections.Count - 1
            For Each xN As XmlNode In nodes
                Select Case xN.LocalName
                    Case "SteelConnectionInstanceResults"
                        i += 1
                        If i <= n Then
                            Dim C = connections(i)
                            C.ReadXMLresults(xN.ChildNodes)
                        End If
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Writes the summary check values, then each per-stage entry of RES with its index as id;
        ''' a Nothing RES writes only the summaries. ReadXMLresultList looks only for the default
        ''' element name, so a caller-supplied elementName is not read back by it.
        ''' </summary>
        Public Sub WriteXMLresults(ByRef writer As XmlWriter, ByRef id As String,
                                     Optional ByRef elementName As String = "SteelConnectionInstanceResults")
            writer.WriteStartElement(elementName)
            writer.WriteAttributeString("ID", id)

            writer.WriteElementString("StiffenersRequired", StiffenersRequired)
            writer.WriteElementString("WeldStressMax", WeldStressMax)
            writer.WriteElementString("WeldStressRatioMax", WeldStressRatioMax)
            writer.WriteElementString("StiffenerCheckMax", StiffenerCheckMax)
            writer.WriteElementString("StiffenersOK", StiffenersOK)

            writer.WriteElementString("ConnectorWeldStressCheckMax", ConnectorWeldStressCheckMax)
            writer.WriteElementString("ConnectorAxialShearStressCheckMax", ConnectorAxialShearStressCheckMax)
            writer.WriteElementString("ConnectorAxialMemberStressCheckMax", ConnectorAxialMemberStressCheckMax)
            If RES IsNot Nothing Then
                Dim i As Integer = -1
                For Each ccc As SteelConnectionModule.SteelConnectionDeepResults In RES
                    i += 1
                    ccc.WriteToXML(writer, i)
                Next
            End If
            writer.WriteEndElement()
        End Sub

    End Class

End Module
