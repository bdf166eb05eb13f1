' Defines interfaces for lookup by position: items report a vertex position, and providers return
' items by index.
Namespace obbeNia

    Public Interface searchableByPosition

        Function getPosition() As ObbeNia.sVertexType


    End Interface

    Public Interface vertexProvider

        Function getPointByIndex(index As Integer) As searchableByPosition
        Function getPointIndicesList() As List(Of Integer)
    End Interface

End Namespace
