Namespace My

    ' Attribute names of the load factor tables written to the project XML
    ' (FootingLoadFactors' WriteXMLarray and WriteXML).
    Friend Module nms
        Friend NotInheritable Class tsheetReadData
            Public Const ActiveTag As String = "Active"
            Public Const IDtag As String = "ID"
        End Class
    End Module

End Namespace
