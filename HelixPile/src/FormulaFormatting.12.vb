' Builds one LaTeX-style formula string from twelve text pieces and appends it to the shared
' Formulas collection. The pieces b, d, g and i are optional exponents, written as ^{...} only
' when non-empty. A non-empty l adds text at two linked places, before and after the log argument.
Partial Module FormulaFormatting
    Partial Public Class FractionBuilder

        Sub Add_OneParameterMergeTwoParameterFractionWithExponent(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String, ByRef i As String, ByRef j As String, ByRef k As String, ByRef l As String)
            Dim zz = "\(\message{\displaystyle\int\limits_{" & a & "}"
            If b <> "" Then
                zz = zz & "^{" & b & "}"
            End If
            zz = zz & "{\left\{\mathrm e ^\frac{" & c & "}}{"
            If d <> "" Then
                zz = zz & "^{" & d & "}"
            End If
            zz = zz & "\scriptscriptstyle{" & e & "}}{"
            ' A non-empty l opens a phantom group here that only the "-=}" appended further down
            ' closes, so both checks must change together.
            If l <> "" Then
                zz = zz & "\phantom{\displaystyle{"
            End If
            zz = zz & "}}"

            zz = zz & "\scriptscriptstyle{" & f & "}"
            If g <> "" Then
                zz = zz & "^{" & g & "}"
            End If
            zz = zz & "\scriptscriptstyle\log("
            zz = zz & "\displaystyle{" & h & "}"
            If i <> "" Then
                zz = zz & "^{" & i & "}"
            End If

            zz = zz & "\phantom{\displaystyle\frac{a}{a}}"

            If l <> "" Then
                zz = zz & "-=}"
                zz = zz & "{" & l & "}"
            End If


            ' Slots 4 to 14 stay Nothing, which String.Concat treats as empty, so the result is
            ' zz, "}} \cdot", "+", j, k, ")}\)" in index order.
            Dim p(16) As String
            p(0) = zz
            p(1) = "}} \cdot"
            p(3) = j
            p(2) = "+"
            p(15) = k
            p(16) = ")}\)"
            zz = String.Concat(p)
            Formulas.Add(zz)
        End Sub
    End Class
End Module
