' Builds right-side toe berm geometry for a design section and turns tagged section points into
' toe berm soil zones. AddToeBermExtensionGeometryRight picks a branch from the template's
' subgrade and toe berm flags and computes new points, some by projecting a sloped line onto the
' ground surface. It sorts those points by X with SortDpointsByX, appends them to the caller's
' list and returns one tag per added point. The two zone builders look up each point at the index
' of its tag, so they rely on their tag and point lists being parallel.
Partial Friend Module SummaryTableBuilder
    Partial Public Class DesignSection
        '-----Variable end---------------------------------------------------------------

        Private Function AddToeBermExtensionGeometryRight(
            ByRef points As List(Of GraphDrawing2.DataPoint),
            ByRef basePoint As GraphDrawing2.DataPoint,
            ByRef template As EmbankmentTemplateModule.EmbankmentTemplate,
            ByRef surfaceX() As Double,
            ByRef surfaceY() As Double,
            ByRef slope As Double
        ) As List(Of String)

            '-------------------------------------------------------
            ' Purpose:
            '   Add vertical-slope support (toe berm core + berm)
            '   For RIGHT SIDE.
            Dim tags As New List(Of String)
            Dim newPoints As New List(Of GraphDrawing2.DataPoint)

            ' Each flag is mapped to 1 or 0 and compared with the same BinaryResources value; when
            ' both match it, no points are added and the empty tag list is returned.
            If If(template.UseSubgradeLayer, 1, 0) = BinaryResources.GetInt(1) And If(template.UseToeBerm, 1, 0) = BinaryResources.GetInt(1) Then
                Return tags
            ElseIf template.UseToeBerm And If(template.UseSubgradeLayer, 1, 0) = BinaryResources.GetInt(1) Then
                ' The berm start is offset from basePoint by RightBermWidth in Y and by
                ' LeftBermWidth in X.
                Dim bermY As Double = basePoint.Y + template.RightBermWidth
                Dim bermStart As New GraphDrawing2.DataPoint With {
                    .X = basePoint.X + template.LeftBermWidth,
                    .Y = bermY}
                Dim surfacePoint As New GraphDrawing2.DataPoint
                Dim startIndex As Integer
                Dim endIndex As Integer

                ' Projects a line from the berm start with gradient -slope onto the surface
                ' polyline surfaceX/surfaceY; on a reported intersection both the start and the
                ' surface point are kept, each with its own tag, otherwise only the start point
                ' is.
                If StageArrayUtils.Find_Line_SurfaceIntersectionFromPoint(bermStart.X, bermStart.Y, -slope, surfacePoint.X, surfacePoint.Y, surfaceX, surfaceY, BinaryResources.GetInt(0) <> 0, startIndex, endIndex) Then
                    newPoints.Add(bermStart)
                    newPoints.Add(surfacePoint)
                    tags.Add(TextDecoder.Decode("", 59742))
                    tags.Add(TextDecoder.Decode("", 59789))
                Else
                    newPoints.Add(bermStart)
                    tags.Add(TextDecoder.Decode("", 59742))
                End If

                ' The new points are sorted among themselves before being appended, so points
                ' already in the caller's list keep their order and positions.
                SortDpointsByX(newPoints)
                points.AddRange(newPoints)
                Return tags
            ElseIf template.UseSubgradeLayer Then
                ' The core and berm tops share one level, the base level raised by both heights.
                Dim topY As Double = basePoint.Y + template.TOE_CORE_HEIGHT + template.TOE_BERM_HEIGHT
                ' Horizontal run of the combined height along the side slope, e.g. core 2 and berm
                ' 1 with slope 1.5 give 3 / 1.5 = 2, putting coreTop 2 left of basePoint; Abs
                ' makes the sign of slope irrelevant, and a zero slope gives an infinite offset
                ' under Double division.
                Dim coreOffset As Double = (template.TOE_CORE_HEIGHT + template.TOE_BERM_HEIGHT) / Math.Abs(slope)
                Dim bermOffset As Double = template.TOE_BERM_HEIGHT / BinaryResources.GetDouble(85)

                Dim coreTop As New GraphDrawing2.DataPoint With {
                    .X = basePoint.X - coreOffset,
                    .Y = topY}
                Dim bermTopStart As New GraphDrawing2.DataPoint With {
                    .X = coreTop.X + bermOffset,
                    .Y = topY}
                Dim bermTopEnd As New GraphDrawing2.DataPoint With {
                    .X = bermTopStart.X + template.TOE_BERM_WIDTH,
                    .Y = topY}
                ' Drops from the berm's top end down its outer face: e.g. berm height 1 and berm
                ' slope 2 move the point 2 right of bermTopEnd, and its Y is topY minus the core
                ' height.
                Dim bermBottom As New GraphDrawing2.DataPoint With {
                    .X = bermTopEnd.X + template.TOE_BERM_HEIGHT * template.TOE_BERM_SLOPE,
                    .Y = topY - template.TOE_CORE_HEIGHT}

                ' Each point is tagged right after it is added, so before sorting tag k belongs to
                ' point k.
                newPoints.Add(coreTop)
                tags.Add(TextDecoder.Decode("", 61983))
                newPoints.Add(bermTopStart)
                tags.Add(TextDecoder.Decode("", 60737))
                newPoints.Add(bermTopEnd)
                tags.Add(TextDecoder.Decode("", 61196))
                newPoints.Add(bermBottom)
                tags.Add(TextDecoder.Decode("", 60391))

                ' The extension runs from bermBottom at the same level by LeftBermWidth and is
                ' then projected onto the surface in the same way as the first branch.
                If template.UseToeBerm Then
                    Dim bermEnd As New GraphDrawing2.DataPoint With {
                        .X = bermBottom.X + template.LeftBermWidth,
                        .Y = topY - template.TOE_CORE_HEIGHT}
                    Dim bermSurfacePoint As New GraphDrawing2.DataPoint
                    Dim bermStartIndex As Integer
                    Dim bermEndIndex As Integer

                    If StageArrayUtils.Find_Line_SurfaceIntersectionFromPoint(bermEnd.X, bermEnd.Y, -slope, bermSurfacePoint.X, bermSurfacePoint.Y, surfaceX, surfaceY, BinaryResources.GetInt(0) <> 0, bermStartIndex, bermEndIndex) Then
                        newPoints.Add(bermEnd)
                        tags.Add(TextDecoder.Decode("", 59742))
                        newPoints.Add(bermSurfacePoint)
                        tags.Add(TextDecoder.Decode("", 59789))
                    Else
                        newPoints.Add(bermEnd)
                        tags.Add(TextDecoder.Decode("", 59742))
                    End If
                End If

                ' As in the first branch, only the points built here are sorted, then appended
                ' after the existing ones.
                SortDpointsByX(newPoints)
                points.AddRange(newPoints)
                Return tags
            Else
                ' With no subgrade layer and the toe berm case not taken, nothing is added and the
                ' tag list comes back empty.
                Return tags
            End If
        End Function

        ''' <summary>
        ''' Bubble sort in place by ascending X; each pass moves the largest remaining X to the end,
        ''' so the inner bound shrinks with i.
        ''' </summary>
        Private Sub SortDpointsByX(ByRef points As List(Of GraphDrawing2.DataPoint))
            Dim count As Integer = points.Count
            Dim swapped As Boolean

            For i As Integer = BinaryResources.GetInt(1) To count - BinaryResources.GetInt(3) Step BinaryResources.GetInt(0)
                ' The flag is reset at the start of each pass from a BinaryResources comparison
                ' and set again on every swap; the outer loop stops early once a pass leaves it
                ' False.
                swapped = BinaryResources.GetInt(1) <> 0
                For j As Integer = BinaryResources.GetInt(1) To count - i - BinaryResources.GetInt(3) Step BinaryResources.GetInt(0)
                    If points(j).X > points(j + BinaryResources.GetInt(0)).X Then
                        ' Swaps by building new DataPoint objects from X and Y, so the swapped
                        ' slots hold new instances rather than the originals.
                        Dim temp As New GraphDrawing2.DataPoint With {
                            .X = points(j).X,
                            .Y = points(j).Y
                        }
                        points(j) = New GraphDrawing2.DataPoint With {
                            .X = points(j + BinaryResources.GetInt(0)).X,
                            .Y = points(j + BinaryResources.GetInt(0)).Y
                        }
                        points(j + BinaryResources.GetInt(0)) = temp
                        swapped = BinaryResources.GetInt(0) <> 0
                    End If
                Next
                If Not swapped Then Exit For
            Next
        End Sub

        ' ═══════════════════════════════════════════════════════════════════════════
        '  TOE BERM SURFACES BUILDER
        ' ═══════════════════════════════════════════════════════════════════════════
        Private Function GenerateBreakWaterToeSoilZone(
            ByRef tags As List(Of String),
            ByRef points As List(Of GraphDrawing2.DataPoint),
            ByRef zoneIndex As Integer,
            ByRef template As EmbankmentTemplateModule.EmbankmentTemplate,
            ByRef layerIndex As Integer,
            ByRef project As CountryLookup.ProjectModel
        ) As SoilModel.SoilZone

            ' IndexOf gives -1 for a tag not in the list; any index below the BinaryResources
            ' bound stops the build with Nothing, so a zone is made only when all three tags are
            ' found.
            Dim index As Integer = tags.IndexOf(TextDecoder.Decode("", 59328))
            If index < BinaryResources.GetInt(1) Then Return Nothing

            Dim zone As New SoilModel.SoilZone
            Dim path As New List(Of GraphDrawing2.DataPoint)
            zone.Name = TextDecoder.Decode("", 58987)
            ' Path points are fresh copies of X and Y, so later changes to the zone path do not
            ' touch the objects in points.
            path.Add(New GraphDrawing2.DataPoint With {.X = points(index).X, .Y = points(index).Y}) ' Point 1

            index = tags.IndexOf(TextDecoder.Decode("", 58734))
            If index < BinaryResources.GetInt(1) Then Return Nothing
            path.Add(New GraphDrawing2.DataPoint With {.X = points(index).X, .Y = points(index).Y}) ' Point 2

            index = tags.IndexOf(TextDecoder.Decode("", 60681))
            If index < BinaryResources.GetInt(1) Then Return Nothing
            path.Add(New GraphDrawing2.DataPoint With {.X = points(index).X, .Y = points(index).Y}) ' Point 3
            ' The fourth corner comes from the third by going down the berm face: e.g. a third
            ' point at (10, 5) with berm height 1 and slope 2 gives (12, 4).
            path.Add(New GraphDrawing2.DataPoint With {.X = points(index).X + template.TOE_BERM_HEIGHT * template.TOE_BERM_SLOPE, .Y = points(index).Y - template.TOE_BERM_HEIGHT}) ' Point 4 - Toe Berm Bottom

            ' The soil type is resolved from the project using the template's toe berm soil tag,
            ' and the zone takes the four-point path with the given zone and layer indices.
            Dim soilTypeIndex As Integer = BreakwaterGenerateSoilTypeIndex(project, template.SOIL_TAG_TOE_BERM)
            zone.SetFromDpointPath(path, zoneIndex, layerIndex, soilTypeIndex)
            Return zone
        End Function

        Private Function GenerateBreakWaterToeSoilZoneRight(
            ByRef tags As List(Of String),
            ByRef points As List(Of GraphDrawing2.DataPoint),
            ByRef zoneIndex As Integer,
            ByRef template As EmbankmentTemplateModule.EmbankmentTemplate,
            ByRef layerIndex As Integer,
            ByRef project As CountryLookup.ProjectModel
        ) As SoilModel.SoilZone

            ' Same lookup rule as the left-side builder: a tag index below the BinaryResources
            ' bound returns Nothing before any zone is built.
            Dim index As Integer = tags.IndexOf(TextDecoder.Decode("", 60899))
            If index < BinaryResources.GetInt(1) Then Return Nothing

            Dim zone As New SoilModel.SoilZone
            Dim path As New List(Of GraphDrawing2.DataPoint)
            zone.Name = TextDecoder.Decode("", 62404)

            ' basePoint refers to the list entry itself, but only its coordinates are copied into
            ' the path.
            Dim basePoint As GraphDrawing2.DataPoint = points(index)
            ' Point 1 - Bottom of toe berm
            path.Add(New GraphDrawing2.DataPoint With {
                .X = basePoint.X - template.TOE_BERM_HEIGHT * template.TOE_BERM_SLOPE,
                .Y = basePoint.Y - template.TOE_BERM_HEIGHT})
            ' Point 2
            path.Add(New GraphDrawing2.DataPoint With {
                .X = basePoint.X,
                .Y = basePoint.Y})

            ' Point 3
            index = tags.IndexOf(TextDecoder.Decode("", 60374))
            ' The third and fourth corners are taken from their tagged points as they stand, with
            ' no offset.
            If index < BinaryResources.GetInt(1) Then Return Nothing
            path.Add(New GraphDrawing2.DataPoint With {.X = points(index).X, .Y = points(index).Y})

            ' Point 4
            index = tags.IndexOf(TextDecoder.Decode("", 62643))
            If index < BinaryResources.GetInt(1) Then Return Nothing
            path.Add(New GraphDrawing2.DataPoint With {.X = points(index).X, .Y = points(index).Y})

            ' The soil type and indices are used as in the left-side zone; the path here starts at
            ' the berm bottom rather than ending there.
            Dim soilTypeIndex As Integer = BreakwaterGenerateSoilTypeIndex(project, template.SOIL_TAG_TOE_BERM)
            zone.SetFromDpointPath(path, zoneIndex, layerIndex, soilTypeIndex)

            Return zone
        End Function

    End Class
End Module
