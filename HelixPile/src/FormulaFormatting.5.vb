' Each method builds one formula string by concatenating its arguments with the markers "Msub",
' "Mleft(", "Mfrac{", "Msup{", "\right)" and "\ge" and with brace groups, then appends it to
' Formulas. Several arguments are optional: an empty string drops that argument's brace group, so
' one method can produce shorter layouts. The ByRef parameters are only read, never assigned.
' Calls do not depend on each other, and each call adds exactly one entry, so entries in Formulas
' appear in the order the methods were called.
Imports DeepEngine.MathGeneral
Imports MathNet.Numerics.FindRoots

Partial Friend Module FormulaFormatting
#Region "Equation box"
    Partial Public Class FractionBuilder
        Public Sub Add_OneParameterMultiplyLastParenthesesPower(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String, ByRef i As String)
            ' An empty d, f or g drops that group; for example a="x", b="1", c="2", d="", e="3",
            ' f="", g="", h="4" and i="2" give "Msubx1}{2}{3}{4\right)2}".
            Dim tempString As String
            tempString = "Msub" & a & "" & b & "}"
            tempString += "{" & c & "}"
            ' Only d is tested here; c and e are always emitted, and an empty c or e becomes "{}".
            If d <> "" Then tempString += "{" & d & "}"
            tempString += "{" & e & "}"
            If f <> "" Then tempString += "{" & f & "}"
            If g <> "" Then tempString += "{" & g & "}"
            tempString = tempString & "{" & h & "\right)" & i & "}"
            Formulas.Add(tempString)
        End Sub
        Public Sub Add_TwoParameterLastParenthesesPower(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String, ByRef i As String)
            Dim tempString As String
            ' Unlike the one-parameter form, "\right)" sits between a and b.
            tempString = "Msub" & a & "\right)" & b & "}"
            tempString += "{" & c & "}"
            If d <> "" Then tempString += "{" & d & "}"
            tempString += "{" & e & "}"
            If f <> "" Then tempString += "{" & f & "}"
            ' This "Msub" marker is added even when g is empty, so it always separates the f group
            ' from the h group.
            tempString += "Msub"
            If g <> "" Then tempString += "{" & g & "}"
            tempString = tempString & "{" & h & "\right)" & i & "}"
            Formulas.Add(tempString)
        End Sub
        Public Sub Add_ParameterMultiplyParenthesesTwoParametersTimesLastParameterPower(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String, ByRef i As String, ByRef j As String, ByRef k As String, ByRef l As String, ByRef m As String)
            Dim tempString As String
            ' c, e, g and i always get a brace group, while d, f, h, j and k are dropped when
            ' empty.
            tempString = "Msub" & a & "" & b & "}"
            tempString += "{" & c & "}"
            If d <> "" Then tempString += "{" & d & "}"
            tempString += "{" & e & "}"
            If f <> "" Then tempString += "{" & f & "}"
            tempString += "{" & g & "}"
            If h <> "" Then tempString += "{" & h & "}"
            tempString += "{" & i & "}"
            If j <> "" Then tempString += "{" & j & "}"
            ' As in the two-parameter form, "Msub" is written whether or not k is present.
            tempString += "Msub"
            If k <> "" Then tempString += "{" & k & "}"
            tempString = tempString & "{" & l & "\right)" & m & "}"
            Formulas.Add(tempString)
        End Sub
        Public Sub Add_TwoParameterSubtract(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String)
            Dim tempString As String
            ' No argument is optional here, so every call yields the same layout with "-" between
            ' the c/d part and the e/f part.
            tempString = "Mleft(" & a & "Msub}{" & b
            tempString += "{" & c & "Msub" & "}{" & d & "}"
            tempString += "-"
            tempString += "{" & e & "Msub" & "}{" & f
            tempString = tempString & "{" & g & "\right)" & h & "}"
            Formulas.Add(tempString)
        End Sub
        Public Sub Add_OneParameterMinusThreeSubtractExtended(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String, ByRef i As String, ByRef j As String, ByRef k As Double, ByRef l As Double, ByRef m As Double, ByRef n As Double, ByRef o As String, ByRef p As String)
            Dim tempString As String
            ' c, e, g and i are always written, while d, f, h and j are skipped when empty, before
            ' the numeric group is built.
            tempString = "Mleft(" & a & "Msub" & b & "}"
            tempString += "{" & c & "}"
            If d <> "" Then tempString += "{" & d & "}"
            tempString += "{" & e & "}"
            If f <> "" Then tempString += "{" & f & "}"
            tempString += "{" & g & "}"
            If h <> "" Then tempString += "{" & h & "}"
            tempString += "{" & i & "}"
            If j <> "" Then tempString += "{" & j & "}"
            ' The four Doubles are joined with "-" in one brace group using VB's default
            ' Double-to-String conversion; for example k=1.5, l=2, m=0 and n=3 give "{1.5-2-0-3}",
            ' and a negative l=-2 gives "1--2".
            tempString = tempString & "{"
            tempString = tempString & k
            tempString = tempString & "-"
            tempString = tempString & l
            tempString = tempString & "-"
            tempString = tempString & m
            tempString = tempString & "-"
            tempString = tempString & n
            tempString += "}"
            ' o and p close the string, separated by the "\ge" marker.
            tempString = tempString & "{" & o & "\ge" & p & "}"
            Formulas.Add(tempString)
        End Sub
        Public Sub Add_TwoParameterFraction(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String)
            Dim tempString As String
            ' The layout is fixed, with two "Mfrac{" groups for c/d and e/f followed by a "Msup{"
            ' group for g and h.
            tempString = "Mleft(" & a & "Msub}{" & b
            tempString = tempString & "Mfrac{" & c & "Msub" & "}{" & d & "}"
            tempString = tempString & "Mfrac{" & e & "Msub" & "}{" & f & "}"
            tempString = tempString & "Msup{" & g & "\right)" & h & "}"
            Formulas.Add(tempString)
        End Sub
        Public Sub Add_TwoParameterFractionExtended(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String, ByRef i As String, ByRef j As String)
            Dim tempString As String
            ' b, d, e, g and h are optional, while a, c and f are always written and i and j close
            ' the string, separated by "\ge".
            tempString = "Mleft(" & a & "}"
            If b <> "" Then tempString += "{" & b & "}"
            tempString += "}"
            tempString += "Mright)Mfrac{"
            tempString += "Mleft(" & c & "}"
            If d <> "" Then tempString += "{" & d & "}"
            If e <> "" Then tempString += "{" & e & "}"
            tempString += "}Mright)"
            tempString += "Msup{" & f & "}"
            If g <> "" Then tempString += "{" & g & "}"
            If h <> "" Then tempString += "{" & h & "}"
            tempString += "}"
            tempString = tempString & "Mright)}{" & i & "\ge" & j & "}}"
            Formulas.Add(tempString)
        End Sub
        Public Sub Add_TwoParameterFractionExtended(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String, ByRef h As String, ByRef i As String, ByRef j As String, ByRef k As Double, ByRef l As Double, ByRef m As Double, ByRef n As Double)
            Dim tempString As String
            ' This overload repeats the string layout of the ten-argument overload up to the
            ' second "Mright)" and then appends a second bracket group built from the Doubles.
            tempString = "Mleft(" & a & "}"
            If b <> "" Then tempString += "{" & b & "}"
            tempString += "}"
            tempString += "Mright)Mfrac{"
            tempString += "Mleft(" & c & "}"
            If d <> "" Then tempString += "{" & d & "}"
            If e <> "" Then tempString += "{" & e & "}"
            tempString += "}Mright)"
            tempString += "Msup{" & f & "}"
            If g <> "" Then tempString += "{" & g & "}"
            If h <> "" Then tempString += "{" & h & "}"
            tempString += "}"
            tempString += "Mright){"
            tempString += "Mleft(" & k & "}"
            ' Whether l is written depends on e being non-empty, which mirrors the optional e
            ' group in the first bracket.
            If e <> "" Then tempString += "{" & l & "}"
            tempString += "}Mright)"
            ' n is written before m, and m appears only when h is non-empty.
            tempString += "Msup{" & n & "}"
            If h <> "" Then tempString += "{" & m & "}"
            tempString += "}"
            tempString = tempString & "}}{" & i & "\ge" & j & "}}"

            Formulas.Add(tempString)
        End Sub

    End Class
#End Region

End Module
