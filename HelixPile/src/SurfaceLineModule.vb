' Keeps borings and layer lines consistent with a renumbered soil list, and builds the point
' sequences (ValuesX, ValuesZ) that trace the ground surface and each layer boundary across the
' view. UpdateBoringsforNewSoils and UpdateLayerLinesforNewSoils take the same NewSoilNumbers
' list, where position k holds the soil number that becomes index k, and rewrite stored indexes to
' those positions. DetermineSurface and DetermineLayerLines work on sorted copies of the active
' borings, so the caller's list is left in its order. DetermineLayersToBeRemoved calls
' DetermineLayerLines once per layer plus once for a bottom line at Boundaries.Bottom. Boring and
' layer collections are read from index 1, with index 0 left out of the loops.
Partial Friend Module SurfaceLineModule
    Public LayerCounter As Integer
    Public SoilProfiles() As PointSeries

    ''' <summary>
    ''' Removes layers whose soil is not in NewSoilNumbers, remaps the rest to their new positions
    ''' and recomputes Ko, starting from boring 1. A boring left with no real layers gets a single
    ''' layer of soil 1.
    ''' </summary>
    Public Sub UpdateBoringsforNewSoils(ByVal NewSoilNumbers As List(Of Integer), ByRef Job As CountryLookup.ProjectModel)
        Dim msg As String = ""
        Dim i As Integer, j As Integer
        Dim OldSoilNum As Integer
        Dim topLayer As BoringHelpers.SoilLayer
        Dim topEL As Double
        Dim keepSoilNums As New List(Of Integer)
        keepSoilNums.AddRange(NewSoilNumbers)
        ' Soil index 0 is kept as well, so layers carrying index 0 are never removed.
        keepSoilNums.Add(0)
        For i = 1 To Job.Borings.Count - 1
            ' A count of 1 means only the layer at index 0 exists; a top layer at the boring's Z
            ' is added so Layers(1) can be read next.
            If Job.Borings(i).Layers.Count = 1 Then
                topLayer = New BoringHelpers.SoilLayer
                topLayer.EL = Job.Borings(i).Z
                topLayer.SoilTypeIndex = 1
                topLayer.OCR = BinaryResources.GetDouble(9)
                Job.Borings(i).Layers.Add(topLayer)
            End If
            ' The top elevation is saved before removal because the original top layer may be
            ' deleted; it is written back to the new Layers(1) afterwards.
            topEL = Job.Borings(i).Layers(1).EL
LOOPA:
            ' Removing an item inside For Each invalidates the enumerator, so after each removal
            ' the scan restarts from the first layer.
            For Each Layer In Job.Borings(i).Layers
                If Not keepSoilNums.Contains(Layer.SoilTypeIndex) Then
                    Job.Borings(i).Layers.Remove(Layer)
                    GoTo LOOPA
                End If
            Next
            If (Job.Borings(i).Nlayers >= 1) Then
                For j = 1 To Job.Borings(i).Nlayers
                    OldSoilNum = Job.Borings(i).Layers(j).SoilTypeIndex
                    ' The new index is the position k of the old soil number in NewSoilNumbers;
                    ' for example, if NewSoilNumbers(2) = 5, a layer of soil 5 becomes soil 2.
                    ' Layers with no match keep their old index.
                    For k As Integer = 1 To EarthPressure.LayerCount
                        If OldSoilNum = NewSoilNumbers(k) Then
                            Job.Borings(i).Layers(j).SoilTypeIndex = k
                            msg &= "Boring number " & CStr(i) & _
                            " Old soil number at layer " & CStr(j) & " = " & CStr(OldSoilNum) & _
                            " now a new soil number of " & CStr(NewSoilNumbers(k)) & vbCrLf
                            Exit For
                        End If
                    Next
                Next
            Else
                ' With no layers left beyond index 0, one blank layer is added and j is set to 1
                ' so the assignments below target it.
                If Job.Borings(i).Layers.Count = 1 Then
                    Job.Borings(i).Layers.Add(New BoringHelpers.SoilLayer)
                    j = 1
                End If
                Job.Borings(i).Layers(j).SoilTypeIndex = 1
                Job.Borings(i).Layers(j).OCR = BinaryResources.GetDouble(9)

                ' This Ko uses the parameters of sleeve 1, since the layer was just set to soil 1.
                Job.Borings(i).Layers(j).Ko = Job.Sleeves(1).KoNormallyConsolidated * (Job.Borings(i).Layers(1).OCR ^ Job.Sleeves(1).NormalisedOcr)
                msg &= "Boring number " & CStr(i) & _
                    " Old soil number at layer " & CStr(j) & " = " & CStr(OldSoilNum) & _
                    " now a new soil number of 1" & vbCrLf
            End If
            'reset topEL
            Job.Borings(i).Layers(1).EL = topEL
            'Update Ko for the soils
            For j = 1 To Job.Borings(i).Nlayers - 1
                ' Ko = KoNormallyConsolidated × OCR ^ NormalisedOcr, taken from the sleeve at the
                ' layer's soil index; for example 0.5 × 4 ^ 0.5 = 1.0. The loop stops at Nlayers -
                ' 1.
                Job.Borings(i).Layers(j).Ko = Job.Sleeves(Job.Borings(i).Layers(j).SoilTypeIndex).KoNormallyConsolidated * (Job.Borings(i).Layers(j).OCR ^ Job.Sleeves(Job.Borings(i).Layers(j).SoilTypeIndex).NormalisedOcr)
            Next
        Next 'i boring

    End Sub
    ''' <summary>
    ''' Equality is whatever Boring.Equals defines.
    ''' </summary>
    Public Function CompareBorings(ByRef BoringA As BoringHelpers.Boring, ByRef BoringB As BoringHelpers.Boring) As Boolean
        Return BoringA.Equals(BoringB)

    End Function

    ''' <summary>
    ''' Determines geometry variables ValuesX() and ValuesZ() geometry case for use in layerline pressure analysis
    ''' </summary>
    Public Sub DetermineSurface(ByRef dataline As LabelSeries, ByVal IsLayerLine As Boolean, ByVal Data As GraphDrawing2.GraphSettings, ByRef Boundaries As ProjectInfoHelper.ProjectInfo2, ByVal ActiveBorings As List(Of BoringHelpers.Boring))
        Dim Nborings As Integer = ActiveBorings.Count - 1
        ' The array is sized so that indexes 1 to Nborings match the list, leaving index 0 unused.
        Dim NewBorings(Nborings) As BoringHelpers.Boring
        Dim TempBoring As New BoringHelpers.Boring(False, False)
        Dim i As Integer
        Dim j As Integer
        For i = 1 To Nborings
            NewBorings(i) = New BoringHelpers.Boring(False, False)
            ActiveBorings(i).CopyTo(NewBorings(i), False, False)
        Next
        If Nborings > 1 Then
            ' Exchange sort by ascending X; entries are swapped by copying contents through
            ' TempBoring rather than swapping references.
            For i = 1 To Nborings - 1
                For j = i + 1 To Nborings
                    If NewBorings(i).X > NewBorings(j).X Then
                        NewBorings(i).CopyTo(TempBoring, False, False)
                        NewBorings(j).CopyTo(NewBorings(i), False, False)
                        TempBoring.CopyTo(NewBorings(j), False, False)
                    End If
                Next
            Next
        End If
        dataline.IsValid = IsLayerLine
        Try
            Dim NumberOfPoints As Integer = 0
            ' Points are built only for a layer line. Any exception ends the build silently,
            ' leaving the arrays as filled so far.
            If dataline.IsValid Then
                Dim NumBorobingPlusLeftandRight As Integer = 1 + Nborings + 2
                ReDim dataline.ValuesX(NumberOfPoints)
                ReDim dataline.ValuesZ(NumberOfPoints)
                NumberOfPoints = 0
                'Left edge of view
                dataline.ValuesX(NumberOfPoints) = Boundaries.Left
                ' The left edge takes the top elevation of the leftmost boring, even when that
                ' boring lies outside the view.
                dataline.ValuesZ(NumberOfPoints) = NewBorings(1).EL(1)
                For i = 1 To Nborings
                    ' Only borings strictly inside the left and right bounds add a point; a boring
                    ' exactly on a bound is left out.
                    If NewBorings(i).X > Boundaries.Left And NewBorings(i).X < Boundaries.Right Then
                        NumberOfPoints = NumberOfPoints + 1
                        ReDim Preserve dataline.ValuesX(NumberOfPoints)
                        ReDim Preserve dataline.ValuesZ(NumberOfPoints)
                        dataline.ValuesX(NumberOfPoints) = NewBorings(i).X
                        dataline.ValuesZ(NumberOfPoints) = NewBorings(i).EL(1)
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Determines geometry variables ValuesX() and ValuesZ() geometry case for use in layerline pressure analysis
    ''' </summary>
    Public Sub DetermineSurface(ByRef dataline As LabelSeries, ByVal IsLayerLine As Boolean, ByRef Line As WallAnalysis.RetainingWall, ByVal Data As GraphDrawing2.GraphSettings, ByRef Boundaries As ProjectInfoHelper.ProjectInfo2, ByVal ActiveBorings As List(Of BoringHelpers.Boring))
        Dim Nborings As Integer = ActiveBorings.Count - 1
        Dim NewBorings As New List(Of BoringHelpers.Boring)

        ' The list overload copies the borings into a new list and orders that copy with
        ' SortBoringListBasedOnX, so the caller's list is not reordered.
        ActiveBorings(0).CopyTo(ActiveBorings, NewBorings)
        'copy the activeborings and sort the new borings
        ActiveBorings(0).SortBoringListBasedOnX(NewBorings)
        dataline.IsValid = IsLayerLine
        Try
            Dim NumberOfPoints As Integer = 0
            If dataline.IsValid Then
                Dim NumBorobingPlusLeftandRight As Integer = 1 + Nborings + 2
                ReDim dataline.ValuesX(NumberOfPoints)
                ReDim dataline.ValuesZ(NumberOfPoints)
                NumberOfPoints = 0
                'Left edge of view
                dataline.ValuesX(NumberOfPoints) = Boundaries.Left
                ' The surface here is the EL of each boring's first layer.
                dataline.ValuesZ(NumberOfPoints) = NewBorings(1).Layers(1).EL
                Dim TopLayeIntersectRight As Integer
                For i As Integer = 1 To Nborings
                    If NewBorings(i).X > Boundaries.Left And NewBorings(i).X < Boundaries.Right Then
                        NumberOfPoints = NumberOfPoints + 1
                        ReDim Preserve dataline.ValuesX(NumberOfPoints)
                        ReDim Preserve dataline.ValuesZ(NumberOfPoints)
                        dataline.ValuesX(NumberOfPoints) = NewBorings(i).X
                        dataline.ValuesZ(NumberOfPoints) = NewBorings(i).Layers(1).EL
                        TopLayeIntersectRight = i
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Determines geometry variables ValuesX() and ValuesZ() geometry case for use in 
    ''' layerline pressure analysis
    ''' </summary>
    Public Sub DetermineLayerLines(ByRef dataline As LabelSeries, ByVal IsLayerLine As Boolean, ByVal LayerNumber As Integer, ByRef Line As WallAnalysis.RetainingWall, ByVal Data As GraphDrawing2.GraphSettings, ByRef Boundaries As ProjectInfoHelper.ProjectInfo2, ByVal ActiveBorings As List(Of BoringHelpers.Boring))
        ' Builds the boundary line of layer LayerNumber: a left-edge point, a point at each boring
        ' inside the view, and a right-edge point. The wall footprint is then spliced into the
        ' segment that holds Line.X.
        Dim Nborings As Integer = ActiveBorings.Count - 1
        Dim NewBorings As New List(Of BoringHelpers.Boring)
        ActiveBorings(0).CopyTo(ActiveBorings, NewBorings)
        'copy the activeborings and sort the new borings
        ActiveBorings(0).SortBoringListBasedOnX(NewBorings)
        dataline.IsValid = IsLayerLine
        Dim TopLayeIntersectRight As Integer
        Try
            Dim NumberOfPoints As Integer = 0
            If dataline.IsValid Then
                Dim NumBorobingPlusLeftandRight As Integer = 1 + Nborings + 2
                ReDim dataline.ValuesX(NumberOfPoints)
                ReDim dataline.ValuesZ(NumberOfPoints)
                NumberOfPoints = 0
                'Left edge of view
                dataline.ValuesX(NumberOfPoints) = Boundaries.Left
                dataline.ValuesZ(NumberOfPoints) = NewBorings(1).Layers(LayerNumber).EL
                For i As Integer = 1 To Nborings
                    If NewBorings(i).X > Boundaries.Left And NewBorings(i).X < Boundaries.Right Then
                        NumberOfPoints = NumberOfPoints + 1
                        ReDim Preserve dataline.ValuesX(NumberOfPoints)
                        ReDim Preserve dataline.ValuesZ(NumberOfPoints)
                        dataline.ValuesX(NumberOfPoints) = NewBorings(i).X
                        dataline.ValuesZ(NumberOfPoints) = NewBorings(i).Layers(LayerNumber).EL
                        ' Tracks the last in-view boring, whose elevation is carried to the right
                        ' edge; it stays 0 when no boring is in view.
                        TopLayeIntersectRight = i 'need a TopLayerIntersectRight regardless
                    End If
                Next
                NumberOfPoints = NumberOfPoints + 1
                ReDim Preserve dataline.ValuesX(NumberOfPoints)
                ReDim Preserve dataline.ValuesZ(NumberOfPoints)
                dataline.ValuesX(NumberOfPoints) = Boundaries.Right
                dataline.ValuesZ(NumberOfPoints) = NewBorings(TopLayeIntersectRight).Layers(LayerNumber).EL

                Dim JLimit As Integer = NumberOfPoints + 2
                ' Finds the first segment with X(j) <= Line.X < X(j + 1). For example, points X 0,
                ' 10 and Z 100, 90 with Line.X = 4 and WallWidth = 2 become X 0, 4, 6, 10 and Z
                ' 100, 96, 96, 90. If Line.X falls outside every segment, nothing is inserted.
                For j As Integer = 0 To NumberOfPoints - 1
                    If Line.X >= dataline.ValuesX(j) And Line.X < dataline.ValuesX(j + 1) Then
                        ReDim Preserve dataline.ValuesX(JLimit)
                        ReDim Preserve dataline.ValuesZ(JLimit)
                        ' The shift runs from the top down so each value is moved before its slot
                        ' is overwritten, opening two slots after j.
                        For n As Integer = JLimit To j + 3 Step -1
                            dataline.ValuesX(n) = dataline.ValuesX(n - 2)
                            dataline.ValuesZ(n) = dataline.ValuesZ(n - 2)
                        Next
                        dataline.ValuesX(j + 1) = Line.X
                        dataline.ValuesX(j + 2) = Line.X + Line.WallWidth


                        Dim Slope As Double
                        ' After the shift, index j + 3 holds the segment's old right end, so the
                        ' slope is taken over the original segment.
                        Slope = (dataline.ValuesZ(j + 3) - dataline.ValuesZ(j)) / (dataline.ValuesX(j + 3) - dataline.ValuesX(j))
                        dataline.ValuesZ(j + 1) = dataline.ValuesZ(j) + (Slope * (dataline.ValuesX(j + 1) - dataline.ValuesX(j)))
                        ' Both wall points share one elevation, which makes the line flat across
                        ' the wall width.
                        dataline.ValuesZ(j + 2) = dataline.ValuesZ(j + 1)

                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    '''   Determines geometry variables ValuesX() and ValuesZ() geometry case for use in layerline pressure analysis
    ''' </summary>
    Public Sub DetermineLayersToBeRemoved(ByRef data As LabelSeries(), ByVal IsLayerLine As Boolean, ByRef Line As WallAnalysis.RetainingWall, ByVal elements As GraphDrawing2.GraphSettings, ByRef Boundaries As ProjectInfoHelper.ProjectInfo2, ByVal ActiveBorings As List(Of BoringHelpers.Boring))

        Dim index As Integer
        Dim Number_of_Layers As Integer

        ' The layer count is taken from boring 1 and used for every line.
        Number_of_Layers = ActiveBorings(1).Layers.Count - 1

        ' The array is sized to hold indexes 0 to Number_of_Layers + 1, with the extra slot for
        ' the bottom line.
        ReDim Preserve data(Number_of_Layers + 1)
        ReDim Preserve data(Number_of_Layers + 1)

        For index = 1 To Number_of_Layers
            DetermineLayerLines(data(index), True, index, Line, elements, Boundaries, ActiveBorings)
        Next

        'Set last line to bottom
        DetermineLayerLines(data(Number_of_Layers + 1), True, Number_of_Layers, Line, elements, Boundaries, ActiveBorings)
        'reset bottom of y coordinates
        For index = 0 To data(Number_of_Layers + 1).ValuesX.GetUpperBound(0)
            data(Number_of_Layers + 1).ValuesZ(index) = Boundaries.Bottom
        Next
    End Sub


    ''' <summary>
    ''' Returns the last layer whose top EL is at or above EL, or 1 if none is. For example, with
    ''' layer tops 100, 90 and 80, EL = 85 returns 2.
    ''' </summary>
    Public Function LayerIndexAtEL(ByRef ab As BoringHelpers.Boring, ByRef EL As Double) As Integer
        Dim LIEL As Integer = 1
        For j As Integer = 1 To ab.Nlayers
            If EL <= ab.Layers(j).EL Then LIEL = j
        Next
        Return LIEL
    End Function

    ''' <summary>
    ''' Remaps each surface line's soil index to its position in NewSoilNumbers, searching positions
    ''' 1 to Gwls.Count - 1. Soil zones and stone column zones are then remapped through
    ''' MatchSoilIndexes.
    ''' </summary>
    Public Sub UpdateLayerLinesforNewSoils(ByVal NewSoilNumbers As List(Of Integer), ByRef Lines() As SummaryTableBuilder.DesignSection, ByRef Gwls As List(Of EarthPressure.SoilLayer2))
        Dim msg As String = ""
        For i As Integer = 0 To Lines.GetUpperBound(0)
            If Lines(i).SurfaceLines.Count <> 0 Then
                Dim OldSoil As Integer
                For j As Integer = 0 To Lines(i).SurfaceLines.Count - 1
                    OldSoil = Lines(i).SurfaceLines(j).Index
                    For k As Integer = 1 To Gwls.Count - 1
                        If OldSoil = NewSoilNumbers(k) Then
                            Lines(i).SurfaceLines(j).Index = k
                            msg = msg & "Layer line number " & CStr(i) & " index " & CStr(j) & _
                            " Old soil index =" & CStr(OldSoil) & " now a soil index of " & CStr(NewSoilNumbers(k)) & vbCrLf
                            ' A match jumps past the fallback below, so only unmatched lines are
                            ' set to soil 1.
                            GoTo nextlayerline
                        End If
                    Next
                    Lines(i).SurfaceLines(j).Index = 1
                    msg = msg & "Layer line number " & CStr(i) & " index " & CStr(j) & _
                           " Old soil index =" & CStr(OldSoil) & " now a soil index of 1" & vbCrLf
nextlayerline:
                Next
            End If
            ' Zones are remapped even when a section has no surface lines.
            For Each soilZone As SoilModel.SoilZone In Lines(i).SoilZones
                soilZone.MatchSoilIndexes(NewSoilNumbers)
            Next
            For Each stoneColumn As StoneColumnCalculator.StoneColumn In Lines(i).StoneColumns
                stoneColumn.Zone.MatchSoilIndexes(NewSoilNumbers)
            Next
        Next
    End Sub

End Module
