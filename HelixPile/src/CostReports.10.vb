Imports System.Runtime.CompilerServices

Partial Module CostReports

    ''' <summary>
    ''' Regenerates the general cost records. The template at fileName is read whole, each of its
    ''' lines becoming a record ended by '*', and every record is split positionally into six
    ''' fields, description first. For each record, some fields are replaced from costs or
    ''' headerValue and the record is appended to output, which is extended rather than reset. The
    ''' template's record order must match the sequence of blocks below exactly. The MethodImpl
    ''' flags stop the JIT from inlining or optimising this method.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining Or MethodImplOptions.NoOptimization)>
    Sub Default_GeneralCost_To_String(ByRef costs As CostInputs, fileName As String, ByRef output As String, ByRef headerValue As Integer, ByRef separator As String, ByRef version As Double, ByRef project As ProjectModel)
        Dim textLine As String
        '*********************************************************************************************
        Dim MyFile As Integer
        Dim MyLine As String = fileName
        Dim tlv As String

        Try
            ' File number 1 is fixed. If the first open fails, that number is closed and the open
            ' retried once, which frees a handle still held under it. A second failure falls to
            ' the outer Catch.
            MyFile = 1
            Try
                FileOpen(MyFile, MyLine, OpenMode.Input)
            Catch ex As Exception
                FileClose(MyFile)
                FileOpen(MyFile, MyLine, OpenMode.Input)
            End Try

            Do Until EOF(MyFile)
                textLine = LineInput(MyFile)
                ' Each line is appended followed by '*', so line breaks become record terminators.
                ' tlv starts as Nothing, which String.Concat treats as empty.
                tlv = String.Concat(tlv, textLine, "*")
            Loop

            ' Decimal marks are unified with the current setting. When that setting is ". ", every
            ' ", " is replaced by it; otherwise every ". " is replaced. Only these two-character
            ' sequences with their trailing space are matched.
            Dim ds As String = UnitConversions.Return_CurrentDecimal()
            If ds = ". " Then
                tlv = tlv.Replace(", ", ds)
            Else
                tlv = tlv.Replace(". ", ds)
            End If
            Dim ll As Integer = tlv.Length
        Catch ex As Exception
        End Try

        '*********************************************************************************************
        Dim j, k As Integer
        ' Fields are Object so that each can hold either template text or a numeric cost before
        ' the line is joined with &.
        Dim des, mat, inst, stD, f1, f2 As Object
        Dim extraField As String
        Dim line As String

        ' Errors above are swallowed, so parsing runs on whatever tlv holds. If reading never
        ' began, tlv is Nothing and the first IndexOf throws NullReferenceException. Each field is
        ' read by finding the next separator from j, cutting Substring(j, k - j), and moving j
        ' past the field plus one character, so separator is assumed to be one character long.
        j = 0
        k = tlv.IndexOf(separator, j)
        ' Example with ';' and tlv beginning "A;B;C;D;E;F*": des is "A" (k = 1), j moves to 2 for
        ' mat, E is cut at 8, and F is cut from 10 up to the '*' at 11.
        des = tlv.Substring(j, k - j)
        j = j + des.Length + 1
        k = tlv.IndexOf(separator, j)
        mat = tlv.Substring(j, k - j)
        j = j + mat.Length + 1
        k = tlv.IndexOf(separator, j)
        inst = tlv.Substring(j, k - j)
        j = j + inst.Length + 1
        k = tlv.IndexOf(separator, j)
        stD = tlv.Substring(j, k - j)
        j = j + stD.Length + 1
        k = tlv.IndexOf(separator, j)
        f1 = tlv.Substring(j, k - j)
        j = j + f1.Length + 1
        ' The sixth field ends at '*' rather than at the separator. If no '*' follows, IndexOf
        ' gives -1, the length goes negative, and Substring throws ArgumentOutOfRangeException.
        ' The same holds for a missing separator in the earlier fields.
        k = tlv.IndexOf("*", j)
        f2 = tlv.Substring(j, k - j)
        ' Adding the field length plus 2 skips the '*' and one more character. In the example, F
        ' at 10 moves j to 13, past the '*' at 11 and the character at 12. The template must
        ' therefore place exactly one character between a record's '*' and the next description.
        j = j + f2.Length + 2
        ' Only description, material and the fourth field are replaced here, from costs.CUR and
        ' headerValue. inst, f1 and f2 keep the template's text.
        des = costs.CUR.DES
        mat = costs.CUR.CurveValue
        stD = headerValue
        ' Each emitted record keeps the six-field layout and the '*' terminator, so output follows
        ' the same positional scheme as the template.
        line = des & separator & mat & separator & inst & separator & stD & separator & f1 & separator & f2 & "*"
        output = String.Concat(output, line)

        '*****Soldier pile
        k = tlv.IndexOf(separator, j)
        des = tlv.Substring(j, k - j)
        j = j + des.Length + 1
        k = tlv.IndexOf(separator, j)
        mat = tlv.Substring(j, k - j)
        j = j + mat.Length + 1
        k = tlv.IndexOf(separator, j)
        inst = tlv.Substring(j, k - j)
        j = j + inst.Length + 1
        k = tlv.IndexOf(separator, j)
        stD = tlv.Substring(j, k - j)
        j = j + stD.Length + 1
        k = tlv.IndexOf(separator, j)
        f1 = tlv.Substring(j, k - j)
        j = j + f1.Length + 1
        k = tlv.IndexOf("*", j)
        f2 = tlv.Substring(j, k - j)
        j = j + f2.Length + 2
        ' First soldier-pile record: installation comes from SP_INST(0) and the fourth field from
        ' SP_ST_D. Material, f1 and f2 pass through from the template.
        inst = costs.C_WALL.SP_INST(0)
        stD = costs.C_WALL.SP_ST_D
        line = des & separator & mat & separator & inst & separator & stD & separator & f1 & separator & f2 & "*"
        output = String.Concat(output, line)

        k = tlv.IndexOf(separator, j)
        des = tlv.Substring(j, k - j)
        j = j + des.Length + 1
        k = tlv.IndexOf(separator, j)
        mat = tlv.Substring(j, k - j)
        j = j + mat.Length + 1
        k = tlv.IndexOf(separator, j)
        inst = tlv.Substring(j, k - j)
        j = j + inst.Length + 1
        k = tlv.IndexOf(separator, j)
        stD = tlv.Substring(j, k - j)
        j = j + stD.Length + 1
        k = tlv.IndexOf(separator, j)
        f1 = tlv.Substring(j, k - j)
        j = j + f1.Length + 1
        k = tlv.IndexOf("*", j)
        f2 = tlv.Substring(j, k - j)
        j = j + f2.Length + 2
        ' The second soldier-pile record differs only in taking SP_INST(1). Both records share
        ' SP_ST_D.
        inst = costs.C_WALL.SP_INST(1)
        stD = costs.C_WALL.SP_ST_D
        line = des & separator & mat & separator & inst & separator & stD & separator & f1 & separator & f2 & "*"
        output = String.Concat(output, line)

        '*****SHP
        k = tlv.IndexOf(separator, j)
        des = tlv.Substring(j, k - j)
        j = j + des.Length + 1
        k = tlv.IndexOf(separator, j)
        mat = tlv.Substring(j, k - j)
        j = j + mat.Length + 1
        k = tlv.IndexOf(separator, j)
        inst = tlv.Substring(j, k - j)
        j = j + inst.Length + 1
        k = tlv.IndexOf(separator, j)
        stD = tlv.Substring(j, k - j)
        j = j + stD.Length + 1
        k = tlv.IndexOf(separator, j)
        f1 = tlv.Substring(j, k - j)
        j = j + f1.Length + 1
        k = tlv.IndexOf("*", j)
        f2 = tlv.Substring(j, k - j)
        j = j + f2.Length + 2
        ' The first SHP record replaces material, installation and the fourth field, using element
        ' 0 of both price arrays.
        mat = costs.C_WALL.SHP_MAT(0)
        inst = costs.C_WALL.SHP_INST(0)
        stD = costs.C_WALL.SHP_ST_D
        line = des & separator & mat & separator & inst & separator & stD & separator & f1 & separator & f2 & "*"
        output = String.Concat(output, line)

        k = tlv.IndexOf(separator, j)
        des = tlv.Substring(j, k - j)
        j = j + des.Length + 1
        k = tlv.IndexOf(separator, j)
        mat = tlv.Substring(j, k - j)
        j = j + mat.Length + 1
        k = tlv.IndexOf(separator, j)
        inst = tlv.Substring(j, k - j)
        j = j + inst.Length + 1
        k = tlv.IndexOf(separator, j)
        stD = tlv.Substring(j, k - j)
        j = j + stD.Length + 1
        k = tlv.IndexOf(separator, j)
        f1 = tlv.Substring(j, k - j)
        j = j + f1.Length + 1
        k = tlv.IndexOf("*", j)
        f2 = tlv.Substring(j, k - j)
        j = j + f2.Length + 2
        ' The second SHP record takes element 1 of both arrays but keeps the fourth field read
        ' from its own template text, not SHP_ST_D.
        mat = costs.C_WALL.SHP_MAT(1)
        inst = costs.C_WALL.SHP_INST(1)
        line = des & separator & mat & separator & inst & separator & stD & separator & f1 & separator & f2 & "*"
        output = String.Concat(output, line)

        '*****SCP
        k = tlv.IndexOf(separator, j)
        des = tlv.Substring(j, k - j)
        j = j + des.Length + 1
        k = tlv.IndexOf(separator, j)
        mat = tlv.Substring(j, k - j)
        j = j + mat.Length + 1
        k = tlv.IndexOf(separator, j)
        inst = tlv.Substring(j, k - j)
        j = j + inst.Length + 1
        k = tlv.IndexOf(separator, j)
        stD = tlv.Substring(j, k - j)
        j = j + stD.Length + 1
        k = tlv.IndexOf(separator, j)
        f1 = tlv.Substring(j, k - j)
        j = j + f1.Length + 1
        k = tlv.IndexOf("*", j)
        f2 = tlv.Substring(j, k - j)
        j = j + f2.Length + 2
        ' The SCP pair mirrors the soldier-pile pair: element 0 with SCP_ST_D here, and element 1
        ' alone in the next record.
        inst = costs.C_WALL.SCP_INST(0)
        stD = costs.C_WALL.SCP_ST_D
        line = des & separator & mat & separator & inst & separator & stD & separator & f1 & separator & f2 & "*"
        output = String.Concat(output, line)

        k = tlv.IndexOf(separator, j)
        des = tlv.Substring(j, k - j)
        j = j + des.Length + 1
        k = tlv.IndexOf(separator, j)
        mat = tlv.Substring(j, k - j)
        j = j + mat.Length + 1
        k = tlv.IndexOf(separator, j)
        inst = tlv.Substring(j, k - j)
        j = j + inst.Length + 1
        k = tlv.IndexOf(separator, j)
        stD = tlv.Substring(j, k - j)
        j = j + stD.Length + 1
        k = tlv.IndexOf(separator, j)
        f1 = tlv.Substring(j, k - j)
        j = j + f1.Length + 1
        k = tlv.IndexOf("*", j)
        f2 = tlv.Substring(j, k - j)
        j = j + f2.Length + 2
        ' Only installation is replaced; stD stays as read from this record's template text.
        inst = costs.C_WALL.SCP_INST(1)
        line = des & separator & mat & separator & inst & separator & stD & separator & f1 & separator & f2 & "*"
        output = String.Concat(output, line)

        '*****SW trench soil
        k = tlv.IndexOf(separator, j)
        des = tlv.Substring(j, k - j)
        j = j + des.Length + 1
        k = tlv.IndexOf(separator, j)
        mat = tlv.Substring(j, k - j)
        j = j + mat.Length + 1
        k = tlv.IndexOf(separator, j)
        inst = tlv.Substring(j, k - j)
        j = j + inst.Length + 1
        k = tlv.IndexOf(separator, j)
        stD = tlv.Substring(j, k - j)
        j = j + stD.Length + 1
        k = tlv.IndexOf(separator, j)
        f1 = tlv.Substring(j, k - j)
        j = j + f1.Length + 1
        k = tlv.IndexOf("*", j)
        f2 = tlv.Substring(j, k - j)
        j = j + f2.Length + 2
        ' Trench soil sets installation and SW_ST_D. The trench rock record that follows sets
        ' installation only and keeps its template fourth field.
        inst = costs.C_WALL.SW_Trench_SOIL
        stD = costs.C_WALL.SW_ST_D
        line = des & separator & mat & separator & inst & separator & stD & separator & f1 & separator & f2 & "*"
        output = String.Concat(output, line)

        '*****SW trench rock
        k = tlv.IndexOf(separator, j)
        des = tlv.Substring(j, k - j)
        j = j + des.Length + 1
        k = tlv.IndexOf(separator, j)
        mat = tlv.Substring(j, k - j)
        j = j + mat.Length + 1
        k = tlv.IndexOf(separator, j)
        inst = tlv.Substring(j, k - j)
        j = j + inst.Length + 1
        k = tlv.IndexOf(separator, j)
        stD = tlv.Substring(j, k - j)
        j = j + stD.Length + 1
        k = tlv.IndexOf(separator, j)
        f1 = tlv.Substring(j, k - j)
        j = j + f1.Length + 1
        k = tlv.IndexOf("*", j)
        f2 = tlv.Substring(j, k - j)
        j = j + f2.Length + 2
        inst = costs.C_WALL.SW_Trench_ROCK
        line = des & separator & mat & separator & inst & separator & stD & separator & f1 & separator & f2 & "*"
        output = String.Concat(output, line)

        '*****Grout TB
        k = tlv.IndexOf(separator, j)
        des = tlv.Substring(j, k - j)
        j = j + des.Length + 1
        k = tlv.IndexOf(separator, j)
        mat = tlv.Substring(j, k - j)
        j = j + mat.Length + 1
        k = tlv.IndexOf(separator, j)
        inst = tlv.Substring(j, k - j)
        j = j + inst.Length + 1
        k = tlv.IndexOf(separator, j)
        stD = tlv.Substring(j, k - j)
        j = j + stD.Length + 1
        k = tlv.IndexOf(separator, j)
        f1 = tlv.Substring(j, k - j)
        j = j + f1.Length + 1
        k = tlv.IndexOf("*", j)
        f2 = tlv.Substring(j, k - j)
        j = j + f2.Length + 2
        ' Grout replaces material and installation from C_TB. The fourth field stays as read.
        mat = costs.C_TB.grout_MAT
        inst = costs.C_TB.grout_INST
        line = des & separator & mat & separator & inst & separator & stD & separator & f1 & separator & f2 & "*"
        output = String.Concat(output, line)

        '*****Rock corings
        k = tlv.IndexOf(separator, j)
        des = tlv.Substring(j, k - j)
        j = j + des.Length + 1
        k = tlv.IndexOf(separator, j)
        mat = tlv.Substring(j, k - j)
        j = j + mat.Length + 1
        k = tlv.IndexOf(separator, j)
        inst = tlv.Substring(j, k - j)
        j = j + inst.Length + 1
        k = tlv.IndexOf(separator, j)
        stD = tlv.Substring(j, k - j)
        j = j + stD.Length + 1
        k = tlv.IndexOf(separator, j)
        f1 = tlv.Substring(j, k - j)
        j = j + f1.Length + 1
        k = tlv.IndexOf("*", j)
        f2 = tlv.Substring(j, k - j)
        j = j + f2.Length + 2
        ' Rock corings begin with RC(1). The next two records use RC(0) and then RC(2), so the
        ' array order differs from the record order.
        inst = costs.C_TB.RC(1)
        stD = costs.C_TB.ST_D
        line = des & separator & mat & separator & inst & separator & stD & separator & f1 & separator & f2 & "*"
        output = String.Concat(output, line)

        k = tlv.IndexOf(separator, j)
        des = tlv.Substring(j, k - j)
        j = j + des.Length + 1
        k = tlv.IndexOf(separator, j)
        mat = tlv.Substring(j, k - j)
        j = j + mat.Length + 1
        k = tlv.IndexOf(separator, j)
        inst = tlv.Substring(j, k - j)
        j = j + inst.Length + 1
        k = tlv.IndexOf(separator, j)
        stD = tlv.Substring(j, k - j)
        j = j + stD.Length + 1
        k = tlv.IndexOf(separator, j)
        ' This record carries seven fields. The fifth is read into extraField, and the text up to
        ' '*' lands in f1. f2 is not read again, so the emitted line holds the previous record's
        ' f2 in its last column and leaves extraField out, producing six fields.
        extraField = tlv.Substring(j, k - j)
        j = j + extraField.Length + 1
        k = tlv.IndexOf("*", j)
        f1 = tlv.Substring(j, k - j)
        ' j skips the '*' and one more character based on f1, which here holds the record's last
        ' field.
        j = j + f1.Length + 2
        inst = costs.C_TB.RC(0)
        line = des & separator & mat & separator & inst & separator & stD & separator & f1 & separator & f2 & "*"
        output = String.Concat(output, line)

        k = tlv.IndexOf(separator, j)
        des = tlv.Substring(j, k - j)
        j = j + des.Length + 1
        k = tlv.IndexOf(separator, j)
        mat = tlv.Substring(j, k - j)
        j = j + mat.Length + 1
        k = tlv.IndexOf(separator, j)
        inst = tlv.Substring(j, k - j)
        j = j + inst.Length + 1
        k = tlv.IndexOf(separator, j)
        stD = tlv.Substring(j, k - j)
        j = j + stD.Length + 1
        k = tlv.IndexOf(separator, j)
        f1 = tlv.Substring(j, k - j)
        j = j + f1.Length + 1
        k = tlv.IndexOf("*", j)
        f2 = tlv.Substring(j, k - j)
        j = j + f2.Length + 2
        inst = costs.C_TB.RC(2)
        line = des & separator & mat & separator & inst & separator & stD & separator & f1 & separator & f2 & "*"
        output = String.Concat(output, line)

        k = tlv.IndexOf(separator, j)
        des = tlv.Substring(j, k - j)
        j = j + des.Length + 1
        k = tlv.IndexOf(separator, j)
        mat = tlv.Substring(j, k - j)
        j = j + mat.Length + 1
        k = tlv.IndexOf(separator, j)
        inst = tlv.Substring(j, k - j)
        j = j + inst.Length + 1
        k = tlv.IndexOf(separator, j)
        stD = tlv.Substring(j, k - j)
        j = j + stD.Length + 1
        k = tlv.IndexOf(separator, j)
        f1 = tlv.Substring(j, k - j)
        j = j + f1.Length + 1
        k = tlv.IndexOf("*", j)
        f2 = tlv.Substring(j, k - j)
        j = j + f2.Length + 2
        ' Three SC records follow with elements 0, 1 and 2. Only the first also sets the fourth
        ' field, from C_TB.ST_D.
        inst = costs.C_TB.SC(0)
        stD = costs.C_TB.ST_D
        line = des & separator & mat & separator & inst & separator & stD & separator & f1 & separator & f2 & "*"
        output = String.Concat(output, line)

        k = tlv.IndexOf(separator, j)
        des = tlv.Substring(j, k - j)
        j = j + des.Length + 1
        k = tlv.IndexOf(separator, j)
        mat = tlv.Substring(j, k - j)
        j = j + mat.Length + 1
        k = tlv.IndexOf(separator, j)
        inst = tlv.Substring(j, k - j)
        j = j + inst.Length + 1
        k = tlv.IndexOf(separator, j)
        stD = tlv.Substring(j, k - j)
        j = j + stD.Length + 1
        k = tlv.IndexOf(separator, j)
        f1 = tlv.Substring(j, k - j)
        j = j + f1.Length + 1
        k = tlv.IndexOf("*", j)
        f2 = tlv.Substring(j, k - j)
        j = j + f2.Length + 2
        inst = costs.C_TB.SC(1)
        line = des & separator & mat & separator & inst & separator & stD & separator & f1 & separator & f2 & "*"
        output = String.Concat(output, line)

        k = tlv.IndexOf(separator, j)
        des = tlv.Substring(j, k - j)
        j = j + des.Length + 1
        k = tlv.IndexOf(separator, j)
        mat = tlv.Substring(j, k - j)
        j = j + mat.Length + 1
        k = tlv.IndexOf(separator, j)
        inst = tlv.Substring(j, k - j)
        j = j + inst.Length + 1
        k = tlv.IndexOf(separator, j)
        stD = tlv.Substring(j, k - j)
        j = j + stD.Length + 1
        k = tlv.IndexOf(separator, j)
        f1 = tlv.Substring(j, k - j)
        j = j + f1.Length + 1
        k = tlv.IndexOf("*", j)
        f2 = tlv.Substring(j, k - j)
        j = j + f2.Length + 2
        inst = costs.C_TB.SC(2)
        line = des & separator & mat & separator & inst & separator & stD & separator & f1 & separator & f2 & "*"
        output = String.Concat(output, line)

        '*****Strand
        k = tlv.IndexOf(separator, j)
        des = tlv.Substring(j, k - j)
        j = j + des.Length + 1
        k = tlv.IndexOf(separator, j)
        mat = tlv.Substring(j, k - j)
        j = j + mat.Length + 1
        k = tlv.IndexOf(separator, j)
        inst = tlv.Substring(j, k - j)
        j = j + inst.Length + 1
        k = tlv.IndexOf(separator, j)
        stD = tlv.Substring(j, k - j)
        j = j + stD.Length + 1
        k = tlv.IndexOf(separator, j)
        f1 = tlv.Substring(j, k - j)
        j = j + f1.Length + 1
        k = tlv.IndexOf("*", j)
        f2 = tlv.Substring(j, k - j)
        j = j + f2.Length + 2
        ' Four strand records replace only material, with Strand_MAT elements 0 through 3 in turn.
        ' Every other field comes from the template.
        mat = costs.C_TB.Strand_MAT(0)
        line = des & separator & mat & separator & inst & separator & stD & separator & f1 & separator & f2 & "*"
        output = String.Concat(output, line)

        k = tlv.IndexOf(separator, j)
        des = tlv.Substring(j, k - j)
        j = j + des.Length + 1
        k = tlv.IndexOf(separator, j)
        mat = tlv.Substring(j, k - j)
        j = j + mat.Length + 1
        k = tlv.IndexOf(separator, j)
        inst = tlv.Substring(j, k - j)
        j = j + inst.Length + 1
        k = tlv.IndexOf(separator, j)
        stD = tlv.Substring(j, k - j)
        j = j + stD.Length + 1
        k = tlv.IndexOf(separator, j)
        f1 = tlv.Substring(j, k - j)
        j = j + f1.Length + 1
        k = tlv.IndexOf("*", j)
        f2 = tlv.Substring(j, k - j)
        j = j + f2.Length + 2
        mat = costs.C_TB.Strand_MAT(1)
        line = des & separator & mat & separator & inst & separator & stD & separator & f1 & separator & f2 & "*"
        output = String.Concat(output, line)

        k = tlv.IndexOf(separator, j)
        des = tlv.Substring(j, k - j)
        j = j + des.Length + 1
        k = tlv.IndexOf(separator, j)
        mat = tlv.Substring(j, k - j)
        j = j + mat.Length + 1
        k = tlv.IndexOf(separator, j)
        inst = tlv.Substring(j, k - j)
        j = j + inst.Length + 1
        k = tlv.IndexOf(separator, j)
        stD = tlv.Substring(j, k - j)
        j = j + stD.Length + 1
        k = tlv.IndexOf(separator, j)
        f1 = tlv.Substring(j, k - j)
        j = j + f1.Length + 1
        k = tlv.IndexOf("*", j)
        f2 = tlv.Substring(j, k - j)
        j = j + f2.Length + 2
        mat = costs.C_TB.Strand_MAT(2)
        line = des & separator & mat & separator & inst & separator & stD & separator & f1 & separator & f2 & "*"
        output = String.Concat(output, line)

        k = tlv.IndexOf(separator, j)
        des = tlv.Substring(j, k - j)
        j = j + des.Length + 1
        k = tlv.IndexOf(separator, j)
        mat = tlv.Substring(j, k - j)
        j = j + mat.Length + 1
        k = tlv.IndexOf(separator, j)
        inst = tlv.Substring(j, k - j)
        j = j + inst.Length + 1
        k = tlv.IndexOf(separator, j)
        stD = tlv.Substring(j, k - j)
        j = j + stD.Length + 1
        k = tlv.IndexOf(separator, j)
        f1 = tlv.Substring(j, k - j)
        j = j + f1.Length + 1
        k = tlv.IndexOf("*", j)
        f2 = tlv.Substring(j, k - j)
        j = j + f2.Length + 2
        mat = costs.C_TB.Strand_MAT(3)
        line = des & separator & mat & separator & inst & separator & stD & separator & f1 & separator & f2 & "*"
        output = String.Concat(output, line)

        '*****Struts
        k = tlv.IndexOf(separator, j)
        des = tlv.Substring(j, k - j)
        j = j + des.Length + 1
        k = tlv.IndexOf(separator, j)
        mat = tlv.Substring(j, k - j)
        j = j + mat.Length + 1
        k = tlv.IndexOf(separator, j)
        inst = tlv.Substring(j, k - j)
        j = j + inst.Length + 1
        k = tlv.IndexOf(separator, j)
        stD = tlv.Substring(j, k - j)
        j = j + stD.Length + 1
        k = tlv.IndexOf(separator, j)
        f1 = tlv.Substring(j, k - j)
        j = j + f1.Length + 1
        k = tlv.IndexOf("*", j)
        f2 = tlv.Substring(j, k - j)
        j = j + f2.Length + 2
        ' Both strut records share C_STR.INST for installation and differ only in the material
        ' rate: StrutRateA here, StrutRateB next.
        mat = costs.C_STR.StrutRateA
        inst = costs.C_STR.INST
        line = des & separator & mat & separator & inst & separator & stD & separator & f1 & separator & f2 & "*"
        output = String.Concat(output, line)

        k = tlv.IndexOf(separator, j)
        des = tlv.Substring(j, k - j)
        j = j + des.Length + 1
        k = tlv.IndexOf(separator, j)
        mat = tlv.Substring(j, k - j)
        j = j + mat.Length + 1
        k = tlv.IndexOf(separator, j)
        inst = tlv.Substring(j, k - j)
        j = j + inst.Length + 1
        k = tlv.IndexOf(separator, j)
        stD = tlv.Substring(j, k - j)
        j = j + stD.Length + 1
        k = tlv.IndexOf(separator, j)
        f1 = tlv.Substring(j, k - j)
        j = j + f1.Length + 1
        k = tlv.IndexOf("*", j)
        f2 = tlv.Substring(j, k - j)
        j = j + f2.Length + 2
        mat = costs.C_STR.StrutRateB
        inst = costs.C_STR.INST
        line = des & separator & mat & separator & inst & separator & stD & separator & f1 & separator & f2 & "*"
        output = String.Concat(output, line)

        '*****Slab
        k = tlv.IndexOf(separator, j)
        des = tlv.Substring(j, k - j)
        j = j + des.Length + 1
        k = tlv.IndexOf(separator, j)
        mat = tlv.Substring(j, k - j)
        j = j + mat.Length + 1
        k = tlv.IndexOf(separator, j)
        inst = tlv.Substring(j, k - j)
        j = j + inst.Length + 1
        k = tlv.IndexOf(separator, j)
        stD = tlv.Substring(j, k - j)
        j = j + stD.Length + 1
        k = tlv.IndexOf(separator, j)
        f1 = tlv.Substring(j, k - j)
        j = j + f1.Length + 1
        k = tlv.IndexOf("*", j)
        f2 = tlv.Substring(j, k - j)
        ' Here j advances only one past f2, so the next record is read starting right after the
        ' '*', with no extra character skipped. The template must match that at this position.
        j = j + f2.Length + 1
        ' First slab record: material and installation come from C_MAT and C_INST.
        mat = costs.C_SLB.C_MAT
        inst = costs.C_SLB.C_INST
        line = des & separator & mat & separator & inst & separator & stD & separator & f1 & separator & f2 & "*"
        output = String.Concat(output, line)

        k = tlv.IndexOf(separator, j)
        des = tlv.Substring(j, k - j)
        j = j + des.Length + 1
        k = tlv.IndexOf(separator, j)
        mat = tlv.Substring(j, k - j)
        j = j + mat.Length + 1
        k = tlv.IndexOf(separator, j)
        inst = tlv.Substring(j, k - j)
        j = j + inst.Length + 1
        k = tlv.IndexOf(separator, j)
        stD = tlv.Substring(j, k - j)
        j = j + stD.Length + 1
        k = tlv.IndexOf(separator, j)
        f1 = tlv.Substring(j, k - j)
        j = j + f1.Length + 1
        k = tlv.IndexOf("*", j)
        f2 = tlv.Substring(j, k - j)
        j = j + f2.Length + 2
        ' The second slab record uses the R_MAT and R_INST prices.
        mat = costs.C_SLB.R_MAT
        inst = costs.C_SLB.R_INST
        line = des & separator & mat & separator & inst & separator & stD & separator & f1 & separator & f2 & "*"
        output = String.Concat(output, line)

        k = tlv.IndexOf(separator, j)
        des = tlv.Substring(j, k - j)
        j = j + des.Length + 1
        k = tlv.IndexOf(separator, j)
        mat = tlv.Substring(j, k - j)
        j = j + mat.Length + 1
        k = tlv.IndexOf(separator, j)
        inst = tlv.Substring(j, k - j)
        j = j + inst.Length + 1
        k = tlv.IndexOf(separator, j)
        stD = tlv.Substring(j, k - j)
        j = j + stD.Length + 1
        k = tlv.IndexOf(separator, j)
        f1 = tlv.Substring(j, k - j)
        j = j + f1.Length + 1
        k = tlv.IndexOf("*", j)
        f2 = tlv.Substring(j, k - j)
        ' The third slab record is re-emitted with its template text unchanged, and j again
        ' advances just one past f2.
        j = j + f2.Length + 1
        line = des & separator & mat & separator & inst & separator & stD & separator & f1 & separator & f2 & "*"
        output = String.Concat(output, line)

        '*****Wales
        k = tlv.IndexOf(separator, j)
        des = tlv.Substring(j, k - j)
        j = j + des.Length + 1
        k = tlv.IndexOf(separator, j)
        mat = tlv.Substring(j, k - j)
        j = j + mat.Length + 1
        k = tlv.IndexOf(separator, j)
        inst = tlv.Substring(j, k - j)
        j = j + inst.Length + 1
        k = tlv.IndexOf(separator, j)
        stD = tlv.Substring(j, k - j)
        j = j + stD.Length + 1
        k = tlv.IndexOf(separator, j)
        f1 = tlv.Substring(j, k - j)
        j = j + f1.Length + 1
        k = tlv.IndexOf("*", j)
        f2 = tlv.Substring(j, k - j)
        j = j + f2.Length + 2
        ' First wale record: it sets WaleRateA and installation. The second sets only WaleRateB
        ' and keeps its template installation text.
        mat = costs.C_WALE.WaleRateA
        inst = costs.C_WALE.INST
        line = des & separator & mat & separator & inst & separator & stD & separator & f1 & separator & f2 & "*"
        output = String.Concat(output, line)

        k = tlv.IndexOf(separator, j)
        des = tlv.Substring(j, k - j)
        j = j + des.Length + 1
        k = tlv.IndexOf(separator, j)
        mat = tlv.Substring(j, k - j)
        j = j + mat.Length + 1
        k = tlv.IndexOf(separator, j)
        inst = tlv.Substring(j, k - j)
        j = j + inst.Length + 1
        k = tlv.IndexOf(separator, j)
        stD = tlv.Substring(j, k - j)
        j = j + stD.Length + 1
        k = tlv.IndexOf(separator, j)
        f1 = tlv.Substring(j, k - j)
        j = j + f1.Length + 1
        k = tlv.IndexOf("*", j)
        f2 = tlv.Substring(j, k - j)
        j = j + f2.Length + 2
        mat = costs.C_WALE.WaleRateB
        line = des & separator & mat & separator & inst & separator & stD & separator & f1 & separator & f2 & "*"
        output = String.Concat(output, line)

        '*****Excavation methods
        k = tlv.IndexOf(separator, j)
        des = tlv.Substring(j, k - j)
        j = j + des.Length + 1
        k = tlv.IndexOf(separator, j)
        mat = tlv.Substring(j, k - j)
        j = j + mat.Length + 1
        k = tlv.IndexOf(separator, j)
        inst = tlv.Substring(j, k - j)
        j = j + inst.Length + 1
        k = tlv.IndexOf(separator, j)
        stD = tlv.Substring(j, k - j)
        j = j + stD.Length + 1
        k = tlv.IndexOf(separator, j)
        f1 = tlv.Substring(j, k - j)
        j = j + f1.Length + 1
        k = tlv.IndexOf("*", j)
        f2 = tlv.Substring(j, k - j)
        j = j + f2.Length + 2
        ' The first two excavation records take material and installation from the B_ and C_ field
        ' pairs. The three after them set only installation (S_L, R_L, H_E) and share C_EXC.ST_D
        ' as the fourth field.
        mat = costs.C_EXC.B_M
        inst = costs.C_EXC.B_L
        line = des & separator & mat & separator & inst & separator & stD & separator & f1 & separator & f2 & "*"
        output = String.Concat(output, line)

        k = tlv.IndexOf(separator, j)
        des = tlv.Substring(j, k - j)
        j = j + des.Length + 1
        k = tlv.IndexOf(separator, j)
        mat = tlv.Substring(j, k - j)
        j = j + mat.Length + 1
        k = tlv.IndexOf(separator, j)
        inst = tlv.Substring(j, k - j)
        j = j + inst.Length + 1
        k = tlv.IndexOf(separator, j)
        stD = tlv.Substring(j, k - j)
        j = j + stD.Length + 1
        k = tlv.IndexOf(separator, j)
        f1 = tlv.Substring(j, k - j)
        j = j + f1.Length + 1
        k = tlv.IndexOf("*", j)
        f2 = tlv.Substring(j, k - j)
        j = j + f2.Length + 2
        mat = costs.C_EXC.C_M
        inst = costs.C_EXC.C_L
        line = des & separator & mat & separator & inst & separator & stD & separator & f1 & separator & f2 & "*"
        output = String.Concat(output, line)

        k = tlv.IndexOf(separator, j)
        des = tlv.Substring(j, k - j)
        j = j + des.Length + 1
        k = tlv.IndexOf(separator, j)
        mat = tlv.Substring(j, k - j)
        j = j + mat.Length + 1
        k = tlv.IndexOf(separator, j)
        inst = tlv.Substring(j, k - j)
        j = j + inst.Length + 1
        k = tlv.IndexOf(separator, j)
        stD = tlv.Substring(j, k - j)
        j = j + stD.Length + 1
        k = tlv.IndexOf(separator, j)
        f1 = tlv.Substring(j, k - j)
        j = j + f1.Length + 1
        k = tlv.IndexOf("*", j)
        f2 = tlv.Substring(j, k - j)
        j = j + f2.Length + 2
        inst = costs.C_EXC.S_L
        stD = costs.C_EXC.ST_D
        line = des & separator & mat & separator & inst & separator & stD & separator & f1 & separator & f2 & "*"
        output = String.Concat(output, line)

        k = tlv.IndexOf(separator, j)
        des = tlv.Substring(j, k - j)
        j = j + des.Length + 1
        k = tlv.IndexOf(separator, j)
        mat = tlv.Substring(j, k - j)
        j = j + mat.Length + 1
        k = tlv.IndexOf(separator, j)
        inst = tlv.Substring(j, k - j)
        j = j + inst.Length + 1
        k = tlv.IndexOf(separator, j)
        stD = tlv.Substring(j, k - j)
        j = j + stD.Length + 1
        k = tlv.IndexOf(separator, j)
        f1 = tlv.Substring(j, k - j)
        j = j + f1.Length + 1
        k = tlv.IndexOf("*", j)
        f2 = tlv.Substring(j, k - j)
        j = j + f2.Length + 2
        inst = costs.C_EXC.R_L
        stD = costs.C_EXC.ST_D
        line = des & separator & mat & separator & inst & separator & stD & separator & f1 & separator & f2 & "*"
        output = String.Concat(output, line)

        k = tlv.IndexOf(separator, j)
        des = tlv.Substring(j, k - j)
        j = j + des.Length + 1
        k = tlv.IndexOf(separator, j)
        mat = tlv.Substring(j, k - j)
        j = j + mat.Length + 1
        k = tlv.IndexOf(separator, j)
        inst = tlv.Substring(j, k - j)
        j = j + inst.Length + 1
        k = tlv.IndexOf(separator, j)
        stD = tlv.Substring(j, k - j)
        j = j + stD.Length + 1
        k = tlv.IndexOf(separator, j)
        f1 = tlv.Substring(j, k - j)
        j = j + f1.Length + 1
        k = tlv.IndexOf("*", j)
        f2 = tlv.Substring(j, k - j)
        j = j + f2.Length + 2
        inst = costs.C_EXC.H_E
        stD = costs.C_EXC.ST_D
        line = des & separator & mat & separator & inst & separator & stD & separator & f1 & separator & f2 & "*"
        output = String.Concat(output, line)

        '*****Water pumping wells
        k = tlv.IndexOf(separator, j)
        des = tlv.Substring(j, k - j)
        j = j + des.Length + 1
        k = tlv.IndexOf(separator, j)
        mat = tlv.Substring(j, k - j)
        j = j + mat.Length + 1
        k = tlv.IndexOf(separator, j)
        inst = tlv.Substring(j, k - j)
        j = j + inst.Length + 1
        k = tlv.IndexOf(separator, j)
        stD = tlv.Substring(j, k - j)
        j = j + stD.Length + 1
        k = tlv.IndexOf(separator, j)
        f1 = tlv.Substring(j, k - j)
        j = j + f1.Length + 1
        k = tlv.IndexOf("*", j)
        f2 = tlv.Substring(j, k - j)
        j = j + f2.Length + 2
        ' Wells replace material, installation and the fourth field from C_WTR.
        mat = costs.C_WTR.Wells_MAT
        inst = costs.C_WTR.Wells_INST
        stD = costs.C_WTR.Wells_ST_D
        line = des & separator & mat & separator & inst & separator & stD & separator & f1 & separator & f2 & "*"
        output = String.Concat(output, line)

        '*****Pumps
        k = tlv.IndexOf(separator, j)
        des = tlv.Substring(j, k - j)
        j = j + des.Length + 1
        k = tlv.IndexOf(separator, j)
        mat = tlv.Substring(j, k - j)
        j = j + mat.Length + 1
        k = tlv.IndexOf(separator, j)
        inst = tlv.Substring(j, k - j)
        j = j + inst.Length + 1
        k = tlv.IndexOf(separator, j)
        stD = tlv.Substring(j, k - j)
        j = j + stD.Length + 1
        k = tlv.IndexOf(separator, j)
        f1 = tlv.Substring(j, k - j)
        j = j + f1.Length + 1
        k = tlv.IndexOf("*", j)
        f2 = tlv.Substring(j, k - j)
        j = j + f2.Length + 2
        ' Pumps change only installation. The wells' fourth field is not carried over, because stD
        ' is reread from this record's text.
        inst = costs.C_WTR.Pumps_INST
        line = des & separator & mat & separator & inst & separator & stD & separator & f1 & separator & f2 & "*"
        output = String.Concat(output, line)

        '*****SP lagging
        k = tlv.IndexOf(separator, j)
        des = tlv.Substring(j, k - j)
        j = j + des.Length + 1
        k = tlv.IndexOf(separator, j)
        mat = tlv.Substring(j, k - j)
        j = j + mat.Length + 1
        k = tlv.IndexOf(separator, j)
        inst = tlv.Substring(j, k - j)
        j = j + inst.Length + 1
        k = tlv.IndexOf(separator, j)
        stD = tlv.Substring(j, k - j)
        j = j + stD.Length + 1
        k = tlv.IndexOf(separator, j)
        f1 = tlv.Substring(j, k - j)
        j = j + f1.Length + 1
        k = tlv.IndexOf("*", j)
        f2 = tlv.Substring(j, k - j)
        j = j + f2.Length + 2
        ' The lagging record changes installation only.
        inst = costs.C_WALL.SP_Lagging_I
        line = des & separator & mat & separator & inst & separator & stD & separator & f1 & separator & f2 & "*"
        output = String.Concat(output, line)

        '*****Tremie
        k = tlv.IndexOf(separator, j)
        des = tlv.Substring(j, k - j)
        j = j + des.Length + 1
        k = tlv.IndexOf(separator, j)
        mat = tlv.Substring(j, k - j)
        j = j + mat.Length + 1
        k = tlv.IndexOf(separator, j)
        inst = tlv.Substring(j, k - j)
        j = j + inst.Length + 1
        k = tlv.IndexOf(separator, j)
        stD = tlv.Substring(j, k - j)
        j = j + stD.Length + 1
        k = tlv.IndexOf(separator, j)
        f1 = tlv.Substring(j, k - j)
        j = j + f1.Length + 1
        k = tlv.IndexOf("*", j)
        f2 = tlv.Substring(j, k - j)
        j = j + f2.Length + 2
        ' Tremie sets material and installation from the SW_Tremie fields.
        mat = costs.C_WALL.SW_Tremie_MAT
        inst = costs.C_WALL.SW_Tremie_INST
        line = des & separator & mat & separator & inst & separator & stD & separator & f1 & separator & f2 & "*"
        output = String.Concat(output, line)

        '*****Tieback header
        k = tlv.IndexOf(separator, j)
        des = tlv.Substring(j, k - j)
        j = j + des.Length + 1
        k = tlv.IndexOf(separator, j)
        mat = tlv.Substring(j, k - j)
        j = j + mat.Length + 1
        k = tlv.IndexOf(separator, j)
        inst = tlv.Substring(j, k - j)
        j = j + inst.Length + 1
        k = tlv.IndexOf(separator, j)
        stD = tlv.Substring(j, k - j)
        j = j + stD.Length + 1
        k = tlv.IndexOf(separator, j)
        f1 = tlv.Substring(j, k - j)
        j = j + f1.Length + 1
        k = tlv.IndexOf("*", j)
        f2 = tlv.Substring(j, k - j)
        j = j + f2.Length + 2
        ' The header record ends the positional sequence. Any template records after it are not
        ' read.
        inst = costs.C_TB.Header
        line = des & separator & mat & separator & inst & separator & stD & separator & f1 & separator & f2 & "*"
        output = String.Concat(output, line)

        ' Trailing records depend on version. At 642 or above, the unit system is appended as its
        ' own '*'-terminated record. At 644 or above, a two-field record with F_Struts and
        ' F_TopDown follows. So 643 gets only the unit-system record, while 644 gets both.
        If version >= 642 Then
            output = String.Concat(output, CStr(costs.UnitSystem), "*")
        End If
        If version >= 644 Then
            output = String.Concat(output, CStr(costs.C_EXC.F_Struts), separator, CStr(costs.C_EXC.F_TopDown), "*")
        End If
        '*****************************************************************************************************

        Try
            ' Closing is wrapped so that a file that never opened raises nothing here.
            FileClose(MyFile)
        Catch ex As Exception
        End Try
    End Sub

End Module
