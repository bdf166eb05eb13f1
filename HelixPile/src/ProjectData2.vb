''' <summary>
''' Gathers one project's tieback, strut, section, wall, lagging, boring, soil-layer, timber-section
''' and style collections into one object, together with the drawing view that owns them and a
''' source name. The constructor keeps the caller's own arrays and lists, so the caller and this
''' object share them and a later edit on either side shows on both. TextItems is the one exception:
''' it is a separate list.
''' </summary>
Friend Class ProjectData2

    ''' <summary>
    ''' Defines the variables to store data for export or backup
    ''' </summary>
    Friend FrameItems() As Calculations.Tieback
    Friend SectionItems() As StrutFunctions.StrutSection
    Friend DimensionItems() As SectionModule.ConcreteSection
    ''' <summary>
    ''' The constructor always overwrites this starting array, because field initializers run before
    ''' the constructor body; the same holds for the lists created for LayerItems and HatchItems.
    ''' </summary>
    Friend MaterialItems As UnitConversions.NamedSeries() = New UnitConversions.NamedSeries(BinaryResources.GetInt(0) - 1) {}
    Friend ViewItems() As SummaryTableBuilder.DesignSection
    Friend LayerItems As New List(Of WaleSectionModule.WaleSection)
    Friend WallItems() As WallDesign.Wall
    Friend SymbolItems() As LaggingDesign.TimberLagging
    Friend BlockItems() As LaggingDesign.ConcreteLagging
    ''' <summary>
    ''' The constructor keeps this list and copies the caller's items into it, rather than replacing
    ''' it.
    ''' </summary>
    Friend TextItems As New List(Of BoringHelpers.Boring)
    Friend HatchItems As New List(Of EarthPressure.SoilLayer2)
    Friend ImageItems As List(Of StrutModel.Strut)
    Friend ToleranceItems As List(Of TimberSectionLibrary.TimberSection)
    Friend StyleItems() As GraphDrawing2.SeriesStyle
    Friend NoteItems As List(Of BeamJackModule.JackBeam)
    Friend Owner As ProjectDrawingView
    Friend SourceName As String

    ''' <summary>
    ''' None of the ByRef parameters is reassigned, so ByRef has no effect on the caller here;
    ''' soilLayers is stored as HatchItems.
    ''' </summary>
    Public Sub New(ByRef p_owner As ProjectDrawingView, ByRef p_viewItems() As SummaryTableBuilder.DesignSection, ByRef p_frameItems() As Calculations.Tieback,
                   ByRef p_sectionItems() As StrutFunctions.StrutSection, ByRef p_dimensionItems() As SectionModule.ConcreteSection, ByRef p_materialItems() As UnitConversions.NamedSeries,
                   ByRef p_layerItems As List(Of WaleSectionModule.WaleSection), ByRef p_wallItems() As WallDesign.Wall, ByRef p_symbolItems() As LaggingDesign.TimberLagging,
                   ByRef p_blockItems() As LaggingDesign.ConcreteLagging, ByRef p_textItems As List(Of BoringHelpers.Boring), ByRef soilLayers As List(Of EarthPressure.SoilLayer2),
                   ByRef p_imageItems As List(Of StrutModel.Strut), ByRef p_styleItems() As GraphDrawing2.SeriesStyle, ByRef p_sourceName As String, ByRef p_toleranceItems As List(Of TimberSectionLibrary.TimberSection))
        Owner = p_owner
        ViewItems = p_viewItems
        FrameItems = p_frameItems
        SectionItems = p_sectionItems
        DimensionItems = p_dimensionItems
        MaterialItems = p_materialItems
        LayerItems = p_layerItems
        WallItems = p_wallItems
        SymbolItems = p_symbolItems
        BlockItems = p_blockItems
        ' Because the items are copied, adding to or removing from p_textItems afterwards does not
        ' change TextItems; a Nothing argument makes AddRange throw ArgumentNullException.
        TextItems.AddRange(p_textItems)
        HatchItems = soilLayers
        ImageItems = p_imageItems
        StyleItems = p_styleItems
        SourceName = p_sourceName
        ToleranceItems = p_toleranceItems
    End Sub
End Class
