' Builds marked-up formula strings for fraction exercises and hands each one to Formulas.Add.
' Every method takes string pieces (and one overload also takes an Integer) and joins them in a
' fixed order, wrapping each in "<," … ",>" style markers. Optional pieces are skipped when they
' equal "", so callers pass "" to drop a segment rather than Nothing. Each method ends by
' appending a Vietnamese instruction sentence, built around some of the arguments, and adds the
' finished string once. Arguments are declared ByRef but only read, so callers' variables are left
' unchanged.
Partial Module FormulaFormatting


    Partial Public Class FractionBuilder


        ''' <summary>
        ''' Lays out a first group from a and optional b, then c and optional d, then e closed with
        ''' "&gt;&gt;", a "+", then f/g and h/i groups. The instruction asks to split fraction j
        ''' into polynomial k plus a fraction whose numerator is a constant.
        ''' </summary>
        Public Sub Add_OneParameterMergeTwoParameterFraction(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String, ByRef i As String, ByRef j As String, ByRef k As String)
            ' Every method in this class opens the same way: for a = "x" the string starts
            ' "<,<,x,>,>.<,<".
            Dim str As String = "<,<," & a & ",>,>.<,<"
            ' An empty b adds nothing, so with b = "" the next text follows the opening "<,<"
            ' directly.
            If b <> "" Then
                str = str & "," & b & ",>,>"
            End If
            str = str & "<,<" & c & ",>,>."
            If d <> "" Then
                str = str & "," & d & ",>,>"
            End If
            ' The ">>" after e closes this first block before the "+" joins the second one.
            str = str & "<," & e & ",>,>>"
            str = str & "+"
            str = str & "<,<" & f & ",>,>"
            If g <> "" Then
                str = str & "," & g & ",>,>"
            End If
            str = str & ".<,"
            str = str & "<" & h & ",>,>"
            If i <> "" Then
                str = str & "," & i & ",>,>"
            End If
            ' The ">>" here closes the whole expression before the instruction text starts.
            str = str & ">>" 'Kết thúc
            ' j sits between commas as its own segment, while k is joined to the surrounding words
            ' with no separator. So any spacing around k has to come from the caller's value.
            str = str & "<," & "Hãy tách phân số " & "," & j & "," & "thành tổng của đa thức" & k & "và phân số có tử là hằng số và mẫu số là đa thức " & ","
            ' The string is added exactly once, after all optional parts have been decided.
            Formulas.Add(str)

        End Sub
        ''' <summary>
        ''' This overload takes an extra Integer l. It drops the "&gt;&gt;" after e and instead
        ''' writes "." and then l in its own "&lt;," group before the f group.
        ''' </summary>
        Public Sub Add_OneParameterMergeTwoParameterFraction(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String, ByRef i As String, ByRef j As String, ByRef k As String, ByRef l As Integer)
            Dim str As String = "<,<," & a & ",>,>.<,<"
            If b <> "" Then
                str = str & "," & b & ",>,>"
            End If
            str = str & "<,<" & c & ",>,>"
            If d <> "" Then
                str = str & "," & d & ",>,>"
            End If
            str = str & "<," & e & ",>,>"
            str = str & "."
            ' The & operator turns the Integer into text. For l = 3 this emits "<,3,>,<,<"
            ' followed by f.
            str = str & "<," & l & ",>," & "<," & "<" & f & ",>,>"
            If g <> "" Then
                str = str & "," & g & ",>,>"
            End If
            str = str & ".<,"
            str = str & "<" & h & ",>,>"
            If i <> "" Then
                str = str & "," & i & ",>,>"
            End If
            str = str & ">>" 'Kết thúc
            str = str & "<," & "Hãy tách phân số " & "," & j & "," & "thành tổng của đa thức" & k & "và phân số có tử là hằng số và mẫu số là đa thức " & ","
            Formulas.Add(str)

        End Sub
        ''' <summary>
        ''' Same leading part as the Integer overload, but the f/g group is followed by "+" and a
        ''' single h group. That group can end with optional i and then optional l.
        ''' </summary>
        Public Sub Add_OneParameterMergeTwoParameterFractionExpDenum(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String, ByRef i As String, ByRef j As String, ByRef k As String, ByRef l As String)
            Dim str As String = "<,<," & a & ",>,>.<,<"
            If b <> "" Then
                str = str & "," & b & ",>,>"
            End If
            str = str & "<,<" & c & ",>,>"
            If d <> "" Then
                str = str & "," & d & ",>,>"
            End If
            str = str & "<," & e & ",>,>"
            str = str & "."
            str = str & "<,<" & f & ",>,>"
            If g <> "" Then
                str = str & "," & g & ",>,>"
            End If
            str = str & "+"
            str = str & "<,<" & h & ",>,>"
            If i <> "" Then
                str = str & "," & i & ",>,>"
            End If
            ' l is tested separately from i, so either or both can appear after h in the order i
            ' then l.
            If l <> "" Then
                str = str & "," & l & ",>,>"
            End If
            str = str & ">>" 'Kết thúc
            str = str & "<," & "Hãy tách phân số " & "," & j & "," & "thành tổng của đa thức" & k & "và phân số có tử là hằng số và mẫu số là đa thức " & ","
            Formulas.Add(str)

        End Sub
        ''' <summary>
        ''' The third group places h before e, joined by ".&lt;,", so argument order differs from
        ''' the layout order. A trailing "+" and optional m come before the instruction, which uses
        ''' n and o.
        ''' </summary>
        Public Sub Add_OneParameterMergeOneParamMergeTwoParameterFraction(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String, ByRef i As String, ByRef j As String, ByRef k As String, ByRef l As String, ByRef m As String, ByRef n As String, ByRef o As String)
            Dim str As String = "<,<," & a & ",>,>.<,<"
            If b <> "" Then
                str = str & "," & b & ",>,>"
            End If
            str = str & "<," & c & ",>,>"
            If d <> "" Then
                str = str & "," & d & ",>,>"
            End If
            ' For h = "2" and e = "x", this appends "<,<2.<,x,>,>".
            str = str & "<,<" & h & ".<," & e & ",>,>"
            If f <> "" Then
                str = str & "," & f & ",>,>"
            End If
            ' g is appended even when empty, unlike the optional pieces around it.
            str = str & "<,<" & g & ",>,>" 'Kết thúc
            str = str & "+"
            str = str & "<,<" & i & ",>,>"
            If j <> "" Then
                str = str & "," & j & ",>,>"
            End If
            str = str & ".<,"
            str = str & "<" & k & ",>,>"
            If l <> "" Then
                str = str & "," & l & ",>,>"
            End If
            str = str & ">"
            str = str & "+"
            ' The "+" above is written even if m is empty, so an empty m leaves "+" right before
            ' the instruction.
            If m <> "" Then
                str = str & "<," & m & ",>,>"
            End If
            ' This instruction ends with ">" instead of a trailing ",", unlike the first three
            ' methods.
            str = str & "<,Hãy tách phân số " & "," & n & "," & "thành tổng của đa thức" & o & "và một phân số có tử là hằng số và mẫu số là đa thức" & ">"

            Formulas.Add(str)

        End Sub
        ''' <summary>
        ''' Similar to the previous method, but g and e share one group separated by a comma. An
        ''' extra l/m group follows j/k, and the instruction uses o and p.
        ''' </summary>
        Public Sub Add_OneParameterMergeOneParamTimesOneParameterByTwoFraction(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String, ByRef i As String, ByRef j As String, ByRef k As String, ByRef l As String, ByRef m As String, ByRef n As String, ByRef o As String, ByRef p As String)
            Dim str As String = "<,<," & a & ",>,>.<,<"
            If b <> "" Then
                str = str & "," & b & ",>,>"
            End If
            str = str & "<," & c & ",>,>"
            If d <> "" Then
                str = str & "," & d & ",>,>"
            End If
            ' For g = "2" and e = "x" this yields "<,<2,x,>,>".
            str = str & "<,<" & g & "," & e & ",>,>"
            If f <> "" Then
                str = str & "," & f & ",>,>"
            End If
            str = str & ">"
            str = str & "+"
            str = str & "<,<" & h & ",>,>"
            If i <> "" Then
                str = str & "," & i & ",>,>"
            End If
            str = str & ".<,"
            str = str & "<" & j & ",>,>"
            If k <> "" Then
                str = str & "," & k & ",>,>"
            End If
            str = str & "<,<" & l & ",>,>"
            If m <> "" Then
                str = str & "," & m & ",>,>"
            End If
            str = str & ">"
            str = str & "+"
            If n <> "" Then
                str = str & "<," & n & ",>,>"
            End If
            ' o and p are written back to back after one comma, and p is directly followed by the
            ' instruction words.
            str = str & "<,Hãy tách phân số " & "," & o & "," & p & "thành tổng của đa thức và một phân số có tử là hằng số và mẫu số là đa thức, rồi thực hiện quy đồng được một phân số" & ">"

            Formulas.Add(str)
        End Sub

        ''' <summary>
        ''' Builds three terms joined by "+" from a through k. The instruction asks for the sum of
        ''' the polynomials, with l and m listed after it.
        ''' </summary>
        Public Sub Add_TwoParametersTimesTwoParameterFraction(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String, ByRef i As String, ByRef j As String, ByRef k As String, ByRef l As String, ByRef m As String)
            Dim str As String = "<,<," & a & ",>,>.<,<"
            If b <> "" Then
                str = str & "," & b & ",>,>"
            End If
            str = str & "<," & c & ",>,>"
            If d <> "" Then
                str = str & "," & d & ",>,>"
            End If
            str = str & "<," & e & ",>,>"
            If f <> "" Then
                str = str & "," & f & ",>,>"
            End If
            str = str & "+"
            str = str & "<,<" & g & ",>,>"
            If h <> "" Then
                str = str & "," & h & ",>,>"
            End If
            ' The "." joiner and i's group appear only together, so an empty i leaves the g/h
            ' group directly before "+".
            If i <> "" Then
                str = str & ".<," & i & ",>,>"
            End If
            str = str & "+"
            str = str & "<,<" & j & ",>,>"
            If k <> "" Then
                str = str & "," & k & ",>,>"
            End If
            str = str & ">>" 'Kết thúc
            ' l and m are placed in one "<," group, separated by a comma, after the instruction.
            str = str & "<,Hãy tính tổng đa thức" & ",<," & l & "," & m & ">"
            Formulas.Add(str)

        End Sub

    End Class
End Module
