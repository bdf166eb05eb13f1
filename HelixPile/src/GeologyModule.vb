''' <summary>
''' Holds the shared hatch-pattern storage and the layer descriptions of a soil profile.
''' GeologicalUnit describes one depth interval: its text, class types, colours, a hatch-pattern
''' name kept in Tag, and a list of GeoNote depth notes. Both classes write themselves to XML and
''' read back the same element names, copy themselves, and rescale their depths by a unit factor.
''' Sorting returns the order of units by start depth without moving them. Note lookups use the
''' database ids carried by each GeoNote. Hatch patterns are loaded into HatchPatterns from the
''' Program Data\Hatch Patterns folder under the project folder.
''' </summary>
Module GeologyModule
    Public DefaultDxfHatchPattern As HelixPile.obbeNia.sDxfHatchPattern
    Public HatchPatterns As New HelixPile.obbeNia.HatchPatternStorage

    Public Class GeologicalUnit
        Public StartDepth As Double
        Public EndDepth As Double = BinaryResources.GetDouble(3)
        ''' <summary>
        ''' -1 marks a unit with no database id. CopyTo leaves the copy at -1 unless it is asked to
        ''' copy ids.
        ''' </summary>
        Public DataBaseID As Integer = -1
        Public Header As String
        Public Description As String
        Public Notes As New List(Of GeoNote)
        Public UnitVerticalDescription As String
        Public Lithology As String
        Public ClassType As New List(Of Integer)
        ''' <summary>
        ''' Holds the hatch-pattern name. WriteToXML emits it as PatternName only when it is set,
        ''' and ReadXML restores it as a string.
        ''' </summary>
        Public Tag As Object
        Public ForeColor As Color = Color.Black
        Public BackColor As Color = Color.Empty
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement("HorizonClass")
            w.WriteStartAttribute("id", ID)
            ' Numbers are written by implicit conversion to text, and ReadXML converts the same
            ' text back. Decimal depths therefore round-trip only when both sides run under the
            ' same culture.
            w.WriteElementString("StartDepth", StartDepth)
            w.WriteElementString("EndDepth", EndDepth)
            w.WriteElementString("Header", Header)
            w.WriteElementString("Description", Description)
            w.WriteElementString("VerticalDescription", UnitVerticalDescription)
            w.WriteElementString("Lithology", Lithology)
            w.WriteElementString("GeonoteDatabaseID", DataBaseID)
            ' Colours are stored as their integer ARGB values and rebuilt with Color.FromArgb when
            ' read.
            w.WriteElementString("TextColor", ForeColor.ToArgb)
            w.WriteElementString("BackColor", BackColor.ToArgb)
            If Tag IsNot Nothing Then
                w.WriteElementString("PatternName", Tag)
            End If
            For Each s In ClassType
                w.WriteElementString("ClassType", s)
            Next
            ' Notes receive ids 0, 1, 2 in list order. ReadXML passes only a note's child elements
            ' on, so these ids are not read back.
            Dim q As Integer = -1
            For Each note In Notes
                q += 1
                note.WriteToXML(w, q)
            Next
            w.WriteEndElement()
        End Sub
        Public Sub ReadXML(ByRef A As Xml.XmlNodeList)
            ' Both lists are cleared first, so reading replaces them. Scalar fields whose elements
            ' are absent keep their current values, and unknown element names are ignored.
            ClassType.Clear()
            Notes.Clear()
            For Each nd As Xml.XmlNode In A
                Select Case nd.LocalName
                    Case "StartDepth"
                        StartDepth = nd.InnerText
                    Case "EndDepth"
                        EndDepth = nd.InnerText
                    Case "Header"
                        Header = nd.InnerText
                    Case "Description"
                        Description = nd.InnerText
                    Case "VerticalDescription"
                        UnitVerticalDescription = nd.InnerText
                    Case "Lithology"
                        Lithology = nd.InnerText
                    Case "GeonoteDatabaseID"
                        DataBaseID = nd.InnerText
                    Case "PatternName"
                        Tag = nd.InnerText
                    Case "BackColor"
                        Dim c As Integer = nd.InnerText
                        BackColor = Color.FromArgb(c)
                    Case "TextColor"
                        Dim c As Integer = nd.InnerText
                        ForeColor = Color.FromArgb(c)
                    Case "ClassType"
                        Dim n As Integer = nd.InnerText
                        ClassType.Add(n)
                    Case "Geonote"
                        Dim s As New GeoNote
                        s.ReadXML(nd.ChildNodes)
                        Notes.Add(s)
                End Select
            Next
        End Sub
        Public Sub CopyTo(ByRef g As GeologicalUnit, ByRef CopyDBids As Boolean)
            ' g is replaced by a fresh unit, so the caller's variable ends up referring to the
            ' copy. Any object it held before is left untouched.
            g = New GeologicalUnit
            g.Description = Description
            g.EndDepth = EndDepth
            g.Header = Header
            g.Lithology = Lithology
            g.StartDepth = StartDepth
            g.UnitVerticalDescription = UnitVerticalDescription
            g.ClassType.AddRange(ClassType)
            If Not Tag Is Nothing Then g.Tag = Tag.ToString
            ' Without CopyDBids, the copy and its notes keep the default id of -1 and no longer
            ' point at database records.
            If CopyDBids Then g.DataBaseID = DataBaseID
            For Each nt In Notes
                g.Notes.Add(nt.Clone(CopyDBids))
            Next
        End Sub
        ''' <summary>
        ''' Returns the positions of items ordered by ascending StartDepth, leaving items itself
        ''' unchanged. Example: start depths 5, 0, 2 give n = 0, 2, 5 and indexes 1, 2, 0 after two
        ''' swaps.
        ''' </summary>
        Public Shared Function ReturnSortedItemIndexes(ByRef items As List(Of GeologicalUnit)) As List(Of Integer)
            Dim res As New List(Of Integer)
            Dim n As New List(Of Double)
            For m = 0 To items.Count - 1
                res.Add(m)
                n.Add(items(m).StartDepth)
            Next
            If res.Count > 1 Then
                For m = 0 To res.Count - 2
                    Dim r As Integer = m + 1
                    For m1 = r To res.Count - 1
                        ' Exchange sort: each later depth smaller than the one at position m is
                        ' swapped in. res is swapped in step, so each index follows its depth.
                        If n(m) > n(m1) Then
                            SwapValues(n(m), n(m1))
                            SwapValues(res(m), res(m1))
                        End If
                    Next
                Next
            End If
            Return res
        End Function
        Public Function ReturnListOfDBgeonoteIndexes() As List(Of Integer)
            Dim res As New List(Of Integer)
            For Each g In Notes
                res.Add(g.DataBaseID)
            Next
            Return res
        End Function
        Public Function ReturnGeonoteIndexFromDBindex(ByRef DBid As Integer) As Integer
            ' Returns the list position of the first note whose DataBaseID equals DBid, or -1 when
            ' there is none.
            If Notes.Count = 0 Then Return -1
            For i = 0 To Notes.Count - 1
                If Notes(i).DataBaseID = DBid Then Return i
            Next
            Return -1
        End Function
        Public Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            StartDepth *= u.L
            ' StartDepth is always scaled. EndDepth is scaled and rounded only when it is at least
            ' the BinaryResources threshold; below that it is left as is.
            If EndDepth >= BinaryResources.GetDouble(8) Then
                EndDepth *= u.L
                ' u.h is the number of decimals used when rounding depths.
                If DoRound Then EndDepth = Math.Round(EndDepth, u.h)
            End If
            If DoRound Then StartDepth = Math.Round(StartDepth, u.h)
            For Each g In Notes
                g.ModifyUnits(u, DoRound)
            Next
        End Sub

        ''' <summary>
        ''' Imports patterns from the hatch directory into the shared HatchPatterns storage and
        ''' prints the message that the import returns.
        ''' </summary>
        Public Shared Sub InitializeHatchPatterns()
            Dim d0 = GetHatchDirectory()
            Dim msg = HatchPatterns.ImportFromDir(d0, True)
            Console.Write(msg)
        End Sub

        Public Shared Function GetHatchDirectory() As String
            Return UnitConversions.ProjectFolder + "\Program Data\Hatch Patterns"
        End Function

        Public Shared Function ListOfHatchPatternFiles() As List(Of IO.FileInfo)
            Dim d0 As String = UnitConversions.ProjectFolder + "\Program Data\Hatch Patterns"
            Dim DirInfo As New System.IO.DirectoryInfo(d0)
            Return ListOfHatchPatternFiles(DirInfo)
        End Function

        Public Shared Function ListOfHatchPatternFiles(ByRef DirInfo As System.IO.DirectoryInfo) As List(Of IO.FileInfo)
            Dim res As New List(Of System.IO.FileInfo)
            ' Only files directly inside the folder are listed. GetFiles raises
            ' DirectoryNotFoundException when the folder does not exist.
            res.AddRange(DirInfo.GetFiles("*.hpt"))
            Return res
        End Function

    End Class

    Public Class GeoNote
        Public Depth As Double
        Public Note As String
        Public DataBaseID As Integer = -1
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement("Geonote")
            w.WriteStartAttribute("id", ID)
            w.WriteElementString("Depth", Depth)
            w.WriteElementString("Note", Note)
            w.WriteElementString("DBid", DataBaseID)
            w.WriteEndElement()
        End Sub
        Public Sub ReadXML(ByRef A As Xml.XmlNodeList)
            For Each nd As Xml.XmlNode In A
                Select Case nd.LocalName
                    Case "Depth"
                        Depth = nd.InnerText
                    Case "Note"
                        Note = nd.InnerText
                    Case "DBid"
                        DataBaseID = nd.InnerText
                End Select
            Next
        End Sub
        ''' <summary>
        ''' A decides whether DataBaseID is copied. Otherwise the clone keeps -1.
        ''' </summary>
        Public Function Clone(ByVal A As Boolean) As GeoNote
            Dim res As New GeoNote
            res.Depth = Depth
            res.Note = Note
            If A = True Then
                res.DataBaseID = DataBaseID
            End If
            Return res
        End Function
        Public Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            ' Depth is scaled by the length factor u.L and, if DoRound is set, rounded to u.h
            ' decimals, the same way GeologicalUnit treats its own depths.
            Depth *= u.L
            If DoRound Then Depth = Math.Round(Depth, u.h)
        End Sub
    End Class

End Module
