' Parses, serializes and edits arrays of integer load factors that belong to load combinations,
' with two text forms. In the flat text form, StringToLoadBehaveArray reads a count and then has
' each new LoadFactor consume its own fields through FromString, all sharing one ByRef position
' cursor that moves forward through the text. In the XML form, WriteXMLarray writes the upper
' bound and then each item through WriteToXML, and ReadXMLarray rebuilds the array from that count
' and then fills each item through ReadXML. DeleteLoadCombination and PassToBehavior edit
' combinations in place, and both discard any exception they raise.
Partial Module FootingLoadFactors

    Partial Public Class LoadCombination

        Public Sub StringToLoadBehaveArray(ByRef factors() As LoadFactor, ByRef separator As String, ByRef position As Integer, ByRef text As String, ByRef value As Double)
            Dim count As Integer, k As Integer
            Dim endPos As Integer
            ' The count runs from position up to the decoded marker. If the marker is missing,
            ' IndexOf returns -1 and Substring throws, and nothing here catches that.
            endPos = text.IndexOf(TextDecoder.Decode("", 60984), position)
            Dim countText As String = text.Substring(position, endPos - position)
            ' This is an implicit string-to-Integer conversion, so count text that is not numeric
            ' throws InvalidCastException.
            count = countText
            position = position + countText.Length + BinaryResources.GetInt(3)
            If count >= BinaryResources.GetInt(1) Then
                ReDim factors(count)
                For k = BinaryResources.GetInt(1) To count
                    ' The name passed here is k converted to text, and FromString then replaces
                    ' it, along with the index and factor.
                    factors(k) = New LoadFactor(k, k, BinaryResources.GetInt(3))
                    ' The same object is passed as both the instance and the target. Each call
                    ' moves position past that factor's fields, so factors must appear in the text
                    ' in array order.
                    factors(k).FromString(factors(k), text, value, separator, position)
                Next k
            Else
                Try
                    factors = Nothing
                Catch ex As Exception

                End Try
            End If
        End Sub

        Public Sub DeleteLoadCombination(ByRef combinations() As LoadCombination, ByRef index As Integer)
            Try
                ' Any exception in this block, including one from a Nothing array, is discarded
                ' and leaves the array unchanged.
                Dim UB As Integer = combinations.GetUpperBound(BinaryResources.GetInt(1))

                If UB = 0 Then
                    combinations = Nothing
                ElseIf UB = index Then
                    ReDim Preserve combinations(UB - BinaryResources.GetInt(0))
                Else

                    Dim i As Integer
                    ' Moves each later combination down one slot by copying it into the earlier
                    ' one, which overwrites the entry at index before the array is shrunk.
                    For i = index To UB - BinaryResources.GetInt(0)
                        combinations(i).CopyLoadCombination(combinations(i + BinaryResources.GetInt(0)), combinations(i))
                    Next

                    ReDim Preserve combinations(UB - BinaryResources.GetInt(0))

                End If
            Catch ex As Exception
            End Try
        End Sub

        Public Sub PassToBehavior(ByRef combination As LoadCombination, ByVal behavior As Integer, ByRef index As Integer, ByRef value As Integer)
            Try
                ' Behavior 0 targets LineLoadFactors and behavior GetInt(0) targets
                ' SurchargeFactors. Any other value changes nothing, and a bad index is discarded
                ' by the Catch.
                Select Case behavior
                    Case 0
                        combination.LineLoadFactors(index).Factor = value
                    Case BinaryResources.GetInt(0)
                        combination.SurchargeFactors(index).Factor = value

                End Select
            Catch ex As Exception
            End Try
        End Sub
    End Class



    Public Class LoadFactor
        Public Name As String
        Public Index As Integer
        Public Factor As Integer


        Public Sub New(ByVal loadIndex As Integer, ByVal loadName As String, ByVal loadFactor As Integer)
            Name = loadName
            Index = loadIndex
            Factor = loadFactor
        End Sub

        Public Sub New()

        End Sub

        Public Shared Sub WriteXMLarray(ByRef w As Xml.XmlWriter, ByRef factors() As LoadFactor, ByRef GENNAME As String)
            Dim UB As Integer

            w.WriteStartElement(GENNAME)
            w.WriteAttributeString(TextDecoder.Decode("", 61463), TextDecoder.Decode("", 58447))
            ' The upper bound stays -1 when the array is Nothing, so the count element is always
            ' written and ReadXMLarray can tell that no array should be allocated.
            UB = -1
            If Not factors Is Nothing Then UB = factors.GetUpperBound(BinaryResources.GetInt(1))
            w.WriteElementString(TextDecoder.Decode("", 62382), UB)
            If UB >= BinaryResources.GetInt(1) Then
                Dim i As Integer
                For i = BinaryResources.GetInt(1) To UB
                    ' Each item carries its array position as its ID attribute.
                    factors(i).WriteToXML(w, TextDecoder.Decode("", 60527), i)
                Next
            End If
            w.WriteEndElement()

        End Sub


        Public Shared Sub ReadXMLarray(ByRef nodes As Xml.XmlNodeList, ByRef factors() As LoadFactor)
            ' Starts one before the first slot, so the first item goes to slot -1 plus GetInt(0).
            Dim cnt As Integer = -1
            factors = Nothing

            Dim count As Integer
            For Each nd As Xml.XmlNode In nodes

                Select Case nd.LocalName
                    Case TextDecoder.Decode("", 61047)
                        ' The count element must come before the item elements, because the array
                        ' is only allocated here.
                        count = nd.InnerText
                        If count >= BinaryResources.GetInt(1) Then
                            ReDim factors(count)
                        End If
                    Case TextDecoder.Decode("", 58912)
                        cnt = cnt + BinaryResources.GetInt(0)
                        factors(cnt) = New LoadFactor
                        factors(cnt).ReadXML(nd.ChildNodes)
                End Select
            Next
        End Sub

        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef GENNAME As String, ByRef ID As String)
            w.WriteStartElement(GENNAME)
            ' Index and Factor are written through implicit Integer-to-string conversion, and
            ' ReadXML reverses that conversion.
            w.WriteAttributeString(TextDecoder.Decode("", 62961), ID)
            w.WriteElementString(TextDecoder.Decode("", 59695), Name)
            w.WriteElementString(TextDecoder.Decode("", 61050), Index)
            w.WriteElementString(TextDecoder.Decode("", 61138), Factor)
            w.WriteEndElement()
        End Sub

        Public Sub ReadXML(ByRef nodes As Xml.XmlNodeList)
            For Each n As Xml.XmlNode In nodes
                Select Case n.LocalName
                    Case TextDecoder.Decode("", 62069)
                        Name = n.InnerText
                    Case TextDecoder.Decode("", 62240)
                        ' Non-numeric text throws on this conversion. Child elements with unknown
                        ' names are skipped.
                        Index = n.InnerText
                    Case TextDecoder.Decode("", 59661)
                        Factor = n.InnerText
                End Select
            Next
        End Sub

        Public Sub Reset(ByVal loadIndex As Integer, ByVal loadName As String, ByVal loadFactor As Integer)
            Name = loadName
            Index = loadIndex
            Factor = loadFactor
        End Sub

        Public Sub CopyTo(ByRef LB2 As LoadFactor)
            ' LB2 must already exist, because only its fields are assigned.
            LB2.Name = Name
            LB2.Index = Index
            LB2.Factor = Factor
        End Sub

        Public Overloads Function ToString(ByRef separator As String) As String
            ' An empty name is overwritten on this object itself, not only in the returned text.
            If Name = "" Then Name = TextDecoder.Decode("", 59668)
            ' Produces name, index and factor joined by the separator, then the decoded
            ' terminator, which is the same layout FromString reads back.
            Return Name & separator & Index & separator & Factor & TextDecoder.Decode("", 61191)
        End Function
        Public Sub FromString(ByRef target As LoadFactor, ByRef text As String, ByRef value As Double, ByRef separator As String, ByRef position As Integer)
            Dim i As Integer
            Dim LoadNameString As String
            ' The name and the index each end at the separator, and the factor ends at the decoded
            ' terminator. After each field, position moves past the field text plus a fixed step.
            i = text.IndexOf(separator, position)
            LoadNameString = text.Substring(position, i - position)
            target.Name = LoadNameString
            position = position + LoadNameString.Length + BinaryResources.GetInt(0)


            i = text.IndexOf(separator, position)
            LoadNameString = text.Substring(position, i - position)
            target.Index = LoadNameString
            position = position + LoadNameString.Length + BinaryResources.GetInt(0)


            i = text.IndexOf(TextDecoder.Decode("", 58749), position)
            LoadNameString = text.Substring(position, i - position)
            target.Factor = LoadNameString
            position = position + LoadNameString.Length + BinaryResources.GetInt(3)
        End Sub


    End Class


End Module
