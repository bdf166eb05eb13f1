Partial Module SteelBeamXml

    ''' <summary>
    ''' Draws a boxed table of the xx rows onto the print page at (m_X, m_Y) and returns the page Y
    ''' reached. The grid d is indexed d(column, row): two header rows, then one row per xx entry.
    ''' Each column's cells are drawn top to bottom before moving right.
    ''' </summary>
    Public Function PrintBeamCheckData(ByRef xx() As BeamCheckData, ByVal m_X As Integer, ByVal m_Y As Integer, ByRef e As System.Drawing.Printing.PrintPageEventArgs) As Integer

        Dim i As Integer
        Dim X As Single, Y As Single

        Dim rH As Single
        Dim rW As Single
        Dim TextX As Integer
        Dim s As String

        'Noi dung
        Dim someSize As Integer = BinaryResources.GetInt(25)
        Dim f As New Font(TextDecoder.Decode("", 57411), someSize, CType(BinaryResources.GetInt(0), FontStyle))
        Dim p As New Pen(Color.Black)
        Dim b As New SolidBrush(Color.Black)

        Dim d(,) As String

        ' j is the upper bound of xx in the dimension GetInt(1) names. The second size of d leaves
        ' room for the header rows before data rows that run up to j + GetInt(3).
        Dim j As Integer = xx.GetUpperBound(BinaryResources.GetInt(1))
        ReDim Preserve d(BinaryResources.GetInt(28) - 1, j + BinaryResources.GetInt(3))

        Dim w() As Integer

        ' w holds one width per table column, matching the first size of d.
        ReDim w(BinaryResources.GetInt(28) - 1)

        d(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) = "TT"

        d(BinaryResources.GetInt(3), BinaryResources.GetInt(0)) = "Mark"
        d(BinaryResources.GetInt(2), BinaryResources.GetInt(0)) = "Mark"

        d(BinaryResources.GetInt(15), BinaryResources.GetInt(0)) = "Shape"
        d(BinaryResources.GetInt(16), BinaryResources.GetInt(0)) = "Shape"
        d(BinaryResources.GetInt(17), BinaryResources.GetInt(0)) = "Shape"
        d(BinaryResources.GetInt(18), BinaryResources.GetInt(0)) = "h"
        d(BinaryResources.GetInt(19), BinaryResources.GetInt(0)) = "h"
        d(BinaryResources.GetInt(20), BinaryResources.GetInt(0)) = "h"

        d(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = "Segm"

        d(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = "A"
        d(BinaryResources.GetInt(2), BinaryResources.GetInt(1)) = "A"

        d(BinaryResources.GetInt(15), BinaryResources.GetInt(1)) = "tw"
        d(BinaryResources.GetInt(16), BinaryResources.GetInt(1)) = "tf"
        d(BinaryResources.GetInt(17), BinaryResources.GetInt(1)) = "bf"
        d(BinaryResources.GetInt(18), BinaryResources.GetInt(1)) = "rx"
        d(BinaryResources.GetInt(19), BinaryResources.GetInt(1)) = "ry"
        d(BinaryResources.GetInt(20), BinaryResources.GetInt(1)) = "r"

        Dim xa As Integer
        ' Data row xa takes its values from xx(xa - GetInt(3)), so row numbers in d are offset
        ' from xx indexes by the header rows; every column of a row comes from the same
        ' BeamCheckData.
        For xa = BinaryResources.GetInt(3) To j + BinaryResources.GetInt(3)
            d(BinaryResources.GetInt(0), xa) = xx(xa - BinaryResources.GetInt(3)).GoverningClause
            d(BinaryResources.GetInt(3), xa) = CStr(xx(xa - BinaryResources.GetInt(3)).AppliedLoad)
            d(BinaryResources.GetInt(2), xa) = CStr(xx(xa - BinaryResources.GetInt(3)).PhiFactor)
            d(BinaryResources.GetInt(15), xa) = CStr(xx(xa - BinaryResources.GetInt(3)).Lx)
            d(BinaryResources.GetInt(16), xa) = CStr(xx(xa - BinaryResources.GetInt(3)).Ly)
            d(BinaryResources.GetInt(17), xa) = CStr(xx(xa - BinaryResources.GetInt(3)).Lb)
            d(BinaryResources.GetInt(18), xa) = CStr(xx(xa - BinaryResources.GetInt(3)).Eccentricity)
            d(BinaryResources.GetInt(19), xa) = CStr(xx(xa - BinaryResources.GetInt(3)).FlexuralCapacity)
            d(BinaryResources.GetInt(20), xa) = CStr(xx(xa - BinaryResources.GetInt(3)).ShearCapacity)
        Next

        Dim g As Integer
        ' The first column gets its own width, and the loop below gives the same width to the
        ' columns from GetInt(3) up to GetInt(20), stepping g by GetInt(0).
        w(BinaryResources.GetInt(0)) = BinaryResources.GetInt(364)
        g = BinaryResources.GetInt(3)
        Do
            w(g) = BinaryResources.GetInt(54)
            g = g + BinaryResources.GetInt(0)
        Loop While g <= BinaryResources.GetInt(20)


        f = New Font(TextDecoder.Decode("", 57411), BinaryResources.GetFloat(8), CType(BinaryResources.GetInt(15), FontStyle))
        ' The title is drawn in the bold-style font just built; m_Y is then moved down past it so
        ' the table starts below.
        s = ".xls_Spectrum_Properties"

        e.Graphics.DrawString(s, f, b, m_X, m_Y)
        m_Y = m_Y + BinaryResources.GetInt(71)

        X = m_X

        TextX = m_X
        ' This overwrites one width after the loop, so that column's width comes from here and not
        ' from the loop.
        w(BinaryResources.GetInt(1)) = BinaryResources.GetInt(1)

        i = BinaryResources.GetInt(0)
        Do


            rW = w(i)
            rH = BinaryResources.GetFloat(16)

            ' TextX is a running left edge: each column starts where the previous width ends. X
            ' then fixes the column's left side for all its cells.
            TextX = TextX + w(i - BinaryResources.GetInt(0))
            X = TextX
            Y = m_Y
            e.Graphics.DrawRectangle(p, X, Y, rW, rH)

            f = New Font(TextDecoder.Decode("", 57411), BinaryResources.GetFloat(5), CType(BinaryResources.GetInt(3), FontStyle))

            Dim TextY As Integer
            ' Despite its name, TextY holds an X position: the cell's centre minus the text length
            ' times a per-character factor, so text is roughly centred. Storing it in an Integer
            ' rounds the fractional position.
            TextY = X + rW / BinaryResources.GetFloat(2) - d(i, BinaryResources.GetInt(1)).Length * BinaryResources.GetDouble(101)
            ' The two header rows are drawn at two fixed offsets inside the single header
            ' rectangle of height rH, each in its own font style.
            e.Graphics.DrawString(d(i, BinaryResources.GetInt(1)), f, b, TextY, m_Y + BinaryResources.GetInt(21))


            f = New Font(TextDecoder.Decode("", 57411), BinaryResources.GetFloat(5), CType(BinaryResources.GetInt(1), FontStyle))
            TextY = X + rW / BinaryResources.GetFloat(2) - d(i, BinaryResources.GetInt(0)).Length * BinaryResources.GetDouble(101)
            e.Graphics.DrawString(d(i, BinaryResources.GetInt(0)), f, b, TextY, m_Y + BinaryResources.GetInt(71))


            Y = m_Y + rH

            ' Each data cell is a rectangle of fixed height stacked under the header; Y advances
            ' by that height per row, so taller tables need the page to have room below m_Y.
            For xa = BinaryResources.GetInt(3) To j + BinaryResources.GetInt(3)
                e.Graphics.DrawRectangle(p, X, Y, rW, BinaryResources.GetFloat(17))
                ' Data cells centre with a per-character factor from GetInt(2), not the
                ' GetDouble(101) the header rows use, and reuse the last font set for the second
                ' header row.
                TextY = X + rW / BinaryResources.GetFloat(2) - d(i, xa).Length * BinaryResources.GetInt(2)
                e.Graphics.DrawString(d(i, xa), f, b, TextY, Y + BinaryResources.GetFloat(3))
                Y = Y + BinaryResources.GetFloat(17)

            Next

            i = i + BinaryResources.GetInt(0)
        Loop While i <= BinaryResources.GetInt(20)
        ' Y is the bottom of the last column's last cell, converted from Single to the Integer
        ' return, so the caller can place further content below the table.
        Return Y
    End Function

    ''' <summary>
    ''' Sorts tlist ascending with a pairwise exchange sort, swapping nlist and c in step so each
    ''' index keeps its three values together. When cb reaches GetInt(1), all three arrays are cut
    ''' down and re is rebuilt as one text line per kept entry. All arrays are ByRef, so the ReDim
    ''' calls replace the caller's arrays.
    ''' </summary>
    Public Sub SortListRedesignList(ByRef tlist() As Double, ByRef nlist() As Integer, ByRef c() As String, ByRef cb As Integer, ByRef e As ProjectInfoHelper.ProjectInfo2, ByRef re() As String, Optional ByVal b_Nh As Boolean = False)

        ' Sort list

        Dim i As Integer
        Dim j As Integer
        Dim K As Integer = -1


        K = tlist.GetUpperBound(BinaryResources.GetInt(1))


        ' Only indexes from GetInt(1) upward take part in the sort; entries below it keep their
        ' places.
        If K > BinaryResources.GetInt(1) Then
            For i = BinaryResources.GetInt(1) To K - BinaryResources.GetInt(0)
                For j = i + BinaryResources.GetInt(0) To K
                    If tlist(i) > tlist(j) Then

                        GeometryHelpers.SwapValues(tlist(i), tlist(j))
                        GeometryHelpers.SwapValues(nlist(i), nlist(j))
                        GeometryHelpers.SwapValues(c(i), c(j))

                    End If
                Next j
            Next i
        End If


        If cb >= BinaryResources.GetInt(1) Then

            ' cb is clamped to the current upper bound, e.g. tlist up to index 7 with cb = 3 gives
            ' K = 3, and ReDim Preserve keeps indexes 0 to 3 of each array; cb = 10 leaves K = 7
            ' and nothing is dropped.
            K = Math.Min(cb, K)

            ReDim Preserve nlist(K)

            ReDim Preserve tlist(K)
            ReDim Preserve c(K)



            ' re is reallocated without Preserve, so earlier contents are lost; when cb is below
            ' GetInt(1) re is left as the caller passed it.
            ReDim re(K)
            ' b_Nh chooses the line format: rounding digits from e.Style with e.Pigment as the
            ' suffix, or digits from e.Precision with e.Texture. Both append c(i) after a fixed
            ' separator.
            If b_Nh Then
                For i = BinaryResources.GetInt(1) To K
                    re(i) = TextDecoder.Decode("", 62880) & Math.Round(tlist(i), e.Style) & TextDecoder.Decode("", 63157) & e.Pigment
                    re(i) = re(i) & TextDecoder.Decode("", 60915) & c(i)
                Next
            Else
                For i = BinaryResources.GetInt(1) To K
                    re(i) = TextDecoder.Decode("", 61769) & Math.Round(tlist(i), e.Precision) & TextDecoder.Decode("", 63157) & e.Texture
                    re(i) = re(i) & TextDecoder.Decode("", 60915) & c(i)
                Next
            End If
        End If
    End Sub


    ''' <summary>
    ''' Appends a heading and a sequence of name = value lines for section m to n, each value
    ''' rounded with a digit count taken from e and given a unit text from e.
    ''' </summary>
    Public Sub InsertBeamDataToCalcs(ByRef n As FormulaFormatting.FractionBuilder, ByRef m As SteelBeamSection, ByRef e As ProjectInfoHelper.ProjectInfo2, ByRef m_CR As Boolean)

        n.Add_SimpleText(TextDecoder.Decode("", 61672))

        ' Type 0 and 3 sections add six dimension lines, type 1 adds two, and any other type adds
        ' none before the shared area line.
        Select Case m.Type

            Case 0, 3
                n.Add_SimpleEqual(TextDecoder.Decode("", 58292), "", Math.Round(m.D, e.Alignment), e.Finish)
                n.Add_SimpleEqual(TextDecoder.Decode("", 62509), TextDecoder.Decode("", 63384), Math.Round(m.bf, e.Alignment), e.Finish)
                n.Add_SimpleEqual(TextDecoder.Decode("", 62113), TextDecoder.Decode("", 62285), Math.Round(m.tw, e.Alignment), e.Finish)
                n.Add_SimpleEqual(TextDecoder.Decode("", 62782), TextDecoder.Decode("", 63384), Math.Round(m.tf, e.Alignment), e.Finish)
                n.Add_SimpleEqual(TextDecoder.Decode("", 61258), "", Math.Round(m.k, e.Alignment), e.Finish)
                ' The Cw line extends e.Finish with an extra suffix, so its unit differs from the
                ' other dimension lines.
                n.Add_SimpleEqual(TextDecoder.Decode("", 59271), TextDecoder.Decode("", 62285), Math.Round(m.Cw, e.Alignment), e.Finish & TextDecoder.Decode("", 61758))

            Case 1
                n.Add_SimpleEqual(TextDecoder.Decode("", 58572), "", Math.Round(m.D, e.Alignment), e.Finish)
                n.Add_SimpleEqual(TextDecoder.Decode("", 62839), TextDecoder.Decode("", 62184), Math.Round(m.tP, e.Alignment), e.Finish)
        End Select

        '  Additional section properties
        n.Add_SimpleEqual(TextDecoder.Decode("", 61091), TextDecoder.Decode("", 62080), Math.Round(m.A, e.Alignment), e.Panel)

        ' Both branches emit the same ten properties in the same order with the same rounding
        ' fields; only the label and unit strings differ, and the else branch gives J an empty
        ' unit.
        If m_CR Then
            n.Add_SimpleEqual(TextDecoder.Decode("", 58365), TextDecoder.Decode("", 60781), Math.Round(m.Sxx, e.Decimals), e.Pattern)
            n.Add_SimpleEqual(TextDecoder.Decode("", 58687), TextDecoder.Decode("", 60781), Math.Round(m.Zxx, e.Decimals), e.Pattern)
            n.Add_SimpleEqual(TextDecoder.Decode("", 61845), TextDecoder.Decode("", 62721), Math.Round(m.Ixx, e.Rounding), e.Primer)
            n.Add_SimpleEqual(TextDecoder.Decode("", 63079), TextDecoder.Decode("", 58185), Math.Round(m.rX, e.Alignment), e.Finish)
            n.Add_SimpleEqual(TextDecoder.Decode("", 58038), TextDecoder.Decode("", 57925), Math.Round(m.Syy, e.Decimals), e.Pattern)
            n.Add_SimpleEqual(TextDecoder.Decode("", 61692), TextDecoder.Decode("", 57925), Math.Round(m.Zyy, e.Decimals), e.Pattern)
            n.Add_SimpleEqual(TextDecoder.Decode("", 63160), TextDecoder.Decode("", 63328), Math.Round(m.Iyy, e.Rounding), e.Primer)
            n.Add_SimpleEqual(TextDecoder.Decode("", 61583), TextDecoder.Decode("", 60344), Math.Round(m.rY, e.Alignment), e.Finish)
            n.Add_SimpleEqual(TextDecoder.Decode("", 59171), TextDecoder.Decode("", 60342), Math.Round(m.J, e.Decimals), e.Primer)

            n.Add_SimpleEqual(TextDecoder.Decode("", 58158), TextDecoder.Decode("", 60342), Math.Round(m.rT, e.Alignment), e.Finish)

        Else
            n.Add_SimpleEqual(TextDecoder.Decode("", 62834), TextDecoder.Decode("", 61162), Math.Round(m.Sxx, e.Decimals), e.Pattern)
            n.Add_SimpleEqual(TextDecoder.Decode("", 60198), TextDecoder.Decode("", 61162), Math.Round(m.Zxx, e.Decimals), e.Pattern)
            n.Add_SimpleEqual(TextDecoder.Decode("", 61845), TextDecoder.Decode("", 61162), Math.Round(m.Ixx, e.Rounding), e.Primer)
            n.Add_SimpleEqual(TextDecoder.Decode("", 63079), TextDecoder.Decode("", 61162), Math.Round(m.rX, e.Alignment), e.Finish)
            n.Add_SimpleEqual(TextDecoder.Decode("", 60370), TextDecoder.Decode("", 62721), Math.Round(m.Syy, e.Decimals), e.Pattern)
            n.Add_SimpleEqual(TextDecoder.Decode("", 62216), TextDecoder.Decode("", 62721), Math.Round(m.Zyy, e.Decimals), e.Pattern)
            n.Add_SimpleEqual(TextDecoder.Decode("", 63160), TextDecoder.Decode("", 62721), Math.Round(m.Iyy, e.Rounding), e.Primer)
            n.Add_SimpleEqual(TextDecoder.Decode("", 61583), TextDecoder.Decode("", 58185), Math.Round(m.rY, e.Alignment), e.Finish)
            n.Add_SimpleEqual(TextDecoder.Decode("", 58734), "", Math.Round(m.J, e.Decimals), e.Primer)
            n.Add_SimpleEqual(TextDecoder.Decode("", 58158), TextDecoder.Decode("", 60342), Math.Round(m.rT, e.Alignment), e.Finish)

        End If

    End Sub


End Module
