' Turns an array of steel beam sections into a printed property table, and computes bending
' moments about two axes for dead loading and for accidental loading. PrintSteelBeamData first
' fills a string grid indexed column then row, with a units row, a names row and one row per
' section. It then draws that grid column by column onto the print page and returns the Y
' coordinate below the table so the caller can keep printing beneath it. DL_Moments and
' Point_AccidentalLoading each split a load into major and minor components using an angle taken
' from a BeamCheckData record. They return their results through ByRef parameters.
Partial Module SteelBeamXml

    ''' <summary>
    ''' Every index, size, font size, offset and decimal count here comes from BinaryResources, so
    ''' the table layout is set by those lookups. Ws is passed ByRef but only read. The result is
    ''' the page Y reached after the last data cell.
    ''' </summary>
    Public Function PrintSteelBeamData(ByRef Ws() As SteelBeamSection, ByVal X As Integer, ByVal Y As Integer, ByRef e As Printing.PrintPageEventArgs, ByVal t As String, ByRef Units As ProjectInfoHelper.ProjectInfo2) As Integer
        Dim fontsize As Integer = BinaryResources.GetInt(25)
        Dim PrintFont As New Font("Times New Roman", fontsize, CType(BinaryResources.GetInt(0), FontStyle))
        Dim rec_color As New Pen(Color.Black)
        Dim solid_color As New SolidBrush(Color.Black)
        ' The upper bound of Ws sets the number of data rows in the grid and bounds both the fill
        ' loop and the drawing loop.
        Dim ubound As Integer = Ws.GetUpperBound(BinaryResources.GetInt(1))
        Dim array(,) As String
        ' ReDim Preserve on an array not yet allocated simply allocates it. The first dimension
        ' holds one entry per property column. The second holds the header rows plus one row per
        ' section, with data rows offset by GetInt(3).
        ReDim Preserve array(BinaryResources.GetInt(66) - 1, ubound + BinaryResources.GetInt(3))
        ' Holds one width per property column, matching the first dimension of array, so column
        ' indexes are shared between the two.
        Dim CellWidthArray(BinaryResources.GetInt(66) - 1) As Integer
        ' Property names go in the row at GetInt(1) and unit labels in the row at GetInt(0). Both
        ' are read back when the header cell of each column is drawn.
        array(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = "Name"
        array(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = "Section"
        array(BinaryResources.GetInt(2), BinaryResources.GetInt(1)) = "W"
        array(BinaryResources.GetInt(15), BinaryResources.GetInt(1)) = "A"
        array(BinaryResources.GetInt(16), BinaryResources.GetInt(1)) = "D"
        array(BinaryResources.GetInt(17), BinaryResources.GetInt(1)) = "tw"
        array(BinaryResources.GetInt(18), BinaryResources.GetInt(1)) = "bf"
        array(BinaryResources.GetInt(19), BinaryResources.GetInt(1)) = "tf"
        array(BinaryResources.GetInt(20), BinaryResources.GetInt(1)) = "k"
        array(BinaryResources.GetInt(21), BinaryResources.GetInt(1)) = "Ixx"
        array(BinaryResources.GetInt(22), BinaryResources.GetInt(1)) = "Sxx"
        array(BinaryResources.GetInt(23), BinaryResources.GetInt(1)) = "Rx"
        array(BinaryResources.GetInt(24), BinaryResources.GetInt(1)) = "Iyy"
        array(BinaryResources.GetInt(25), BinaryResources.GetInt(1)) = "Syy"
        array(BinaryResources.GetInt(26), BinaryResources.GetInt(1)) = "Ry"
        array(BinaryResources.GetInt(27), BinaryResources.GetInt(1)) = "Rts"
        array(BinaryResources.GetInt(28), BinaryResources.GetInt(1)) = "Cw"
        array(BinaryResources.GetInt(14), BinaryResources.GetInt(1)) = "Fy"

        ' UnitSystem must match one of these two cases, because the drawing loop calls .Length on
        ' every unit cell and an unset cell is Nothing.
        Select Case Units.UnitSystem

            Case BinaryResources.GetInt(0)
                array(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) = ""
                array(BinaryResources.GetInt(3), BinaryResources.GetInt(0)) = ""
                ' The W unit label is assembled from character codes rather than written as a
                ' literal.
                array(BinaryResources.GetInt(2), BinaryResources.GetInt(0)) = ChrW(95) & ChrW(103) & ChrW(99) & ChrW(109)
                array(BinaryResources.GetInt(15), BinaryResources.GetInt(0)) = "cm" & ChrW(178)
                array(BinaryResources.GetInt(16), BinaryResources.GetInt(0)) = "cm"
                array(BinaryResources.GetInt(17), BinaryResources.GetInt(0)) = "cm"
                array(BinaryResources.GetInt(18), BinaryResources.GetInt(0)) = "cm"
                array(BinaryResources.GetInt(19), BinaryResources.GetInt(0)) = "cm"
                array(BinaryResources.GetInt(20), BinaryResources.GetInt(0)) = "cm"
                array(BinaryResources.GetInt(21), BinaryResources.GetInt(0)) = "mm" & ChrW(&HB2)
                array(BinaryResources.GetInt(22), BinaryResources.GetInt(0)) = "mm" & ChrW(&HB3)
                array(BinaryResources.GetInt(23), BinaryResources.GetInt(0)) = "cm"
                array(BinaryResources.GetInt(24), BinaryResources.GetInt(0)) = "mm" & ChrW(&HB2)
                array(BinaryResources.GetInt(25), BinaryResources.GetInt(0)) = "mm" & ChrW(&HB3)
                array(BinaryResources.GetInt(26), BinaryResources.GetInt(0)) = "cm"
                array(BinaryResources.GetInt(27), BinaryResources.GetInt(0)) = "cm"
                array(BinaryResources.GetInt(28), BinaryResources.GetInt(0)) = "cm" & ChrW(&HB3)
                array(BinaryResources.GetInt(14), BinaryResources.GetInt(0)) = "MPa"

            Case BinaryResources.GetInt(3)
                array(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) = ""
                array(BinaryResources.GetInt(3), BinaryResources.GetInt(0)) = ""
                array(BinaryResources.GetInt(2), BinaryResources.GetInt(0)) = ChrW(95) & ChrW(103) & ChrW(99) & ChrW(109)
                array(BinaryResources.GetInt(15), BinaryResources.GetInt(0)) = "cm" & ChrW(178)
                array(BinaryResources.GetInt(16), BinaryResources.GetInt(0)) = "cm"
                array(BinaryResources.GetInt(17), BinaryResources.GetInt(0)) = "cm"
                array(BinaryResources.GetInt(18), BinaryResources.GetInt(0)) = "cm"
                array(BinaryResources.GetInt(19), BinaryResources.GetInt(0)) = "cm"
                array(BinaryResources.GetInt(20), BinaryResources.GetInt(0)) = "cm"
                array(BinaryResources.GetInt(21), BinaryResources.GetInt(0)) = "mm" & ChrW(&HB2)
                array(BinaryResources.GetInt(22), BinaryResources.GetInt(0)) = "mm" & ChrW(&HB3)
                array(BinaryResources.GetInt(23), BinaryResources.GetInt(0)) = "cm"
                array(BinaryResources.GetInt(24), BinaryResources.GetInt(0)) = "mm" & ChrW(&HB2)
                array(BinaryResources.GetInt(25), BinaryResources.GetInt(0)) = "mm" & ChrW(&HB3)
                array(BinaryResources.GetInt(26), BinaryResources.GetInt(0)) = "cm"
                array(BinaryResources.GetInt(27), BinaryResources.GetInt(0)) = "cm"
                array(BinaryResources.GetInt(28), BinaryResources.GetInt(0)) = "cm" & ChrW(&HB3)
                ' This case matches the first one except for the Fy unit label, so only the
                ' yield-strength column changes with the unit system.
                array(BinaryResources.GetInt(14), BinaryResources.GetInt(0)) = "t/cm" & ChrW(&HB2)

        End Select

        ' r walks the data rows of the grid, and r minus GetInt(3) maps each one back to its Ws
        ' index. The first data row therefore shows Ws(0).
        For r = BinaryResources.GetInt(3) To ubound + BinaryResources.GetInt(3)
            ' Sections of this Type, or any marked IsCustom, get full flange geometry. A section
            ' that is both IsCustom and of the Type tested below passes through both blocks, and
            ' the second block's values are the ones kept.
            If Ws(r - BinaryResources.GetInt(3)).Type = BinaryResources.GetInt(1) Or Ws(r - BinaryResources.GetInt(3)).IsCustom Then
                array(BinaryResources.GetInt(0), r) = Ws(r - BinaryResources.GetInt(3)).Name
                array(BinaryResources.GetInt(3), r) = Ws(r - BinaryResources.GetInt(3)).Section
                ' Math.Round returns a Double that is implicitly converted to text when stored in
                ' the String grid. The rounding digits differ per property, for example fewer for
                ' W and D than for A.
                array(BinaryResources.GetInt(2), r) = Math.Round(Ws(r - BinaryResources.GetInt(3)).W, BinaryResources.GetInt(0))
                array(BinaryResources.GetInt(15), r) = Math.Round(Ws(r - BinaryResources.GetInt(3)).A, BinaryResources.GetInt(3))
                array(BinaryResources.GetInt(16), r) = Math.Round(Ws(r - BinaryResources.GetInt(3)).D, BinaryResources.GetInt(0))
                array(BinaryResources.GetInt(17), r) = Math.Round(Ws(r - BinaryResources.GetInt(3)).tw, BinaryResources.GetInt(2))
                array(BinaryResources.GetInt(18), r) = Math.Round(Ws(r - BinaryResources.GetInt(3)).bf, BinaryResources.GetInt(2))
                array(BinaryResources.GetInt(19), r) = Math.Round(Ws(r - BinaryResources.GetInt(3)).tf, BinaryResources.GetInt(2))
                array(BinaryResources.GetInt(20), r) = Math.Round(Ws(r - BinaryResources.GetInt(3)).k, BinaryResources.GetInt(2))
                array(BinaryResources.GetInt(21), r) = Math.Round(Ws(r - BinaryResources.GetInt(3)).Ixx, BinaryResources.GetInt(1))
                array(BinaryResources.GetInt(22), r) = Math.Round(Ws(r - BinaryResources.GetInt(3)).Sxx, BinaryResources.GetInt(0))
                array(BinaryResources.GetInt(23), r) = Math.Round(Ws(r - BinaryResources.GetInt(3)).rX, BinaryResources.GetInt(3))
                array(BinaryResources.GetInt(24), r) = Math.Round(Ws(r - BinaryResources.GetInt(3)).Iyy, BinaryResources.GetInt(1))
                array(BinaryResources.GetInt(25), r) = Math.Round(Ws(r - BinaryResources.GetInt(3)).Syy, BinaryResources.GetInt(0))
                array(BinaryResources.GetInt(26), r) = Math.Round(Ws(r - BinaryResources.GetInt(3)).rY, BinaryResources.GetInt(3))
                array(BinaryResources.GetInt(27), r) = Math.Round(Ws(r - BinaryResources.GetInt(3)).rT, BinaryResources.GetInt(3))
                array(BinaryResources.GetInt(28), r) = Math.Round(Ws(r - BinaryResources.GetInt(3)).Cw, BinaryResources.GetInt(0))
                array(BinaryResources.GetInt(14), r) = Math.Round(Ws(r - BinaryResources.GetInt(3)).Fy, BinaryResources.GetInt(0))
            End If
            ' For this Type, tP is written into the tw column. bf, tf, k and Cw receive a fixed
            ' character instead of a number, so those cells print text rather than a value. A
            ' section that matches neither condition leaves its row unset.
            If Ws(r - BinaryResources.GetInt(3)).Type = BinaryResources.GetInt(0) Then
                array(BinaryResources.GetInt(0), r) = Ws(r - BinaryResources.GetInt(3)).Name
                array(BinaryResources.GetInt(3), r) = Ws(r - BinaryResources.GetInt(3)).Section
                array(BinaryResources.GetInt(2), r) = Math.Round(Ws(r - BinaryResources.GetInt(3)).W, BinaryResources.GetInt(0))
                array(BinaryResources.GetInt(15), r) = Math.Round(Ws(r - BinaryResources.GetInt(3)).A, BinaryResources.GetInt(3))
                array(BinaryResources.GetInt(16), r) = Math.Round(Ws(r - BinaryResources.GetInt(3)).D, BinaryResources.GetInt(0))
                array(BinaryResources.GetInt(17), r) = Math.Round(Ws(r - BinaryResources.GetInt(3)).tP, BinaryResources.GetInt(2))
                array(BinaryResources.GetInt(18), r) = ChrW(8212)
                array(BinaryResources.GetInt(19), r) = ChrW(8212)
                array(BinaryResources.GetInt(20), r) = ChrW(8212)
                array(BinaryResources.GetInt(21), r) = Math.Round(Ws(r - BinaryResources.GetInt(3)).Ixx, BinaryResources.GetInt(1))
                array(BinaryResources.GetInt(22), r) = Math.Round(Ws(r - BinaryResources.GetInt(3)).Sxx, BinaryResources.GetInt(0))
                array(BinaryResources.GetInt(23), r) = Math.Round(Ws(r - BinaryResources.GetInt(3)).rX, BinaryResources.GetInt(3))
                array(BinaryResources.GetInt(24), r) = Math.Round(Ws(r - BinaryResources.GetInt(3)).Iyy, BinaryResources.GetInt(1))
                array(BinaryResources.GetInt(25), r) = Math.Round(Ws(r - BinaryResources.GetInt(3)).Syy, BinaryResources.GetInt(0))
                array(BinaryResources.GetInt(26), r) = Math.Round(Ws(r - BinaryResources.GetInt(3)).rY, BinaryResources.GetInt(3))
                array(BinaryResources.GetInt(27), r) = Math.Round(Ws(r - BinaryResources.GetInt(3)).rT, BinaryResources.GetInt(3))
                array(BinaryResources.GetInt(28), r) = ChrW(8212)
                array(BinaryResources.GetInt(14), r) = Math.Round(Ws(r - BinaryResources.GetInt(3)).Fy, BinaryResources.GetInt(0))
            End If
        Next
        ' The first column gets its own width. A block of columns then gets a common width, and
        ' selected columns are overridden afterwards. The overrides must follow the loop, or the
        ' loop would reset them.
        CellWidthArray(BinaryResources.GetInt(0)) = BinaryResources.GetInt(364)
        For i = BinaryResources.GetInt(3) To BinaryResources.GetInt(27)
            CellWidthArray(i) = BinaryResources.GetInt(37)
        Next
        CellWidthArray(BinaryResources.GetInt(3)) = BinaryResources.GetInt(290)
        CellWidthArray(BinaryResources.GetInt(2)) = BinaryResources.GetInt(76)
        CellWidthArray(BinaryResources.GetInt(16)) = BinaryResources.GetInt(76)
        CellWidthArray(BinaryResources.GetInt(23)) = BinaryResources.GetInt(76)
        CellWidthArray(BinaryResources.GetInt(25)) = BinaryResources.GetInt(37)
        CellWidthArray(BinaryResources.GetInt(26)) = BinaryResources.GetInt(76)
        CellWidthArray(BinaryResources.GetInt(28)) = BinaryResources.GetInt(37)
        CellWidthArray(BinaryResources.GetInt(27)) = BinaryResources.GetInt(76)
        CellWidthArray(BinaryResources.GetInt(14)) = BinaryResources.GetInt(76)

        ' The title t is drawn at (X, Y) in a separate font, and Y then advances by a fixed gap
        ' before the table starts.
        PrintFont = New Font("Times New Roman", BinaryResources.GetFloat(8), CType(BinaryResources.GetInt(15), FontStyle))
        Dim print_text As String
        print_text = t
        e.Graphics.DrawString(print_text, PrintFont, solid_color, X, Y)
        Y = Y + BinaryResources.GetInt(71)
        Dim SubTableX As Single = X
        Dim SubTableY As Single
        Dim CellHeight As Single
        Dim RowHeight As Single
        Dim RowText As Single
        Dim TextCentre As Integer
        Dim CellSum As Integer = X
        ' This overwrites the width of the column at GetInt(1) after all other widths are set, so
        ' it wins over any earlier assignment.
        CellWidthArray(BinaryResources.GetInt(1)) = BinaryResources.GetInt(1)
        ' Each pass draws one property column: a header cell holding the name and unit, then a
        ' vertical stack of data cells. Although the variable is called row, it indexes the first
        ' grid dimension, which is the column.
        For row = BinaryResources.GetInt(0) To BinaryResources.GetInt(14)
            ' CellHeight actually holds this column's width and is passed as the rectangle width.
            CellHeight = CellWidthArray(row)
            RowHeight = BinaryResources.GetFloat(16)
            ' CellSum is advanced before drawing, so the column's left edge is X plus the widths
            ' summed up to and including the index row minus GetInt(0).
            CellSum = CellSum + CellWidthArray(row - BinaryResources.GetInt(0))
            SubTableX = CellSum
            SubTableY = Y
            e.Graphics.DrawRectangle(rec_color, SubTableX, SubTableY, CellHeight, RowHeight)
            PrintFont = New Font("Times New Roman", BinaryResources.GetFloat(5), CType(BinaryResources.GetInt(3), FontStyle))
            ' Text is centred by estimation rather than measurement: left edge, plus width over a
            ' divisor, minus character count times a per-character factor. A label longer than the
            ' estimate allows shifts further left and can spill past the cell.
            TextCentre = CInt(SubTableX + CellHeight / BinaryResources.GetFloat(2) - array(row, BinaryResources.GetInt(1)).Length * BinaryResources.GetDouble(101))
            ' The name and the unit are both drawn inside the single header rectangle of height
            ' RowHeight, at two different vertical offsets from Y.
            e.Graphics.DrawString(array(row, BinaryResources.GetInt(1)), PrintFont, solid_color, TextCentre, Y + BinaryResources.GetInt(21))
            ' This font is also used for the data cells in the inner loop below, since PrintFont
            ' is not reassigned there.
            PrintFont = New Font("Times New Roman", BinaryResources.GetFloat(5), CType(BinaryResources.GetInt(1), FontStyle))
            TextCentre = CInt(SubTableX + CellHeight / BinaryResources.GetFloat(2) - array(row, BinaryResources.GetInt(0)).Length * BinaryResources.GetDouble(101))
            e.Graphics.DrawString(array(row, BinaryResources.GetInt(0)), PrintFont, solid_color, TextCentre, Y + BinaryResources.GetInt(71))
            ' RowText tracks the top of the next data cell, starting at the bottom edge of the
            ' header cell.
            RowText = SubTableY + RowHeight

            ' This uses the same row range as the fill loop, so every section row that was filled
            ' is drawn.
            For c = BinaryResources.GetInt(3) To ubound + BinaryResources.GetInt(3)
                e.Graphics.DrawRectangle(rec_color, SubTableX, RowText, CellHeight, BinaryResources.GetFloat(17))
                ' Data cells use an integer per-character factor for centring, while header text
                ' uses a Double factor.
                TextCentre = CInt(SubTableX + CellHeight / BinaryResources.GetFloat(2) - array(row, c).Length * BinaryResources.GetInt(2))
                e.Graphics.DrawString(array(row, c), PrintFont, solid_color, TextCentre, RowText + BinaryResources.GetFloat(3))
                RowText = RowText + BinaryResources.GetFloat(17)
            Next

        Next

        ' Every column draws the same number of cells from the same starting Y. RowText after the
        ' last column is therefore the bottom of the whole table, and it becomes the returned Y.
        Y = CInt(RowText)
        PrintSteelBeamData = Y
    End Function

    ''' <summary>
    ''' Splits the load qmax into major- and minor-axis parts and computes each moment as component
    ''' times span raised to a power, divided by a constant. Results are returned only through Mx_DL
    ''' and My_DL.
    ''' </summary>
    Public Sub DL_Moments(ByRef BeamDL As BeamCheckData, ByVal qmax As Double, ByRef Mx_DL As Double, ByRef My_DL As Double)
        Dim DeadLoad_kg_m As Double
        Dim DeadLoad_kg_cm2 As Double
        ' For a braced beam, qmax is first reduced by the cosine of an angle built from
        ' AppliedLoad. Math.Cos works in radians, so the field is scaled by a ratio of two
        ' BinaryResources values first. An unbraced beam uses qmax unchanged.
        If BeamDL.IsBraced Then
            DeadLoad_kg_m = Math.Abs(qmax * Math.Cos(BeamDL.AppliedLoad * BinaryResources.GetDouble(Ten) / BinaryResources.GetDouble(90)))
        Else
            DeadLoad_kg_m = qmax
        End If
        ' The cosine of the PhiFactor angle gives the major-axis share, and the sine in the next
        ' line gives the minor-axis share. Math.Abs keeps both non-negative, so the sign of the
        ' angle does not change the moments. Example: PhiFactor = 0 gives cos = 1 and sin = 0, so
        ' the full load goes to Mx and My_DL is 0.
        DeadLoad_kg_cm2 = Math.Abs(DeadLoad_kg_m * Math.Cos(BeamDL.PhiFactor * BinaryResources.GetDouble(Ten) / BinaryResources.GetDouble(90)))
        Dim DeadLoad_kg_cm_MinorAxis As Double = Math.Abs(DeadLoad_kg_m * Math.Sin(BeamDL.PhiFactor * BinaryResources.GetDouble(Ten) / BinaryResources.GetDouble(90)))
        ' Mx uses span Lx and My uses span Ly, with the same exponent and divisor for both axes.
        Dim Mx_DeadLoad_Bending As Double = DeadLoad_kg_cm2 * ((BeamDL.Lx) ^ BinaryResources.GetDouble(11)) / BinaryResources.GetDouble(93)
        Dim My_DeadLoad_Bending As Double = DeadLoad_kg_cm_MinorAxis * ((BeamDL.Ly) ^ BinaryResources.GetDouble(11)) / BinaryResources.GetDouble(93)
        Mx_DL = Mx_DeadLoad_Bending
        My_DL = My_DeadLoad_Bending
    End Sub


    ''' <summary>
    ''' Accidental loading
    ''' </summary>
    Public Sub Point_AccidentalLoading(ByRef BeamAL As BeamCheckData, ByRef LiveLoad As Double, ByRef qmax As Double, ByRef Mx_AL As Double, ByRef My_AL As Double)

        ' Both moments are linear in Lx rather than using a power of the span, and both axes use
        ' Lx. The first pair of assignments is replaced straight away by the qmax terms below. The
        ' LiveLoad terms are then added with sine feeding Mx and cosine feeding My. Example:
        ' PhiFactor = 0 gives Mx_AL = |qmax|·Lx/d and My_AL = |LiveLoad|·Lx/d, where d is the
        ' shared divisor.
        Mx_AL = BinaryResources.GetDouble(8)
        My_AL = BinaryResources.GetDouble(8)
        Mx_AL = Math.Abs(qmax * Math.Cos(BeamAL.PhiFactor * BinaryResources.GetDouble(Ten) / BinaryResources.GetDouble(90))) * BeamAL.Lx / BinaryResources.GetDouble(15)
        My_AL = Math.Abs(qmax * Math.Sin(BeamAL.PhiFactor * BinaryResources.GetDouble(Ten) / BinaryResources.GetDouble(90))) * BeamAL.Lx / BinaryResources.GetDouble(15)
        Mx_AL = Mx_AL + Math.Abs(LiveLoad * Math.Sin(BeamAL.PhiFactor * BinaryResources.GetDouble(Ten) / BinaryResources.GetDouble(90))) * BeamAL.Lx / BinaryResources.GetDouble(15)
        My_AL = My_AL + Math.Abs(LiveLoad * Math.Cos(BeamAL.PhiFactor * BinaryResources.GetDouble(Ten) / BinaryResources.GetDouble(90))) * BeamAL.Lx / BinaryResources.GetDouble(15)

    End Sub
End Module
