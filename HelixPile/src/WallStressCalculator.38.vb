' Serializes one SectionGeometry.RtLine into an XML writer as a single element holding its scalar
' count and its per-point arrays. WriteRTlineToXML opens the element and tags it with a
' caller-supplied identifier. It then hands each array to an XmlStore helper chosen by the array's
' element type and rank, and finally closes the element. The caller must have the writer
' positioned where a child element is allowed, and the writer is left just after the closed
' element so further siblings can follow. Element and attribute names come from TextDecoder rather
' than literals.
Partial Module WallStressCalculator
    Partial Public Class WallData

#Region "IO"
        ''' <summary>
        ''' i is written verbatim as an attribute, which lets callers that serialize several lines
        ''' tell them apart; rt lets the same layout be emitted under a different element name,
        ''' defaulting to RT_line.
        ''' </summary>
        Public Shared Sub WriteRTlineToXML(ByRef ByWriter As System.Xml.XmlWriter, ByRef RTline As SectionGeometry.RtLine, ByVal i As String, Optional ByRef rt As String = "RT_line")
            ' Everything written below nests inside this element until the matching
            ' WriteEndElement at the end of the method.
            ByWriter.WriteStartElement(rt)
            ' The attribute has to be written before any child element, because XmlWriter accepts
            ' attributes only while the start tag is still open.
            ByWriter.WriteAttributeString(TextDecoder.Decode("", 60329), i)
            ' np is the only scalar field here; it is converted to text with CStr and stored as a
            ' plain child element.
            ByWriter.WriteElementString(TextDecoder.Decode("", 62549), CStr(RTline.np))
            ' Every array helper call passes the same decoded second name, so all arrays share one
            ' inner naming scheme and differ only in their outer element name; child elements
            ' appear in the order of these calls.
            XmlStore.WriteDoubleArrayToXM(ByWriter, TextDecoder.Decode("", 63470), RTline.xp, TextDecoder.Decode("", 58795))
            XmlStore.WriteDoubleArrayToXM(ByWriter, TextDecoder.Decode("", 60538), RTline.yp, TextDecoder.Decode("", 58795))
            XmlStore.WriteDoubleArrayToXM(ByWriter, TextDecoder.Decode("", 61668), RTline.an, TextDecoder.Decode("", 58795))
            ' The two direction fields are integer arrays, so they go through the integer helper
            ' instead of the double one.
            XmlStore.WriteIntegerArrayToXML(ByWriter, TextDecoder.Decode("", 61664), RTline.xDir, TextDecoder.Decode("", 58795))
            XmlStore.WriteIntegerArrayToXML(ByWriter, TextDecoder.Decode("", 57454), RTline.yDir, TextDecoder.Decode("", 58795))
            ' The per-point flags use the Boolean helper.
            XmlStore.WriteBooleanArrayToXM(ByWriter, TextDecoder.Decode("", 60712), RTline.IsAtBot, TextDecoder.Decode("", 58795))
            XmlStore.WriteBooleanArrayToXM(ByWriter, TextDecoder.Decode("", 62720), RTline.IsKey, TextDecoder.Decode("", 58795))
            XmlStore.WriteDoubleArrayToXM(ByWriter, TextDecoder.Decode("", 62963), RTline.EurI, TextDecoder.Decode("", 58795))
            XmlStore.WriteDoubleArrayToXM(ByWriter, TextDecoder.Decode("", 62553), RTline.EurJ, TextDecoder.Decode("", 58795))
            XmlStore.WriteDoubleArrayToXM(ByWriter, TextDecoder.Decode("", 58717), RTline.ecc, TextDecoder.Decode("", 58795))

            XmlStore.WriteDoubleArrayToXM(ByWriter, TextDecoder.Decode("", 61269), RTline.ci, TextDecoder.Decode("", 58795))
            XmlStore.WriteDoubleArrayToXM(ByWriter, TextDecoder.Decode("", 62625), RTline.cj, TextDecoder.Decode("", 58795))
            XmlStore.WriteDoubleArrayToXM(ByWriter, TextDecoder.Decode("", 62304), RTline.fri, TextDecoder.Decode("", 58795))
            XmlStore.WriteDoubleArrayToXM(ByWriter, TextDecoder.Decode("", 63300), RTline.frj, TextDecoder.Decode("", 58795))

            ' From here on the fields are two-dimensional double arrays, written with the helper
            ' for that rank.
            XmlStore.WriteDouble2ArrayToXML(ByWriter, TextDecoder.Decode("", 59612), RTline.sy, TextDecoder.Decode("", 58795))
            XmlStore.WriteDouble2ArrayToXML(ByWriter, TextDecoder.Decode("", 62695), RTline.sxi, TextDecoder.Decode("", 58795))
            XmlStore.WriteDouble2ArrayToXML(ByWriter, TextDecoder.Decode("", 60143), RTline.sxj, TextDecoder.Decode("", 58795))
            XmlStore.WriteDouble2ArrayToXML(ByWriter, TextDecoder.Decode("", 63650), RTline.st, TextDecoder.Decode("", 58795))
            XmlStore.WriteDouble2ArrayToXML(ByWriter, TextDecoder.Decode("", 61572), RTline.sve, TextDecoder.Decode("", 58795))
            XmlStore.WriteDouble2ArrayToXML(ByWriter, TextDecoder.Decode("", 63132), RTline.svt, TextDecoder.Decode("", 58795))
            XmlStore.WriteDouble2ArrayToXML(ByWriter, TextDecoder.Decode("", 58785), RTline.sveb, TextDecoder.Decode("", 58795))
            XmlStore.WriteDouble2ArrayToXML(ByWriter, TextDecoder.Decode("", 60035), RTline.up, TextDecoder.Decode("", 58795))

            XmlStore.WriteDouble2ArrayToXML(ByWriter, TextDecoder.Decode("", 61941), RTline.uWave, TextDecoder.Decode("", 58795))
            XmlStore.WriteDouble2ArrayToXML(ByWriter, TextDecoder.Decode("", 61522), RTline.uFlow, TextDecoder.Decode("", 58795))

            XmlStore.WriteDouble2ArrayToXML(ByWriter, TextDecoder.Decode("", 61041), RTline.EQx, TextDecoder.Decode("", 58795))
            XmlStore.WriteDouble2ArrayToXML(ByWriter, TextDecoder.Decode("", 61747), RTline.EQy, TextDecoder.Decode("", 58795))
            XmlStore.WriteDouble2ArrayToXML(ByWriter, TextDecoder.Decode("", 59896), RTline.QLx, TextDecoder.Decode("", 58795))
            XmlStore.WriteDouble2ArrayToXML(ByWriter, TextDecoder.Decode("", 60154), RTline.QLy, TextDecoder.Decode("", 58795))
            XmlStore.WriteDouble2ArrayToXML(ByWriter, TextDecoder.Decode("", 63041), RTline.qx, TextDecoder.Decode("", 58795))
            XmlStore.WriteDouble2ArrayToXML(ByWriter, TextDecoder.Decode("", 60619), RTline.qy, TextDecoder.Decode("", 58795))
            ' SoilType is a one-dimensional integer array placed among the two-dimensional load
            ' arrays.
            XmlStore.WriteIntegerArrayToXML(ByWriter, TextDecoder.Decode("", 58059), RTline.SoilType, TextDecoder.Decode("", 58795))

            ' The trailing block returns to one-dimensional double arrays.
            XmlStore.WriteDoubleArrayToXM(ByWriter, TextDecoder.Decode("", 58306), RTline.gd, TextDecoder.Decode("", 58795))
            XmlStore.WriteDoubleArrayToXM(ByWriter, TextDecoder.Decode("", 58587), RTline.gt, TextDecoder.Decode("", 58795))
            XmlStore.WriteDoubleArrayToXM(ByWriter, TextDecoder.Decode("", 59634), RTline.Kx, TextDecoder.Decode("", 58795))
            XmlStore.WriteDoubleArrayToXM(ByWriter, TextDecoder.Decode("", 60725), RTline.v, TextDecoder.Decode("", 58795))


            ' Closes the element opened with rt; without this call, later output from the caller
            ' would end up nested inside this line's element.
            ByWriter.WriteEndElement()

        End Sub
#End Region

    End Class
End Module
