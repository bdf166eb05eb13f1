' Builds equation markup strings by concatenating fixed tag fragments around short text pieces
' passed in by the caller. Empty strings act as switches: an empty argument leaves out its
' optional part, such as a superscript or subscript, a radical wrapper or an extra run. Most
' methods return the finished string. The two Subs instead pass it to Formulas.Add, which is the
' only outside member the code touches. No method keeps state between calls or depends on call
' order, and although every parameter is ByRef, none of them is ever assigned, so callers'
' variables stay unchanged.
Partial Friend Module FormulaFormatting
    Partial Public Class FractionBuilder

        ''' <summary>
        ''' Builds a fraction with c and d in the numerator and g and h in the denominator, each
        ''' pair split by a fixed squared fragment, and stores the result instead of returning it. A
        ''' non-empty a adds one "&lt;msup&gt;" opener, and a second one if b is also non-empty. A
        ''' non-empty k adds a radical wrapper with degree 3. Optional e, f, i and j add colored sup
        ''' and sub runs, and l or m add an italic trailing subscript.
        ''' </summary>
        Public Sub Add_FractionSimple(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String, ByRef i As String, ByRef j As String, ByRef k As String, ByRef l As String, ByRef m As String)
            Dim str1, str, str_exponent As String
            str1 = ""
            If (a <> "") Then
                str1 = str1 + "<msup>"
                ' b is checked only inside the a branch, so a="" with b="y" adds no "<msup>" at
                ' all.
                If (b <> "") Then str1 = str1 + "<msup>"
            End If

            ' k is tested for emptiness only; this opener pairs with the closing "</mrad>" and
            ' degree written under the same test near the end.
            If (k <> "") Then
                str1 = str1 + "<mrad>"
            End If

            str1 = str1 + "<f>" + "<num>" + "<r>"

            ' The literal 2 in this fragment is placed between the c and d runs, and later between
            ' the g and h runs, so c="x" and d="y" read as x, 2, y in order.
            str_exponent = "<r>" + "<t>" + "2" + "</t>" + "</r>"

            ' Both runs carry the same color value C00000 through a w:color property inside the
            ' run properties.
            str = "<m:r>" + "<w:rPr>" + "<w:rPr>" + "<w:color w:val=" + """" + "C00000" + """" + "/>" + "</w:rPr>" + "<m:t>" + c + "</m:t>" + "</m:r>" + str_exponent + "<m:r>" + "<w:rPr>" + "<w:rPr>" + "<w:color w:val=" + """" + "C00000" + """" + "/>" + "</w:rPr>" + "<m:t>" + d + "</m:t>" + "</m:r>" + "</m:e>" + "</m:r>"

            str1 = str1 + str
            ' The superscript is appended before the subscript, and each appears only when its
            ' text is non-empty; e="" and f="1" give just the sub element after the numerator
            ' core.
            If (e <> "") Then str1 = str1 + "<sup>" + "<r>" + "<rPr>" + "<color w:val=" + """" + "C00000" + """" + "/>" + "</rPr>" + "<t>" + e + "</t>" + "</r>" + "</sup>"
            If (f <> "") Then str1 = str1 + "<sub>" + "<r>" + "<rPr>" + "<color w:val=" + """" + "C00000" + """" + "/>" + "</rPr>" + "<t>" + f + "</t>" + "</r>" + "</sub>"
            ' The numerator closes and the denominator opens back to back, with no separator
            ' between them.
            str1 = str1 + "</num>"
            str1 = str1 + "<den>"


            ' The denominator repeats the numerator layout with g and h, reusing the same exponent
            ' fragment.
            str = "<m:r>" + "<w:rPr>" + "<w:rPr>" + "<w:color w:val=" + """" + "C00000" + """" + "/>" + "</w:rPr>" + "<m:t>" + g + "</m:t>" + "</m:r>" + str_exponent + "<m:r>" + "<w:rPr>" + "<w:rPr>" + "<w:color w:val=" + """" + "C00000" + """" + "/>" + "</w:rPr>" + "<m:t>" + h + "</m:t>" + "</m:r>"
            str1 = str1 + str
            If (i <> "") Then str1 = str1 + "<sup>" + "<r>" + "<rPr>" + "<color w:val=" + """" + "C00000" + """" + "/>" + "</rPr>" + "<t>" + i + "</t>" + "</r>" + "</sup>"
            If (j <> "") Then str1 = str1 + "<sub>" + "<r>" + "<rPr>" + "<color w:val=" + """" + "C00000" + """" + "/>" + "</rPr>" + "<t>" + j + "</t>" + "</r>" + "</sub>"
            str1 = str1 + "</den>" + "</f>"
            ' This is the same k test as the opener, so the radical tags are either both written
            ' or both left out.
            If (k <> "") Then
                str1 = str1 + "</mrad>" + "<deg>" + "<r>" + "<t>" + "3" + "</t>" + "</r>" + "</deg>"
            End If
            ' VB's Or evaluates both comparisons, and both runs are written whenever either text
            ' is set; l="n" with m="" still emits a second italic run with empty text.
            If (l <> "" Or m <> "") Then str1 = str1 + "<sub>" + "<r>" + "<rPr>" + "<i/>" + "</rPr>" + "<t>" + l + "</t>" + "</r>" + "<r>" + "<rPr>" + "<i/>" + "</rPr>" + "<t>" + m + "</t>" + "</r>" + "</sub>"
            str1 = str1 + "</m:oMath>"
            ' The string is handed to Formulas.Add, and the Sub returns nothing to the caller.
            Formulas.Add(str1)
        End Sub
        ''' <summary>
        ''' Returns the same numerator and denominator layout as Add_FractionSimple, but with
        ''' m:-prefixed fraction tags and an m:sSup exponent element. It has no l and m group and no
        ''' closing math tag, and the caller receives the string directly.
        ''' </summary>
        Public Function Return_FractionSimple(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String, ByRef i As String, ByRef j As String, ByRef k As String) As String
            ' str1 is not given a starting value, so when a is empty it is still Nothing at the
            ' first concatenation; VB's + on strings treats Nothing as an empty string, so the
            ' result then starts with the k or fraction tags.
            Dim str1, str, str_exponent As String
            If (a <> "") Then
                str1 = "<msup>"
                If (b <> "") Then str1 = str1 + "<msup>"
            End If

            If (k <> "") Then
                str1 = str1 + "<mrad>"
            End If


            str1 = str1 + "<m:f>" + "<m:num>" + "<m:r>"

            ' The superscript's base run holds an empty text element, so only the raised 2 carries
            ' content; it sits between the c and d runs.
            str_exponent = "<m:sSup>" + "<m:e>" + "<m:r>" + "<m:t>" + ""
            str_exponent = str_exponent + "</m:t>" + "</m:r>" + "</m:e>" + "<m:sup>" + "<m:r>" + "<m:t>" + "2" + "</m:t>" + "</m:r>" + "</m:sup>" + "</m:sSup>"
            str = "<m:r>" + "<w:rPr>" + "<w:rPr>" + "<w:color w:val=" + """" + "C00000" + """" + "/>" + "</w:rPr>" + "<m:t>" + c + "</m:t>" + "</m:r>" + str_exponent + "<m:r>" + "<w:rPr>" + "<w:rPr>" + "<w:color w:val=" + """" + "C00000" + """" + "/>" + "</w:rPr>" + "<m:t>" + d + "</m:t>" + "</m:r>" + "</m:e>" + "</m:r>"

            str1 = str1 + str
            If (e <> "") Then str1 = str1 + "<sup>" + "<r>" + "<rPr>" + "<color w:val=" + """" + "C00000" + """" + "/>" + "</rPr>" + "<t>" + e + "</t>" + "</r>" + "</sup>"
            If (f <> "") Then str1 = str1 + "<sub>" + "<r>" + "<rPr>" + "<color w:val=" + """" + "C00000" + """" + "/>" + "</rPr>" + "<t>" + f + "</t>" + "</r>" + "</sub>"

            str1 = str1 + "</m:num>"
            str1 = str1 + "<m:den>"

            ' The exponent fragment is rebuilt identically for the denominator, so g and h
            ' surround the same raised 2.
            str_exponent = "<m:sSup>" + "<m:e>" + "<m:r>" + "<m:t>" + ""
            str_exponent = str_exponent + "</m:t>" + "</m:r>" + "</m:e>" + "<m:sup>" + "<m:r>" + "<m:t>" + "2" + "</m:t>" + "</m:r>" + "</m:sup>" + "</m:sSup>"
            str = "<m:r>" + "<w:rPr>" + "<w:rPr>" + "<w:color w:val=" + """" + "C00000" + """" + "/>" + "</w:rPr>" + "<m:t>" + g + "</m:t>" + "</m:r>" + str_exponent + "<m:r>" + "<w:rPr>" + "<w:rPr>" + "<w:color w:val=" + """" + "C00000" + """" + "/>" + "</w:rPr>" + "<m:t>" + h + "</m:t>" + "</m:r>"
            str1 = str1 + str
            If (i <> "") Then str1 = str1 + "<sup>" + "<r>" + "<rPr>" + "<color w:val=" + """" + "C00000" + """" + "/>" + "</rPr>" + "<t>" + i + "</t>" + "</r>" + "</sup>"
            If (j <> "") Then str1 = str1 + "<sub>" + "<r>" + "<rPr>" + "<color w:val=" + """" + "C00000" + """" + "/>" + "</rPr>" + "<t>" + j + "</t>" + "</r>" + "</sub>"
            str1 = str1 + "</m:den>" + "</m:f>"
            ' Mirrors the k opener above; k="r" wraps the whole fraction and appends a degree of
            ' 3.
            If (k <> "") Then
                str1 = str1 + "</mrad>" + "<deg>" + "<r>" + "<t>" + "3" + "</t>" + "</r>" + "</deg>"
            End If
            Return str1
        End Function

        ''' <summary>
        ''' Chooses one of two layouts by a. With a non-empty a, it writes two "&lt;msup&gt;"
        ''' openers and a fraction a over b, followed by a literal 2 run, with d as a superscript
        ''' and c and e as optional subscripts. With a empty, it writes b over d; for example,
        ''' b="x", c="1", d="y" and e="" give
        ''' "&lt;f&gt;&lt;num&gt;&lt;r&gt;&lt;t&gt;x&lt;/t&gt;&lt;/r&gt;&lt;sub&gt;&lt;r&gt;&lt;t&gt;1&lt;/t&gt;&lt;/r&gt;&lt;/sub&gt;&lt;/num&gt;&lt;den&gt;&lt;r&gt;&lt;t&gt;y&lt;/t&gt;&lt;/r&gt;&lt;/den&gt;&lt;/f&gt;".
        ''' </summary>
        Public Function Return_TwoParameterFraction(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String) As String
            ' The function name serves as the accumulator, and its last assigned value becomes the
            ' return value.
            Return_TwoParameterFraction = ""
            If (a <> "") Then
                Return_TwoParameterFraction = Return_TwoParameterFraction + "<msup>" + "<msup>"
                Return_TwoParameterFraction = Return_TwoParameterFraction + "<f>" + "<num>" + "<r>" + "<t>" + a + "</t>" + "</r>" + "</num>" + "<den>" + "<r>" + "<t>" + b + "</t>" + "</r>"
                If (c <> "") Then Return_TwoParameterFraction = Return_TwoParameterFraction + "<sub>" + "<r>" + "<t>" + c + "</t>" + "</r>" + "</sub>"
                ' In the a branch, the literal 2 is appended inside the denominator after b and
                ' its optional subscript.
                Return_TwoParameterFraction = Return_TwoParameterFraction + "<r>" + "<t>" + "2</t><r>"
                Return_TwoParameterFraction = Return_TwoParameterFraction + "</den>" + "</f>" + "</msup>" + "<sup>" + "<r>" + "<t>" + d + "</t>" + "</r>"
                If (e <> "") Then Return_TwoParameterFraction = Return_TwoParameterFraction + "<sub>" + "<r>" + "<t>" + e + "</t>" + "</r>" + "</sub>"
                ' The a branch ends with an empty "<sup/>" element and one closing "</msup>".
                Return_TwoParameterFraction = Return_TwoParameterFraction + "<sup/>" + "</msup>"
            Else
                Return_TwoParameterFraction = Return_TwoParameterFraction + "<f>" + "<num>" + "<r>" + "<t>" + b + "</t>" + "</r>"
                If (c <> "") Then Return_TwoParameterFraction = Return_TwoParameterFraction + "<sub>" + "<r>" + "<t>" + c + "</t>" + "</r>" + "</sub>"
                Return_TwoParameterFraction = Return_TwoParameterFraction + "</num>" + "<den>" + "<r>" + "<t>" + d + "</t>" + "</r>"
                If (e <> "") Then Return_TwoParameterFraction = Return_TwoParameterFraction + "<sub>" + "<r>" + "<t>" + e + "</t>" + "</r>" + "</sub>"
                Return_TwoParameterFraction = Return_TwoParameterFraction + "</den>" + "</f>"
            End If

        End Function
        ''' <summary>
        ''' Wraps runs a, b, c and d in an m:d delimiter, then an empty m:sup, then an m:e holding a
        ''' fraction of e and f over g and h. a, c, f and h are optional extra runs, while b, d, e
        ''' and g are written even when empty. A non-empty i adds a superscript after the closing
        ''' delimiter.
        ''' </summary>
        Public Function Return_OneParameterMergeTwoParameterFraction(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String, ByRef i As String) As String
            Return_OneParameterMergeTwoParameterFraction = "<m:d>" + "<m:e>"
            If (a <> "") Then Return_OneParameterMergeTwoParameterFraction = Return_OneParameterMergeTwoParameterFraction + "<m:r>" + "<m:t>" + a + "</m:t>" + "</m:r>"
            Return_OneParameterMergeTwoParameterFraction = Return_OneParameterMergeTwoParameterFraction + "<m:r>" + "<m:t>" + b + "</m:t>" + "</m:r>"
            If (c <> "") Then Return_OneParameterMergeTwoParameterFraction = Return_OneParameterMergeTwoParameterFraction + "<m:r>" + "<m:t>" + c + "</m:t>" + "</m:r>"
            Return_OneParameterMergeTwoParameterFraction = Return_OneParameterMergeTwoParameterFraction + "<m:r>" + "<m:t>" + d + "</m:t>" + "</m:r>" + "</m:e>"
            Return_OneParameterMergeTwoParameterFraction = Return_OneParameterMergeTwoParameterFraction + "<m:sup/>" + "<m:e>" + "<m:f>" + "<m:num>" + "<m:r>"
            Return_OneParameterMergeTwoParameterFraction = Return_OneParameterMergeTwoParameterFraction + "<m:t>" + e + "</m:t>" + "</m:r>"
            If (f <> "") Then Return_OneParameterMergeTwoParameterFraction = Return_OneParameterMergeTwoParameterFraction + "<m:r>" + "<m:t>" + f + "</m:t>" + "</m:r>"
            Return_OneParameterMergeTwoParameterFraction = Return_OneParameterMergeTwoParameterFraction + "</m:num>" + "<m:den>" + "<m:r>"
            Return_OneParameterMergeTwoParameterFraction = Return_OneParameterMergeTwoParameterFraction + "<m:t>" + g + "</m:t>" + "</m:r>"
            If (h <> "") Then Return_OneParameterMergeTwoParameterFraction = Return_OneParameterMergeTwoParameterFraction + "<m:r>" + "<m:t>" + h + "</m:t>" + "</m:r>"
            Return_OneParameterMergeTwoParameterFraction = Return_OneParameterMergeTwoParameterFraction + "</m:den>" + "</m:f>" + "</m:e>" + "</m:d>"
            ' Because i is appended after "</m:d>", it attaches outside the delimited group.
            If (i <> "") Then Return_OneParameterMergeTwoParameterFraction = Return_OneParameterMergeTwoParameterFraction + "<m:sup>" + "<m:r>" + "<m:t>" + i + "</m:t>" + "</m:r>" + "</m:sup>"


        End Function

        ''' <summary>
        ''' This ten-argument overload is picked over the nine-argument one by argument count. It
        ''' uses MathML-style names such as mfenced, mi and mfrac instead of the m: prefix.
        ''' </summary>
        Public Function Return_OneParameterMergeTwoParameterFraction(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String, ByRef i As String, ByRef j As String) As String
            Return_OneParameterMergeTwoParameterFraction = "<msup>" + "<msup>" + "<mfenced>" + "<mrow>"
            ' A non-empty a opens an msub and starts it with a; b and the optional c follow as
            ' further mi elements.
            If (a <> "") Then Return_OneParameterMergeTwoParameterFraction = Return_OneParameterMergeTwoParameterFraction + "<msub>" + "<mi>" + a + "</mi>"
            Return_OneParameterMergeTwoParameterFraction = Return_OneParameterMergeTwoParameterFraction + "<mi>" + b + "</mi>"
            If (c <> "") Then Return_OneParameterMergeTwoParameterFraction = Return_OneParameterMergeTwoParameterFraction + "<mi>" + c + "</mi>"
            ' A non-empty j writes a closing "</msub>" whether or not a opened one, followed by j
            ' as an mi element.
            If (j <> "") Then Return_OneParameterMergeTwoParameterFraction = Return_OneParameterMergeTwoParameterFraction + "</msub>" + "<mi>" + j + "</mi>"
            Return_OneParameterMergeTwoParameterFraction = Return_OneParameterMergeTwoParameterFraction + "<msub>" + "<mi>" + d + "</mi>"
            ' The first fenced group closes here and a second fenced group opens, holding a
            ' fraction whose numerator starts with e.
            Return_OneParameterMergeTwoParameterFraction = Return_OneParameterMergeTwoParameterFraction + "</mrow>" + "</mfenced>" + "</msub>" + "<mfenced>" + "<mrow>" + "<mfrac>" + "<mrow>" + "<msub>"
            Return_OneParameterMergeTwoParameterFraction = Return_OneParameterMergeTwoParameterFraction + "<mi>" + e + "</mi>"
            If (f <> "") Then Return_OneParameterMergeTwoParameterFraction = Return_OneParameterMergeTwoParameterFraction + "<mi>" + f + "</mi>"
            Return_OneParameterMergeTwoParameterFraction = Return_OneParameterMergeTwoParameterFraction + "</mrow>" + "<mrow>" + "<msub>"
            Return_OneParameterMergeTwoParameterFraction = Return_OneParameterMergeTwoParameterFraction + "<mi>" + g + "</mi>"
            If (h <> "") Then Return_OneParameterMergeTwoParameterFraction = Return_OneParameterMergeTwoParameterFraction + "<mi>" + h + "</mi>"
            Return_OneParameterMergeTwoParameterFraction = Return_OneParameterMergeTwoParameterFraction + "</mrow>" + "</mfrac>" + "</mrow>" + "</mfenced>" + "</msup>"
            ' A non-empty i appends a trailing "<msup>" and i's mi element.
            If (i <> "") Then Return_OneParameterMergeTwoParameterFraction = Return_OneParameterMergeTwoParameterFraction + "<msup>" + "<mi>" + i + "</mi>"
        End Function
        ''' <summary>
        ''' Declared without an As clause, so VB gives the function an Object result holding the
        ''' built string. It writes a as a superscript, an optional b and c subscript, and a
        ''' numerator d with optional e and f. It stops right after "&lt;m:den&gt;", with no
        ''' denominator content written here.
        ''' </summary>
        Public Function Return_TwoParameterFractionExtended(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String)
            Return_TwoParameterFractionExtended = "<m:sup>" + "<m:r>" + "<m:t>" + a + "</m:t>" + "</m:r></m:sup>"
            If (b <> "") Then Return_TwoParameterFractionExtended = Return_TwoParameterFractionExtended + "<m:sub>" + "<m:r>" + "<m:t>" + b + "</m:t>" + "</m:r>"
            ' c's branch writes the closing "</m:sub></m:sSub>" tags, so they appear only when c
            ' is non-empty, even if b opened the sub.
            If (c <> "") Then Return_TwoParameterFractionExtended = Return_TwoParameterFractionExtended + "<m:r>" + "<m:t>" + c + "</m:t>" + "</m:r></m:sub></m:sSub>"
            Return_TwoParameterFractionExtended = Return_TwoParameterFractionExtended + "<m:f><m:num><m:r>" + "<m:t>" + d + "</m:t></m:r>"
            If (e <> "") Then Return_TwoParameterFractionExtended = Return_TwoParameterFractionExtended + "<m:sub><m:r>" + "<m:t>" + e + "</m:t></m:r>"
            If (f <> "") Then Return_TwoParameterFractionExtended = Return_TwoParameterFractionExtended + "<m:r>" + "<m:t>" + f + "</m:t></m:r></m:sub>"
            Return_TwoParameterFractionExtended = Return_TwoParameterFractionExtended + "</m:num><m:den>"
        End Function
        ''' <summary>
        ''' Writes a as a superscript, then a fraction with d over g; b and c, e and f, and h and i
        ''' add nested subscripts. The closing "&lt;/m:num&gt;" is written only in the f branch, and
        ''' "&lt;/m:den&gt;&lt;/m:f&gt;" only in the i branch. For example, a="x", d="1" and g="2"
        ''' with the rest empty give
        ''' "&lt;m:sup&gt;&lt;m:r&gt;&lt;m:t&gt;x&lt;/m:t&gt;&lt;/m:r&gt;&lt;/m:sup&gt;&lt;m:f&gt;&lt;m:num&gt;&lt;m:r&gt;&lt;m:t&gt;1&lt;/m:t&gt;&lt;/m:r&gt;&lt;m:den&gt;&lt;m:r&gt;&lt;m:t&gt;2&lt;/m:t&gt;&lt;/m:r&gt;".
        ''' </summary>
        Public Function Return_FractionOneByTwo(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String, ByRef i As String) As String
            Return_FractionOneByTwo = "<m:sup>" + "<m:r>" + "<m:t>" + a + "</m:t></m:r></m:sup>"
            If (b <> "") Then Return_FractionOneByTwo = Return_FractionOneByTwo + "<m:sub><m:r><m:t>" + b + "</m:t></m:r>"
            If (c <> "") Then Return_FractionOneByTwo = Return_FractionOneByTwo + "<m:sub><m:r><m:t>" + c + "</m:t></m:r></m:sub></m:sub></m:sup>"
            Return_FractionOneByTwo = Return_FractionOneByTwo + "<m:f><m:num><m:r><m:t>" + d + "</m:t></m:r>"
            If (e <> "") Then Return_FractionOneByTwo = Return_FractionOneByTwo + "<m:sub><m:r><m:t>" + e + "</m:t></m:r>"
            If (f <> "") Then Return_FractionOneByTwo = Return_FractionOneByTwo + "<m:sub><m:sub><m:r><m:t>" + f + "</m:t></m:r></m:sub></m:sub></m:num>"
            Return_FractionOneByTwo = Return_FractionOneByTwo + "<m:den><m:r><m:t>" + g + "</m:t></m:r>"
            If (h <> "") Then Return_FractionOneByTwo = Return_FractionOneByTwo + "<m:sub><m:r><m:t>" + h + "</m:t></m:r>"
            If (i <> "") Then Return_FractionOneByTwo = Return_FractionOneByTwo + "<m:sub><m:sub><m:r><m:t>" + i + "</m:t></m:r></m:sub></m:sub></m:den></m:f>"
        End Function
        ''' <summary>
        ''' Returns an m:sup holding a, with b and c as optional nested subscripts; a="x" with b and
        ''' c empty gives
        ''' "&lt;m:sup&gt;&lt;m:r&gt;&lt;m:t&gt;x&lt;/m:t&gt;&lt;/m:r&gt;&lt;/m:sup&gt;".
        ''' </summary>
        Public Function Return_OneParameter(ByRef a As String, ByRef b As String, ByRef c As String) As String
            Return_OneParameter = "<m:sup>"
            Return_OneParameter = Return_OneParameter + "<m:r>" + "<m:t>" + a + "</m:t></m:r>"
            If (b <> "") Then Return_OneParameter = Return_OneParameter + "<m:sub><m:r><m:t>" + b + "</m:t></m:r>"
            ' The double "</m:sub></m:sub>" close is written only when c is non-empty; the final
            ' "</m:sup>" is always appended.
            If (c <> "") Then Return_OneParameter = Return_OneParameter + "<m:sub><m:r><m:t>" + c + "</m:t></m:r></m:sub></m:sub>"
            Return_OneParameter = Return_OneParameter + "</m:sup>"
        End Function

        ''' <summary>
        ''' Builds two m:sSup groups, a raised to c and f raised to h, with a d run between them,
        ''' and passes the result to Formulas.Add. b, e and g are optional subscripts.
        ''' </summary>
        Public Sub Add_OneParameterPlusTwoParameterFraction(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String, ByRef i As String)
            Dim ssum As String
            ' a's text element is left open here, so b's subscript, when present, is written
            ' before a's closing text and run tags.
            ssum = "<m:sSup>" + "<m:e>" + "<m:r>" + "<m:t>" + a
            If (b <> "") Then ssum = ssum + "<m:sub>" + "<m:r>" + "<m:t>" + b + "</m:t>" + "</m:r>"
            ' c is placed in a text element directly under m:sup, without a surrounding m:r run.
            ssum = ssum + "</m:t>" + "</m:r>" + "</m:e>" + "<m:sup>" + "<m:t>" + c + "</m:t>" + "</m:sSup>"

            ssum = ssum + "<m:r>" + "<m:t>" + d + "</m:t>" + "</m:r>"
            If (e <> "") Then ssum = ssum + "<m:sub>" + "<m:r>" + "<m:t>" + e + "</m:t>" + "</m:r>" + "</m:sub>"
            ' The second group follows the same open-text pattern as the first, with g's subscript
            ' written before f's closing text tag.
            ssum = ssum + "<m:sSup>" + "<m:e>" + "<m:r>" + "<m:t>" + f
            If (g <> "") Then ssum = ssum + "<m:sub>" + "<m:r>" + "<m:t>" + g + "</m:t>" + "</m:r>" + "</m:sub>"
            ssum = ssum + "</m:t>" + "</m:r>" + "</m:e>" + "<m:sup>" + "<m:r>" + "<m:t>" + h + "</m:t>" + "</m:r>" + "</m:sup>" + "</m:sSup>"
            Formulas.Add(ssum)
        End Sub

    End Class
End Module
