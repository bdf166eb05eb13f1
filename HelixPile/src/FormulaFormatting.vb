' Builds bracketed formula strings from text pieces supplied by the caller, collects them in a
' per-instance list, and writes and reads those lists as XML. Each Add_ method joins its terms in
' a fixed order, appends some optional pieces only when they are non-empty, and adds exactly one
' string to Formulas. SaveToXML writes each collected string as a Value element, and ReadXML
' refills the list from such elements, so one builder can be saved and read back. The shared
' helpers wrap many builders in one list element, rebuild an array of builders from nodes, and
' resize a two-dimensional grid of builders while keeping its existing entries.
Imports System.Xml

Partial Module FormulaFormatting
    Partial Public Class FractionBuilder

        ''' <summary>
        ''' Every Add_ method appends here, and SaveToXML writes the entries in list order. The list
        ''' is created with the instance, and ReadXML creates a new one if it has been set to
        ''' Nothing.
        ''' </summary>
        Public Formulas As New List(Of String)


        ''' <summary>
        ''' Terms 4, 5, 9, 10, 13, 14 and 16 are appended only when non-empty, and the other terms
        ''' are always written. The parameters are ByRef but none is assigned, so the caller's
        ''' variables are not changed. For example, a, 2, b, c, d, e, f, g, 3, h and k in the
        ''' required slots, with every optional slot empty, give "[a^2) (b) + (cde)^ + (fg)^3)
        ''' (h-k]".
        ''' </summary>
        Sub Add_ThreeParameterMergeExternalPower(ByRef term1 As String, ByRef term2 As String, ByRef term3 As String, ByRef term4 As String, ByRef term5 As String, ByRef term6 As String, ByRef term7 As String, ByRef term8 As String, ByRef term9 As String, ByRef term10 As String, ByRef term11 As String, ByRef term12 As String, ByRef term13 As String, ByRef term14 As String, ByRef term15 As String, ByRef term16 As String, ByRef term17 As String, ByRef term18 As String)

            Dim formula As String = "[" & term1 & "^" & term2 & ")"
            formula = formula & " (" & term3 & ")"

            If term4 <> "" Then formula = formula & "(" & term4 & ")"
            If term5 <> "" Then formula = formula & "-" & term5 & ")"

            ' term6, term7 and term8 are joined with no separator inside one pair of parentheses.
            ' The trailing caret stays even when term9 and term10 are empty.
            formula = formula & " + (" & term6 & term7 & term8 & ")^"

            If term9 <> "" Then formula = formula & "(" & term9 & ")"
            If term10 <> "" Then formula = formula & "-" & term10 & ")"

            formula = formula & " + (" & term11 & term12 & ")"

            If term13 <> "" Then formula = formula & "(" & term13 & ")"
            If term14 <> "" Then formula = formula & "-" & term14 & ")"

            formula = formula & "^" & term15 & ")"

            If term16 <> "" Then formula = formula & "-" & term16 & ")"

            formula = formula & " (" & term17 & "-" & term18 & "]"

            Me.Formulas.Add(formula)

        End Sub


        ''' <summary>
        ''' No term is optional here. All eight terms are placed in sequence between the brackets,
        ''' split by " /" and two comma separators, so an empty term still leaves its separators in
        ''' the output.
        ''' </summary>
        Sub Add_TwoParameterMinComma(ByRef term1 As String, ByRef term2 As String, ByRef term3 As String, ByRef term4 As String, ByRef term5 As String, ByRef term6 As String, ByRef term7 As String, ByRef term8 As String)


            Me.Formulas.Add("[ " & term1 &
            " /" & term2 & ",  " & term3 & " /" &
            term4 &
            " /" & term5 &
            " /" & term6 & ", " & term7 & " /" & term8 & "]")

        End Sub

        Sub Add_TwoParameterAdd(ByRef term1 As String, ByRef term2 As String, ByRef term3 As String, ByRef term4 As String, ByRef term5 As String, ByRef term6 As String, ByRef term7 As String, ByRef term8 As String)


            Me.Formulas.Add("[ (" & term1 &
              "-" & term2 & ") " & term3 & "-" & term4 & "-" & term5 & "-" & term6 & ") " & term7 & "" & term8 & "]")

        End Sub


        ''' <summary>
        ''' The layout matches the eight-term overload, with factor1 and factor2 inserted back to
        ''' back before term7 and term8. CStr formats them in the current culture, so 2 and 0.5
        ''' become "20.5" with a period decimal separator or "20,5" with a comma.
        ''' </summary>
        Sub Add_TwoParameterAdd(ByRef term1 As String, ByRef term2 As String, ByRef term3 As String, ByRef term4 As String, ByRef term5 As String, ByRef term6 As String, ByRef term7 As String, ByRef term8 As String, ByRef factor1 As Double, ByRef factor2 As Double)

            Me.Formulas.Add("[ (" & term1 &
            "-" & term2 & ") " & term3 & "-" & term4 & "-" & term5 & "-" & term6 & ") " & CStr(factor1) & "" & CStr(factor2) & "" & term7 & "" & term8 & "]")

        End Sub


        ''' <summary>
        ''' The eleven terms are joined with no separators, except " + " after term4 and three
        ''' spaces after term6.
        ''' </summary>
        Sub Add_TwoParameterFractionMergeOneParameter(ByRef term1 As String, ByRef term2 As String, ByRef term3 As String, ByRef term4 As String, ByRef term5 As String, ByRef term6 As String, ByRef term7 As String, ByRef term8 As String, ByRef term9 As String, ByRef term10 As String, ByRef term11 As String)

            Me.Formulas.Add("[" & term1 & "" & term2 &
           "" & term3 & "" & term4 & " + " & term5 & "" & term6 & "   " &
           term7 & term8 & "" & term9 & "" & term10 & "" & term11 & "]")


        End Sub

        Public Shared Sub RedimPreserveMyXML(ByRef Matris(,) As FractionBuilder, ByVal x As Integer)

            ' dizinin ilk boyutunu verilen boyuta göre boyutlandırır ve 
            ' daha önceki tüm değerleri korur

            Dim i As Integer, j As Integer, ei As Integer, ej As Integer


            ' When Matris is Nothing, it becomes an (x+1) by 1 array whose slots stay Nothing, and
            ' the method returns before the fill loop runs.
            If Matris Is Nothing Then ReDim Matris(x + 0, 0) : Exit Sub
            ei = Matris.GetUpperBound(0)
            ej = Matris.GetUpperBound(1)
            Dim vad(x + 0, ej + 0) As FractionBuilder
            ' Rows are copied only up to the smaller of the old upper bound and x, and the second
            ' dimension is kept. For example, with a 3 by 2 grid and x = 4, the result is 5 by 2:
            ' rows 0 to 2 keep their builders and rows 3 and 4 get new ones. With x = 1, row 2 is
            ' dropped.
            For i = 0 To Math.Min(ei, x)
                For j = 0 To ej
                    vad(i, j) = Matris(i, j)
                Next j
            Next i
            ' Every slot still Nothing after copying, including all slots in added rows, receives
            ' a new builder, so no slot of the result is Nothing.
            For i = 0 To vad.GetUpperBound(0)
                For j = 0 To vad.GetUpperBound(1)
                    If vad(i, j) Is Nothing Then vad(i, j) = New FractionBuilder
                Next j
            Next i


            ' MyXML(,) dizisini asıl değişkenle değiştir
            Matris = vad


        End Sub

        ''' <summary>
        ''' Writes one ListName element around the items. Each item is saved with its zero-based
        ''' position passed as the parentname argument of SaveToXML, so the first item gets 0. A
        ''' Nothing list gives an empty wrapper element.
        ''' </summary>
        Shared Sub WriteXMLlist(ByRef writer As System.Xml.XmlWriter, ByRef list As List(Of FractionBuilder), ByRef parentname As String, Optional ByRef ListName As String = "MyXML_ResultList")

            Dim i As Integer

            writer.WriteStartElement(ListName)
            writer.WriteAttributeString("", parentname)
            If Not list Is Nothing Then i = -1 : For Each Result In list : i += 1 : Result.SaveToXML(writer, i, "") : Next
            writer.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Produces the same output as WriteXMLlist, but takes an array instead of a List.
        ''' </summary>
        Shared Sub WriteXMLArray(ByRef writer As System.Xml.XmlWriter, ByRef list() As FractionBuilder, ByRef parentname As String, Optional ByRef ListName As String = "MyXML_ResultList")

            Dim i As Integer

            writer.WriteStartElement(ListName)
            writer.WriteAttributeString("", parentname)
            If Not list Is Nothing Then i = -1 : For Each Result In list : i += 1 : Result.SaveToXML(writer, i, "") : Next
            writer.WriteEndElement()

        End Sub
        ''' <summary>
        ''' The output is first reset to Nothing, then grown by one with ReDim Preserve for each
        ''' matching node, and each new builder reads that node's children. If no node matches, list
        ''' stays Nothing.
        ''' </summary>
        Shared Sub ReadXMLArray(ByRef NodeList As System.Xml.XmlNodeList, ByRef list() As FractionBuilder)

            Dim i As Integer

            list = Nothing
            i = -1

            For Each Node As System.Xml.XmlNode In NodeList

                Select Case Node.LocalName
                    Case ""
                        i += 1 : ReDim Preserve list(i + 0)
                        list(i) = New FractionBuilder : list(i).ReadXML(Node.ChildNodes)
                End Select

            Next

        End Sub
        ''' <summary>
        ''' Each formula becomes a Value child element with its text as content, in list order,
        ''' which is the form ReadXML reads back. If Formulas is Nothing, only the empty element is
        ''' written.
        ''' </summary>
        Public Sub SaveToXML(ByRef writer As System.Xml.XmlWriter, ByRef parentname As String, Optional ByRef ResultName As String = "MyXML_Result")

            writer.WriteStartElement(ResultName)
            writer.WriteAttributeString("", parentname)
            If Not Formulas Is Nothing Then
                For Each Value In Formulas : writer.WriteElementString("Value", Value) : Next
            End If
            writer.WriteEndElement()

        End Sub
        Public Sub ReadXML(ByRef NodeList As System.Xml.XmlNodeList)

            ' Clearing first makes a read replace the current formulas instead of adding to them.
            ' Nodes other than Value are ignored, and each Value node's InnerText is taken as one
            ' formula.
            If Not Formulas Is Nothing Then Me.Formulas.Clear()

            For Each Node As System.Xml.XmlNode In NodeList
                Select Case Node.LocalName
                    Case "Value"
                        If Formulas Is Nothing Then Me.Formulas = New List(Of String)
                        Me.Formulas.Add(Node.InnerText)
                End Select
            Next
        End Sub



        ''' <summary>
        ''' term17 is written directly before term6, and term18 directly before term12, inside the
        ''' same parentheses. Terms 2, 4, 5, 7, 8, 10, 11, 13 and 14 each add a "-term)" piece only
        ''' when non-empty. term15 and term16 close the string, which ends with a space after the
        ''' bracket.
        ''' </summary>
        Sub Add_FractionTwoByTwo(ByRef term1 As String, ByRef term2 As String, ByRef term3 As String, ByRef term4 As String, ByRef term5 As String, ByRef term6 As String, ByRef term7 As String, ByRef term8 As String, ByRef term9 As String, ByRef term10 As String, ByRef term11 As String, ByRef term12 As String, ByRef term13 As String, ByRef term14 As String, ByRef term15 As String, ByRef term16 As String, ByRef term17 As String, ByRef term18 As String)

            Dim formulaText As String = "[ ( " & term1 & ")"
            If Not term2 = "" Then formulaText = formulaText & "-" & term2 & ")"
            formulaText &= " / ("
            formulaText &= "( "

            formulaText = formulaText & "( " & term3 & ")"
            If Not term4 = "" Then formulaText = formulaText & "-" & term4 & ")"
            If Not term5 = "" Then formulaText = formulaText & "-" & term5 & ")"
            formulaText = formulaText & "( " & term17 & term6 & ")"
            If Not term7 = "" Then formulaText = formulaText & "-" & term7 & ")"
            If Not term8 = "" Then formulaText = formulaText & "-" & term8 & ")"


            formulaText &= ")/("
            formulaText &= ""
            formulaText = formulaText & "( " & term9 & ")"
            If Not term10 = "" Then formulaText = formulaText & "-" & term10 & ")"
            If Not term11 = "" Then formulaText = formulaText & "-" & term11 & ")"
            formulaText = formulaText & "( " & term18 & term12 & ")"
            If Not term13 = "" Then formulaText = formulaText & "-" & term13 & ")"
            If Not term14 = "" Then formulaText = formulaText & "-" & term14 & ")"
            formulaText &= ""


            formulaText = formulaText & "( " & term15 & ")  " & term16 & "] "

            Me.Formulas.Add(formulaText)

            Exit Sub

        End Sub
    End Class

End Module
