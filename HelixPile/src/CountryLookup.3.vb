' Rebuilds the project's design collections from a list of XML nodes. Each collection is first
' replaced with an empty one, then each node is dispatched by its local name to the matching
' reader. Stone column sections fall back to defaults when none were read.
Partial Module CountryLookup
    Partial Public Class ProjectModel

        Public Sub ReadToXML(ByRef a As Xml.XmlNodeList)

            ' Resetting every collection first keeps data from an earlier load from surviving, and
            ' leaves empty any collection whose node is absent.
            StoneColumnSections = New List(Of StoneColumnCalculator.StoneColumn)
            GeoTextiles = New List(Of ReinforcementLists.GeoTextile)
            LoadImports = New List(Of LoadImportData.LoadImporter)
            PileFinConfigs = New List(Of PileFinModule.PileFinConfiguration)
            SuProfiles = New List(Of ProfileStore.Profile)
            MapRef = New MapDataHelpers.MapData

            ' Nodes whose names match no case below are ignored.
            For Each x As Xml.XmlNode In a
                Select Case x.LocalName
                    Case "StoneColumnSections" : Dim z = x.ChildNodes : StoneColumnCalculator.StoneColumn.ReadXMLlist(z, StoneColumnSections)
                    Case "Textiles" : Dim z = x.ChildNodes : ReinforcementLists.GeoTextile.ReadXMLlist(z, GeoTextiles)
                    Case "LoadImports" : Dim z = x.ChildNodes : LoadImportData.LoadImporter.ReadXMLlist(z, LoadImports)
                    Case "PileFinConfigs" : Dim z = x.ChildNodes : PileFinModule.PileFinConfiguration.ReadListXML(z, PileFinConfigs)
                    Case "SoilSaturProfiles" : Dim z = x.ChildNodes : ProfileStore.Profile.ReadXMLlist(z, SuProfiles)
                    Case "MapRef" : MapRef.ReadXML(x)
                    ' CBool throws if the text is neither a Boolean nor a number. The value is
                    ' stored on UnitConversions, not on the project model.
                    Case "ReadCanadianSteelMemberDatabase" : UnitConversions.ReadCanadianSteelMemberDatabase = CBool(x.InnerText)
                End Select
            Next

            ' This runs after the loop, so the defaults apply only when no node supplied any
            ' sections.
            If StoneColumnSections.Count = 0 Then SetDefaultStoneColSections()

        End Sub

    End Class
End Module
