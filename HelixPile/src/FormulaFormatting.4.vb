' Builds formula strings for FractionBuilder and appends each one to Formulas. The methods share
' one pattern. Pairs of parameters become bracketed terms of the form 「name'index」, and optional
' extra terms are joined with " + " only when their parameter is non-empty. Multi-group methods
' join their groups with ";" and then add either a "/{...;...;}" block of equations or an "="
' right-hand side. No parameter is assigned inside any method, so the ByRef arguments come back to
' the caller unchanged.
Option Explicit On

Partial Module FormulaFormatting
    Partial Public Class FractionBuilder
        ''' <summary>
        ''' Builds four groups and then a "/{w1;w2;}" block. In that block, r, s and t weight the f,
        ''' j and n terms in an equation equal to v, and the same weights apply to the g, k and o
        ''' terms in an equation equal to w.
        ''' </summary>
        Public Sub Add_FourParameterAdd(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String, ByRef i As String, ByRef j As String, ByRef k As String, ByRef l As String, ByRef m As String, ByRef n As String, ByRef o As String, ByRef p As String, ByRef q As String, ByRef r As Double, ByRef s As Double, ByRef t As Double, ByRef u As Double, ByRef v As String, ByRef w As String)
            Dim fx As String

            ' Each group starts from a required first term, and its optional terms reuse the same
            ' index. For example, a="x", b="1", d="y", e="" gives "「x'1」 + y'1」".
            fx = "「" + a + "'" + b + "」"
            ' An empty d skips its term entirely, so no placeholder is written in its place.
            If d <> "" Then
                fx = fx + " + " + d + "'" + b + "」"
            End If

            If e <> "" Then
                fx = fx + " + " + e + "'" + b + "」"
            End If

            ' 為 fy 設置初始值
            Dim fy As String
            fy = "「" + f + "'" + g + "」"
            If h <> "" Then
                fy = fy + " + " + h + "'" + g + "」"
            End If

            If i <> "" Then
                fy = fy + " + " + i + "'" + g + "」"
            End If

            ' 為 fz 設置初始值
            Dim fz As String
            fz = "「" + j + "'" + k + "」"
            If l <> "" Then
                fz = fz + " + " + l + "'" + k + "」"
            End If

            If m <> "" Then
                fz = fz + " + " + m + "'" + k + "」"
            End If

            ' 為 fw 設置初始值
            Dim fw As String
            fw = "「" + n + "'" + o + "」"
            If p <> "" Then
                fw = fw + " + " + p + "'" + o + "」"
            End If

            If q <> "" Then
                fw = fw + " + " + q + "'" + o + "」"
            End If

            ' Double.ToString follows the current culture, so r=2.5 becomes "2,5" under a culture
            ' whose decimal separator is a comma.
            Dim w1 As String = "「" + r.ToString + "'" + f + "」 + 「" + s.ToString + "'" + j + "」" + " + 「" + t.ToString + "'" + n + "」" + "=" + v
            Dim w2 As String = "「" + r.ToString + "'" + g + "」 + 「" + s.ToString + "'" + k + "」" + " + 「" + t.ToString + "'" + o + "」" + "=" + w

            ' The groups are separated by ";", and the block keeps a trailing ";" before its
            ' closing brace, giving fx;fy;fz;fw/{w1;w2;}.
            Dim solve As String = fx + ";" + fy + ";" + fz + ";" + fw + "/{" + w1 + ";" + w2 + ";}"

            Formulas.Add(solve)

        End Sub
        ''' <summary>
        ''' This overload builds the same four groups, but it ends with "=" r "," s instead of an
        ''' equation block. It is told apart from the Double overload by its parameter count and
        ''' types.
        ''' </summary>
        Public Sub Add_FourParameterAdd(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String, ByRef i As String, ByRef j As String, ByRef k As String, ByRef l As String, ByRef m As String, ByRef n As String, ByRef o As String, ByRef p As String, ByRef q As String, ByRef r As String, ByRef s As String)

            Dim fx As String

            fx = "「" + a + "'" + b + "」"
            If d <> "" Then
                fx = fx + " + " + d + "'" + b + "」"
            End If

            If e <> "" Then
                fx = fx + " + " + e + "'" + b + "」"
            End If

            ' 為 fy 設置初始值
            Dim fy As String
            fy = "「" + f + "'" + g + "」"
            If h <> "" Then
                fy = fy + " + " + h + "'" + g + "」"
            End If

            If i <> "" Then
                fy = fy + " + " + i + "'" + g + "」"
            End If

            ' 為 fz 設置初始值
            Dim fz As String
            fz = "「" + j + "'" + k + "」"
            If l <> "" Then
                fz = fz + " + " + l + "'" + k + "」"
            End If

            If m <> "" Then
                fz = fz + " + " + m + "'" + k + "」"
            End If

            ' 為 fw 設置初始值
            Dim fw As String
            fw = "「" + n + "'" + o + "」"
            If p <> "" Then
                fw = fw + " + " + p + "'" + o + "」"
            End If

            If q <> "" Then
                fw = fw + " + " + q + "'" + o + "」"
            End If

            ' For example, r="3" and s="4" end the string with "=3,4" directly after the fw group.
            Dim solve As String = fx + ";" + fy + ";" + fz + ";" + fw + "=" + r + "," + s


            Formulas.Add(solve)
        End Sub
        ''' <summary>
        ''' Adds a fifth group fv, built from r, s, t and u, to the four-group layout. The block
        ''' holds the computed w1 and the caller's w, which is inserted verbatim.
        ''' </summary>
        Public Sub Add_FiveParameterAdd(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String, ByRef i As String, ByRef j As String, ByRef k As String, ByRef l As String, ByRef m As String, ByRef n As String, ByRef o As String, ByRef p As String, ByRef q As String, ByRef r As String, ByRef s As String, ByRef t As String, ByRef u As String, ByRef v As String, ByRef w As String)
            Dim fx As String

            fx = "「" + a + "'" + b + "」"
            If d <> "" Then
                fx = fx + " + " + d + "'" + b + "」"
            End If

            If e <> "" Then
                fx = fx + " + " + e + "'" + b + "」"
            End If

            ' 為 fy 設置初始值
            Dim fy As String
            fy = "「" + f + "'" + g + "」"
            If h <> "" Then
                fy = fy + " + " + h + "'" + g + "」"
            End If

            If i <> "" Then
                fy = fy + " + " + i + "'" + g + "」"
            End If

            ' 為 fz 設置初始值
            Dim fz As String
            fz = "「" + j + "'" + k + "」"
            If l <> "" Then
                fz = fz + " + " + l + "'" + k + "」"
            End If

            If m <> "" Then
                fz = fz + " + " + m + "'" + k + "」"
            End If

            ' 為 fw 設置初始值
            Dim fw As String
            fw = "「" + n + "'" + o + "」"
            If p <> "" Then
                fw = fw + " + " + p + "'" + o + "」"
            End If

            If q <> "" Then
                fw = fw + " + " + q + "'" + o + "」"
            End If

            ' 為 fv 設置初始值
            Dim fv As String
            fv = "「" + r + "'" + s + "」"
            If t <> "" Then
                fv = fv + " + " + t + "'" + s + "」"
            End If

            If u <> "" Then
                fv = fv + " + " + u + "'" + s + "」"
            End If

            ' Here d, e, h and i are inserted without the emptiness checks used above, and their
            ' terms take indices k and n instead of b and g. The sum is equated to v.
            Dim w1 As String = "「" + a + "'" + k + "」" + " + " + d + "'" + k + "」" + " + " + e + "'" + k + "」" + " + 「" + f + "'" + n + "」" + " + " + h + "'" + n + "」" + " + " + i + "'" + n + "」" + "=" + v

            ' The result has the shape fx;fy;fz;fw;fv/{w1;w;}.
            Dim solve As String = fx + ";" + fy + ";" + fz + ";" + fw + ";" + fv + "/{" + w1 + ";" + w + ";}"

            Formulas.Add(solve)

        End Sub
        Public Sub Add_TwoParameterComma(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String)
            ' Writes two equations separated by a comma. For example, a..h = x,1,y,2,u,3,v,4 gives
            ' "「x'1」=「y'2」,「u'3」=「v'4」".
            Formulas.Add("「" + a + "'" + b + "」" + "=" + "「" + c + "'" + d + "」" + "," + "「" + e + "'" + f + "」" + "=" + "「" + g + "'" + h + "」")
        End Sub
        Public Sub Add_TwoParameterMaxComma(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String)
            ' Builds exactly the same string as Add_TwoParameterComma; the two methods differ only
            ' in name.
            Formulas.Add("「" + a + "'" + b + "」" + "=" + "「" + c + "'" + d + "」" + "," + "「" + e + "'" + f + "」" + "=" + "「" + g + "'" + h + "」")
        End Sub
        Public Sub Add_TwoParameterMultiplyLastParenthesesPower(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String, ByRef i As String, ByRef j As String, ByRef k As String, ByRef l As String, ByRef m As String)
            ' 為 fx 設置初始值
            Dim fx As String
            ' The parentheses let the optional exponent apply to the whole product of three
            ' factors, each indexed by b. For example, a="x", b="1", e="y", g="z", j="2", k="w",
            ' l="1", m="3", with d, f and h empty, gives "(「x'1」*「y'1」*「z'1」)^「2'1」=w'1^3".
            fx = "(「" + a + "'" + b + "」"
            If d <> "" Then
                fx = fx + " + " + d + "'" + b + "」"
            End If
            fx = fx + "*「" + e + "'" + b + "」"
            If f <> "" Then
                fx = fx + " + " + f + "'" + b + "」"
            End If
            fx = fx + "*「" + g + "'" + b + "」"
            If h <> "" Then
                fx = fx + " + " + h + "'" + b + "」"
            End If
            fx = fx + ")"
            ' The exponent is written only when j is non-empty, and it also uses b as its index.
            If Not j = "" Then
                fx = fx + "^「" + j + "'" + b + "」"
            End If

            ' The right side k'l^m is written without the 「」 brackets used on the left side.
            Formulas.Add(fx + "=" + k + "'" + l + "^" + m)
        End Sub
    End Class
End Module
