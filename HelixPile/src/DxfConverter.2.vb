Partial Friend Class DxfConverter

    ''' <summary>
    ''' Puts the project's layers and drawing entities into the document, on the named layout (the
    ''' model space when the name is empty); the simple blocks go in exploded. Point entities and
    ''' block references have no DXF counterpart in entityToNetDxfEntity and stay out.
    ''' </summary>
    Sub exportToDoc(a As DrawingProject, doc As netDxf.DxfDocument, layoutAdi As String, factor As Double)
        If dimStyle Is Nothing Then
            dimStyle = New netDxf.Tables.DimensionStyle("HelixPile")
            angularDimStyle = New netDxf.Tables.DimensionStyle("HelixPileAngular")
            noArrowDimStyle = New netDxf.Tables.DimensionStyle("HelixPileNoArrow")
        End If
        doc.ActiveLayout = If(String.IsNullOrEmpty(layoutAdi), "Model", layoutAdi)

        For Each lay As ObbeNia.sLayerClass In a.Entities.layers
            Dim dxfLayer As netDxf.Tables.Layer = doc.Layers.Find(Function(l) String.Equals(l.Name, lay.name, StringComparison.OrdinalIgnoreCase))
            If dxfLayer Is Nothing Then
                dxfLayer = New netDxf.Tables.Layer(lay.name)
                doc.Layers.Add(dxfLayer)
            End If
            If lay.acadColor >= 1 And lay.acadColor <= 255 Then dxfLayer.Color = New netDxf.AciColor(lay.acadColor)
            dxfLayer.IsVisible = lay.isLayerON
            dxfLayer.IsFrozen = lay.isLayerFrozen
            dxfLayer.IsLocked = lay.isLayerLocked
            dxfLayer.Lineweight = New netDxf.Lineweight(lay.lineWeight)
            If Not String.IsNullOrEmpty(lay.linetype) Then dxfLayer.LineType = New netDxf.Tables.LineType(lay.linetype)
        Next

        Dim lists As IEnumerable(Of ObbeNia.sEntityGeneric)() = {a.Entities._lines, a.Entities._polylines, a.Entities._hatches, a.Entities._texts,
            a.Entities._arcs, a.Entities._circles, a.Entities._linearDimensions, a.Entities._angularDimensions, a.Entities._entities}
        For Each list In lists
            For Each ent In list
                doc.AddEntity(entityToNetDxfEntity(ent))
            Next
        Next
        For Each block In a.Entities._simpleBlocks
            exportExplodedSimpleBlock(doc, block)
        Next
    End Sub

End Class
