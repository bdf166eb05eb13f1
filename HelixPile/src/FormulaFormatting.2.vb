Partial Module FormulaFormatting

    Partial Public Class FractionBuilder

        ''' <summary>
        ''' Builds a MathML fraction from the string arguments and appends it to Formulas inside a
        ''' preserved-space item. Each argument becomes its own mi token. Optional tokens are left
        ''' out only when their argument is empty, while c, f, i, l, q, r and s are always written.
        ''' For example, with only b, c, f, i, l, q, r and s set, the denominator reads c + q f − i
        ''' + r l, followed by ·s.
        ''' </summary>
        Public Sub Add_FractionTwoByTwo(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String,
                           ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String,
                                              ByRef i As String, ByRef j As String, ByRef k As String, ByRef l As String,
                           ByRef m As String, ByRef n As String, ByRef o As String, ByRef p As String,
                                                 ByRef q As String, ByRef r As String, ByRef s As String)
            ' x carries the numerator, which holds only b, so an empty b leaves the numerator row
            ' empty.
            Dim x As String = "<math xmlns=""http://www.w3.org/1998/Math/MathML""> <mfrac> <mrow>"
            If b <> "" Then
                x = x & "<mi>" & b & "</mi>"
            End If
            ' Closes the numerator, then opens the denominator row and the first of its two
            ' grouped rows.
            x = x & "</mrow><mrow><mrow>"
            x = x & "<mi>" & c & "</mi>"
            If d <> "" Then
                x = x & "<mi>" & d & "</mi>"
            End If
            If e <> "" Then
                ' Optional factors are joined with the &#183 operator, while d follows c directly
                ' with no operator between them.
                x = x & "<mo>&#183</mo>" & "<mi>" & e & "</mi>"
            End If
            ' y extends x with the plus term, where q and f sit together in their own row ahead of
            ' the optional g and ·h.
            Dim y As String = x & "<mo>+</mo> <mrow>" & "<mi>" & q & "</mi>" & "<mi>" & f & "</mi>" & "</mrow>"
            If g <> "" Then
                y = y & "<mi>" & g & "</mi>"
            End If
            If h <> "" Then
                y = y & "<mo>&#183</mo>" & "<mi>" & h & "</mi>"
            End If
            ' Closing the first group here and opening the second places the minus between the two
            ' groups rather than inside either one.
            y = y & "</mrow><mo>-</mo><mrow>"
            y = y & "<mi>" & i & "</mi>"
            If j <> "" Then
                y = y & "<mi>" & j & "</mi>"
            End If
            If k <> "" Then
                y = y & "<mo>&#183</mo>" & "<mi>" & k & "</mi>"
            End If
            ' z mirrors the first group's plus term, using r and l, then the optional m and ·n.
            Dim z As String = y & "<mo>+</mo> <mrow>" & "<mi>" & r & "</mi>" & "<mi>" & l & "</mi>" & "</mrow>"
            If m <> "" Then
                z = z & "<mi>" & m & "</mi>"
            End If
            If n <> "" Then
                z = z & "<mo>&#183</mo>" & "<mi>" & n & "</mi>"
            End If
            ' These two closing tags end the second group and the whole denominator, so ·s lands
            ' after the denominator but still inside the mfrac.
            z = z & "</mrow>" & "</mrow>"
            z = z & "<mo>&#183</mo>" & "<mi>" & s & "</mi>" & "</mfrac>" & "</math>"
            ' a is placed before the math element and o·p after it, both outside the MathML but in
            ' the same item text.
            Dim texts As New List(Of String) From {"<item xml:space=""preserve"">", a, z, o, "<mo>&#183</mo>", p, "</item>"}
            Formulas.Add(String.Join("", texts))
        End Sub

        ''' <summary>
        ''' Builds a MathML msup. Its base is an opening bracket, the row a·b, a plus, and an mfrac
        ''' holding the row c·d·e, a plus token and the row q f. Its exponent is g·h·i minus the row
        ''' j·k·l + m·n·o. b, d, e, h, i, k, l and n are skipped when empty.
        ''' </summary>
        Public Sub Add_ParameterParenthesesParamMergeParameterFractionExponent(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String,
                           ByRef g As String, ByRef h As String, ByRef i As String, ByRef j As String,
                           ByRef k As String, ByRef l As String, ByRef m As String, ByRef n As String, ByRef o As String, ByRef p As String, ByRef q As String)
            Dim x As String = "<math xmlns=""http://www.w3.org/1998/Math/MathML""> <msup> <mrow> <mo>[</mo>"
            x &= "<mrow>" & "<mi>" & a & "</mi>"
            If b <> "" Then
                x = x & "<mo>&#183</mo>" & "<mi>" & b & "</mi>"
            End If
            x = x & "</mrow>" & "<mo>+</mo>" & "<mrow>" & "<mfrac>" & "<mrow>" & "<mi>" & c & "</mi>"
            If d <> "" Then
                x = x & "<mo>&#183</mo>" & "<mi>" & d & "</mi>"
            End If

            If e <> "" Then
                x = x & "<mo>&#183</mo>" & "<mi>" & e & "</mi>"
            End If
            ' These closings end, in order, the q f row, the mfrac, the row around it and the
            ' whole base. The two rows opened after them start the exponent and its first group.
            x = x & "</mrow>" & "<mo>+</mo>" & "<mrow>" & "<mi>" & q & "</mi>" & "<mi>" & f & "</mi>" & "</mrow>" & "</mfrac>" & "</mrow>" & "</mrow>" & "<mrow>" & "<mrow>" & "<mi>" & g & "</mi>"
            If h <> "" Then
                x = x & "<mo>&#183</mo>" & "<mi>" & h & "</mi>"
            End If
            If i <> "" Then
                x = x & "<mo>&#183</mo>" & "<mi>" & i & "</mi>"
            End If
            ' The minus closes the first exponent group. The second group stays open to the end,
            ' so m·n·o is nested inside it.
            x = x & "</mrow>" & "<mo>-</mo>" & "<mrow>" & "<mi>" & j & "</mi>"
            If k <> "" Then
                x = x & "<mo>&#183</mo>" & "<mi>" & k & "</mi>"
            End If
            If l <> "" Then
                x = x & "<mo>&#183</mo>" & "<mi>" & l & "</mi>"
            End If
            x = x & "<mo>+</mo>" & "<mrow>" & "<mi>" & m & "</mi>"
            If n <> "" Then
                x = x & "<mo>&#183</mo>" & "<mi>" & n & "</mi>"
            End If
            ' o always gets a leading operator, so an empty n still gives m·o.
            x = x & "<mo>&#183</mo>" & "<mi>" & o & "</mi>" & "</mrow>"
            x = x & "</mrow>" & "</mrow>" & "</msup>" & "</math>"
            ' c and q appear twice, once inside the formula and again as plain text: c before the
            ' math element and p·q after it.
            Dim texts As New List(Of String) From {"<item xml:space=""preserve"">", c, x, p, "<mo>&#183</mo>", q, "</item>"}
            Formulas.Add(String.Join("", texts))
        End Sub

        ''' <summary>
        ''' a is inserted verbatim, so any markup it contains becomes part of the item.
        ''' </summary>
        Public Sub Add_SimpleText(ByRef a As String)
            Formulas.Add("<item xml:space=""preserve"">" &
                    a &
                    "</item>")

        End Sub
        ''' <summary>
        ''' Writes a=b and c=d separated by the &amp;#xD; carriage-return reference. Omitted
        ''' arguments default to the empty string, so a call with no arguments yields =&amp;#xD;=.
        ''' </summary>
        Public Sub Add_SimpleEqual(Optional ByRef a As String = "", Optional ByRef b As String = "", Optional ByRef c As String = "", Optional ByRef d As String = "")
            Formulas.Add("<item xml:space=""preserve"">" &
                    a & "=" &
                    b & "&#xD;" &
                    c & "=" &
                    d & "</item>")
        End Sub
        ''' <summary>
        ''' Writes the chain a=b*c*d=e*f=g*h as plain text, with each argument in its own position.
        ''' </summary>
        Public Sub Add_TwoParameterMultiply(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String)
            Formulas.Add("<item xml:space=""preserve"">" & a & "=" & b & "*" & c & "*" & d & "=" & e & "*" & f & "=" & g & "*" & h & "</item>")
        End Sub
        ''' <summary>
        ''' The ten-argument overload does not follow argument order: it writes a=b*c*d=e*f*i=j*g=h,
        ''' so i and j sit between f and g.
        ''' </summary>
        Public Sub Add_TwoParameterMultiply(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String, ByRef i As String, ByRef j As String)
            Formulas.Add("<item xml:space=""preserve"">" & a & "=" & b & "*" & c & "*" & d & "=" & e & "*" & f & "*" & i & "=" & j & "*" & g & "=" & h & "</item>")
        End Sub
        ''' <summary>
        ''' i, j and k are Doubles that &amp; turns into text in the current culture's number
        ''' format, so the decimal separator follows the locale. The text is a=b*c*d=e*f=g*h=i*j=k,
        ''' then l directly after k, then =m.
        ''' </summary>
        Public Sub Add_ThreeParameterMultiply(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String, ByRef i As Double, ByRef j As Double, ByRef k As Double, ByRef l As String, ByRef m As String)


            Dim soDo As String = a & "=" & b & "*" & c & "*" & d & "="
            soDo = soDo & e & "*" & f & "=" & g & "*" & h & "="
            soDo = soDo & i & "*" & j & "=" & k
            Formulas.Add("<item xml:space=""preserve"">" & soDo & l & "=" & m & "</item>")
        End Sub
        ''' <summary>
        ''' Same chain without the numeric part: a=b*c*d=e*f=g*h=i=j.
        ''' </summary>
        Public Sub Add_ThreeParameterMultiply(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String, ByRef i As String, ByRef j As String)


            Dim soDo As String = a & "=" & b & "*" & c & "*" & d & "="
            soDo = soDo & e & "*" & f & "=" & g & "*" & h & "="
            Formulas.Add("<item xml:space=""preserve"">" & soDo & i & "=" & j & "</item>")
        End Sub
    End Class

End Module
