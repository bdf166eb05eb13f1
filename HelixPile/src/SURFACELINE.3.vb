Imports System.Math
Imports System.Xml

Partial Module SurfaceLineModule
    Partial Class SurfaceLine
        ''' <summary>
        ''' Written as the NAME element by WriteToXML and restored from it by ReadFromXML.
        ''' </summary>
        Public MyName As String
        Public UseAllStages As Boolean
        Public Index As Integer
        Public ParametersUsed As Integer
        ''' <summary>
        ''' Property1, Property2 and Property3 are parallel arrays with one entry per segment.
        ''' WriteToXML loops over Property1's bounds and indexes the other two with the same index,
        ''' so they must be at least as long whenever Property1 is not Nothing.
        ''' </summary>
        Public Property1() As Double
        Public Property2() As Double
        Public Property3() As Double
        Public GeneralType As Integer


        ''' <summary>
        ''' Tests every segment of Points against every segment of LinePoints and collects the
        ''' crossing points. Duplicates are then removed, and a crossing at the first or last X of
        ''' this line is dropped. The result is in order of this line's segments, then of
        ''' LinePoints' segments.
        ''' </summary>
        Public Function InternalPointsIntersect(ByRef LinePoints() As GraphDrawing2.DataPoint) As List(Of GraphDrawing2.DataPoint)
            InternalPointsIntersect = New List(Of GraphDrawing2.DataPoint)
            Dim i As Integer
            ' A missing line on either side gives an empty list rather than Nothing, so callers
            ' can always read Count.
            If Points Is Nothing Then Return InternalPointsIntersect
            If LinePoints Is Nothing Then Return InternalPointsIntersect
            Dim crossPoint As New GraphDrawing2.DataPoint
            i = -1
            ' i is the last vertex index, and the loops stop at i - 1 because segment m joins m
            ' and m + 1. A line with one point has no segments and yields an empty list.
            i = Points.GetUpperBound(0)
            For m = 0 To i - 1
                For j = 0 To LinePoints.GetUpperBound(0) - 1
                    ' crossPoint.X and crossPoint.Y receive the crossing coordinates from the
                    ' helper, and the point is added only when it reports a crossing.
                    If (GeometryHelpers.LineSegmentsIntesect(Points(m), Points(m + 1), LinePoints(j), LinePoints(j + 1), crossPoint.X, crossPoint.Y) = True) Then
                        InternalPointsIntersect.Add(crossPoint)
                    End If
                Next
            Next
            If (InternalPointsIntersect.Count <= 0) Then Return InternalPointsIntersect
            ' Duplicates go before the end checks, so a crossing reported by two segments that
            ' share a vertex counts once.
            Call GeometryHelpers.ListRemoveDuplicates(InternalPointsIntersect)
            ' Only the first entry is checked and only X is compared, rounded to 15 decimals. For
            ' example, a crossing at (0, 3) on a line starting at (0, 0) is also dropped.
            If Round(InternalPointsIntersect.Item(0).X, 15) = Round(Points(0).X, 15) Then
                InternalPointsIntersect.RemoveAt(0)
            End If
            ' The first removal may have emptied the list, and Item(k) would then fail.
            If InternalPointsIntersect.Count <= 0 Then Return InternalPointsIntersect
            Dim k As Integer = InternalPointsIntersect.Count - 1
            ' The last entry is compared with the last vertex on X alone, the same way the first
            ' was.
            If Round(InternalPointsIntersect.Item(k).X, 15) = Round(Points(i).X, 15) Then
                InternalPointsIntersect.RemoveAt(k)
            End If
        End Function

        ''' <summary>
        ''' Same search as the other overload, but the other line arrives as separate coordinate
        ''' arrays. yyy needs at least as many entries as xxx. SEGMENTforXpoint receives, for each
        ''' crossing, the index of this line's segment it lies on, kept parallel to the returned
        ''' list.
        ''' </summary>
        Public Function InternalPointsIntersect(ByRef xxx() As Double, ByRef yyy() As Double, ByRef SEGMENTforXpoint As List(Of Integer)) As List(Of GraphDrawing2.DataPoint)
            InternalPointsIntersect = New List(Of GraphDrawing2.DataPoint)
            ' Cleared before the early returns, so callers never see stale segment indexes.
            SEGMENTforXpoint.Clear()
            Dim i, m As Integer
            If Points Is Nothing Then Return InternalPointsIntersect
            If xxx Is Nothing Then Return InternalPointsIntersect
            Dim segStart As New GraphDrawing2.DataPoint
            Dim segEnd As New GraphDrawing2.DataPoint
            Dim crossPoint As New GraphDrawing2.DataPoint
            i = -1
            i = Points.GetUpperBound(0)
            For m = 0 To i - 1
                For j = 0 To xxx.GetUpperBound(0) - 1
                    segStart.X = xxx(j) : segStart.Y = yyy(j)
                    segEnd.X = xxx(j + 1) : segEnd.Y = yyy(j + 1)
                    If (GeometryHelpers.LineSegmentsIntesect(Points(m), Points(m + 1), segStart, segEnd, crossPoint.X, crossPoint.Y) = True) Then
                        InternalPointsIntersect.Add(crossPoint)
                        SEGMENTforXpoint.Add(m)
                    End If
                Next
            Next
            If (InternalPointsIntersect.Count <= 0) Then Return InternalPointsIntersect
            Call GeometryHelpers.ListRemoveDuplicates(InternalPointsIntersect)
            If Round(InternalPointsIntersect.Item(0).X, 15) = Round(Points(0).X, 15) Then
                InternalPointsIntersect.RemoveAt(0)
                ' Removed together with the point so both lists stay index-aligned.
                SEGMENTforXpoint.RemoveAt(0)
            End If
            If InternalPointsIntersect.Count <= 0 Then Return InternalPointsIntersect
            m = InternalPointsIntersect.Count - 1
            ' Walks backwards so RemoveAt never shifts an entry not yet visited. Unlike the other
            ' overload, it removes every crossing that matches the last vertex in both X and Y,
            ' not only the last entry.
            Do While m >= 0
                If Round(InternalPointsIntersect.Item(m).X, 15) = Round(Points(i).X, 15) And Round(InternalPointsIntersect.Item(m).Y, 15) = Round(Points(i).Y, 15) Then
                    InternalPointsIntersect.RemoveAt(m)
                    SEGMENTforXpoint.RemoveAt(m)
                End If
                m -= 1
            Loop
        End Function

        ''' <summary>
        ''' Cuts this line at a crossing, using the point and segment lists built by the xxx/yyy
        ''' overload of InternalPointsIntersect. With linetype 1 it keeps the part before the first
        ''' crossing; otherwise it works on the last crossing and removes leading points. XXX and
        ''' YYY are trimmed alongside Points so the three stay the same length. If no branch
        ''' matches, nothing changes.
        ''' </summary>
        Public Sub AdjustLineForInternalIntersectionPoints(ByRef InPut As List(Of GraphDrawing2.DataPoint), ByRef SEGMENTforXpoint As List(Of Integer), ByRef linetype As Integer, ByRef XXX() As Double, ByRef YYY() As Double)
            Dim i, S1, S2 As Integer
            If SEGMENTforXpoint.Count = 0 Then Return
            ' Number of decimals used in the vertex comparisons below.
            S2 = 15
            If linetype = 1 Then
                'Κατά την περίπτωση όπου το σημείο αυτό προηγείται άλλων σημείων στην γραμμή
                If Round(InPut(0).X, S2) = Round(Points(SEGMENTforXpoint(0)).X, S2) And Round(InPut(0).Y, S2) = Round(Points(SEGMENTforXpoint(0)).Y, S2) Then
                    i = SEGMENTforXpoint(0)
                    ' The crossing sits on the segment's start vertex, so everything after it is
                    ' dropped. For example, with the crossing at Points(2) on segment 2, Points
                    ' keeps indexes 0 to 2.
                    ReDim Preserve Points(i), XXX(i), YYY(i)
                    Exit Sub
                ElseIf SEGMENTforXpoint(0) < Points.GetUpperBound(0) Then
                    'Κατά την περίπτωση οπού το σημείο αυτό προηγείται άλλων σημείων στην γραμμή
                    i = SEGMENTforXpoint(0) + 1
                    ' The vertex after the segment start becomes the crossing and later vertices
                    ' are dropped. For example, a crossing between Points(2) and Points(3) leaves
                    ' indexes 0 to 3, with Points(3) set to the crossing.
                    ReDim Preserve Points(i)
                    Points(i).X = InPut(0).X
                    Points(i).Y = InPut(0).Y
                    ReDim Preserve XXX(i), YYY(i)
                    Exit Sub
                End If
            Else
                'Κατά την περίπτωση όπου το σημείο αυτό επόμενο άλλων σημείων στην γραμμή
                i = InPut.Count - 1
                ' Here i is the last crossing's position in InPut, used both to pick its segment
                ' and as the point index for the removals below.
                If Round(InPut(i).X, S2) = Round(Points(SEGMENTforXpoint(i)).X, S2) And Round(InPut(i).Y, S2) = Round(Points(SEGMENTforXpoint(i)).Y, S2) Then
                    For k = i - 1 To 0 Step -1
                        ' Removing from high to low keeps lower indexes valid, and the same index
                        ' is removed from Points, XXX and YYY.
                        Call RemovePoint(Me, k)
                        Call GeometryHelpers.Array_RemoveItem(XXX, k)
                        Call GeometryHelpers.Array_RemoveItem(YYY, k)
                    Next
                    Exit Sub
                ElseIf SEGMENTforXpoint(i) < Points.GetUpperBound(0) Then
                    'Κατά την περίπτωση όπου το σημείο αυτό επόμενο άλλων σημείων στην γραμμή
                    S1 = Max(SEGMENTforXpoint(i) - 1, 0)
                    ' Example: a crossing on segment 5 gives S1 = 4. Points(4) takes the crossing,
                    ' and the loop below removes indexes 1 and 0.
                    Points(S1).X = InPut(i).X
                    Points(S1).Y = InPut(i).Y
                    ' Removals happen only when S1 is at least 3.
                    If S1 - 3 >= 0 Then
                        For k = S1 - 3 To 0 Step -1
                            Call RemovePoint(Me, k)
                            Call GeometryHelpers.Array_RemoveItem(XXX, k)
                            Call GeometryHelpers.Array_RemoveItem(YYY, k)
                        Next
                    End If
                    Exit Sub
                End If
            End If
        End Sub

        ''' <summary>
        ''' Wraps the items in one LISTNAME element and gives them IDs 0, 1, 2 in list order. A
        ''' Nothing list writes an empty wrapper. The default item name matches what ReadXMLlist
        ''' accepts.
        ''' </summary>
        Public Shared Sub WriteListToXML(ByRef X As Xml.XmlWriter, ByRef inputList As List(Of SurfaceLine), ByRef LISTNAME As String, ByRef LISTID As String)
            X.WriteStartElement(LISTNAME)
            ' COUNT carries whatever text the caller passes; it is not computed from the list.
            X.WriteAttributeString("COUNT", LISTID)
            Dim jj As Integer = -1
            If Not inputList Is Nothing Then
                For Each item In inputList
                    jj += 1
                    item.WriteToXML(X, jj)
                Next
            End If
            X.WriteEndElement()
        End Sub

        ''' <summary>
        ''' The element order matters to ReadFromXML: COUNT must come before the point block,
        ''' because the reader uses it to size and gate Points. Counts are written as upper bounds,
        ''' with -1 for none.
        ''' </summary>
        Public Sub WriteToXML(ByRef X As Xml.XmlWriter, ByRef ID As String, Optional ByVal GENNAME As String = "SurfaceLine")
            Dim i As Integer
            X.WriteStartElement(GENNAME)

            X.WriteAttributeString("ID", ID)
            X.WriteElementString("NAME", MyName)
            X.WriteElementString("USEALLSTAGES", UseAllStages)
            X.WriteElementString("PARAMETERSUSED", ParametersUsed)
            X.WriteElementString("GENERALTYPE", GeneralType)
            X.WriteElementString("OCR", OCR)
            i = -1
            If Not Points Is Nothing Then
                i = Points.GetUpperBound(0)
            End If
            ' An upper bound, not a count: three points are written as 2.
            X.WriteElementString("COUNT", i)
            If i >= 0 Then
                ' The point block is named SurfaceLine, the same as the default element name; the
                ' reader matches it as a child of the line element.
                Call XmlStore.WriteDpointArrayToXML(X, Points, "SurfaceLine", i)
            End If
            X.WriteElementString("INDEX", Index)
            ' Labels(0) goes to LINEAUXSTR2 and Labels(1) to LINEAUXSTR1, and the reader maps them
            ' back the same way. Labels needs at least four entries, and entry 2 is not written.
            X.WriteElementString("LINEAUXSTR2", Labels(0))
            X.WriteElementString("LINEAUXSTR1", Labels(1))
            X.WriteElementString("LINEAUXSTR3", Labels(3))
            i = -1
            ' The SEGMENTS block is written only when StageIndexes exists. Its ID attribute
            ' repeats the upper bound, and the reader sizes the array from that attribute.
            If (StageIndexes Is Nothing) Then
                X.WriteElementString("SEGMENTSWITHASTD", i)
            Else
                i = StageIndexes.GetUpperBound(0)
                X.WriteElementString("SEGMENTSWITHASTD", i)
                X.WriteStartElement("SEGMENTS")
                X.WriteAttributeString("ID", i)
                For m = 0 To i
                    X.WriteElementString("SEG", StageIndexes(m))
                Next
                X.WriteEndElement()
            End If

            If Property1 Is Nothing Then
                X.WriteElementString("SURFACELINEPROPERTIES", -1)
            Else
                i = Property1.GetUpperBound(0)
                X.WriteElementString("SURFACELINEPROPERTIES", i)
                X.WriteStartElement("PROPERTIES")
                X.WriteAttributeString("ID", CStr(i))
                For m = 0 To i
                    X.WriteStartElement("PROPERTIES.SURFACELINE.SEG")
                    ' The reader places each segment's values by this ID, not by document order.
                    X.WriteAttributeString("ID", CStr(m))
                    X.WriteElementString("PROPERTY1", Property1(m))
                    X.WriteElementString("PROPERTY2", Property2(m))
                    X.WriteElementString("PROPERTY3", Property3(m))
                    X.WriteEndElement()
                Next
                X.WriteEndElement()
            End If
            X.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Clears the target list first, then builds one SurfaceLine per node named SurfaceLine;
        ''' any other node is ignored.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef xmlList As XmlNodeList, ByRef ListOfSurfaceLines As List(Of SurfaceLine))
            ListOfSurfaceLines.Clear()
            Dim sfl As XmlNode
            For Each sfl In xmlList
                Select Case sfl.LocalName
                    Case "SurfaceLine"
                        Dim newLine As New SurfaceLine
                        newLine.ReadFromXML(sfl)
                        ListOfSurfaceLines.Add(newLine)
                End Select
            Next sfl
        End Sub

        ''' <summary>
        ''' Labels is reset to four empty entries and Points to Nothing. Other fields keep their old
        ''' values unless their element is present. Text is converted implicitly, so a non-numeric
        ''' value in a numeric element throws. xx1 is reused as scratch, so the point block must
        ''' follow COUNT with no other counted element between them.
        ''' </summary>
        Public Sub ReadFromXML(ByRef XL As XmlNode)
            Dim xx1, xx As Integer
            Dim sfl As XmlNode
            Dim xntp2 As XmlNode
            Dim xntp1 As XmlNode
            xx1 = -1
            ReDim Labels(3)
            Points = Nothing
            For Each sfl In XL.ChildNodes
                Select Case sfl.LocalName
                    Case "NAME"
                        Me.MyName = sfl.InnerText
                    Case "USEALLSTAGES"
                        Me.UseAllStages = sfl.InnerText
                    Case "PARAMETERSUSED"
                        ParametersUsed = sfl.InnerText
                    Case "GENERALTYPE"
                        GeneralType = sfl.InnerText
                    Case "OCR"
                        OCR = sfl.InnerText
                    Case "COUNT"
                        xx1 = sfl.InnerText
                        ' A COUNT of -1 gives an empty array rather than Nothing, and the point
                        ' block is then skipped.
                        ReDim Points(xx1)
                    Case "SurfaceLine"
                        If xx1 >= 0 Then
                            Call XmlStore.ReadDpointArrayFromXML(sfl, Points)
                        End If
                    Case "INDEX"
                        Index = sfl.InnerText
                    Case "LINEAUXSTR2"
                        Labels(0) = sfl.InnerText
                    Case "LINEAUXSTR1"
                        Labels(1) = sfl.InnerText
                    Case "LINEAUXSTR3"
                        Labels(3) = sfl.InnerText
                    Case "SEGMENTSWITHASTD"
                        xx1 = sfl.InnerText
                    Case "SEGMENTS"
                        ' Sized from the ID attribute, and then filled from the SEG children in
                        ' document order, so there must be at most ID + 1 children. A negative ID
                        ' leaves StageIndexes as Nothing.
                        xx = sfl.Attributes.Item("ID").InnerText
                        StageIndexes = Nothing
                        If xx >= 0 Then
                            ReDim StageIndexes(xx)
                            Dim lll As Integer = -1
                            For Each xntp1 In sfl.ChildNodes
                                lll += 1
                                Me.StageIndexes(lll) = xntp1.InnerText
                            Next
                        End If

                    Case "SURFACELINEPROPERTIES"
                        xx1 = sfl.InnerText
                    Case "PROPERTIES"
                        ' The three arrays are sized from the attribute, and each value goes to
                        ' the index in its segment's ID. A missing PROPERTY element leaves that
                        ' entry at 0.
                        xx1 = CInt(sfl.Attributes.Item("ID").InnerText)
                        Property1 = Nothing
                        Property2 = Nothing
                        Property3 = Nothing
                        If xx1 >= 0 Then
                            ReDim Property1(xx1), Property2(xx1), Property3(xx1)
                            Dim lll As Integer
                            For Each xntp1 In sfl.ChildNodes
                                Select Case xntp1.LocalName
                                    Case "PROPERTIES.SURFACELINE.SEG"
                                        lll = CInt(xntp1.Attributes.Item("ID").InnerText)
                                        For Each xntp2 In xntp1.ChildNodes
                                            Select Case xntp2.LocalName
                                                Case "PROPERTY1"
                                                    Property1(lll) = CDbl(xntp2.InnerText)
                                                Case "PROPERTY2"
                                                    Property2(lll) = CDbl(xntp2.InnerText)
                                                Case "PROPERTY3"
                                                    Property3(lll) = CDbl(xntp2.InnerText)
                                            End Select
                                        Next
                                End Select
                            Next
                        End If
                End Select
            Next sfl
        End Sub

        ''' <summary>
        ''' Writes one point as a DPOINT element whose ID attribute is INVARNAME. CStr formats X and
        ''' Y with the current culture, so a reader must parse them with a compatible culture.
        ''' </summary>
        Public Sub DpointToXML(ByRef X As XmlWriter, ByRef inpoint As GraphDrawing2.DataPoint, ByRef INVARNAME As String)
            X.WriteStartElement("DPOINT")
            X.WriteAttributeString("ID", INVARNAME)
            X.WriteElementString("X", CStr(inpoint.X))
            X.WriteElementString("Y", CStr(inpoint.Y))
            X.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Rebuilds Points from the list, copying coordinates into new DataPoint entries. An empty
        ''' list leaves Points as Nothing, unlike ReadFromXML with a COUNT of -1, which leaves an
        ''' empty array.
        ''' </summary>
        Public Sub ResetFromPointList(ByRef inlist As List(Of GraphDrawing2.DataPoint))
            Points = Nothing
            If inlist.Count = 0 Then Exit Sub
            Dim lastIndex As Integer = inlist.Count - 1
            ReDim Points(lastIndex)
            For i = 0 To lastIndex
                Points(i) = New GraphDrawing2.DataPoint
                Points(i).X = inlist(i).X
                Points(i).Y = inlist(i).Y
            Next
        End Sub

    End Class

End Module
