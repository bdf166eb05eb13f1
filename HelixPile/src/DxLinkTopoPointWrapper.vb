''' <summary>
''' Converts a TopoPointCollection to XML text and parses XML text back into one; each shared
''' function forwards directly to the DeepExLink XML utilities.
''' </summary>
Public Class DxLinkTopoPointWrapper
    Public Shared Function ExportToSingleLineXmlString(ByRef pointCollection As ObbeNiaMark2.TopoPointCollection) As String
        Return DeepExLink.Utilities.XML.ExportToSingleLineXmlString(pointCollection)
    End Function
    ''' <summary>
    ''' omitDeclaration is passed to the library call unchanged.
    ''' </summary>
    Public Shared Function ExportToXmlString(ByRef pointCollection As ObbeNiaMark2.TopoPointCollection, omitDeclaration As Boolean) As String
        Return DeepExLink.Utilities.XML.ExportToXMLstring(pointCollection, omitDeclaration)
    End Function


    ''' <summary>
    ''' The generic argument sets the parsed result type to TopoPointCollection.
    ''' </summary>
    Public Shared Function ImportFromXml(xmlString As String) As ObbeNiaMark2.TopoPointCollection
        Return DeepExLink.Utilities.XML.ImportFromXMLString(Of ObbeNiaMark2.TopoPointCollection)(xmlString)
    End Function
End Class
