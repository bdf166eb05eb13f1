' Assembles tagged text fragments from element names and text supplied by the caller, and appends
' each finished string to the shared Formulas collection. Each method writes a fixed outline. It
' starts with an element a holding text b, then a series of container elements whose empty
' children are written only when the child name is non-empty, then trailing elements that reuse
' earlier names or texts as their content. Every method is a Sub, so callers see the result only
' through Formulas: each call appends exactly one entry, in call order. Arguments are passed ByRef
' but never assigned, so the caller's variables are left unchanged.
Partial Module FormulaFormatting
    Partial Public Class FractionBuilder
#Region "Parameter"

#End Region

#Region "Add"

#Region "Bot 3 Cay"
        ''' <summary>
        ''' Builds &lt;a&gt;b&lt;/a&gt;, then container c with optional empty children d and e, then
        ''' f opening g with optional children h and i, then j opening k with optional children l
        ''' and m. It ends with elements named by the Double values n, o and p, then
        ''' &lt;q&gt;r&lt;/q&gt; and the closing &lt;/a&gt;. The value of f is written again as the
        ''' text inside n, and j as the text inside o.
        ''' </summary>
        Public Sub Add_ThreeParameterAdd(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String,
                                         ByRef h As String, ByRef i As String, ByRef j As String, ByRef k As String, ByRef l As String, ByRef m As String, ByRef n As Double, ByRef o As Double,
                                         ByRef p As Double, ByRef q As String, ByRef r As String)
            ' ess accumulates the whole fragment and is added to Formulas only once it is
            ' complete, so a partial string never reaches the collection.
            Dim ess As String

            ess = "<" & a & ">" & b & "</" & a & ">" & vbCrLf & "<" & c & ">"
            ' An empty name, or Nothing, which VB's <> treats like "", skips the child entirely.
            ' With d = "x" and e = "" the text reads "<c>" CRLF "<x></x></c>", because each child
            ' gets its own leading line break but the closing tag follows it directly.
            If d <> "" Then
                ess = ess & vbCrLf & "<" & d & ">" & "</" & d & ">"
            End If

            If e <> "" Then
                ess = ess & vbCrLf & "<" & e & ">" & "</" & e & ">"
            End If

            ess = ess & "</" & c & ">" & vbCrLf & "<" & f & ">" & vbCrLf & "<" & g & ">"
            If h <> "" Then
                ess = ess & vbCrLf & "<" & h & ">" & "</" & h & ">"
            End If

            If i <> "" Then
                ess = ess & vbCrLf & "<" & i & ">" & "</" & i & ">"
            End If

            ess = ess & "</" & g & ">" & vbCrLf & "<" & j & ">" & vbCrLf & "<" & k & ">"
            If l <> "" Then
                ess = ess & vbCrLf & "<" & l & ">" & "</" & l & ">"
            End If

            If m <> "" Then
                ess = ess & vbCrLf & "<" & m & ">" & "</" & m & ">"
            End If

            ' The Double tag names are converted to text using the current culture. So n = 1.5
            ' gives "<1.5>" under a culture that uses a period as the decimal separator, but
            ' "<1,5>" where the comma is the separator.
            ess = ess & "</" & k & ">" & vbCrLf & "<" & n & ">" & f & "</" & n & ">" & vbCrLf & "<" & o & ">" & j & "</" & o & ">" & vbCrLf & "<" & p & ">" & _
                  "</" & p & ">" & "</" & c & ">" & vbCrLf & "<" & q & ">" & r & "</" & q & ">" & vbCrLf & "<" & "/" & a & ">"

            Formulas.Add(ess)

        End Sub
        ''' <summary>
        ''' Same outline as the overload above up to &lt;/k&gt;. Instead of Double-named elements,
        ''' it ends with empty elements named by the strings n and o and then the closing
        ''' &lt;/a&gt;. No earlier text is reused as content, and there is no q/r pair.
        ''' </summary>
        Public Sub Add_ThreeParameterAdd(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String,
                                          ByRef h As String, ByRef i As String, ByRef j As String, ByRef k As String, ByRef l As String, ByRef m As String, ByRef n As String, ByRef o As String)

            Dim ess As String

            ess = "<" & a & ">" & b & "</" & a & ">" & vbCrLf & "<" & c & ">"
            If d <> "" Then
                ess = ess & vbCrLf & "<" & d & ">" & "</" & d & ">"
            End If

            If e <> "" Then
                ess = ess & vbCrLf & "<" & e & ">" & "</" & e & ">"
            End If

            ess = ess & "</" & c & ">" & vbCrLf & "<" & f & ">" & vbCrLf & "<" & g & ">"
            If h <> "" Then
                ess = ess & vbCrLf & "<" & h & ">" & "</" & h & ">"
            End If

            If i <> "" Then
                ess = ess & vbCrLf & "<" & i & ">" & "</" & i & ">"
            End If

            ess = ess & "</" & g & ">" & vbCrLf & "<" & j & ">" & vbCrLf & "<" & k & ">"
            If l <> "" Then
                ess = ess & vbCrLf & "<" & l & ">" & "</" & l & ">"
            End If

            If m <> "" Then
                ess = ess & vbCrLf & "<" & m & ">" & "</" & m & ">"
            End If

            ess = ess & "</" & k & ">" & vbCrLf & "<" & n & ">" & "</" & n & ">" & vbCrLf & "<" & o & ">" & "</" & o & ">" & vbCrLf & "<" & "/" & a & ">"

            Formulas.Add(ess)
        End Sub
        ''' <summary>
        ''' After c and its optional children, f opens and holds &lt;g&gt;h&lt;/g&gt;. Then i
        ''' carries optional children j and k, and l opens m with optional children n and o. The
        ''' trailing elements named by the Doubles p, q and r carry the texts h, f and j, and s
        ''' carries o.
        ''' </summary>
        Public Sub Add_ThreeParameterMerge(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String,
                                         ByRef h As String, ByRef i As String, ByRef j As String, ByRef k As String, ByRef l As String, ByRef m As String, ByRef n As String, ByRef o As String,
                                         ByRef p As Double, ByRef q As Double, ByRef r As Double, ByRef s As String, ByRef t As String)
            Dim ess As String

            ess = "<" & a & ">" & b & "</" & a & ">" & vbCrLf & "<" & c & ">"
            If d <> "" Then
                ess = ess & vbCrLf & "<" & d & ">" & "</" & d & ">"
            End If

            If e <> "" Then
                ess = ess & vbCrLf & "<" & e & ">" & "</" & e & ">"
            End If

            ess = ess & "</" & c & ">" & vbCrLf & "<" & f & ">" & vbCrLf & "<" & g & ">" & h & "</" & g & ">" & vbCrLf & "<" & i & ">"
            If j <> "" Then
                ess = ess & vbCrLf & "<" & j & ">" & "</" & j & ">"
            End If

            If k <> "" Then
                ess = ess & vbCrLf & "<" & k & ">" & "</" & k & ">"
            End If

            ess = ess & "</" & i & ">" & vbCrLf & "<" & l & ">" & vbCrLf & "<" & m & ">"
            If n <> "" Then
                ess = ess & vbCrLf & "<" & n & ">" & "</" & n & ">"
            End If

            If o <> "" Then
                ess = ess & vbCrLf & "<" & o & ">" & "</" & o & ">"
            End If

            ' j and o serve both as optional child names and as trailing text. An empty j or o
            ' drops their child elements above, yet r and s are still written with empty text, for
            ' example "<s></s>".
            ess = ess & "</" & m & ">" & vbCrLf & "<" & p & ">" & h & "</" & p & ">" & vbCrLf & "<" & q & ">" & f & "</" & q & ">" & vbCrLf & "<" & r & ">" & j & "</" & r & ">" & _
                  vbCrLf & "<" & s & ">" & o & "</" & s & ">" & vbCrLf & "<" & "/" & c & ">" & vbCrLf & "<" & "/" & a & ">"

            Formulas.Add(ess)
        End Sub
        ''' <summary>
        ''' String-only overload. It matches the Double version through &lt;/m&gt;, then closes l,
        ''' opens p and q as bare tags and ends with &lt;/c&gt; and &lt;/a&gt;.
        ''' </summary>
        Public Sub Add_ThreeParameterMerge(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String,
                                         ByRef h As String, ByRef i As String, ByRef j As String, ByRef k As String, ByRef l As String, ByRef m As String, ByRef n As String, ByRef o As String, ByRef p As String, ByRef q As String)
            Dim ess As String

            ess = "<" & a & ">" & b & "</" & a & ">" & vbCrLf & "<" & c & ">"
            If d <> "" Then
                ess = ess & vbCrLf & "<" & d & ">" & "</" & d & ">"
            End If

            If e <> "" Then
                ess = ess & vbCrLf & "<" & e & ">" & "</" & e & ">"
            End If

            ess = ess & "</" & c & ">" & vbCrLf & "<" & f & ">" & vbCrLf & "<" & g & ">" & h & "</" & g & ">" & vbCrLf & "<" & i & ">"
            If j <> "" Then
                ess = ess & vbCrLf & "<" & j & ">" & "</" & j & ">"
            End If

            If k <> "" Then
                ess = ess & vbCrLf & "<" & k & ">" & "</" & k & ">"
            End If

            ess = ess & "</" & i & ">" & vbCrLf & "<" & l & ">" & vbCrLf & "<" & m & ">"
            If n <> "" Then
                ess = ess & vbCrLf & "<" & n & ">" & "</" & n & ">"
            End If

            If o <> "" Then
                ess = ess & vbCrLf & "<" & o & ">" & "</" & o & ">"
            End If

            ess = ess & "</" & m & ">" & vbCrLf & "</" & l & ">" & vbCrLf & "<" & p & ">" & vbCrLf & "<" & q & ">" & vbCrLf & "<" & "/" & c & ">" & vbCrLf & "<" & "/" & a & ">"

            Formulas.Add(ess)
        End Sub
        ''' <summary>
        ''' In this variant c has a single optional child d, and e has children f and g. Then h and
        ''' i open, j with children k and l opens and closes, i closes, and m opens with optional
        ''' children n and o.
        ''' </summary>
        Public Sub Add_ThreeParameterMergePower(ByRef a As String, ByRef b As String, ByRef c As String, ByRef d As String, ByRef e As String, ByRef f As String, ByRef g As String,
                                        ByRef h As String, ByRef i As String, ByRef j As String, ByRef k As String, ByRef l As String, ByRef m As String, ByRef n As String, ByRef o As String,
                                        ByRef p As String, ByRef q As String, ByRef r As String)
            Dim ess As String

            ess = "<" & a & ">" & b & "</" & a & ">" & vbCrLf & "<" & c & ">"
            If d <> "" Then
                ess = ess & vbCrLf & "<" & d & ">" & "</" & d & ">"
            End If

            ess = ess & "</" & c & ">" & vbCrLf & "<" & e & ">"
            If f <> "" Then
                ess = ess & vbCrLf & "<" & f & ">" & "</" & f & ">"
            End If

            If g <> "" Then
                ess = ess & vbCrLf & "<" & g & ">" & "</" & g & ">"
            End If

            ess = ess & "</" & e & ">" & vbCrLf & "<" & h & ">" & vbCrLf & "<" & i & ">" & vbCrLf & "<" & j & ">"
            If k <> "" Then
                ess = ess & vbCrLf & "<" & k & ">" & "</" & k & ">"
            End If

            If l <> "" Then
                ess = ess & vbCrLf & "<" & l & ">" & "</" & l & ">"
            End If

            ess = ess & "</" & j & ">" & vbCrLf & "</" & i & ">" & vbCrLf & "<" & m & ">"
            If n <> "" Then
                ess = ess & vbCrLf & "<" & n & ">" & "</" & n & ">"
            End If

            If o <> "" Then
                ess = ess & vbCrLf & "<" & o & ">" & "</" & o & ">"
            End If

            ' The optional names d, g and l are reused as the texts of p, q and r, so p holds ""
            ' when d was skipped. After that, i is opened again and h, c and a are closed in that
            ' order.
            ess = ess & vbCrLf & "<" & p & ">" & d & "</" & p & ">" & vbCrLf & "<" & q & ">" & g & "</" & q & ">" & vbCrLf & "<" & r & ">" & l & "</" & r & ">" & vbCrLf & "<" & i & ">" & vbCrLf & "<" & "/" & h & ">" & vbCrLf & "<" & "/" & c & ">" & vbCrLf & "<" & "/" & a & ">"

            Formulas.Add(ess)
        End Sub

#End Region

#End Region

    End Class


End Module
