' Saves arrays and lists of data points, booleans, integers and doubles to XML through an
' XmlWriter, and rebuilds them from XmlNode trees. Each writer opens an element named by the
' caller with an ID attribute. It then writes a count element holding the upper bound, or -1 when
' there is nothing, followed by one Point child per item with an ID attribute and its value
' children. Each reader walks the child nodes in document order, sizes its target when it meets
' the count element and fills entries as Point elements arrive, so the count must come before the
' points, which is the order the writers use. Writer and reader must agree on tag names: Npoints,
' X and Z for data points; Points and Value for scalars; ni, nj, i and j for two-dimensional
' arrays.
#Region "Imports"

Imports MODgraphs
Imports System.Xml
Imports DeepExCloud

#End Region

Partial Module MOD_HelicalPileAnalysisSettings
#Region "Writing data to XML files"

#Region "Writing chains into XML files"

    ''' <summary>
    ''' Npoints holds the upper bound, not the count: a three-point array writes 2, and the loop
    ''' emits Points with IDs 0, 1 and 2.
    ''' </summary>
    Sub WriteDpointArrayToXML(ByRef x As XmlWriter, ByRef s As GraphDrawing2.DataPoint(), ByRef GenName As String, ByRef ID As String)

        Dim i, n As Integer

        x.WriteStartElement(GenName)
        x.WriteAttributeString("ID", ID)

        ' A Nothing array writes Npoints -1 and no Point children, so ReadDpointArrayFromXML skips
        ' its ReDim and leaves the target array as it was.
        If Not s Is Nothing Then
            n = s.GetUpperBound(0)
            x.WriteElementString("Npoints", n)
            For i = 0 To n
                x.WriteStartElement("Point")
                x.WriteAttributeString("ID", i)
                ' The Y coordinate is stored under the tag Z, and both data point readers map Z
                ' back to Y, so these tag names must change together.
                x.WriteElementString("X", s(i).X)
                x.WriteElementString("Z", s(i).Y)
                x.WriteEndElement()
            Next
        Else
            x.WriteElementString("Npoints", -1)
        End If
        x.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Writes the same layout as the array version, so either data point reader can load the
    ''' output; an empty list gives Count - 1 = -1, and For 0 To -1 runs zero times.
    ''' </summary>
    Sub WriteDpointListToXML(ByRef x As XmlWriter, ByRef s As List(Of GraphDrawing2.DataPoint), ByRef GenName As String, ByRef ID As String)

        Dim i, n As Integer

        x.WriteStartElement(GenName)
        x.WriteAttributeString("ID", ID)

        If Not s Is Nothing Then
            n = s.Count - 1
            x.WriteElementString("Npoints", n)
            For i = 0 To n
                x.WriteStartElement("Point")
                x.WriteAttributeString("ID", i)
                x.WriteElementString("X", s(i).X)
                x.WriteElementString("Z", s(i).Y)
                x.WriteEndElement()
            Next
        Else
            x.WriteElementString("Npoints", -1)
        End If
        x.WriteEndElement()
    End Sub

    ''' <summary>
    ''' A zero-length array also has upper bound -1, so it is saved the same way as Nothing: Points
    ''' -1 and no Point children.
    ''' </summary>
    Sub WriteBooleanArrayToXM(ByRef x As XmlWriter, ByRef GenName As String, ByRef B() As Boolean, ByRef ID As String)

        x.WriteStartElement(GenName)
        x.WriteAttributeString("ID", ID)

        Dim i, n As Integer
        n = -1
        If Not B Is Nothing Then
            n = B.GetUpperBound(0)
        End If
        x.WriteElementString("Points", n)
        If n >= 0 Then
            For i = 0 To n
                x.WriteStartElement("Point")
                x.WriteAttributeString("ID", i)
                ' The Boolean is turned into text by Visual Basic's implicit conversion, and the
                ' readers parse it back with CBool.
                x.WriteElementString("Value", B(i))
                x.WriteEndElement()
            Next
        End If

        x.WriteEndElement()
    End Sub

    ''' <summary>
    ''' The caller must pass an existing list, because B.Count is read without a Nothing check; an
    ''' empty list writes Points -1.
    ''' </summary>
    Sub WriteBooleanListToXML(ByRef x As XmlWriter, ByRef GenName As String, ByRef B As List(Of Boolean), ByRef ID As String)

        x.WriteStartElement(GenName)
        x.WriteAttributeString("ID", ID)

        Dim i, n As Integer
        n = B.Count - 1
        x.WriteElementString("Points", n)
        If n >= 0 Then
            For i = 0 To n
                x.WriteStartElement("Point")
                x.WriteAttributeString("ID", i)
                x.WriteElementString("Value", B(i))
                x.WriteEndElement()
            Next
        End If
        x.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Writes the upper bound of each dimension, then one Point per cell in row-major order. For
    ''' example, a 2 by 3 array writes ni 1, nj 2 and six Points.
    ''' </summary>
    Sub WriteBoolean2ArrayToXML(ByRef x As XmlWriter, ByRef GenName As String, ByRef B(,) As Boolean, ByRef ID As String)

        Dim i, j, ni, nj, k As Integer

        x.WriteStartElement(GenName)
        x.WriteAttributeString("ID", ID)
        If Not B Is Nothing Then
            ni = B.GetUpperBound(0)
            nj = B.GetUpperBound(1)
            x.WriteElementString("ni", ni)
            x.WriteElementString("nj", nj)
        Else
            x.WriteElementString("ni", -1)
            x.WriteElementString("nj", -1)
            ni = -1 : nj = -1
        End If
        ' If either bound is negative (a Nothing array or a zero-length dimension), only ni and nj
        ' are written.
        If ni >= 0 And nj >= 0 Then
            k = -1
            For i = 0 To ni
                For j = 0 To nj
                    x.WriteStartElement("Point")
                    k = k + i
                    x.WriteAttributeString("ID", k)
                    ' The two-dimensional readers place each value by these i and j children, not
                    ' by the ID attribute.
                    x.WriteElementString("i", i)
                    x.WriteElementString("j", j)
                    x.WriteElementString("Value", B(i, j))
                    x.WriteEndElement()
                Next
            Next
        End If
        x.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Uses the same layout as the Boolean version, and ReadInteger2ArrayXML parses each Value with
    ''' CInt.
    ''' </summary>
    Sub WriteInteger2ArrayToXML(ByRef x As XmlWriter, ByRef GenName As String, ByRef B(,) As Integer, ByRef ID As String)

        Dim i, j, ni, nj, k As Integer

        x.WriteStartElement(GenName)
        x.WriteAttributeString("ID", ID)
        If Not B Is Nothing Then
            ni = B.GetUpperBound(0)
            nj = B.GetUpperBound(1)
            x.WriteElementString("ni", ni)
            x.WriteElementString("nj", nj)
        Else
            x.WriteElementString("ni", -1)
            x.WriteElementString("nj", -1)
            ni = -1 : nj = -1
        End If
        If ni >= 0 And nj >= 0 Then
            k = -1
            For i = 0 To ni
                For j = 0 To nj
                    x.WriteStartElement("Point")
                    k = k + i
                    x.WriteAttributeString("ID", k)
                    x.WriteElementString("i", i)
                    x.WriteElementString("j", j)
                    x.WriteElementString("Value", B(i, j))
                    x.WriteEndElement()
                Next
            Next
        End If
        x.WriteEndElement()
    End Sub

    ''' <summary>
    ''' The output has the scalar layout of Points plus Value children, which
    ''' ReadIntegerArrayFromXML or ReadIntegerListFromXML can load.
    ''' </summary>
    Sub WriteIntegerArrayToXML(ByRef x As XmlWriter, ByRef GenName As String, ByRef B() As Integer, ByRef ID As String)

        x.WriteStartElement(GenName)
        x.WriteAttributeString("ID", ID)

        Dim i, n As Integer
        n = -1
        If Not B Is Nothing Then
            n = B.GetUpperBound(0)
        End If
        x.WriteElementString("Points", n)
        If n >= 0 Then
            For i = 0 To n
                x.WriteStartElement("Point")
                x.WriteAttributeString("ID", i)
                x.WriteElementString("Value", B(i))
                x.WriteEndElement()
            Next
        End If
        x.WriteEndElement()
    End Sub

    ''' <summary>
    ''' As with the Boolean list writer, B must not be Nothing; an empty list writes Points -1.
    ''' </summary>
    Sub WriteIntegerListToXML(ByRef x As XmlWriter, ByRef GenName As String, ByRef B As List(Of Integer), ByRef ID As String)

        x.WriteStartElement(GenName)
        x.WriteAttributeString("ID", ID)

        Dim i, n As Integer
        n = B.Count - 1
        x.WriteElementString("Points", n)
        If n >= 0 Then
            For i = 0 To n
                x.WriteStartElement("Point")
                x.WriteAttributeString("ID", i)
                x.WriteElementString("Value", B(i))
                x.WriteEndElement()
            Next
        End If
        x.WriteEndElement()
    End Sub


    ''' <summary>
    ''' Doubles become text through implicit conversion, and ReadDoubleArrayFromXML parses them back
    ''' with CDbl, so both sides use the same Visual Basic conversion rules.
    ''' </summary>
    Sub WriteDoubleArrayToXM(ByRef x As XmlWriter, ByRef GenName As String, ByRef B() As Double, ByRef ID As String)


        x.WriteStartElement(GenName)
        x.WriteAttributeString("ID", ID)
        Dim i, n As Integer
        n = -1
        If Not B Is Nothing Then
            n = B.GetUpperBound(0)
        End If
        x.WriteElementString("Points", n)
        If n >= 0 Then
            For i = 0 To n
                x.WriteStartElement("Point")
                x.WriteAttributeString("ID", i)
                x.WriteElementString("Value", B(i))
                x.WriteEndElement()
            Next
        End If

        x.WriteEndElement()
    End Sub

#End Region

#Region "Reading data from XML files"

    ''' <summary>
    ''' ByRef lets ReDim replace the caller's array. The array is not cleared first, so when Npoints
    ''' is negative or absent, s keeps whatever the caller passed in.
    ''' </summary>
    Sub ReadDpointArrayFromXML(ByRef xL As XmlNode, ByRef s() As GraphDrawing2.DataPoint)

        Dim M, k As XmlNode
        Dim i, n As Integer
        Dim XMLchildlist As System.Xml.XmlNodeList
        For Each M In xL.ChildNodes
            Select Case M.LocalName
                Case "Npoints"
                    n = CInt(M.InnerText)
                    ' ReDim s(n) allocates n + 1 entries, matching the upper bound that was
                    ' written; any Point read before this line would index the old array.
                    If n >= 0 Then ReDim s(n)
                Case "Point"
                    ' Each point is placed by its ID attribute, so Point order does not matter,
                    ' but each ID must lie between 0 and n or the assignment throws
                    ' IndexOutOfRangeException.
                    i = CInt(M.Attributes("ID").InnerText)
                    XMLchildlist = M.ChildNodes
                    For Each k In XMLchildlist
                        Select Case k.LocalName
                            Case "X"
                                s(i).X = CDbl(k.InnerText)
                            Case "Z"
                                s(i).Y = CDbl(k.InnerText)
                        End Select
                    Next
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Assigns a new list to the caller's reference and appends one entry per Point in document
    ''' order, so Npoints and the ID attributes do not change the result.
    ''' </summary>
    Sub ReadDpointListFromXML(ByRef xL As XmlNode, ByRef s As List(Of GraphDrawing2.DataPoint))

        Dim M, k As XmlNode
        Dim i As Integer
        Dim XMLchildlist As System.Xml.XmlNodeList
        Dim dp As GraphDrawing2.DataPoint
        s = New List(Of GraphDrawing2.DataPoint)
        s.Clear()
        For Each M In xL.ChildNodes

            Select Case M.LocalName
                Case "Npoints"
                Case "Point"
                    i = CInt(M.Attributes("ID").InnerText)
                    XMLchildlist = M.ChildNodes
                    For Each k In XMLchildlist
                        Select Case k.LocalName
                            Case "X"
                                dp.X = CDbl(k.InnerText)
                            Case "Z"
                                dp.Y = CDbl(k.InnerText)
                        End Select
                    Next
                    s.Add(dp)
            End Select
        Next
    End Sub

    Sub ReadBooleanArrayFromXML(ByRef xL As XmlNode, ByRef B() As Boolean)
        Dim M, k As XmlNode
        Dim i, n As Integer
        Dim XMLchildlist As System.Xml.XmlNodeList
        ' Sets B to Nothing first, so a missing Points element or a value of -1 (what the writer
        ' emits for Nothing or empty) returns Nothing.
        n = -1 : ReDim B(0) : B = Nothing
        For Each M In xL.ChildNodes

            Select Case M.LocalName
                Case "Points"
                    n = CInt(M.InnerText)
                    ' A negative count skips the ReDim and leaves B as Nothing.
                    If n < 0 Then Continue For
                    ReDim B(n)
                Case "Point"
                    ' The ID indexes the array sized by Points, so it must lie between 0 and n.
                    i = CInt(M.Attributes("ID").InnerText)
                    XMLchildlist = M.ChildNodes
                    For Each k In XMLchildlist
                        If k.LocalName = "Value" Then B(i) = CBool(k.InnerText)
                    Next
            End Select
        Next
    End Sub

    ''' <summary>
    ''' The caller must pass an existing list; it is cleared, and each Value is appended in document
    ''' order, so neither the Points count nor the IDs affect the result.
    ''' </summary>
    Sub ReadBooleanListFromXML(ByRef xL As XmlNode, ByRef B As List(Of Boolean))
        Dim M, k As XmlNode
        Dim i, n As Integer
        Dim XMLchildlist As System.Xml.XmlNodeList
        B.Clear()
        For Each M In xL.ChildNodes

            Select Case M.LocalName
                Case "Points"
                    n = CInt(M.InnerText)
                Case "Point"
                    i = CInt(M.Attributes("ID").InnerText)
                    XMLchildlist = M.ChildNodes
                    For Each k In XMLchildlist
                        If k.LocalName = "Value" Then
                            Dim bValue As Boolean = CBool(k.InnerText)
                            B.Add(bValue)
                        End If
                    Next
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Follows the same steps as ReadBooleanArrayFromXML, with each Value parsed by CDbl.
    ''' </summary>
    Sub ReadDoubleArrayFromXML(ByRef xL As XmlNode, ByRef B() As Double)
        Dim M, k As XmlNode
        Dim i, n As Integer
        Dim XMLchildlist As System.Xml.XmlNodeList
        n = -1 : ReDim B(0) : B = Nothing
        For Each M In xL.ChildNodes

            Select Case M.LocalName
                Case "Points"
                    n = CInt(M.InnerText)
                    If n < 0 Then Continue For
                    ReDim B(n)
                Case "Point"
                    i = CInt(M.Attributes("ID").InnerText)
                    XMLchildlist = M.ChildNodes
                    For Each k In XMLchildlist
                        If k.LocalName = "Value" Then B(i) = CDbl(k.InnerText)
                    Next
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Follows the same steps as ReadBooleanArrayFromXML, with each Value parsed by CInt.
    ''' </summary>
    Sub ReadIntegerArrayFromXML(ByRef xL As XmlNode, ByRef B() As Integer)
        Dim M, k As XmlNode
        Dim i, n As Integer
        Dim XMLchildlist As System.Xml.XmlNodeList
        n = -1 : ReDim B(0) : B = Nothing
        For Each M In xL.ChildNodes

            Select Case M.LocalName
                Case "Points"
                    n = CInt(M.InnerText)
                    If n < 0 Then Continue For
                    ReDim B(n)
                Case "Point"
                    i = CInt(M.Attributes("ID").InnerText)
                    XMLchildlist = M.ChildNodes
                    For Each k In XMLchildlist
                        If k.LocalName = "Value" Then B(i) = CInt(k.InnerText)
                    Next
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Follows the same steps as ReadBooleanListFromXML: it clears the caller's list, then appends
    ''' each CInt Value in document order.
    ''' </summary>
    Sub ReadIntegerListFromXML(ByRef xL As XmlNode, ByRef B As List(Of Integer))
        Dim M, k As XmlNode
        Dim i, n As Integer
        Dim XMLchildlist As System.Xml.XmlNodeList
        B.Clear()
        For Each M In xL.ChildNodes

            Select Case M.LocalName
                Case "Points"
                    n = CInt(M.InnerText)
                Case "Point"
                    i = CInt(M.Attributes("ID").InnerText)
                    XMLchildlist = M.ChildNodes
                    For Each k In XMLchildlist
                        If k.LocalName = "Value" Then
                            Dim iValue As Integer = CInt(k.InnerText)
                            B.Add(iValue)
                        End If
                    Next
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Takes the element's child node list rather than the element itself. ni must come before nj,
    ''' because the ReDim happens when nj arrives and uses the ni read earlier. If either bound is
    ''' negative, B stays as the caller passed it.
    ''' </summary>
    Sub ReadBoolean2ArrayXML(ByRef wn As XmlNodeList, ByRef B(,) As Boolean)
        Dim M, k As XmlNode
        Dim ni, nj, ii, jj As Integer
        For Each M In wn
            Select Case M.LocalName
                Case "ni"
                    ni = CInt(M.InnerText)
                Case "nj"
                    nj = CInt(M.InnerText)
                    If ni >= 0 And nj >= 0 Then ReDim B(ni, nj)
                Case "Point"
                    ' ii and jj keep their values from one Point to the next. Within each Point, i
                    ' and j must come before Value, as the writers emit them.
                    For Each k In M.ChildNodes
                        Select Case k.LocalName
                            Case "i"
                                ii = CInt(k.InnerText)
                            Case "j"
                                jj = CInt(k.InnerText)
                            Case "Value"
                                B(ii, jj) = CBool(k.InnerText)
                        End Select
                    Next
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Uses the same ni, nj, i and j layout as ReadBoolean2ArrayXML, with each Value parsed by CDbl
    ''' into the resized array.
    ''' </summary>
    Sub ReadDouble2ArrayXML(ByRef wn As XmlNodeList, ByRef B(,) As Double)
        Dim M, k As XmlNode
        Dim ni, nj, ii, jj As Integer
        For Each M In wn
            Select Case M.LocalName
                Case "ni"
                    ni = CInt(M.InnerText)
                Case "nj"
                    nj = CInt(M.InnerText)
                    If ni >= 0 And nj >= 0 Then ReDim B(ni, nj)
                Case "Point"
                    For Each k In M.ChildNodes
                        Select Case k.LocalName
                            Case "i"
                                ii = CInt(k.InnerText)
                            Case "j"
                                jj = CInt(k.InnerText)
                            Case "Value"
                                B(ii, jj) = CDbl(k.InnerText)
                        End Select
                    Next
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Reads the layout written by WriteInteger2ArrayToXML; a file with ni or nj of -1 leaves B
    ''' unchanged.
    ''' </summary>
    Sub ReadInteger2ArrayXML(ByRef wn As XmlNodeList, ByRef B(,) As Integer)
        Dim M, k As XmlNode
        Dim ni, nj, ii, jj As Integer
        For Each M In wn
            Select Case M.LocalName
                Case "ni"
                    ni = CInt(M.InnerText)
                Case "nj"
                    nj = CInt(M.InnerText)
                    If ni >= 0 And nj >= 0 Then ReDim B(ni, nj)
                Case "Point"
                    For Each k In M.ChildNodes
                        Select Case k.LocalName
                            Case "i"
                                ii = CInt(k.InnerText)
                            Case "j"
                                jj = CInt(k.InnerText)
                            Case "Value"
                                B(ii, jj) = CInt(k.InnerText)
                        End Select
                    Next
            End Select
        Next
    End Sub

#End Region
#End Region
End Module
