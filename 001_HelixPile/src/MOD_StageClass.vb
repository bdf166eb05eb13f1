Module MOD_StageClass
    ''' <summary>
    ''' The box is cleared before the Nothing check, so a Nothing list leaves it empty. Items follow
    ''' list order, so the combo index equals the stage index.
    ''' </summary>
    Sub UpdateStageListComboBox(ByRef ST As List(Of StageListHelpers.StageSettings), ByRef CBX As ComboBox)
        CBX.Items.Clear()
        If ST Is Nothing Then Exit Sub
        Dim I As Integer
        Dim s As String
        For I = 0 To ST.Count - 1
            s = ST(I).Name
            ' An unnamed stage shows its zero-based index. For example, the third stage with no
            ' name shows "2: Stage".
            If s = "" Then s = I & ": Stage"
            CBX.Items.Add(s)
        Next
    End Sub



    ''' <summary>
    ''' One soil-code choice in a stage's MultCode list.
    ''' </summary>
    Class MultCodeUse
        Public UseCode As Boolean
        Public UserCodeIndex As Integer
        Public CodesIsIncluded As Boolean
        ''' <summary>
        ''' Nothing stays Nothing rather than becoming an empty list. Each entry is rebuilt through
        ''' Clone, so edits to the copy do not reach the source list.
        ''' </summary>
        Shared Function CloneList(ByRef L As List(Of MultCodeUse)) As List(Of MultCodeUse)
            If L Is Nothing Then Return Nothing
            Dim LL As New List(Of MultCodeUse)
            For Each M As MultCodeUse In L
                LL.Add(M.Clone)
            Next
            Return LL
        End Function
        ''' <summary>
        ''' All three fields are value types, so the copy shares nothing with this instance.
        ''' </summary>
        Function Clone() As MultCodeUse
            Dim MICD As New MultCodeUse
            MICD.UseCode = UseCode
            MICD.UserCodeIndex = UserCodeIndex
            MICD.CodesIsIncluded = CodesIsIncluded
            Return MICD
        End Function
        ''' <summary>
        ''' Wraps the entries in a GENNAME element marked ID "list". L must not be Nothing.
        ''' </summary>
        Shared Sub WriteXMLlist(ByRef w As Xml.XmlWriter, ByRef GENNAME As String, ByRef L As List(Of MultCodeUse))
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", "list")
            ' Starts at -1 and is incremented before each write, so the first entry gets ID 0.
            Dim J As Integer = -1
            For Each MC As MultCodeUse In L
                J += 1
                MC.WriteToXML(w, J)
            Next
            w.WriteEndElement() 'genname
        End Sub
        ''' <summary>
        ''' wn is expected to be the child nodes of the GENNAME element. L is cleared first, so
        ''' entries are replaced, not appended. Only MultCodeUse elements are read. IDs are ignored,
        ''' so list order is document order.
        ''' </summary>
        Shared Sub ReadXMLlist(ByRef wn As Xml.XmlNodeList, ByRef L As List(Of MultCodeUse))
            L.Clear()
            For Each xn As Xml.XmlNode In wn
                Select Case xn.LocalName
                    Case "MultCodeUse"
                        Dim PP As New MultCodeUse
                        PP.ReadXML(xn.ChildNodes)
                        L.Add(PP)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' The element names must match those in ReadXML. CodesIsIncluded is stored under
        ''' "CodeIsIncluded", without the s, and renaming either side breaks reading existing files.
        ''' Values are written as their implicit string forms, such as "True" and "3".
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement("MultCodeUse")
            w.WriteAttributeString("ID", ID)

            w.WriteElementString("UseCode", UseCode)
            w.WriteElementString("UserCodeIndex", UserCodeIndex)
            w.WriteElementString("CodeIsIncluded", CodesIsIncluded)

            w.WriteEndElement() 'multcodeuse
        End Sub

        ''' <summary>
        ''' InnerText is converted implicitly. Text that is not a valid Boolean or Integer raises an
        ''' InvalidCastException. An element missing from the file leaves that field at its current
        ''' value, which is False or 0 on a new instance.
        ''' </summary>
        Public Sub ReadXML(ByRef wn As Xml.XmlNodeList)
            For Each xn As Xml.XmlNode In wn
                Select Case xn.LocalName

                    Case "UseCode"
                        UseCode = xn.InnerText

                    Case "UserCodeIndex"
                        UserCodeIndex = xn.InnerText

                    Case "CodeIsIncluded"
                        CodesIsIncluded = xn.InnerText

                End Select
            Next
        End Sub
        ''' <summary>
        ''' Returns the first entry with this index, whatever its UseCode. Returns Nothing when
        ''' there is none, so callers must check the result before use.
        ''' </summary>
        Shared Function ReturnFromCodeIndex(ByRef L As List(Of MultCodeUse), ByRef iCODE As Integer) As MultCodeUse
            For Each MC As MultCodeUse In L
                If MC.UserCodeIndex = iCODE Then Return MC
            Next
            Return Nothing
        End Function
    End Class

End Module
