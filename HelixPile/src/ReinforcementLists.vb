Imports System.Xml

Module ReinforcementLists
    ''' <summary>
    ''' Rebuilds the strip list from the text block that SteelStripsToString writes, reading forward
    ''' from cursor i: the header token, then the stored count, then one record per strip, then the
    ''' closing trailer. The count is stored as the last index, so "2#" yields three strips and
    ''' "-1#" yields an empty list. Every read shares the ByRef cursor i, so the block must be read
    ''' in exactly the order it was written.
    ''' </summary>
    Public Sub SteelStripsFromString(ByRef txt As String, ByRef SteelStrips As List(Of SteelStrip), ByRef SEPARATOR As String, ByRef Umdx As Double, ByRef i As Integer)
        ' Consumes the "GEONailList" header token up to its '#'; its text is not checked.
        UnitConversions.GetTextToCharNew(txt, i, "#"c)
        ' CInt throws if this token is not numeric, and the list is left as it was because Clear
        ' has not run yet.
        Dim N As Integer = CInt(UnitConversions.GetTextToCharNew(txt, i, "#"c))
        ' Clearing first makes each new item's position equal G, which the loop relies on when it
        ' indexes SteelStrips(G).
        SteelStrips.Clear()

        If N >= 0 Then
            For G As Integer = 0 To N
                SteelStrips.Add(New SteelStrip())
                SteelStrips(G).FromString(txt, i, SEPARATOR, Umdx)
            Next
        End If

        ' Consumes the rest of the block up to the next '#', which is the " #| | " trailer after
        ' the last record, so the cursor ends past this list.
        UnitConversions.GetTextToCharNew(txt, i, "#"c)
    End Sub

    ''' <summary>
    ''' Writes the header "GEONailList#", a line break, the last index (Count - 1) followed by '#',
    ''' each strip's record, and the trailer " #| | ". With three strips the count token is "2#";
    ''' with an empty list it is "-1#".
    ''' </summary>
    Public Function SteelStripsToString(ByRef Materials As List(Of SteelStrip), ByRef SEPARATOR As String, Umdx As Double) As String
        Dim texti As String = ""
        texti = texti + "GEONailList#" + vbNewLine
        Dim Nmats As Integer
        ' A Nothing list makes Count throw; the Catch turns that into -1 so an empty block is
        ' still written.
        Try
            Nmats = Materials.Count - 1
        Catch ex As Exception
            Nmats = -1
        End Try

        texti = texti & CStr(Nmats) & "#"

        If Nmats >= 0 Then
            Dim i As Integer
            Dim se As String
            For i = 0 To Nmats
                ' Each record ends with its own " #| ", so records are joined with no extra
                ' delimiter between them.
                se = Materials(i).ToString(SEPARATOR, Umdx)
                texti = texti & se
            Next
        End If

        ' SteelStripsFromString's last read consumes this trailer; changing it would misalign the
        ' cursor for whatever is read after the list.
        texti = texti & " #| | "
        Return texti
    End Function

    ''' <summary>
    ''' Same block reader as for steel strips, for the list GeoGridsToString writes under the
    ''' "GeoGridList" header; a stored last index of N gives N + 1 grids.
    ''' </summary>
    Public Sub GeoGridsFromString(ByRef txt As String, ByRef GeoGrids As List(Of GeoGrid), ByRef SEPARATOR As String, ByRef Umdx As Double, ByRef i As Integer)
        UnitConversions.GetTextToCharNew(txt, i, "#"c)
        ' The stored value is the last index, not the count.
        Dim N As Integer = CInt(UnitConversions.GetTextToCharNew(txt, i, "#"c))
        GeoGrids.Clear()

        If N >= 0 Then
            For G As Integer = 0 To N
                GeoGrids.Add(New GeoGrid())
                GeoGrids(G).FromString(txt, i, SEPARATOR, Umdx)
            Next
        End If

        ' Consumes the closing trailer so the cursor lands after this block.
        UnitConversions.GetTextToCharNew(txt, i, "#"c)
    End Sub

    ''' <summary>
    ''' Same layout as the steel strip writer with header "GeoGridList#"; a Nothing list yields a
    ''' count token of "-1#" and no records.
    ''' </summary>
    Public Function GeoGridsToString(ByRef Materials As List(Of GeoGrid), ByRef SEPARATOR As String, Umdx As Double) As String
        Dim texti As String = ""
        texti = texti + "GeoGridList#" + vbNewLine
        Dim Nmats As Integer
        Try
            Nmats = Materials.Count - 1
        Catch ex As Exception
            Nmats = -1
        End Try

        texti = texti & CStr(Nmats) & "#"

        If Nmats >= 0 Then
            Dim i As Integer
            Dim se As String
            For i = 0 To Nmats
                se = Materials(i).ToString(SEPARATOR, Umdx)
                texti = texti & se
            Next
        End If

        texti = texti & " #| | "
        Return texti
    End Function

    ''' <summary>
    ''' Same block reader for geotextiles; each record is parsed by GeoTextile.FromString, whose
    ''' fields must keep the order GeoTextile.ToString writes.
    ''' </summary>
    Public Sub GeoTextilesFromString(ByRef txt As String, ByRef GeoTextiles As List(Of GeoTextile), ByRef SEPARATOR As String, ByRef Umdx As Double, ByRef i As Integer)
        UnitConversions.GetTextToCharNew(txt, i, "#"c)
        Dim N As Integer = CInt(UnitConversions.GetTextToCharNew(txt, i, "#"c))
        GeoTextiles.Clear()

        If N >= 0 Then
            For G As Integer = 0 To N
                GeoTextiles.Add(New GeoTextile())
                GeoTextiles(G).FromString(txt, i, SEPARATOR, Umdx)
            Next
        End If

        UnitConversions.GetTextToCharNew(txt, i, "#"c)
    End Sub

    ''' <summary>
    ''' Same layout with header "GeoTextileList#"; only the nine text fields per item are included,
    ''' so J and TAG are not carried by this format.
    ''' </summary>
    Public Function GeoTextilesToString(ByRef Materials As List(Of GeoTextile), ByRef SEPARATOR As String, Umdx As Double) As String
        Dim texti As String = ""
        texti = texti + "GeoTextileList#" + vbNewLine
        Dim Nmats As Integer
        Try
            Nmats = Materials.Count - 1
        Catch ex As Exception
            Nmats = -1
        End Try

        texti = texti & CStr(Nmats) & "#"

        If Nmats >= 0 Then
            Dim i As Integer
            Dim se As String
            For i = 0 To Nmats
                se = Materials(i).ToString(SEPARATOR, Umdx)
                texti = texti & se
            Next
        End If

        texti = texti & " #| | "
        Return texti
    End Function


    '------------------------------------------------------------------------------------------

    Public Class SteelStrip
        ''' <summary>
        ''' Each strip holds geometry and material values plus a type code; the type decides whether
        ''' GetArea and GetAreaWithLoss use Anet and the rebar diameter or Ac and Ec.
        ''' </summary>
        Public Name As String
        Public Width As Double
        Public Ec As Double
        Public Ac As Double
        Public Anet As Double
        Public St As Double
        Public Rebar As SlabDesign.Rebar
        Public N_of_bars As Integer
        Public Fy As Double
        Public Rebar_mat_index As Integer
        ''' <summary>
        ''' Holds GridType, FlatType or RoundType; only GridType makes Is_SteelGrid return True.
        ''' </summary>
        Public SteelStripType As Integer
        Public Const GridType As Integer = 0
        Public Const FlatType As Integer = 1
        Public Const RoundType As Integer = 2
        Public E As Double

        ''' <summary>
        ''' Sets defaults for a new strip. ReadXML replaces only the values whose elements it finds,
        ''' so missing elements keep these; FromString has no SteelStripType token, so a strip read
        ''' from text keeps RoundType.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            SteelStripType = RoundType
            Name = "New Steel"
            Width = 4
            Ec = 1800000
            Ac = 0.01
            Anet = 0.01
            SteelStripType = RoundType
            N_of_bars = 1
            Rebar.Diameter = 0
            Rebar.Name = "New Steel"
            Rebar_mat_index = 1
            Fy = 2
            St = 12
            E = 29000 * 0.7032
        End Sub

        ''' <summary>
        ''' Builds a table indexed as (column, row): six columns 0 to 5, with row 0 holding the
        ''' headers and row k holding strip k - 1. With two strips the array is Tbl(5, 2), three
        ''' rows in all. Unit captions come from the project info uni, and so do the rounding
        ''' digits.
        ''' </summary>
        Public Shared Function GenerateTable(ByRef uni As ProjectInfoHelper.ProjectInfo2, ByRef SteelStrips As List(Of SteelStrip)) As String(,)
            Dim NofSS As Integer = SteelStrips.Count
            Dim Tbl(5, NofSS) As String
            Dim index As Integer = 0

            Tbl(0, index) = "Name"
            Tbl(1, index) = "Area-Type"

            Tbl(2, index) = "Rebars Fy [" + uni.Hardener + "]"
            Tbl(3, index) = "Concrete E_rc [" + uni.Finish + "]"
            Tbl(4, index) = "C-Concrete E_c [" + uni.Finish + "]"
            Tbl(5, index) = "Steel Area and E_tendons [" + uni.Finish + "]"
            For Each SS In SteelStrips
                index = index + 1

                Tbl(0, index) = SS.Name
                ' The type chooses both the label and the area in column 5: GridType shows Anet,
                ' while FlatType and RoundType show Ac. Any other type code leaves columns 1 and 5
                ' as Nothing for that row.
                Select Case SS.SteelStripType
                    Case GridType
                        Tbl(1, index) = "Nail Steel Strip"
                        Tbl(5, index) = CStr(Math.Round(SS.Anet, uni.Precision))

                    Case FlatType
                        Tbl(1, index) = "Nail Concrete"
                        Tbl(5, index) = CStr(Math.Round(SS.Ac, uni.Precision))
                    Case RoundType
                        Tbl(1, index) = "TieBack Tendon"
                        Tbl(5, index) = CStr(Math.Round(SS.Ac, uni.Precision))

                End Select

                ' Column 2 comes from the RebarSteel entry of CountryLookup.Project3D at
                ' Rebar_mat_index, not from the strip's own Fy field. Math.Round throws if the
                ' digit count is outside 0 to 15.
                Tbl(2, index) = CStr(Math.Round(CountryLookup.Project3D.RebarSteel(SS.Rebar_mat_index).Fb, uni.Style))

                ' Columns 3 and 4 show Width and Ec, rounded with uni.Alignment digits.
                Tbl(3, index) = CStr(Math.Round(SS.Width, uni.Alignment))
                Tbl(4, index) = CStr(Math.Round(SS.Ec, uni.Alignment))
            Next

            Return Tbl
        End Function

        ''' <summary>
        ''' Writes thirteen fields joined by SEPARATOR and ends the record with " #| " after E;
        ''' FromString must read them back in this same order. An empty Name is replaced by
        ''' "SteelGrid" on the object itself before writing. The sixth field is the Boolean from
        ''' Is_SteelGrid, not the SteelStripType code.
        ''' </summary>
        Public Function ToString(ByRef SEPARATOR As String, ByRef Umdx As Double) As String
            If Name = "" Then
                Name = "SteelGrid"
            End If
            Dim texti As String = ""

            texti = texti & Name & SEPARATOR
            texti = texti & Width & SEPARATOR
            texti = texti & Ec & SEPARATOR
            texti = texti & Ac & SEPARATOR
            texti = texti & Anet & SEPARATOR
            texti = texti & Is_SteelGrid() & SEPARATOR
            texti = texti & N_of_bars & SEPARATOR
            texti = texti & Rebar.Diameter & SEPARATOR
            texti = texti & Rebar_mat_index & SEPARATOR
            texti = texti & Fy & SEPARATOR
            texti = texti & Rebar.Name & SEPARATOR
            texti = texti & St & SEPARATOR
            texti = texti & E & " #| "
            Return texti
        End Function

        ''' <summary>
        ''' Reads the fields in the order ToString wrote them, all from the shared cursor i. Numeric
        ''' fields are converted from text implicitly, which throws on text that is not a number.
        ''' </summary>
        Public Sub FromString(ByRef txt As String, ByRef i As Integer, ByRef SEPARATOR As String, ByRef Umdx As Double)
            Name = UnitConversions.GetTextToCharNew(txt, i, SEPARATOR)
            Width = UnitConversions.GetTextToCharNew(txt, i, SEPARATOR)
            Ec = UnitConversions.GetTextToCharNew(txt, i, SEPARATOR)
            Ac = UnitConversions.GetTextToCharNew(txt, i, SEPARATOR)
            Anet = UnitConversions.GetTextToCharNew(txt, i, SEPARATOR)
            ' This token must be read even though no field keeps it, so that the cursor stays
            ' aligned with the fields after it. CBool accepts "True", "False" or numeric text and
            ' throws otherwise.
            Dim Tester = CBool(UnitConversions.GetTextToCharNew(txt, i, SEPARATOR))
            N_of_bars = UnitConversions.GetTextToCharNew(txt, i, SEPARATOR)
            Rebar.Diameter = UnitConversions.GetTextToCharNew(txt, i, SEPARATOR)
            Rebar_mat_index = UnitConversions.GetTextToCharNew(txt, i, SEPARATOR)
            Fy = UnitConversions.GetTextToCharNew(txt, i, SEPARATOR)
            Rebar.Name = UnitConversions.GetTextToCharNew(txt, i, SEPARATOR)
            St = UnitConversions.GetTextToCharNew(txt, i, SEPARATOR)
            ' The last field ends at '#' rather than SEPARATOR because ToString closes the record
            ' with " #| ".
            E = UnitConversions.GetTextToCharNew(txt, i, "#"c)

        End Sub

        ''' <summary>
        ''' Reads the next line from the open file numbered rr and appends '#' so that a read up to
        ''' '#' finds a delimiter at the line end. It then resets the cursor i to the start of the
        ''' new line.
        ''' </summary>
        Public Sub ReadFileLineAndResetN(ByRef ss As String, ByRef rr As Integer, ByRef i As Integer)
            ss = LineInput(rr) + "#"
            i = 0
        End Sub

        ''' <summary>
        ''' Multiplies each stored value by its factor from juStd: Rebar.Diameter, St, Width and Ec
        ''' by Dx, Ac and Anet by CrossSectionArea, E by E, and Fy by DensityFactor. The factors
        ''' apply to whatever is stored, so calling this twice for one unit change scales twice.
        ''' With Dx = 10, St of 12 becomes 120.
        ''' </summary>
        Public Sub ModifyUnits_SteelStrip(juStd As UnitConversions.UnitConversion, Force As Boolean)
            Rebar.Diameter *= juStd.Dx
            St *= juStd.Dx
            Width *= juStd.Dx
            Ec *= juStd.Dx

            Ac *= juStd.CrossSectionArea
            Anet *= juStd.CrossSectionArea
            E *= juStd.E
            Fy *= juStd.DensityFactor


            ' Force also rounds the scaled values, using the digit counts juStd holds for each;
            ' Width and Ec are scaled but not rounded here.
            If (Force = True) Then
                Rebar.Diameter = Math.Round(Rebar.Diameter, juStd.i)
                St = Math.Round(St, juStd.i)
                Ac = Math.Round(Ac, juStd.m)
                Anet = Math.Round(Anet, juStd.m)
                E = Math.Round(E, juStd.ModulusDigits)
                Fy = Math.Round(Fy, juStd.n)
            End If
        End Sub

        ''' <summary>
        ''' Copies every field into an existing object S2 rather than creating one, so S2 must
        ''' already exist.
        ''' </summary>
        Public Sub Copy(ByRef S2 As SteelStrip)
            S2.Name = Name
            S2.Width = Width
            S2.Ec = Ec
            S2.Ac = Ac
            S2.Anet = Anet
            S2.N_of_bars = N_of_bars
            S2.Rebar_mat_index = Rebar_mat_index
            S2.Fy = Fy
            S2.Rebar.Diameter = Rebar.Diameter
            S2.Rebar.Name = Rebar.Name
            S2.St = St
            S2.E = E
            S2.SteelStripType = SteelStripType
        End Sub

        ''' <summary>
        ''' Writes one GENNAME element with an ID attribute, holding one "SteelStrip" child per item
        ''' whose ID is its zero-based position in the list. A Nothing list writes the element with
        ''' no children.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef w As XmlWriter, ByRef SteelStrip_List As List(Of SteelStrip), ByRef ID As String, Optional ByRef GENNAME As String = "SteelStripList")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)

            If Not (SteelStrip_List Is Nothing) Then
                Dim i As Integer = -1
                For Each r In SteelStrip_List
                    i = i + 1
                    ' The integer position i is passed where a String is expected and is converted
                    ' to its text form.
                    r.WriteToXML(w, i, "SteelStrip")
                Next
            End If

            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Reads the child nodes of a list element into SteelStrip_List and creates the list if the
        ''' caller passed Nothing; because the parameter is ByRef, the caller's variable then refers
        ''' to the new list. Only "SteelStrip" elements become items, in document order. Other nodes
        ''' are skipped, and the ID attribute is not read.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef nl As XmlNodeList, ByRef SteelStrip_List As List(Of SteelStrip))
            If (SteelStrip_List Is Nothing) Then
                SteelStrip_List = New List(Of SteelStrip)
            End If
            ' Clearing means a read replaces the list contents rather than appending to them.
            SteelStrip_List.Clear()

            For Each staff As XmlNode In nl
                Dim Name As String = staff.LocalName

                Select Case (Name)
                    Case "SteelStrip"
                        Dim A As New SteelStrip()
                        A.ReadXML(staff.ChildNodes)

                        SteelStrip_List.Add(A)

                    Case Else

                End Select
            Next
        End Sub

        ''' <summary>
        ''' Width is written under the element name "b", the rebar diameter as "D" and the rebar
        ''' name as "DName"; ReadXML must use these same names. Numeric values are converted to text
        ''' implicitly.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "SteelStrip")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)

            w.WriteElementString("Name", Name)
            w.WriteElementString("b", Width)
            w.WriteElementString("Ec", Ec)
            w.WriteElementString("Ac", Ac)
            w.WriteElementString("Anet", Anet)
            w.WriteElementString("Is_SteelGrid", Is_SteelGrid)
            w.WriteElementString("N_of_bars", N_of_bars)
            w.WriteElementString("Rebar_mat_index", Rebar_mat_index)
            w.WriteElementString("Is_SteelGrid", Is_SteelGrid)
            w.WriteElementString("Fy", Fy)
            w.WriteElementString("D", Rebar.Diameter)
            w.WriteElementString("DName", Rebar.Name)
            w.WriteElementString("St", St)
            w.WriteElementString("E", E)
            ' ReadXML has no case for Is_SteelGrid; the strip type is restored from this
            ' SteelStripType element.
            w.WriteElementString("SteelStripType", SteelStripType)

            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Matches child elements by local name, so their order does not matter. A missing element
        ''' leaves the constructor default in place, and an unknown one is ignored. Numeric text is
        ''' converted implicitly and throws if it is not a number.
        ''' </summary>
        Public Sub ReadXML(ByRef nl As XmlNodeList)
            For Each staff As XmlNode In nl
                Dim Name As String = staff.LocalName
                Select Case (Name)
                    Case "Name"
                        Me.Name = staff.InnerText

                    Case "b"
                        Width = staff.InnerText

                    Case "Ec"
                        Ec = staff.InnerText

                    Case "Ac"
                        Ac = staff.InnerText

                    Case "Anet"
                        Anet = staff.InnerText

                    Case "N_of_bars"
                        N_of_bars = staff.InnerText

                    Case "Rebar_mat_index"
                        Rebar_mat_index = staff.InnerText

                    Case "Fy"
                        Fy = staff.InnerText

                    Case "D"
                        Rebar.Diameter = staff.InnerText

                    Case "DName"
                        Rebar.Name = staff.InnerText

                    Case "St"
                        St = staff.InnerText

                    Case "E"
                        E = staff.InnerText

                    Case "SteelStripType"
                        SteelStripType = staff.InnerText
                    Case Else
                End Select
            Next

        End Sub


        ''' <summary>
        ''' GridType strips use Anet; every other type uses Ac.
        ''' </summary>
        Public Function GetArea() As Double
            If Is_SteelGrid() = True Then
                Return Anet
            Else
                Return Ac
            End If
        End Function
        ''' <summary>
        ''' For GridType the reduced diameter is D' = Max(D - 4·dx_loss, 0), and the result is
        ''' Anet·D^4/D'^4. With D = 20 and dx_loss = 1, D' = 16 and the ratio is 160000 / 65536,
        ''' about 2.44. For other types E' = Max(Ec - 4·dx_loss, 0) and the result is Ac·E'/Ec; with
        ''' Ec = 100, dx_loss = 5 and Ac = 0.01 this gives 0.008.
        ''' </summary>
        Public Function GetAreaWithLoss(ByRef dx_loss As Double) As Double
            If Is_SteelGrid() = True Then
                Dim dI = Rebar.Diameter ^ 4

                Dim dD_loss = Math.Max(Rebar.Diameter - 4 * dx_loss, 0)
                Dim dI_loss = dD_loss ^ 4

                ' When D' is 0 this Double division gives Infinity, or NaN when D is also 0,
                ' rather than throwing.
                Dim ratio As Double = dI / dI_loss

                Return Anet * ratio
            Else

                Dim Ee As Double = Math.Max(Ec - 4 * dx_loss, 0)
                ' Returning 0 here also keeps a zero Ec from being used as a divisor, since Ec = 0
                ' with a non-negative loss gives E' = 0.
                If Ee <= 0 Then
                    Return 0
                Else
                    Return Ac * Ee / Ec
                End If

            End If
        End Function
        ''' <summary>
        ''' Computes the same value as the one-argument overload and also appends report rows to
        ''' expr showing each step, so the two bodies must be kept in step by hand. The labels
        ''' passed to expr are display text only and do not feed the calculation. brdx sets the
        ''' digits shown for E' and the area; the returned value itself is not rounded.
        ''' </summary>
        Public Function GetAreaWithLoss(ByRef dx_loss As Double, ByRef expr As FormulaFormatting.FractionBuilder, ByRef brdx As Integer) As Double
            If Is_SteelGrid() = True Then

                Dim dI = Rebar.Diameter ^ 4
                expr.Add_TwoParameterFractionExtended("Ι_original", "Formula", GeometryHelpers.SecondaryLabel & "dD^4", "/", "64", "", "", "", Math.Round(dI, 4), "mm^4")

                Dim dD_loss = Math.Max(Rebar.Diameter - 4 * dx_loss, 0)
                Dim dI_loss = dD_loss ^ 4
                ' The D^4 and D'^4 values are shown to 4 digits regardless of brdx.
                expr.Add_TwoParameterFractionExtended("Ι'", "Formula", GeometryHelpers.SecondaryLabel & "Max(dD'^4,", "", ")", "", "", "", Math.Round(dI_loss, 4), "mm^4")

                Dim ratio As Double = dI / dI_loss
                Dim areal = Anet * ratio
                expr.Add_FractionTwoByOne("Anet", "A=0.7853981633974484*dD_red^2", "", "0.7853981633974484*dD_red^2", "", "", "", "", "0.7853981633974484*dD'^2", "", "", Math.Round(areal, brdx), "mm^2")

                Return areal

            Else

                Dim Ee As Double = Math.Max(Ec - 4 * dx_loss, 0)
                expr.Add_TwoParameterSubtract("E'", "Formula", "Max(", "E_min", ")", "Δx", Math.Round(Ee, brdx), "MPa")
                If Ee <= 0 Then

                    ' Adds a text row instead of a formula so that the report explains the zero
                    ' result.
                    expr.Add_SimpleText("No area can be generated")
                    Return 0
                Else

                    Dim areal = Ac * Ee / Ec
                    expr.Add_FractionTwoByOne("A'_tendon", "A'", "", "A", "", "Ε'", "", "", "", "Ε", "", Math.Round(areal, brdx), "mm^2")


                    Return areal

                End If

            End If
        End Function
        ''' <summary>
        ''' True only when SteelStripType equals GridType.
        ''' </summary>
        Public Function Is_SteelGrid() As Boolean
            If (SteelStripType = GridType) Then Return True

            Return False
        End Function
    End Class

    Public Class GeoGrid
        ''' <summary>
        ''' Holds the values of one geogrid. The text, XML, copy and unit methods each list these
        ''' fields by hand, so a new field must be added to all of them.
        ''' </summary>
        Public Name As String
        Public LL As Double
        Public LW As Double
        Public AL As Double
        Public AT As Double
        Public WLR As Double
        Public WTR As Double
        Public TJ As Double
        Public TLR As Double
        Public TTR As Double
        Public Is_Unixial As Boolean
        Public carbon As Double
        Public Uweight As Double
        Public Polymer As String
        Public Rweight As Double
        Public Jstr As Double
        Public ULS As Double
        ''' <summary>
        ''' The constructor sets this same starting value again.
        ''' </summary>
        Public J As Double = 0.00619


        ''' <summary>
        ''' Builds a (column, row) table with four columns: row 0 holds the headers and row k holds
        ''' grid k - 1, so two grids give Tbl(3, 2). Values are rounded to uni.Style + 1 digits.
        ''' </summary>
        Public Shared Function GenerateTable(ByRef uni As ProjectInfoHelper.ProjectInfo2, ByRef GeoGrids As List(Of GeoGrid)) As String(,)
            Dim NofSS As Integer = GeoGrids.Count
            Dim Tbl(3, NofSS) As String
            Dim index As Integer = 0

            Tbl(0, index) = "Name"
            Tbl(1, index) = "Type"


            Tbl(2, index) = "ULS [" & uni.Material & "⸱" & uni.Panel & "]"
            Tbl(3, index) = "J [" & uni.Material & "⸱" & uni.Panel & "]"

            For Each GG In GeoGrids
                index = index + 1

                Tbl(0, index) = GG.Name

                ' Uniaxial grids keep the label "GeoGrid-"; any other grid is relabeled
                ' "GeoGrid-Bi" just below.
                Tbl(1, index) = "GeoGrid-"

                If GG.Is_Unixial = False Then
                    Tbl(1, index) = "GeoGrid-Bi"
                End If

                Tbl(2, index) = CStr(Math.Round(GG.ULS, uni.Style + 1))
                Tbl(3, index) = CStr(Math.Round(GG.J, uni.Style + 1))
            Next

            Return Tbl
        End Function

        ''' <summary>
        ''' Writes seventeen fields joined by SEPARATOR and closed by " #| "; J is not part of this
        ''' record. An empty Name is replaced by "GeoGrid" on the object.
        ''' </summary>
        Public Function ToString(ByRef SEPARATOR As String, ByRef Umdx As Double) As String
            If Name = "" Then
                Name = "GeoGrid"
            End If
            Dim texti As String = ""

            texti = texti & Name & SEPARATOR
            texti = texti & LL & SEPARATOR
            texti = texti & LW & SEPARATOR
            texti = texti & AL & SEPARATOR
            texti = texti & AT & SEPARATOR
            texti = texti & WLR & SEPARATOR
            texti = texti & WTR & SEPARATOR
            texti = texti & TJ & SEPARATOR
            texti = texti & TLR & SEPARATOR
            texti = texti & TTR & SEPARATOR
            texti = texti & Is_Unixial & SEPARATOR
            texti = texti & carbon & SEPARATOR
            texti = texti & Uweight & SEPARATOR
            texti = texti & Polymer & SEPARATOR
            texti = texti & Rweight & SEPARATOR
            texti = texti & Jstr & SEPARATOR
            texti = texti & ULS & " #| "
            Return texti
        End Function

        ''' <summary>
        ''' Reads the seventeen fields in ToString's order from the shared cursor i; the implicit
        ''' conversions throw on malformed numbers or Booleans.
        ''' </summary>
        Public Sub FromString(ByRef txt As String, ByRef i As Integer, ByRef SEPARATOR As String, ByRef Umdx As Double)
            Name = UnitConversions.GetTextToCharNew(txt, i, SEPARATOR)
            LL = UnitConversions.GetTextToCharNew(txt, i, SEPARATOR)
            LW = UnitConversions.GetTextToCharNew(txt, i, SEPARATOR)
            AL = UnitConversions.GetTextToCharNew(txt, i, SEPARATOR)
            AT = UnitConversions.GetTextToCharNew(txt, i, SEPARATOR)
            WLR = UnitConversions.GetTextToCharNew(txt, i, SEPARATOR)

            WTR = UnitConversions.GetTextToCharNew(txt, i, SEPARATOR)
            TJ = UnitConversions.GetTextToCharNew(txt, i, SEPARATOR)
            TLR = UnitConversions.GetTextToCharNew(txt, i, SEPARATOR)
            TTR = UnitConversions.GetTextToCharNew(txt, i, SEPARATOR)
            ' The token is the "True" or "False" text that ToString wrote for the Boolean,
            ' converted implicitly.
            Is_Unixial = UnitConversions.GetTextToCharNew(txt, i, SEPARATOR)
            carbon = UnitConversions.GetTextToCharNew(txt, i, SEPARATOR)
            Uweight = UnitConversions.GetTextToCharNew(txt, i, SEPARATOR)
            Polymer = UnitConversions.GetTextToCharNew(txt, i, SEPARATOR)
            Rweight = UnitConversions.GetTextToCharNew(txt, i, SEPARATOR)
            Jstr = UnitConversions.GetTextToCharNew(txt, i, SEPARATOR)
            ' ULS is the last token and ends at '#'.
            ULS = UnitConversions.GetTextToCharNew(txt, i, "#"c)
            ' J is not in the text record, so after a text load it holds this fixed value whatever
            ' it held before.
            J = 0.097
        End Sub

        ''' <summary>
        ''' Same line reader as SteelStrip's: appends '#' and resets i to 0.
        ''' </summary>
        Public Sub ReadFileLineAndResetN(ByRef ss As String, ByRef rr As Integer, ByRef i As Integer)
            ss = LineInput(rr) + "#"
            i = 0
        End Sub

        ''' <summary>
        ''' Scales LL and LW by L, the other dimension fields by Dx, Uweight by SectionModulus, and
        ''' ULS and J by PoissonRatio / L. With PoissonRatio = 2 and L = 4, ULS is halved. carbon,
        ''' Rweight and Jstr are left as they are. Calling this twice applies the factors twice.
        ''' </summary>
        Public Sub ModifyUnits_GeoGrid(juStd As UnitConversions.UnitConversion, Force As Boolean)
            LL *= juStd.L
            LW *= juStd.L
            AL *= juStd.Dx
            AT *= juStd.Dx
            WLR *= juStd.Dx
            WTR *= juStd.Dx
            TJ *= juStd.Dx
            TLR *= juStd.Dx
            TTR *= juStd.Dx
            Uweight *= juStd.SectionModulus
            ' A zero L makes this Double division give Infinity or NaN rather than throw.
            ULS *= (juStd.PoissonRatio / juStd.L)
            J *= (juStd.PoissonRatio / juStd.L)

            ' Force rounds the scaled values; J gets one more digit than ULS.
            If (Force = True) Then
                LL = Math.Round(LL, juStd.h)
                LW = Math.Round(LW, juStd.h)
                AL = Math.Round(AL, juStd.i)
                AT = Math.Round(AT, juStd.i)
                WLR = Math.Round(WLR, juStd.i)
                WTR = Math.Round(WTR, juStd.i)
                TJ = Math.Round(TJ, juStd.i)
                TLR = Math.Round(TLR, juStd.i)
                TTR = Math.Round(TTR, juStd.i)

                Uweight = Math.Round(Uweight, juStd.o)

                ULS = Math.Round(ULS, juStd.rF + 1)
                J = Math.Round(J, juStd.rF + 2)

            End If
        End Sub

        ''' <summary>
        ''' Defaults for a new grid; J gets the same value as its field initializer.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Name = "GeoGrid"
            LL = 0
            LW = 0
            AL = 0
            AT = 0
            WLR = 0
            WTR = 0
            TJ = 0
            TLR = 0
            TTR = 0
            Is_Unixial = False
            carbon = 0
            Uweight = 0
            Polymer = "PP"
            Rweight = 0
            Jstr = 0
            ULS = 0
            J = 0.00619
        End Sub

        ''' <summary>
        ''' Copies every field, J included, into an existing target object.
        ''' </summary>
        Public Sub Copy(ByRef G2 As GeoGrid)
            G2.Name = Name
            G2.LL = LL
            G2.LW = LW
            G2.AL = AL
            G2.AT = AT
            G2.WLR = WLR
            G2.WTR = WTR
            G2.TJ = TJ
            G2.TLR = TLR
            G2.TTR = TTR
            G2.Is_Unixial = Is_Unixial
            G2.carbon = carbon
            G2.Uweight = Uweight
            G2.Polymer = Polymer
            G2.Rweight = Rweight
            G2.Jstr = Jstr
            G2.ULS = ULS
            G2.J = J

        End Sub

        ''' <summary>
        ''' Same list writer as SteelStrip's, with "GeoGrid" children numbered from 0.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef w As XmlWriter, ByRef GeoGrid_List As List(Of GeoGrid), ByRef ID As String, Optional ByRef GENNAME As String = "GeoGridList")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)

            If Not (GeoGrid_List Is Nothing) Then
                Dim i As Integer = -1
                For Each r In GeoGrid_List
                    i = i + 1
                    r.WriteToXML(w, i, "GeoGrid")
                Next
            End If

            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Replaces the contents of Geogrid_List with one item per "GeoGrid" child node and creates
        ''' the list if it is Nothing; other nodes are skipped.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef nl As XmlNodeList, ByRef Geogrid_List As List(Of GeoGrid))
            If (Geogrid_List Is Nothing) Then
                Geogrid_List = New List(Of GeoGrid)
            End If
            Geogrid_List.Clear()

            For Each staff As XmlNode In nl
                Dim Name As String = staff.LocalName

                Select Case (Name)
                    Case "GeoGrid"
                        Dim A As New GeoGrid()
                        A.ReadXML(staff.ChildNodes)

                        Geogrid_List.Add(A)

                    Case Else

                End Select
            Next
        End Sub

        ''' <summary>
        ''' Unlike the text record, the XML record includes J, so J survives an XML round trip.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "GeoGrid")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)

            w.WriteElementString("Name", Name)
            w.WriteElementString("LL", LL)
            w.WriteElementString("LW", LW)
            w.WriteElementString("AL", AL)
            w.WriteElementString("AT", AT)
            w.WriteElementString("WLR", WLR)
            w.WriteElementString("WTR", WTR)
            w.WriteElementString("TJ", TJ)
            w.WriteElementString("TLR", TLR)
            w.WriteElementString("TTR", TTR)
            w.WriteElementString("Is_Unixial", Is_Unixial)
            w.WriteElementString("carbon", carbon)
            w.WriteElementString("Uweight", Uweight)
            w.WriteElementString("Polymer", Polymer)
            w.WriteElementString("Rweight", Rweight)
            w.WriteElementString("Jstr", Jstr)
            w.WriteElementString("ULS", ULS)
            w.WriteElementString("J", J)

            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Same name-matched reader as SteelStrip.ReadXML but with explicit CDbl and CBool, which
        ''' throw on malformed text. Missing elements keep the constructor defaults.
        ''' </summary>
        Public Sub ReadXML(ByRef nl As XmlNodeList)
            For Each staff As XmlNode In nl
                Dim Name As String = staff.LocalName

                Select Case (Name)
                    Case "Name"
                        Me.Name = staff.InnerText

                    Case "LL"
                        LL = CDbl(staff.InnerText)

                    Case "LW"
                        LW = CDbl(staff.InnerText)

                    Case "AL"
                        AL = CDbl(staff.InnerText)

                    Case "AT"
                        AT = CDbl(staff.InnerText)

                    Case "WLR"
                        WLR = CDbl(staff.InnerText)

                    Case "WTR"
                        WTR = CDbl(staff.InnerText)

                    Case "TJ"
                        TJ = CDbl(staff.InnerText)

                    Case "TLR"
                        TLR = CDbl(staff.InnerText)

                    Case "TTR"
                        TTR = CDbl(staff.InnerText)

                    Case "Is_Unixial"
                        Is_Unixial = CBool(staff.InnerText)

                    Case "carbon"
                        carbon = CDbl(staff.InnerText)

                    Case "Uweight"
                        Uweight = CDbl(staff.InnerText)

                    Case "Polymer"
                        Polymer = staff.InnerText

                    Case "Rweight"
                        Rweight = CDbl(staff.InnerText)

                    Case "Jstr"
                        Jstr = CDbl(staff.InnerText)

                    Case "ULS"
                        ULS = CDbl(staff.InnerText)

                    Case "J"
                        J = CDbl(staff.InnerText)


                    Case Else
                End Select
            Next

        End Sub
    End Class


    Public Class GeoTextile
        ''' <summary>
        ''' Holds one geotextile. TAG gives each item a string key that ReturnFromTag and
        ''' ReturnIndexFromTag look up, and TagCounter supplies new keys.
        ''' </summary>
        Public Name As String
        Public LL As Double
        Public LW As Double
        Public Uweight As Double
        Public Polymer As String
        Public Strain As Double
        Public Creep As Double
        Public LTS As Double
        Public TTS As Double
        Public J As Double = 0.00619
        Public TAG As String = ""
        ''' <summary>
        ''' Mode codes accepted by ReturnStrength.
        ''' </summary>
        Public Const ModeMin As Integer = 0
        Public Const ModeLongTerm As Integer = 1
        Public Const ModeTransverse As Integer = 2
        Public Const ModeCreep As Integer = 3

        ''' <summary>
        ''' Shared by every GeoTextile, so it numbers tags across all lists; WriteXMLlist saves it
        ''' and ReadXMLlist restores it.
        ''' </summary>
        Public Shared TagCounter As Integer = -1
        ''' <summary>
        ''' Increments before use, so starting from -1 the first tag is "GeoTextile0" and the next
        ''' is "GeoTextile1".
        ''' </summary>
        Public Function GetNextTag() As String
            TagCounter = TagCounter + 1
            Return "GeoTextile" & CStr(TagCounter)
        End Function
        ''' <summary>
        ''' Only callers passing True consume a tag; the default leaves TAG empty.
        ''' </summary>
        Public Sub New(Optional AutoGENERATEtags As Boolean = False)
            MyBase.New()
            Name = "Geotextile"
            LL = 0
            LW = 0
            Uweight = 0
            Polymer = "PP-HILL"
            Strain = 0
            Creep = 0
            LTS = 0
            TTS = 0
            J = 0.00619
            If AutoGENERATEtags Then
                TAG = GetNextTag()
            End If
        End Sub

        ''' <summary>
        ''' Picks the strength for a mode: ModeMin takes the smaller of LTS and TTS, ModeLongTerm
        ''' takes LTS, ModeTransverse takes TTS and ModeCreep takes Creep. With LTS = 40 and TTS =
        ''' 30, ModeMin gives 30. Any other id returns 0.
        ''' </summary>
        Public Function ReturnStrength(id As Integer) As Double
            Dim Tult As Double = 0
            Select Case id
                Case GeoTextile.ModeMin
                    Tult = Math.Min(LTS, TTS)
                Case GeoTextile.ModeLongTerm
                    Tult = LTS
                Case GeoTextile.ModeTransverse
                    Tult = TTS
                Case GeoTextile.ModeCreep
                    Tult = Creep

            End Select

            Return Tult

        End Function

        ''' <summary>
        ''' Builds a (column, row) table of six columns, with the headers in row 0 and geotextile k
        ''' - 1 in row k. Strain is always rounded to 2 digits; the other values are rounded to
        ''' uni.Style + 1.
        ''' </summary>
        Public Shared Function GenerateTable(ByRef uni As ProjectInfoHelper.ProjectInfo2, ByRef GeoTextiles As List(Of GeoTextile)) As String(,)
            Dim NofSS As Integer = GeoTextiles.Count
            Dim Tbl(5, NofSS) As String
            Dim index As Integer = 0

            Tbl(0, index) = "Name"
            Tbl(1, index) = "Strain"

            Tbl(2, index) = "Creep [" & uni.Material & "/" & uni.Panel & "]"
            Tbl(3, index) = "LTS [" & uni.Material & "/" & uni.Panel & "]"
            Tbl(4, index) = "TTS [" & uni.Material & "/" & uni.Panel & "]"
            Tbl(5, index) = "J [" & uni.Material & "/" & uni.Panel & "]"
            For Each r In GeoTextiles
                index = index + 1

                Tbl(0, index) = r.Name

                Tbl(1, index) = CStr(Math.Round(r.Strain, 2))


                Tbl(2, index) = CStr(Math.Round(r.Creep, uni.Style + 1))
                Tbl(3, index) = CStr(Math.Round(r.LTS, uni.Style + 1))
                Tbl(4, index) = CStr(Math.Round(r.TTS, uni.Style + 1))

                Tbl(5, index) = CStr(Math.Round(r.J, uni.Style + 1))
            Next

            Return Tbl
        End Function

        ''' <summary>
        ''' Writes nine fields joined by SEPARATOR and closed by " #| "; J and TAG are not part of
        ''' this record. An empty Name becomes "GeoTextile" on the object.
        ''' </summary>
        Public Function ToString(ByRef SEPARATOR As String, ByRef Umdx As Double) As String
            If Name = "" Then
                Name = "GeoTextile"
            End If
            Dim texti As String = ""

            texti = texti & Name & SEPARATOR
            texti = texti & LL & SEPARATOR
            texti = texti & LW & SEPARATOR
            texti = texti & Uweight & SEPARATOR
            texti = texti & Polymer & SEPARATOR
            texti = texti & Strain & SEPARATOR
            texti = texti & Creep & SEPARATOR
            texti = texti & LTS & SEPARATOR
            texti = texti & TTS & " #| "
            Return texti
        End Function

        ''' <summary>
        ''' Reads the nine fields in ToString's order from the shared cursor i; J and TAG keep
        ''' whatever the object already held.
        ''' </summary>
        Public Function FromString(ByRef txt As String, ByRef i As Integer, ByRef SEPARATOR As String, ByRef Umdx As Double)
            Name = UnitConversions.GetTextToCharNew(txt, i, SEPARATOR)
            LL = UnitConversions.GetTextToCharNew(txt, i, SEPARATOR)
            LW = UnitConversions.GetTextToCharNew(txt, i, SEPARATOR)
            Uweight = UnitConversions.GetTextToCharNew(txt, i, SEPARATOR)
            Polymer = UnitConversions.GetTextToCharNew(txt, i, SEPARATOR)
            Strain = UnitConversions.GetTextToCharNew(txt, i, SEPARATOR)
            Creep = UnitConversions.GetTextToCharNew(txt, i, SEPARATOR)
            LTS = UnitConversions.GetTextToCharNew(txt, i, SEPARATOR)
            ' TTS is the last token and ends at '#'.
            TTS = UnitConversions.GetTextToCharNew(txt, i, "#"c)

        End Function

        Public Sub ReadFileLineAndResetN(ByRef ss As String, ByRef rr As Integer, ByRef i As Integer)
            ss = LineInput(rr) + "#"
            i = 0
        End Sub

        ''' <summary>
        ''' Scales LL and LW by L, Uweight by SectionModulus, and Creep, LTS, TTS and J by
        ''' PoissonRatio / L; Strain is left as it is. Each call scales again, so it must run only
        ''' once per unit change.
        ''' </summary>
        Public Sub ModifyUnits_Geotextile(juStd As UnitConversions.UnitConversion, Force As Boolean)
            LL *= juStd.L
            LW *= juStd.L
            Uweight *= juStd.SectionModulus

            Creep *= (juStd.PoissonRatio / juStd.L)
            LTS *= (juStd.PoissonRatio / juStd.L)
            TTS *= (juStd.PoissonRatio / juStd.L)
            J *= (juStd.PoissonRatio / juStd.L)

            ' Force rounds the scaled values; TTS uses juStd.n + 1 digits, while Creep and LTS use
            ' juStd.rF + 1.
            If (Force = True) Then
                LL = Math.Round(LL, juStd.h)
                LW = Math.Round(LW, juStd.h)

                Uweight = Math.Round(Uweight, juStd.o)

                Creep = Math.Round(Creep, juStd.rF + 1)
                LTS = Math.Round(LTS, juStd.rF + 1)
                TTS = Math.Round(TTS, juStd.n + 1)
                J = Math.Round(J, juStd.rF + 2)

            End If
        End Sub


        ''' <summary>
        ''' Copies all values into an existing target. By default the target keeps its own TAG, so
        ''' the two objects do not share a key that ReturnFromTag would resolve to whichever comes
        ''' first.
        ''' </summary>
        Public Sub Copy(ByRef G2 As GeoTextile, Optional CopyTag As Boolean = False)
            G2.Name = Name
            G2.LL = LL
            G2.LW = LW
            G2.Uweight = Uweight
            G2.Polymer = Polymer
            G2.Strain = Strain
            G2.Creep = Creep
            G2.LTS = LTS
            G2.TTS = TTS
            G2.J = J
            If (CopyTag) Then
                G2.TAG = TAG
            End If
        End Sub

        ''' <summary>
        ''' Writes the tag counter as a "gid" element before the items, so ReadXMLlist restores it
        ''' before it creates any item.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef w As XmlWriter, ByRef GeoTextile_List As List(Of GeoTextile), ByRef ID As String, Optional ByRef GENNAME As String = "GeoTextileList")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("gid", TagCounter)
            If Not (GeoTextile_List Is Nothing) Then
                Dim i As Integer = -1
                For Each r In GeoTextile_List
                    i = i + 1
                    r.WriteToXML(w, i, "GeoTextile")
                Next
            End If

            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Appends items without clearing the list first, so existing entries stay; the list is
        ''' created if the caller passed Nothing.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef nl As XmlNodeList, ByRef GeoTextiles_List As List(Of GeoTextile))
            If (GeoTextiles_List Is Nothing) Then
                GeoTextiles_List = New List(Of GeoTextile)
            End If


            For Each staff As XmlNode In nl
                Dim Name As String = staff.LocalName

                Select Case (Name)
                    Case "gid"
                        ' Restores the shared counter saved by WriteXMLlist; CInt throws on
                        ' non-numeric text.
                        TagCounter = CInt(staff.InnerText)


                    Case "GeoTextile"
                        ' Creating with True consumes a fresh tag, which ReadXML then replaces if
                        ' the element has a TAG child. With gid = 5 and two items, the temporary
                        ' tags are "GeoTextile6" and "GeoTextile7" and the counter ends at 7.
                        Dim A As New GeoTextile(True)
                        A.ReadXML(staff.ChildNodes)

                        GeoTextiles_List.Add(A)

                    Case Else

                End Select
            Next
        End Sub

        ''' <summary>
        ''' Writes all values including J and TAG, so unlike the text record an XML round trip keeps
        ''' both.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "GeoTextile")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)

            w.WriteElementString("Name", Name)
            w.WriteElementString("LL", LL)
            w.WriteElementString("LW", LW)
            w.WriteElementString("Uweight", Uweight)
            w.WriteElementString("Polymer", Polymer)
            w.WriteElementString("Strain", Strain)
            w.WriteElementString("Creep", Creep)
            w.WriteElementString("LTS", LTS)
            w.WriteElementString("TTS", TTS)
            w.WriteElementString("J", J)
            w.WriteElementString("TAG", TAG)
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Name-matched reader: elements may come in any order, missing ones keep their prior
        ''' values, and CDbl throws on malformed numbers.
        ''' </summary>
        Public Sub ReadXML(ByRef nl As XmlNodeList)
            For Each staff As XmlNode In nl
                Dim Name As String = staff.LocalName

                Select Case (Name)
                    Case "Name"
                        Me.Name = staff.InnerText

                    Case "LL"
                        LL = CDbl(staff.InnerText)

                    Case "LW"
                        LW = CDbl(staff.InnerText)

                    Case "Uweight"
                        Uweight = CDbl(staff.InnerText)

                    Case "Polymer"
                        Polymer = staff.InnerText

                    Case "Strain"
                        Strain = CDbl(staff.InnerText)

                    Case "Creep"
                        Creep = CDbl(staff.InnerText)

                    Case "LTS"
                        LTS = CDbl(staff.InnerText)

                    Case "TTS"
                        TTS = CDbl(staff.InnerText)

                    Case "J"
                        J = CDbl(staff.InnerText)

                    Case "TAG"
                        TAG = staff.InnerText


                    Case Else
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Returns the first item whose TAG equals A, or Nothing when the list is Nothing or no
        ''' item matches.
        ''' </summary>
        Public Shared Function ReturnFromTag(ByRef A As String, ByRef Geotextile_List As List(Of GeoTextile)) As GeoTextile
            If (Geotextile_List Is Nothing) Then
                Return Nothing
            End If

            For Each vr As GeoTextile In Geotextile_List
                If (vr.TAG = A) Then
                    Return vr
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns the zero-based position of the first item whose TAG equals A, or -1 when the
        ''' list is Nothing or no item matches.
        ''' </summary>
        Public Shared Function ReturnIndexFromTag(ByRef A As String, ByRef Geotextile_List As List(Of GeoTextile)) As Integer
            If (Geotextile_List Is Nothing) Then
                Return -1
            End If

            Dim i As Integer = -1
            For Each vr As GeoTextile In Geotextile_List
                i = i + 1
                If (vr.TAG = A) Then
                    Return i
                End If
            Next
            Return -1
        End Function
    End Class


    Public Class RFactorModel
        ''' <summary>
        ''' Selects how ReturnRfactor combines the fields below; only 0 and 1 are handled.
        ''' </summary>
        Public RfactorMode As Integer = 0
        Public FS As Double = 1.1
        Public ShapeFactor As Double = 1800000
        Public SizeFactor As Double = 0.01
        Public DepthFactor As Double = 1
        Public LoadFactor As Double = 1
        Public ExposureFactor As Double = 1.2

        ''' <summary>
        ''' Mode 0 returns 1 / FS, so the default FS of 1.1 gives about 0.909 and FS = 0 gives
        ''' Infinity. Mode 1 returns the product of the five factors, 1800000 · 0.01 · 1 · 1 · 1.2 =
        ''' 21600 with the defaults. Any other mode reaches the end without a Return and yields 0,
        ''' the default Double.
        ''' </summary>
        Public Function ReturnRfactor() As Double
            Select Case (RfactorMode)
                Case 0
                    Return 1 / FS
                Case 1
                    Return ShapeFactor * SizeFactor * DepthFactor * LoadFactor * ExposureFactor
            End Select
        End Function

    End Class

End Module
