Partial Friend Module ConstructionTeamXml
    ''' <summary>
    ''' Parses a text record starting at ptr. The first field, ending at a comma, is the item count.
    ''' A negative count yields one empty item and stops. Otherwise the loop runs from 0 to the
    ''' count inclusive, so a count of 2 reads three items. ptr is ByRef and ends just past the
    ''' parsed data. A missing separator gives IndexOf -1 and a negative Substring length, which
    ''' throws.
    ''' </summary>
    Public Sub StringToGeneralExpense(ByRef A As ExpenseGroup, ByRef B As String, ByRef ptr As Integer, ByRef THIS_NAME As String)
        Dim itemCount As Integer
        Dim sepPos As Integer
        A = New ExpenseGroup()
        sepPos = B.IndexOf(",", ptr)
        Dim temp1 As String = B.Substring(ptr, sepPos - ptr)
        itemCount = CInt(temp1)
        If itemCount < 0 Then
            A.Orders.Add(New ExpenseItem)
            Exit Sub
        End If
        ' The pointer skips the count text plus three characters: the comma and the two characters
        ' after it. With ptr 0 and count "2", ptr becomes 4.
        ptr = ptr + temp1.Length + 3
        For i = 0 To itemCount
            A.Orders.Add(New ExpenseItem)
            sepPos = B.IndexOf(vbTab, ptr)
            temp1 = B.Substring(ptr, sepPos - ptr)
            A.Orders(i).OrderNo = temp1
            ptr = ptr + temp1.Length + 1
            sepPos = B.IndexOf(vbTab, ptr)
            temp1 = B.Substring(ptr, sepPos - ptr)
            ' A date that cannot be converted becomes today's date instead of stopping the parse.
            Try
                A.Orders(i).Edate = CDate(temp1)
            Catch ex As Exception
                A.Orders(i).Edate = Today
            End Try
            ptr = ptr + temp1.Length + 1
            sepPos = B.IndexOf(vbTab, ptr)
            temp1 = B.Substring(ptr, sepPos - ptr)
            A.Orders(i).Name = temp1
            ptr = ptr + temp1.Length + 1
            sepPos = B.IndexOf(vbTab, ptr)
            temp1 = B.Substring(ptr, sepPos - ptr)
            A.Orders(i).Type = temp1
            ptr = ptr + temp1.Length + 1
            sepPos = B.IndexOf(vbTab, ptr)
            temp1 = B.Substring(ptr, sepPos - ptr)
            ' Unlike the date, a cost that is not numeric throws and ends the whole parse.
            A.Orders(i).Cost = CDbl(temp1)
            ptr = ptr + temp1.Length + 1
            sepPos = B.IndexOf(vbTab, ptr)
            temp1 = B.Substring(ptr, sepPos - ptr)
            A.Orders(i).Quantity = temp1
            ptr = ptr + temp1.Length + 1
            sepPos = B.IndexOf(vbTab, ptr)
            temp1 = B.Substring(ptr, sepPos - ptr)
            A.Orders(i).Unit = temp1
            ptr = ptr + temp1.Length + 1
            sepPos = B.IndexOf(vbTab, ptr)
            temp1 = B.Substring(ptr, sepPos - ptr)
            A.Orders(i).Contact = temp1
            ptr = ptr + temp1.Length + 1
            sepPos = B.IndexOf(vbTab, ptr)
            temp1 = B.Substring(ptr, sepPos - ptr)
            A.Orders(i).ContactCompany = temp1
            ptr = ptr + temp1.Length + 1
            sepPos = B.IndexOf(vbTab, ptr)
            temp1 = B.Substring(ptr, sepPos - ptr)
            A.Orders(i).ContactTel = temp1
            ptr = ptr + temp1.Length + 1
            ' The last field of each item, the email, ends at a comma rather than a tab. As after
            ' the count, three characters are skipped before the next item starts.
            sepPos = B.IndexOf(",", ptr)
            temp1 = B.Substring(ptr, sepPos - ptr)
            A.Orders(i).ContactEmail = temp1
            ptr = ptr + temp1.Length + 3
        Next
    End Sub
    ''' <summary>
    ''' Writes one element named THIS_NAME whose DEL_NAME attribute is "REGULAR". The three shift
    ''' arrays go through XmlStore helpers, and each scalar setting becomes a child element whose
    ''' text is the value converted to a string. ReadConstructionTeamToXML reads these child names
    ''' back.
    ''' </summary>
    Public Sub WriteConstructionTeamToXML(ByRef xmlOut As System.Xml.XmlWriter, ByRef A As ConstructionTeam, ByRef THIS_NAME As String, ByRef DEL_NAME As String)
        xmlOut.WriteStartElement(THIS_NAME)
        xmlOut.WriteAttributeString(DEL_NAME, "REGULAR")
        XmlStore.WriteBooleanArrayToXM(xmlOut, "SHIFT_EFF_USE", A.SHIFT_EFF_USE, "INTEGER")
        XmlStore.WriteDoubleArrayToXM(xmlOut, "SHIFT_EFF", A.SHIFT_EFF, "INTEGER")
        XmlStore.WriteDoubleArrayToXM(xmlOut, "SHIFT_Cost_F", A.SHIFT_Cost_F, "INTEGER")

        xmlOut.WriteElementString("Use_Wall_CONC_Delay", A.Use_Wall_CONC_Delay)
        xmlOut.WriteElementString("Use_Wall_Delay_ALL", A.Use_Wall_Delay_ALL)
        xmlOut.WriteElementString("Wall_Tdelay", A.Wall_Tdelay)
        xmlOut.WriteElementString("Use_EXC_Overlap", A.Use_EXC_Overlap)

        xmlOut.WriteElementString("EXC_Toverlap", A.EXC_Toverlap)

        xmlOut.WriteElementString("EXC_ChargeDownTime", A.EXC_ChargeDownTime)
        xmlOut.WriteElementString("SLABS_UseCuring", A.SLABS_UseCuring)
        xmlOut.WriteElementString("Slabs_Tcuring", A.Slabs_Tcuring)
        xmlOut.WriteElementString("TB_ChargeDownTime", A.TB_ChargeDownTime)
        xmlOut.WriteElementString("SHIFTS_REG", A.SHIFTS_REG)
        xmlOut.WriteElementString("SHIFTS_SAT", A.SHIFTS_SAT)
        xmlOut.WriteElementString("SHIFTS_SUN", A.SHIFTS_SUN)
        xmlOut.WriteElementString("SAT_WORK", A.SAT_WORK)
        xmlOut.WriteElementString("SUN_WORK", A.SUN_WORK)
        xmlOut.WriteElementString("OVER_REG", A.OVER_REG)
        xmlOut.WriteElementString("OVER_SAT", A.OVER_SAT)
        xmlOut.WriteElementString("OVER_SUN", A.OVER_SUN)
        xmlOut.WriteElementString("OVER_REG_USE", A.OVER_REG_USE)
        xmlOut.WriteElementString("OVER_SAT_USE", A.OVER_SAT_USE)
        xmlOut.WriteElementString("OVER_SUN_USE", A.OVER_SUN_USE)
        ' When Crews is Nothing, the GeneralCrews element is left out, and reading the file back
        ' then leaves Crews as Nothing.
        If A.Crews IsNot Nothing Then
            xmlOut.WriteStartElement("GeneralCrews")
            xmlOut.WriteStartAttribute(DEL_NAME, "INTEGER")
            Dim upperBound As Integer = A.Crews.GetUpperBound(0)
            ' CNT stores the array's upper bound, not its length: three crews are written as CNT
            ' 2. The reader treats it the same way.
            xmlOut.WriteElementString("CNT", upperBound)
            For I = 0 To A.Crews.GetUpperBound(0)
                WriteGeneralCrewToXML(xmlOut, A.Crews(I), "ConstructionStaff", I)
            Next
            xmlOut.WriteEndElement()
        End If
        xmlOut.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Crews is reset first, so a document without GeneralCrews gives no crews. Child elements with
    ''' unknown names are ignored. A boolean or number whose text will not convert throws; nothing
    ''' here catches it.
    ''' </summary>
    Public Sub ReadConstructionTeamToXML(ByRef X As System.Xml.XmlNode, ByRef A As ConstructionTeam)
        Dim ni, n As Integer
        A.Crews = Nothing
        For Each i As Xml.XmlNode In X.ChildNodes
            Select Case i.LocalName
                Case "SHIFT_EFF_USE"
                    XmlStore.ReadBooleanArrayFromXML(i, A.SHIFT_EFF_USE)
                Case "SHIFT_EFF"
                    XmlStore.ReadDoubleArrayFromXML(i, A.SHIFT_EFF)
                Case "SHIFT_Cost_F"
                    XmlStore.ReadDoubleArrayFromXML(i, A.SHIFT_Cost_F)
                Case "Use_Wall_CONC_Delay"
                    A.Use_Wall_CONC_Delay = CBool(i.InnerText)
                Case "Use_Wall_Delay_ALL"
                    A.Use_Wall_Delay_ALL = CBool(i.InnerText)
                Case "Wall_Tdelay"
                    A.Wall_Tdelay = CDbl(i.InnerText)
                Case "Use_EXC_Overlap"
                    A.Use_EXC_Overlap = CBool(i.InnerText)
                Case "EXC_Toverlap"
                    A.EXC_Toverlap = CDbl(i.InnerText)
                Case "EXC_ChargeDownTime"
                    A.EXC_ChargeDownTime = CBool(i.InnerText)
                Case "SLABS_UseCuring"
                    A.SLABS_UseCuring = CBool(i.InnerText)
                Case "Slabs_Tcuring"
                    A.Slabs_Tcuring = CDbl(i.InnerText)
                Case "TB_ChargeDownTime"
                    A.TB_ChargeDownTime = CBool(i.InnerText)
                Case "SHIFTS_REG"
                    A.SHIFTS_REG = CDbl(i.InnerText)
                Case "SHIFTS_SAT"
                    A.SHIFTS_SAT = CDbl(i.InnerText)
                Case "SHIFTS_SUN"
                    A.SHIFTS_SUN = CDbl(i.InnerText)
                Case "SAT_WORK"
                    A.SAT_WORK = CBool(i.InnerText)
                Case "SUN_WORK"
                    A.SUN_WORK = CBool(i.InnerText)
                Case "OVER_REG"
                    A.OVER_REG = CDbl(i.InnerText)
                Case "OVER_SAT"
                    A.OVER_SAT = CDbl(i.InnerText)
                Case "OVER_SUN"
                    A.OVER_SUN = CDbl(i.InnerText)
                Case "OVER_REG_USE"
                    A.OVER_REG_USE = CBool(i.InnerText)
                Case "OVER_SAT_USE"
                    A.OVER_SAT_USE = CBool(i.InnerText)
                Case "OVER_SUN_USE"
                    A.OVER_SUN_USE = CBool(i.InnerText)
                Case "GeneralCrews"
                    ' ni counts crew nodes from -1, so the first crew fills slot 0.
                    ni = -1
                    For Each ii As Xml.XmlNode In i.ChildNodes
                        Select Case ii.LocalName
                            Case "CNT"
                                n = CInt(ii.InnerText)
                                ' CNT must come before the crew nodes, because crews seen before
                                ' the array exists are skipped. The upper bound is capped at the
                                ' child count minus one, and that count includes the CNT node
                                ' itself. With CNT 5 and three crews there are four children, so
                                ' the upper bound is 3 and the array has four slots, three of them
                                ' filled. A negative CNT leaves Crews as Nothing.
                                If n >= 0 Then A.Crews = New GeneralCrew(Math.Min(n, i.ChildNodes.Count - 1)) {}
                            Case "GeneralCrew"
                                ni = ni + 1
                                ' Crew nodes beyond the array's upper bound are dropped without
                                ' any error.
                                If A.Crews IsNot Nothing AndAlso ni <= A.Crews.GetUpperBound(0) Then
                                    ReadGeneralCrewXML(ii, A.Crews(ni))
                                End If
                        End Select
                    Next

            End Select
        Next
    End Sub
End Module
