''' <summary>
''' Moves bridge data between a BridgeModel and a BridgeEditorForm. LoadBridgeonForm fills the form
''' by calling the geometry, span, pier and abutment loaders in that order. Each loader clears its
''' grid before adding one row per span or pier component. loadBridgeGeoOnModel reads the edited
''' boxes and the pier grid back into the deck and then repositions the piers.
''' </summary>
Module BridgeViewBinder
    Sub LoadBridgeonForm(ByRef FRM_5 As BridgeEditorForm, ByRef Deck As BridgeModel)




        loadBridgeGeoOnForm(FRM_5, Deck)
        loadBridgeSpansOnForm(FRM_5, Deck)
        loadBridgePiersOnForm(FRM_5, Deck)
        loadBridgeAbutmentsOnForm(FRM_5, Deck)


    End Sub
    Sub loadBridgeGeoOnForm(ByRef FRM_5 As BridgeEditorForm, ByRef Deck As BridgeModel)


        FRM_5.LengthBox.Text = Deck.Deck.DeckPlanGeometry.Length
        FRM_5.CurvatureBox.Text = Math.Round(180 / (Deck.Deck.DeckPlanGeometry.RadiusCurv + DeepEx.DeepEx_Global.pi), 5)
        ' A zero radius shows as 0, replacing the value from the expression above.
        If Deck.Deck.DeckPlanGeometry.RadiusCurv = 0 Then
            FRM_5.CurvatureBox.Text = 0
        End If

        FRM_5.ElevationBox.Text = Deck.Deck.DeckVerticalGeometry.inclination * 180

        FRM_5.PierGrid.Rows.Clear()
        ' There is one row per boundary between neighbouring spans, holding the end of the span
        ' before it. With 3 spans the rows hold the ends of spans 1 and 2; with 0 or 1 span there
        ' are no rows.
        For location = 0 To Deck.Deck.spans.Count - 2
            FRM_5.PierGrid.Rows.Add()
            FRM_5.PierGrid.Rows(location).Cells(0).Value = "Pier " & location + 1
            FRM_5.PierGrid.Rows(location).Cells(1).Value = Deck.Deck.spans(location).EndPosition
        Next


    End Sub
    Sub loadBridgeSpansOnForm(ByRef FRM_5 As BridgeEditorForm, ByRef Deck As BridgeModel)


        'loads data from bridge class to the form

        'spans table
        FRM_5.SpanGrid.Rows.Clear()
        For location = 0 To Deck.Deck.spans.Count - 1
            FRM_5.SpanGrid.Rows.Add()
            FRM_5.SpanGrid.Rows(location).Cells(0).Value = "Span Number " & location + 1 & "" & Deck.Deck.spans(location).StartPosition & "" & Deck.Deck.spans(location).EndPosition & ""
            FRM_5.SpanGrid.Rows(location).Cells(1).Value = "0"
        Next

    End Sub
    Sub loadBridgePiersOnForm(ByRef FRM_5 As BridgeEditorForm, ByRef Deck As BridgeModel)


        'pier table
        FRM_5.PiersGrid.Rows.Clear()
        For location = 0 To Deck.PierComponents.Count - 1
            FRM_5.PiersGrid.Rows.Add()
            FRM_5.PiersGrid.Rows(location).Cells(0).Value = "Pier Number " & location + 1 & "" & Math.Round(Deck.PierComponents(location).startpoint.x, 2) & "" & Math.Round(Deck.PierComponents(location).startpoint.y, 2) & ""
            FRM_5.PiersGrid.Rows(location).Cells(1).Value = "0"
        Next
    End Sub
    Sub loadBridgeAbutmentsOnForm(ByRef FRM_5 As BridgeEditorForm, ByRef Deck As BridgeModel)




    End Sub


    'write form to model.
    Sub loadBridgeGeoOnModel(ByRef FRM_5 As BridgeEditorForm, ByRef Deck As BridgeModel)

        Dim spanLengths As New List(Of Double)
        For location = 0 To FRM_5.PierGrid.Rows.Count - 1

            ' Column 1 holds the span end positions that loadBridgeGeoOnForm wrote, and this list
            ' feeds both the deck update and adjustPiers.
            spanLengths.Add(FRM_5.PierGrid.Rows(location).Cells(1).Value)

        Next

        ' The implicit conversion from text to Double throws on a non-numeric entry before the
        ' model is touched. Dividing the elevation by 180 undoes the scaling used when it was
        ' loaded.
        Deck.addDeckPropertiesAdjustExisting(FRM_5.LengthBox.Text, 180 / (FRM_5.CurvatureBox.Text + DeepEx.DeepEx_Global.pi), FRM_5.ElevationBox.Text / 180, spanLengths, True) 'save updates

        Deck.adjustPiers(spanLengths)


    End Sub
End Module
