' Stores a reference to a project item by name, index and slot, writes it to XML and reads it
' back, and looks up the referenced item in the project. WriteToXML and ReadXML must agree on
' element names, and Option Compare Text makes their Select Case matching ignore letter case.
Option Compare Text

Module ConnectorModule
    Class Connector

        ''' <summary>
        ''' Minus one marks an unset index; ReturnConnectedItem looks up only indices of one or
        ''' more, so zero and minus one give Nothing.
        ''' </summary>
        Public ItemIndex As Integer = -1
        Public ItemName As String = ""
        ''' <summary>
        ''' For result file import complete methods, shows which load on item number are we
        ''' </summary>
        ''' <remarks></remarks>
        Public Slot As Integer = 1
        Public Const StateNone = 0
        Public Const StateSet As Integer = 1
        Public Scale As Double
        Public Function Clone() As Connector
            Return New Connector With {.ItemName = ItemName, .ItemIndex = ItemIndex, .Slot = Slot}
        End Function
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "ITEM3D_CONNECTOR")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("", "")
            w.WriteElementString("Name", ItemName)
            w.WriteElementString("Node_Num", ItemIndex)
            ' Slot is saved under the Intensity element, which ReadXML maps back to Slot.
            w.WriteElementString("Intensity", Slot)
            w.WriteEndElement()
        End Sub


        Public Sub ReadXML(ByRef nodes As Xml.XmlNodeList)
            For Each node As Xml.XmlNode In nodes
                ' Elements not named here are skipped, and missing ones leave the field defaults
                ' in place; CInt throws on non-numeric text.
                Select Case node.LocalName
                    Case "Name"
                        ItemName = node.InnerText
                    Case "Node_Num"
                        ItemIndex = CInt(node.InnerText)
                    Case "Intensity"
                        Slot = CInt(node.InnerText)
                End Select
            Next
        End Sub



        ''' <summary>
        ''' Returns the connected item
        ''' </summary>
        ''' <param name="pro"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ReturnConnectedItem(ByRef pro As CountryLookup.ProjectModel) As Object
            If ItemIndex >= 1 Then
                Return CountryLookup.Project3D.ReturnProjectItem(ItemIndex, ItemName)
            Else
                Return Nothing
            End If
        End Function
    End Class


End Module
