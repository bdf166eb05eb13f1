''' <summary>
''' Holds a beam load record with helpers that reset some of its fields, write it into a delimited
''' text string and read it back, and draw a table of loads on a printed page. BeamLoadToString
''' writes MomentX, MomentY, AxialForce, Torsion, ShearX and ShearY in that order, and
''' StringToBeamLoad reads them back in the same order, so the two must change together. Offset and
''' Spacing are not part of the text form and appear only in the printed table. When printing, the
''' unit system of a shared design section decides which unit labels the table header shows.
''' </summary>
Module BeamLoadFunctions
    ''' <summary>
    ''' Khai báo biến attack loads
    ''' </summary>
    Public Structure BeamLoad
        Dim AxialForce As Double 'lực dọc
        Dim MomentX As Double 'moment quanh x
        Dim MomentY As Double 'moment quanh y
        ''' <summary>
        ''' Offset and Spacing are printed (rounded) in the table but are not written or read by the
        ''' string helpers.
        ''' </summary>
        Dim Offset As Double
        Dim Spacing As Double
        ''' <summary>
        ''' ShearX and ShearY take part in the string form but are not drawn by PrintBeamLoadData.
        ''' </summary>
        Dim ShearX As Double
        Dim ShearY As Double
        Dim Torsion As Double 'moment xoắn thuần túy T

    End Structure
    ''' <summary>
    ''' Sets only the two moments, the axial force and the torsion, leaving offset, spacing and both
    ''' shears as they were. Load is ByRef because the structure is a value type, so changes would
    ''' otherwise be lost.
    ''' </summary>
    Public Sub ResetBeamLoads(ByRef Load As BeamLoad, clearMx As Double, clearMy As Double, clearP As Double, clearT As Double)
        Load.MomentX = clearMx
        Load.MomentY = clearMy
        Load.AxialForce = clearP
        Load.Torsion = clearT
    End Sub
    ''' <summary>
    ''' Appends to whatever stringLoad already holds rather than replacing it, so several loads can
    ''' be chained into one string. Fields are separated by one piece of delimiter text and the
    ''' record ends with a different terminator. Numbers use default string conversion.
    ''' </summary>
    Public Sub BeamLoadToString(ByRef stringLoad As String, ByRef load As BeamLoad)
        stringLoad = stringLoad & load.MomentX & TextDecoder.Decode("", 59584) & load.MomentY & TextDecoder.Decode("", 59584) & load.AxialForce & TextDecoder.Decode("", 59584) & load.Torsion & TextDecoder.Decode("", 59584) & load.ShearX & TextDecoder.Decode("", 59584) & load.ShearY
        stringLoad = stringLoad & TextDecoder.Decode("", 58951)
    End Sub
    ''' <summary>
    ''' Reads the six fields written by BeamLoadToString, starting at startIndext, and returns the
    ''' index just past the record so a caller can read the next one. The index moves forward by the
    ''' length of each parsed value's own ToString text plus a fixed step. That only lines up if the
    ''' stored text is exactly what ToString produces for that value, which is the form
    ''' BeamLoadToString writes.
    ''' </summary>
    Public Function StringToBeamLoad(ByRef stringLoad As String, startIndext As Integer, ByRef load As BeamLoad) As Integer
        ' Bound passed to every field read; it is derived from the full string length, not from
        ' the current index.
        Dim lengthChar As Integer = stringLoad.Length - BinaryResources.GetInt(0)
        Dim index As Integer = startIndext
        Dim s As String
        ' Each of the first five fields is read with the same delimiter text, and the parsed value
        ' is assigned straight into the structure.
        load.MomentX = UnitConversions.GetTextToChar(stringLoad, index, lengthChar, TextDecoder.Decode("", 61129), BinaryResources.GetInt(0))
        s = load.MomentX.ToString
        index = index + s.Length + BinaryResources.GetInt(0)
        load.MomentY = UnitConversions.GetTextToChar(stringLoad, index, lengthChar, TextDecoder.Decode("", 61129), BinaryResources.GetInt(0))
        s = load.MomentY.ToString
        index = index + s.Length + BinaryResources.GetInt(0)

        load.AxialForce = UnitConversions.GetTextToChar(stringLoad, index, lengthChar, TextDecoder.Decode("", 61129), BinaryResources.GetInt(0))
        s = load.AxialForce.ToString
        index = index + s.Length + BinaryResources.GetInt(0)

        load.Torsion = UnitConversions.GetTextToChar(stringLoad, index, lengthChar, TextDecoder.Decode("", 61129), BinaryResources.GetInt(0))
        s = load.Torsion.ToString
        index = index + s.Length + BinaryResources.GetInt(0)

        load.ShearX = UnitConversions.GetTextToChar(stringLoad, index, lengthChar, TextDecoder.Decode("", 61129), BinaryResources.GetInt(0))
        s = load.ShearX.ToString
        index = index + s.Length + BinaryResources.GetInt(0)

        ' The last field uses a different delimiter and a different index step, matching the
        ' terminator appended after ShearY.
        load.ShearY = UnitConversions.GetTextToChar(stringLoad, index, lengthChar, TextDecoder.Decode("", 62785), BinaryResources.GetInt(0))
        s = load.ShearY.ToString
        index = index + s.Length + BinaryResources.GetInt(3)
        Return index
    End Function

    ''' <summary>
    ''' Fills a string grid content(column, row) with a units row, a header row and one data row per
    ''' load, then draws the title, the header cells and the data cells column by column. It returns
    ''' the Y position below the last drawn row so the caller can keep printing under the table.
    ''' </summary>
    Public Function PrintBeamLoadData(ByRef myParamsLoad() As BeamLoad, ByVal startX As Integer, ByVal startY As Integer, ByRef e As Drawing.Printing.PrintPageEventArgs) As Integer
        ' Vẽ bảng chi tiết nội lực dầm
        Dim content(,) As String ' ma trận lưu trữ nội dung
        Dim fontSize As Integer = BinaryResources.GetInt(25)
        Dim textFont As New Drawing.Font(TextDecoder.Decode("", 59906), fontSize, CType(BinaryResources.GetInt(0), Drawing.FontStyle))
        Dim linePen As New Drawing.Pen(Drawing.Color.Black)
        Dim textBrush As New Drawing.SolidBrush(Drawing.Color.Black)

        Dim SolutionNo As Integer
        Dim title As String
        SolutionNo = myParamsLoad.GetUpperBound(BinaryResources.GetInt(1))
        ' content starts as Nothing, so ReDim Preserve here just allocates the grid: one column
        ' per table field and enough rows for the two label rows plus every load.
        ReDim Preserve content(BinaryResources.GetInt(17) - 1, SolutionNo + BinaryResources.GetInt(3))
        Dim columnWidths(BinaryResources.GetInt(17) - 1) As Integer ' Mảng lưu độ rộng các cột
        content(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61481)
        content(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59189)
        content(BinaryResources.GetInt(2), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62553)

        content(BinaryResources.GetInt(15), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57620)
        content(BinaryResources.GetInt(16), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59855)
        ' The units row depends on the project's unit system. For any other unit system the units
        ' row is left unset.
        Select Case CountryLookup.DesignSections(BinaryResources.GetInt(1)).ProjectInfo.UnitSystem
            Case BinaryResources.GetInt(0)
                content(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62215)
                content(BinaryResources.GetInt(3), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63606)
                content(BinaryResources.GetInt(2), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63606)
                content(BinaryResources.GetInt(15), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63606)
                content(BinaryResources.GetInt(16), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63606)
            Case BinaryResources.GetInt(3)
                content(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57524)
                content(BinaryResources.GetInt(3), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60337)
                content(BinaryResources.GetInt(2), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60337)
                content(BinaryResources.GetInt(15), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60337)
                content(BinaryResources.GetInt(16), BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60337)
        End Select

        ' Copies each load into its own row. Numeric values become strings by implicit conversion,
        ' and only Offset and Spacing are rounded first.
        For i As Integer = BinaryResources.GetInt(3) To SolutionNo + BinaryResources.GetInt(3) Step BinaryResources.GetInt(0)
            content(BinaryResources.GetInt(0), i) = myParamsLoad(i - BinaryResources.GetInt(3)).AxialForce
            content(BinaryResources.GetInt(3), i) = myParamsLoad(i - BinaryResources.GetInt(3)).MomentX
            content(BinaryResources.GetInt(2), i) = myParamsLoad(i - BinaryResources.GetInt(3)).MomentY

            content(BinaryResources.GetInt(15), i) = Math.Round(myParamsLoad(i - BinaryResources.GetInt(3)).Offset, BinaryResources.GetInt(3))
            content(BinaryResources.GetInt(16), i) = Math.Round(myParamsLoad(i - BinaryResources.GetInt(3)).Spacing, BinaryResources.GetInt(3))

        Next

        ' Khởi tạo mảng cho chiều rộng cột
        columnWidths(BinaryResources.GetInt(0)) = BinaryResources.GetInt(364)
        For j As Integer = BinaryResources.GetInt(3) To BinaryResources.GetInt(16)
            columnWidths(j) = BinaryResources.GetInt(364)
        Next
        columnWidths(BinaryResources.GetInt(3)) = BinaryResources.GetInt(364)

        ' Vẽ bảng

        'Vẽ tiêu đề 
        textFont = New Drawing.Font(TextDecoder.Decode("", 61974), BinaryResources.GetFloat(8), CType(BinaryResources.GetInt(15), Drawing.FontStyle))
        title = TextDecoder.Decode("", 57838)
        e.Graphics.DrawString(title, textFont, textBrush, startX, startY)
        startY += BinaryResources.GetInt(71)
        Dim drawX As Single = startX
        Dim drawY As Single
        Dim cellWidth As Single
        Dim cellHeight As Single
        Dim rowY As Single
        'tạo tên cột
        columnWidths(BinaryResources.GetInt(1)) = BinaryResources.GetInt(1)
        ' Running horizontal position. Each column's left edge is the sum of the widths added so
        ' far.
        Dim tempWith As Integer = startX
        For j As Integer = BinaryResources.GetInt(0) To BinaryResources.GetInt(16)
            cellWidth = columnWidths(j)
            cellHeight = BinaryResources.GetFloat(16)
            tempWith += columnWidths(j - BinaryResources.GetInt(0))
            drawX = tempWith
            drawY = startY
            e.Graphics.DrawRectangle(linePen, drawX, drawY, cellWidth, cellHeight)
            textFont = New Drawing.Font(TextDecoder.Decode("", 61974), BinaryResources.GetFloat(5), CType(BinaryResources.GetInt(3), Drawing.FontStyle))
            'đếm ký tự đê căn giữa
            Dim xtemp As Integer = drawX + cellWidth / BinaryResources.GetFloat(2) - content(j, BinaryResources.GetInt(1)).Length * BinaryResources.GetDouble(101)
            e.Graphics.DrawString(content(j, BinaryResources.GetInt(1)), textFont, textBrush, xtemp, startY + BinaryResources.GetInt(21))

            textFont = New Drawing.Font(TextDecoder.Decode("", 61974), BinaryResources.GetFloat(5), CType(BinaryResources.GetInt(1), Drawing.FontStyle))
            ' The units label uses the same centering and is drawn lower inside the same header
            ' cell.
            Dim ytemp As Integer = drawX + cellWidth / BinaryResources.GetFloat(2) - content(j, BinaryResources.GetInt(0)).Length * BinaryResources.GetDouble(101)
            e.Graphics.DrawString(content(j, BinaryResources.GetInt(0)), textFont, textBrush, ytemp, startY + BinaryResources.GetInt(71))

            rowY = drawY + cellHeight
            ' rowY restarts below the header for each column. Because every column has the same
            ' number of rows, the value left after the last column is the bottom of the whole
            ' table.
            For i As Integer = BinaryResources.GetInt(3) To SolutionNo + BinaryResources.GetInt(3) Step BinaryResources.GetInt(0)
                e.Graphics.DrawRectangle(linePen, drawX, rowY, cellWidth, BinaryResources.GetFloat(17))
                'đếm ký tự đê căn giữa
                Dim TempStringX As Integer = drawX + cellWidth / BinaryResources.GetFloat(2) - content(j, i).Length * BinaryResources.GetInt(2)
                e.Graphics.DrawString(content(j, i), textFont, textBrush, TempStringX, rowY + BinaryResources.GetFloat(3))

                rowY += BinaryResources.GetFloat(17)
            Next
        Next

        ' The Single bottom edge is converted to Integer for the caller's next startY.
        Return CInt(rowY)
    End Function
End Module
