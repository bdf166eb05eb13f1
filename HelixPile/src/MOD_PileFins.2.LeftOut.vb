' Stores where each fin configuration is placed along a pile, and moves those placements to and
' from XML, tables and config lookups. A placement refers to a PileFinConfiguration only through
' CONFIG_TAG. That tag is matched against the shared Project3D.PileFinConfigs list by
' ReturnIndexFromTag, so an unmatched tag shows as Not found or is skipped rather than raising an
' error. WriteListXML and ReadListXML wrap the per-item WriteToXML and ReadXML, and GetLstart
' turns a placement into a distance from the top.
Partial Module MOD_PileFins
    Class PileFinArrangement
        Public LSTART As Double 'length from top if FromBottom is false, from bottom toward top if true
        Public CONFIG_TAG As String 'config TAG, reference to profile
        Public THETA_DEG As Double 'angle from initial position
        Public FromBottom As Boolean = False
        ''' <summary>
        ''' Builds a new list of per-item copies via Clone, so edits to the result do not reach the
        ''' originals; a Nothing list throws in the loop.
        ''' </summary>
        Public Shared Function CloneList(ByRef L As List(Of PileFinArrangement)) As List(Of PileFinArrangement)
            Dim oL As New List(Of PileFinArrangement)
            For Each itm As PileFinArrangement In L
                oL.Add(itm.Clone)
            Next
            Return oL
        End Function
        Public Function Clone() As PileFinArrangement
            Return New PileFinArrangement With {.LSTART = LSTART, .CONFIG_TAG = CONFIG_TAG, .THETA_DEG = THETA_DEG, .FromBottom = FromBottom}
        End Function
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional GENNAME As String = "PileFinArrangement")
            ' The ID passed in becomes the element's namespace URI as well as its ID attribute.
            w.WriteStartElement(GENNAME, ID)
            w.WriteAttributeString("ID", ID)
            'CODE HERE
            w.WriteElementString("LSTART", LSTART)
            w.WriteElementString("CONFIG_TAG", CONFIG_TAG)
            w.WriteElementString("THETA_DEG", THETA_DEG)
            w.WriteElementString("FromBottom", FromBottom)
            'END CODE
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Matches child elements by local name and ignores others, so missing elements keep their
        ''' current values; CDbl and CBool throw on text they cannot convert.
        ''' </summary>
        Public Sub ReadXML(ByRef wn As Xml.XmlNodeList)
            For Each ne As Xml.XmlNode In wn
                Dim Name As String = ne.LocalName
                Select Case Name
                        'CODE HERE
                    Case "LSTART" : LSTART = CDbl(ne.InnerText)
                    Case "CONFIG_TAG" : CONFIG_TAG = ne.InnerText
                    Case "THETA_DEG" : THETA_DEG = CDbl(ne.InnerText)
                    Case "FromBottom" : FromBottom = CBool(ne.InnerText)
                        'END CODE
                End Select
            Next
        End Sub
        Public Shared Sub WriteListXML(ByRef w As Xml.XmlWriter, ByRef L As List(Of PileFinArrangement), ByRef ID As String, Optional GENNAME As String = "PileFinArrangementList")
            w.WriteStartElement(GENNAME, ID)
            w.WriteAttributeString("ID", ID)
            'WRITE HERE THE LIST
            Dim cnt As Integer = -1
            ' A Nothing list still writes an empty wrapper element, which reads back as an empty
            ' list.
            If Not (L Is Nothing) Then
                For Each itm As PileFinArrangement In L
                    cnt += 1
                    ' Each item gets its zero-based position, converted to text, as its ID;
                    ' ReadListXML ignores these IDs and keeps element order.
                    itm.WriteToXML(w, cnt, "PileFinArrangement")
                Next
            End If
            w.WriteEndElement()
        End Sub
        Public Shared Sub ReadListXML(ByRef wn As Xml.XmlNodeList, ByRef L As List(Of PileFinArrangement))
            ' L is always replaced, so the caller's previous list is dropped even when wn has no
            ' matching children.
            L = New List(Of PileFinArrangement)
            'READ HERE THE LIST
            For Each ne As Xml.XmlNode In wn
                Dim Name As String = ne.LocalName
                Select Case Name
                    Case "PileFinArrangement" : Dim itm As New PileFinArrangement : itm.ReadXML(ne.ChildNodes) : L.Add(itm)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Returns the start measured from the top. Example: PileLength 20, LSTART 3, FromBottom
        ''' True gives 17; LSTART 25 gives -5 when LimitToZero is 0, otherwise 0.
        ''' </summary>
        Public Function GetLstart(ByRef PileLength As Double, LimitToZero As Double) As Double
            If FromBottom = False Then Return LSTART
            If LimitToZero = 0 Then Return (PileLength - LSTART)
            Return Math.Max(PileLength - LSTART, 0)
        End Function
        Public Shared Function GenerateTable(ByRef L As List(Of PileFinArrangement), ByRef MyI As ProjectInfoHelper.ProjectInfo2) As String(,)
            Dim maxIT As String = L.Count
            ' Row 0 holds headers and rows 1 to Count hold placements, giving 5 columns by Count+1
            ' rows; an empty list yields only the header row.
            Dim ColWP(4, maxIT) As String
            Dim cnt As Integer = 0
            ColWP(0, cnt) = "Lstart" & " (" & MyI.UnitL & ")"
            ColWP(1, cnt) = "Ref."
            ColWP(2, cnt) = GREEK_THETA & " (deg)"
            ColWP(3, cnt) = "Config."
            ColWP(4, cnt) = "Type"
            For Each wp As PileFinArrangement In L
                cnt += 1
                ' LSTART is shown as stored, rounded to 3 decimals, not passed through GetLstart.
                ColWP(0, cnt) = Math.Round(wp.LSTART, 3)
                If wp.FromBottom = True Then
                    ColWP(1, cnt) = "Top"
                Else
                    ColWP(1, cnt) = "Bottom"
                End If
                ColWP(2, cnt) = Math.Round(wp.THETA_DEG, 2)
                ' An unmatched tag gives a negative index, handled below as Not found instead of
                ' an out-of-range access.
                Dim IID As Integer = PileFinModule.PileFinConfiguration.ReturnIndexFromTag(MOD_3D_Project.Project3D.PileFinConfigs, wp.CONFIG_TAG)
                If IID >= 0 Then
                    ColWP(3, cnt) = MOD_3D_Project.Project3D.PileFinConfigs(IID).NAME
                Else
                    ColWP(3, cnt) = "Not found"
                End If
                ColWP(4, cnt) = "Plate" 'for the moment it is only possible to use PLATES
            Next
            Return ColWP
        End Function
        Public Shared Function GenerateTagListOfUsedConfigs(ByRef L As List(Of PileFinArrangement)) As List(Of String)
            ' Returns Nothing rather than an empty list for missing or empty input, so callers
            ' must test for it.
            If L Is Nothing Then Return Nothing
            If L.Count = 0 Then Return Nothing
            Dim res As New List(Of String)
            For Each fin As PileFinArrangement In L
                Dim id As Integer = PileFinModule.PileFinConfiguration.ReturnIndexFromTag(MOD_3D_Project.Project3D.PileFinConfigs, fin.CONFIG_TAG)
                ' Tags with no matching config are skipped, and each tag is kept once in order of
                ' first use; e.g. tags A, B, A, X with X unmatched give A, B.
                If id >= 0 AndAlso Not (res.Contains(fin.CONFIG_TAG)) Then
                    res.Add(fin.CONFIG_TAG)
                End If
            Next
            Return res
        End Function
        Public Shared Function GenerateListOfUsedConfigs(ByRef L As List(Of PileFinArrangement)) As List(Of PileFinModule.PileFinConfiguration)
            If L Is Nothing Then Return Nothing
            If L.Count = 0 Then Return Nothing
            Dim resName As New List(Of String)
            Dim res As New List(Of PileFinModule.PileFinConfiguration)
            For Each fin As PileFinArrangement In L
                Dim id As Integer = PileFinModule.PileFinConfiguration.ReturnIndexFromTag(MOD_3D_Project.Project3D.PileFinConfigs, fin.CONFIG_TAG)
                ' Deduplication is by tag, kept in resName, while res receives the shared config
                ' objects themselves rather than clones.
                If id >= 0 AndAlso Not (resName.Contains(fin.CONFIG_TAG)) Then
                    resName.Add(fin.CONFIG_TAG)
                    res.Add(MOD_3D_Project.Project3D.PileFinConfigs(id))
                End If
            Next
            Return res
        End Function

    End Class

End Module
