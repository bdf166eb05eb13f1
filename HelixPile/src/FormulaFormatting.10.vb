' Builds formula markup strings out of HTML span fragments and LaTeX-like text, and appends each
' finished string to Formulas. Every method grows one accumulator s0 piece by piece, adding a bar
' and denominator span only when the matching string argument is non-empty. It then wraps s0 in
' fixed prefix and suffix text by placing them in a 17-slot array and joining it. Numeric
' arguments become text through CStr, and none of the ByRef parameters is ever assigned. The Text
' compare option set here governs the string `<>` tests throughout.
Option Compare Text

Partial Friend Module FormulaFormatting
    Partial Public Class FractionBuilder

        ''' <summary>
        ''' Emits four fraction groups from a to l, then a numeric section from o to t, then wraps
        ''' the whole in an outer prefix and suffix that carry m and n. Whether r and s appear
        ''' depends on whether the strings i and l are empty, not on the values of r and s.
        ''' </summary>
        Public Sub Add_TwoParametersTimesTwoParameterFractionExtended(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String, ByRef i As String, ByRef j As String, ByRef k As String, ByRef l As String, ByRef m As String, ByRef n As String, ByRef o As Double, ByRef p As Double, ByRef q As Double, ByRef r As Double, ByRef s As Double, ByRef t As Double)

            ' The first numerator is always written. For example, a="1" and b="" yield only the
            ' fraction span and the fup span holding 1, with no bar.
            Dim s0 As String = "<span class=""fraction""><span class=""fup"">" & a & "</span>"
            ' This and every later `<> ""` test only decide whether a piece is emitted, so an
            ' empty argument silently drops that bar and its denominator.
            If b <> "" Then s0 += "<span class=""bar""" & ">" & "" & "&frasl;" & "</span>" & "<span class=""fdn"">" & b & "</span>"
            s0 += "</span>" & "<span class=""bar""" & ">" & "" & "&frasl;" & "</span>" & "<span class=""fraction""><span class=""fup"">" & c & "</span>"
            If d <> "" Then s0 += "<span class=""bar""" & ">" & "" & "&frasl;" & "</span>" & "<span class=""fdn"">" & d & "</span>"
            ' f is checked only inside this block, so a non-empty f with an empty e produces
            ' nothing.
            If e <> "" Then
                s0 += "<span class=""bar""" & ">" & "" & "+ e" & "</span>" & "<span class=""fdn"">" & e & "</span>"
                If f <> "" Then s0 += "<span class=""bar""" & ">" & "" & "&frasl;" & "</span>" & "<span class=""fdn"">" & f & "</span>"
            End If
            s0 += "</span>"

            s0 += "<span class=""fraction""><span class=""fup"">" & g & "</span>"
            If h <> "" Then s0 += "<span class=""bar""" & ">" & "" & "&frasl;" & "</span>" & "<span class=""fdn"">" & h & "</span>"
            ' The literal text "+ h" is written as the bar content here. It is not the value of
            ' parameter h.
            If i <> "" Then s0 += "<span class=""bar""" & ">" & "" & "+ h" & "</span>" & "<span class=""fdn"">" & i & "</span>"
            s0 += "</span>" & "<span class=""bar""" & ">" & "" & "</span>"

            s0 += "<span class=""fraction""><span class=""fup"">" & j & "</span>"
            If k <> "" Then s0 += "<span class=""bar""" & ">" & "" & "&frasl;" & "</span>" & "<span class=""fdn"">" & k & "</span>"
            If l <> "" Then s0 += "<span class=""bar""" & ">" & "" & "+ h" & "</span>" & "<span class=""fdn"">" & l & "</span>"
            s0 += "</span>" & "<span class=""bar""" & ">" & "" & "</span>"

            ' CStr formats the Double using the current culture, so 2.5 may appear as "2.5" or
            ' "2,5".
            s0 += "<span class=""latex"" data-latex=""\" & Chr(34) & ",{" & CStr(o) & ")}" & "\times \left("
            ' p is emitted only when e is non-empty. The closing ")}" on the next line is appended
            ' either way.
            If e <> "" Then s0 += "<span class=""latex"" data-latex=""\" & Chr(34) & ",{" & CStr(p)
            s0 += ")}"
            s0 += "<span class=""fraction""><span class=""fup"">" & CStr(q) & "</span>"
            If i <> "" Then s0 += "<span class=""bar""" & ">" & "" & "+ h" & "</span>" & "<span class=""fdn"">" & CStr(r) & "</span>"
            s0 += "</span>" & "<span class=""bar""" & ">" & "" & "</span>"
            s0 += "<span class=""fraction""><span class=""fup"">" & CStr(t) & "</span>"
            If l <> "" Then s0 += "<span class=""bar""" & ">" & "" & "+ h" & "</span>" & "<span class=""fdn"">" & CStr(s) & "</span>"
            s0 += "</span>" & "<span class=""bar""" & ">" & "" & "</span>"
            ' Only slots 0, 1, 2, 3, 15 and 16 are filled. Join visits slots in index order, so
            ' the result is words(0), s0, words(2), m, n, words(16), whatever order the
            ' assignments are written in.
            Dim words(16) As String
            words(1) = s0
            words(0) = "<span class=""latex"" data-latex=""\" & Chr(34) & ",{"
            words(3) = m
            words(2) = ")}" & "\times \left("
            words(15) = n
            words(16) = "{1})"">" & "</span>"

            ' The unfilled slots 4 to 14 are Nothing, and Join treats them as empty text, so they
            ' add nothing between m and n.
            s0 = Join(words, "")
            ' Formulas receives one entry for each call, in call order.
            Formulas.Add(s0)

        End Sub
        ''' <summary>
        ''' Overload with an extra Integer u. Its first group is opened as a sqrt span, and u and
        ''' "square root of{" are spliced in as a prefix twice, once around the first group and once
        ''' around the numeric section.
        ''' </summary>
        Public Sub Add_TwoParametersTimesTwoParameterFractionExtended(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String, ByRef i As String, ByRef j As String, ByRef k As String, ByRef l As String, ByRef m As String, ByRef n As String, ByRef o As Double, ByRef p As Double, ByRef q As Double, ByRef r As Double, ByRef s As Double, ByRef t As Double, ByVal u As Integer)

            Dim s0 As String = "<span class=""sqrt"" > { (<span class=""fraction""><span class=""fup"">" & a & "</span>"
            If b <> "" Then s0 += "<span class=""bar""" & ">" & "" & "&frasl;" & "</span>" & "<span class=""fdn"">" & b & "</span>"
            s0 += "</span>" & "<span class=""bar""" & ">" & "" & "&frasl;" & "</span>" & "<span class=""fraction""><span class=""fup"">" & c & "</span>"
            If d <> "" Then s0 += "<span class=""bar""" & ">" & "" & "&frasl;" & "</span>" & "<span class=""fdn"">" & d & "</span>"
            If e <> "" Then
                s0 += "<span class=""bar""" & ">" & "" & "+ e" & "</span>" & "<span class=""fdn"">" & e & "</span>"
                If f <> "" Then s0 += "<span class=""bar""" & ">" & "" & "&frasl;" & "</span>" & "<span class=""fdn"">" & f & "</span>"
            End If
            s0 += ") </span>"

            ' This first wrap places the prefix before s0 and then puts "square root of{", u, g
            ' and a closing span after it. With u=3 and g="x", the tail reads "square root
            ' of{3x</span>".
            Dim words(16) As String
            words(1) = s0
            words(0) = "<span class=""latex"" data-latex=""" & "\" & Chr(34) & "frac["
            words(3) = CStr(u)
            words(2) = "square root of{"
            words(15) = g
            words(16) = "</span>"
            ' s0 now holds the wrapped text, and the following appends go after that closing span
            ' rather than inside it.
            s0 = Join(words, "")

            ' h and i are appended after g's wrap, so they follow g rather than sitting inside the
            ' wrapped block.
            If h <> "" Then
                s0 += "<span class=""bar""" & ">" & "" & "&frasl;" & "</span>" & "<span class=""fdn"">" & h & "</span>"
            End If
            If i <> "" Then
                s0 += "<span class=""bar""" & ">" & "" & "+ h" & "</span>" & "<span class=""fdn"">" & i & "</span>"
            End If
            s0 += "</span>"

            s0 += "<span class=""fraction""><span class=""fup"">" & j & "</span>"
            If k <> "" Then s0 += "<span class=""bar""" & ">" & "" & "&frasl;" & "</span>" & "<span class=""fdn"">" & k & "</span>"
            If l <> "" Then s0 += "<span class=""bar""" & ">" & "" & "+ h" & "</span>" & "<span class=""fdn"">" & l & "</span>"
            s0 += "</span>" & "<span class=""bar""" & ">" & "" & "</span>"

            ' This is the same numeric opening as in the first overload, including the p that
            ' depends on e.
            s0 += "<span class=""latex"" data-latex=""\" & Chr(34) & ",{" & CStr(o) & ")}" & "\times \left("
            If e <> "" Then s0 += "<span class=""latex"" data-latex=""\" & Chr(34) & ",{" & CStr(p)
            s0 += ")}"

            ' This second wrap uses the same prefix and u as the first, but q fills slot 15 in
            ' place of g, so q appears as plain text rather than inside a fup span.
            Dim words2(16) As String
            words2(1) = s0
            words2(0) = "<span class=""latex"" data-latex=""" & "\" & Chr(34) & "frac["
            words2(3) = CStr(u)
            words2(2) = "square root of{"
            words2(15) = CStr(q)
            words2(16) = "</span>"
            s0 = Join(words2, "")

            ' r is gated on i, as in the first overload, and t is still written before s.
            If i <> "" Then s0 += "<span class=""bar""" & ">" & "" & "+ h" & "</span>" & "<span class=""fdn"">" & CStr(r) & "</span>"
            s0 += "</span>"
            s0 += "<span class=""fraction""><span class=""fup"">" & CStr(t) & "</span>"
            If l <> "" Then s0 += "<span class=""bar""" & ">" & "" & "+ h" & "</span>" & "<span class=""fdn"">" & CStr(s) & "</span>"
            s0 += "</span>" & "<span class=""bar""" & ">" & "" & "</span>"

            ' The outer wrap is identical to the first overload's, with m in slot 3 and n in slot
            ' 15.
            Dim words3(16) As String
            words3(1) = s0
            words3(0) = "<span class=""latex"" data-latex=""\" & Chr(34) & ",{"
            words3(3) = m
            words3(2) = ")}" & "\times \left("
            words3(15) = n
            words3(16) = "{1})"">" & "</span>"

            s0 = Join(words3, "")
            Formulas.Add(s0)

        End Sub
        ''' <summary>
        ''' Uses each parameter from a to z exactly once in its text, and c is the only numeric one.
        ''' It builds three nested sections, each closed by a Join wrap, and each wrap's prefix ends
        ''' up in front of everything built so far.
        ''' </summary>
        Public Sub Add_TwoParametersFractionTimesParameterMinusFractionMinusParameter(ByRef a As String, ByRef b As String, ByRef c As Integer, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String, ByRef i As String, ByRef j As String, ByRef k As String, ByRef l As String, ByRef m As String, ByRef n As String, ByRef o As String, ByRef p As String, ByRef q As String, ByRef r As String, ByRef s As String, ByRef t As String, ByRef u As String, ByRef v As String, ByRef w As String, ByRef x As String, ByRef y As String, ByRef z As String)

            ' Same opening fraction as the other methods. The bar after it carries no "&frasl;"
            ' symbol.
            Dim s0 As String = "<span class=""fraction""><span class=""fup"">" & a & "</span>"
            If b <> "" Then s0 += "<span class=""bar""" & ">" & "" & "&frasl;" & "</span>" & "<span class=""fdn"">" & b & "</span>"
            s0 += "</span>" & "<span class=""bar""" & ">" & "" & "</span>"
            s0 += "\times \left("

            ' With c=2 and d="y", the text after s0 becomes "{2y</span>".
            Dim words(16) As String
            words(1) = s0
            words(0) = "<span class=""latex"" data-latex=""" & "\" & Chr(34) & ",{"
            words(3) = CStr(c)
            words(2) = "{"
            words(15) = d
            words(16) = "</span>"
            ' From here the pieces from e to i are appended after the first wrap.
            s0 = Join(words, "")

            ' Within each group, a denominator span is added for the first optional argument and
            ' ",{ value" for the second. Either may be skipped independently.
            If e <> "" Then s0 += "<span class=""bar""" & ">" & "" & "&frasl;" & "</span>" & "<span class=""fdn"">" & e & "</span>"
            If f <> "" Then s0 += ",{" & f & "</span>"
            s0 += "-"
            s0 += "\frac{" & g & "</span>"
            If h <> "" Then s0 += "<span class=""bar""" & ">" & "" & "&frasl;" & "</span>" & "<span class=""fdn"">" & h & "</span>"
            If i <> "" Then s0 += ",{" & i & "</span>"
            s0 += "\right)"
            s0 += "}"

            s0 += ",{" & k & "</span>"
            If l <> "" Then s0 += "<span class=""bar""" & ">" & "" & "&frasl;" & "</span>" & "<span class=""fdn"">" & l & "</span>"
            If m <> "" Then s0 += ",{" & m & "</span>"
            s0 += ") </span>"
            s0 += "\times \left("

            ' The second wrap puts j in slot 3 and n in slot 15, so j is emitted after the k to m
            ' section even though it is the earlier parameter.
            Dim words2(16) As String
            words2(1) = s0
            words2(0) = "<span class=""latex"" data-latex=""" & "\" & Chr(34) & ",{"
            words2(3) = j
            words2(2) = "{"
            words2(15) = n
            words2(16) = "</span>"
            s0 = Join(words2, "")

            If o <> "" Then s0 += "<span class=""bar""" & ">" & "" & "&frasl;" & "</span>" & "<span class=""fdn"">" & o & "</span>"
            If p <> "" Then s0 += ",{" & p & "</span>"
            s0 += "-"
            s0 += "\frac{" & q & "</span>"
            If r <> "" Then s0 += "<span class=""bar""" & ">" & "" & "&frasl;" & "</span>" & "<span class=""fdn"">" & r & "</span>"
            If s <> "" Then s0 += ",{" & s & "</span>"
            ' t is always written, while u and v below are optional, like the other groups.
            s0 += "{" & t & "</span>"
            If u <> "" Then s0 += "<span class=""bar""" & ">" & "" & "&frasl;" & "</span>" & "<span class=""fdn"">" & u & "</span>"
            If v <> "" Then s0 += ",{" & v & "</span>"
            s0 += "\right)"
            s0 += "}"
            s0 += "}" & w & "</span>"
            If x <> "" Then s0 += "<span class=""bar""" & ">" & "" & "&frasl;" & "</span>" & "<span class=""fdn"">" & x & "</span>"
            s0 += "}"

            ' The outermost wrap adds y, a comma and z after s0, and the prefix here carries no
            ' ",{".
            Dim words3(16) As String
            words3(1) = s0
            words3(0) = "<span class=""latex"" data-latex=""\" & Chr(34)
            words3(3) = y
            words3(2) = ","
            words3(15) = z
            ' The suffix closes the data-latex attribute value and an empty span.
            words3(16) = ")}" & """></span>"
            s0 = Join(words3, "")

            ' Each call adds one entry to Formulas.
            Formulas.Add(s0)

        End Sub

    End Class

End Module
