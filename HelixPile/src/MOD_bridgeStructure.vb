''' <summary>
''' Moves bridge data between a BridgeModel and the BridgeEditorForm in both directions.
''' LoadBridgeonForm fills the geometry boxes and the pier, span and pier-component grids from the
''' model. loadBridgeGeoOnModel reads the pier grid and the text boxes back, updates the deck, and
''' then repositions the piers. Curvature is shown as the reciprocal of the plan radius, and
''' elevation as a percentage of the deck inclination.
''' </summary>
Module MOD_bridgeStructure


    Sub LoadBridgeonForm(ByRef form As BridgeEditorForm, ByRef model As BridgeModel)
        loadBridgeGeoOnForm(form, model)
        loadBridgeSpansOnForm(form, model)
        loadBridgePiersOnForm(form, model)
        loadBridgeAbutmentsOnForm(form, model)
    End Sub
    Sub loadBridgeGeoOnForm(ByRef form As BridgeEditorForm, ByRef model As BridgeModel)
        form.LengthBox.Text = model.Deck.DeckPlanGeometry.Length
        ' The tiny offset keeps a zero radius from dividing by zero, so radius 200 gives 0.005.
        form.CurvatureBox.Text = Math.Round(1 / (model.Deck.DeckPlanGeometry.RadiusCurv + 0.0000001), 5)
        ' A zero radius would otherwise show about 10000000, so the box is overwritten with 0.
        If model.Deck.DeckPlanGeometry.RadiusCurv = 0 Then form.CurvatureBox.Text = 0
        ' The inclination is shown as a percentage, so 0.02 is displayed as 2.
        form.ElevationBox.Text = model.Deck.DeckVerticalGeometry.inclination * 100

        'load pier locations
        form.PierGrid.Rows.Clear()
        ' There is one pier row per interior support, placed at the end of span i. With 3 spans, 2
        ' rows are written, and with no spans the loop does not run.
        For i = 0 To model.Deck.spans.Count - 2
            form.PierGrid.Rows.Add()
            form.PierGrid.Rows(i).Cells(0).Value = "Pier " & i + 1
            form.PierGrid.Rows(i).Cells(1).Value = model.Deck.spans(i).EndPosition
        Next
    End Sub
    Sub loadBridgeSpansOnForm(ByRef form As BridgeEditorForm, ByRef model As BridgeModel)
        form.SpanGrid.Rows.Clear()
        For i = 0 To model.Deck.spans.Count - 1
            form.SpanGrid.Rows.Add()
            form.SpanGrid.Rows(i).Cells(0).Value = "span " & i + 1 & ", " & model.Deck.spans(i).StartPosition & "m to " & model.Deck.spans(i).EndPosition & "m "
            form.SpanGrid.Rows(i).Cells(1).Value = "edit"
        Next
    End Sub
    Sub loadBridgePiersOnForm(ByRef form As BridgeEditorForm, ByRef model As BridgeModel)
        form.PiersGrid.Rows.Clear()
        For i = 0 To model.pierComponents.Count - 1
            form.PiersGrid.Rows.Add()
            form.PiersGrid.Rows(i).Cells(0).Value = "Pier " & i + 1 & ", x: " & Math.Round(model.pierComponents(i).startpoint.x, 2) & " m , y:" & Math.Round(model.pierComponents(i).startpoint.y, 2) & " m "
            form.PiersGrid.Rows(i).Cells(1).Value = "edit"
        Next
    End Sub
    Sub loadBridgeAbutmentsOnForm(ByRef form As BridgeEditorForm, ByRef model As BridgeModel)

    End Sub
    Sub loadBridgeGeoOnModel(ByRef form As BridgeEditorForm, ByRef model As BridgeModel)
        Dim pierloc = New List(Of Double)
        For i = 0 To form.PierGrid.Rows.Count - 1
            pierloc.Add(form.PierGrid.Rows(i).Cells(1).Value)
        Next
        ' This reverses the form conversions, so curvature 0 becomes a radius of about 10000000
        ' and 2 percent becomes 0.02. The deck is updated before adjustPiers runs.
        model.addDeckPropertiesAdjustExisting(form.LengthBox.Text, 1 / (CDbl(form.CurvatureBox.Text) + 0.0000001), CDbl(form.ElevationBox.Text) / 100, pierloc, True)
        model.adjustPiers(pierloc)
    End Sub


End Module
