Partial Friend Module FootingModule

    Partial Public Class Footing

        Public Name As String
        Public TAG As String
        ''' <summary>
        ''' Plan X of the footing centre. Together with CenterY, BaseWidthX and BaseWidthY it sets
        ''' the plan rectangle used by ReturnAdjustedPath and DetectPlan.
        ''' </summary>
        Public CenterX As Double
        Public Const ShapeRectangular As Integer = 0
        Public ConcMatIndex As Integer 'this is conc only
        Public RebarMatIndex As Integer
        Public Length As Double
        ''' <summary>
        ''' Plan extents along X and Y. The corner and hit-test code offsets the centre by each
        ''' width divided by one shared resource divisor.
        ''' </summary>
        Public BaseWidthX As Double
        Public BaseWidthY As Double
        Public DepthX As Double
        Public DepthY As Double
        Public Shape As Integer
        ''' <summary>
        ''' When True, AdjustFootingLevel resets BaseElevation to the ground surface at CenterX.
        ''' </summary>
        Public IsSurface As Boolean
        ''' <summary>
        ''' These per-stage values are indexed by stage number, and SetDefault and RedimStages
        ''' always allocate all of them to the same upper bound.
        ''' </summary>
        Public TreatAsPointLoad() As Boolean
        Public AverageLoad() As Boolean
        Public Pressures() As Double
        Public ShearX(), ShearY(), MomentX(), MomentY(), Torsion() As Double
        ''' <summary>
        ''' ReturnAdjustedPath converts THETA to radians and uses it to rotate the plan corners
        ''' about the footing centre.
        ''' </summary>
        Public THETA As Double 'material angle in degrees
        Public WallIndex As Integer
        Public ElasticityEquation As Integer
        Public PilesAreFixed As Boolean
        Public IgnorePileCapWeight As Boolean
        Public RigidPerimeterConnection As Boolean
        Public PileRaftPileMethod As Integer

        ''' <summary>
        ''' Builds and draws a 3D mesh of the footing outline produced by GeneratePathPTS. The
        ''' outline points are written twice into the vertex arrays, once at height Thickness and
        ''' once at a fixed resource height, giving two rings. Index triangles then form fans across
        ''' each ring and side faces between the rings, and the wire arrays list the edges. All
        ''' array sizes and index offsets derive from pathX's upper bound, so a different outline
        ''' length changes every index.
        ''' </summary>
        Public Sub draw3d(ByRef offsetX As Double, ByRef offsetY As Double, ByRef rotation As Double)
            Dim mesh As New HelixPile.GraphicsObjectInt()
            Dim pathX() As Double = Nothing, pathY() As Double = Nothing
            GeneratePathPTS(pathX, pathY, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0)
            mesh.renderingStyle = BinaryResources.GetInt(0)
            mesh.vertices = New Single(BinaryResources.GetInt(17) * (pathX.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0)) - BinaryResources.GetInt(0)) {}
            mesh.Wirevertices = New Single(BinaryResources.GetInt(17) * (pathX.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0)) - BinaryResources.GetInt(0)) {}
            mesh.colors = New Single(BinaryResources.GetInt(17) * (pathX.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0)) - BinaryResources.GetInt(0)) {}
            mesh.Wirecolors = New Single(BinaryResources.GetInt(17) * (pathX.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0)) - BinaryResources.GetInt(0)) {}
            mesh.indices = New Integer(BinaryResources.GetInt(23) * pathX.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(17) - BinaryResources.GetInt(0)) {}
            mesh.Wireindices = New Integer(BinaryResources.GetInt(17) * (pathX.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0)) - BinaryResources.GetInt(0)) {}
            ' idx advances by a fixed stride per outline point and is not reset between the first
            ' two loops. The second ring therefore lands directly after the first in the vertex
            ' arrays.
            Dim idx As Integer = BinaryResources.GetInt(1)
            For i As Integer = BinaryResources.GetInt(1) To pathX.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                mesh.vertices(idx) = CSng(pathX(i))
                mesh.vertices(idx + BinaryResources.GetInt(0)) = CSng(pathY(i))
                mesh.vertices(idx + BinaryResources.GetInt(3)) = CSng(Thickness)
                mesh.Wirevertices(idx) = CSng(pathX(i))
                mesh.Wirevertices(idx + BinaryResources.GetInt(0)) = CSng(pathY(i))
                ' The wire copy of the first ring sits at Thickness scaled by a resource factor,
                ' not at Thickness itself.
                mesh.Wirevertices(idx + BinaryResources.GetInt(3)) = CSng(BinaryResources.GetDouble(9) * Thickness)
                idx += BinaryResources.GetInt(2)
            Next
            For i As Integer = BinaryResources.GetInt(1) To pathX.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                mesh.vertices(idx) = CSng(pathX(i))
                mesh.vertices(idx + BinaryResources.GetInt(0)) = CSng(pathY(i))
                mesh.vertices(idx + BinaryResources.GetInt(3)) = BinaryResources.GetFloat(20)
                mesh.Wirevertices(idx) = CSng(pathX(i))
                mesh.Wirevertices(idx + BinaryResources.GetInt(0)) = CSng(pathY(i))
                mesh.Wirevertices(idx + BinaryResources.GetInt(3)) = BinaryResources.GetFloat(20)
                idx += BinaryResources.GetInt(2)
            Next
            ' idx returns to the array start, and every vertex of both rings gets LightGray, with
            ' each channel divided by one common resource divisor.
            idx = BinaryResources.GetInt(1)
            For i As Integer = BinaryResources.GetInt(1) To pathX.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                Dim fillColor As System.Drawing.Color = System.Drawing.Color.LightGray
                mesh.colors(idx) = CSng(fillColor.R / BinaryResources.GetDouble(669))
                mesh.colors(idx + BinaryResources.GetInt(0)) = CSng(fillColor.G / BinaryResources.GetDouble(669))
                mesh.colors(idx + BinaryResources.GetInt(3)) = CSng(fillColor.B / BinaryResources.GetDouble(669))
                idx += BinaryResources.GetInt(2)
            Next
            For i As Integer = BinaryResources.GetInt(1) To pathX.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                Dim fillColor As System.Drawing.Color = System.Drawing.Color.LightGray
                mesh.colors(idx) = CSng(fillColor.R / BinaryResources.GetDouble(669))
                mesh.colors(idx + BinaryResources.GetInt(0)) = CSng(fillColor.G / BinaryResources.GetDouble(669))
                mesh.colors(idx + BinaryResources.GetInt(3)) = CSng(fillColor.B / BinaryResources.GetDouble(669))
                idx += BinaryResources.GetInt(2)
            Next
            idx = BinaryResources.GetInt(1)
            ' Each fan group joins a fixed anchor vertex to outline point j and the point after it
            ' on the first ring. The group then repeats that pattern on the second ring, shifted
            ' by the second ring's offset.
            For j As Integer = BinaryResources.GetInt(0) To pathX.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                mesh.indices(idx) = BinaryResources.GetInt(1)
                mesh.indices(idx + BinaryResources.GetInt(0)) = j
                mesh.indices(idx + BinaryResources.GetInt(3)) = j + BinaryResources.GetInt(0)
                mesh.indices(idx + BinaryResources.GetInt(2)) = pathX.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0) + BinaryResources.GetInt(1)
                mesh.indices(idx + BinaryResources.GetInt(15)) = pathX.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0) + j
                mesh.indices(idx + BinaryResources.GetInt(16)) = pathX.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0) + j + BinaryResources.GetInt(0)
                idx += BinaryResources.GetInt(17)
            Next
            ' Each side face joins outline point k and the point after it to the matching points
            ' on the second ring, as two triangles.
            For k As Integer = BinaryResources.GetInt(1) To pathX.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                mesh.indices(idx) = k
                mesh.indices(idx + BinaryResources.GetInt(0)) = k + BinaryResources.GetInt(0)
                mesh.indices(idx + BinaryResources.GetInt(3)) = pathX.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0) + k
                mesh.indices(idx + BinaryResources.GetInt(2)) = pathX.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0) + k
                mesh.indices(idx + BinaryResources.GetInt(15)) = pathX.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0) + k + BinaryResources.GetInt(0)
                mesh.indices(idx + BinaryResources.GetInt(16)) = k + BinaryResources.GetInt(0)
                idx += BinaryResources.GetInt(17)
            Next
            ' One more face joins the last outline point back to the first, since the loop above
            ' stops one point short of closing the side.
            mesh.indices(idx) = BinaryResources.GetInt(1)
            mesh.indices(idx + BinaryResources.GetInt(0)) = pathX.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0) + BinaryResources.GetInt(0)
            mesh.indices(idx + BinaryResources.GetInt(3)) = pathX.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0) + BinaryResources.GetInt(1)
            mesh.indices(idx + BinaryResources.GetInt(2)) = pathX.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0) + BinaryResources.GetInt(1)
            mesh.indices(idx + BinaryResources.GetInt(15)) = pathX.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0) + pathX.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0) + BinaryResources.GetInt(0)
            mesh.indices(idx + BinaryResources.GetInt(16)) = pathX.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0) + BinaryResources.GetInt(0)
            idx = BinaryResources.GetInt(1)
            ' The wire edges are written from the start of Wireindices: one group per side
            ' segment, plus one closing group after the loop.
            For k As Integer = BinaryResources.GetInt(1) To pathX.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                mesh.Wireindices(idx) = k
                mesh.Wireindices(idx + BinaryResources.GetInt(0)) = k + BinaryResources.GetInt(0)
                mesh.Wireindices(idx + BinaryResources.GetInt(3)) = pathX.GetUpperBound(BinaryResources.GetInt(1)) + k + BinaryResources.GetInt(0)
                mesh.Wireindices(idx + BinaryResources.GetInt(2)) = pathX.GetUpperBound(BinaryResources.GetInt(1)) + k + BinaryResources.GetInt(3)
                mesh.Wireindices(idx + BinaryResources.GetInt(15)) = k
                mesh.Wireindices(idx + BinaryResources.GetInt(16)) = pathX.GetUpperBound(BinaryResources.GetInt(1)) + k + BinaryResources.GetInt(0)
                idx += BinaryResources.GetInt(17)
            Next
            mesh.Wireindices(idx) = pathX.GetUpperBound(BinaryResources.GetInt(1))
            mesh.Wireindices(idx + BinaryResources.GetInt(0)) = BinaryResources.GetInt(1)
            mesh.Wireindices(idx + BinaryResources.GetInt(3)) = pathX.GetUpperBound(BinaryResources.GetInt(1)) + pathX.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0)
            mesh.Wireindices(idx + BinaryResources.GetInt(2)) = pathX.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0)
            mesh.Wireindices(idx + BinaryResources.GetInt(15)) = pathX.GetUpperBound(BinaryResources.GetInt(1))
            mesh.Wireindices(idx + BinaryResources.GetInt(16)) = pathX.GetUpperBound(BinaryResources.GetInt(1)) + pathX.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0)
            idx = BinaryResources.GetInt(1)
            mesh.drawWire()
            mesh.drawGraphicsOpacity(BinaryResources.GetInt(0))
        End Sub

        ''' <summary>
        ''' Initializes the footing for a model. Every per-stage array, including each restraining
        ''' spring's Rx, Ry and Rz, is allocated up to the larger of the model's last stage and
        ''' stageCount, so any stage of either can index it. Stage values then get resource
        ''' defaults, stages from firstInactiveStage upward get a separate IsActive flag, and
        ''' footingType picks one of two sets of default dimensions.
        ''' </summary>
        Public Sub SetDefault(xValue As Double, yValue As Double, ByRef index As Integer, firstInactiveStage As Integer, ByRef model As StageHelpers.WallModel, footingType As Integer, stageCount As Integer)
            Dim i As Integer
            Dim lastStage As Integer = model.Stages.Count - BinaryResources.GetInt(0)
            Dim maxStage As Integer = Math.Max(lastStage, stageCount)
            IsActive = New Boolean(maxStage) {}
            MomentX = New Double(maxStage) {}
            MomentY = New Double(maxStage) {}
            Torsion = New Double(maxStage) {}
            Pressures = New Double(maxStage) {}
            ShearX = New Double(maxStage) {}
            ShearY = New Double(maxStage) {}
            TreatAsPointLoad = New Boolean(maxStage) {}
            AverageLoad = New Boolean(maxStage) {}
            For springIndex As Integer = BinaryResources.GetInt(1) To RestrainSlabSprings.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                RestrainSlabSprings(springIndex).Rx = New Double(maxStage) {}
                RestrainSlabSprings(springIndex).Ry = New Double(maxStage) {}
                RestrainSlabSprings(springIndex).Rz = New Double(maxStage) {}
            Next
            ' The name is TextDecoder output followed by the footing index.
            Name = TextDecoder.Decode("", 61438) & index
            Me.CenterX = xValue
            For i = BinaryResources.GetInt(1) To lastStage Step BinaryResources.GetInt(0)
                MomentX(i) = BinaryResources.GetDouble(8)
                MomentY(i) = BinaryResources.GetDouble(8)
                Pressures(i) = BinaryResources.GetDouble(8)
                ShearX(i) = BinaryResources.GetDouble(8)
                ShearY(i) = BinaryResources.GetDouble(8)
                IsActive(i) = BinaryResources.GetInt(1) <> 0
                TreatAsPointLoad(i) = BinaryResources.GetInt(1) <> 0
                AverageLoad(i) = BinaryResources.GetInt(1) <> 0
            Next
            ' This loop runs after the defaults, so for stages firstInactiveStage to maxStage its
            ' IsActive value overrides the one just set. A firstInactiveStage above maxStage
            ' leaves every default in place.
            For i = firstInactiveStage To maxStage Step BinaryResources.GetInt(0)
                IsActive(i) = BinaryResources.GetInt(0) <> 0
            Next
            ' Two resource values split the types: footingType equal to the first takes one
            ' preset, and footingType at or above the second takes the other. Any other type
            ' leaves Thickness, Length, the widths, the depths, Depth2 and Eccentricity2 as they
            ' were.
            If footingType = BinaryResources.GetInt(0) Then
                Thickness = BinaryResources.GetDouble(11)
                Length = BinaryResources.GetDouble(85)
                BaseWidthX = BinaryResources.GetDouble(60)
                BaseWidthY = BinaryResources.GetDouble(60)
                DepthX = BinaryResources.GetDouble(9)
                DepthY = BinaryResources.GetDouble(9)
                Me.Depth2 = BinaryResources.GetDouble(11)
                Me.Eccentricity2 = BinaryResources.GetDouble(60)
            ElseIf footingType >= BinaryResources.GetInt(3) Then
                Thickness = BinaryResources.GetDouble(17)
                Length = BinaryResources.GetDouble(43)
                BaseWidthX = BinaryResources.GetDouble(11)
                BaseWidthY = BinaryResources.GetDouble(11)
                DepthX = BinaryResources.GetDouble(1)
                DepthY = BinaryResources.GetDouble(1)
                Me.Depth2 = BinaryResources.GetDouble(17)
                Me.Eccentricity2 = BinaryResources.GetDouble(60)
            End If
        End Sub

        ''' <summary>
        ''' Returns the footing's plan corners in global coordinates, each at BaseElevation. The
        ''' corners are the centre offset by BaseWidthX and BaseWidthY over the shared divisor. They
        ''' are rotated about the centre by THETA, then moved into the global frame by
        ''' TransformCoordinatesXref using originX, originY and rotation. Either step is skipped
        ''' when its angle equals the resource default.
        ''' </summary>
        Public Function ReturnAdjustedPath(ByRef originX As Double, ByRef originY As Double, ByRef rotation As Double, ByRef stage As Integer) As List(Of SlabReinforcement.SlabPoint)
            Dim pathX As Double() = New Double(BinaryResources.GetInt(15) - 1) {}
            Dim pathY As Double() = New Double(BinaryResources.GetInt(15) - 1) {}
            pathX(BinaryResources.GetInt(1)) = Me.CenterX + BaseWidthX / BinaryResources.GetDouble(11)
            pathX(BinaryResources.GetInt(0)) = Me.CenterX - BaseWidthX / BinaryResources.GetDouble(11)
            pathX(BinaryResources.GetInt(3)) = pathX(BinaryResources.GetInt(0))
            pathX(BinaryResources.GetInt(2)) = pathX(BinaryResources.GetInt(1))
            pathY(BinaryResources.GetInt(1)) = Me.CenterY - BaseWidthY / BinaryResources.GetDouble(11)
            pathY(BinaryResources.GetInt(0)) = pathY(BinaryResources.GetInt(1))
            pathY(BinaryResources.GetInt(3)) = Me.CenterY + BaseWidthY / BinaryResources.GetDouble(11)
            pathY(BinaryResources.GetInt(2)) = pathY(BinaryResources.GetInt(3))
            Dim points As List(Of SlabReinforcement.SlabPoint)
            ' THETA is held in degrees, so it is converted to radians first. The local rotation
            ' comes before the global transform because it turns the corners about the footing's
            ' own centre.
            If THETA <> BinaryResources.GetDouble(8) Then
                Dim angle As Double = GeometryHelpers.ToRadians(THETA)
                GeometryHelpers.Rotate_CoordinatesMult(pathX, pathY, Me.CenterX, Me.CenterY, angle)
            End If
            If rotation <> BinaryResources.GetDouble(8) Then
                GeometryHelpers.TransformCoordinatesXref(pathX, pathY, originX, originY, rotation, BinaryResources.GetInt(1) <> 0)
            End If
            points = New List(Of SlabReinforcement.SlabPoint)()
            ' Every entry of the path arrays becomes a point, so the list holds as many points as
            ' the arrays do.
            For i As Integer = BinaryResources.GetInt(1) To pathY.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                points.Add(New SlabReinforcement.SlabPoint() With {.X = pathX(i), .Y = pathY(i), .Z = Me.BaseElevation})
            Next
            Return points
        End Function

        ''' <summary>
        ''' Returns the footing centre in the global frame at BaseElevation. THETA is not needed
        ''' here, because rotating about the centre leaves the centre itself in place.
        ''' </summary>
        Public Function ReturnTransformedCenterCoord(ByRef originX As Double, ByRef originY As Double, ByRef rotation As Double, ByRef stage As Integer) As SlabReinforcement.SlabPoint
            Dim pathX As Double() = New Double(BinaryResources.GetInt(0) - 1) {}
            Dim pathY As Double() = New Double(BinaryResources.GetInt(0) - 1) {}
            pathX(BinaryResources.GetInt(1)) = Me.CenterX
            pathY(BinaryResources.GetInt(1)) = Me.CenterY
            If rotation <> BinaryResources.GetDouble(8) Then
                GeometryHelpers.TransformCoordinatesXref(pathX, pathY, originX, originY, rotation, BinaryResources.GetInt(1) <> 0)
            End If
            Return New SlabReinforcement.SlabPoint() With {.X = pathX(BinaryResources.GetInt(1)), .Y = pathY(BinaryResources.GetInt(1)), .Z = Me.BaseElevation}
        End Function

        ''' <summary>
        ''' Grows the per-stage arrays to the section's stage count. The new last stage is then
        ''' seeded from an earlier stage through CopyStage, which also copies the piles' stage data.
        ''' </summary>
        Public Sub Add_Stage(ByRef section As SummaryTableBuilder.DesignSection)
            Dim stageCount As Integer = section.GetNumberOfStages()
            Dim keepValues As Boolean = BinaryResources.GetInt(0) <> 0
            RedimStages(stageCount, keepValues)
            CopyStage(stageCount - BinaryResources.GetInt(0), stageCount, section)
        End Sub

        ''' <summary>
        ''' Grows the arrays to the given stage and adds that stage to every pile. It then seeds the
        ''' stage from an earlier one through CopyStage, and finally lets each load group, area load
        ''' and linear load add a stage of its own.
        ''' </summary>
        Public Sub Add_Stage(ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection)
            Dim keepValues As Boolean = BinaryResources.GetInt(0) <> 0
            RedimStages(stage, keepValues)
            For Each pile As FootingPile In Me.Piles
                pile.Element.MyPile.AddStage(stage)
            Next
            CopyStage(stage - BinaryResources.GetInt(0), stage, section)
            For Each groupLoad As Loads.LoadGroup In MyLoads
                groupLoad.AddStage()
            Next
            For Each surfaceLoad As AreaLoads.AreaLoad In MyAreaLoads
                surfaceLoad.AddStage()
            Next
            For Each lineLoad As LinearLoadModule.LinearLoad In MyLinearLoads
                lineLoad.AddStage()
            Next
        End Sub

        ''' <summary>
        ''' Removes a stage by copying each later stage down over it with CopyStage, piles included,
        ''' then shrinking the arrays through RedimStages. The copying runs only when the erased
        ''' stage is below the last one; erasing the last stage just trims the arrays. The current
        ''' last stage is taken from Pressures' upper bound.
        ''' </summary>
        Public Sub Erase_Stage(ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection)
            Dim i As Integer
            Dim lastStage As Integer = Pressures.GetUpperBound(BinaryResources.GetInt(1))
            If lastStage > stage Then
                For i = stage To lastStage - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    CopyStage(i + BinaryResources.GetInt(0), i, section)
                Next
            End If
            Dim newLastStage As Integer = lastStage - BinaryResources.GetInt(0)
            Dim keepValues As Boolean = BinaryResources.GetInt(0) <> 0
            RedimStages(newLastStage, keepValues)
        End Sub

        ''' <summary>
        ''' Opens a gap at the given stage: the arrays grow first, then stages are copied upward
        ''' from the end toward the insert point. The loop runs backward so that each source stage
        ''' is read before it is overwritten. The stage at the insert point keeps its old values as
        ''' a starting copy.
        ''' </summary>
        Public Sub Insert_Stage(ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection)
            Dim i As Integer
            Dim lastStage As Integer = Pressures.GetUpperBound(BinaryResources.GetInt(1))
            lastStage = lastStage + BinaryResources.GetInt(0)
            Dim keepValues As Boolean = BinaryResources.GetInt(0) <> 0
            RedimStages(lastStage, keepValues)
            For i = lastStage To stage + BinaryResources.GetInt(0) Step -1
                CopyStage(i - BinaryResources.GetInt(0), i, section)
            Next
        End Sub

        ''' <summary>
        ''' Sets IsActive over an inclusive stage range. Out-of-range indices raise exceptions that
        ''' are swallowed one stage at a time, so a range reaching past the array updates only the
        ''' stages that exist.
        ''' </summary>
        Public Sub Activate(ByRef active As Boolean, ByRef fromStage As Integer, ByRef toStage As Integer)
            Dim i As Integer
            For i = fromStage To toStage Step BinaryResources.GetInt(0)
                Try
                    IsActive(i) = active
                Catch ex As Exception
                End Try
            Next
        End Sub

        ''' <summary>
        ''' Resizes every per-stage array, including each spring's Rx, Ry and Rz, to an upper bound
        ''' of lastStage. With keepValues False, all arrays are replaced by fresh ones filled with
        ''' zeros and False. With True, ReDim Preserve keeps the existing entries up to the smaller
        ''' of the old and new lengths. Both branches assign new array objects, so arrays that were
        ''' shared with another footing are no longer shared afterwards.
        ''' </summary>
        Public Sub RedimStages(ByRef lastStage As Integer, ByRef keepValues As Boolean)
            If Not keepValues Then
                IsActive = New Boolean(lastStage) {}
                MomentX = New Double(lastStage) {}
                MomentY = New Double(lastStage) {}
                Torsion = New Double(lastStage) {}
                Pressures = New Double(lastStage) {}
                ShearX = New Double(lastStage) {}
                ShearY = New Double(lastStage) {}
                TreatAsPointLoad = New Boolean(lastStage) {}
                AverageLoad = New Boolean(lastStage) {}
                For i As Integer = BinaryResources.GetInt(1) To RestrainSlabSprings.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    RestrainSlabSprings(i).Rx = New Double(lastStage) {}
                    RestrainSlabSprings(i).Ry = New Double(lastStage) {}
                    RestrainSlabSprings(i).Rz = New Double(lastStage) {}
                Next
            Else
                ReDim Preserve IsActive(lastStage)
                ReDim Preserve MomentX(lastStage)
                ReDim Preserve MomentY(lastStage)
                ReDim Preserve Pressures(lastStage)
                ReDim Preserve ShearX(lastStage)
                ReDim Preserve ShearY(lastStage)
                ReDim Preserve TreatAsPointLoad(lastStage)
                ReDim Preserve AverageLoad(lastStage)
                ReDim Preserve Torsion(lastStage)
                For i As Integer = BinaryResources.GetInt(1) To RestrainSlabSprings.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    ReDim Preserve RestrainSlabSprings(i).Rx(lastStage)
                    ReDim Preserve RestrainSlabSprings(i).Ry(lastStage)
                    ReDim Preserve RestrainSlabSprings(i).Rz(lastStage)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Creates F2 as a new Footing and copies this footing into it: scalar settings, per-stage
        ''' values, piles, loads, restraining springs, slab strips, slab design data and side wall
        ''' settings. Piles, loads, springs and strips are copied into new objects one by one. TAG
        ''' is copied only when OptionCopyTag is set, and optionSetTagNew is passed to the Footing
        ''' constructor.
        ''' </summary>
        Public Sub Copy(ByRef F2 As Footing, OptionCopyTag As Boolean, optionSetTagNew As Boolean)
            F2 = New Footing(optionSetTagNew)
            F2.Width = Me.Width
            F2.Depth = Me.Depth
            F2.Length2 = Me.Length2
            F2.Radius = Me.Radius
            F2.BaseWidthX = BaseWidthX
            F2.BaseWidthY = BaseWidthY
            F2.DepthX = DepthX
            F2.DepthY = DepthY
            F2.Depth2 = Me.Depth2
            F2.ElasticityEquation = ElasticityEquation
            F2.Shape = Shape
            F2.IsSurface = IsSurface
            F2.Length = Length
            ' These assignments briefly share this footing's arrays with F2. The RedimStages call
            ' below gives F2 new arrays before the per-stage loop writes into them.
            F2.MomentX = MomentX
            F2.MomentY = MomentY
            F2.Torsion = Torsion
            F2.Name = Name
            F2.Eccentricity2 = Me.Eccentricity2
            F2.Pressures = Pressures
            F2.Thickness = Thickness
            F2.THETA = THETA
            F2.TreatAsPointLoad = TreatAsPointLoad
            F2.ShearX = ShearX
            F2.ShearY = ShearY
            F2.WallIndex = WallIndex
            F2.CenterX = Me.CenterX
            F2.CenterY = Me.CenterY
            F2.BaseElevation = Me.BaseElevation
            F2.ConcMatIndex = ConcMatIndex
            F2.RebarMatIndex = RebarMatIndex
            F2.LoadType = Me.LoadType
            F2.LateralGroupMode = LateralGroupMode
            F2.VerticalGroupMode = VerticalGroupMode
            F2.TreatAsPileRaft = TreatAsPileRaft
            F2.PileRaftPileMethod = PileRaftPileMethod
            F2.PileRaftSoilSpringMethod = PileRaftSoilSpringMethod
            F2.PileRaftLateralResMethod = PileRaftLateralResMethod
            F2.IgnorePileCapWeight = IgnorePileCapWeight
            F2.RigidPerimeterConnection = RigidPerimeterConnection
            ' The steel index of this footing itself is clamped to the upper bound of the
            ' project's steel table before copying, so both footings end up holding the same
            ' in-range index.
            SteelMatIndex = Math.Min(SteelMatIndex, CountryLookup.Project3D.Steel.GetUpperBound(BinaryResources.GetInt(1)))
            F2.SteelMatIndex = SteelMatIndex
            F2.MaterialType = MaterialType
            Dim lastStage As Integer = IsActive.GetUpperBound(BinaryResources.GetInt(1))
            Dim i As Integer
            Dim keepValues As Boolean = BinaryResources.GetInt(1) <> 0
            F2.RedimStages(lastStage, keepValues)
            If OptionCopyTag Then
                F2.TAG = TAG
            End If
            For i = BinaryResources.GetInt(1) To lastStage Step BinaryResources.GetInt(0)
                F2.IsActive(i) = IsActive(i)
                F2.MomentX(i) = MomentX(i)
                F2.MomentY(i) = MomentY(i)
                F2.Pressures(i) = Pressures(i)
                F2.ShearX(i) = ShearX(i)
                F2.ShearY(i) = ShearY(i)
                F2.TreatAsPointLoad(i) = TreatAsPointLoad(i)
                F2.AverageLoad(i) = AverageLoad(i)
            Next
            F2.PilesAreFixed = PilesAreFixed
            F2.Piles.Clear()
            Dim pileCopy As FootingPile
            ' Piles are copied only when their count exceeds a resource threshold, starting from a
            ' resource index.
            If Me.Piles.Count > BinaryResources.GetInt(1) Then
                For i = BinaryResources.GetInt(1) To Me.Piles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    pileCopy = New FootingPile()
                    Me.Piles(i).Copy(pileCopy)
                    F2.Piles.Add(pileCopy)
                Next
            End If
            F2.MomentM11 = Me.MomentM11
            F2.MyLoads.Clear()
            Dim loadCopy As Loads.LoadGroup
            For Each sourceLoad As Loads.LoadGroup In MyLoads
                loadCopy = New Loads.LoadGroup()
                sourceLoad.CopyTo(loadCopy)
                F2.MyLoads.Add(loadCopy)
            Next
            F2.UserPerimeter = New SurfaceLineModule.SurfaceLine()
            UserPerimeter.Copy(UserPerimeter, F2.UserPerimeter)
            F2.MyAreaLoads.Clear()
            F2.MyAreaLoads.Clear()
            Dim areaLoadCopy As AreaLoads.AreaLoad
            For Each sourceAreaLoad As AreaLoads.AreaLoad In MyAreaLoads
                areaLoadCopy = New AreaLoads.AreaLoad()
                sourceAreaLoad.Copy(areaLoadCopy)
                F2.MyAreaLoads.Add(areaLoadCopy)
            Next
            F2.MyLinearLoads.Clear()
            Dim linearLoadCopy As LinearLoadModule.LinearLoad
            For Each sourceLinearLoad As LinearLoadModule.LinearLoad In MyLinearLoads
                linearLoadCopy = New LinearLoadModule.LinearLoad()
                sourceLinearLoad.Copy(linearLoadCopy)
                F2.MyLinearLoads.Add(linearLoadCopy)
            Next
            F2.RestrainSlabSprings.Clear()
            Dim springCopy As HelixPile.slabSpring
            For Each sourceSpring As HelixPile.slabSpring In RestrainSlabSprings
                springCopy = New HelixPile.slabSpring()
                springCopy = DirectCast(sourceSpring.copyme(), HelixPile.slabSpring)
                F2.RestrainSlabSprings.Add(springCopy)
            Next
            F2.SlabStrips.Clear()
            For Each strip As StripModel.SlabStrip In SlabStrips
                F2.SlabStrips.Add(strip.Clone())
            Next
            F2.SlabDesignData = Me.SlabDesignData.Clone()
            F2.TreatAsSlab = TreatAsSlab
            F2.UseSideWalls = UseSideWalls
            F2.Twalls = Twalls
            F2.Hwalls = Hwalls
        End Sub

        ''' <summary>
        ''' Copies F1 into F2 through the instance Copy. The two flags swap positions on the way,
        ''' because the instance method takes the copy-tag flag before the set-new-tag flag.
        ''' </summary>
        Public Sub Copy(ByRef F1 As Footing, ByRef F2 As Footing, OptionSetTagF2 As Boolean, OptionCopyTags As Boolean)
            F1.Copy(F2, OptionCopyTags, OptionSetTagF2)
        End Sub

        ''' <summary>
        ''' Only surface footings move. BaseElevation is set to the ground level at CenterX, read
        ''' without walls from one fixed resource stage of the section.
        ''' </summary>
        Public Sub AdjustFootingLevel(ByRef section As SummaryTableBuilder.DesignSection)
            If IsSurface Then
                Me.BaseElevation = SurfaceCalculations.Y_SurfaceNoWalls(BinaryResources.GetInt(1), Me.CenterX, section.Stages(BinaryResources.GetInt(1)))
            End If
        End Sub

        ''' <summary>
        ''' ResetPileXYZ runs after BaseElevation changes, so it sees the new level.
        ''' </summary>
        Public Sub Move(ByRef horizontalOffset As Double, ByRef verticalOffset As Double)
            Me.BaseElevation += verticalOffset
            ResetPileXYZ(CountryLookup.Project3D)
        End Sub

        ''' <summary>
        ''' Copies the footing's own stage values from fromStage to toStage, so both indices must
        ''' lie within the arrays. CopyStage calls this first, then handles the piles' stage data.
        ''' </summary>
        Public Sub CopyStageBasic(fromStage As Integer, toStage As Integer)
            IsActive(toStage) = IsActive(fromStage)
            AverageLoad(toStage) = AverageLoad(fromStage)
            MomentX(toStage) = MomentX(fromStage)
            MomentY(toStage) = MomentY(fromStage)
            Pressures(toStage) = Pressures(fromStage)
            TreatAsPointLoad(toStage) = TreatAsPointLoad(fromStage)
            ShearX(toStage) = ShearX(fromStage)
            ShearY(toStage) = ShearY(fromStage)
        End Sub

        Public Sub CopyStage(fromStage As Integer, toStage As Integer, ByRef section As SummaryTableBuilder.DesignSection)
            CopyStageBasic(fromStage, toStage)
            For Each pile As FootingPile In Me.Piles
                pile.Element.MyPile.CopyStage(fromStage, toStage)
            Next
        End Sub

        ''' <summary>
        ''' The last stage index is read before Array_RemoveItem runs, so each pile's DeleteStage
        ''' receives the upper bound from before the delete. Load groups, area loads and linear
        ''' loads then drop the same stage.
        ''' </summary>
        Public Sub DeleteStage(ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection)
            Dim lastStage As Integer = IsActive.GetUpperBound(BinaryResources.GetInt(1))
            GeometryHelpers.Array_RemoveItem(IsActive, stage)
            GeometryHelpers.Array_RemoveItem(AverageLoad, stage)
            GeometryHelpers.Array_RemoveItem(MomentX, stage)
            GeometryHelpers.Array_RemoveItem(MomentY, stage)
            GeometryHelpers.Array_RemoveItem(Pressures, stage)
            GeometryHelpers.Array_RemoveItem(TreatAsPointLoad, stage)
            GeometryHelpers.Array_RemoveItem(ShearX, stage)
            GeometryHelpers.Array_RemoveItem(ShearY, stage)
            For Each pile As FootingPile In Me.Piles
                pile.Element.MyPile.DeleteStage(stage, lastStage)
            Next
            For Each groupLoad As Loads.LoadGroup In MyLoads
                groupLoad.DeleteStage(stage)
            Next
            For Each surfaceLoad As AreaLoads.AreaLoad In MyAreaLoads
                surfaceLoad.DeleteStage(stage)
            Next
            For Each lineLoad As LinearLoadModule.LinearLoad In MyLinearLoads
                lineLoad.DeleteStage(stage)
            Next
        End Sub

        ''' <summary>
        ''' Performs a plan hit test using the rectangle around CenterX and CenterY set by
        ''' BaseWidthX and BaseWidthY over the shared divisor. A point inside the rectangle, or on
        ''' its edge, returns the inside flag; any other point returns the starting flag.
        ''' </summary>
        Public Function DetectPlan(ByRef pointX As Double, ByRef pointY As Double, ByRef stage As Integer) As Boolean
            Dim inside As Boolean = BinaryResources.GetInt(1) <> 0
            If (pointX >= Me.CenterX - BaseWidthX / BinaryResources.GetDouble(11) And pointX <= Me.CenterX + BaseWidthX / BinaryResources.GetDouble(11)) AndAlso (pointY <= Me.CenterY + BaseWidthY / BinaryResources.GetDouble(11) And pointY >= Me.CenterY - BaseWidthY / BinaryResources.GetDouble(11)) Then
                inside = BinaryResources.GetInt(0) <> 0
            End If
            Return inside
        End Function
    End Class

End Module
