Partial Class SectionRenderer

#Region "Level1 bindings"
    ''' <summary>
    ''' Project data handed in by the constructor. The drawing methods read wall items, borings
    ''' (TextItems), soil hatch colours and names (HatchItems) and the owner from it, so it must be
    ''' set before any render call.
    ''' </summary>
    Friend Project As ProjectData2

#End Region

#Region "expose properties"
    ''' <summary>
    ''' The design section being drawn. Stages, surfaces, walls, anchors, water levels and project
    ''' extents all come from here, and each render method reads it afresh rather than caching
    ''' values.
    ''' </summary>
    Friend thisSection As SummaryTableBuilder.DesignSection
    ''' <summary>
    ''' Stage index kept by setCurrentStageIndex; the render methods take their stage as a parameter
    ''' instead.
    ''' </summary>
    Friend currentStageIndex As Integer
    ''' <summary>
    ''' One SupportDrawer per section support, filled once by the constructor through
    ''' initSupportsList. renderSupports, renderDimensions and renderElevations walk it in list
    ''' order, and renderSupports numbers its blocks by that order.
    ''' </summary>
    Friend Supports As New List(Of SupportDrawer)
    ''' <summary>
    ''' Starts from a resource value, but the constructor overwrites it with the section's
    ''' ProjectInfo.Bottom. It is the lowest elevation drawn: it ends the elevation axis, closes the
    ''' ground hatch and bounds the last boring layer.
    ''' </summary>
    Private _bottomLevel As Double = BinaryResources.GetDouble(722)
    Private _markerScale As Double = BinaryResources.GetDouble(5)
    ''' <summary>
    ''' Layer names are decoded once per instance. Each kind of entity (boring, surface, wall,
    ''' ground hatch, support states, dimensions, annotations, water) is placed on its own layer
    ''' through these fields.
    ''' </summary>
    Friend _boringLayer As String = TextDecoder.Decode("", 60020)
    Friend _surfaceLayer As String = TextDecoder.Decode("", 61420)
    Friend _wallLayer As String = TextDecoder.Decode("", 62830)
    Friend _groundHatchLayer As String = TextDecoder.Decode("", 63424)
    Friend _activeSupportLayer As String = TextDecoder.Decode("", 59842)
    Friend _anchoredSupportLayer As String = TextDecoder.Decode("", 57881)
    Friend _inactiveSupportLayer As String = TextDecoder.Decode("", 61998)
    Friend _dimensionLayer As String = TextDecoder.Decode("", 58237)
    Friend _annotationLayer As String = TextDecoder.Decode("", 59609)
    Friend _waterLevelLayer As String = TextDecoder.Decode("", 58631)

    Friend Const KindPlain As Integer = 0
    Friend Const KindFilled As Integer = 1
    Friend Const KindOpen As Integer = 2
    Friend Const KindBoxed As Integer = 3
    Friend Const KindArrow As Integer = 4
    Friend Const KindSplit As Integer = 5

#End Region

#Region "new constructors"


    ''' <summary>
    ''' Field initialisers run before this body, so the resource defaults above are already in place
    ''' when _bottomLevel is replaced. The section's Supports2 list, when present, is wrapped into
    ''' Supports.
    ''' </summary>
    Public Sub New(ByRef aSection As SummaryTableBuilder.DesignSection, ByRef theLevel1 As ProjectData2)
        thisSection = aSection
        Project = theLevel1
        ' Without Supports2 the Supports list stays empty, and every loop over supports in this
        ' class then draws nothing.
        If (thisSection.Supports2 IsNot Nothing) Then
            initSupportsList(aSection.Supports2)
        End If
        ' Replaces the resource default, so the axis, ground and boring bottoms follow the
        ' section's own project extents.
        _bottomLevel = aSection.ProjectInfo.Bottom
    End Sub
#End Region

#Region "__functions"


    ''' <summary>
    ''' Wraps each support in a SupportDrawer and appends it. Calling this a second time adds every
    ''' support again; an empty list adds nothing.
    ''' </summary>
    Friend Sub initSupportsList(ByRef theSupports As List(Of SoilReinforcement.Support))
        Dim j As Integer = BinaryResources.GetInt(1)
        If theSupports.Count <> 0 Then
            For Each aSupport As SoilReinforcement.Support In theSupports
                Supports.Add(New SupportDrawer(aSupport))
                j += BinaryResources.GetInt(0)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Subtracts the angle from a resource constant, which mirrors it about that constant. With
    ''' constant C an angle of 30 gives C minus 30, and applying the function twice returns the
    ''' original angle.
    ''' </summary>
    Friend Function convertAngle(theAngle As Double) As Double
        Return BinaryResources.GetDouble(197) - theAngle
    End Function
    ''' <summary>
    ''' Hands back the t member of the project's Owner as it stands.
    ''' </summary>
    Friend Function getParentDirectory() As String
        Return Project.Owner.t
    End Function

#End Region

#Region "rendering"
    ''' <summary>
    ''' Draws one complete section view for a stage. The surfaces go first because water levels,
    ''' axis positions, walls and elevation markers all index into the polylines renderSurface
    ''' returns. Walls and wall elements are drawn before the supports, whose placement needs the
    ''' wall extents computed just after them.
    ''' </summary>
    Friend Sub render(theCadEntities As DrawingProject, theStage As Integer, ByRef theModel As CountryLookup.ProjectModel)
        ' The returned list must hold at least one polyline, because the vertex lookups below
        ' index it directly and would throw on an empty list.
        Dim surfaces = renderSurface(theCadEntities, theStage)
        Dim txtHt As Double = theCadEntities.Settings.baseTxtHt
        renderWaterLevels(theCadEntities.Entities, surfaces, theStage, txtHt)
        ' Picks one vertex of the polyline at the resource index, and the vertex counted back from
        ' the end of the polyline counted back from the end of the list. These ends of the ground
        ' line anchor the boring and the two elevation axes.
        Dim tempStartSurfaceVertex As HelixPile.ObbeNia.sVertexType = surfaces(BinaryResources.GetInt(1)).vertex(BinaryResources.GetInt(1)), tempEndSurfaceVertex As HelixPile.ObbeNia.sVertexType = surfaces(surfaces.Count - BinaryResources.GetInt(0)).vertex(surfaces(surfaces.Count - BinaryResources.GetInt(0)).vertex.Count - BinaryResources.GetInt(0))
        If theCadEntities.Settings.flagRenderSoil Then
            renderGround(theCadEntities.Entities, theStage)
        End If
        Dim maxRight As Double, maxLeft As Double
        If theCadEntities.Settings.settingsShowElevationAxes Then
            ' Each axis sits outward of a ground end by a multiple of the text height, so larger
            ' text pushes the axes further out. The last argument picks the side on which
            ' renderElevationAxis puts its ticks and labels.
            renderElevationAxis(theCadEntities.Entities, New HelixPile.ObbeNia.sVertexType(tempStartSurfaceVertex.X - BinaryResources.GetDouble(85) * txtHt, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8)), txtHt, _dimensionLayer, BinaryResources.GetInt(1))
            renderElevationAxis(theCadEntities.Entities, New HelixPile.ObbeNia.sVertexType(tempEndSurfaceVertex.X + BinaryResources.GetDouble(85) * txtHt, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8)), txtHt, _dimensionLayer, BinaryResources.GetInt(0))
        End If
        If theCadEntities.Settings.settingRenderBoring Then
            ' The boring column is drawn at the X of the start vertex taken above.
            renderBoring(theCadEntities.Entities, tempStartSurfaceVertex, txtHt, theStage)
        End If
        ' This view does not use the width that renderWalls returns. The view and diagram
        ' arguments come from the resource table.
        renderWalls(theCadEntities, theStage, surfaces, BinaryResources.GetInt(3), BinaryResources.GetInt(1), theModel)
        'render the walls contents
        renderWallElements(theCadEntities, theStage)
        ' maxRight is the far face of the wall at the resource index (its X plus its width).
        ' maxLeft keeps the Double default of 0 unless the section uses a right wall. Both feed
        ' the support offsets in renderSupports.
        maxRight = thisSection.Walls(BinaryResources.GetInt(1)).MyWall.X + thisSection.Walls(BinaryResources.GetInt(1)).MyWall.WallWidth()
        If thisSection.UseRightWall Then
            maxLeft = thisSection.Walls(BinaryResources.GetInt(0)).MyWall.X
        End If
        ' The cutoff passed here is a resource constant, whereas renderProfile and
        ' renderPressuresView use settingCutOffDistance.
        renderSupports(theCadEntities, theStage, BinaryResources.GetDouble(3), maxRight, maxLeft, theModel)
        If theCadEntities.Settings.flagRenderDimensions Then
            renderDimensions(theCadEntities, theCadEntities.Entities, theStage, BinaryResources.GetDouble(3), theModel)
        End If
        ' Elevation markers are drawn last, after the dimensions. They receive the same surface
        ' list, so their surface markers line up with the drawn ground.
        renderElevations(theCadEntities, theCadEntities.Entities, theStage, BinaryResources.GetDouble(3), surfaces)
    End Sub

    ''' <summary>
    ''' Adds elevation markers in four groups: at active supports of two types, at the ground beside
    ''' the walls, at wall tops and toes, and at active wall elements. Each goes through
    ''' renderElevationMarker, whose alignment argument picks the marker style and the side the text
    ''' goes on.
    ''' </summary>
    Friend Sub renderElevations(theEntityCollection As DrawingProject, ByVal theEntitiesCollection As HelixPile.ObbeNia.classEntitiesCollection, theStage As Integer, ByVal theCutoffDimension As Double, ByRef theSurfaces As List(Of HelixPile.ObbeNia.sPolylineType))
        Dim txtHt As Double = theEntityCollection.Settings.baseTxtHt
        ' Both offsets scale with the text height, so markers keep their proportions at any
        ' drawing scale. offsetLen is reassigned for each support.
        Dim offsetElev As Double = txtHt * BinaryResources.GetDouble(111)
        Dim offsetLen As Double = txtHt * BinaryResources.GetDouble(93)

        If theEntityCollection.Settings.settingDimsShowSupportElevations Then
            For Each aMirrorSupport As SupportDrawer In Supports
                ' Only supports that are active at this stage and of the two resource-selected
                ' types get a marker. Inactive ones are skipped even when inactive supports are
                ' drawn.
                If aMirrorSupport.isActive(theStage) AndAlso (aMirrorSupport.Support.Type = BinaryResources.GetInt(0) Or aMirrorSupport.Support.Type = BinaryResources.GetInt(2)) Then
                    Dim alignment As Integer
                    ' The horizontal offset and alignment depend on which walls are drawn. With
                    ' both, the marker sits at the free length divided by a resource value. With
                    ' only the left wall, supports whose angle magnitude equals the resource value
                    ' go one way and others beyond the cutoff. Otherwise a fixed text-height
                    ' offset is used.
                    If theEntityCollection.Settings.ProfileRenderLeftWall = True And theEntityCollection.Settings.ProfileRenderRightWall = True Then
                        offsetLen = aMirrorSupport.Support.Lfree / BinaryResources.GetDouble(11)
                        If aMirrorSupport.Support.Type = BinaryResources.GetInt(2) Then
                            alignment = BinaryResources.GetInt(3)
                        Else
                            alignment = BinaryResources.GetInt(15)
                        End If
                    ElseIf theEntityCollection.Settings.ProfileRenderLeftWall Then
                        If Math.Abs(aMirrorSupport.Support.Angle) = BinaryResources.GetDouble(90) Then
                            offsetLen = theCutoffDimension + txtHt * BinaryResources.GetDouble(15)
                            alignment = BinaryResources.GetInt(3)
                        Else
                            offsetLen = -theCutoffDimension - txtHt * BinaryResources.GetDouble(668)
                            alignment = BinaryResources.GetInt(2)
                        End If

                    Else
                        offsetLen = -txtHt * BinaryResources.GetDouble(101)
                        alignment = BinaryResources.GetInt(2)
                    End If
                    Dim tempSupportInsertPoint As New HelixPile.ObbeNia.sVertexType(aMirrorSupport.Support.BaseOffset, aMirrorSupport.Support.Elevation, BinaryResources.GetDouble(8))

                    ' When the left wall is not drawn, the insert point moves on by the free
                    ' length less the cutoff. With base offset 2, Lfree 8 and cutoff 3, X becomes
                    ' 7.
                    If theEntityCollection.Settings.ProfileRenderLeftWall = False Then
                        tempSupportInsertPoint.X += aMirrorSupport.Support.Lfree - theCutoffDimension
                    End If
                    ' Only the type at the resource index uses this height: its marker is raised
                    ' by the support height divided by a resource constant. The other type's
                    ' marker stays at the support's elevation.
                    Dim offsetHeight As Double = aMirrorSupport.getSupportHeight(Me) / BinaryResources.GetDouble(11)

                    If aMirrorSupport.Support.Type = BinaryResources.GetInt(2) Then

                        renderElevationMarker(theEntitiesCollection, New HelixPile.ObbeNia.sVertexType(tempSupportInsertPoint.X + offsetLen, tempSupportInsertPoint.Y + offsetHeight, BinaryResources.GetDouble(8)), offsetElev, alignment, _dimensionLayer)
                    Else
                        renderElevationMarker(theEntitiesCollection, New HelixPile.ObbeNia.sVertexType(tempSupportInsertPoint.X + offsetLen, tempSupportInsertPoint.Y, BinaryResources.GetDouble(8)), offsetElev, alignment, _dimensionLayer)
                    End If
                End If
            Next
        End If

        ' Two points are taken through clone from the ends of two surface polylines. Their X
        ' values are then moved in opposite directions by a multiple of the text height, spreading
        ' the two markers apart.
        Dim stage0rightSurfaceLast As HelixPile.ObbeNia.sVertexType = theSurfaces(BinaryResources.GetInt(1)).getLastVertex.clone
        Dim stage1rightSurface As HelixPile.ObbeNia.sVertexType = theSurfaces(BinaryResources.GetInt(0)).vertex(BinaryResources.GetInt(1)).clone

        stage0rightSurfaceLast.X += -txtHt * BinaryResources.GetDouble(15)
        stage1rightSurface.X += txtHt * BinaryResources.GetDouble(15)
        Dim rightSurface1FirstGhost As New HelixPile.ObbeNia.sVertexType(stage1rightSurface.X, stage1rightSurface.Y, BinaryResources.GetDouble(8))

        ' getWallsToDraw adds a further shift by the cutoff. At 0, the second point moves out by
        ' the full cutoff. At the resource value, the first point moves back by the cutoff less a
        ' text-height allowance. Other values add no shift.
        If theEntityCollection.getWallsToDraw = 0 Then
            stage1rightSurface.X += theCutoffDimension
        ElseIf theEntityCollection.getWallsToDraw = BinaryResources.GetInt(0) Then
            stage0rightSurfaceLast.X -= theCutoffDimension - txtHt * BinaryResources.GetDouble(83)

        End If
        ' Integer resource values convert to Boolean here, with any nonzero value giving True.
        Dim StageLeftHasElev As Boolean = BinaryResources.GetInt(0)
        Dim stageRightHasElev As Boolean = BinaryResources.GetInt(0)

        ' A single surface marker is drawn only when both points share one elevation. It goes on
        ' the second point when the left wall is drawn and on the first otherwise. Differing
        ' elevations give no marker from this block.
        If stage0rightSurfaceLast.Y = stage1rightSurface.Y Then
            If theEntityCollection.Settings.ProfileRenderLeftWall Then
                stageRightHasElev = BinaryResources.GetInt(1)
            Else
                StageLeftHasElev = BinaryResources.GetInt(1)
            End If
        End If
        If StageLeftHasElev Then renderElevationMarker(theEntitiesCollection, stage0rightSurfaceLast, offsetElev, BinaryResources.GetInt(2), Me._surfaceLayer)
        If stageRightHasElev Then renderElevationMarker(theEntitiesCollection, stage1rightSurface, offsetElev, BinaryResources.GetInt(3), Me._surfaceLayer)
        Dim stage0LeftSurfaceLast As HelixPile.ObbeNia.sVertexType
        Dim stage1LeftSurface As HelixPile.ObbeNia.sVertexType
        ' When the list holds the resource-given number of polylines, the pair from two other
        ' polylines is shifted the same way. There, the first point is marked only when its
        ' elevation differs from the second, and the second is marked unconditionally.
        If theSurfaces.Count = BinaryResources.GetInt(2) Then
            stage0LeftSurfaceLast = theSurfaces(BinaryResources.GetInt(0)).getLastVertex.clone
            stage1LeftSurface = theSurfaces(BinaryResources.GetInt(3)).vertex(BinaryResources.GetInt(1)).clone
            stage0LeftSurfaceLast.X += -txtHt * BinaryResources.GetDouble(15)
            stage1LeftSurface.X += txtHt * BinaryResources.GetDouble(15)
            If stage0LeftSurfaceLast.Y <> stage1LeftSurface.Y Then
                renderElevationMarker(theEntitiesCollection, stage0LeftSurfaceLast, offsetElev, BinaryResources.GetInt(2), Me._surfaceLayer)
            End If

            renderElevationMarker(theEntitiesCollection, stage1LeftSurface, offsetElev, BinaryResources.GetInt(3), Me._surfaceLayer)
        Else
            ' Otherwise the left pair copies the right pair, with the second taken from the
            ' unshifted ghost point. This gives the right-wall comparisons further down points to
            ' test.
            stage0LeftSurfaceLast = stage0rightSurfaceLast.clone
            stage1LeftSurface = rightSurface1FirstGhost.clone
        End If

        ' A wall top marker is skipped when the top matches one of the ground elevations taken
        ' beside that wall, avoiding a second marker at the same level. Within this block the toe
        ' marker at Top minus L is drawn in every case: with Top 10 and L 8 it reads 2.
        If theEntityCollection.Settings.settingDimsShowWallElevations Then
            If theEntityCollection.Settings.ProfileRenderLeftWall Then
                Dim WallStruct As WallAnalysis.RetainingWall = thisSection.Walls(BinaryResources.GetInt(1)).MyWall
                ' The left wall's markers stand a text-height multiple beyond its far face (X plus
                ' WallWidth).
                Dim offset As Double = txtHt * BinaryResources.GetDouble(15)
                Dim maxExtreme As New HelixPile.ObbeNia.sVertexType(WallStruct.X + WallStruct.WallWidth() + offset, WallStruct.Top, BinaryResources.GetDouble(8))
                Dim minExtreme As New HelixPile.ObbeNia.sVertexType(WallStruct.X + WallStruct.WallWidth() + offset, WallStruct.Top - WallStruct.L, BinaryResources.GetDouble(8))
                If WallStruct.Top <> stage1rightSurface.Y And WallStruct.Top <> stage0rightSurfaceLast.Y Then renderElevationMarker(theEntitiesCollection, maxExtreme, offsetElev, BinaryResources.GetInt(3), Me._dimensionLayer)
                renderElevationMarker(theEntitiesCollection, minExtreme, offsetElev, BinaryResources.GetInt(3), Me._dimensionLayer)
            End If

            If thisSection.UseRightWall And theEntityCollection.Settings.ProfileRenderRightWall Then
                Dim WallStruct As WallAnalysis.RetainingWall = thisSection.Walls(BinaryResources.GetInt(0)).MyWall
                ' The right wall's markers sit left of its X by a text-height multiple and use the
                ' other alignment value.
                Dim offset As Double = -txtHt * BinaryResources.GetDouble(315)
                Dim maxExtreme As New HelixPile.ObbeNia.sVertexType(WallStruct.X + offset, WallStruct.Top, BinaryResources.GetDouble(8))
                Dim minExtreme As New HelixPile.ObbeNia.sVertexType(WallStruct.X + offset, WallStruct.Top - WallStruct.L, BinaryResources.GetDouble(8))
                If WallStruct.Top <> stage0LeftSurfaceLast.Y And WallStruct.Top <> stage1LeftSurface.Y Then renderElevationMarker(theEntitiesCollection, maxExtreme, offsetElev, BinaryResources.GetInt(2), Me._dimensionLayer)
                renderElevationMarker(theEntitiesCollection, minExtreme, offsetElev, BinaryResources.GetInt(2), Me._dimensionLayer)
            End If
        End If
        ' For each anchor, a WallRenderer is built from the wall item chosen by its stage
        ' property. Its AlternateProfile carries the element's own X, top and length (top minus
        ' bottom). An element with top 10 and bottom 4 therefore gets markers at 10 and 4, beside
        ' the element's far face.
        If theEntityCollection.Settings.settingDimsShowWallElementsElevations AndAlso thisSection.Anchors IsNot Nothing Then
            For Each wallElem In thisSection.Anchors
                Dim theMirrorElement As New WallRenderer(Project.WallItems(wallElem.WallProperty(theStage)), Project, wallElem.WallProperty(theStage), wallElem, thisSection.MyWall(wallElem.WallIndex), thisSection.WallResult(wallElem.WallIndex))
                If wallElem.IsActive(theStage) Then
                    Dim maxExtreme As HelixPile.ObbeNia.sVertexType, minExtreme As HelixPile.ObbeNia.sVertexType, alignment As Integer

                    If wallElem.WallIndex = BinaryResources.GetInt(1) And theEntityCollection.Settings.ProfileRenderLeftWall = True Then
                        Dim offset As Double = txtHt * BinaryResources.GetDouble(11)
                        maxExtreme = New HelixPile.ObbeNia.sVertexType(theMirrorElement.AlternateProfile.X + theMirrorElement.WallData.Width + offset, theMirrorElement.AlternateProfile.Top, BinaryResources.GetDouble(8))
                        minExtreme = New HelixPile.ObbeNia.sVertexType(theMirrorElement.AlternateProfile.X + theMirrorElement.WallData.Width + offset, theMirrorElement.AlternateProfile.Top - theMirrorElement.AlternateProfile.L, BinaryResources.GetDouble(8))
                        alignment = BinaryResources.GetInt(3)

                    ElseIf wallElem.WallIndex = BinaryResources.GetInt(0) And theEntityCollection.Settings.ProfileRenderRightWall Then
                        Dim offset As Double = -txtHt * BinaryResources.GetDouble(15)
                        maxExtreme = New HelixPile.ObbeNia.sVertexType(theMirrorElement.AlternateProfile.X + theMirrorElement.WallData.Width + offset, theMirrorElement.AlternateProfile.Top, BinaryResources.GetDouble(8))
                        minExtreme = New HelixPile.ObbeNia.sVertexType(theMirrorElement.AlternateProfile.X + theMirrorElement.WallData.Width + offset, theMirrorElement.AlternateProfile.Top - theMirrorElement.AlternateProfile.L, BinaryResources.GetDouble(8))
                        alignment = BinaryResources.GetInt(2)
                    End If

                    ' The markers need one of the two branches above to have set the points. An
                    ' element on a wall that is not drawn sets neither.
                    If maxExtreme IsNot Nothing Then
                        renderElevationMarker(theEntitiesCollection, maxExtreme, offsetElev, alignment, Me._dimensionLayer)
                        renderElevationMarker(theEntitiesCollection, minExtreme, offsetElev, alignment, Me._dimensionLayer)

                    End If
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Adds the section's dimensions: distance between walls, wall element lengths, overall wall
    ''' length and its split at the ground, support angles and tieback lengths, and vertical spacing
    ''' of supports along each wall. WallRenderer objects for the left wall, and for the right wall
    ''' when used, supply the excavation positions that all of these are measured from.
    ''' </summary>
    Friend Sub renderDimensions(theEntityCollection As DrawingProject, ByVal theEntitiesCollection As HelixPile.ObbeNia.classEntitiesCollection, theStage As Integer, theCutoffDimension As Double, ByRef theModel As CountryLookup.ProjectModel)
        Dim WidthArray As Double() = New Double(BinaryResources.GetInt(3) - 1) {}
        Dim theSectionWallProperties1 As WallRenderer = New WallRenderer(thisSection.GetWallSection(BinaryResources.GetInt(1), theModel), Project, thisSection.MyWallIndex(BinaryResources.GetInt(1)), Nothing, thisSection.Walls(BinaryResources.GetInt(1)).MyWall, thisSection.Walls(BinaryResources.GetInt(1)).Settings)
        WidthArray(BinaryResources.GetInt(1)) = thisSection.Walls(BinaryResources.GetInt(1)).MyWall.WallWidth()
        ' Both seeds start at the left wall's top; the right one is replaced by the right wall's
        ' top when that wall exists. They become the first entries of the vertical aligner lists
        ' below.
        Dim leftWallMinHeight As Double = theSectionWallProperties1.ExcavationSection.Top
        Dim rightWallMinHeight As Double = theSectionWallProperties1.ExcavationSection.Top
        Dim txtHt As Double = theEntityCollection.Settings.baseTxtHt
        Dim theSectionWallProperties2 As WallRenderer = Nothing
        If thisSection.UseRightWall = True Then
            theSectionWallProperties2 = New WallRenderer(thisSection.GetWallSection(BinaryResources.GetInt(0), theModel), Project, thisSection.MyWallIndex(BinaryResources.GetInt(0)), Nothing, thisSection.Walls(BinaryResources.GetInt(0)).MyWall, thisSection.Walls(BinaryResources.GetInt(0)).Settings)
            WidthArray(BinaryResources.GetInt(0)) = thisSection.Walls(BinaryResources.GetInt(0)).MyWall.WallWidth()
            rightWallMinHeight = theSectionWallProperties2.ExcavationSection.Top
        End If
        ' A ground point on the stage's right surface at the resource index. It splits the wall
        ' length dimension at the ground line.
        Dim tempStageParams As GraphDrawing2.DataPoint = thisSection.Stages(theStage).RightSurface(BinaryResources.GetInt(1))
        Dim rightTopWallPt As New HelixPile.ObbeNia.sVertexType(tempStageParams.X, tempStageParams.Y, BinaryResources.GetDouble(8))
        ' The arrow dimension, a text-height multiple, is the unit for the dimension rows below.
        ' visualOffsetElev scales the wall length rows.
        Dim xArrowDimension As Double = BinaryResources.GetDouble(43) * txtHt
        Dim visualOffsetElev As Double = BinaryResources.GetDouble(9)
        Dim wallTopPt As HelixPile.ObbeNia.sVertexType, wallBottomPt As HelixPile.ObbeNia.sVertexType
        Dim xBase As Double
        ' The dimensions attach to the face of whichever wall is drawn: the left wall's X plus its
        ' width, or else the right wall's X. The else branch needs theSectionWallProperties2,
        ' which exists only when the section uses a right wall.
        If theEntityCollection.Settings.ProfileRenderLeftWall = True Then
            ' xBase is the cutoff, floored at a resource value, plus the wall width scaled by
            ' convDXtoBig. With a cutoff of 2, a width of 0.5 and a ProjectInfo.x of 2, it comes
            ' to 3 when the floor is below 2.
            xBase = Math.Max(BinaryResources.GetDouble(8), theCutoffDimension) + convDXtoBig(theSectionWallProperties1.WallData.Width)
            wallTopPt = New HelixPile.ObbeNia.sVertexType(theSectionWallProperties1.ExcavationSection.X + theSectionWallProperties1.WallData.Width, theSectionWallProperties1.ExcavationSection.Top, BinaryResources.GetDouble(8))
            wallBottomPt = New HelixPile.ObbeNia.sVertexType(theSectionWallProperties1.ExcavationSection.X + theSectionWallProperties1.WallData.Width, theSectionWallProperties1.ExcavationSection.Top - theSectionWallProperties1.ExcavationSection.L, BinaryResources.GetDouble(8))
        Else
            xBase = theCutoffDimension + convDXtoBig(theSectionWallProperties2.WallData.Width)
            wallTopPt = New HelixPile.ObbeNia.sVertexType(theSectionWallProperties2.ExcavationSection.X, theSectionWallProperties2.ExcavationSection.Top, BinaryResources.GetDouble(8))
            wallBottomPt = New HelixPile.ObbeNia.sVertexType(theSectionWallProperties2.ExcavationSection.X, theSectionWallProperties2.ExcavationSection.Top - theSectionWallProperties2.ExcavationSection.L, BinaryResources.GetDouble(8))
            rightTopWallPt.X = theSectionWallProperties2.ExcavationSection.X
            ' On the right side the elevation factor takes another resource value. This changes
            ' the farOffset and secondOffset products used by the wall length dimensions.
            visualOffsetElev = BinaryResources.GetDouble(3)
        End If
        ' Four dimension rows at different multiples of the arrow size beyond xBase. The
        ' between-walls, element, split and full-length dimensions stand in separate bands rather
        ' than on one line.
        Dim innerOffset As Double = xBase + xArrowDimension * BinaryResources.GetDouble(11)
        Dim outerOffset As Double = xBase + xArrowDimension * BinaryResources.GetDouble(43)
        Dim secondOffset As Double = xBase + xArrowDimension * BinaryResources.GetDouble(15)
        Dim farOffset As Double = xBase + xArrowDimension * BinaryResources.GetDouble(60)
        Dim text As HelixPile.ObbeNia.sVertexType, otherWallPt As HelixPile.ObbeNia.sVertexType
        If theEntityCollection.Settings.settingDimsShowDistanceBetweenWalls Then
            ' The distance between walls needs both walls present and drawn. It is measured
            ' between the left wall's face and the right wall's X, at their tops.
            If thisSection.UseRightWall And theEntityCollection.Settings.ProfileRenderLeftWall = True And theEntityCollection.Settings.ProfileRenderRightWall = True Then
                text = New HelixPile.ObbeNia.sVertexType(theSectionWallProperties1.ExcavationSection.X + theSectionWallProperties1.WallData.Width, theSectionWallProperties1.ExcavationSection.Top, BinaryResources.GetDouble(8))
                otherWallPt = New HelixPile.ObbeNia.sVertexType(theSectionWallProperties2.ExcavationSection.X, theSectionWallProperties2.ExcavationSection.Top, BinaryResources.GetDouble(8))
                theEntitiesCollection.addLinearDimension(New HelixPile.ObbeNia.sLinearDimension(otherWallPt, text, BinaryResources.GetInt(3), -innerOffset, txtHt, _dimensionLayer, TextDecoder.Decode("", 58160)))

            End If
        End If

        ' Each active anchor on a drawn wall gets a vertical dimension of its length from
        ' AlternateProfile. On the right wall the offset is reversed and shifted by the element
        ' width.
        If theEntityCollection.Settings.settingDimsShowWallElementsLenghts AndAlso thisSection.Anchors IsNot Nothing Then
            For Each wallElem In thisSection.Anchors
                Dim theMirrorElement As New WallRenderer(Project.WallItems(wallElem.WallProperty(theStage)), Project, wallElem.WallProperty(theStage), wallElem, thisSection.MyWall(wallElem.WallIndex), thisSection.WallResult(wallElem.WallIndex))
                If wallElem.IsActive(theStage) Then
                    Dim minExtreme As New HelixPile.ObbeNia.sVertexType(theMirrorElement.AlternateProfile.X, theMirrorElement.AlternateProfile.Top, BinaryResources.GetDouble(8))
                    Dim maxExtreme As New HelixPile.ObbeNia.sVertexType(theMirrorElement.AlternateProfile.X, theMirrorElement.AlternateProfile.Top - theMirrorElement.AlternateProfile.L, BinaryResources.GetDouble(8))
                    If wallElem.WallIndex = BinaryResources.GetInt(1) And theEntityCollection.Settings.ProfileRenderLeftWall = True Then
                        theEntitiesCollection.addLinearDimension(New HelixPile.ObbeNia.sLinearDimension(minExtreme, maxExtreme, BinaryResources.GetInt(0), innerOffset, txtHt, _dimensionLayer, TextDecoder.Decode("", 58160)))
                    ElseIf wallElem.WallIndex = BinaryResources.GetInt(0) And theEntityCollection.Settings.ProfileRenderRightWall = True Then

                        theEntitiesCollection.addLinearDimension(New HelixPile.ObbeNia.sLinearDimension(minExtreme, maxExtreme, BinaryResources.GetInt(0), -innerOffset + theMirrorElement.WallData.Width, txtHt, _dimensionLayer, TextDecoder.Decode("", 58160)))

                    End If
                End If
            Next
        End If
        ' The full wall length, from toe to top at the wall face, is added without any setting
        ' check inside this method.
        theEntitiesCollection.addLinearDimension(New HelixPile.ObbeNia.sLinearDimension(wallBottomPt, wallTopPt, BinaryResources.GetInt(0), farOffset * visualOffsetElev, txtHt, _dimensionLayer, TextDecoder.Decode("", 58160)))
        ' The split into a top-to-ground part and a ground-to-toe part is drawn only when
        ' wallTopPt.Y minus the ground Y differs from the resource value. With top 10, ground 6
        ' and toe 0, the parts read 4 and 6.
        If theEntityCollection.Settings.settingDimsShowWallLenghts AndAlso (wallTopPt.Y - rightTopWallPt.Y) <> BinaryResources.GetDouble(8) Then
            theEntitiesCollection.addLinearDimension(New HelixPile.ObbeNia.sLinearDimension(wallTopPt, rightTopWallPt, BinaryResources.GetInt(0), secondOffset * visualOffsetElev, txtHt, _dimensionLayer, TextDecoder.Decode("", 58160)))
            theEntitiesCollection.addLinearDimension(New HelixPile.ObbeNia.sLinearDimension(rightTopWallPt, wallBottomPt, BinaryResources.GetInt(0), secondOffset * visualOffsetElev, txtHt, _dimensionLayer, TextDecoder.Decode("", 58160)))

        End If
        ' Each list gathers the elevations met along one wall: its top, then the position of every
        ' active support that starts or ends on it. A strut running between both walls appears in
        ' both lists.
        Dim leftVerticalAligner As New List(Of Double), rightVerticalAligner As New List(Of Double)
        leftVerticalAligner.Add(leftWallMinHeight)
        rightVerticalAligner.Add(rightWallMinHeight)
        Dim secondL, thirdL As Double
        Dim tiebackFlag As Boolean
        For Each theRow As SupportDrawer In Supports
            If theRow.isActive(theStage) Then
                If theRow.Support.WallIndex = BinaryResources.GetInt(1) Or theRow.Support.WallIndexEnd = BinaryResources.GetInt(1) Then
                    leftVerticalAligner.Add(theRow.getPosition.Y)
                End If
                If theRow.Support.WallIndex = BinaryResources.GetInt(0) Or theRow.Support.WallIndexEnd = BinaryResources.GetInt(0) Then
                    rightVerticalAligner.Add(theRow.getPosition.Y)
                End If

                ' Angle and length dimensions are drawn only for supports whose starting wall is
                ' drawn.
                If (theRow.Support.WallIndex = BinaryResources.GetInt(1) And theEntityCollection.Settings.ProfileRenderLeftWall = True) Or (theRow.Support.WallIndex = BinaryResources.GetInt(0) And theEntityCollection.Settings.ProfileRenderRightWall = True) Then
                    Dim dimdist = BinaryResources.GetDouble(92) * txtHt
                    Dim calcAngle As Double = theRow.getAngle
                    ' Two angle ranges are split at a resource threshold. Each builds an angular
                    ' dimension at the support position, with one arm at a fixed direction and one
                    ' along the support. The arms are passed in opposite order in the two ranges.
                    ' Angles outside both ranges get no angle dimension.
                    If calcAngle > BinaryResources.GetDouble(8) And If(Not calcAngle <= BinaryResources.GetDouble(198), 1, 0) = BinaryResources.GetInt(1) Then
                        Dim insertPt As HelixPile.ObbeNia.sVertexType = theRow.getPosition
                        Dim anglePt1 As HelixPile.ObbeNia.sVertexType = insertPt.themA_deg(BinaryResources.GetDouble(721), BinaryResources.GetDouble(43)), anglePt2 As HelixPile.ObbeNia.sVertexType = insertPt.themA_deg(BinaryResources.GetDouble(721) - calcAngle, BinaryResources.GetDouble(43))
                        Dim angleDimension As New HelixPile.ObbeNia.sAngularDimension(insertPt, anglePt2, anglePt1, BinaryResources.GetInt(1), dimdist, TextDecoder.Decode("", 60171), TextDecoder.Decode("", 58160))
                        ' Angle text is a multiple of the base text height and goes on the
                        ' dimension layer.
                        angleDimension._textHeight = txtHt * BinaryResources.GetDouble(111)
                        angleDimension.layer = _dimensionLayer
                        theEntitiesCollection.addAngularDimension(angleDimension)
                    ElseIf calcAngle > BinaryResources.GetDouble(198) And calcAngle < BinaryResources.GetDouble(90) Then
                        Dim insertPt As HelixPile.ObbeNia.sVertexType = theRow.getPosition
                        Dim anglePt1 As HelixPile.ObbeNia.sVertexType = insertPt.themA_deg(BinaryResources.GetDouble(198), BinaryResources.GetDouble(43)), anglePt2 As HelixPile.ObbeNia.sVertexType = insertPt.themA_deg(BinaryResources.GetDouble(721) - calcAngle, BinaryResources.GetDouble(43))
                        Dim angleDimension As New HelixPile.ObbeNia.sAngularDimension(insertPt, anglePt1, anglePt2, BinaryResources.GetInt(1), dimdist, TextDecoder.Decode("", 60171), TextDecoder.Decode("", 58160))
                        angleDimension._textHeight = txtHt * BinaryResources.GetDouble(111)
                        angleDimension.layer = _dimensionLayer
                        theEntitiesCollection.addAngularDimension(angleDimension)
                    End If

                    ' Type 0 supports get length dimensions. hFix is the total of free and fixed
                    ' lengths. DC is the slope length whose horizontal run equals the cutoff, so a
                    ' run of 3 with a cosine of 0.5 gives 6.
                    If theRow.Support.Type = 0 Then
                        Dim doesItFix As Boolean = BinaryResources.GetInt(1)
                        Dim hFix = theRow.Support.Lfree + theRow.Support.Lfix
                        Dim DC As Double
                        Try
                            ' Double division gives a very large or infinite DC when the cosine is
                            ' near zero. Such a DC fails the DC < hFix test below and leaves the
                            ' full length.
                            DC = theCutoffDimension / Math.Abs(Math.Cos(BinaryResources.GetDouble(10) * calcAngle / BinaryResources.GetDouble(90))) 'cutoff
                        Catch ex As Exception
                            DC = theCutoffDimension
                        End Try

                        Dim firstL As Double
                        ' A cutoff that falls inside the tendon trims the drawn length. With hFix
                        ' 12 and DC 6, firstL is 6 and doesItFix takes the other resource value. A
                        ' zero, negative or too long DC keeps the full 12.
                        If DC > BinaryResources.GetDouble(8) And DC < hFix Then
                            doesItFix = BinaryResources.GetInt(0)
                            firstL = DC
                        Else
                            firstL = hFix
                        End If

                        Dim insertPt As HelixPile.ObbeNia.sVertexType = theRow.getPosition
                        ' The cut end lies firstL along the support direction, which is the
                        ' resource angle less the support angle.
                        Dim cutoffPt As HelixPile.ObbeNia.sVertexType = insertPt.themA_deg(BinaryResources.GetDouble(721) - calcAngle, firstL)

                        Dim showFreeLength As Boolean = BinaryResources.GetInt(1)
                        Dim showFixedLength As Boolean = BinaryResources.GetInt(1)
                        ' secondL is passed to calcTiebackCutLength together with DC and the
                        ' flags. It then sets where calculatedUnfixPt lies along the support,
                        ' splitting the drawn length into two partial dimensions.
                        theRow.calcTiebackCutLength(DC, secondL, thirdL, tiebackFlag, showFreeLength, showFixedLength)
                        Dim calculatedUnfixPt As HelixPile.ObbeNia.sVertexType = insertPt.themA_deg(BinaryResources.GetDouble(721) - calcAngle, secondL)
                        Dim hOffset = txtHt * BinaryResources.GetDouble(475)
                        Dim vOffset = txtHt * BinaryResources.GetDouble(111)
                        Dim horizontalAlignment As Integer
                        ' In partial-as-text mode, the full-length dimension is offset by a
                        ' different resource factor than in normal mode, where it stands beside
                        ' the two partial dimensions.
                        If theEntityCollection.Settings.settingDimsTiebacksPartialAsText Then
                            horizontalAlignment = BinaryResources.GetInt(0)
                        Else
                            horizontalAlignment = BinaryResources.GetInt(3)
                        End If
                        Dim flDim As HelixPile.ObbeNia.sLinearDimension, ffDim As HelixPile.ObbeNia.sLinearDimension
                        Dim ufDim As HelixPile.ObbeNia.sLinearDimension
                        ' Below the angle threshold the three dimensions are offset to the
                        ' negative side, otherwise to the positive side. Supports leaning either
                        ' way thus keep their dimensions on a matching side.
                        If calcAngle < BinaryResources.GetDouble(198) Then
                            flDim = New HelixPile.ObbeNia.sLinearDimension(insertPt, cutoffPt, BinaryResources.GetInt(1), -hOffset * horizontalAlignment, vOffset, _dimensionLayer, TextDecoder.Decode("", 58160))
                            ffDim = New HelixPile.ObbeNia.sLinearDimension(insertPt, calculatedUnfixPt, BinaryResources.GetInt(1), -hOffset, vOffset, _dimensionLayer, TextDecoder.Decode("", 58160))
                            ufDim = New HelixPile.ObbeNia.sLinearDimension(calculatedUnfixPt, cutoffPt, BinaryResources.GetInt(1), -hOffset, vOffset, _dimensionLayer, TextDecoder.Decode("", 58160))
                        Else
                            flDim = New HelixPile.ObbeNia.sLinearDimension(insertPt, cutoffPt, BinaryResources.GetInt(1), hOffset * horizontalAlignment, vOffset, _dimensionLayer, TextDecoder.Decode("", 58160))
                            ffDim = New HelixPile.ObbeNia.sLinearDimension(insertPt, calculatedUnfixPt, BinaryResources.GetInt(1), hOffset, vOffset, _dimensionLayer, TextDecoder.Decode("", 58160))
                            ufDim = New HelixPile.ObbeNia.sLinearDimension(calculatedUnfixPt, cutoffPt, BinaryResources.GetInt(1), hOffset, vOffset, _dimensionLayer, TextDecoder.Decode("", 58160))
                        End If
                        ' These overrides write rounded lengths (total, free and fixed) as text,
                        ' all at flDim's number of decimals. Each overridden dimension's arrowhead
                        ' is set from a resource value.
                        If doesItFix Then


                            flDim._textOverride = String.Format(TextDecoder.Decode("", 63195), Math.Round(hFix, flDim._decimals))
                            flDim._arrowHead = BinaryResources.GetInt(0)
                            If showFreeLength Then
                                ffDim._textOverride = String.Format(TextDecoder.Decode("", 63195), Math.Round(theRow.Support.Lfree, flDim._decimals))
                                ffDim._arrowHead = BinaryResources.GetInt(0)
                            End If
                            If showFixedLength Then
                                ufDim._textOverride = String.Format(TextDecoder.Decode("", 63195), Math.Round(theRow.Support.Lfix, flDim._decimals))
                                ufDim._arrowHead = BinaryResources.GetInt(0)
                            End If

                        End If
                        ' A zero-length chain adds nothing. In text mode only flDim is added, and
                        ' its text is reformatted with the total, the decimals, the fixed and the
                        ' free lengths. Otherwise the two partial dimensions are added after it.
                        If flDim.length() > BinaryResources.GetDouble(8) Then
                            theEntitiesCollection.addLinearDimension(flDim)
                            If theEntityCollection.Settings.settingDimsTiebacksPartialAsText Then
                                flDim._textOverride = String.Format(TextDecoder.Decode("", 62771), hFix, flDim._decimals, theRow.Support.Lfix, theRow.Support.Lfree)
                            Else
                                theEntitiesCollection.addLinearDimension(ffDim)
                                theEntitiesCollection.addLinearDimension(ufDim)
                            End If
                        End If

                    End If

                End If

            End If
        Next
        ' Sort followed by Reverse leaves each list in descending elevation, top of wall first,
        ' which is the order the spacing dimensions walk.
        leftVerticalAligner.Sort()
        leftVerticalAligner.Reverse()
        rightVerticalAligner.Sort()
        rightVerticalAligner.Reverse()
        ' The comparison runs only when both lists have the same count and the left wall is drawn.
        ' Any differing pair of elevations changes symmetricSupports, which the right spacing
        ' dimensions test before drawing.
        Dim symmetricSupports As Boolean = BinaryResources.GetInt(1)
        If leftVerticalAligner.Count = rightVerticalAligner.Count And theEntityCollection.Settings.ProfileRenderLeftWall = True Then
            symmetricSupports = BinaryResources.GetInt(0)
            For j As Integer = BinaryResources.GetInt(1) To leftVerticalAligner.Count - BinaryResources.GetInt(0)
                If leftVerticalAligner(j) <> rightVerticalAligner(j) Then symmetricSupports = BinaryResources.GetInt(1)
            Next
        End If

        ' Each spacing dimension spans two entries of a sorted list. Entries at equal elevation,
        ' such as two supports at one level, give zero length and are skipped by the length test.
        If theEntityCollection.Settings.settingDimsShowVerticalSupportSpacing Then
            ' The left column sits at wallTopPt's X plus the scaled left wall width, and
            ' outerOffset pushes it further out.
            Dim leftDimCoord As Double = wallTopPt.X + convDXtoBig(theSectionWallProperties1.WallData.Width)
            If theEntityCollection.Settings.ProfileRenderLeftWall = True Then
                For idx As Integer = BinaryResources.GetInt(0) To leftVerticalAligner.Count - BinaryResources.GetInt(0)
                    Dim leftPoint1 As New HelixPile.ObbeNia.sVertexType(leftDimCoord, leftVerticalAligner(idx - BinaryResources.GetInt(0)), BinaryResources.GetDouble(8))
                    Dim leftPoint2 As New HelixPile.ObbeNia.sVertexType(leftDimCoord, leftVerticalAligner(idx), BinaryResources.GetDouble(8))
                    Dim leftDim As New HelixPile.ObbeNia.sLinearDimension(leftPoint1, leftPoint2, BinaryResources.GetInt(0), outerOffset, txtHt, _dimensionLayer, TextDecoder.Decode("", 58160))
                    leftDim._dualLeader = BinaryResources.GetInt(1)
                    If leftDim.length() > BinaryResources.GetDouble(8) Then theEntitiesCollection.addLinearDimension(leftDim)
                Next
            End If

            If thisSection.UseRightWall And theEntityCollection.Settings.ProfileRenderRightWall = True And If(symmetricSupports, 1, 0) = BinaryResources.GetInt(1) Then

                ' The right column sits at the right wall's X plus its scaled width, offset by
                ' negative outerOffset.
                Dim rightDimCoord As Double = (New HelixPile.ObbeNia.sVertexType(theSectionWallProperties2.ExcavationSection.X + convDXtoBig(theSectionWallProperties2.WallData.Width), theSectionWallProperties2.ExcavationSection.Top, BinaryResources.GetDouble(8))).X

                For idx As Integer = BinaryResources.GetInt(0) To rightVerticalAligner.Count - BinaryResources.GetInt(0)
                    Dim rightPoint1 As New HelixPile.ObbeNia.sVertexType(rightDimCoord, rightVerticalAligner(idx - BinaryResources.GetInt(0)), BinaryResources.GetDouble(8))
                    Dim rightPoint2 As New HelixPile.ObbeNia.sVertexType(rightDimCoord, rightVerticalAligner(idx), BinaryResources.GetDouble(8))
                    Dim rightDim As New HelixPile.ObbeNia.sLinearDimension(rightPoint1, rightPoint2, BinaryResources.GetInt(0), -outerOffset, txtHt, _dimensionLayer, TextDecoder.Decode("", 58160))
                    rightDim._dualLeader = BinaryResources.GetInt(1)
                    If rightDim.length() > BinaryResources.GetDouble(8) Then theEntitiesCollection.addLinearDimension(rightDim)
                Next
            End If
        End If

    End Sub


    ''' <summary>
    ''' Draws the plan view. Each project wall item gets its own column at i times deltaPlan, a name
    ''' below the origin, and one plan section per stage row up to the given stage, stacked upward.
    ''' The stage number decides which rows show names and dimensions, and section dimensions, when
    ''' enabled, go on two selected rows only.
    ''' </summary>
    Friend Sub renderTopView(theEntityCollection As DrawingProject, ByRef theFunction As SectionRenderer, theStage As Integer, ByRef theModel As CountryLookup.ProjectModel)
        ' The upper bound of WallItems along the resource dimension sets the last wall index
        ' drawn.
        Dim wallsCount As Integer = Project.WallItems.GetUpperBound(BinaryResources.GetInt(1))
        Dim txtHt As Double = theEntityCollection.Settings.baseTxtHt
        Dim pressOffset As Double = BinaryResources.GetDouble(93)
        ' A single blank RetainingWall is given to every WallRenderer here. Plan drawing therefore
        ' rests on the wall item data, not on a placed section wall.
        Dim currentWall As New WallAnalysis.RetainingWall

        For i As Integer = BinaryResources.GetInt(1) To wallsCount
            Dim theSectionWallProperties = New WallRenderer(Project.WallItems(i), Project, i, Nothing, currentWall, Nothing)
            Dim thickness As Double
            ' Walls of the resource type take the sheet height, scaled by convDXtoBig, as their
            ' thickness; other types take S.
            If theSectionWallProperties.WallData.WallType = BinaryResources.GetInt(0) Then
                thickness = convDXtoBig(theSectionWallProperties.WallData.Sheet.Height)
            Else
                thickness = theSectionWallProperties.WallData.S
            End If



            ' The column spacing is the larger of a resource minimum and a text-height multiple,
            ' so large text widens the layout. Wall 2 starts at twice this spacing.
            Dim deltaPlan As Double = Math.Max(BinaryResources.GetDouble(93), BinaryResources.GetDouble(359) * txtHt)
            Dim startPoint As New HelixPile.ObbeNia.sVertexType(i * deltaPlan, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
            Dim textPos As New HelixPile.ObbeNia.sVertexType(i * deltaPlan, -pressOffset * txtHt, BinaryResources.GetDouble(8))
            ' The name goes below the column origin at pressOffset text heights.
            theSectionWallProperties.renderNameProkat(theEntityCollection, Me, txtHt, BinaryResources.GetInt(1), textPos, BinaryResources.GetInt(0), BinaryResources.GetInt(1), theModel)
            For j As Integer = BinaryResources.GetInt(1) To theStage - BinaryResources.GetInt(0)

                Dim dimPrefix As Double = BinaryResources.GetDouble(8)
                ' dimPrefix lifts each row by part or all of the wall width according to the wall
                ' type. The double channel case uses the full width, the other matched types a
                ' fraction, and unmatched types keep the resource default.
                Select Case theSectionWallProperties.WallData.WallType
                    Case 0, BinaryResources.GetInt(3) To BinaryResources.GetInt(3) + BinaryResources.GetInt(0)
                        dimPrefix = theSectionWallProperties.WallData.Width / BinaryResources.GetDouble(11)
                    Case BinaryResources.GetInt(19)
                        If theSectionWallProperties.WallData.UseDoubleChannel Then
                            dimPrefix = theSectionWallProperties.WallData.Width
                        Else
                            dimPrefix = theSectionWallProperties.WallData.Width / BinaryResources.GetDouble(11)
                        End If
                End Select

                ' Row j is placed j section thicknesses above the column start, plus dimPrefix.
                ' With thickness 0.4 and dimPrefix 0.3, row 3 sits at 1.5.
                Dim topTextPos As New HelixPile.ObbeNia.sVertexType(startPoint.X, startPoint.Y + j * thickness + dimPrefix, BinaryResources.GetDouble(8))
                Dim showWallName As Boolean = j Mod BinaryResources.GetInt(3) = BinaryResources.GetInt(0)
                Dim showWallDims As Boolean = j = theStage - BinaryResources.GetInt(0)
                theSectionWallProperties.renderSection(theEntityCollection.Entities, theFunction, topTextPos, showWallName, showWallDims, BinaryResources.GetDouble(3))

                If theEntityCollection.Settings.settingWallViewDims AndAlso (j = BinaryResources.GetInt(1) Or j = theStage - BinaryResources.GetInt(0)) Then theSectionWallProperties.renderSectionDimensions(theEntityCollection, Me, topTextPos, txtHt, _dimensionLayer, showWallName, showWallDims, BinaryResources.GetDouble(3))
            Next
        Next

    End Sub

    ''' <summary>
    ''' A profile view without water, soil hatch or boring. The cutoff comes from
    ''' settingCutOffDistance throughout, and walls are drawn for the view that getWallsToDraw
    ''' reports.
    ''' </summary>
    Friend Sub renderProfile(theEntityCollection As DrawingProject, theStage As Integer, ByRef theModel As CountryLookup.ProjectModel)
        Dim surfaces = renderSurface(theEntityCollection, theStage)
        Dim txtHt As Double = theEntityCollection.Settings.baseTxtHt
        Dim tempStartSurfaceVertex As HelixPile.ObbeNia.sVertexType = surfaces(BinaryResources.GetInt(0)).vertex(BinaryResources.GetInt(1))
        Dim tempEndSurface1Vertex As HelixPile.ObbeNia.sVertexType = surfaces(surfaces.Count - BinaryResources.GetInt(0)).vertex(BinaryResources.GetInt(1))
        Dim maxRight As Double, maxLeft As Double
        If theEntityCollection.Settings.settingsShowElevationAxes Then
            If theEntityCollection.Settings.ProfileRenderLeftWall Then
                ' Only one axis is drawn, outward of the drawn wall's ground end by a text-height
                ' multiple plus the cutoff distance.
                renderElevationAxis(theEntityCollection.Entities, New HelixPile.ObbeNia.sVertexType(tempStartSurfaceVertex.X - BinaryResources.GetDouble(85) * txtHt - theEntityCollection.Settings.settingCutOffDistance, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8)), txtHt, _dimensionLayer, BinaryResources.GetInt(1))
            Else
                renderElevationAxis(theEntityCollection.Entities, New HelixPile.ObbeNia.sVertexType(tempEndSurface1Vertex.X + BinaryResources.GetDouble(85) * txtHt + theEntityCollection.Settings.settingCutOffDistance, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8)), txtHt, _dimensionLayer, BinaryResources.GetInt(0))

            End If
        End If
        renderWalls(theEntityCollection, theStage, surfaces, theEntityCollection.getWallsToDraw, BinaryResources.GetInt(1), theModel)
        renderWallElements(theEntityCollection, theStage)
        maxRight = thisSection.Walls(BinaryResources.GetInt(1)).MyWall.X + thisSection.Walls(BinaryResources.GetInt(1)).MyWall.WallWidth()
        If thisSection.UseRightWall Then
            maxLeft = thisSection.Walls(BinaryResources.GetInt(0)).MyWall.X
        End If

        renderSupports(theEntityCollection, theStage, theEntityCollection.Settings.settingCutOffDistance, maxRight, maxLeft, theModel)
        renderDimensions(theEntityCollection, theEntityCollection.Entities, theStage, theEntityCollection.Settings.settingCutOffDistance, theModel)
        renderElevations(theEntityCollection, theEntityCollection.Entities, theStage, theEntityCollection.Settings.settingCutOffDistance, surfaces)
    End Sub

    ''' <summary>
    ''' A profile with the pressure diagram beside the wall. renderWalls draws the diagram and
    ''' returns its width, which is stored as the collection's ReferenceHeight. The elevation axis
    ''' is then placed beyond both the ground end and the diagram.
    ''' </summary>
    Friend Sub renderPressuresView(theEntityCollection As DrawingProject, theStage As Integer, ByRef theProvider As CountryLookup.ProjectModel)
        Dim surfaces = renderSurface(theEntityCollection, theStage)
        Dim txtHt As Double = theEntityCollection.Settings.baseTxtHt

        Dim tempStartSurfaceVertex As HelixPile.ObbeNia.sVertexType = surfaces(BinaryResources.GetInt(0)).vertex(BinaryResources.GetInt(1))
        Dim tempEndSurface1Vertex As HelixPile.ObbeNia.sVertexType = surfaces(surfaces.Count - BinaryResources.GetInt(0)).vertex(BinaryResources.GetInt(1))

        Dim unWraperLLTOP = renderWalls(theEntityCollection, theStage, surfaces, theEntityCollection.getWallsToDraw, BinaryResources.GetInt(0), theProvider)
        theEntityCollection.ReferenceHeight = unWraperLLTOP
        'render diagrams, this begins with the left side
        Dim maxRight As Double, maxLeft As Double

        If theEntityCollection.Settings.ProfileRenderLeftWall = True Then
            Dim theWallStruct As WallDesign.Wall = thisSection.GetWallSection(BinaryResources.GetInt(1), theProvider)
            ' On the left, the diagram's outer edge is the wall's X less the diagram width.
            ' Math.Min keeps the axis at whichever lies further left, e.g. -8 rather than -5.
            Dim nuOrigini As Double = New WallRenderer(theWallStruct, Project, thisSection.MyWallIndex(BinaryResources.GetInt(1)), Nothing, thisSection.Walls(BinaryResources.GetInt(1)).MyWall, thisSection.Walls(BinaryResources.GetInt(1)).Settings).ExcavationSection.X - unWraperLLTOP
            Dim diagramPositionX = Math.Min(tempStartSurfaceVertex.X - BinaryResources.GetDouble(85) * txtHt - theEntityCollection.Settings.settingCutOffDistance, nuOrigini)
            If theEntityCollection.Settings.settingsShowElevationAxes Then renderElevationAxis(theEntityCollection.Entities, New HelixPile.ObbeNia.sVertexType(diagramPositionX, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8)), txtHt, _dimensionLayer, BinaryResources.GetInt(1))
        Else
            Dim theWallStruct As WallDesign.Wall = thisSection.GetWallSection(BinaryResources.GetInt(0), theProvider)
            Dim currentWallStruct As New WallRenderer(theWallStruct, Project, thisSection.MyWallIndex(BinaryResources.GetInt(0)), Nothing, thisSection.Walls(BinaryResources.GetInt(0)).MyWall, thisSection.Walls(BinaryResources.GetInt(0)).Settings)
            ' On the right, the outer edge is the wall's far face plus the diagram width, and
            ' Math.Max keeps the axis outside it.
            Dim unWraped As Double = currentWallStruct.ExcavationSection.X + currentWallStruct.WallData.Width + unWraperLLTOP
            Dim diagramPositionX = Math.Max(tempEndSurface1Vertex.X + BinaryResources.GetDouble(85) * txtHt + theEntityCollection.Settings.settingCutOffDistance, unWraped)
            If theEntityCollection.Settings.settingsShowElevationAxes Then renderElevationAxis(theEntityCollection.Entities, New HelixPile.ObbeNia.sVertexType(diagramPositionX, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8)), txtHt, _dimensionLayer, BinaryResources.GetInt(0))

        End If
        ' Wall elements are drawn after the axis, over the walls already placed by renderWalls.
        renderWallElements(theEntityCollection, theStage)
        maxRight = thisSection.Walls(BinaryResources.GetInt(1)).MyWall.X + thisSection.Walls(BinaryResources.GetInt(1)).MyWall.WallWidth()
        If thisSection.UseRightWall Then
            maxLeft = thisSection.Walls(BinaryResources.GetInt(0)).MyWall.X
        End If

        renderSupports(theEntityCollection, theStage, theEntityCollection.Settings.settingCutOffDistance, maxRight, maxLeft, theProvider)
        renderDimensions(theEntityCollection, theEntityCollection.Entities, theStage, theEntityCollection.Settings.settingCutOffDistance, theProvider)
        renderElevations(theEntityCollection, theEntityCollection.Entities, theStage, theEntityCollection.Settings.settingCutOffDistance, surfaces)
    End Sub

    ''' <summary>
    ''' Draws the walls for a view and, when the section is calculated and the caller asks for it,
    ''' their pressure diagrams. theView chooses the left wall, the right wall or both through
    ''' resource values. The result is the absolute value of the later diagram's width plus its cut
    ''' distance, or of the resource starting value when no diagram is drawn.
    ''' </summary>
    Friend Function renderWalls(ByRef theCollection As DrawingProject, ByRef theStage As Integer, ByRef theSurface As List(Of HelixPile.ObbeNia.sPolylineType), theView As Integer, autoRenderDiagram As Boolean, ByRef theModel As CountryLookup.ProjectModel) As Double
        Dim unWraper As Double = BinaryResources.GetDouble(8)
        ' The decorations of both walls collect in this separate collection and become one block
        ' at the end, instead of going straight into the drawing.
        Dim groupEntities As New HelixPile.ObbeNia.classEntitiesCollection
        'LEFT WALL
        If theView = BinaryResources.GetInt(1) Or theView = BinaryResources.GetInt(3) Then

            Dim theWallStruct As WallDesign.Wall = thisSection.GetWallSection(BinaryResources.GetInt(1), theModel)
            Dim theSectionWallProperties As WallRenderer = New WallRenderer(theWallStruct, Project, thisSection.MyWallIndex(BinaryResources.GetInt(1)), Nothing, thisSection.Walls(BinaryResources.GetInt(1)).MyWall, thisSection.Walls(BinaryResources.GetInt(1)).Settings)
            ' The ground around the left wall comes from two polylines at the resource indices:
            ' two vertices near the end of one and two resource-indexed vertices of the other.
            ' setSurfaceElevations keeps the lower of each pair.
            Dim tempLastSurfaceVertexRightSurface As HelixPile.ObbeNia.sVertexType = theSurface(BinaryResources.GetInt(1)).getLastVertex
            Dim tempLastSurfaceVertexLeftSurface As HelixPile.ObbeNia.sVertexType = theSurface(BinaryResources.GetInt(1)).vertex(theSurface(BinaryResources.GetInt(1)).maxVertex() - BinaryResources.GetInt(0))
            Dim tempStartSurfaceVertexRightSurface As HelixPile.ObbeNia.sVertexType = theSurface(BinaryResources.GetInt(0)).vertex(BinaryResources.GetInt(1))
            Dim tempStartSurfaceVertexLeftSurface As HelixPile.ObbeNia.sVertexType = theSurface(BinaryResources.GetInt(0)).vertex(BinaryResources.GetInt(0))

            theSectionWallProperties.setSurfaceElevations(tempLastSurfaceVertexRightSurface.Y, tempStartSurfaceVertexRightSurface.Y, tempLastSurfaceVertexLeftSurface, tempStartSurfaceVertexLeftSurface)

            If theCollection.Settings.flagRenderWallDecorations Then
                groupEntities.addSimpleBlock(theSectionWallProperties.renderDecorations(theCollection.Settings.baseTxtHt, TextDecoder.Decode("", 61408)))
            End If

            theSectionWallProperties.render(theCollection.Entities, Me, BinaryResources.GetInt(0), BinaryResources.GetInt(1))

            ' The wall name is centred under the wall by width over a resource value, a
            ' text-height multiple below the toe.
            Dim textPos As New HelixPile.ObbeNia.sVertexType(theSectionWallProperties.ExcavationSection.X + theSectionWallProperties.WallData.Width / BinaryResources.GetDouble(11), theSectionWallProperties.ExcavationSection.Top - theSectionWallProperties.ExcavationSection.L - theCollection.Settings.baseTxtHt * BinaryResources.GetDouble(43), BinaryResources.GetDouble(8))
            theSectionWallProperties.renderNameProkat(theCollection, Me, theCollection.Settings.baseTxtHt, BinaryResources.GetInt(1), textPos, BinaryResources.GetInt(0), BinaryResources.GetInt(1), theModel)
            'render press diagram
            If thisSection.IsCalculated And autoRenderDiagram = True Then
                ' cutoffDimension is the distance from the section's left edge to the wall. With
                ' Left at -20 and the wall at 0 it is 20, so the diagram base sits at the left
                ' edge, moved a further cutdistance0 out when diagrams render after the cutoff.
                Dim cutoffDimension As Double = theSectionWallProperties.ExcavationSection.X - thisSection.ProjectInfo.Left
                Dim cutdistance0 As Double = BinaryResources.GetDouble(8)
                If theCollection.Settings.settingDiagramRenderAfterCutoff Then cutdistance0 = theCollection.Settings.settingCutOffDistance

                unWraper = renderPressures(theCollection, theSectionWallProperties, New HelixPile.ObbeNia.sVertexType(theSectionWallProperties.ExcavationSection.X - cutoffDimension - cutdistance0, theSectionWallProperties.ExcavationSection.Top, BinaryResources.GetDouble(8)), cutoffDimension, theStage, BinaryResources.GetInt(1)) + cutdistance0
            End If
        End If
        'RIGHT WALL
        If thisSection.UseRightWall And (theView = BinaryResources.GetInt(0) Or theView = BinaryResources.GetInt(3)) Then
            Dim theWallStruct As WallDesign.Wall = thisSection.GetWallSection(BinaryResources.GetInt(0), theModel)
            Dim theSectionWallProperties As New WallRenderer(theWallStruct, Project, thisSection.MyWallIndex(BinaryResources.GetInt(0)), Nothing, thisSection.Walls(BinaryResources.GetInt(0)).MyWall, thisSection.Walls(BinaryResources.GetInt(0)).Settings)
            ' The right wall reads its surfaces from polylines counted back from the end of the
            ' list, because the list's length changes with which walls are drawn.
            Dim tempLastSurfaceVertexRightSurface As HelixPile.ObbeNia.sVertexType = theSurface(theSurface.Count - BinaryResources.GetInt(3)).getLastVertex
            Dim tempLastSurfaceVertexLeftSurface As HelixPile.ObbeNia.sVertexType = theSurface(theSurface.Count - BinaryResources.GetInt(3)).vertex(theSurface(theSurface.Count - BinaryResources.GetInt(3)).maxVertex() - BinaryResources.GetInt(0))
            Dim tempStartSurfaceVertexRightSurface As HelixPile.ObbeNia.sVertexType = theSurface(theSurface.Count - BinaryResources.GetInt(0)).vertex(BinaryResources.GetInt(1))
            Dim tempStartSurfaceVertexLeftSurface As HelixPile.ObbeNia.sVertexType = theSurface(theSurface.Count - BinaryResources.GetInt(0)).vertex(BinaryResources.GetInt(0))

            theSectionWallProperties.setSurfaceElevations(tempLastSurfaceVertexRightSurface.Y, tempStartSurfaceVertexRightSurface.Y, tempLastSurfaceVertexLeftSurface, tempStartSurfaceVertexLeftSurface)
            If theCollection.Settings.flagRenderWallDecorations Then
                groupEntities.addSimpleBlock(theSectionWallProperties.renderDecorations(theCollection.Settings.baseTxtHt, TextDecoder.Decode("", 61408)))
            End If
            theSectionWallProperties.render(theCollection.Entities, Me, BinaryResources.GetInt(0), BinaryResources.GetInt(1))
            Dim textPos As New HelixPile.ObbeNia.sVertexType(theSectionWallProperties.ExcavationSection.X + theSectionWallProperties.WallData.Width / BinaryResources.GetDouble(11), theSectionWallProperties.ExcavationSection.Top - theSectionWallProperties.ExcavationSection.L - theCollection.Settings.baseTxtHt * BinaryResources.GetDouble(43), BinaryResources.GetDouble(8))
            theSectionWallProperties.renderNameProkat(theCollection, Me, theCollection.Settings.baseTxtHt, BinaryResources.GetInt(1), textPos, BinaryResources.GetInt(0), BinaryResources.GetInt(0), theModel)
            If thisSection.IsCalculated And autoRenderDiagram = True Then
                ' The mirror of the left case: the distance runs from the wall to the section's
                ' right edge, and the diagram base sits at the wall's far face plus cutdistance0.
                Dim cutoffDimension As Double = thisSection.ProjectInfo.Right - theSectionWallProperties.ExcavationSection.X
                Dim cutdistance0 As Double = BinaryResources.GetDouble(8)
                If theCollection.Settings.settingDiagramRenderAfterCutoff Then cutdistance0 = theCollection.Settings.settingCutOffDistance
                unWraper = renderPressures(theCollection, theSectionWallProperties, New HelixPile.ObbeNia.sVertexType(theSectionWallProperties.ExcavationSection.X + theSectionWallProperties.WallData.Width + cutdistance0, theSectionWallProperties.ExcavationSection.Top, BinaryResources.GetDouble(8)), cutoffDimension, theStage, BinaryResources.GetInt(0)) + cutdistance0
            End If
        End If
        ' The collected decorations become a block named from a decoded prefix and the stage
        ' number, so each stage has its own block name. A reference to the block is then placed on
        ' the decoration layer.
        If theCollection.Settings.flagRenderWallDecorations Then

            Dim str = TextDecoder.Decode("", 58753) & theStage.ToString
            theCollection.addBlockDefinition(str, groupEntities)
            Dim br As New HelixPile.ObbeNia.sBlockReference
            br.BlockName = str
            br.layer = TextDecoder.Decode("", 61408)
            theCollection.Entities.addBlockRef(br)
        End If
        ' The absolute value lets callers treat the result as a width whichever side the diagram
        ' went to.
        Return Math.Abs(unWraper)
    End Function

    ''' <summary>
    ''' Builds the stage's left surface as a polyline, which is not itself added to the drawing, and
    ''' dimensions the horizontal runs between its vertices. No value is returned, so callers get
    ''' Nothing.
    ''' </summary>
    Friend Function renderSlopes(theCollection As DrawingProject, theStage As Integer)

        Dim groupEntities As HelixPile.ObbeNia.classEntitiesCollection = theCollection.Entities
        Dim txtHt As Double = theCollection.Settings.baseTxtHt
        Dim dimOffset As Double = BinaryResources.GetDouble(43) * txtHt

        Dim groundPlan As New HelixPile.ObbeNia.sPolylineType(_surfaceLayer, TextDecoder.Decode("", 62839))
        Dim element As GraphDrawing2.DataPoint
        Dim topOfGround As Double
        For Each element In thisSection.Stages(theStage).LeftSurface
            groundPlan.addVertex(New HelixPile.ObbeNia.sVertexType(element.X, element.Y, BinaryResources.GetDouble(8)))
        Next

        ' All these dimensions are placed at the top of the wall at the resource index rather than
        ' at the ground. Each therefore measures only the X distance of one slope step.
        topOfGround = thisSection.Walls(BinaryResources.GetInt(1)).MyWall.Top
        For i As Integer = BinaryResources.GetInt(1) To groundPlan.maxVertex() - BinaryResources.GetInt(0)

            Dim slopeStepDimensionStartPoint As New HelixPile.ObbeNia.sVertexType(groundPlan.vertex(i + BinaryResources.GetInt(0)).X, topOfGround, BinaryResources.GetDouble(8))
            Dim slopeStepDimensionEndPoint As New HelixPile.ObbeNia.sVertexType(groundPlan.vertex(i).X, topOfGround, BinaryResources.GetDouble(8))


            Dim pressDim As New HelixPile.ObbeNia.sLinearDimension(slopeStepDimensionStartPoint, slopeStepDimensionEndPoint, BinaryResources.GetInt(3), -dimOffset, txtHt, _dimensionLayer, TextDecoder.Decode("", 62839))
            groupEntities.addLinearDimension(pressDim)

        Next
    End Function
    ''' <summary>
    ''' Builds the ground polylines for a stage and adds them to the drawing. The list holds, in
    ''' order: the stage's LeftSurface points when the left wall is drawn, the RightSurface points,
    ''' and the right-wall stage's RightSurface when that wall is used and drawn. Its length and
    ''' positions therefore depend on settings, and callers index it accordingly.
    ''' </summary>
    Friend Function renderSurface(theCollection As DrawingProject, theStage As Integer) As List(Of HelixPile.ObbeNia.sPolylineType)
        Dim groupEntities As HelixPile.ObbeNia.classEntitiesCollection = theCollection.Entities
        Dim tempReturn As New List(Of HelixPile.ObbeNia.sPolylineType)
        Dim rightSurface As New HelixPile.ObbeNia.sPolylineType(Me._surfaceLayer, TextDecoder.Decode("", 63015))
        For Each element As GraphDrawing2.DataPoint In thisSection.Stages(theStage).LeftSurface
            rightSurface.addVertex(New HelixPile.ObbeNia.sVertexType(element.X, element.Y, BinaryResources.GetDouble(8)))
        Next

        Dim leftSurface As New HelixPile.ObbeNia.sPolylineType(Me._surfaceLayer, TextDecoder.Decode("", 63015))
        For Each element As GraphDrawing2.DataPoint In thisSection.Stages(theStage).RightSurface
            leftSurface.addVertex(New HelixPile.ObbeNia.sVertexType(element.X, element.Y, BinaryResources.GetDouble(8)))
        Next
        If theCollection.Settings.ProfileRenderLeftWall Then tempReturn.Add(rightSurface)
        tempReturn.Add(leftSurface)

        If thisSection.UseRightWall And theCollection.Settings.ProfileRenderRightWall Then
            Dim leftSurfaceImbedded As New HelixPile.ObbeNia.sPolylineType(Me._surfaceLayer, TextDecoder.Decode("", 63015))
            For Each element As GraphDrawing2.DataPoint In thisSection.StagesR(theStage).RightSurface
                leftSurfaceImbedded.addVertex(New HelixPile.ObbeNia.sVertexType(element.X, element.Y, BinaryResources.GetDouble(8)))
            Next
            tempReturn.Add(leftSurfaceImbedded)
        End If


        Dim cutoffOriginalDistance = theCollection.Settings.settingCutOffDistance
        Dim showCutoffDistance = theCollection.Settings.flagCutOff
        Dim tempSurface As New List(Of HelixPile.ObbeNia.sPolylineType)
        ' With the cutoff shown, each polyline in the loop's index range is split by a vertical
        ' line placed the cutoff distance in from one of its ends, and only one piece is kept. The
        ' trimmed list then replaces the full one, and polylines outside the range are dropped.
        If showCutoffDistance Then
            For i As Integer = BinaryResources.GetInt(1) To BinaryResources.GetInt(0) 'from bottom to top
                Dim onelement = tempReturn(i)
                ' For i = 0, the cut lies the cutoff distance back from the X of the polyline's
                ' end vertex (30 and 5 give 25), and the piece at the end of the split list is
                ' kept. For other i, the cut lies that distance beyond the vertex at the resource
                ' index, and the piece at that index is kept.
                Dim startPoint As Double = onelement.vertex(onelement.vertex.Count - BinaryResources.GetInt(0)).X
                Dim cutDistancePoint1 As Double
                If i = 0 Then
                    cutDistancePoint1 = startPoint - cutoffOriginalDistance
                Else
                    cutDistancePoint1 = onelement.vertex(BinaryResources.GetInt(1)).X + cutoffOriginalDistance
                End If


                ' The cut line is vertical at the cut X and runs between two resource elevations.
                Dim fakeline As New HelixPile.ObbeNia.slineType(cutDistancePoint1, BinaryResources.GetDouble(479), cutDistancePoint1, BinaryResources.GetDouble(88), TextDecoder.Decode("", 63684), TextDecoder.Decode("", 63015))
                Dim fakeSplit = onelement.splitByLine(fakeline)
                Dim segmentOne As HelixPile.ObbeNia.sPolylineType
                If i = 0 Then
                    segmentOne = fakeSplit(fakeSplit.Count - BinaryResources.GetInt(0))
                Else
                    segmentOne = fakeSplit(BinaryResources.GetInt(1))
                End If

                tempSurface.Add(segmentOne)
            Next
            tempReturn = tempSurface
        End If

        If showCutoffDistance Then tempReturn = tempSurface

        ' Only the final list, trimmed or not, is drawn. The same objects are returned for the
        ' callers' position lookups.
        For Each ln As HelixPile.ObbeNia.sPolylineType In tempReturn
            groupEntities.addPolyline(ln)
        Next
        Return tempReturn
    End Function

    ''' <summary>
    ''' Draws water level lines. Each line is horizontal at a water elevation across the X range of
    ''' one surface polyline, with an elevation marker at its midpoint. The function returns no
    ''' value.
    ''' </summary>
    Friend Function renderWaterLevels(groupEntities As HelixPile.ObbeNia.classEntitiesCollection, theSurface As List(Of HelixPile.ObbeNia.sPolylineType), theStage As Integer, scaleFactor As Double) As List(Of HelixPile.ObbeNia.sPolylineType)
        Dim offsetElev As Double = scaleFactor * BinaryResources.GetDouble(111)
        ' The Z and PrimaryValue of the water record at the resource side index for this stage are
        ' the two elevations used for that side.
        Dim stage0Left As Double = thisSection.Water(BinaryResources.GetInt(1), theStage).Z
        Dim stage1Left As Double = thisSection.Water(BinaryResources.GetInt(1), theStage).PrimaryValue
        Dim stage0Right As Double
        Dim hasNonNullRightwaterDepth As Boolean = BinaryResources.GetInt(1)
        ' When the section has more walls than the resource value, the other side has its own
        ' water record. Otherwise hasNonNullRightwaterDepth keeps its starting value, and the
        ' second line uses the first side's PrimaryValue.
        If thisSection.GetNumberOfWalls > BinaryResources.GetInt(1) Then
            stage0Right = thisSection.Water(BinaryResources.GetInt(0), theStage).Z
            hasNonNullRightwaterDepth = BinaryResources.GetInt(0)
        End If

        Dim stage0leftStartX As Double = theSurface(BinaryResources.GetInt(1)).vertex(BinaryResources.GetInt(1)).X
        ' Each line spans from the vertex at the resource index to the vertex at maxVertex of the
        ' same polyline. A polyline running from X 0 to 30 gives a marker at X 15.
        Dim stage0LeftEndX As Double = theSurface(BinaryResources.GetInt(1)).vertex(theSurface(BinaryResources.GetInt(1)).maxVertex()).X
        Dim stage0LeftLineWater As New HelixPile.ObbeNia.slineType(stage0leftStartX, stage0Left, stage0LeftEndX, stage0Left, Me._waterLevelLayer, TextDecoder.Decode("", 62343))
        groupEntities.addLine(stage0LeftLineWater)
        renderElevationMarker(groupEntities, stage0LeftLineWater.getMidPoint, offsetElev, BinaryResources.GetInt(1), Me._waterLevelLayer)


        Dim stage0rightStartX As Double = theSurface(BinaryResources.GetInt(0)).vertex(BinaryResources.GetInt(1)).X
        Dim stage0RightEndX As Double = theSurface(BinaryResources.GetInt(0)).vertex(theSurface(BinaryResources.GetInt(0)).maxVertex()).X
        If hasNonNullRightwaterDepth Then
            Dim stage0RightLineWater As New HelixPile.ObbeNia.slineType(stage0rightStartX, stage0Right, stage0RightEndX, stage0Right, Me._waterLevelLayer, TextDecoder.Decode("", 62343))
            groupEntities.addLine(stage0RightLineWater)
            renderElevationMarker(groupEntities, stage0RightLineWater.getMidPoint, offsetElev, BinaryResources.GetInt(1), Me._waterLevelLayer)
        Else
            Dim stage0RightLineWater As New HelixPile.ObbeNia.slineType(stage0rightStartX, stage1Left, stage0RightEndX, stage1Left, Me._waterLevelLayer, TextDecoder.Decode("", 62343))
            groupEntities.addLine(stage0RightLineWater)
            renderElevationMarker(groupEntities, stage0RightLineWater.getMidPoint, offsetElev, BinaryResources.GetInt(1), Me._waterLevelLayer)
        End If
        ' When the resource number of polylines is present, a third line is drawn across the extra
        ' polyline at the first side's Z elevation.
        If theSurface.Count = BinaryResources.GetInt(2) Then
            Dim stage1leftStartX As Double = theSurface(BinaryResources.GetInt(3)).vertex(BinaryResources.GetInt(1)).X
            Dim stage1LeftEndX As Double = theSurface(BinaryResources.GetInt(3)).vertex(theSurface(BinaryResources.GetInt(3)).maxVertex()).X
            Dim stage1LeftLineWater As New HelixPile.ObbeNia.slineType(stage1leftStartX, stage0Left, stage1LeftEndX, stage0Left, Me._waterLevelLayer, TextDecoder.Decode("", 62343))

            groupEntities.addLine(stage1LeftLineWater)
            renderElevationMarker(groupEntities, stage1LeftLineWater.getMidPoint, offsetElev, BinaryResources.GetInt(1), Me._waterLevelLayer)
        End If

    End Function

    ''' <summary>
    ''' Draws a boring column at xBase's X. It has one hatched rectangle per soil layer, hanging
    ''' from the layer's elevation, a soil-name table at each layer top, and the boring's name near
    ''' the bottom level. The boring is the project text item at the section's BoringIndex.
    ''' </summary>
    Friend Function renderBoring(groupEntities As HelixPile.ObbeNia.classEntitiesCollection, ByRef xBase As HelixPile.ObbeNia.sVertexType, scaleFactor As Double, theStage As Integer) As HelixPile.ObbeNia.sHatchType
        Dim theBoringLocationpPointer As BoringHelpers.Boring = Project.TextItems(thisSection.BoringIndex)
        Dim BoringWidth As Double = BinaryResources.GetDouble(831) * scaleFactor

        Dim textPoint As New HelixPile.ObbeNia.sVertexType(xBase.X, theBoringLocationpPointer.Z, BinaryResources.GetDouble(8))
        ' The array has room for index Nlayers, which holds the last layer.
        Dim layerThickness(theBoringLocationpPointer.Nlayers() + BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1) As Double
        ' Each thickness is a layer's elevation less that of the layer a resource step further on.
        ' The layer at index Nlayers runs down to _bottomLevel, so a last layer at 2 over a bottom
        ' of -5 is 7 thick.
        For i As Integer = BinaryResources.GetInt(0) To theBoringLocationpPointer.Nlayers() - BinaryResources.GetInt(0)
            layerThickness(i) = theBoringLocationpPointer.Layers(i).EL - theBoringLocationpPointer.Layers(i + BinaryResources.GetInt(0)).EL
        Next
        layerThickness(theBoringLocationpPointer.Nlayers()) = theBoringLocationpPointer.Layers(theBoringLocationpPointer.Nlayers()).EL - Me._bottomLevel
        For i As Integer = BinaryResources.GetInt(0) To theBoringLocationpPointer.Nlayers()

            ' Rectangles are drawn with negative height, hanging down from each layer's elevation.
            ' The hatch pattern name holds the nearest DXF colour number of the layer's soil
            ' colour.
            Dim layerHatch As HelixPile.ObbeNia.sHatchType = groupEntities.addFilledRectangle(textPoint.X, theBoringLocationpPointer.Layers(i).EL, BoringWidth, -layerThickness(i), Me._boringLayer)
            layerHatch._solidFill = BinaryResources.GetInt(0)
            layerHatch.ShowBorder = BinaryResources.GetInt(0)
            layerHatch._patternScale = BinaryResources.GetDouble(2)
            layerHatch._patternName = CStr(DxfColors.getClosestDXFcolorByRGB(Me.Project.HatchItems(theBoringLocationpPointer.Layers(i).SoilTypeIndex).Color))

            ' Each layer's table is as wide as the column and shows the soil name from HatchItems
            ' at the layer's top.
            Dim theDepthTable As New HelixPile.ObbeNia.sTable(New HelixPile.ObbeNia.sVertexType(textPoint.X, theBoringLocationpPointer.Layers(i).EL, BinaryResources.GetDouble(8)), scaleFactor, BoringWidth, BinaryResources.GetInt(0), Me.Project.HatchItems(theBoringLocationpPointer.Layers(i).SoilTypeIndex).Name, _dimensionLayer, CStr(BinaryResources.GetInt(18)))
            theDepthTable.DrawGridLines = BinaryResources.GetInt(1)
            theDepthTable.ShowBackground = BinaryResources.GetInt(1)
            groupEntities.addTable(theDepthTable)
        Next

        ' The name goes at the column's X plus the width over a resource value, a resource offset
        ' above the bottom level, at a text-height multiple.
        Dim theTextElevation As New HelixPile.ObbeNia.sTextType(theBoringLocationpPointer.Name, textPoint.X + BoringWidth / BinaryResources.GetDouble(11), Me._bottomLevel + BinaryResources.GetDouble(9), scaleFactor * BinaryResources.GetDouble(11), BinaryResources.GetFloat(20), TextDecoder.Decode("", 59170), TextDecoder.Decode("", 60044))
        theTextElevation.Alignment = BinaryResources.GetInt(21)
        groupEntities.addLabel(theTextElevation)
    End Function
    ''' <summary>
    ''' Adds a fixed table at xBase with seven rows of decoded label pairs. theStage is passed as
    ''' one of the table constructor's arguments, and the table is returned to the caller.
    ''' </summary>
    Friend Function renderInfoTable(groupEntities As HelixPile.ObbeNia.classEntitiesCollection, ByRef xBase As HelixPile.ObbeNia.sVertexType, scaleFactor As Double, theStage As Integer) As HelixPile.ObbeNia.sTable

        Dim theDepthTable As New HelixPile.ObbeNia.sTable(xBase, scaleFactor, theStage, BinaryResources.GetInt(3), Nothing, _dimensionLayer, CStr(BinaryResources.GetInt(18)))
        theDepthTable.FillColorIndex = BinaryResources.GetInt(3)
        theDepthTable.FillAlpha = BinaryResources.GetInt(44)
        theDepthTable.addRow({TextDecoder.Decode("", 59592), TextDecoder.Decode("", 63310)})
        theDepthTable.addRow({TextDecoder.Decode("", 59078), TextDecoder.Decode("", 58424)})
        theDepthTable.addRow({TextDecoder.Decode("", 63735), TextDecoder.Decode("", 62167)})
        theDepthTable.addRow({TextDecoder.Decode("", 57494), TextDecoder.Decode("", 61460)})
        theDepthTable.addRow({TextDecoder.Decode("", 61923), TextDecoder.Decode("", 62440)})
        theDepthTable.addRow({TextDecoder.Decode("", 61549), TextDecoder.Decode("", 62850)})
        theDepthTable.addRow({TextDecoder.Decode("", 63586), TextDecoder.Decode("", 58300)})
        groupEntities.addTable(theDepthTable)
        Return theDepthTable
    End Function
    ''' <summary>
    ''' Draws a vertical elevation scale from just above the section's top down to _bottomLevel,
    ''' with an offset line, ticks and labels on the side chosen by direction. The caption is chosen
    ''' by the unit system. Values of direction outside the resource range are first reset to a
    ''' resource value.
    ''' </summary>
    Friend Function renderElevationAxis(ByRef groupEntities As HelixPile.ObbeNia.classEntitiesCollection, ByRef attachPoint As HelixPile.ObbeNia.sVertexType, scaleFactor As Double, layerReferenced As String, direction As Integer)
        If direction < BinaryResources.GetInt(1) Or direction > BinaryResources.GetInt(0) Then direction = BinaryResources.GetInt(1)
        Dim elevationStartPoint As Double = thisSection.ProjectInfo.Top + BinaryResources.GetDouble(9)

        Dim linePoint1 As New HelixPile.ObbeNia.sVertexType(attachPoint.X, elevationStartPoint, BinaryResources.GetDouble(8))
        Dim linePoint2 As New HelixPile.ObbeNia.sVertexType(linePoint1.X, Me._bottomLevel, BinaryResources.GetDouble(8))
        Dim elevationLine As New HelixPile.ObbeNia.slineType(linePoint1, linePoint2, layerReferenced, TextDecoder.Decode("", 57813))
        Dim textDistance As Double = BinaryResources.GetDouble(11) * scaleFactor
        Dim caption As String
        Select Case getUnitSystem()
            Case BinaryResources.GetInt(0)
                caption = TextDecoder.Decode("", 58318)
            Case BinaryResources.GetInt(3)
                caption = TextDecoder.Decode("", 59942)
            Case Else
                caption = TextDecoder.Decode("", 57612)
        End Select

        Select Case direction
            Case 0 'we need to draw elevations on the left

                groupEntities.addLine(elevationLine.calcOffset(-textDistance * BinaryResources.GetDouble(286)))
                ' The loop variable is an Integer, so ticks fall on whole elevations only, one per
                ' unit from the top down; a scale from 12 to -5 gets 18 ticks. Ticks on multiples
                ' of the resource step are full length and labelled, the rest are shorter.
                For i As Integer = linePoint1.Y To linePoint2.Y Step -1
                    Dim tickDist As Double
                    If i Mod BinaryResources.GetInt(16) = 0 Then
                        tickDist = textDistance
                        Dim elevationMark As New HelixPile.ObbeNia.sTextType(Str(i), linePoint1.X - scaleFactor * BinaryResources.GetDouble(17), i - scaleFactor / BinaryResources.GetDouble(11), scaleFactor, BinaryResources.GetFloat(20), layerReferenced, TextDecoder.Decode("", 57813))
                        elevationMark.Alignment = BinaryResources.GetInt(22)
                        groupEntities.addLabel(elevationMark)
                    Else
                        tickDist = textDistance / BinaryResources.GetDouble(11)
                    End If

                    Dim tickLine As New HelixPile.ObbeNia.slineType(linePoint1.X, i, linePoint1.X + tickDist, i, layerReferenced, TextDecoder.Decode("", 57813))
                    groupEntities.addLine(tickLine)
                Next
                ' The caption sits beside the line, part way down the axis by the axis length
                ' divided by a resource value.
                Dim captionText As New HelixPile.ObbeNia.sTextType(caption, linePoint1.X - scaleFactor * BinaryResources.GetDouble(15), linePoint1.Y + (Me._bottomLevel - elevationStartPoint) / BinaryResources.GetDouble(11), scaleFactor, BinaryResources.GetFloat(43), layerReferenced, TextDecoder.Decode("", 57813))
                captionText.Alignment = BinaryResources.GetInt(21)
                groupEntities.addLabel(captionText)
            ' The mirror of the case above: the offset line, labels and ticks go to the other
            ' side, and the labels keep their default alignment.
            Case BinaryResources.GetInt(0)
                groupEntities.addLine(elevationLine.calcOffset(+textDistance * BinaryResources.GetDouble(286)))
                For i As Integer = linePoint1.Y To linePoint2.Y Step -1
                    Dim tickDist As Double
                    If i Mod BinaryResources.GetInt(16) = 0 Then
                        tickDist = textDistance
                        Dim elevationMark As New HelixPile.ObbeNia.sTextType(Str(i), linePoint1.X + scaleFactor * BinaryResources.GetDouble(17), i - scaleFactor / BinaryResources.GetDouble(11), scaleFactor, BinaryResources.GetFloat(20), layerReferenced, TextDecoder.Decode("", 57813))
                        groupEntities.addLabel(elevationMark)
                    Else
                        tickDist = textDistance / BinaryResources.GetDouble(11)
                    End If

                    Dim tickLine As New HelixPile.ObbeNia.slineType(linePoint1.X, i, linePoint1.X - tickDist, i, layerReferenced, TextDecoder.Decode("", 57813))
                    groupEntities.addLine(tickLine)
                Next
                Dim captionText As New HelixPile.ObbeNia.sTextType(caption, linePoint1.X + scaleFactor * BinaryResources.GetDouble(503), linePoint1.Y + (Me._bottomLevel - elevationStartPoint) / BinaryResources.GetDouble(11), scaleFactor, BinaryResources.GetFloat(70), layerReferenced, TextDecoder.Decode("", 57813))
                captionText.Alignment = BinaryResources.GetInt(21)
                groupEntities.addLabel(captionText)
        End Select
    End Function
    ''' <summary>
    ''' Fills the ground with hatches by soil layer. A closed outline starts at the bottom under a
    ''' surface point, runs along one surface, around a wall's toe, along the other surface, around
    ''' the right wall's toe and its stage surface when used, and back down to the bottom. It is
    ''' then cut at each boring layer boundary, and each piece is hatched in its soil's colour.
    ''' </summary>
    Friend Function renderGround(theCollection As HelixPile.ObbeNia.classEntitiesCollection, theStage As Integer) As HelixPile.ObbeNia.sHatchType
        Dim theGroundHatch As HelixPile.ObbeNia.sHatchType
        theGroundHatch = New HelixPile.ObbeNia.sHatchType(Me._groundHatchLayer, TextDecoder.Decode("", 63728))
        theGroundHatch.addVertex(New HelixPile.ObbeNia.sVertexType(thisSection.Stages(theStage).LeftSurface(BinaryResources.GetInt(1)).X, Me._bottomLevel, BinaryResources.GetDouble(8)))
        For Each element As GraphDrawing2.DataPoint In thisSection.Stages(theStage).LeftSurface
            theGroundHatch.addVertex(New HelixPile.ObbeNia.sVertexType(element.X, element.Y, BinaryResources.GetDouble(8)))
        Next
        theGroundHatch.addVertex(New HelixPile.ObbeNia.sVertexType(thisSection.Walls(BinaryResources.GetInt(1)).MyWall.X, thisSection.Walls(BinaryResources.GetInt(1)).MyWall.Top - thisSection.Walls(BinaryResources.GetInt(1)).MyWall.L, BinaryResources.GetDouble(8)))
        theGroundHatch.addVertex(New HelixPile.ObbeNia.sVertexType(thisSection.Walls(BinaryResources.GetInt(1)).MyWall.X + thisSection.Walls(BinaryResources.GetInt(1)).MyWall.WallWidth(), thisSection.Walls(BinaryResources.GetInt(1)).MyWall.Top - thisSection.Walls(BinaryResources.GetInt(1)).MyWall.L, BinaryResources.GetDouble(8)))
        For Each element As GraphDrawing2.DataPoint In thisSection.Stages(theStage).RightSurface
            theGroundHatch.addVertex(New HelixPile.ObbeNia.sVertexType(element.X, element.Y, BinaryResources.GetDouble(8)))
        Next
        If thisSection.UseRightWall Then
            theGroundHatch.addVertex(New HelixPile.ObbeNia.sVertexType(thisSection.Walls(BinaryResources.GetInt(0)).MyWall.X, thisSection.Walls(BinaryResources.GetInt(0)).MyWall.Top - thisSection.Walls(BinaryResources.GetInt(0)).MyWall.L, BinaryResources.GetDouble(8)))
            theGroundHatch.addVertex(New HelixPile.ObbeNia.sVertexType(thisSection.Walls(BinaryResources.GetInt(0)).MyWall.X + thisSection.Walls(BinaryResources.GetInt(0)).MyWall.WallWidth(), thisSection.Walls(BinaryResources.GetInt(0)).MyWall.Top - thisSection.Walls(BinaryResources.GetInt(0)).MyWall.L, BinaryResources.GetDouble(8)))
            For Each element As GraphDrawing2.DataPoint In thisSection.StagesR(theStage).RightSurface
                theGroundHatch.addVertex(New HelixPile.ObbeNia.sVertexType(element.X, element.Y, BinaryResources.GetDouble(8)))
            Next
            theGroundHatch.addVertex(New HelixPile.ObbeNia.sVertexType(thisSection.StagesR(theStage).RightSurface(thisSection.StagesR(theStage).RightSurface.Length - BinaryResources.GetInt(0)).X, Me._bottomLevel, BinaryResources.GetDouble(8)))
        Else
            theGroundHatch.addVertex(New HelixPile.ObbeNia.sVertexType(thisSection.Stages(theStage).RightSurface(thisSection.Stages(theStage).RightSurface.Length - BinaryResources.GetInt(0)).X, Me._bottomLevel, BinaryResources.GetDouble(8)))
        End If
        theGroundHatch.closed = BinaryResources.GetInt(0)
        theGroundHatch.ShowBorder = BinaryResources.GetInt(1)

        theGroundHatch._solidFill = BinaryResources.GetInt(0)
        ' The outline's starting colour is the nearest DXF colour of the soil of the boring layer
        ' at the resource index. It is copied into color, because each hatch built later reads its
        ' pattern name from the polyline's color.
        Dim b0 As BoringHelpers.Boring = Me.Project.TextItems(thisSection.BoringIndex)
        theGroundHatch._patternName = CStr(DxfColors.getClosestDXFcolorByRGB(Me.Project.HatchItems(b0.Layers(BinaryResources.GetInt(1)).SoilTypeIndex).Color))
        theGroundHatch.color = theGroundHatch._patternName
        Dim theGroundPolys As New List(Of HelixPile.ObbeNia.sPolylineType)
        theGroundPolys.Add(theGroundHatch)
        ' For each layer boundary, every current piece is first added as a hatch. Then the piece
        ' at the resource index is split by a horizontal line at the next layer's elevation. All
        ' resulting pieces take this layer's colour, and the piece at the resource index takes the
        ' next layer's. After the loop, the remaining pieces from the resource index on are added.
        For i As Integer = BinaryResources.GetInt(0) To b0.Nlayers() - BinaryResources.GetInt(0)
            For subPoly As Integer = BinaryResources.GetInt(0) To theGroundPolys.Count - BinaryResources.GetInt(0)      'basically for all polys
                Dim thePoly As New HelixPile.ObbeNia.sHatchType(theGroundPolys(subPoly))
                thePoly._patternName = theGroundPolys(subPoly).color
                thePoly.closed = BinaryResources.GetInt(0)
                theCollection.addHatch(thePoly) 'add to cad document
            Next
            ' The boundary line is horizontal at the layer's elevation, spanning X between two
            ' resource values.
            Dim theBoundingLine = New HelixPile.ObbeNia.slineType(BinaryResources.GetDouble(479), b0.Layers(i + BinaryResources.GetInt(0)).EL, BinaryResources.GetDouble(88), b0.Layers(i + BinaryResources.GetInt(0)).EL, TextDecoder.Decode("", 59644), TextDecoder.Decode("", 63728))
            Dim theRightPoly As HelixPile.ObbeNia.sPolylineType = theGroundPolys(BinaryResources.GetInt(1))

            theGroundPolys.Clear()
            theGroundPolys = theRightPoly.splitByLine(theBoundingLine)
            Dim extr = theGroundPolys.Count - BinaryResources.GetInt(0)
            For subPoly As Integer = BinaryResources.GetInt(0) To extr
                theGroundPolys(subPoly).color = CStr(DxfColors.getClosestDXFcolorByRGB(Me.Project.HatchItems(b0.Layers(i).SoilTypeIndex).Color))

            Next
            theGroundPolys(BinaryResources.GetInt(1)).color = CStr(DxfColors.getClosestDXFcolorByRGB(Me.Project.HatchItems(b0.Layers(i + BinaryResources.GetInt(0)).SoilTypeIndex).Color))
        Next
        Dim extr0 = theGroundPolys.Count - BinaryResources.GetInt(0)
        For subPoly As Integer = BinaryResources.GetInt(1) To extr0
            Dim thePoly As New HelixPile.ObbeNia.sHatchType(theGroundPolys(subPoly))
            thePoly._patternName = theGroundPolys(subPoly).color
            thePoly.closed = BinaryResources.GetInt(0)
            theCollection.addHatch(thePoly) 'add to cad document
        Next
        Return theGroundHatch
    End Function

    ''' <summary>
    ''' Draws the anchors (wall elements) that stand on drawn walls. VB's And binds tighter than Or,
    ''' so the first test reads as left wall and left drawn, or right wall and right drawn. The
    ''' element must also be active now, or inactive rendering must be on.
    ''' </summary>
    Friend Function renderWallElements(theCollection As DrawingProject, theStage As Integer)
        If thisSection.Anchors IsNot Nothing Then
            For Each wallElem In thisSection.Anchors
                If (wallElem.WallIndex = BinaryResources.GetInt(1) And theCollection.Settings.ProfileRenderLeftWall = True Or wallElem.WallIndex = BinaryResources.GetInt(0) And theCollection.Settings.ProfileRenderRightWall = True) AndAlso (wallElem.IsActive(theStage) Or theCollection.Settings.flagRenderInactiveSupports) Then
                    Dim dontRenderHatch As Boolean = BinaryResources.GetInt(1)
                    ' Past the resource stage index, the previous stage's activity combined with
                    ' flagRenderJustActivated can change dontRenderHatch. WallRenderer.render
                    ' draws only the outline and leaves out an element whose isActive argument is
                    ' False.
                    If theStage > BinaryResources.GetInt(1) Then
                        If If(wallElem.IsActive(theStage - BinaryResources.GetInt(0)), 1, 0) = BinaryResources.GetInt(1) And theCollection.Settings.flagRenderJustActivated Then dontRenderHatch = BinaryResources.GetInt(0)
                    End If
                    Dim theMirrorElement As New WallRenderer(Project.WallItems(wallElem.WallProperty(theStage)), Project, wallElem.WallProperty(theStage), wallElem, thisSection.MyWall(wallElem.WallIndex), thisSection.WallResult(wallElem.WallIndex))

                    theMirrorElement.render(theCollection.Entities, Me, wallElem.IsActive(theStage), dontRenderHatch)
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Draws each support as a block plus an optional label. SupportDrawer.render fills a fresh
    ''' collection whose default layer reflects the support's state. When it returns a block, the
    ''' block is defined under a name built from a decoded prefix, the support's position counter
    ''' and a suffix, then referenced in the drawing. No value is returned, so the Boolean result is
    ''' False.
    ''' </summary>
    Friend Function renderSupports(theCollection As DrawingProject, theStage As Integer, cutoffDistance As Double, maxRightX As Double, maxLeftX As Double, ByRef theModel As CountryLookup.ProjectModel) As Boolean
        Dim indexer As Integer = BinaryResources.GetInt(1)
        Dim txtHt = theCollection.Settings.baseTxtHt
        Dim renderOnWallIndex As Integer
        Dim cutFirstLength As Double, cutSecondLength As Double
        Dim cutFlag As Boolean
        For Each supportElement As SupportDrawer In Supports
            Dim supportBasePt As New HelixPile.ObbeNia.sVertexType(supportElement.Support.BaseOffset, supportElement.Support.Elevation, BinaryResources.GetDouble(8))
            ' Supports not active at this stage are drawn only when inactive supports are enabled;
            ' the base point is taken before this test.
            If theCollection.Settings.flagRenderInactiveSupports Or supportElement.isActive(theStage) Then

                Dim flagInactive As Boolean = BinaryResources.GetInt(1)
                If theStage > BinaryResources.GetInt(1) Then
                    If If(supportElement.isActive(theStage - BinaryResources.GetInt(0)), 1, 0) = BinaryResources.GetInt(1) And theCollection.Settings.flagRenderJustActivated Then flagInactive = BinaryResources.GetInt(0)
                End If

                ' And binds tighter than Or here as well. A support qualifies when its starting
                ' wall is drawn, or when its start and end wall indices add up to the resource
                ' value.
                If supportElement.Support.WallIndex = BinaryResources.GetInt(1) And theCollection.Settings.ProfileRenderLeftWall Or supportElement.Support.WallIndex = BinaryResources.GetInt(0) And theCollection.Settings.ProfileRenderRightWall Or supportElement.Support.WallIndex + supportElement.Support.WallIndexEnd = BinaryResources.GetInt(0) Then
                    Dim offsetDim As Double = BinaryResources.GetDouble(8)
                    Dim renderAsBlock As Boolean = BinaryResources.GetInt(1)
                    If supportElement.Support.Type = BinaryResources.GetInt(0) Or supportElement.Support.Type = BinaryResources.GetInt(2) Then

                        ' renderOnWallIndex records which walls are drawn for these support types.
                        ' offsetDim is how far the support starts from the drawn wall's face, so
                        ' the cutoff passed below counts from that face. With base offset 12,
                        ' maxRightX 10 and cutoff 5, offsetDim is 2 and render gets 3.
                        If theCollection.Settings.ProfileRenderLeftWall And theCollection.Settings.ProfileRenderRightWall Then
                            renderOnWallIndex = BinaryResources.GetInt(3)
                        ElseIf theCollection.Settings.ProfileRenderLeftWall Then
                            renderOnWallIndex = BinaryResources.GetInt(1)
                            offsetDim = supportElement.Support.BaseOffset - maxRightX
                        ElseIf theCollection.Settings.ProfileRenderRightWall Then
                            renderOnWallIndex = BinaryResources.GetInt(0)
                            offsetDim = maxLeftX - supportElement.Support.Lfree - supportElement.Support.BaseOffset
                        End If
                        ' For such a support, on the single drawn wall and with the resource sum
                        ' of wall indices, renderAsBlock is changed from its resource default.
                        If renderOnWallIndex <> BinaryResources.GetInt(3) AndAlso If(renderOnWallIndex = supportElement.Support.WallIndex, 1, 0) = BinaryResources.GetInt(1) And supportElement.Support.WallIndex + supportElement.Support.WallIndexEnd = BinaryResources.GetInt(0) Then renderAsBlock = BinaryResources.GetInt(0)
                    End If
                    Dim groupEntities As New HelixPile.ObbeNia.classEntitiesCollection
                    Dim blockname As String = ""
                    ' flagInactive picks out supports handled as just activated: they get the
                    ' decoded suffix and the anchored layer. Others go on the active or inactive
                    ' layer according to their state at this stage.
                    If flagInactive Then
                        blockname = TextDecoder.Decode("", 60289)
                        groupEntities._defaultLayerName = _anchoredSupportLayer
                    Else
                        blockname = ""
                        If supportElement.isActive(theStage) Then
                            groupEntities._defaultLayerName = _activeSupportLayer
                        Else
                            groupEntities._defaultLayerName = _inactiveSupportLayer
                        End If
                    End If

                    ' indexer advances at the end of every iteration, drawn or not, so each block
                    ' name follows the support's place in the list.
                    Dim str = TextDecoder.Decode("", 60720) & indexer.ToString & blockname
                    Dim supportBlock = supportElement.render(groupEntities, Me, theStage, theCollection.Settings.flagRenderJustActivated, cutoffDistance - offsetDim, renderAsBlock, theModel)
                    If supportBlock IsNot Nothing Then
                        supportBlock.BlockName = str
                        theCollection.addBlockDefinition(str, groupEntities)
                        theCollection.Entities.addBlockRef(supportBlock)
                        ' Label sizes derive from the text height. The factor is the label height,
                        ' and the length, a multiple of it, sets how far labels stand off the base
                        ' point where both walls are drawn.
                        Dim addTextLenghtFactor As Double = txtHt * BinaryResources.GetDouble(2)
                        Dim addTextLength As Double = addTextLenghtFactor * BinaryResources.GetDouble(11)
                        Dim angleTextOffset As Double = BinaryResources.GetDouble(8)
                        Dim textHeightOffset As Double = supportElement.getSupportHeight(Me) / BinaryResources.GetDouble(11)
                        Dim inverse As Boolean = BinaryResources.GetInt(1)
                        Dim supportSpacing As Double = supportElement.Support.Spacing
                        Dim theSupportName As String
                        ' The spacing is added to the name through a decoded format, unless it
                        ' equals the resource value or the support is of the resource type.
                        If supportSpacing = BinaryResources.GetDouble(9) Or supportElement.Support.Type = BinaryResources.GetInt(2) Then
                            theSupportName = supportElement.getName(Me)
                        Else
                            theSupportName = String.Format(supportElement.getName(Me) & TextDecoder.Decode("", 58325), supportSpacing)
                        End If

                        Dim textPosition As HelixPile.ObbeNia.sVertexType

                        If supportElement.Support.Type = 0 Then
                            Dim b1 As Boolean = BinaryResources.GetInt(1)
                            Dim b2 As Boolean = BinaryResources.GetInt(1)
                            ' Type 0 labels sit along the support at the distance
                            ' calcTiebackCutLength returns. The height offset is negated and
                            ' pushed further out by the label size, and above the angle threshold
                            ' the text angle and alignment change.
                            Dim calculatedUnfix1 As Double = supportElement.calcTiebackCutLength(cutoffDistance, cutFirstLength, cutSecondLength, cutFlag, b1, b2)
                            textPosition = supportBasePt.themA_deg(-supportElement.Support.Angle + BinaryResources.GetDouble(721), calculatedUnfix1)
                            textHeightOffset = -textHeightOffset - addTextLenghtFactor * BinaryResources.GetDouble(11)
                            If supportSpacing = BinaryResources.GetDouble(9) Then
                                theSupportName = supportElement.getName(Me)
                            Else
                                theSupportName = String.Format(supportElement.getName(Me) & TextDecoder.Decode("", 58325), supportSpacing)
                            End If
                            If supportElement.Support.Angle > BinaryResources.GetDouble(198) Then
                                angleTextOffset = supportElement.Support.Angle - BinaryResources.GetDouble(90)
                                inverse = BinaryResources.GetInt(0)
                            Else
                                angleTextOffset = supportElement.Support.Angle
                            End If

                        ElseIf supportElement.Support.Type = BinaryResources.GetInt(3) Then
                            If supportElement.Support.WallIndex = BinaryResources.GetInt(0) Then

                                inverse = BinaryResources.GetInt(0)
                            End If

                            ' For this type the label sits at the shorter of the cutoff's slope
                            ' length and the free length: with cutoff 3, cosine 0.5 and Lfree 8,
                            ' it is 6 along. The height offset is divided by the cosine magnitude,
                            ' so 0.5 becomes 1.0 at that cosine.
                            Dim offSeDimX = Math.Min(Math.Abs(cutoffDistance / Math.Cos(BinaryResources.GetDouble(10) * supportElement.Support.Angle / BinaryResources.GetDouble(90))), supportElement.Support.Lfree)
                            textPosition = supportBasePt.themA_deg(-supportElement.Support.Angle + BinaryResources.GetDouble(721), offSeDimX)
                            If supportElement.Support.Angle > BinaryResources.GetDouble(198) Then
                                angleTextOffset = supportElement.Support.Angle + BinaryResources.GetDouble(90)
                                textHeightOffset = textHeightOffset / Math.Abs(Math.Cos(BinaryResources.GetDouble(10) * supportElement.Support.Angle / BinaryResources.GetDouble(90)))
                                If renderOnWallIndex <> BinaryResources.GetInt(3) Then
                                    inverse = BinaryResources.GetInt(0)

                                End If
                            Else
                                angleTextOffset = supportElement.Support.Angle
                                textHeightOffset = textHeightOffset / Math.Abs(Math.Cos(BinaryResources.GetDouble(10) * supportElement.Support.Angle / BinaryResources.GetDouble(90)))
                                If renderOnWallIndex <> BinaryResources.GetInt(3) Then
                                    inverse = BinaryResources.GetInt(1)
                                End If
                            End If

                        ElseIf supportElement.Support.Type = BinaryResources.GetInt(0) Or supportElement.Support.Type = BinaryResources.GetInt(2) Then
                            ' For the two resource types, renderOnWallIndex 0 puts the label at
                            ' maxRightX plus the shorter of cutoff and free length (10, 3 and 8
                            ' give 13). The resource value puts it at maxLeftX minus that amount.
                            ' Otherwise it stands off the base point by addTextLength.
                            If renderOnWallIndex = 0 Then
                                inverse = BinaryResources.GetInt(0)
                                textPosition = New HelixPile.ObbeNia.sVertexType(maxRightX + Math.Min(cutoffDistance, supportElement.Support.Lfree), supportBasePt.Y, BinaryResources.GetDouble(8))
                            ElseIf renderOnWallIndex = BinaryResources.GetInt(0) Then
                                textPosition = New HelixPile.ObbeNia.sVertexType(maxLeftX - Math.Min(cutoffDistance, supportElement.Support.Lfree), supportBasePt.Y, BinaryResources.GetDouble(8))
                            Else
                                textPosition = New HelixPile.ObbeNia.sVertexType(supportBasePt.X + addTextLength, supportBasePt.Y, BinaryResources.GetDouble(8))
                            End If
                        Else
                            ' The remaining types keep the label at the base point, and supports
                            ' on the wall at the resource index change its alignment.
                            If supportElement.Support.WallIndex = BinaryResources.GetInt(0) Then
                                inverse = BinaryResources.GetInt(0)
                            End If
                            textPosition = supportBasePt.clone
                        End If
                        ' Labels stand above the text position by the height offset plus the label
                        ' factor over a resource value. All labels go on the active support layer,
                        ' whatever the support's state.
                        Dim labelOffset As Double = textHeightOffset + addTextLenghtFactor / BinaryResources.GetDouble(11)
                        If theCollection.Settings.settingShowSupportLabels Then
                            Dim theSupportNameString As New HelixPile.ObbeNia.sTextType(theSupportName, textPosition.X, textPosition.Y + labelOffset, addTextLenghtFactor, angleTextOffset, Me._activeSupportLayer, TextDecoder.Decode("", 58852))
                            If inverse Then theSupportNameString.Alignment = BinaryResources.GetInt(22)
                            theCollection.Entities.addLabel(theSupportNameString)
                        End If
                    End If
                End If
            End If
            indexer += BinaryResources.GetInt(0)
        Next

    End Function

    ''' <summary>
    ''' Adds an elevation marker at a point as two simple blocks. theAlignment values 0, 1, 3, 4 and
    ''' 5 switch the flags for base lines, text side, fill and triangle; other values keep the
    ''' resource defaults. The first block holds a horizontal leader, a short vertical tick or a
    ''' triangle, and the elevation text. The second holds the base lines when asked, and is added
    ''' even when empty.
    ''' </summary>
    Friend Function renderElevationMarker(ByRef groupEntities As HelixPile.ObbeNia.classEntitiesCollection, theInsertionPoint As HelixPile.ObbeNia.sVertexType, textHt As Double, theAlignment As Integer, layerName As String)
        Dim renderFill As Boolean = BinaryResources.GetInt(1)
        Dim renderBaseLines As Boolean = BinaryResources.GetInt(1)
        Dim textOnLeft As Boolean = BinaryResources.GetInt(1)
        Dim renderTriangle As Boolean = BinaryResources.GetInt(0)

        Select Case theAlignment
            Case 1
                renderBaseLines = BinaryResources.GetInt(0)
                textOnLeft = BinaryResources.GetInt(0)
                renderFill = BinaryResources.GetInt(0)
            Case 0
                renderBaseLines = BinaryResources.GetInt(0)
                renderFill = BinaryResources.GetInt(0)
            Case 3
                textOnLeft = BinaryResources.GetInt(0)
            Case 5
                textOnLeft = BinaryResources.GetInt(0)
                renderTriangle = BinaryResources.GetInt(1)
            Case 4
                renderTriangle = BinaryResources.GetInt(1)
        End Select
        Dim bord As New HelixPile.ObbeNia.sSimpleBlock(layerName, TextDecoder.Decode("", 61074))
        ' The triangle size scales with the text height, and its two corners lie at two resource
        ' angles from the marker point.
        Dim triangleSideLen As Double = textHt * BinaryResources.GetDouble(101)
        Dim markerPt As New HelixPile.ObbeNia.sVertexType(theInsertionPoint.X, theInsertionPoint.Y, BinaryResources.GetDouble(8))
        Dim trianglePt1 As HelixPile.ObbeNia.sVertexType = markerPt.themA_deg(BinaryResources.GetDouble(2823), triangleSideLen), trianglePt2 As HelixPile.ObbeNia.sVertexType = markerPt.themA_deg(BinaryResources.GetDouble(309), triangleSideLen)
        Dim bigTriangleLine As HelixPile.ObbeNia.slineType
        ' The leader runs between the triangle's corner X values and continues a text-height
        ' multiple further on the text's side, leaving room for the value.
        If textOnLeft Then
            bigTriangleLine = New HelixPile.ObbeNia.slineType(trianglePt1.X - textHt * BinaryResources.GetDouble(315), theInsertionPoint.Y, trianglePt2.X, theInsertionPoint.Y, TextDecoder.Decode("", 60326), TextDecoder.Decode("", 61074))
        Else
            bigTriangleLine = New HelixPile.ObbeNia.slineType(trianglePt1.X, theInsertionPoint.Y, trianglePt2.X + textHt * BinaryResources.GetDouble(315), theInsertionPoint.Y, TextDecoder.Decode("", 60326), TextDecoder.Decode("", 61074))
        End If

        bord.addEntity(bigTriangleLine, BinaryResources.GetInt(1))

        ' Without a triangle, a short vertical tick through the point marks it instead.
        If Not renderTriangle Then
            Dim smallTriangleLine As New HelixPile.ObbeNia.slineType(theInsertionPoint.X, theInsertionPoint.Y - textHt / BinaryResources.GetDouble(11), theInsertionPoint.X, theInsertionPoint.Y + textHt / BinaryResources.GetDouble(11), TextDecoder.Decode("", 60326), TextDecoder.Decode("", 61074))

            bord.addEntity(smallTriangleLine, BinaryResources.GetInt(1))
        End If

        If renderTriangle Then
            Dim bigTriangle As New HelixPile.ObbeNia.sPolylineType
            bigTriangle.addVertex(markerPt)
            bigTriangle.addVertex(trianglePt1)
            bigTriangle.addVertex(trianglePt2)
            bigTriangle.closed = BinaryResources.GetInt(0)
            ' The fill is a hatch of the same triangle, with no border and with a resource pattern
            ' when base lines are on. The triangle outline is added after the fill.
            If renderFill Then
                Dim renderHatch As New HelixPile.ObbeNia.sHatchType(bigTriangle)
                If renderBaseLines Then
                    renderHatch._patternName = CStr(BinaryResources.GetInt(15))
                End If
                renderHatch.ShowBorder = BinaryResources.GetInt(0)
                bord.addEntity(renderHatch, BinaryResources.GetInt(1))
            End If
            bord.addEntity(bigTriangle, BinaryResources.GetInt(1))
        End If

        ' The text is the point's Y, rounded to the resource number of decimals in a decoded
        ' format, placed one text height to the right and above. Text on the left moves it left
        ' and changes its alignment.
        Dim tria As New HelixPile.ObbeNia.sTextType(String.Format(TextDecoder.Decode("", 60028), Math.Round(theInsertionPoint.Y, BinaryResources.GetInt(3))), markerPt.X + textHt, markerPt.Y + textHt * BinaryResources.GetDouble(5), textHt, BinaryResources.GetFloat(20), TextDecoder.Decode("", 60326), TextDecoder.Decode("", 61074))
        If textOnLeft Then
            tria.Position.X = markerPt.X - textHt * BinaryResources.GetDouble(83)
            tria.Alignment = BinaryResources.GetInt(22)
        End If

        bord.addEntity(tria, BinaryResources.GetInt(1))
        groupEntities.addSimpleBlock(bord)

        Dim bord_1 As New HelixPile.ObbeNia.sSimpleBlock(layerName, TextDecoder.Decode("", 61074))
        ' Three horizontal lines below the point, each centred on it, with widths and depths set
        ' from the triangle size by resource factors.
        If renderBaseLines Then
            Dim groundLineHalfWidth As Double = triangleSideLen * BinaryResources.GetDouble(2)
            bord_1.addEntity(New HelixPile.ObbeNia.slineType(markerPt.X - groundLineHalfWidth, markerPt.Y - triangleSideLen * BinaryResources.GetDouble(429), markerPt.X + groundLineHalfWidth, markerPt.Y - triangleSideLen * BinaryResources.GetDouble(429), TextDecoder.Decode("", 60326), TextDecoder.Decode("", 61074)), BinaryResources.GetInt(1))
            bord_1.addEntity(New HelixPile.ObbeNia.slineType(markerPt.X - groundLineHalfWidth * BinaryResources.GetDouble(199), markerPt.Y - triangleSideLen * BinaryResources.GetDouble(199), markerPt.X + groundLineHalfWidth * BinaryResources.GetDouble(199), markerPt.Y - triangleSideLen * BinaryResources.GetDouble(199), TextDecoder.Decode("", 60326), TextDecoder.Decode("", 61074)), BinaryResources.GetInt(1))
            bord_1.addEntity(New HelixPile.ObbeNia.slineType(markerPt.X - groundLineHalfWidth * BinaryResources.GetDouble(429), markerPt.Y - triangleSideLen, markerPt.X + groundLineHalfWidth * BinaryResources.GetDouble(429), markerPt.Y - triangleSideLen, TextDecoder.Decode("", 60326), TextDecoder.Decode("", 61074)), BinaryResources.GetInt(1))
        End If
        groupEntities.addSimpleBlock(bord_1)
    End Function

#End Region

#Region "_subnetworks"

    ''' <summary>
    ''' Number of stages of the section.
    ''' </summary>
    Friend Function getMaxIndex() As Integer
        Return thisSection.Nstages
    End Function

    ''' <summary>
    ''' Returns 0, which converts to False for the Boolean result.
    ''' </summary>
    Friend Function setCurrentStageIndex(theIndex As Integer) As Boolean
        currentStageIndex = theIndex
        Return 0
    End Function

    ''' <summary>
    ''' ProjectInfo.x is the factor shared by the conversions below: convDXtoBig multiplies by it
    ''' and convDXtoSmall divides. With x = 100, 0.5 becomes 50 and back again. An x of 0 makes
    ''' convDXtoSmall give infinity or NaN under double division.
    ''' </summary>
    Friend Function convDX() As Double
        Return thisSection.ProjectInfo.x
    End Function
    Friend Function convDXtoBig(theSmall As Double) As Double
        Return theSmall * thisSection.ProjectInfo.x
    End Function
    Friend Function convDXtoSmall(theBig As Double) As Double
        Return theBig / thisSection.ProjectInfo.x
    End Function
    ''' <summary>
    ''' Unit system code from ProjectInfo; renderElevationAxis chooses its caption from it.
    ''' </summary>
    Friend Function getUnitSystem() As Integer
        Return thisSection.ProjectInfo.UnitSystem
    End Function
#End Region
    ''' <summary>
    ''' Draws the pressure diagram of a wall at a stage beside the section: from a vertical base
    ''' line at the origin's X, the pressure at each node of the wall's result, at the node's
    ''' elevation, as a distance away from the wall (to the left for the left wall) scaled so that
    ''' the largest pressure is ten text heights. Returns that width (0 where the wall has no result).
    ''' </summary>
    Friend Function renderPressures(ByRef theCollection As DrawingProject, ByRef theWall As WallRenderer, ByVal theOrigin As HelixPile.ObbeNia.sVertexType, ByVal theCutoffDimension As Double, ByVal theStage As Integer, ByVal theSide As Integer) As Double
        Dim solver As WallAnalysis.WallSolver = thisSection.WallResult(theSide)
        ' Each missing part of the wall's result returns 0 before any drawing, as does a stage
        ' past the pressure table's second bound.
        If solver Is Nothing OrElse solver.RES Is Nothing OrElse solver.RES.EL Is Nothing OrElse solver.RES.Pressure Is Nothing Then Return 0
        If theStage > solver.RES.Pressure.GetUpperBound(1) Then Return 0
        ' last is the smaller of the two node bounds, so EL and Pressure are read only where both
        ' have entries.
        Dim last As Integer = Math.Min(solver.RES.EL.GetUpperBound(0), solver.RES.Pressure.GetUpperBound(0))
        If last < 0 Then Return 0
        Dim maxPressure As Double = 0
        For u = 0 To last
            maxPressure = Math.Max(maxPressure, Math.Abs(solver.RES.Pressure(u, theStage)))
        Next
        ' When all pressures are zero, nothing is drawn and 0 is returned; this also keeps the
        ' division below from using a zero maximum.
        If maxPressure = 0 Then Return 0
        Dim width As Double = 10 * theCollection.Settings.baseTxtHt
        ' direction -1 sends the diagram to the negative X side for the side index at the resource
        ' value, and +1 for any other side.
        Dim direction As Double = If(theSide = BinaryResources.GetInt(1), -1, 1)
        Dim diagram As New HelixPile.ObbeNia.sPolylineType(_dimensionLayer)
        ' The polyline starts on the base line at the first node's elevation, goes through each
        ' scaled pressure point, returns to the base at the last node's elevation and closes back
        ' to the start. With pressures 0, 20 and 40 and a text height of 0.25, the width is 2.5
        ' and the node at 20 lies 1.25 from the base.
        diagram.addVertex(theOrigin.X, solver.RES.EL(0))
        For u = 0 To last
            diagram.addVertex(theOrigin.X + direction * width * Math.Abs(solver.RES.Pressure(u, theStage)) / maxPressure, solver.RES.EL(u))
        Next
        diagram.addVertex(theOrigin.X, solver.RES.EL(last))
        diagram.addVertex(theOrigin.X, solver.RES.EL(0))
        theCollection.Entities.addPolyline(diagram)
        Return width
    End Function
End Class

''' <summary>
''' Draws a wall of a design section, or one of its wall elements, into the drawing's entities
''' (the section views of SectionRenderer and the DXF export): the wall as its outline from its
''' top down its length, X to X plus the wall's width; a wall element as the same outline at the
''' element's own X, top and bottom (AlternateProfile); its name; its plan section; and the
''' interlock of sheet piles (renderLock). Walls go on the layer WALL and elements on WALL_ITEM,
''' the layer names of the DXF export.
''' </summary>
Friend Class WallRenderer

    ''' <summary>
    ''' Wall item data. It is not Nothing after construction, because the constructor substitutes a
    ''' new Wall.
    ''' </summary>
    Friend WallData As WallDesign.Wall
    Friend Project As ProjectData2
    Friend WallIndex As Integer
    ''' <summary>
    ''' The wall element being drawn, or Nothing when the renderer draws the wall itself. It decides
    ''' both the layer and the profile used.
    ''' </summary>
    Friend Element As BeamDrawing.WallElement
    ''' <summary>The wall as the section places it: X, Top and length L.</summary>
    Friend ExcavationSection As WallAnalysis.RetainingWall
    ''' <summary>The drawn profile: the element's X, top and length, or the wall's where there is no element.</summary>
    Friend AlternateProfile As WallAnalysis.RetainingWall
    Friend Settings As Object
    ''' <summary>Ground elevations on the two sides of the wall, set by setSurfaceElevations.</summary>
    Friend RightSurfaceY As Double, LeftSurfaceY As Double

    ''' <summary>
    ''' The binary If replaces a Nothing wall or placed wall with a new instance, so the members
    ''' read later are set. With no element, AlternateProfile holds the same reference as
    ''' ExcavationSection, so a change to one shows in the other.
    ''' </summary>
    Friend Sub New(ByVal wall As WallDesign.Wall, ByVal project As ProjectData2, ByVal index As Integer, ByVal wallElement As BeamDrawing.WallElement,
                   ByVal placedWall As WallAnalysis.RetainingWall, ByVal wallSettings As Object)
        WallData = If(wall, New WallDesign.Wall)
        Me.Project = project
        WallIndex = index
        Element = wallElement
        ExcavationSection = If(placedWall, New WallAnalysis.RetainingWall)
        Settings = wallSettings
        If wallElement Is Nothing Then
            AlternateProfile = ExcavationSection
        Else
            AlternateProfile = New WallAnalysis.RetainingWall
            AlternateProfile.X = wallElement.XPosition
            AlternateProfile.Top = wallElement.Top
            ' With top 10 and bottom 4, the element's length is 6.
            AlternateProfile.L = wallElement.Top - wallElement.Bottom
        End If
        ' Until setSurfaceElevations runs, both ground elevations equal the wall top.
        RightSurfaceY = ExcavationSection.Top
        LeftSurfaceY = ExcavationSection.Top
    End Sub

    ''' <summary>
    ''' Keeps the ground elevations beside the wall: the lower of the right surface's two ends and
    ''' the lower of the left surface's two vertices.
    ''' </summary>
    Friend Sub setSurfaceElevations(ByVal rightLastY As Double, ByVal rightStartY As Double, ByVal leftLast As ObbeNia.sVertexType, ByVal leftStart As ObbeNia.sVertexType)
        ' With right ends at 6 and 5, the right value is 5.
        RightSurfaceY = Math.Min(rightLastY, rightStartY)
        LeftSurfaceY = Math.Min(leftLast.Y, leftStart.Y)
    End Sub

    ''' <summary>The outline of the wall (or element), a closed polyline on its layer.</summary>
    Private Function Outline() As ObbeNia.sPolylineType
        ' Walls and elements go on different layers, chosen by whether an element is set.
        Dim p As New ObbeNia.sPolylineType(If(Element Is Nothing, DxLinkWrapperClass.RenderDxf.LayerNames.LayerWallSegment, DxLinkWrapperClass.RenderDxf.LayerNames.LayerWallItem))
        Dim x As Double = AlternateProfile.X, top As Double = AlternateProfile.Top
        Dim bottom As Double = top - AlternateProfile.L, w As Double = WallData.Width
        ' The fifth vertex repeats the first to close the rectangle. With X 2, width 0.6, top 10
        ' and L 8, the corners are (2,10), (2.6,10), (2.6,2) and (2,2).
        p.addVertex(x, top)
        p.addVertex(x + w, top)
        p.addVertex(x + w, bottom)
        p.addVertex(x, bottom)
        p.addVertex(x, top)
        Return p
    End Function

    ''' <summary>
    ''' Draws the outline; an inactive element is left out, the hatch of the element is not drawn
    ''' (the outline alone stands for it).
    ''' </summary>
    Friend Sub render(ByVal entities As ObbeNia.classEntitiesCollection, ByVal renderer As SectionRenderer, ByVal isActive As Boolean, ByVal dontRenderHatch As Boolean)
        ' Only an element is skipped when inactive; a wall is drawn whatever isActive says.
        If Element IsNot Nothing AndAlso Not isActive Then Exit Sub
        entities.addPolyline(Outline())
    End Sub

    ''' <summary>A block holding the wall's outline, under the layer given.</summary>
    Friend Function renderDecorations(ByVal txtHt As Double, ByVal layer As String) As ObbeNia.sSimpleBlock
        Dim block As New ObbeNia.sSimpleBlock(layer)
        block.Entities.Add(Outline())
        Return block
    End Function

    ''' <summary>Writes the wall's name at the position given, in the text height given.</summary>
    Friend Sub renderNameProkat(ByVal collection As DrawingProject, ByVal renderer As SectionRenderer, ByVal txtHt As Double, ByVal alignment As Integer,
                                ByVal position As ObbeNia.sVertexType, ByVal rotation As Integer, ByVal side As Integer, ByRef model As CountryLookup.ProjectModel)
        ' A Nothing name becomes an empty string. The integer rotation argument is passed on as
        ' given, and the label goes on the wall layer whatever side is passed.
        Dim label As New ObbeNia.sTextType(If(WallData.Name, ""), position.X, position.Y, CSng(txtHt), rotation, DxLinkWrapperClass.RenderDxf.LayerNames.LayerWallSegment)
        label.Alignment = alignment
        collection.Entities.addLabel(label)
    End Sub

    ''' <summary>
    ''' The plan section of the wall at a stage: a rectangle of the wall's width and thickness (the
    ''' sheet's depth for a sheet pile wall) centred on the position, with the name when asked.
    ''' </summary>
    Friend Sub renderSection(ByVal entities As ObbeNia.classEntitiesCollection, ByVal renderer As SectionRenderer, ByVal position As ObbeNia.sVertexType,
                             ByVal showName As Boolean, ByVal showDims As Boolean, ByVal scale As Double)
        ' The rectangle is centred on the position: width 0.6 and thickness 0.4 at (5,3) give X
        ' from 4.7 to 5.3 and Y from 2.8 to 3.2.
        Dim w As Double = WallData.Width, t As Double = SectionThickness()
        entities.addRectangle(position.X - w / 2, position.Y - t / 2, w, t, DxLinkWrapperClass.RenderDxf.LayerNames.LayerWallSegment)
        ' The name stands right of the rectangle by the thickness, with a text height of at least
        ' 0.1.
        If showName Then entities.addLabel(New ObbeNia.sTextType(If(WallData.Name, ""), position.X + w / 2 + t, position.Y, CSng(Math.Max(t, 0.1)), 0, DxLinkWrapperClass.RenderDxf.LayerNames.LayerWallSegment))
    End Sub

    ''' <summary>The width of the plan section, dimensioned beneath it when asked.</summary>
    Friend Sub renderSectionDimensions(ByVal collection As DrawingProject, ByVal renderer As SectionRenderer, ByVal position As ObbeNia.sVertexType, ByVal txtHt As Double,
                                       ByVal layer As String, ByVal showName As Boolean, ByVal showDims As Boolean, ByVal scale As Double)
        ' The dimension runs along the rectangle's bottom edge, from its left corner to its right,
        ' offset by twice the text height to the negative side.
        If Not showDims Then Exit Sub
        Dim w As Double = WallData.Width, t As Double = SectionThickness()
        Dim a As New ObbeNia.sVertexType(position.X - w / 2, position.Y - t / 2, 0)
        Dim b As New ObbeNia.sVertexType(position.X + w / 2, position.Y - t / 2, 0)
        collection.Entities.addLinearDimension(New ObbeNia.sLinearDimension(a, b, 0, -2 * txtHt, txtHt, layer))
    End Sub

    Private Function SectionThickness() As Double
        ' Walls of the resource type with a positive sheet height use that height. Otherwise S is
        ' used when positive, else the width, so a zero S with width 0.6 gives 0.6.
        If WallData.WallType = BinaryResources.GetInt(0) AndAlso WallData.Sheet.Height > 0 Then Return WallData.Sheet.Height
        Return If(WallData.S > 0, WallData.S, WallData.Width)
    End Function

    ''' <summary>
    ''' The interlock of a sheet pile at p: the open triangle from p to the first point, to the
    ''' second, back to p, the two points moved across by offset (scaled), on the layer given.
    ''' </summary>
    Friend Shared Function renderLock(ByVal layer As String, ByVal p As ObbeNia.sVertexType, ByVal first As ObbeNia.sVertexType, ByVal second As ObbeNia.sVertexType,
                                      ByVal offset As Double, ByVal scale As Double) As ObbeNia.sPolylineType
        ' The offset moves only the X of the two points, scaled, and p is both the first and the
        ' last vertex. With offset 0.1 and scale 2, a point at X 3 moves to 3.2.
        Dim lock As New ObbeNia.sPolylineType(layer)
        lock.addVertex(p.X, p.Y)
        lock.addVertex(first.X + offset * scale, first.Y)
        lock.addVertex(second.X + offset * scale, second.Y)
        lock.addVertex(p.X, p.Y)
        Return lock
    End Function
End Class
