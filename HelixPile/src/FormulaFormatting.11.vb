Partial Module FormulaFormatting
    ' Factor the ACI branch of the shear wall longitudinal steel (ShearDesign.2) multiplies the
    ' required area by; guess 1: ACI takes the area as computed, no file gives another value.
    Public Const AciAsFactor As Double = 1.0
    Partial Public Class FractionBuilder

        ' thiết lập chuổi ký tự đọc được của công thức gồm 2 + mẫu số

        ' gồm 3 số hạng
        Public Sub Add_ThreeFractionsAddSubtract(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As Integer,
                                                 ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String, ByRef i As String,
                                                 ByRef j As String, ByRef k As String, ByRef l As String, ByRef m As String, ByRef n As String,
                                                 ByRef o As String, ByRef p As String, ByRef q As String, ByRef r As String, ByRef s As String,
                                                 ByRef t As String, ByRef u As String, ByRef v As String, ByRef w As String, ByRef x As String,
                                                 ByRef y As String, ByRef z As String, ByRef aa As String, ByRef ab As String)

            ' Builds one formula string from the arguments and appends it to Formulas. Required
            ' pieces a, e, h, k, l, m, p, s, t, u, x, aa and ab are always inserted, even when
            ' empty, while b, f, g, i, j, n, o, q, r, v, w, y and z add their wrapped piece only
            ' when non-empty. No argument is assigned, so ByRef leaves the caller's variables
            ' unchanged.
            Dim d1 As String = "<..(" & a & ")"
            If b <> "" Then d1 = d1 & "<..^" & b & ")"
            ' minus stays Nothing unless c is exactly "-"; & treats Nothing as an empty string, so
            ' any other c, including "+", adds no sign.
            Dim minus As String
            If c = "-" Then
                minus = "-"
            End If
            d1 = d1 & "<..)/2><..^" & minus & ")"
            d1 = d1 & "<..<sup>{"
            ' d is an Integer that & turns into its decimal text, so 3 is written as 3.
            d1 = d1 & "<.." & d & "<..}" & e & ")"
            If f <> "" Then d1 = d1 & "<..^" & f & ")"
            If g <> "" Then d1 = d1 & "<..&plusmn;" & g & ")"
            d1 = d1 & "<.."
            d1 = d1 & ") + <..(" & h & ")"
            If i <> "" Then d1 = d1 & "<..^" & i & ")"
            If j <> "" Then d1 = d1 & "<..&plusmn;" & j & ")"
            d1 = d1 & "<.."
            d1 = d1 & ")^2 - <..(" & k & ")"
            d1 = d1 & "<..<sup>{"
            d1 = d1 & "<.." & l & "<..}" & m & ")"
            If n <> "" Then d1 = d1 & "<..^" & n & ")"
            If o <> "" Then d1 = d1 & "<..&plusmn;" & o & ")"
            d1 = d1 & "<.."
            d1 = d1 & ") + <..(" & p & ")"
            If q <> "" Then d1 = d1 & "<..^" & q & ")"
            If r <> "" Then d1 = d1 & "<..&plusmn;" & r & ")"
            d1 = d1 & "<.."
            d1 = d1 & ")^2 - <..(" & s & ")"
            d1 = d1 & "<..<sup>{"
            d1 = d1 & "<.." & t & "<..}" & u & ")"
            If v <> "" Then d1 = d1 & "<..^" & v & ")"
            If w <> "" Then d1 = d1 & "<..&plusmn;" & w & ")"
            d1 = d1 & "<.."
            d1 = d1 & ") + <..(" & x & ")"
            If y <> "" Then d1 = d1 & "<..^" & y & ")"
            If z <> "" Then d1 = d1 & "<..&plusmn;" & z & ")"
            d1 = d1 & "<.."
            ' aa and ab end the string, joined by a hyphen; aa = 1 and ab = 2 place 1-2.
            d1 = d1 & "<..<..<Mn" & aa & "-" & ab & "><.."
            Formulas.Add(d1)

        End Sub
        ' 2 số hạng
        Public Sub Add_TwoFractionsAddSubtract(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As Integer,
                                               ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String, ByRef i As String,
                                               ByRef j As String, ByRef k As String, ByRef l As String, ByRef m As String, ByRef n As String,
                                               ByRef o As String, ByRef p As String, ByRef q As String, ByRef r As String, ByRef s As String, ByRef t As String)

            ' Same scheme as the three-term builder, but with two terms and the result wrapped in
            ' the Mfenced opening and closing text, which s and t close. Optional pieces b, f, g,
            ' i, j, n, o, q and r are skipped when empty, only c = "-" adds the sign, and no
            ' argument is assigned.
            Dim d1 As String = "<..<..<Mfenced<<..(" & a & ")"
            If b <> "" Then d1 = d1 & "<..^" & b & ")"
            Dim minus As String
            If c = "-" Then
                minus = "-"
            End If
            d1 = d1 & "<..)/2><..^" & minus & ")"
            d1 = d1 & "<..<sup>{"
            d1 = d1 & "<.." & d & "<..}" & e & ")"
            If f <> "" Then d1 = d1 & "<..^" & f & ")"
            If g <> "" Then d1 = d1 & "<..&plusmn;" & g & ")"
            d1 = d1 & "<.."
            d1 = d1 & ") + <..(" & h & ")"
            If i <> "" Then d1 = d1 & "<..^" & i & ")"
            If j <> "" Then d1 = d1 & "<..&plusmn;" & j & ")"
            d1 = d1 & "<.."
            d1 = d1 & ")^2 - <..(" & k & ")"
            d1 = d1 & "<..<sup>{"
            d1 = d1 & "<.." & l & "<..}" & m & ")"
            If n <> "" Then d1 = d1 & "<..^" & n & ")"
            If o <> "" Then d1 = d1 & "<..&plusmn;" & o & ")"
            d1 = d1 & "<.."
            d1 = d1 & ") + <..(" & p & ")"
            If q <> "" Then d1 = d1 & "<..^" & q & ")"
            If r <> "" Then d1 = d1 & "<..&plusmn;" & r & ")"
            d1 = d1 & "<.."
            d1 = d1 & "><..(" & s & "<..</Mfrac><.." & t & "<..</Mfenced><.."
            Formulas.Add(d1)

        End Sub

        Public Sub AddToListOfString(ByRef a As List(Of String))
            ' Appends the formulas in order to a without clearing either list; calling it twice
            ' adds them twice.
            For i As Integer = 0 To Formulas.Count - 1
                a.Add(Formulas(i))
            Next
        End Sub

        Public Sub Add_Table(ByRef a(,) As String, ByRef b As String)
            ' A Nothing table adds nothing, not even the caption b; an empty b only skips the
            ' caption.
            If Not a Is Nothing Then
                If b <> "" Then Add_SimpleText(b)
                ' Each column of a (its second dimension) becomes one line: that column's cells
                ' from row 0 downward are joined with "<..<TR>". Example: a 2-by-3 array yields
                ' three lines, each a(0, j) followed by the separator and a(1, j).
                For j As Integer = 0 To a.GetUpperBound(1)
                    Dim i As Integer = 0
                    Dim s As String = ""
                    s = a(i, j)
                    For i = 1 To a.GetUpperBound(0)
                        s = s & "<..<TR>" & a(i, j)
                    Next
                    ' Only a one-row table can leave s empty; with two or more rows the separator
                    ' alone makes it non-empty. The Tabs token is removed after this check.
                    If s <> "" Then
                        s = s.Replace("<..<Tabs>", "")
                        Add_SimpleText(s)
                    End If
                Next
            End If
        End Sub

        Public Sub Add_MergeGeneric(ByRef a As String, ByRef b As String, ByRef c() As String, ByRef d() As String,
                                    ByRef e() As String, ByRef f() As String, ByRef g As String, ByRef h As String)

            ' Opens with a and the optional b, then writes one row per element of d, and closes
            ' with g and h.
            Dim s As String = "</" & a & ">"
            If b <> "" Then s = s & " " & b & ">"
            s = s & "<..<TABLE>"
            s = s & "<.."
            ' The row count comes from d alone, so c, e and f need at least as many elements or
            ' indexing throws IndexOutOfRangeException. Example: a d with three elements reads c,
            ' e and f at 0, 1 and 2.
            For i As Integer = 0 To d.GetUpperBound(0)
                s = s & "<..<TR>" & c(i) & d(i) & ">"
                ' e(i) and f(i) add their pieces only when non-empty; c(i) and d(i) are always
                ' written.
                If e(i) <> "" Then s = s & " " & e(i) & ">"
                If f(i) <> "" Then s = s & "<TD> " & f(i) & ">"
            Next
            s = s & "<..</TABLE>" & g & "<..</" & h & ">"
            Formulas.Add(s)

        End Sub

        Public Sub Add_OneParameterMergeFractionFourParamTimesTwoParamMerge(ByRef a As String, ByRef b As String,
                                               ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String,
                                               ByRef i As String, ByRef j As String, ByRef k As String, ByRef l As String, ByRef m As String, ByRef n As String,
                                               ByRef o As String, ByRef p As String, ByRef q As String, ByRef r As String, ByRef s As String, ByRef t As String,
                                               ByRef u As String, ByRef v As String, ByRef w As String, ByRef x As String, ByRef y As String, ByRef z As String)


            ' Builds one formula from a through z and appends it to Formulas. a, c, e, f, j, m, q,
            ' t, v, w, y and z are always inserted, while b, d, g, h, i, k, l, n, o, p, r, s, u
            ' and x are added only when non-empty. As in the other builders, no argument is
            ' assigned.
            Dim de As String = "<..(" & a & ")"

            If b <> "" Then
                de = de & "<..^" & b & ")"
            End If
            de = de & "<..+<..(" & c & "<..)"

            If d <> "" Then
                de = de & "<..^" & d & ")"
            End If
            de = de & "-<..(" & e & "<..)"
            de = de & "<..^1/2)"
            de = de & "<..(<..(" & f & ")"
            If g <> "" Then
                de = de & "<..^" & g & ")"
            End If
            If h <> "" Then
                de = de & "+" & h & ")"
            End If
            If i <> "" Then
                de = de & "-<..(" & i & ")"
            End If
            de = de & "-<..(" & j & ")"
            If k <> "" Then
                de = de & "<..^" & k & ")"
            End If
            If l <> "" Then
                de = de & "+" & l & ")"
            End If
            ' The segment from m to s after this separator repeats the segment from f to l, with
            ' the same optional rules for each position.
            de = de & "<..>"
            de = de & "<"
            de = de & "-<..(" & m & ")"
            If n <> "" Then
                de = de & "<..^" & n & ")"
            End If
            If o <> "" Then
                de = de & "+" & o & ")"
            End If
            If p <> "" Then
                de = de & "-<..(" & p & ")"
            End If
            de = de & "-<..(" & q & ")"
            If r <> "" Then
                de = de & "<..^" & r & ")"
            End If
            If s <> "" Then
                de = de & "+" & s & ")"
            End If

            de = de & "<..)/2)^1/2<..<..)</Mfrac>"
            de = de & "<((" & t & ")"
            If u <> "" Then
                de = de & "<..^" & u & ")"
            End If
            de = de & "-<..(" & v & "<..-" & w & "<..)"
            If x <> "" Then
                de = de & "<..^" & x & ")<.."
            End If
            de = de & "<..^1/2)"
            ' y and z end the formula, joined by "<..-" after the => marker.
            de = de & " => <..<..<Mfrac<" & y & "<..-" & z & "<..)<..)<..)"
            Formulas.Add(de)

        End Sub

    End Class

End Module
