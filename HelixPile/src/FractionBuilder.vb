' Builds TeX formula strings by concatenating caller-supplied fragments. The Add_ builders append
' each finished formula to the class's Formulas list, and the Return_FractionGeneric overloads
' hand theirs back to the caller. Optional fragments are emitted only when they differ from "",
' and Visual Basic's comparison also treats Nothing as empty. Pieces are joined through a 17-slot
' parts array whose unset slots hold Nothing and so add nothing to String.Concat. Array arguments
' are read from index 1 upward, so index 0 is never used.
Partial Module FormulaFormatting
    Partial Public Class FractionBuilder

        ''' <summary>
        ''' Emits numerator a, then a denominator group that starts with c, holds \frac{f…} and a
        ''' group starting with i that contains \frac{l…}. Each of b, d, g, j and m adds an
        ''' overlined term after its base. Each of e, h, k and n follows a bare ^, so TeX raises
        ''' only its first token unless the fragment brings its own braces. o and p form the right
        ''' side.
        ''' </summary>
        Public Sub Add_FractionTwoByTwo(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String, ByRef i As String, ByRef j As String, ByRef k As String, ByRef l As String, ByRef m As String, ByRef n As String, ByRef o As String, ByRef p As String)
            Dim s As String
            Dim parts() As String
            s = "\frac{\displaystyle " & a & ""
            If b <> "" Then
                s = s & " \hskip0.2cm\overline{\hskip0.2cm" & b & "\hskip0.2cm}"
            End If
            s = s & "}"
            s = s & "{"
            s = s & "\displaystyle " & c & ""
            If d <> "" Then
                s = s & " \hskip0.2cm\overline{\hskip0.2cm" & d & "\hskip0.2cm}"
            End If
            If e <> "" Then
                s = s & "^" & e & ""
            End If
            s = s & " \frac{\displaystyle " & f & ""
            If g <> "" Then
                s = s & " \hskip0.2cm\overline{\hskip0.2cm" & g & "\hskip0.2cm}"
            End If
            If h <> "" Then
                s = s & "^" & h & ""
            End If
            s = s & "\hskip0.2cm}"
            s = s & "{"
            s = s & "" & i & ""
            If j <> "" Then
                s = s & " \hskip0.2cm\overline{\hskip0.2cm" & j & "\hskip0.2cm}"
            End If
            If k <> "" Then
                s = s & "^" & k & ""
            End If
            s = s & "\frac{\displaystyle " & l & ""
            If m <> "" Then
                s = s & " \hskip0.2cm\overline{\hskip0.2cm" & m & "\hskip0.2cm}"
            End If
            If n <> "" Then
                s = s & "^" & n & ""
            End If
            s = s & "\hskip0.1cm}"
            s = s & "}"


            ' String.Concat reads the slots in index order, whatever order they are assigned in:
            ' "$", the body, "=", o, slots 4–14 empty, p, then the spacer. So o="2", p="" gives
            ' "$" & s & "=2\hskip0.4cm\$  ".
            ReDim parts(16)
            parts(1) = s
            parts(0) = "$"
            parts(3) = o
            parts(2) = "="
            parts(15) = p
            parts(16) = "\hskip0.4cm\$  "
            s = String.Concat(parts)
            Me.Formulas.Add(s)
        End Sub
        ''' <summary>
        ''' Emits numerator a (optionally overlined b) and a denominator \sqrt{c … + f\pi g …}. Next
        ''' comes a further brace group with \sqrt{j … + m\pi n …}, followed by a root that carries
        ''' only exponent q. Overlines d, h, k, o and exponents e, i, l, p follow their bases, and r
        ''' and s form the right side after "=".
        ''' </summary>
        Public Sub Add_FractionOneByOneMergeParTwoPowerPower(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String, ByRef i As String, ByRef j As String, ByRef k As String, ByRef l As String, ByRef m As String, ByRef n As String, ByRef o As String, ByRef p As String, ByRef q As String, ByRef r As String, ByRef s As String)
            Dim formula As String
            Dim parts() As String
            formula = "\frac{\displaystyle " & a & ""
            If b <> "" Then
                formula = formula & " \hskip0.4cm\overline{\hskip0.4cm" & b & "\hskip0.4cm}"
            End If
            formula = formula & "}"
            formula = formula & "{"
            formula = formula & "\displaystyle \sqrt{" & c & ""
            If d <> "" Then
                formula = formula & " \hskip0.4cm\overline{\hskip0.4cm" & d & "\hskip0.4cm}"
            End If
            If e <> "" Then
                formula = formula & "^" & e & ""
            End If
            formula = formula & ""
            ' A literal array joins in listing order. With f="2" and g="r" this appends
            ' "+2\pi\hskip0.1cmr\hskip0.4cm" to the formula so far.
            parts = {formula, "+", f, "\pi\hskip0.1cm", g, "\hskip0.4cm"}
            formula = String.Concat(parts)
            If h <> "" Then
                formula = formula & " \hskip0.4cm\overline{\hskip0.4cm" & h & "\hskip0.4cm}"
            End If
            If i <> "" Then
                formula = formula & "^" & i & ""
            End If
            formula = formula & "}"
            formula = formula & "}"
            formula = formula & "{"
            formula = formula & "\displaystyle \sqrt{" & j & ""
            If k <> "" Then
                formula = formula & " \hskip0.4cm\overline{\hskip0.4cm" & k & "\hskip0.4cm}"
            End If
            If l <> "" Then
                formula = formula & "^" & l & ""
            End If

            formula = formula & ""
            parts = {formula, "+", m, "\pi\hskip0.1cm", n, "\hskip0.4cm"}
            formula = String.Concat(parts)
            If o <> "" Then
                formula = formula & " \hskip0.4cm\overline{\hskip0.4cm" & o & "\hskip0.4cm}"
            End If
            If p <> "" Then
                formula = formula & "^" & p & ""
            End If
            formula = formula & "\hskip0.4cm}"

            ' This root gets no base, only an optional ^q. So with q="" it renders as
            ' \sqrt{\hskip0.1cm}.
            formula = formula & " \sqrt{" & ""
            If q <> "" Then
                formula = formula & "^" & q & ""
            End If
            formula = formula & "\hskip0.1cm}"

            formula = formula & "}"

            ' Same slot layout as Add_FractionTwoByTwo, giving "$" & formula & "=" & r & s &
            ' "\hskip0.1cm\$ ".
            ReDim parts(16)
            parts(1) = formula
            parts(0) = "$"
            parts(3) = r
            parts(2) = "="
            parts(15) = s
            parts(16) = "\hskip0.1cm\$ "
            formula = String.Concat(parts)
            Me.Formulas.Add(formula)

        End Sub
        ''' <summary>
        ''' Emits \frac with a (plus optional overlined b) as numerator, a second group from the
        ''' parallel arrays c, d, e, f, and a third group from g, h, i, j; k and l form the right
        ''' side. d's upper bound sets how many entries are read from c, e and f, and h's bound does
        ''' the same for g, i and j. Each companion array therefore needs at least that many slots,
        ''' or indexing throws IndexOutOfRangeException. A bound of 0 or an empty array leaves its
        ''' group empty.
        ''' </summary>
        Public Sub Add_FractionGeneric(ByRef a As String, ByRef b As String, ByRef c() As String, ByRef d() As String, ByRef e() As String, ByRef f() As String, ByRef g() As String, ByRef h() As String, ByRef i() As String, ByRef j() As String, ByRef k As String, ByRef l As String)
            Dim formula As String
            Dim parts() As String
            formula = "\frac{\displaystyle " & a & ""
            If b <> "" Then
                formula = formula & " \hskip0.3cm\overline{\hskip0.3cm" & b & "\hskip0.3cm}"
            End If
            formula = formula & "}"
            formula = formula & "{"
            formula = formula & "\displaystyle "
            Dim doubleRank As Integer = d.GetUpperBound(0)
            ' Each pass rebuilds formula through the parts array, so "^{" lands before everything
            ' built so far and the pair follows as d then c, then "}". With formula "X", d(1)="x"
            ' and c(1)="2" the pass yields "^{Xx2}", and a second pass wraps that again.
            For index As Integer = 1 To doubleRank Step +1
                ReDim parts(16)
                parts(1) = formula
                parts(0) = "^{"
                parts(3) = c(index)
                parts(2) = d(index)
                parts(15) = "}"
                formula = String.Concat(parts)
                If e(index) <> "" Then
                    formula = formula & " \hskip0.3cm\overline{\hskip0.3cm" & e(index) & "\hskip0.3cm}"
                End If
                ' f entries appear as upright text through \text, padded by 0.3cm on both sides.
                If f(index) <> "" Then
                    formula = formula & " \hskip0.3cm\text{" & f(index) & "} \hskip0.3cm"
                End If
            Next index
            formula = formula & "\hskip0.3cm}"
            formula = formula & "{"
            formula = formula & "\displaystyle "
            Dim doubleRank2 As Integer = h.GetUpperBound(0)
            ' Same wrapping as the first loop, driven by h's upper bound over g, h, i and j.
            For index As Integer = 1 To doubleRank2 Step +1
                ReDim parts(16)
                parts(1) = formula
                parts(0) = "^{"
                parts(3) = g(index)
                parts(2) = h(index)
                parts(15) = "}"
                formula = String.Concat(parts)
                If i(index) <> "" Then
                    formula = formula & " \hskip0.3cm\overline{\hskip0.3cm" & i(index) & "\hskip0.3cm}"
                End If
                If j(index) <> "" Then
                    formula = formula & " \hskip0.3cm\text{" & j(index) & "} \hskip0.3cm"
                End If
            Next index
            formula = formula & "\hskip0.3cm}"


            ' Slot 0 here is "\hskip0.1cm\$ " rather than "$". The result is "\hskip0.1cm\$ " &
            ' formula & "\hskip0.4cm=" & k & l & "\hskip0.1cm\$ ".
            ReDim parts(16)
            parts(1) = formula
            parts(0) = "\hskip0.1cm\$ "
            parts(3) = k
            parts(2) = "\hskip0.4cm="
            parts(15) = l
            parts(16) = "\hskip0.1cm\$ "
            formula = String.Concat(parts)
            Me.Formulas.Add(formula)

        End Sub
        ''' <summary>
        ''' Builds a plain equation: a with optional overlined b, then "=", then c(1), c(2)… joined
        ''' with no separator, then d and e as a second right side. Example: a="y", b="", c={"",
        ''' "x", "+1"}, d="3", e="" gives "$y=x+1\hskip0.5cm=3\hskip0.2cm\$ ".
        ''' </summary>
        Public Sub Add_GenericEquations(ByRef a As String, ByRef b As String, ByRef c() As String, ByRef d As String, ByRef e As String)
            Dim formula As String
            Dim parts() As String
            formula = "" & a & ""
            If b <> "" Then
                formula = formula & "\overline{\hskip0.4cm" & b & "\hskip0.4cm}"
            End If
            formula = formula & "="
            formula = formula & ""
            For index As Integer = 1 To c.GetUpperBound(0) Step +1
                formula = formula & "" & c(index) & ""
            Next index

            ReDim parts(16)
            parts(1) = formula
            parts(0) = "$"
            parts(3) = d
            parts(2) = "\hskip0.5cm="
            parts(15) = e
            parts(16) = "\hskip0.2cm\$ "
            formula = String.Concat(parts)
            Me.Formulas.Add(formula)
        End Sub
        ''' <summary>
        ''' Returns a fraction for embedding in a larger formula instead of adding it to Formulas.
        ''' The result is an optional prefix a (with overlined b), then \frac{…}{…} built from c–f
        ''' and g–j, with no \displaystyle and no dollar delimiters.
        ''' </summary>
        Public Function Return_FractionGeneric(ByRef a As String, ByRef b As String, ByRef c() As String, ByRef d() As String, ByRef e() As String, ByRef f() As String, ByRef g() As String, ByRef h() As String, ByRef i() As String, ByRef j() As String) As String
            Dim formula As String
            Dim parts() As String
            ' When a is empty, formula stays Nothing. Visual Basic's & treats Nothing as "", so
            ' the result then starts directly with "\frac{ ".
            If a <> "" Then
                formula = "" & a & ""
                If b <> "" Then
                    formula = formula & " \overline{\hskip0.4cm" & b & "\hskip0.4cm}"
                End If
                formula = formula & ""
            End If

            formula = formula & "\frac{ "
            Dim doubleRank As Integer = d.GetUpperBound(0)
            ' Slots 0 and 15 are empty, so each pass just appends d(index) then c(index). Example:
            ' a="", d={"", "x"}, c={"", "2"}, h={"", "y"}, g={"", ""}, with all e, f, i, j entries
            ' "", yields "\frac{ x2}{y}".
            For index As Integer = 1 To doubleRank Step +1
                ReDim parts(16)
                parts(1) = formula
                parts(0) = ""
                parts(3) = c(index)
                parts(2) = d(index)
                parts(15) = ""
                formula = String.Concat(parts)
                If e(index) <> "" Then
                    formula = formula & " \overline{\hskip0.4cm" & e(index) & "\hskip0.4cm}"
                End If
                If f(index) <> "" Then
                    formula = formula & " \hskip0.2cm\text{" & f(index) & "} \hskip0.2cm"
                End If
            Next index
            formula = formula & "}"
            formula = formula & "{"
            Dim doubleRank2 As Integer = h.GetUpperBound(0)
            For index As Integer = 1 To doubleRank2 Step +1
                ReDim parts(16)
                parts(1) = formula
                parts(0) = ""
                parts(3) = g(index)
                parts(2) = h(index)
                parts(15) = ""
                formula = String.Concat(parts)
                If i(index) <> "" Then
                    formula = formula & " \overline{\hskip0.4cm" & i(index) & "\hskip0.4cm}"
                End If
                If j(index) <> "" Then
                    formula = formula & " \hskip0.2cm\text{" & j(index) & "} \hskip0.2cm"
                End If
            Next index
            formula = formula & "}"
            Return formula
        End Function
        ''' <summary>
        ''' Returns a variant whose pieces depend on a and k. A non-empty a emits
        ''' \frac{\displaystyle a…}. A non-empty k opens an extra "{" before the c–f group and, at
        ''' the end, closes a group and opens one holding k. The entry groups use \displaystyle and
        ''' wider 0.4cm overline padding, and nothing is added to Formulas.
        ''' </summary>
        Public Function Return_FractionGeneric(ByRef a As String, ByRef b As String, ByRef c() As String, ByRef d() As String, ByRef e() As String, ByRef f() As String, ByRef g() As String, ByRef h() As String, ByRef i() As String, ByRef j() As String, ByRef k As String) As String
            Dim formula As String
            Dim parts() As String
            If a <> "" Then
                formula = "\frac{\displaystyle " & a & ""
                If b <> "" Then
                    formula = formula & " \hskip0.4cm\overline{\hskip0.4cm" & b & "\hskip0.4cm}"
                End If
                formula = formula & "}"
            End If
            If k <> "" Then
                formula = formula & "{"
            End If
            formula = formula & "\displaystyle "
            Dim doubleRank As Integer = d.GetUpperBound(0)
            ' "\left(" and "\right)" surround the whole text built so far, not only the current
            ' entry. With formula "P", d(1)="x", c(1)="2" a pass gives "\left(Px2\right)".
            For index As Integer = 1 To doubleRank Step +1
                ReDim parts(16)
                parts(1) = formula
                parts(0) = "\left("
                parts(3) = c(index)
                parts(2) = d(index)
                parts(15) = "\right)"
                formula = String.Concat(parts)
                If e(index) <> "" Then
                    formula = formula & " \hskip0.4cm\overline{\hskip0.4cm" & e(index) & "\hskip0.4cm}"
                End If
                If f(index) <> "" Then
                    formula = formula & " \hskip0.2cm\text{" & f(index) & "} \hskip0.2cm"
                End If
            Next index
            formula = formula & "}"
            formula = formula & "{"
            formula = formula & "\displaystyle "
            Dim doubleRank2 As Integer = h.GetUpperBound(0)
            For index As Integer = 1 To doubleRank2 Step +1
                ReDim parts(16)
                parts(1) = formula
                parts(0) = "\left("
                parts(3) = g(index)
                parts(2) = h(index)
                parts(15) = "\right)"
                formula = String.Concat(parts)
                If i(index) <> "" Then
                    formula = formula & " \hskip0.4cm\overline{\hskip0.4cm" & i(index) & "\hskip0.4cm}"
                End If
                If j(index) <> "" Then
                    formula = formula & " \hskip0.2cm\text{" & j(index) & "} \hskip0.2cm"
                End If
            Next index
            formula = formula & "}"


            ' With k="q" the returned text ends "…}}{q", with no brace after q.
            If k <> "" Then
                formula = formula & "}"
                formula = formula & "{"
                formula = formula & "" & k & ""
            End If

            Return formula
        End Function
        ''' <summary>
        ''' Forwards to the 13-argument Add_FractionSimple overload. It passes "" in positions 3, 6,
        ''' 7, 10 and 11, and maps c, d to positions 4, 5, e, f to 8, 9, and g, h to 12, 13.
        ''' </summary>
        Public Sub Add_FractionSimple(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String)
            Add_FractionSimple(a, b, "", c, d, "", "", e, f, "", "", g, h)
        End Sub
    End Class
End Module
