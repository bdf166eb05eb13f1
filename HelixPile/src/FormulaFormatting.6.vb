' Builds formula markup by joining caller-supplied text pieces into nested <Math> elements, and
' appends each finished string to Formulas. Each method emits one fixed layout in a set order:
' leading operands, a slash separator, further operands, then a superscript, power or root section
' whose font size comes from a parameter. Most methods skip an optional piece when it equals the
' empty string, so callers choose which elements appear by passing "". The methods share no state
' besides Formulas, and none of them reassigns its ByRef parameters.
Partial Module FormulaFormatting
    Partial Public Class FractionBuilder

        ''' <summary>
        ''' The Doubles k, l, n and m are turned into text by concatenation, so their format follows
        ''' the current culture. l is written only when e is non-empty and m only when h is
        ''' non-empty, so these numbers depend on those strings and not on their own values. The
        ''' Integer o sets the font size in both superscript styles and in the root style.
        ''' </summary>
        Public Sub Add_TwoParameterFractionExtendedWithRoot(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String, ByRef i As String, ByRef j As String, ByRef k As Double, ByRef l As Double, ByRef m As Double, ByRef n As Double, ByRef o As Integer)
            ' Math Digit Sign P2
            Dim str As String = "<Math>" & a & "</Math>"
            If b <> "" Then
                str &= "<Math>" & b & "</Math>"
            End If
            str &= "<Math> / </Math>"
            ' The style text is a literal with spaces around the hyphens and no unit after o, so o
            ' = 12 gives "vertical - align: super; font - size: 12".
            str &= "<Math style=""vertical - align: super; font - size: " & o & """>"
            str &= "<Math>" & c & "</Math>"
            If d <> "" Then
                str &= "<Math>" & d & "</Math>"
            End If
            If e <> "" Then
                str &= "<Math>" & e & "</Math>"
            End If
            str &= "</Math>"
            str &= "<Math extract-mode=""str2phr"">" & f & "</Math>"

            If g <> "" Then
                str &= "<Math>" & g & "</Math>"
            End If
            If h <> "" Then
                str &= "<Math>" & h & "</Math>"
            End If
            str &= "</Math><Math> / </Math>"
            str &= "<Math style=""vertical - align: super; font - size: " & o & """>"
            ' The second superscript mirrors the first. k takes the place of c, l is guarded by e,
            ' and n sits in the extract-mode element where f was.
            str &= "<Math>" & k & "</Math>"
            If e <> "" Then
                str &= "<Math>" & l & "</Math>"
            End If
            str &= "</Math>"
            str &= "<Math extract-mode=""str2phr"">" & n & "</Math>"

            If h <> "" Then
                str &= "<Math>" & m & "</Math>"
            End If
            str &= "</Math>"
            ' Math Root Rotation P3 ()
            str &= "<Math><Math roadex = ""root"">" & "<Math rotation>350</Math>"
            str &= "<Math style=""font - size: " & o & """>"
            str &= "<Math>" & i & "</Math>"
            str &= "</Math><Math>" & j & "</Math>"
            str &= "</Math>"
            Formulas.Add(str)
        End Sub

        ''' <summary>
        ''' Every parameter is a String, so m carries the superscript font size as text. The output
        ''' is a, b, c to h, and a group opened with j, followed by the superscript n.
        ''' </summary>
        Public Sub Add_ParenthesesTwoParameterFractionMergeParameterParPower(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String, ByRef i As String, ByRef j As String, ByRef k As String, ByRef l As String, ByRef m As String, ByRef n As String)
            'Math Digit Parentheses Sign None P2
            Dim str As String = "<Math>(" & a & "</Math>"
            If b <> "" Then
                str &= "<Math>" & b & "</Math>"
            End If
            str &= "<Math>)</Math>"
            str &= "<Math> / </Math>"
            str &= "<Math>" & c & "</Math>"
            If d <> "" Then
                str &= "<Math>" & d & "</Math>"
            End If
            If e <> "" Then
                str &= "<Math>" & e & "</Math>"
            End If
            str &= "<Math>" & f & "</Math>"
            If g <> "" Then
                str &= "<Math>" & g & "</Math>"
            End If
            If h <> "" Then
                str &= "<Math>" & h & "</Math>"
            End If
            str &= "<Math>)</Math>"
            ' Math Digit Par ^ Sign None P2 ()
            str &= "<Math>" & i & "</Math><Math>(" & j & "</Math>"
            If k <> "" Then
                str &= "<Math>" & k & "</Math>"
            End If
            str &= "<Math> / </Math>"
            If l <> "" Then
                str &= "<Math>" & l & "</Math>"
            End If
            ' Math Par P2
            str &= "<Math>)</Math></Math>"
            str &= "<Math style=""vertical - align : super;font - size:" & m & """>"
            str &= "<Math>" & n & "</Math>"
            str &= "</Math>"

            Formulas.Add(str)
        End Sub

        ''' <summary>
        ''' A prime mark is written before each closing parenthesis. Font size is taken twice: i
        ''' sizes the element that wraps the power group, and m sizes its superscript.
        ''' </summary>
        Public Sub Add_ParenthesesTwoParameterFractionMergeOneParameterPower(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String, ByRef i As String, ByRef j As String, ByRef k As String, ByRef l As String, ByRef m As String, ByRef n As String)
            ' Math Digit Parentheses Prime Sign None P2 ()
            Dim str As String = "<Math>(<Math>" & a & "</Math>"
            If b <> "" Then
                str &= "<Math>" & b & "</Math>"
            End If
            ' This slash is bare text between elements rather than a wrapped " / " element.
            str &= "<Math>'</Math><Math>)</Math> / "
            ' Math Digit Parentheses Sign None P2 ()
            str &= "<Math>(<Math>" & c & "</Math>"
            If d <> "" Then
                str &= "<Math>" & d & "</Math>"
            End If
            If e <> "" Then
                str &= "<Math>" & e & "</Math>"
            End If
            str &= "<Math>" & f & "</Math>"
            If g <> "" Then
                str &= "<Math>" & g & "</Math>"
            End If
            If h <> "" Then
                str &= "<Math>" & h & "</Math>"
            End If
            str &= "<Math>)</Math>"
            ' Math Digit Par ^ Sign None P2 ()
            str &= "<Math style=""font - size:" & i & """><Math>" & j & "</Math><Math>(<Math>" & k & "</Math>"
            If l <> "" Then
                str &= "<Math>" & l & "</Math>"
            End If
            str &= "<Math>'</Math><Math>)</Math>"
            'Math Ord P3
            str &= "<Math style=""vertical - align: super; font - size: "
            str &= "" & m & """>"
            str &= "<Math>" & n & "</Math>"
            str &= "</Math>"
            str &= "</Math>"
            str &= "</Math>"
            Formulas.Add(str)
        End Sub

        ''' <summary>
        ''' a, c and e each begin an element, with b, d and f as optional additions after them. A
        ''' caret separates a and c, and g, h, an equals sign and the result i follow the slash.
        ''' </summary>
        Public Sub Add_ParenthesesTwoParameterFractionExternalPower(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String, ByRef i As String)

            ' Math Digit Pow Sign None 
            Dim str As String = "<Math>" & a
            If b <> "" Then
                str &= "<Math>" & b & "</Math>"
            End If
            str &= "<Math>^</Math>"
            str &= "<Math>" & c
            If d <> "" Then
                str &= "<Math>" & d & "</Math>"
            End If
            str &= "<Math>" & e
            If f <> "" Then
                str &= "<Math>" & f & "</Math>"
            End If
            str &= "<Math> / </Math>"
            ' Math Par
            str &= "<Math>" & g & "</Math>"
            str &= "<Math>" & h & "</Math>"
            str &= "<Math> = </Math>"
            str &= "<Math>" & i & "</Math>"
            str &= "</Math>"
            Formulas.Add(str)
        End Sub

        Public Sub Add_OperatorTwoParameterFractionCommaValue(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String, ByRef i As String, ByRef j As String)
            ' Nothing is optional here, so an empty argument still yields an empty <Math></Math>
            ' element. The order is a, b, slash, c, a parenthesis, d to g, the superscript i sized
            ' by h, the closing parenthesis, then j.
            Formulas.Add("<Math>" & a & "<Math>" & b & "</Math>" & "<Math>/</Math>" & "<Math>" & c & "</Math><Math>(</Math>" & "<Math>" & d & "</Math>" & "<Math>" & e & "</Math><Math>" & f & "</Math><Math>" & g & "</Math><Math style=""vertical - align : super; font - size: " & h & """><Math>" & i & "</Math></Math><Math>)</Math><Math>" & j & "</Math></Math>")
        End Sub
    End Class
End Module
