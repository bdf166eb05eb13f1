Imports System.Xml

Partial Module FootingModule
    Partial Public Class Footing
        ' 0: Use the equations which considers the location of the footing centroid with respect to the depth of piles in the calculations.
        '1: Use the equations which ignores the location of the footing centroid with respect to the depth of piles. For fixed head piles
        Public Sub FootingToString(ByRef Str As String, ByRef Cmm As String, ByRef Ver As Double)
            ' Row end (StringToFooting reads rows up to CR and skips CR LF), the two obsolete flags
            ' written after IsSurface, the 3-character line that StringToFooting skips before the
            ' pile XML, and the marker that closes that block.
            Const nl As String = vbCrLf
            Const cp_ThisVersionString As String = "False"
            Const cp_NoWarrantyString As String = "True"
            Const BlockBegin As String = " " & vbCrLf
            Const BlockEnd As String = "†"
            Dim i As Integer
            ' FootingToString appends rather than replaces, so several footings can be written one
            ' after another into the same Str. StringToFooting must read every field back in
            ' exactly this order and under the same Ver thresholds. Moving or gating a field on
            ' only one side shifts every later field.
            Dim UBI As Integer = IsActive.GetUpperBound(0)
            ' An empty name would leave the first row blank. The placeholder is stored back into
            ' Name, so writing changes the object itself.
            If Name = "" Then Name = "NONAME"
            Str = Str & Name & nl
            ' The stage upper bound leads this row. StringToFooting converts it to NoSt and sizes
            ' every stage array 0 To NoSt, so it must equal the number of stage rows written below
            ' minus one. For example, arrays sized 0 To 2 give UBI = 2 and three stage rows.
            Str = Str & UBI & Cmm & IsSurface _
                        & Cmm & cp_ThisVersionString _
                        & Cmm & cp_NoWarrantyString _
                        & Cmm & CenterX & Cmm & CenterY & nl
            Str = Str & BaseWidthX & Cmm & BaseWidthY & Cmm & DepthX & Cmm & DepthY & Cmm & Depth2 & Cmm & Eccentricity2 & Cmm & Length & Cmm & Thickness & nl
            Str = Str & THETA & nl
            ' StringToFooting reads WallIndex only under the same 13.1 gate, so both thresholds
            ' have to change together.
            If Ver >= 13.1 Then Str = Str & WallIndex & nl
            For i = 0 To UBI
                ' Stage rows start at index 0, so slot 0 is saved here too.
                Str = Str & AverageLoad(i) & Cmm & IsActive(i) & Cmm & TreatAsPointLoad(i)
                ' BaseElevation is one value repeated on every stage row. StringToFooting assigns
                ' it from each row in turn, so the value from the last row is the one kept.
                Str = Str & Cmm & BaseElevation & Cmm & Pressures(i) & Cmm & ShearX(i) & Cmm & ShearY(i) & Cmm & MomentX(i) & Cmm & MomentY(i) & nl
            Next i
            If Ver >= 15.2 Then Str = Str & ElasticityEquation & nl
            If Ver >= 16.0 Then Str = Str & PilesAreFixed & nl
            If Ver >= 17.1 Then
                Str = Str & MomentM11 & nl
            End If
            If Ver >= 17.4 Then
                ' This row holds the pile count minus one, so an empty list writes -1 and three
                ' piles write 2. StringToFooting looks for the XML block only when this value is 0
                ' or more.
                Str = Str & (Piles.Count - 1) & nl
                ' StringToFooting finds the end of the pile block by searching for whatever this
                ' shared field holds. It must therefore still hold the marker when the string is
                ' read back.
                GeometryHelpers.DaggerSearchText = BlockEnd
                If Piles.Count > 0 Then 'writing <FootingPiles> block
                    ' BlockBegin is three characters long, which matches the reader's NewIndex =
                    ' Ind + 3 step.
                    Str = Str & BlockBegin
                    ' If the XML writer throws, an empty string is embedded here, so the block is
                    ' still bracketed. On reading, readXMLString then fails to load it and leaves
                    ' Piles empty.
                    Str = Str & writeFootingPilesXMLString() & nl
                    Str = Str & GeometryHelpers.DaggerSearchText & nl
                End If
            End If
        End Sub
        ''' <summary>
        ''' StringToFooting parses one record written by FootingToString, starting at Ind, and
        ''' returns the index reached after it. A caller can pass that index back in to read the
        ''' next footing. A field inside a row is read up to Cmm, and Ind moves past its text plus
        ''' one delimiter character. The last field of a row is read with the two-character
        ''' delimiter argument, and Ind moves past it by 2.
        ''' </summary>
        Public Function StringToFooting(ByRef Str As String, ByVal Ind As Integer, ByVal Ver As Double, ByRef Cmm As String) As Integer
            Dim cs As String
            Dim UBI As Integer = Str.Length - 1
            Dim NoSt As Integer
            Dim i As Integer
            Dim ObsoleteFlag As Boolean
            'Since the value of NoStages (i.e., number of stages) is not known, several variables temporariliy hold the result of some string functions and translate them to numbers before assigning them to the actual varibles.
            Me.Name = GetTextToChar(Str, Ind, UBI, "CC", True)
            cs = Me.Name.ToString
            Ind = Ind + cs.Length + 2
            cs = GetTextToChar(Str, Ind, UBI, Cmm, True)   'UBI index of last possible index for infilling act
            ' NoSt is the stage upper bound, not the count, so 2 means three stage rows follow.
            NoSt = cs 'Dimentioning all the following arrays based on the number read from file:
            Ind = Ind + cs.Length + 1
            cs = GetTextToChar(Str, Ind, UBI, Cmm, True)
            Me.IsSurface = cs.ToString
            Ind = Ind + cs.Length + 1
            ' Both flags go into a local that is discarded. They are read only so that Ind steps
            ' past the two fields FootingToString still writes.
            cs = GetTextToChar(Str, Ind, UBI, Cmm, True) 'For version 14.0 and above this is always false.
            ObsoleteFlag = cs.ToString
            Ind = Ind + cs.Length + 1
            cs = GetTextToChar(Str, Ind, UBI, Cmm, True) 'For version 14.1.6 and above, this is always false.
            ObsoleteFlag = cs.ToString
            Ind = Ind + cs.Length + 1
            cs = GetTextToChar(Str, Ind, UBI, Cmm, True)
            Me.CenterX = cs.ToString
            Ind = Ind + cs.Length + 1
            cs = GetTextToChar(Str, Ind, UBI, "CC", True)
            Me.CenterY = cs.ToString
            Ind = Ind + cs.Length + 2
            cs = GetTextToChar(Str, Ind, UBI, Cmm, True)
            Me.BaseWidthX = cs.ToString
            Ind = Ind + cs.Length + 1
            cs = GetTextToChar(Str, Ind, UBI, Cmm, True)
            Me.BaseWidthY = cs.ToString
            Ind = Ind + cs.Length + 1
            cs = GetTextToChar(Str, Ind, UBI, Cmm, True)
            Me.DepthX = cs.ToString
            Ind = Ind + cs.Length + 1
            cs = GetTextToChar(Str, Ind, UBI, Cmm, True)
            Me.DepthY = cs.ToString
            Ind = Ind + cs.Length + 1
            cs = GetTextToChar(Str, Ind, UBI, Cmm, True)
            Me.Depth2 = cs.ToString
            Ind = Ind + cs.Length + 1
            cs = GetTextToChar(Str, Ind, UBI, Cmm, True)
            Me.Eccentricity2 = cs.ToString
            Ind = Ind + cs.Length + 1
            cs = GetTextToChar(Str, Ind, UBI, Cmm, True)
            Me.Length = cs.ToString
            Ind = Ind + cs.Length + 1
            cs = GetTextToChar(Str, Ind, UBI, "CC", True)
            Me.Thickness = cs.ToString
            Ind = Ind + cs.Length + 2
            ' THETA is gated by a threshold taken from the resource table, while FootingToString
            ' writes it for every version.
            If Ver >= BinaryResources.GetDouble(446) Then
                cs = GetTextToChar(Str, Ind, UBI, "CC", True)
                Me.THETA = cs.ToString
                Ind = Ind + cs.Length + 2
            End If
            If Ver >= 13.1 Then
                cs = GetTextToChar(Str, Ind, UBI, "CC", True)
                Me.WallIndex = cs.ToString
                Ind = Ind + cs.Length + 2
            End If
            ' ReDim discards any previous stage values before the rows are read. RedimStages is
            ' then called with the same bound.
            ReDim Me.IsActive(0 To NoSt) 'Dimentioning all the following arrays based on the number read from file.
            ReDim Me.MomentX(0 To NoSt)
            ReDim Me.MomentY(0 To NoSt)
            ReDim Me.Pressures(0 To NoSt)
            ReDim Me.ShearX(0 To NoSt)
            ReDim Me.ShearY(0 To NoSt)
            ReDim Me.TreatAsPointLoad(0 To NoSt)
            ReDim Me.AverageLoad(0 To NoSt)
            RedimStages(NoSt, False)
            For i = 0 To NoSt
                cs = GetTextToChar(Str, Ind, UBI, Cmm, True)
                Me.AverageLoad(i) = cs.ToString
                Ind = Ind + cs.Length + 1
                cs = GetTextToChar(Str, Ind, UBI, Cmm, True)
                Me.IsActive(i) = cs.ToString
                Ind = Ind + cs.Length + 1
                cs = GetTextToChar(Str, Ind, UBI, Cmm, True)
                Me.TreatAsPointLoad(i) = cs.ToString
                Ind = Ind + cs.Length + 1
                cs = GetTextToChar(Str, Ind, UBI, Cmm, True)
                ' This is overwritten on every stage row, so the last row's value remains.
                Me.BaseElevation = cs.ToString
                Ind = Ind + cs.Length + 1
                cs = GetTextToChar(Str, Ind, UBI, Cmm, True)
                Me.Pressures(i) = cs.ToString
                Ind = Ind + cs.Length + 1
                cs = GetTextToChar(Str, Ind, UBI, Cmm, True)
                Me.ShearX(i) = cs.ToString
                Ind = Ind + cs.Length + 1
                cs = GetTextToChar(Str, Ind, UBI, Cmm, True)
                Me.ShearY(i) = cs.ToString
                Ind = Ind + cs.Length + 1
                cs = GetTextToChar(Str, Ind, UBI, Cmm, True)
                Me.MomentX(i) = cs.ToString
                Ind = Ind + cs.Length + 1
                cs = GetTextToChar(Str, Ind, UBI, "CC", True)
                Me.MomentY(i) = cs.ToString
                Ind = Ind + cs.Length + 2
            Next i
            ' Records older than 15.2 have no ElasticityEquation row, so it falls back to 0.
            If Ver >= 15.2 Then
                ElasticityEquation = UnitConversions.GetTextToCharNew(Str, Ind, ChrW(13))
            Else
                ElasticityEquation = 0
            End If
            ' For older records PilesAreFixed keeps whatever value the object already had before
            ' this call.
            If Ver >= 16.0 Then
                PilesAreFixed = UnitConversions.GetTextToCharNew(Str, Ind, ChrW(13))
            End If
            If Ver >= 17.1 Then
                MomentM11 = UnitConversions.GetTextToCharNew(Str, Ind, ChrW(13))
            Else
                ' Older records have no MomentM11 row, so a default from the resource table is
                ' used.
                Me.MomentM11 = BinaryResources.GetDouble(450)
            End If
            ' Piles is cleared whatever the version, so a record older than 17.4 always loads with
            ' no piles.
            Piles.Clear()
            If Ver >= 17.4 Then
                ' This is the count-minus-one row. A value of -1 means FootingToString wrote no
                ' XML block.
                If CInt(UnitConversions.GetTextToCharNew(Str, Ind, ChrW(13))) >= 0 Then
                    Dim NewIndex As Integer = Ind
                    ' This skips the three-character BlockBegin line that precedes the XML.
                    NewIndex = NewIndex + 3
                    Dim EndIndex As Integer = Str.IndexOf(GeometryHelpers.DaggerSearchText, NewIndex)
                    Dim IndToEndOfRow As Integer = EndIndex - 1
                    ' The substring runs from just after the lead-in up to, but not including, the
                    ' character before the marker. For example, NewIndex 100 with the marker at
                    ' 160 takes 59 characters, positions 100 to 158.
                    cs = Str.Substring(NewIndex, IndToEndOfRow - NewIndex)
                    readXMLString(cs)
                    ' Ind is left two positions past the marker's index.
                    Ind = EndIndex + 2
                End If
            End If
            Return Ind
        End Function
        ''' <summary>
        ''' writeFootingPilesXMLString builds a FootingPiles element with a Version attribute,
        ''' writing piles from index 0 with four-space indentation. Any exception returns an empty
        ''' string instead of partial text.
        ''' </summary>
        Public Function writeFootingPilesXMLString() As String
            Dim sb = New Text.StringBuilder()
            Try
                Dim s = New XmlWriterSettings()
                s.Indent = True
                s.IndentChars = ("    ")
                s.Encoding = New Text.UTF8Encoding()
                Dim w = XmlWriter.Create(sb, s)
                w.WriteStartElement("FootingPiles") '20.1
                w.WriteAttributeString("Version", UnitConversions.MyVersion)
                For i As Integer = 0 To Piles.Count - 1
                    Piles(i).WriteToXML(w)
                Next
                w.WriteEndElement()
                w.Flush()
                ' Closing the writer completes the output, so sb holds the full element before
                ' ToString is called.
                w.Close()
            Catch ex As Exception
                Return ""
            End Try
            Return sb.ToString()
        End Function
        ''' <summary>
        ''' readXMLString replaces Piles with the FootingPile children of a FootingPiles root, and
        ''' other child elements are ignored. It returns True when loading throws and False
        ''' otherwise. StringToFooting does not check this result.
        ''' </summary>
        Public Function readXMLString(ByRef xmlString As String) As Boolean
            Try
                Dim reader = XmlReader.Create(New IO.StringReader(xmlString))
                Dim doc = New XmlDocument()
                doc.Load(reader)
                ' Selecting from the document node matches only a root element named FootingPiles.
                ' Any other root gives an empty list, so Piles ends up empty.
                Dim pileSection As XmlNodeList = doc.SelectNodes("FootingPiles")
                Piles.Clear()
                For Each node As XmlNode In pileSection
                    Select Case node.LocalName
                        Case "FootingPiles"
                            For Each node2 As XmlNode In node.ChildNodes
                                If node2.LocalName = "FootingPile" Then
                                    Dim pile = New FootingPile
                                    pile.ReadFromXML(node2)
                                    Piles.Add(pile)
                                End If
                            Next
                    End Select
                Next
                reader.Close()
            Catch ex As Exception
                Return True
            End Try
            Return False
        End Function
    End Class
    ''' Footing.LoadType: one load on the cap (0), or load groups placed on it (1).
    Public Enum CapStyles As Integer
        SingleLoad = 0
        MultipleLoadGroups = 1
    End Enum
End Module
