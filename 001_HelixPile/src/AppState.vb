Module AppState
    Public ConcreteMaterials As New ConcreteMaterialList()
    Public SteelMaterials As New SteelMaterialList()
    Public DeckSections As New SpanSectionlist()
    Public PileShafting As New List(Of abutmentShallowFoundation)
    Public footings As New List(Of FootingModule.Footing)
    Public bearingList As New BearingList()

End Module
