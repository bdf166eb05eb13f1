Module AppState
    Public ConcreteMaterials As New ConcreteMaterialList()
    Public SteelMaterials As New SteelMaterialList()
    Public DeckSections As New SpanSectionlist()
    Public PileShafting As New List(Of abutmentShallowFoundation)
    Public footings As New List(Of FootingModule.Footing)
    Public bearingList As New BearingList()

    ' Settings of the settings form (FRM_Settings) and the main form.
    Public OptionIndex As Integer
    Public OpenWelcomeOnStartup As Boolean
    Public UseAsDefault As Boolean
    Public DisplayOptionOneOn As Boolean
    Public DisplayOptionTwoOn As Boolean
    Public DisplayOptionThreeOn As Boolean
    Public DisplayOptionFiveOn As Boolean
    Public CommonFont As Font = UnitConversions.ValueFont
    Public HeadingFont As Font = UnitConversions.TitleFont
    Public AutoUpdate As Boolean
    ''' <summary>The axis of the force shown in the status bar: 1 the Y axis, else the Z axis.</summary>
    Public ForceAxis As Integer
    ''' <summary>The kind of the seismic form's editing: 0 gives its title one caption, else the other.
    ''' Nothing in this program sets it, so it stays 0.</summary>
    Public nType As Integer

    ' Edition, sale-region and protection flags. Nothing in this program sets them: they keep the
    ' answer of a program without a licence (the branch each caller takes when the flag is not set).
    Public Enforce_IN_CHILE_FOR_SALE As Boolean
    Public IsPileTypes_NHMode As Boolean
    Public IsPileTypes_HMode As Boolean
    Public IsPadEnabled As Boolean
    Public Front_End_Debug_ As Boolean

End Module
