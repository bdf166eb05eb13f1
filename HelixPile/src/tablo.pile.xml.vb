' Writes lists of soil code sets as nested XML. Each list becomes a wrapper element holding a
' count child and one element per entry. WriteGeneralSoilCodeArrayToXML walks the outer list and
' passes each set to WriteGeneralSoilCodeToXML. That method writes the set's fields, then three
' sub-lists whose entries are written by WriteSoilCodeCaseToXML or by each entry's own WriteToXML.
' Every list is treated as one-based, so slot 0 is never written.
Imports System.Data.Common
Imports System.Xml


Partial Module SoilCodeDefaults


    Public Sub WriteGeneralSoilCodeArrayToXML(ByRef sw As XmlWriter, ByRef DaT As List(Of SoilCodeSet), ByRef arrayName As String)
        sw.WriteStartElement(arrayName)
        sw.WriteAttributeString("آرایه", "پایه")

        ' Count is the last index written, not the list size: a Nothing list gives -1, and a
        ' four-item list gives 3 and writes items 1 to 3.
        Dim Count As Integer = -1
        If Not (DaT Is Nothing) Then Count = DaT.Count - 1
        sw.WriteElementString("تعداد", Count)

        If Count >= 1 Then
            For Index As Integer = 1 To Count
                ' The loop index becomes the entry's id attribute.
                WriteGeneralSoilCodeToXML(sw, DaT(Index), "کد", Index)
            Next
        End If

        ' Closes the array wrapper element.
        sw.WriteEndElement()
    End Sub

    Public Sub WriteGeneralSoilCodeToXML(ByRef sw As XmlWriter, ByRef DaT As SoilCodeSet, ByRef objName As String, ByRef index As String)

        sw.WriteStartElement(objName)
        sw.WriteAttributeString("شناسه", index)


        sw.WriteElementString("عنوان", DaT.Name)
        sw.WriteElementString("نوع_پارامتر", DaT.IsActive6)
        sw.WriteElementString("درجه_بندی_خاک", DaT.HasGeneralCodeMode)
        sw.WriteElementString("درجه_بندی_خاک", DaT.GeneralCodeMode)

#Region "عوامل مختلف برای یک پارامتر خاص"
        sw.WriteStartElement("حالت_پارامترها")
        sw.WriteAttributeString("شناسه", "کلی")

        ' Cases follow the same one-based rule, so a single-item list writes a count of 0 and no
        ' entries.
        Dim Count As Integer = -1
        If Not (DaT.Cases Is Nothing) Then Count = DaT.Cases.Count - 1
        sw.WriteElementString("تعداد", Count)

        If Count >= 1 Then
            For i As Integer = 1 To Count
                WriteSoilCodeCaseToXML(sw, DaT.Cases(i), i)
            Next
        End If

        sw.WriteEndElement()
#End Region

#Region "پارامتر فرعی برای یک پارامتر خاص "
        Count = -1
        If Not (DaT.PileResistanceCases Is Nothing) Then Count = DaT.PileResistanceCases.Count - 1
        sw.WriteStartElement("محاسبه_ظرفیت_باربری_آستانه_ای_پایه")
        sw.WriteAttributeString("شناسه", "کلی")
        sw.WriteElementString("تعداد", Count)

        If Count >= 1 Then

            For i As Integer = 1 To Count
                ' Each resistance case writes its own element and receives its index as the id.
                DaT.PileResistanceCases(i).WriteToXML(sw, i)
            Next
        End If
        sw.WriteEndElement()
#End Region

#Region "عوامل مختلف برای پای Excavation  پایه خاص "
        Count = -1
        If Not (DaT.Reinforcements Is Nothing) Then Count = DaT.Reinforcements.Count - 1
        sw.WriteStartElement("محاسبه_ظرفیت_باربری_آستانه_ای")
        sw.WriteAttributeString("شناسه", "کلی")
        sw.WriteElementString("تعداد", Count)

        If Count >= 1 Then
            For i As Integer = 1 To Count
                DaT.Reinforcements(i).WriteToXML(sw, i)
            Next
        End If
        sw.WriteEndElement()
#End Region

        ' Closes this set's element, so all three sub-list wrappers sit inside it.
        sw.WriteEndElement()
    End Sub


End Module
