' Builds report grids of cost figures. Cost_PrepareExcavationCostTable allocates a two-dimensional
' string array and fills it with label text and rounded factors read from a CostResult.
' Draw_WallCostTable gets a wall-cost grid from Cost_PrepareWallCostTable and passes it, with a
' title and a position, to GraphDrawing2.DrawTable. Every index and size comes from
' BinaryResources.GetInt, so the layout follows those stored values rather than literals. A grid
' must be fully prepared before it is drawn, since the draw routine hands the array straight on.
Partial Module CostReports
    ''' <summary>
    ''' Table is replaced rather than filled in place: the ReDim below allocates a new array that
    ''' reaches the caller through ByRef, so any earlier contents are lost. CrossX supplies the
    ''' currency description and ExcavaionPorp the unit system.
    ''' </summary>
    Public Sub Cost_PrepareExcavationCostTable(ByRef Table(,) As String, ByRef IterOrder As Integer, ByRef Bara As CostResult, ByRef CrossX As CostInputs, ByRef ExcavaionPorp As ProjectInfoHelper.ProjectInfo2)
        ' The bounds are upper indices, so the dimensions hold GetInt(18) and GetInt(20) slots.
        ' The second dimension must reach the last col used, which is GetInt(18) plus GetInt(0),
        ' or the final block raises IndexOutOfRangeException.
        ReDim Table(BinaryResources.GetInt(18) - 1, BinaryResources.GetInt(20) - 1)
        Dim strAggregateUnit As String
        ' Only a UnitSystem equal to GetInt(0) gets the first label. Every other value, including
        ' unexpected ones, falls to the Persian label.
        Select Case ExcavaionPorp.UnitSystem
            Case BinaryResources.GetInt(0)
                strAggregateUnit = "(m / (m2 * m3 )) = 1 "
            Case Else
                strAggregateUnit = "واحد قیاس/ (متر مربع در متر مکعب)"
        End Select
        Dim title = " هزینه خاکبرداری طبقه" & IterOrder
        ' The slot at second index GetInt(1) holds the label for each of seven first-index
        ' positions, and every block below fills those same seven positions.
        Table(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = "پیمانکاری اصلی"
        Table(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = "قیمت شرکت فراز سازه"
        Table(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = "قیمت بازار"
        Table(BinaryResources.GetInt(2), BinaryResources.GetInt(1)) = "پیشنهاد مشاور"
        Table(BinaryResources.GetInt(15), BinaryResources.GetInt(1)) = "هزینه حفر گمانه"
        Table(BinaryResources.GetInt(16), BinaryResources.GetInt(1)) = "هزینه دیواره های حائل"
        Table(BinaryResources.GetInt(17), BinaryResources.GetInt(1)) = "هزینه یک طبقه زیرزمین"
        Dim col As Integer
        ' Each block sets col, then writes a header, the unit label and values for the seven
        ' positions. This first block holds text headings, including the currency description,
        ' instead of numbers.
        col = BinaryResources.GetInt(0)
        Table(BinaryResources.GetInt(1), col) = "هزینه خاکبرداری"
        Table(BinaryResources.GetInt(0), col) = "0"
        Table(BinaryResources.GetInt(3), col) = "هزینه خاکبرداری"
        Table(BinaryResources.GetInt(2), col) = "قیمت واحد " & CrossX.CUR.DES & "(ت/م3 )"
        Table(BinaryResources.GetInt(15), col) = "قیمت واحد " & CrossX.CUR.DES & "(ت/م3 )"
        Table(BinaryResources.GetInt(16), col) = "قیمت واحد " & CrossX.CUR.DES & "(ت/م3 )"
        Table(BinaryResources.GetInt(17), col) = "قیمت واحد " & CrossX.CUR.DES & "(ت/م3 )"
        col = BinaryResources.GetInt(3)
        Table(BinaryResources.GetInt(1), col) = "هزینه خاکبرداری گمانه"
        Table(BinaryResources.GetInt(0), col) = strAggregateUnit
        ' Math.Round uses GetInt(0) digits and banker's rounding, so with zero digits 12.5 gives
        ' 12 and 13.5 gives 14. The Double result is then implicitly converted to String using the
        ' current culture.
        Table(BinaryResources.GetInt(3), col) = Math.Round(Bara.Factor93, BinaryResources.GetInt(0))
        Table(BinaryResources.GetInt(2), col) = "0"
        Table(BinaryResources.GetInt(15), col) = Math.Round(Bara.Factor85, BinaryResources.GetInt(0))
        ' Positions GetInt(15) and GetInt(16) repeat one factor here and in most blocks. Only the
        ' block at col GetInt(15) gives them separate factors and a nonzero value at position
        ' GetInt(2).
        Table(BinaryResources.GetInt(16), col) = Math.Round(Bara.Factor85, BinaryResources.GetInt(0))
        Table(BinaryResources.GetInt(17), col) = Math.Round(Bara.Factor76, BinaryResources.GetInt(0))
        col = BinaryResources.GetInt(2)
        Table(BinaryResources.GetInt(1), col) = "با استفاده از برشکاریی یک طرفه با پیش صفحه"
        Table(BinaryResources.GetInt(0), col) = strAggregateUnit
        Table(BinaryResources.GetInt(3), col) = Math.Round(Bara.Factor96, BinaryResources.GetInt(0))
        Table(BinaryResources.GetInt(2), col) = "0"
        Table(BinaryResources.GetInt(15), col) = Math.Round(Bara.Factor90, BinaryResources.GetInt(0))
        Table(BinaryResources.GetInt(16), col) = Math.Round(Bara.Factor90, BinaryResources.GetInt(0))
        Table(BinaryResources.GetInt(17), col) = Math.Round(Bara.Factor81, BinaryResources.GetInt(0))
        col = BinaryResources.GetInt(15)
        Table(BinaryResources.GetInt(1), col) = "با استفاده از برشکاری دو طرفه با اتصالی تسمه ای"
        Table(BinaryResources.GetInt(0), col) = strAggregateUnit
        Table(BinaryResources.GetInt(3), col) = Math.Round(Bara.Factor94, BinaryResources.GetInt(0))
        Table(BinaryResources.GetInt(2), col) = Math.Round(Bara.Factor87, BinaryResources.GetInt(0))
        Table(BinaryResources.GetInt(15), col) = Math.Round(Bara.Factor88, BinaryResources.GetInt(0))
        Table(BinaryResources.GetInt(16), col) = Math.Round(Bara.Factor86, BinaryResources.GetInt(0))
        Table(BinaryResources.GetInt(17), col) = Math.Round(Bara.Factor77, BinaryResources.GetInt(0))
        col = BinaryResources.GetInt(16)
        Table(BinaryResources.GetInt(1), col) = "با استفاده از برشکاری د/دوچاه معکوس"
        Table(BinaryResources.GetInt(0), col) = strAggregateUnit
        Table(BinaryResources.GetInt(3), col) = Math.Round(Bara.Factor95, BinaryResources.GetInt(0))
        Table(BinaryResources.GetInt(2), col) = "0"
        Table(BinaryResources.GetInt(15), col) = Math.Round(Bara.Factor89, BinaryResources.GetInt(0))
        Table(BinaryResources.GetInt(16), col) = Math.Round(Bara.Factor89, BinaryResources.GetInt(0))
        Table(BinaryResources.GetInt(17), col) = Math.Round(Bara.Factor80, BinaryResources.GetInt(0))
        col = BinaryResources.GetInt(17)
        ' This header and the next block's header come from TextDecoder.Decode rather than from a
        ' literal.
        Table(BinaryResources.GetInt(1), col) = TextDecoder.Decode("", 63040)
        Table(BinaryResources.GetInt(0), col) = strAggregateUnit
        Table(BinaryResources.GetInt(3), col) = Math.Round(Bara.Factor97, BinaryResources.GetInt(0))
        Table(BinaryResources.GetInt(2), col) = "0"
        Table(BinaryResources.GetInt(15), col) = Math.Round(Bara.Factor91, BinaryResources.GetInt(0))
        Table(BinaryResources.GetInt(16), col) = Math.Round(Bara.Factor91, BinaryResources.GetInt(0))
        Table(BinaryResources.GetInt(17), col) = Math.Round(Bara.Factor82, BinaryResources.GetInt(0))
        col = BinaryResources.GetInt(18)
        Table(BinaryResources.GetInt(1), col) = TextDecoder.Decode("", 63483)
        Table(BinaryResources.GetInt(0), col) = strAggregateUnit
        Table(BinaryResources.GetInt(3), col) = Math.Round(Bara.Factor98, BinaryResources.GetInt(0))
        Table(BinaryResources.GetInt(2), col) = "0"
        Table(BinaryResources.GetInt(15), col) = Math.Round(Bara.Factor92, BinaryResources.GetInt(0))
        Table(BinaryResources.GetInt(16), col) = Math.Round(Bara.Factor92, BinaryResources.GetInt(0))
        Table(BinaryResources.GetInt(17), col) = Math.Round(Bara.Factor83, BinaryResources.GetInt(0))
        ' col advances from its previous value instead of being set from a resource, so changing
        ' the previous block's col also moves this block.
        col = col + BinaryResources.GetInt(0)
        Table(BinaryResources.GetInt(1), col) = "صدای فعالیت خاکبرداری "
        Table(BinaryResources.GetInt(0), col) = "0"
        Table(BinaryResources.GetInt(3), col) = "0"
        Table(BinaryResources.GetInt(2), col) = "0"
        Table(BinaryResources.GetInt(15), col) = "0"
        ' In this final block only the last two positions carry factors; the other four hold "0".
        Table(BinaryResources.GetInt(16), col) = Math.Round(Bara.Factor84, BinaryResources.GetInt(0))
        Table(BinaryResources.GetInt(17), col) = Math.Round(Bara.Factor75, BinaryResources.GetInt(0))
    End Sub
    Public Sub Draw_WallCostTable(ByRef g As Object, ByRef IterOrder As Integer, ByRef Bara As CostResult, ByRef CrossX As CostInputs, ByRef E As WallDesign.Wall, ByVal startX As Integer, ByVal startY As Integer, ByRef ExcavaionPorp As ProjectInfoHelper.ProjectInfo2)
        ' tbl_0 starts as Nothing. What gets drawn is whatever array Cost_PrepareWallCostTable
        ' leaves in it through its ByRef parameter.
        Dim tbl_0 As String(,)
        Dim title = "هزینه اجرای دیوار محافظ طبقه " & IterOrder
        Cost_PrepareWallCostTable(tbl_0, IterOrder, Bara, CrossX, E, ExcavaionPorp)
        ' The caller's startX and startY and the locally built title are passed on, along with
        ' GetInt(0) and GetInt(21) unchanged.
        GraphDrawing2.DrawTable(g, startX, startY, tbl_0, BinaryResources.GetInt(0), title, BinaryResources.GetInt(21))

    End Sub

End Module
