' Fills a two-dimensional string table with the material quantities of one wall, taking its
' numbers from the CostResult factors. The first index of TABLEOUT selects a column and the second
' selects a row. The table starts with a header row and a row of unit labels, then adds member
' rows whose set depends on the wall's type, and ends with a weighted-average row. Unit labels
' follow the project's unit system, and numeric cells are rounded and stored as text. The array is
' allocated at a fixed size at the start and trimmed to the rows actually written at the end.
Partial Module CostReports

    Public Sub Cost_PrepareWallCostTable(ByRef TABLEOUT(,) As String, ByRef LASTROWUSED As Integer, ByRef wc As CostResult, ByRef WallNumbers As CostInputs, ByRef disel As WallDesign.Wall, ByRef Prj As ProjectInfoHelper.ProjectInfo2)
        ' Any previous contents of TABLEOUT are discarded here, because ReDim without Preserve
        ' allocates a new empty array. The first dimension holds the fixed set of columns and the
        ' second is the row capacity, which is cut down again once all rows are written.
        ReDim TABLEOUT(BinaryResources.GetInt(17) - 1, BinaryResources.GetInt(22) - 1)
        Dim UstUniteString As String, BETONBIRIMFIYATI As String, DemirBirimFiyati As String, KalipBirimFiyati As String
        ' Only an exact match with GetInt(0) selects the kN.m, m3 and kg labels, and every other
        ' value falls through to the ft3 and pound labels. The formwork label stays (TL/m2) in
        ' both branches, so it does not change with the unit system.
        If (Prj.UnitSystem = BinaryResources.GetInt(0)) Then
            UstUniteString = "(kN.m)"
            BETONBIRIMFIYATI = "(TL/m3)"
            DemirBirimFiyati = "(TL/kg)"
            KalipBirimFiyati = "(TL/m2)"
        Else
            UstUniteString = "(k.ft)"
            BETONBIRIMFIYATI = "(TL/ft3)"
            DemirBirimFiyati = "(TL/pound)"
            KalipBirimFiyati = "(TL/m2)"
        End If
        ' These six assignments fill the header row at second index GetInt(1). Each first index
        ' names one column: the member name, the unit label, the per-beam amount, the amount per
        ' interval, the total amount and the total material.
        TABLEOUT(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = "="
        TABLEOUT(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = "Wall"
        TABLEOUT(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = "Number of Intervals"
        TABLEOUT(BinaryResources.GetInt(2), BinaryResources.GetInt(1)) = "Elevation Interval"
        TABLEOUT(BinaryResources.GetInt(15), BinaryResources.GetInt(1)) = "Total Amount"
        TABLEOUT(BinaryResources.GetInt(16), BinaryResources.GetInt(1)) = "Total Material"
        ' iic is the row cursor for the rest of the method. Each member row is written only after
        ' iic has been advanced, so iic always points at the last row filled, and the final trim
        ' depends on this.
        Dim iic As Integer = BinaryResources.GetInt(0)
        TABLEOUT(BinaryResources.GetInt(1), iic) = "MEMBER"
        TABLEOUT(BinaryResources.GetInt(0), iic) = "-"
        TABLEOUT(BinaryResources.GetInt(3), iic) = " m3/Beam"
        ' The three amount columns all carry the same caption built from WallNumbers.CUR.DES, so
        ' whatever that string holds appears three times in this row.
        TABLEOUT(BinaryResources.GetInt(2), iic) = "Amount(" & WallNumbers.CUR.DES & " m3/interval)"
        TABLEOUT(BinaryResources.GetInt(15), iic) = "Amount(" & WallNumbers.CUR.DES & " m3/interval)"
        TABLEOUT(BinaryResources.GetInt(16), iic) = "Amount(" & WallNumbers.CUR.DES & " m3/interval)"

        ' Only wall types 0 to 5 add member rows. For any other value no member rows are written,
        ' and the table holds just the header row, the unit row and the weighted-average row.
        Select Case disel.WallType
            Case 0
                iic = iic + BinaryResources.GetInt(0)
                TABLEOUT(BinaryResources.GetInt(1), iic) = "Left End Beam "
                ' If reading disel.Beam.DES throws, the exception is swallowed and the cell keeps
                ' only its prefix text, so building the table carries on.
                Try
                    TABLEOUT(BinaryResources.GetInt(1), iic) = TABLEOUT(BinaryResources.GetInt(1), iic) & disel.Beam.DES
                Catch ex As Exception
                End Try
                ' This appends the Factor19 volume rounded to GetInt(3) decimals, followed by the
                ' rebar price label, to the member name. It is in its own Try so that a failure
                ' here leaves the name, and any beam description already added, unchanged.
                Try
                    TABLEOUT(BinaryResources.GetInt(1), iic) = TABLEOUT(BinaryResources.GetInt(1), iic) & " --> " & Math.Round(wc.Factor19, BinaryResources.GetInt(3)) & " m3/Beam" & DemirBirimFiyati
                Catch ex As Exception
                End Try
                TABLEOUT(BinaryResources.GetInt(0), iic) = KalipBirimFiyati
                ' Math.Round returns a Double, and assigning it to a String cell converts it to
                ' text. The cell therefore keeps the number only in its rounded, formatted form.
                TABLEOUT(BinaryResources.GetInt(3), iic) = Math.Round(wc.Factor18, BinaryResources.GetInt(0))
                TABLEOUT(BinaryResources.GetInt(2), iic) = Math.Round(wc.Factor25, BinaryResources.GetInt(0))
                TABLEOUT(BinaryResources.GetInt(15), iic) = Math.Round(wc.Factor32, BinaryResources.GetInt(0))
                ' The two factors are added before rounding, so this cell can differ by one
                ' rounding step from the sum of the two rounded cells to its left.
                TABLEOUT(BinaryResources.GetInt(16), iic) = Math.Round(wc.Factor25 + wc.Factor32, BinaryResources.GetInt(0))
                'left boundary element
                iic = iic + BinaryResources.GetInt(0)
                TABLEOUT(BinaryResources.GetInt(1), iic) = "Left Boundary Element"
                TABLEOUT(BinaryResources.GetInt(0), iic) = UstUniteString
                TABLEOUT(BinaryResources.GetInt(3), iic) = Math.Round(wc.Factor12, BinaryResources.GetInt(0))
                TABLEOUT(BinaryResources.GetInt(2), iic) = Math.Round(wc.Factor28, BinaryResources.GetInt(0))
                TABLEOUT(BinaryResources.GetInt(15), iic) = Math.Round(wc.Factor37, BinaryResources.GetInt(0))
                TABLEOUT(BinaryResources.GetInt(16), iic) = Math.Round(wc.Factor28 + wc.Factor37, BinaryResources.GetInt(0))
                ' The third member row for wall type 0 is added only when the C_WALL SP_Type
                ' matches GetInt(0). Otherwise the wall has two member rows and the
                ' weighted-average row follows directly.
                If (WallNumbers.C_WALL.SP_Type = BinaryResources.GetInt(0)) Then
                    iic = iic + BinaryResources.GetInt(0)
                    TABLEOUT(BinaryResources.GetInt(1), iic) = "Left End Beam"
                    TABLEOUT(BinaryResources.GetInt(0), iic) = BETONBIRIMFIYATI
                    TABLEOUT(BinaryResources.GetInt(3), iic) = Math.Round(wc.Factor18, BinaryResources.GetInt(0))
                    TABLEOUT(BinaryResources.GetInt(2), iic) = Math.Round(wc.Factor23, BinaryResources.GetInt(0))
                    TABLEOUT(BinaryResources.GetInt(15), iic) = "-"
                    ' The Total Amount cell in this row is "-", yet the total here also includes
                    ' Factor29, which is not shown in any other cell of the row.
                    TABLEOUT(BinaryResources.GetInt(16), iic) = Math.Round(wc.Factor23 + wc.Factor29, BinaryResources.GetInt(0))
                End If
            ' A central wall gets a single member row, built from Factor21, Factor27 and Factor36.
            Case 1
                iic = iic + BinaryResources.GetInt(0)
                TABLEOUT(BinaryResources.GetInt(1), iic) = "Central Wall"
                TABLEOUT(BinaryResources.GetInt(0), iic) = KalipBirimFiyati
                TABLEOUT(BinaryResources.GetInt(3), iic) = Math.Round(wc.Factor21, BinaryResources.GetInt(0))
                TABLEOUT(BinaryResources.GetInt(2), iic) = Math.Round(wc.Factor27, BinaryResources.GetInt(0))
                TABLEOUT(BinaryResources.GetInt(15), iic) = Math.Round(wc.Factor36, BinaryResources.GetInt(0))
                TABLEOUT(BinaryResources.GetInt(16), iic) = Math.Round(wc.Factor27 + wc.Factor36, BinaryResources.GetInt(0))
            ' Types 2 and 3 share one branch, so they produce identical rows.
            Case 2, 3

                iic = iic + BinaryResources.GetInt(0)
                TABLEOUT(BinaryResources.GetInt(1), iic) = "L-Left End Beam "
                Try
                    TABLEOUT(BinaryResources.GetInt(1), iic) = TABLEOUT(BinaryResources.GetInt(1), iic) & disel.Beam.DES
                Catch ex As Exception
                End Try
                Try
                    TABLEOUT(BinaryResources.GetInt(1), iic) = TABLEOUT(BinaryResources.GetInt(1), iic) & " --> " & Math.Round(wc.Factor19, BinaryResources.GetInt(3)) & " m3/Beam" & DemirBirimFiyati
                Catch ex As Exception
                End Try
                TABLEOUT(BinaryResources.GetInt(0), iic) = KalipBirimFiyati
                ' In this branch the per-beam column uses Factor19, the same value that is
                ' appended to the member name.
                TABLEOUT(BinaryResources.GetInt(3), iic) = Math.Round(wc.Factor19, BinaryResources.GetInt(0))
                TABLEOUT(BinaryResources.GetInt(2), iic) = Math.Round(wc.Factor25, BinaryResources.GetInt(0))
                TABLEOUT(BinaryResources.GetInt(15), iic) = Math.Round(wc.Factor32, BinaryResources.GetInt(0))
                TABLEOUT(BinaryResources.GetInt(16), iic) = Math.Round(wc.Factor25 + wc.Factor32, BinaryResources.GetInt(0))
                iic = iic + BinaryResources.GetInt(0)
                TABLEOUT(BinaryResources.GetInt(1), iic) = "L-Wall Left Side"
                TABLEOUT(BinaryResources.GetInt(0), iic) = BETONBIRIMFIYATI
                TABLEOUT(BinaryResources.GetInt(3), iic) = Math.Round(wc.Factor11, BinaryResources.GetInt(0))
                TABLEOUT(BinaryResources.GetInt(2), iic) = Math.Round(wc.Factor23, BinaryResources.GetInt(0))
                TABLEOUT(BinaryResources.GetInt(15), iic) = "-"
                ' As in the third row of type 0, the total material combines Factor23 with
                ' Factor29.
                TABLEOUT(BinaryResources.GetInt(16), iic) = Math.Round(wc.Factor23 + wc.Factor29, BinaryResources.GetInt(0))
            ' Type 4 writes four member rows. The web-wall rows have no per-interval amount, so
            ' their total material equals their total amount.
            Case 4

                iic = iic + BinaryResources.GetInt(0)
                TABLEOUT(BinaryResources.GetInt(1), iic) = "U-Way Left End Beam"
                TABLEOUT(BinaryResources.GetInt(0), iic) = KalipBirimFiyati
                TABLEOUT(BinaryResources.GetInt(3), iic) = Math.Round(wc.Factor16, BinaryResources.GetInt(0))
                TABLEOUT(BinaryResources.GetInt(2), iic) = Math.Round(wc.Factor26, BinaryResources.GetInt(0))
                TABLEOUT(BinaryResources.GetInt(15), iic) = Math.Round(wc.Factor33, BinaryResources.GetInt(0))
                TABLEOUT(BinaryResources.GetInt(16), iic) = Math.Round(wc.Factor26 + wc.Factor33, BinaryResources.GetInt(0))
                iic = iic + BinaryResources.GetInt(0)
                TABLEOUT(BinaryResources.GetInt(1), iic) = "Left Web Wall"
                TABLEOUT(BinaryResources.GetInt(0), iic) = BETONBIRIMFIYATI
                TABLEOUT(BinaryResources.GetInt(3), iic) = Math.Round(wc.Factor14, BinaryResources.GetInt(0))
                TABLEOUT(BinaryResources.GetInt(2), iic) = "-"
                ' This call to Math.Round has no digit argument, so it rounds to a whole number
                ' with the default midpoint rule: 2.5 becomes 2 and 3.5 becomes 4.
                TABLEOUT(BinaryResources.GetInt(15), iic) = Math.Round(wc.Factor35)
                TABLEOUT(BinaryResources.GetInt(16), iic) = Math.Round(wc.Factor35)
                iic = iic + BinaryResources.GetInt(0)
                TABLEOUT(BinaryResources.GetInt(1), iic) = " Right Web Wall"
                TABLEOUT(BinaryResources.GetInt(0), iic) = BETONBIRIMFIYATI
                TABLEOUT(BinaryResources.GetInt(3), iic) = Math.Round(wc.Factor15, BinaryResources.GetInt(0))
                TABLEOUT(BinaryResources.GetInt(2), iic) = "-"
                TABLEOUT(BinaryResources.GetInt(15), iic) = Math.Round(wc.Factor34)
                TABLEOUT(BinaryResources.GetInt(16), iic) = Math.Round(wc.Factor34)
                iic = iic + BinaryResources.GetInt(0)
                TABLEOUT(BinaryResources.GetInt(1), iic) = "Right Flange Wall"
                TABLEOUT(BinaryResources.GetInt(0), iic) = BETONBIRIMFIYATI
                TABLEOUT(BinaryResources.GetInt(3), iic) = Math.Round(wc.Factor13, BinaryResources.GetInt(0))
                TABLEOUT(BinaryResources.GetInt(2), iic) = Math.Round(wc.Factor24, BinaryResources.GetInt(0))
                TABLEOUT(BinaryResources.GetInt(15), iic) = Math.Round(wc.Factor30, BinaryResources.GetInt(0))
                TABLEOUT(BinaryResources.GetInt(16), iic) = Math.Round(wc.Factor24 + wc.Factor30, BinaryResources.GetInt(0))
            ' Type 5 repeats the three web and flange rows of type 4, but its end-beam row carries
            ' the beam description and Factor19, Factor25 and Factor32 in the same way as types 2
            ' and 3.
            Case 5

                iic = iic + BinaryResources.GetInt(0)
                TABLEOUT(BinaryResources.GetInt(1), iic) = "_-Way Left End Beam "
                Try
                    TABLEOUT(BinaryResources.GetInt(1), iic) = TABLEOUT(BinaryResources.GetInt(1), iic) & disel.Beam.DES
                Catch ex As Exception
                End Try
                Try
                    TABLEOUT(BinaryResources.GetInt(1), iic) = TABLEOUT(BinaryResources.GetInt(1), iic) & " --> " & Math.Round(wc.Factor19, BinaryResources.GetInt(3)) & " m3/Beam" & DemirBirimFiyati
                Catch ex As Exception
                End Try
                TABLEOUT(BinaryResources.GetInt(0), iic) = KalipBirimFiyati
                TABLEOUT(BinaryResources.GetInt(3), iic) = Math.Round(wc.Factor19, BinaryResources.GetInt(0))
                TABLEOUT(BinaryResources.GetInt(2), iic) = Math.Round(wc.Factor25, BinaryResources.GetInt(0))
                TABLEOUT(BinaryResources.GetInt(15), iic) = Math.Round(wc.Factor32, BinaryResources.GetInt(0))
                TABLEOUT(BinaryResources.GetInt(16), iic) = Math.Round(wc.Factor25 + wc.Factor32, BinaryResources.GetInt(0))
                iic = iic + BinaryResources.GetInt(0)
                TABLEOUT(BinaryResources.GetInt(1), iic) = "Left Web Wall"
                TABLEOUT(BinaryResources.GetInt(0), iic) = BETONBIRIMFIYATI
                TABLEOUT(BinaryResources.GetInt(3), iic) = Math.Round(wc.Factor14, BinaryResources.GetInt(0))
                TABLEOUT(BinaryResources.GetInt(2), iic) = "-"
                TABLEOUT(BinaryResources.GetInt(15), iic) = Math.Round(wc.Factor35)
                TABLEOUT(BinaryResources.GetInt(16), iic) = Math.Round(wc.Factor35)
                iic = iic + BinaryResources.GetInt(0)
                TABLEOUT(BinaryResources.GetInt(1), iic) = " Right Web Wall"
                TABLEOUT(BinaryResources.GetInt(0), iic) = BETONBIRIMFIYATI
                TABLEOUT(BinaryResources.GetInt(3), iic) = Math.Round(wc.Factor15, BinaryResources.GetInt(0))
                TABLEOUT(BinaryResources.GetInt(2), iic) = "-"
                TABLEOUT(BinaryResources.GetInt(15), iic) = Math.Round(wc.Factor34)
                TABLEOUT(BinaryResources.GetInt(16), iic) = Math.Round(wc.Factor34)
                iic = iic + BinaryResources.GetInt(0)
                TABLEOUT(BinaryResources.GetInt(1), iic) = "Right Flange Wall"
                TABLEOUT(BinaryResources.GetInt(0), iic) = BETONBIRIMFIYATI
                TABLEOUT(BinaryResources.GetInt(3), iic) = Math.Round(wc.Factor13, BinaryResources.GetInt(0))
                TABLEOUT(BinaryResources.GetInt(2), iic) = Math.Round(wc.Factor24, BinaryResources.GetInt(0))
                TABLEOUT(BinaryResources.GetInt(15), iic) = Math.Round(wc.Factor30, BinaryResources.GetInt(0))
                TABLEOUT(BinaryResources.GetInt(16), iic) = Math.Round(wc.Factor24 + wc.Factor30, BinaryResources.GetInt(0))
        End Select
        ' The weighted-average row always comes last, whatever the wall type, because it is
        ' written after the Select Case with the same cursor step.
        iic = iic + BinaryResources.GetInt(0)
        TABLEOUT(BinaryResources.GetInt(1), iic) = "Weighted Average"
        TABLEOUT(BinaryResources.GetInt(0), iic) = "-"
        TABLEOUT(BinaryResources.GetInt(3), iic) = "-"
        ' Factor8 is rounded to a whole number here, whereas the next two cells round to GetInt(0)
        ' decimals.
        TABLEOUT(BinaryResources.GetInt(2), iic) = Math.Round(wc.Factor8)
        TABLEOUT(BinaryResources.GetInt(15), iic) = Math.Round(wc.Factor9, BinaryResources.GetInt(0))
        TABLEOUT(BinaryResources.GetInt(16), iic) = Math.Round(wc.Factor7, BinaryResources.GetInt(0))
        ' ReDim Preserve can change only the last dimension of an array, which is why rows run
        ' along the second index. Every column is kept, and the row bound is cut to iic plus
        ' GetInt(0) minus one, keeping rows up to the last one written and dropping the unused
        ' capacity.
        ReDim Preserve TABLEOUT(BinaryResources.GetInt(17) - 1, iic + BinaryResources.GetInt(0) - 1)
    End Sub
End Module
