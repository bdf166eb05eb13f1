' Serializes Waler analysis results to XML through an XmlWriter and loads them back from a node
' list. WriteXMLresultsList opens a wrapper element, writes one scalar, and then calls
' WriteXMLresults on each Waler, passing the Waler's zero-based position as its stage attribute.
' WriteXMLresults writes one element per Waler with coordinate and span arrays, scalar maxima, and
' one child element per stage result. ReadXMLresultsList walks the nodes in order and gives the
' children of each "WalerResults" node to the Waler at the matching list position, so those
' objects must already be in the list in the written order. Element and attribute names come from
' TextDecoder.Decode calls.
Imports System.Windows.Forms.DataVisualization.Charting
Imports COM = System.Runtime.InteropServices.Marshal


Partial Module WalerAnalysis

  Partial Public Class Waler

    Public Shared Sub WriteXMLresultsList(ByRef message As Xml.XmlWriter, ByRef IN_RESarr As List(Of Waler), Optional ByRef sname As String = "WalerResultsList")
      message.WriteStartElement(sname)
      message.WriteAttributeString(TextDecoder.Decode("", 60037), TextDecoder.Decode("", 61742))

      ' The value written is the highest index, not the item count: for three Walers it writes
      ' "2", and for an empty list it writes "-1" while the loop below writes nothing.
      Dim count As Integer = IN_RESarr.Count - 1
      message.WriteElementString(TextDecoder.Decode("", 59092), CStr(count))
      ' qstart starts at -1 and is incremented before use, so the first Waler gets stage "0", the
      ' second "1", and so on.
      Dim qstart As Integer = -1
      For Each item As Waler In IN_RESarr
        qstart += 1
        item.WriteXMLresults(message, CStr(qstart), TextDecoder.Decode("", 61031))
      Next
      message.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Nodes are matched to the list by their order, not by any attribute: the n-th "WalerResults"
    ''' node fills IN_RESarr(n-1). The list must already hold at least as many Waler objects as
    ''' there are such nodes, or the indexing throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Shared Sub ReadXMLresultsList(ByRef IN_XMLarr As Xml.XmlNodeList, ByRef IN_RESarr As List(Of Waler))
      Dim mymax As Integer = -1
      For Each call_node As Xml.XmlNode In IN_XMLarr
        Dim Result_node As Xml.XmlNode = call_node
        Dim Results_nodename As String = Result_node.LocalName
        ' Nodes with any other local name are skipped and do not advance mymax, so they do not
        ' shift which Waler the next results node fills.
        Select Case Results_nodename
          Case "WalerResults"
            mymax += 1
            ' The existing object is updated in place by ReadXMLresults; nothing is added to or
            ' replaced in the list.
            Dim myres As Waler = IN_RESarr(mymax)
            myres.ReadXMLresults(Result_node.ChildNodes)
          Case Else
        End Select
      Next
    End Sub

    ''' <summary>
    ''' stage is written as an attribute on the opened element, and that element stays open until
    ''' the final WriteEndElement so all data below is nested inside it.
    ''' </summary>
    Public Sub WriteXMLresults(ByRef message As Xml.XmlWriter, ByVal stage As String, Optional ByRef sname As String = "WalerResults")
      message.WriteStartElement(sname)
      message.WriteAttributeString(TextDecoder.Decode("", 61749), stage)

      ' A null array is left out entirely rather than written as an empty element, so a reader has
      ' to cope with these elements being absent.
      If Me.Results.CoordX IsNot Nothing Then XmlStore.WriteDoubleArrayToXM(message, TextDecoder.Decode("", 62794), Me.Results.CoordX, TextDecoder.Decode("", 62794))
      If Me.Results.CoordY IsNot Nothing Then XmlStore.WriteDoubleArrayToXM(message, TextDecoder.Decode("", 60453), Me.Results.CoordY, TextDecoder.Decode("", 60453))
      If Me.Results.SpanLength IsNot Nothing Then XmlStore.WriteDoubleArrayToXM(message, TextDecoder.Decode("", 57626), Me.Results.SpanLength, TextDecoder.Decode("", 57626))
      ' Scalars are always written and are converted with CStr, which formats numbers using the
      ' current culture, so the decimal separator depends on the machine's regional settings.
      message.WriteElementString(TextDecoder.Decode("", 60085), CStr(Me.Results.iSTRmax))
      message.WriteElementString(TextDecoder.Decode("", 60847), CStr(Me.Results.MMax))
      message.WriteElementString(TextDecoder.Decode("", 59183), CStr(Me.Results.Pmax))
      message.WriteElementString(TextDecoder.Decode("", 63179), CStr(Me.Results.QLmax))
      message.WriteElementString(TextDecoder.Decode("", 62922), CStr(Me.Results.StressCheckMax))
      message.WriteElementString(TextDecoder.Decode("", 60333), CStr(Me.Results.StressCheckMaxM))
      message.WriteElementString(TextDecoder.Decode("", 60445), CStr(Me.Results.StressCheckMaxV))
      message.WriteElementString(TextDecoder.Decode("", 59874), CStr(Me.Results.Vmax))
      message.WriteElementString(TextDecoder.Decode("", 63487), CStr(Me.Results.Wmax))

      ' GetUpperBound(0) returns -1 for a zero-length array, so this test skips both a null RES
      ' and an empty one; no per-stage elements are written in either case.
      If Me.Results.RES IsNot Nothing AndAlso Me.Results.RES.GetUpperBound(0) >= 0 Then
        ' max starts at -1 and is incremented before use, so the first stage element gets "0". It
        ' uses the same attribute key as the outer element, but here it counts stages within this
        ' Waler.
        Dim max As Integer = -1
        For Each item As WalerBeamStageResults In Me.Results.RES
          max += 1
          message.WriteStartElement(TextDecoder.Decode("", 61561))
          message.WriteAttributeString(TextDecoder.Decode("", 61749), CStr(max))

          message.WriteElementString(TextDecoder.Decode("", 59689), CStr(item.DYmax))
          message.WriteElementString(TextDecoder.Decode("", 63510), CStr(item.ImaxDY))
          message.WriteElementString(TextDecoder.Decode("", 60456), CStr(item.ImaxM))
          message.WriteElementString(TextDecoder.Decode("", 57691), CStr(item.ImaxV))
          message.WriteElementString(TextDecoder.Decode("", 58198), CStr(item.iSTRmaxM))
          message.WriteElementString(TextDecoder.Decode("", 63142), CStr(item.iSTRmaxV))
          message.WriteElementString(TextDecoder.Decode("", 58424), CStr(item.Mmax))
          message.WriteElementString(TextDecoder.Decode("", 59874), CStr(item.Vmax))

          message.WriteElementString(TextDecoder.Decode("", 62922), CStr(item.StressCheckMax))
          message.WriteElementString(TextDecoder.Decode("", 60333), CStr(item.StressCheckMaxM))
          message.WriteElementString(TextDecoder.Decode("", 60445), CStr(item.StressCheckMaxV))

          message.WriteElementString(TextDecoder.Decode("", 63179), CStr(item.QLmax))
          message.WriteElementString(TextDecoder.Decode("", 59874), CStr(item.Vmax))
          ' Each per-stage array has its own element name but passes the same final tag argument,
          ' so the arrays differ only by their enclosing name. Null arrays are omitted, as with
          ' the outer arrays.
          If item.DYI IsNot Nothing Then XmlStore.WriteDoubleArrayToXM(message, TextDecoder.Decode("", 59463), item.DYI, TextDecoder.Decode("", 60589))
          If item.DYJ IsNot Nothing Then XmlStore.WriteDoubleArrayToXM(message, TextDecoder.Decode("", 61161), item.DYJ, TextDecoder.Decode("", 60589))
          If item.FS IsNot Nothing Then XmlStore.WriteDoubleArrayToXM(message, TextDecoder.Decode("", 57622), item.FS, TextDecoder.Decode("", 60589))
          If item.Lub IsNot Nothing Then XmlStore.WriteDoubleArrayToXM(message, TextDecoder.Decode("", 59630), item.Lub, TextDecoder.Decode("", 60589))
          If item.Lux IsNot Nothing Then XmlStore.WriteDoubleArrayToXM(message, TextDecoder.Decode("", 60434), item.Lux, TextDecoder.Decode("", 60589))
          If item.Luy IsNot Nothing Then XmlStore.WriteDoubleArrayToXM(message, TextDecoder.Decode("", 60032), item.Luy, TextDecoder.Decode("", 60589))
          If item.MI IsNot Nothing Then XmlStore.WriteDoubleArrayToXM(message, TextDecoder.Decode("", 60082), item.MI, TextDecoder.Decode("", 60589))
          If item.MJ IsNot Nothing Then XmlStore.WriteDoubleArrayToXM(message, TextDecoder.Decode("", 62726), item.MJ, TextDecoder.Decode("", 60589))
          If item.McapL IsNot Nothing Then XmlStore.WriteDoubleArrayToXM(message, TextDecoder.Decode("", 59652), item.McapL, TextDecoder.Decode("", 60589))
          If item.McapR IsNot Nothing Then XmlStore.WriteDoubleArrayToXM(message, TextDecoder.Decode("", 58803), item.McapR, TextDecoder.Decode("", 60589))
          If item.VcapL IsNot Nothing Then XmlStore.WriteDoubleArrayToXM(message, TextDecoder.Decode("", 58166), item.VcapL, TextDecoder.Decode("", 60589))
          If item.VcapR IsNot Nothing Then XmlStore.WriteDoubleArrayToXM(message, TextDecoder.Decode("", 61650), item.VcapR, TextDecoder.Decode("", 60589))
          If item.PI IsNot Nothing Then XmlStore.WriteDoubleArrayToXM(message, TextDecoder.Decode("", 63109), item.PI, TextDecoder.Decode("", 60589))
          If item.PJ IsNot Nothing Then XmlStore.WriteDoubleArrayToXM(message, TextDecoder.Decode("", 58534), item.PJ, TextDecoder.Decode("", 60589))
          If item.VI IsNot Nothing Then XmlStore.WriteDoubleArrayToXM(message, TextDecoder.Decode("", 62073), item.VI, TextDecoder.Decode("", 60589))
          If item.VJ IsNot Nothing Then XmlStore.WriteDoubleArrayToXM(message, TextDecoder.Decode("", 63512), item.VJ, TextDecoder.Decode("", 60589))
          If item.QL IsNot Nothing Then XmlStore.WriteDoubleArrayToXM(message, TextDecoder.Decode("", 58950), item.QL, TextDecoder.Decode("", 60589))

          If item.WeightI IsNot Nothing Then XmlStore.WriteDoubleArrayToXM(message, TextDecoder.Decode("", 60386), item.WeightI, TextDecoder.Decode("", 60589))
          If item.WeightJ IsNot Nothing Then XmlStore.WriteDoubleArrayToXM(message, TextDecoder.Decode("", 60280), item.WeightJ, TextDecoder.Decode("", 60589))

          If item.StressCheck IsNot Nothing Then XmlStore.WriteDoubleArrayToXM(message, TextDecoder.Decode("", 59779), item.StressCheck, TextDecoder.Decode("", 60589))
          If item.StressCheckM IsNot Nothing Then XmlStore.WriteDoubleArrayToXM(message, TextDecoder.Decode("", 58252), item.StressCheckM, TextDecoder.Decode("", 60589))
          If item.StressCheckV IsNot Nothing Then XmlStore.WriteDoubleArrayToXM(message, TextDecoder.Decode("", 62749), item.StressCheckV, TextDecoder.Decode("", 60589))

          ' MyXML is written last inside the stage element through FractionBuilder.WriteXMLArray,
          ' using two decoded names of its own.
          If item.MyXML IsNot Nothing Then FormulaFormatting.FractionBuilder.WriteXMLArray(message, item.MyXML, TextDecoder.Decode("", 58832), TextDecoder.Decode("", 57543))
          ' This closes the per-stage element opened at the top of this loop pass, keeping each
          ' stage's data in its own element.
          message.WriteEndElement()
        Next item
      End If
      ' This closes the results element opened at the start of the method, which keeps the
      ' document balanced for the caller's wrapper.
      message.WriteEndElement()
    End Sub
  End Class
End Module
