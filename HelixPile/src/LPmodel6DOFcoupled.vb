''' <summary>
''' Stores fifteen public tables of eight Double coefficients each and moves them to and from text.
''' save and TclRecord write with PrintLine to file number 1, so the caller must have that file
''' number open before calling them; load reads from the reader object it is given. save and load
''' share one fixed line order, K, M, C, m1 to m3, c1 to c3, cs1 to cs3, k1 to k3. load ignores each
''' line's tag, so only this order links a line to its array. TclRecord writes a labelled listing
''' grouped by slot index rather than by table.
''' </summary>
Public Class LPmodel6DOFcoupled
    ''' <summary>
    ''' Upper bound 7 gives eight slots, 0 to 7, in this and every table below. All fifteen are
    ''' public and unchecked, so any caller can overwrite single slots between a load and a save.
    ''' </summary>
    Public Stiffness(7) As Double 'матрица жёсткости
    Public Mass(7) As Double 'матрица масс
    Public Damping(7) As Double 'матрица демпфирования
    ''' <summary>
    ''' Written and read under the tags m1, m2 and m3, as the fourth to sixth lines of the record.
    ''' </summary>
    Public Mass1(7) As Double 'главные массы демпфирования первый порядок
    Public Mass2(7) As Double 'главные массы демпфирования второй порядок
    Public Mass3(7) As Double 'главные массы демпфирования третий порядок
    ''' <summary>
    ''' Tags c1, c2 and c3; lines seven to nine of the record.
    ''' </summary>
    Public Damping1(7) As Double 'главные линейные коэффициенты демпфирования первый порядок
    Public Damping2(7) As Double 'главные линейные коэффициенты демпфирования второй порядок
    Public Damping3(7) As Double 'главные линейные коэффициенты демпфирования третий порядок
    ''' <summary>
    ''' Tags cs1, cs2 and cs3; lines ten to twelve of the record.
    ''' </summary>
    Public CrossStiffness1(7) As Double 'жесткости первый порядок
    Public CrossStiffness2(7) As Double 'жесткости второй порядок
    Public CrossStiffness3(7) As Double 'жесткости третий порядок
    ''' <summary>
    ''' Tags k1, k2 and k3; these are the last three lines, so load must read all fifteen lines in
    ''' order to reach them.
    ''' </summary>
    Public Stiffness1(7) As Double 'линейный коэф жесткости первый порядок
    Public Stiffness2(7) As Double 'линейный коэф жесткости второй  порядок
    Public Stiffness3(7) As Double 'линейный коэф жесткости третий порядок
    ''' <summary>
    ''' Writes one tab-separated line per table to file number 1, fifteen lines in all, each a tag
    ''' followed by slots 0 to 5; slots 6 and 7 are not written. PrintLine fails if file number 1 is
    ''' not open. Doubles become text through string concatenation, which follows the current
    ''' culture, so the decimal separator depends on the machine's settings.
    ''' </summary>
    Sub save()
        ' For Stiffness = {1.5, 2, 3, 4, 5, 6, ...} this writes "K", tab, "1.5", tab, "2" and so
        ' on up to "6", or "1,5" under a comma-decimal culture.
        PrintLine(1, "K" & vbTab & Stiffness(0) & vbTab & Stiffness(1) & vbTab & Stiffness(2) & vbTab & Stiffness(3) & vbTab & Stiffness(4) & vbTab & Stiffness(5))

        ' Lines keep the order load expects; moving or dropping one shifts every later table by
        ' one line when reading.
        PrintLine(1, "M" & vbTab & Mass(0) & vbTab & Mass(1) & vbTab & Mass(2) & vbTab & Mass(3) & vbTab & Mass(4) & vbTab & Mass(5))

        PrintLine(1, "C" & vbTab & Damping(0) & vbTab & Damping(1) & vbTab & Damping(2) & vbTab & Damping(3) & vbTab & Damping(4) & vbTab & Damping(5))

        ' The three Mass tables follow the three main matrices K, M and C.
        PrintLine(1, "m1" & vbTab & Mass1(0) & vbTab & Mass1(1) & vbTab & Mass1(2) & vbTab & Mass1(3) & vbTab & Mass1(4) & vbTab & Mass1(5))
        PrintLine(1, "m2" & vbTab & Mass2(0) & vbTab & Mass2(1) & vbTab & Mass2(2) & vbTab & Mass2(3) & vbTab & Mass2(4) & vbTab & Mass2(5))
        PrintLine(1, "m3" & vbTab & Mass3(0) & vbTab & Mass3(1) & vbTab & Mass3(2) & vbTab & Mass3(3) & vbTab & Mass3(4) & vbTab & Mass3(5))
        PrintLine(1, "c1" & vbTab & Damping1(0) & vbTab & Damping1(1) & vbTab & Damping1(2) & vbTab & Damping1(3) & vbTab & Damping1(4) & vbTab & Damping1(5))
        PrintLine(1, "c2" & vbTab & Damping2(0) & vbTab & Damping2(1) & vbTab & Damping2(2) & vbTab & Damping2(3) & vbTab & Damping2(4) & vbTab & Damping2(5))
        PrintLine(1, "c3" & vbTab & Damping3(0) & vbTab & Damping3(1) & vbTab & Damping3(2) & vbTab & Damping3(3) & vbTab & Damping3(4) & vbTab & Damping3(5))
        ' The cs tables come after the c tables and before the k tables, matching the order of the
        ' load blocks.
        PrintLine(1, "cs1" & vbTab & CrossStiffness1(0) & vbTab & CrossStiffness1(1) & vbTab & CrossStiffness1(2) & vbTab & CrossStiffness1(3) & vbTab & CrossStiffness1(4) & vbTab & CrossStiffness1(5))
        PrintLine(1, "cs2" & vbTab & CrossStiffness2(0) & vbTab & CrossStiffness2(1) & vbTab & CrossStiffness2(2) & vbTab & CrossStiffness2(3) & vbTab & CrossStiffness2(4) & vbTab & CrossStiffness2(5))
        PrintLine(1, "cs3" & vbTab & CrossStiffness3(0) & vbTab & CrossStiffness3(1) & vbTab & CrossStiffness3(2) & vbTab & CrossStiffness3(3) & vbTab & CrossStiffness3(4) & vbTab & CrossStiffness3(5))

        ' k1 to k3 close the record; nothing is written after k3, so the caller's next output to
        ' file 1 starts right after this block.
        PrintLine(1, "k1" & vbTab & Stiffness1(0) & vbTab & Stiffness1(1) & vbTab & Stiffness1(2) & vbTab & Stiffness1(3) & vbTab & Stiffness1(4) & vbTab & Stiffness1(5))
        PrintLine(1, "k2" & vbTab & Stiffness2(0) & vbTab & Stiffness2(1) & vbTab & Stiffness2(2) & vbTab & Stiffness2(3) & vbTab & Stiffness2(4) & vbTab & Stiffness2(5))
        PrintLine(1, "k3" & vbTab & Stiffness3(0) & vbTab & Stiffness3(1) & vbTab & Stiffness3(2) & vbTab & Stiffness3(3) & vbTab & Stiffness3(4) & vbTab & Stiffness3(5))
    End Sub
    ''' <summary>
    ''' Reads fifteen lines from sr, one per table, in the order save writes them. sr is typed
    ''' Object, so ReadLine is bound at run time: any object with a parameterless ReadLine returning
    ''' a string works, such as a StreamReader, and anything else fails only when called. If the
    ''' reader is at its end, ReadLine gives Nothing and Split throws, while the tables already read
    ''' stay overwritten.
    ''' </summary>
    Sub load(sr As Object)
        ' Splitting on both tab and space with RemoveEmptyEntries makes runs of separators count
        ' as one. For example, "K  1" + tab + "2" yields {"K", "1", "2"}, so the tag is token 0
        ' and values start at token 1.
        Dim sps As String() = sr.ReadLine().Split(New String() {vbTab, " "}, StringSplitOptions.RemoveEmptyEntries)
        Dim i As Integer
        ' Token i goes to slot i - 1, which skips the tag at token 0. A line needs the tag plus at
        ' least eight values; otherwise sps(i) throws IndexOutOfRangeException once i passes the
        ' last token.
        For i = 1 To 8
            ' The string token becomes a Double through Visual Basic's implicit conversion, which
            ' uses the current culture; a token such as "abc" throws InvalidCastException.
            ' Example: the line "K 1 2 3 4 5 6 7 8" gives Stiffness(0) = 1 through Stiffness(7) =
            ' 8.
            Stiffness(i - 1) = sps(i)
        Next


        ' The tag is not checked, so this line is taken as the mass table whatever it starts with;
        ' only its position decides.
        sps = sr.ReadLine().Split(New String() {vbTab, " "}, StringSplitOptions.RemoveEmptyEntries)
        For i = 1 To 8
            Mass(i - 1) = sps(i)

        Next

        sps = sr.ReadLine().Split(New String() {vbTab, " "}, StringSplitOptions.RemoveEmptyEntries)
        For i = 1 To 8
            Damping(i - 1) = sps(i)

        Next

        ' Lines four to six fill Mass1, Mass2 and Mass3 in turn.
        sps = sr.ReadLine().Split(New String() {vbTab, " "}, StringSplitOptions.RemoveEmptyEntries)
        For i = 1 To 8
            Mass1(i - 1) = sps(i)

        Next


        sps = sr.ReadLine().Split(New String() {vbTab, " "}, StringSplitOptions.RemoveEmptyEntries)
        For i = 1 To 8
            Mass2(i - 1) = sps(i)

        Next

        sps = sr.ReadLine().Split(New String() {vbTab, " "}, StringSplitOptions.RemoveEmptyEntries)
        For i = 1 To 8
            Mass3(i - 1) = sps(i)

        Next


        sps = sr.ReadLine().Split(New String() {vbTab, " "}, StringSplitOptions.RemoveEmptyEntries)
        For i = 1 To 8
            Damping1(i - 1) = sps(i)

        Next


        sps = sr.ReadLine().Split(New String() {vbTab, " "}, StringSplitOptions.RemoveEmptyEntries)
        For i = 1 To 8
            Damping2(i - 1) = sps(i)

        Next

        sps = sr.ReadLine().Split(New String() {vbTab, " "}, StringSplitOptions.RemoveEmptyEntries)
        For i = 1 To 8
            Damping3(i - 1) = sps(i)

        Next

        ' Lines ten to twelve fill the cs tables.
        sps = sr.ReadLine().Split(New String() {vbTab, " "}, StringSplitOptions.RemoveEmptyEntries)
        For i = 1 To 8
            CrossStiffness1(i - 1) = sps(i)

        Next

        sps = sr.ReadLine().Split(New String() {vbTab, " "}, StringSplitOptions.RemoveEmptyEntries)
        For i = 1 To 8
            CrossStiffness2(i - 1) = sps(i)

        Next

        sps = sr.ReadLine().Split(New String() {vbTab, " "}, StringSplitOptions.RemoveEmptyEntries)
        For i = 1 To 8
            CrossStiffness3(i - 1) = sps(i)

        Next

        sps = sr.ReadLine().Split(New String() {vbTab, " "}, StringSplitOptions.RemoveEmptyEntries)
        For i = 1 To 8
            Stiffness1(i - 1) = sps(i)

        Next

        sps = sr.ReadLine().Split(New String() {vbTab, " "}, StringSplitOptions.RemoveEmptyEntries)
        For i = 1 To 8
            Stiffness2(i - 1) = sps(i)

        Next

        ' This is the fifteenth and last line read; any text after it in sr stays unread for the
        ' caller.
        sps = sr.ReadLine().Split(New String() {vbTab, " "}, StringSplitOptions.RemoveEmptyEntries)
        For i = 1 To 8
            Stiffness3(i - 1) = sps(i)

        Next
    End Sub
    ''' <summary>
    ''' Writes a readable listing to file number 1. It starts with a heading, then for each slot q
    ''' from 0 to 7 writes fifteen lines, one per table, each a fixed label followed by that table's
    ''' value at q, then a blank line. The group is written out eight times by hand with q set
    ''' before each, so a label change must be made in all eight copies. Its layout is not the one
    ''' load reads.
    ''' </summary>
    Sub TclRecord()
        ' The heading line is written once, before all eight groups.
        PrintLine(1, "Матрицы FEM")
        Dim q As Integer
        ' q picks the slot shown in the next group; it is set again by hand to 1, 2 and so on up
        ' to 7 before each following group.
        q = 0
        ' The value is appended right after "=", with no space, and formatted by the current
        ' culture; for example, slot 0 holding 2.5 gives a line ending "=2.5".
        PrintLine(1, "Матрица жесткости K 20х20 =" & Stiffness(q))
        PrintLine(1, "Матрица масс M 20х20 =" & Mass(q))
        PrintLine(1, "Матрица демпфирования C 20х20 =" & Damping(q))
        PrintLine(1, "Массы демпфирования m1 20х20 =" & Mass1(q))
        PrintLine(1, "Массы демпфирования m2 20х20 =" & Mass2(q))
        PrintLine(1, "Массы демпфирования m3 20х20 =" & Mass3(q))
        PrintLine(1, "Коэф демпфирования по скорости c1 20х20 =" & Damping1(q))
        PrintLine(1, "Коэф демпфирования по скорости c2 20х20 =" & Damping2(q))
        PrintLine(1, "Коэф демпфирования по скорости c3 20х20 =" & Damping3(q))
        PrintLine(1, "Жесткости cs1 20х20 =" & CrossStiffness1(q))
        PrintLine(1, "Жесткости cs2 20х20 =" & CrossStiffness2(q))
        PrintLine(1, "Жесткости cs3 20х20 =" & CrossStiffness3(q))
        PrintLine(1, "Коэф жесткости k1 20х20 =" & Stiffness1(q))
        PrintLine(1, "Коэф жесткости k2 20х20 =" & Stiffness2(q))
        PrintLine(1, "Коэф жесткости k3 20х20 =" & Stiffness3(q))
        ' The blank line separates the group for one slot from the next.
        PrintLine(1, "")
        ' Second group, for slot 1, with the same fifteen labels in the same order as the first.
        q = 1
        PrintLine(1, "Матрица жесткости K 20х20 =" & Stiffness(q))
        PrintLine(1, "Матрица масс M 20х20 =" & Mass(q))
        PrintLine(1, "Матрица демпфирования C 20х20 =" & Damping(q))
        PrintLine(1, "Массы демпфирования m1 20х20 =" & Mass1(q))
        PrintLine(1, "Массы демпфирования m2 20х20 =" & Mass2(q))
        PrintLine(1, "Массы демпфирования m3 20х20 =" & Mass3(q))
        PrintLine(1, "Коэф демпфирования по скорости c1 20х20 =" & Damping1(q))
        PrintLine(1, "Коэф демпфирования по скорости c2 20х20 =" & Damping2(q))
        PrintLine(1, "Коэф демпфирования по скорости c3 20х20 =" & Damping3(q))
        PrintLine(1, "Жесткости cs1 20х20 =" & CrossStiffness1(q))
        PrintLine(1, "Жесткости cs2 20х20 =" & CrossStiffness2(q))
        PrintLine(1, "Жесткости cs3 20х20 =" & CrossStiffness3(q))
        PrintLine(1, "Коэф жесткости k1 20х20 =" & Stiffness1(q))
        PrintLine(1, "Коэф жесткости k2 20х20 =" & Stiffness2(q))
        PrintLine(1, "Коэф жесткости k3 20х20 =" & Stiffness3(q))
        PrintLine(1, "")
        q = 2
        PrintLine(1, "Матрица жесткости K 20х20 =" & Stiffness(q))
        PrintLine(1, "Матрица масс M 20х20 =" & Mass(q))
        PrintLine(1, "Матрица демпфирования C 20х20 =" & Damping(q))
        PrintLine(1, "Массы демпфирования m1 20х20 =" & Mass1(q))
        PrintLine(1, "Массы демпфирования m2 20х20 =" & Mass2(q))
        PrintLine(1, "Массы демпфирования m3 20х20 =" & Mass3(q))
        PrintLine(1, "Коэф демпфирования по скорости c1 20х20 =" & Damping1(q))
        PrintLine(1, "Коэф демпфирования по скорости c2 20х20 =" & Damping2(q))
        PrintLine(1, "Коэф демпфирования по скорости c3 20х20 =" & Damping3(q))
        PrintLine(1, "Жесткости cs1 20х20 =" & CrossStiffness1(q))
        PrintLine(1, "Жесткости cs2 20х20 =" & CrossStiffness2(q))
        PrintLine(1, "Жесткости cs3 20х20 =" & CrossStiffness3(q))
        PrintLine(1, "Коэф жесткости k1 20х20 =" & Stiffness1(q))
        PrintLine(1, "Коэф жесткости k2 20х20 =" & Stiffness2(q))
        PrintLine(1, "Коэф жесткости k3 20х20 =" & Stiffness3(q))
        PrintLine(1, "")
        q = 3
        PrintLine(1, "Матрица жесткости K 20х20 =" & Stiffness(q))
        PrintLine(1, "Матрица масс M 20х20 =" & Mass(q))
        PrintLine(1, "Матрица демпфирования C 20х20 =" & Damping(q))
        PrintLine(1, "Массы демпфирования m1 20х20 =" & Mass1(q))
        PrintLine(1, "Массы демпфирования m2 20х20 =" & Mass2(q))
        PrintLine(1, "Массы демпфирования m3 20х20 =" & Mass3(q))
        PrintLine(1, "Коэф демпфирования по скорости c1 20х20 =" & Damping1(q))
        PrintLine(1, "Коэф демпфирования по скорости c2 20х20 =" & Damping2(q))
        PrintLine(1, "Коэф демпфирования по скорости c3 20х20 =" & Damping3(q))
        PrintLine(1, "Жесткости cs1 20х20 =" & CrossStiffness1(q))
        PrintLine(1, "Жесткости cs2 20х20 =" & CrossStiffness2(q))
        PrintLine(1, "Жесткости cs3 20х20 =" & CrossStiffness3(q))
        PrintLine(1, "Коэф жесткости k1 20х20 =" & Stiffness1(q))
        PrintLine(1, "Коэф жесткости k2 20х20 =" & Stiffness2(q))
        PrintLine(1, "Коэф жесткости k3 20х20 =" & Stiffness3(q))
        PrintLine(1, "")
        q = 4
        PrintLine(1, "Матрица жесткости K 20х20 =" & Stiffness(q))
        PrintLine(1, "Матрица масс M 20х20 =" & Mass(q))
        PrintLine(1, "Матрица демпфирования C 20х20 =" & Damping(q))
        PrintLine(1, "Массы демпфирования m1 20х20 =" & Mass1(q))
        PrintLine(1, "Массы демпфирования m2 20х20 =" & Mass2(q))
        PrintLine(1, "Массы демпфирования m3 20х20 =" & Mass3(q))
        PrintLine(1, "Коэф демпфирования по скорости c1 20х20 =" & Damping1(q))
        PrintLine(1, "Коэф демпфирования по скорости c2 20х20 =" & Damping2(q))
        PrintLine(1, "Коэф демпфирования по скорости c3 20х20 =" & Damping3(q))
        PrintLine(1, "Жесткости cs1 20х20 =" & CrossStiffness1(q))
        PrintLine(1, "Жесткости cs2 20х20 =" & CrossStiffness2(q))
        PrintLine(1, "Жесткости cs3 20х20 =" & CrossStiffness3(q))
        PrintLine(1, "Коэф жесткости k1 20х20 =" & Stiffness1(q))
        PrintLine(1, "Коэф жесткости k2 20х20 =" & Stiffness2(q))
        PrintLine(1, "Коэф жесткости k3 20х20 =" & Stiffness3(q))
        PrintLine(1, "")
        q = 5
        PrintLine(1, "Матрица жесткости K 20х20 =" & Stiffness(q))
        PrintLine(1, "Матрица масс M 20х20 =" & Mass(q))
        PrintLine(1, "Матрица демпфирования C 20х20 =" & Damping(q))
        PrintLine(1, "Массы демпфирования m1 20х20 =" & Mass1(q))
        PrintLine(1, "Массы демпфирования m2 20х20 =" & Mass2(q))
        PrintLine(1, "Массы демпфирования m3 20х20 =" & Mass3(q))
        PrintLine(1, "Коэф демпфирования по скорости c1 20х20 =" & Damping1(q))
        PrintLine(1, "Коэф демпфирования по скорости c2 20х20 =" & Damping2(q))
        PrintLine(1, "Коэф демпфирования по скорости c3 20х20 =" & Damping3(q))
        PrintLine(1, "Жесткости cs1 20х20 =" & CrossStiffness1(q))
        PrintLine(1, "Жесткости cs2 20х20 =" & CrossStiffness2(q))
        PrintLine(1, "Жесткости cs3 20х20 =" & CrossStiffness3(q))
        PrintLine(1, "Коэф жесткости k1 20х20 =" & Stiffness1(q))
        PrintLine(1, "Коэф жесткости k2 20х20 =" & Stiffness2(q))
        PrintLine(1, "Коэф жесткости k3 20х20 =" & Stiffness3(q))
        PrintLine(1, "")
        q = 6
        PrintLine(1, "Матрица жесткости K 20х20 =" & Stiffness(q))
        PrintLine(1, "Матрица масс M 20х20 =" & Mass(q))
        PrintLine(1, "Матрица демпфирования C 20х20 =" & Damping(q))
        PrintLine(1, "Массы демпфирования m1 20х20 =" & Mass1(q))
        PrintLine(1, "Массы демпфирования m2 20х20 =" & Mass2(q))
        PrintLine(1, "Массы демпфирования m3 20х20 =" & Mass3(q))
        PrintLine(1, "Коэф демпфирования по скорости c1 20х20 =" & Damping1(q))
        PrintLine(1, "Коэф демпфирования по скорости c2 20х20 =" & Damping2(q))
        PrintLine(1, "Коэф демпфирования по скорости c3 20х20 =" & Damping3(q))
        PrintLine(1, "Жесткости cs1 20х20 =" & CrossStiffness1(q))
        PrintLine(1, "Жесткости cs2 20х20 =" & CrossStiffness2(q))
        PrintLine(1, "Жесткости cs3 20х20 =" & CrossStiffness3(q))
        PrintLine(1, "Коэф жесткости k1 20х20 =" & Stiffness1(q))
        PrintLine(1, "Коэф жесткости k2 20х20 =" & Stiffness2(q))
        PrintLine(1, "Коэф жесткости k3 20х20 =" & Stiffness3(q))
        PrintLine(1, "")
        ' Last group, for slot 7, the highest index the arrays allow; a q of 8 would throw
        ' IndexOutOfRangeException.
        q = 7
        PrintLine(1, "Матрица жесткости K 20х20 =" & Stiffness(q))
        PrintLine(1, "Матрица масс M 20х20 =" & Mass(q))
        PrintLine(1, "Матрица демпфирования C 20х20 =" & Damping(q))
        PrintLine(1, "Массы демпфирования m1 20х20 =" & Mass1(q))
        PrintLine(1, "Массы демпфирования m2 20х20 =" & Mass2(q))
        PrintLine(1, "Массы демпфирования m3 20х20 =" & Mass3(q))
        PrintLine(1, "Коэф демпфирования по скорости c1 20х20 =" & Damping1(q))
        PrintLine(1, "Коэф демпфирования по скорости c2 20х20 =" & Damping2(q))
        PrintLine(1, "Коэф демпфирования по скорости c3 20х20 =" & Damping3(q))
        PrintLine(1, "Жесткости cs1 20х20 =" & CrossStiffness1(q))
        PrintLine(1, "Жесткости cs2 20х20 =" & CrossStiffness2(q))
        PrintLine(1, "Жесткости cs3 20х20 =" & CrossStiffness3(q))
        PrintLine(1, "Коэф жесткости k1 20х20 =" & Stiffness1(q))
        PrintLine(1, "Коэф жесткости k2 20х20 =" & Stiffness2(q))
        PrintLine(1, "Коэф жесткости k3 20х20 =" & Stiffness3(q))
        ' After the final group's blank line, two more blank lines follow, leaving three empty
        ' lines at the end of the listing before whatever the caller writes next.
        PrintLine(1, "")
        PrintLine(1, "")
        PrintLine(1, "")
    End Sub
End Class
