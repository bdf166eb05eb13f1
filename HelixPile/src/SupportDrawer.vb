' Turns one SoilReinforcement.Support record into drawing entities for a section view. Shapes,
' labels and sizes are chosen by Support.Type, and catalogue data comes from the renderer's
' project lists at Support.Index. render draws the support body for a stage into the caller's
' entity collection in a local frame and returns a block reference carrying the support's position
' and rotation; renderSupportReactions builds a separate annotation block of reaction arrows and
' labels. Inside render, tiebacks get their cut lengths from calcTiebackCutLength, hydraulic
' struts go through renderHydraulics (which calls renderConnectorBlock, renderTransition and
' renderStiffeners), and walers are drawn by renderWale or renderWaleSupport. Both render and
' renderSupportReactions mirror in the same way, turning the direction by 180 and shifting the
' start by Lfree according to WallIndex; in render, stage activity picks the layer and hatch
' pattern, and a positive cutHeight can shorten the body and add break marks.
Imports System.Math
Imports HelixPile.ObbeNia

Friend Class SupportDrawer


    ''' <summary>
    ''' The one support record that every method of this class reads; the constructor replaces this
    ''' initial empty instance with the caller's record.
    ''' </summary>
    Friend Support As SoilReinforcement.Support = New SoilReinforcement.Support()
    Private _entities As New classEntitiesCollection()

    Public Sub New(ByRef supportItem As SoilReinforcement.Support)
        Me.Support = supportItem
    End Sub


    ''' <summary>
    ''' Position of the support in model units, with X from BaseOffset and Y from Elevation; render
    ''' uses the same pair as its insertion origin before any mirroring shift.
    ''' </summary>
    Friend Function getPosition() As sVertexType
        Return New sVertexType(Me.Support.BaseOffset, Me.Support.Elevation)
    End Function


    Friend Function getAngle() As Double
        Return Me.Support.Angle
    End Function


    ''' <summary>
    ''' Any exception raised while checking the stage is caught here and reported as inactive;
    ''' render and renderSupportReactions call Support.IsActive directly, so an exception there
    ''' propagates instead.
    ''' </summary>
    Friend Function isActive(stage As Integer) As Boolean 'active for other supports
        Try
            Return Me.Support.IsActive(stage)
        Catch ex As Exception
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Maps the numeric Support.Type to a display label; any code outside 0 to 6 gives the generic
    ''' text, and getName falls back to this for types that have no named catalogue entry.
    ''' </summary>
    Friend Function getTypeName() As String

        Select Case Me.Support.Type
            Case 0
                Return "Soil"
            Case 1
                Return "Strut"
            Case 2
                Return "Waler"
            Case 3
                Return "Base plate"
            Case 4
                Return "Horizontal strut"
            Case 5
                Return "Tieback"
            Case 6
                Return "Wale support"
            Case Else
                Return "Type not defined"
        End Select
    End Function

    ''' <summary>
    ''' Reads the Name of the catalogue entry at Support.Index, using the list that matches the
    ''' type: FrameItems for 0, DimensionItems for 3, and for 1 or 2 the image, section or tolerance
    ''' list picked by StrutSectionType. A type 1 or 2 support with a StrutSectionType outside 0 to
    ''' 2 matches no inner case, so the function ends without a Return and VB yields Nothing. The
    ''' index must be valid for the chosen list.
    ''' </summary>
    Friend Function getName(ByVal renderer As SectionRenderer) As String


        Select Case Me.Support.Type
            'terrain
            Case 0
                Return renderer.Project.FrameItems(Me.Support.Index).Name

            Case 1, 2

                ' For struts and walers, StrutSectionType picks the catalogue: 1 means a hydraulic
                ' strut model, 0 a plain section and 2 a timber section, and getSupportHeight and
                ' render branch in the same way.
                Select Case Me.Support.StrutSectionType
                    Case 1
                        Return renderer.Project.ImageItems(Me.Support.Index).Name
                    Case 0
                        Return renderer.Project.SectionItems(Me.Support.Index).name
                    Case 2
                        Return renderer.Project.ToleranceItems(Me.Support.Index).Name
                End Select

            Case 3
                Return renderer.Project.DimensionItems(Me.Support.Index).Name

            Case Else
                ' Types 4 to 6 and any unknown code get the generic label from getTypeName instead
                ' of a catalogue name.
                Return Me.getTypeName
        End Select

    End Function
    '*********************************************************************************************************************
    'relative to drawing on screen
    '*********************************************************************************************************************
    Friend Function getSupportHeight(ByRef renderer As SectionRenderer) As Double
        ' Returns the depth of the support's cross-section in drawing scale through convDXtoBig,
        ' reading the same catalogue lists as getName; unlike getName, type 6 is grouped with
        ' types 1 and 2 here.
        Select Case Me.Support.Type
            Case 0
                Dim x1 As Calculations.Tieback = renderer.Project.FrameItems(Me.Support.Index)
                Return renderer.convDXtoBig(x1.Dfix)

            Case 1, 2, 6

                Select Case Me.Support.StrutSectionType
                    Case 1
                        Dim x1 As StrutModel.Strut = renderer.Project.ImageItems(Me.Support.Index)
                        ' A hydraulic strut reports the depth of its main strut section, not the
                        ' depth of the hydraulic unit or its connectors.
                        Return renderer.convDXtoBig(x1.MainStrutSection.BeamData.D)
                    Case 0
                        Dim x1 As StrutFunctions.StrutSection = renderer.Project.SectionItems(Me.Support.Index)
                        Return renderer.convDXtoBig(x1.BeamData.D)
                    Case 2
                        Dim x1 As TimberSectionLibrary.TimberSection = renderer.Project.ToleranceItems(Me.Support.Index)
                        Return renderer.convDXtoBig(x1.Depth)
                End Select


            Case 3

                Dim x1 As SectionModule.ConcreteSection = renderer.Project.DimensionItems(Me.Support.Index)
                Return renderer.convDXtoBig(x1.Height)


            Case 4

            Case 5

            Case Else
                Return 0
        End Select
        ' Types 4 and 5 have empty cases, and a strut with a StrutSectionType outside 0 to 2
        ' matches no inner case, so all of these fall through to this final zero.
        Return 0
    End Function


    '***********************************************************************************************************************************************************
    Friend Function renderSupportReactions(ByRef project As DrawingProject, ByRef renderer As SectionRenderer, stage As Integer, exponential As Boolean, ByVal cutPosition As Double, ByVal mirrored As Boolean) As sSimpleBlock
        ' Builds one block of reaction arrows and labels for a stage on the renderer's annotation
        ' layer, with a start arrow and an end arrow that are each drawn only when their wall is
        ' being shown. The block stays empty for a support that is inactive at the stage, and the
        ' caller places the returned block.
        Dim blockLayer As String = renderer._annotationLayer
        ' Scale from force (or from the fixed arrow length) to drawing length, tied to the base
        ' text height so that arrows grow with the annotation size.
        Dim x_offset As Double = project.Settings.baseTxtHt * BinaryResources.GetDouble(69)
        Dim thisBlock As New sSimpleBlock(blockLayer, "Block_Reaction")
        ' Select Case True runs the first Case whose expression is True, so an inactive support
        ' returns the empty block at once and every other support goes to Case Else.
        Select Case True

            Case Not Me.Support.IsActive(stage)
                Return thisBlock

            Case Else
                '-----------------------------------------------------------------------------------
                'setting variables
                '-----------------------------------------------------------------------------------
                Dim thisStartPoint As New sVertexType With {
                 .X = Me.Support.BaseOffset, .Y = Me.Support.Elevation
                }
                ' The arrow direction is built from a resource value minus the support angle minus
                ' 180; it is turned a further 180 for mirrored sections and again for types 1 to
                ' 6, and is then wrapped with Mod.
                Dim thisAngle As Double = BinaryResources.GetDouble(721) - Me.Support.Angle - 180
                If mirrored = True Then
                    thisAngle += 180

                    ' Mirroring moves the start to the other end of the free length: wall 0 adds
                    ' Lfree and wall 1 subtracts it, while any other WallIndex keeps BaseOffset.
                    ' render shifts its insertion origin the same way, so the arrows line up with
                    ' the drawn body.
                    If Me.Support.WallIndex = 0 Then
                        thisStartPoint.X = Me.Support.BaseOffset + Me.Support.Lfree
                    ElseIf Me.Support.WallIndex = 1 Then
                        thisStartPoint.X = Me.Support.BaseOffset - Me.Support.Lfree
                    End If
                End If

                ' The value from getWallsToDraw selects what is shown: a value equal to a wall
                ' index draws only that wall's arrow, and the value 2 draws the arrows for both
                ' walls.
                Dim DrawingWalls As Integer = project.getWallsToDraw()
                Dim DrawingIndexRemapping As Integer = 0
                Select Case Me.Support.Type
                    Case 1
                        thisAngle += 180

                        ' When a single wall is shown, struts (type 1) and base plates (type 3)
                        ' put the start arrow at cutPosition instead of the support's own X, so it
                        ' sits at the cut of the drawing.
                        If DrawingWalls <> 2 Then
                            thisStartPoint.X = cutPosition
                        End If


                    Case 2
                        thisAngle += 180
                    Case 3
                        thisAngle += 180
                        If DrawingWalls <> 2 Then
                            thisStartPoint.X = cutPosition
                        End If

                    Case 4
                        thisAngle += 180

                    Case 5
                        thisAngle += 180

                    Case 6
                        thisAngle += 180


                    ' Type 0 keeps the base angle, with no extra half turn.
                    Case 0

                End Select
                '-----------------------------------------------------------------------------------
                If Me.Support.WallIndex = 1 Then
                    DrawingIndexRemapping = BinaryResources.GetInt(22)
                End If


                ' VB Mod on Doubles keeps the sign of the dividend, so a negative angle stays
                ' negative after wrapping.
                thisAngle = thisAngle Mod BinaryResources.GetDouble(719)
                '-----------------------------------------------------------------------------------
                'Start Foundation support Rendering reactions
                '-----------------------------------------------------------------------------------
                If DrawingWalls = Me.Support.WallIndex Or DrawingWalls = 2 Then
                    Dim exponentialForceStartDimension As Double
                    ' In proportional mode the arrow length follows FxST for the stage; otherwise
                    ' every arrow has the same fixed length and only the sign of the force sets
                    ' its direction. Example: a force of -35 gives the fixed length pointing the
                    ' other way, and a force of 0 gives a zero-length arrow because Sign(0) is 0.
                    If project.Settings.settingDiagramReactionsProportional = True Then
                        exponentialForceStartDimension = Me.Support.FxST(stage)
                    Else
                        exponentialForceStartDimension = BinaryResources.GetInt(54) * Math.Sign(Me.Support.FxST(stage))
                    End If
                    ' The line runs from the support point along thisAngle; its second vertex is
                    ' the far end, which anchors both the arrow head and the label.
                    Dim lineStart As New slineType(thisStartPoint, thisStartPoint.themA_deg(thisAngle, exponentialForceStartDimension * x_offset), "Reaction_FND_START", "Block_Reaction")
                    Dim arrowStart As sPolylineType = lineStart.getArrowHead(project.Settings.baseTxtHt, BinaryResources.GetDouble(359), True)

                    ' The printed value is the absolute arrow quantity divided by Spacing, shown
                    ' with two decimals and followed by the unit text built from ProjectInfo. This
                    ' is Double division, so a zero Spacing prints Infinity or NaN instead of
                    ' throwing.
                    Dim forceTextStart As String = String.Format("R = {0:0.00} " & renderer.thisSection.ProjectInfo.b & "/" & renderer.thisSection.ProjectInfo.pan, Math.Abs(exponentialForceStartDimension / Me.Support.Spacing))

                    ' The label sits above the far end of the arrow by a multiple of the text
                    ' height, and its alignment comes from the wall code set above.
                    Dim textStart As New sTextType(forceTextStart, lineStart.Vertices(1).X, lineStart.Vertices(1).Y + project.Settings.baseTxtHt * BinaryResources.GetDouble(5), CSng(project.Settings.baseTxtHt), BinaryResources.GetFloat(20), "Reaction_FND_START", "Block_Reaction") With {
                     .Alignment = DrawingIndexRemapping
                    }

                    thisBlock.addEntity(lineStart, False)
                    thisBlock.addEntity(arrowStart, False)
                    thisBlock.addEntity(textStart, False)

                End If
                '---------------------------------------------------------------------------------------------------------
                'End foundation render reactions
                '---------------------------------------------------------------------------------------------------------
                If DrawingWalls = Me.Support.WallIndexEnd Or DrawingWalls = 2 Then
                    ' The end arrow reuses the wrapped start angle unchanged; only its base point
                    ' can differ.
                    Dim thisAngleEND As Double = thisAngle

                    Dim exponentialForceEndDimension As Double
                    If project.Settings.settingDiagramReactionsProportional = True Then
                        exponentialForceEndDimension = Me.Support.FxEND(stage)
                    Else
                        exponentialForceEndDimension = BinaryResources.GetInt(54) * Math.Sign(Me.Support.FxEND(stage))
                    End If

                    Dim thisEndInit As sVertexType
                    ' For type 1 and for the type code returned by GetInt(2), the end arrow starts
                    ' at the same point as the start arrow; every other type places it Lfree along
                    ' the support direction.
                    Select Case Me.Support.Type
                        Case 1, BinaryResources.GetInt(2)
                            thisEndInit = thisStartPoint.clone()

                        Case Else
                            thisEndInit = thisStartPoint.themA_deg(thisAngle, Me.Support.Lfree)

                    End Select


                    Dim lineEND As New slineType(thisEndInit, thisEndInit.themA_deg(thisAngleEND, exponentialForceEndDimension * x_offset), "Reaction_FND_START", "Block_Reaction")
                    Dim arrowEnd As sPolylineType = lineEND.getArrowHead(project.Settings.baseTxtHt, BinaryResources.GetDouble(309), True)
                    Dim DrawingIndexRemappingWallEnd As Integer = 0
                    ' The end label's alignment is keyed on WallIndexEnd, the same way the start
                    ' label's alignment is keyed on WallIndex.
                    If Me.Support.WallIndexEnd = 1 Then
                        DrawingIndexRemappingWallEnd = BinaryResources.GetInt(22)
                    End If


                    Dim forceTextEnd As String = String.Format("R = {0:0.00} " & renderer.thisSection.ProjectInfo.b & "/" & renderer.thisSection.ProjectInfo.pan, Math.Abs(exponentialForceEndDimension / Me.Support.Spacing))

                    Dim textEnd As New sTextType(forceTextEnd, lineEND.Vertices(1).X, lineEND.Vertices(1).Y + project.Settings.baseTxtHt * BinaryResources.GetDouble(5), CSng(project.Settings.baseTxtHt), BinaryResources.GetFloat(20), "Reaction_FND_START", "Block_Reaction") With {
                     .Alignment = DrawingIndexRemappingWallEnd
                    }

                    thisBlock.addEntity(lineEND, False)
                    thisBlock.addEntity(arrowEnd, False)
                    thisBlock.addEntity(textEnd, False)

                End If

                ' Both arrows, with their heads and labels, go into the single block that is
                ' returned.
                Return thisBlock

                '---------------------------------------------------------------------------------------------------------

        End Select

    End Function

    '*********************************************************************************************************************
    '*********************************************************************************************************************
    Friend Function render(ByRef entities As classEntitiesCollection, ByRef renderer As SectionRenderer, stage As Integer, exponential As Boolean, ByVal cutHeight As Double, ByVal mirrored As Boolean, ByRef projectModel As CountryLookup.ProjectModel) As sBlockReference
        ' Draws the support body for one stage into entities and returns the insertion that places
        ' it. The geometry is built in a local frame where the bar starts at (HorizontalOffset,
        ' VerticalOffset) and runs along AngleOfBarOffset, which is 0; the insertion carries
        ' BaseOffset and Elevation as origin and Angle + 90 as rotation. A positive cutHeight can
        ' shorten the drawn body and add break marks.
        Dim NewInsertion As New sBlockReference
        '-----------------------------------------------------------------------------------------------------
        NewInsertion.Origin.X = Me.Support.BaseOffset
        NewInsertion.Origin.Y = Me.Support.Elevation
        NewInsertion.Rotation = Me.Support.Angle + 90

        ' Mirroring adds 180 to the rotation and moves the origin along the free length in the
        ' same way as renderSupportReactions: wall 0 adds Lfree, wall 1 subtracts it, and other
        ' wall indices keep BaseOffset.
        If mirrored = True Then
            NewInsertion.Rotation += 180

            If Me.Support.WallIndex = 0 Then

                NewInsertion.Origin.X = Me.Support.BaseOffset + Me.Support.Lfree

            ElseIf Me.Support.WallIndex = 1 Then
                NewInsertion.Origin.X = Me.Support.BaseOffset - Me.Support.Lfree
            End If
        End If
        '-----------------------------------------------------------------------------------------------------

        Dim x_Layer As String
        ' The layer records the state: an inactive support goes on the inactive layer, and an
        ' active one goes on the active layer unless, in exponential mode, it was inactive at the
        ' previous stage, in which case it goes on the anchored layer. The nested If makes sure
        ' that stage - 1 is only checked when stage is above 0.
        If Me.Support.IsActive(stage) Then
            x_Layer = renderer._activeSupportLayer
            If stage > 0 And exponential Then
                If Not Me.Support.IsActive(stage - 1) Then
                    x_Layer = renderer._anchoredSupportLayer
                End If
            End If
        Else
            x_Layer = renderer._inactiveSupportLayer
        End If
        '-----------------------------------------------------------------------------------------------------

        Dim HorizontalOffset As Double = 0
        Dim VerticalOffset As Double = 0
        Dim AngleOfBarOffset As Double = 0
        '-----------------------------------------------------------------------------------------------------
        Select Case Me.Support.Type
            ' Type 0 is drawn as a tieback: a dashed free length followed by a hatched fixed part
            ' that is one Dfix diameter wide, with optional break marks when it is cut.
            Case 0

                Dim useLfixPlate As Boolean = False
                Dim useLfreePlate As Boolean = False


                Dim HeightToUse As Double
                Try
                    ' The cut height is divided by the absolute cosine of a term built from
                    ' Support.Angle, which turns it into a length along the sloped bar. Example: a
                    ' cut height of 4 with a cosine term of 0.8 gives a drawn length of 5.
                    HeightToUse = cutHeight / Abs(Cos(BinaryResources.GetDouble(10) * Me.Support.Angle / 180))
                Catch ex As Exception
                    HeightToUse = cutHeight
                End Try

                Dim LfixCut As Double
                Dim LfreeCut As Double
                Dim isTieback As Boolean



                ' Splits HeightToUse into the drawn free and fixed lengths and sets the two break
                ' flags used below; the returned total and the isCut output are not read
                ' afterwards.
                calcTiebackCutLength(HeightToUse, LfreeCut, LfixCut, isTieback, useLfixPlate, useLfreePlate)


                ' A start waler is drawn at its position relative to the insertion origin,
                ' expressed in the bar's local frame: the polar vector to the waler is rotated by
                ' the difference between the converted support angle and that vector's own angle.
                If Me.Support.WaleBeamIndex >= 0 Then

                    Dim thisWaler As BeamDesignHelpers.LoadRecord = renderer.thisSection.Beams(Me.Support.WaleBeamIndex)

                    Dim waleralignToStrut As New sVertexType(thisWaler.PositionX, thisWaler.PositionZ)
                    Dim waleralignToStrutPOLAR As sPolar = NewInsertion.Origin.ThemB(waleralignToStrut)

                    Dim AngleBetweenWalerAndStrut As Double = renderer.convertAngle(Me.Support.Angle) - renderer.convertAngle(waleralignToStrutPOLAR.getAngleDeg)

                    Dim waleraligndistOff As sVertexType = (New sVertexType(HorizontalOffset, VerticalOffset)).themA_deg(AngleBetweenWalerAndStrut, waleralignToStrutPOLAR.distance)

                    Dim waleralignhorizontal As Double = waleraligndistOff.X
                    Dim waleralignvertical As Double = waleraligndistOff.Y


                    Dim thiswalerSUP As WaleSectionModule.WaleSection = renderer.Project.LayerItems(thisWaler.Index)
                    ' The wale is drawn at its own angle relative to the support, since the whole
                    ' block is later rotated by the support angle.
                    Dim AngleOfWale As Double = renderer.convertAngle(thisWaler.Angle) - renderer.convertAngle(Me.Support.Angle)



                    If thiswalerSUP.Auto_Angle = True Then
                        renderWale(entities, thisWaler, renderer, waleralignvertical, waleralignhorizontal, AngleOfWale, x_Layer, projectModel.Connectors2)
                    Else
                        renderWale(entities, thisWaler, renderer, waleralignvertical, waleralignhorizontal, AngleOfWale, x_Layer, projectModel.Connectors2)
                    End If

                End If

                ' The end waler uses the same transformation with WaleBeamIndexEnd; a negative
                ' index at either end means that end has no waler.
                If Me.Support.WaleBeamIndexEnd >= 0 Then

                    Dim thisWaler As BeamDesignHelpers.LoadRecord = renderer.thisSection.Beams(Me.Support.WaleBeamIndexEnd)

                    Dim waleralignToStrut As New sVertexType(thisWaler.PositionX, thisWaler.PositionZ)
                    Dim waleralignToStrutPOLAR As sPolar = NewInsertion.Origin.ThemB(waleralignToStrut)

                    Dim AngleBetweenWalerAndStrut As Double = renderer.convertAngle(Me.Support.Angle) - renderer.convertAngle(waleralignToStrutPOLAR.getAngleDeg)

                    Dim waleraligndistOff As sVertexType = (New sVertexType(HorizontalOffset, VerticalOffset)).themA_deg(AngleBetweenWalerAndStrut, waleralignToStrutPOLAR.distance)

                    Dim waleralignhorizontal As Double = waleraligndistOff.X
                    Dim waleralignvertical As Double = waleraligndistOff.Y


                    Dim thiswalerSUP As WaleSectionModule.WaleSection = renderer.Project.LayerItems(thisWaler.Index)
                    Dim AngleOfWale As Double = renderer.convertAngle(thisWaler.Angle) - renderer.convertAngle(Me.Support.Angle)


                    If thiswalerSUP.Auto_Angle = True Then
                        renderWale(entities, thisWaler, renderer, waleralignvertical, waleralignhorizontal, AngleOfWale, x_Layer, projectModel.Connectors2)
                    Else
                        renderWale(entities, thisWaler, renderer, waleralignvertical, waleralignhorizontal, AngleOfWale, x_Layer, projectModel.Connectors2)
                    End If

                End If


                '*******************************************************************************************
                ' costruzione blocco
                Dim ThisSTrutSection As Calculations.Tieback = renderer.Project.FrameItems(Me.Support.Index)
                ' The bar width in drawing units is the tieback's Dfix, the same value that
                ' getSupportHeight reports for type 0.
                Dim ThisDiameter As Double = renderer.convDXtoBig(ThisSTrutSection.Dfix)

                Dim thisVertexStart As New sVertexType(HorizontalOffset, VerticalOffset)
                ' thisAngularbasePoint is the end of the free length, where the fixed part begins;
                ' PointTOP and pointBOT are the fixed part's two starting corners, half a diameter
                ' either side of the axis.
                Dim thisAngularbasePoint As sVertexType = thisVertexStart.themA_deg(AngleOfBarOffset, LfreeCut)
                Dim PointTOP As sVertexType = thisAngularbasePoint.themA_deg(AngleOfBarOffset + 90, ThisDiameter / 2)
                Dim pointBOT As sVertexType = thisAngularbasePoint.themA_deg(AngleOfBarOffset - 90, ThisDiameter / 2)

                Dim widthBox As Double = ThisDiameter
                Dim linewEight As Integer = BinaryResources.GetInt(37)


                ' When the first break flag is set, the free length is shown broken: a
                ' one-diameter gap centred on its midpoint, bounded by two S-shaped dashed marks,
                ' with dashed lines from the bar start to the gap and from the gap to the fixed
                ' part.
                If useLfixPlate = True Then

                    Dim SostP1 As sVertexType = thisVertexStart.themA_deg(AngleOfBarOffset, LfreeCut / 2 - widthBox / 2)
                    Dim SostP1TOP As sVertexType = SostP1.themA_deg(AngleOfBarOffset + 90, widthBox)
                    Dim SostP1BOT As sVertexType = SostP1.themA_deg(AngleOfBarOffset - 90, widthBox)
                    Dim SostP2 As sVertexType = thisVertexStart.themA_deg(AngleOfBarOffset, LfreeCut / 2 + widthBox / 2)
                    Dim SostP2TOP As sVertexType = SostP2.themA_deg(AngleOfBarOffset + 90, widthBox)
                    Dim SostP2BOT As sVertexType = SostP2.themA_deg(AngleOfBarOffset - 90, widthBox)


                    Dim Plinea1 As New sPolylineType(x_Layer, "DASHED")
                    ' A nonzero bulge turns the segment that follows a vertex into an arc, and
                    ' giving the two segments opposite bulges makes each mark an S curve.
                    Dim bulgeValue As Double = BinaryResources.GetDouble(1)

                    Dim V1 As New sPolylineVertexType(SostP1TOP, 0) With {.bulge = bulgeValue}
                    Dim V2 As New sPolylineVertexType(SostP1, 0) With {.bulge = -bulgeValue}
                    Dim V3 As New sPolylineVertexType(SostP1BOT, 0)

                    Plinea1.addVertex(V1)
                    Plinea1.addVertex(V2)
                    Plinea1.addVertex(V3)
                    entities.addPolyline(Plinea1)


                    Dim Plinea2 As New sPolylineType(x_Layer, "DASHED")

                    Dim Vv1 As New sPolylineVertexType(SostP2TOP, 0) With {.bulge = bulgeValue}
                    Dim Vv2 As New sPolylineVertexType(SostP2, 0) With {.bulge = -bulgeValue}
                    Dim Vv3 As New sPolylineVertexType(SostP2BOT, 0)

                    Plinea2.addVertex(Vv1)
                    Plinea2.addVertex(Vv2)
                    Plinea2.addVertex(Vv3)
                    entities.addPolyline(Plinea2)


                    Dim Linea1 As New slineType(thisVertexStart, SostP1, x_Layer, "DASHED") With {
                 .lineWeight = linewEight
                }


                    Dim Linea2 As New slineType(SostP2, thisAngularbasePoint, x_Layer, "DASHED") With {
                 .lineWeight = linewEight
                }


                    entities.addLine(Linea1)
                    entities.addLine(Linea2)

                Else

                    ' With no break in the free length, the whole axis (free plus fixed length) is
                    ' a single dashed line.
                    Dim LineTesta1 As New slineType(thisVertexStart, thisVertexStart.themA_deg(AngleOfBarOffset, LfreeCut + LfixCut), x_Layer, "DASHED") With {
                 .lineWeight = linewEight
                }
                    entities.addLine(LineTesta1)

                End If

                '*******************************************************************************************
                'third block render fixed length
                '*******************************************************************************************

                Dim DistPoint1 As Double = ThisDiameter / 2
                ' These are the corners at the far end of the fixed part, LfixCut beyond PointTOP
                ' and pointBOT.
                Dim SostPOint4Top As sVertexType = PointTOP.themA_deg(AngleOfBarOffset, LfixCut)
                Dim SostPOint4bot As sVertexType = pointBOT.themA_deg(AngleOfBarOffset, LfixCut)

                ' When the second break flag is set, the fixed part is also broken into two
                ' hatched pieces, each closed by a zigzag, with a gap of half a diameter centred
                ' on its midpoint. Example: a diameter of 0.2, LfreeCut 3 and LfixCut 2 put the
                ' first piece from 3 to 3.95 and the second from 4.05 to 5.
                If useLfreePlate = True Then
                    '*******************************************************************
                    Dim SostP1 As sVertexType = thisVertexStart.themA_deg(AngleOfBarOffset, LfreeCut + LfixCut / 2 - DistPoint1 / 2)
                    Dim SostP1TOP As sVertexType = SostP1.themA_deg(AngleOfBarOffset + 90, DistPoint1)
                    Dim SostP1BOT As sVertexType = SostP1.themA_deg(AngleOfBarOffset - 90, DistPoint1)
                    Dim BreakTop1 As sVertexType = SostP1.themA_deg(AngleOfBarOffset + 90, DistPoint1 / 2)
                    Dim BreakTopTip1 As sVertexType = BreakTop1.themA_deg(AngleOfBarOffset - BinaryResources.GetDouble(195), DistPoint1 * BinaryResources.GetDouble(199))
                    Dim BreakBot1 As sVertexType = SostP1.themA_deg(AngleOfBarOffset - 90, DistPoint1 / 2)
                    Dim BreakBotTip1 As sVertexType = BreakBot1.themA_deg(AngleOfBarOffset + BinaryResources.GetDouble(91), DistPoint1 * BinaryResources.GetDouble(199))

                    Dim Plinea7 As New sPolylineType(x_Layer, "DASHED")
                    Plinea7.addVertex(PointTOP)
                    Plinea7.addVertex(SostP1TOP)
                    Plinea7.addVertex(BreakTop1)
                    Plinea7.addVertex(BreakTopTip1)
                    Plinea7.addVertex(BreakBotTip1)
                    Plinea7.addVertex(BreakBot1)
                    Plinea7.addVertex(SostP1BOT)
                    Plinea7.addVertex(pointBOT)
                    Plinea7.closed = True
                    entities.addPolyline(Plinea7)

                    Dim HatchP3Puntone As New sHatchType(Plinea7)
                    HatchP3Puntone.ShowBorder = True
                    HatchP3Puntone._patternName = "ANSI31"
                    HatchP3Puntone.closed = True
                    HatchP3Puntone._patternScale = BinaryResources.GetDouble(17)

                    ' An inactive support swaps the solid ANSI31 fill for an unfilled HONEY
                    ' pattern, and this is set before the hatch is added to entities.
                    If Me.Support.IsActive(stage) = False Then
                        HatchP3Puntone._patternName = "HONEY"
                        HatchP3Puntone._solidFill = False
                    End If

                    entities.addHatch(HatchP3Puntone)

                    ' A dashed axis line inside the first piece runs from the start of the fixed
                    ' part to its break.
                    Dim Fctrof9 As New slineType(thisAngularbasePoint, SostP1, x_Layer, "DASHED")
                    entities.addLine(Fctrof9)

                    '*******************************************************************
                    Dim SostP3 As sVertexType = thisVertexStart.themA_deg(AngleOfBarOffset, LfreeCut + LfixCut / 2 + DistPoint1 / 2)
                    Dim SostP3TOP As sVertexType = SostP3.themA_deg(AngleOfBarOffset + 90, DistPoint1)
                    Dim SostP3BOT As sVertexType = SostP3.themA_deg(AngleOfBarOffset - 90, DistPoint1)
                    Dim BreakTop3 As sVertexType = SostP3.themA_deg(AngleOfBarOffset + 90, DistPoint1 / 2)
                    Dim BreakTopTip3 As sVertexType = BreakTop3.themA_deg(AngleOfBarOffset - BinaryResources.GetDouble(195), DistPoint1 * BinaryResources.GetDouble(199))
                    Dim BreakBot3 As sVertexType = SostP3.themA_deg(AngleOfBarOffset - 90, DistPoint1 / 2)
                    Dim BreakBotTip3 As sVertexType = BreakBot3.themA_deg(AngleOfBarOffset + BinaryResources.GetDouble(91), DistPoint1 * BinaryResources.GetDouble(199))

                    Dim Plinea8 As New sPolylineType(x_Layer, "DASHED")
                    Plinea8.addVertex(SostPOint4Top)
                    Plinea8.addVertex(SostP3TOP)
                    Plinea8.addVertex(BreakTop3)
                    Plinea8.addVertex(BreakTopTip3)
                    Plinea8.addVertex(BreakBotTip3)
                    Plinea8.addVertex(BreakBot3)
                    Plinea8.addVertex(SostP3BOT)
                    Plinea8.addVertex(SostPOint4bot)
                    Plinea8.closed = True
                    entities.addPolyline(Plinea8)

                    Dim HatchP4Puntone As New sHatchType(Plinea8)
                    HatchP4Puntone.ShowBorder = True
                    HatchP4Puntone._patternName = "ANSI31"
                    HatchP4Puntone.closed = True
                    HatchP4Puntone._patternScale = BinaryResources.GetDouble(17)

                    If Me.Support.IsActive(stage) = False Then
                        HatchP4Puntone._patternName = "HONEY"
                        HatchP4Puntone._solidFill = False
                    End If

                    entities.addHatch(HatchP4Puntone)

                    ' The second piece gets its own dashed axis line, running from its break to
                    ' the far end at LfreeCut + LfixCut.
                    Dim Fctrof09 As New slineType(SostP3, thisVertexStart.themA_deg(AngleOfBarOffset, LfreeCut + LfixCut), x_Layer, "DASHED")
                    entities.addLine(Fctrof09)
                    '*******************************************************************

                Else

                    ' For an unbroken fixed part, one hatched rectangle spans the full LfixCut and
                    ' a dashed axis line runs through it.
                    Dim pLinea As New sPolylineType(x_Layer, "DASHED")
                    pLinea.addVertex(PointTOP)
                    pLinea.addVertex(pointBOT)
                    pLinea.addVertex(SostPOint4bot)
                    pLinea.addVertex(SostPOint4Top)
                    pLinea.closed = True
                    Dim thishatch As New sHatchType(pLinea)
                    thishatch.ShowBorder = True
                    thishatch._patternName = "ANSI31"
                    thishatch.closed = True
                    thishatch._patternScale = BinaryResources.GetDouble(17)

                    If Me.Support.IsActive(stage) = False Then
                        thishatch._patternName = "HONEY"
                        thishatch._solidFill = False
                    End If

                    entities.addHatch(thishatch)
                    entities.addPolyline(pLinea)

                    Dim BasePointPoin As sVertexType = thisVertexStart.themA_deg(AngleOfBarOffset, LfreeCut + LfixCut)
                    Dim BloccoEnringPuntoneSotto As New slineType(thisAngularbasePoint, BasePointPoin, x_Layer, "DASHED")
                    entities.addLine(BloccoEnringPuntoneSotto)
                End If

            ' Type 1 is drawn as a strut between optional start and end walers, either as a
            ' hydraulic strut model or as a plain beam section.
            Case 1


                '*******************************************************************************************
                'FOR SPLITTED SECTION -WORKS ONLY FOR ONE WALER - DIFFERENT POSITION OF WALER AND CONNECTION WALER IS SKIPPED
                '*******************************************************************************************


                Dim LfreeTemp As Double = Me.Support.Lfree

                ' LfreeTemp starts at the full free length and is shortened by each waler, so that
                ' the strut body only spans the space between the walers.
                If Me.Support.WaleBeamIndex >= 0 Then

                    Dim thisWaler As BeamDesignHelpers.LoadRecord = renderer.thisSection.Beams(Me.Support.WaleBeamIndex)


                    ' rW and rh hold the waler's X and Z offsets from the support's base point.
                    Dim rW As Double = thisWaler.PositionX - Me.Support.BaseOffset
                    Dim rh As Double = thisWaler.PositionZ - Me.Support.Elevation

                    ' Twice rW is removed at the start. Example: Lfree 10 with a start waler 0.5
                    ' away gives LfreeTemp 9 and shifts the strut start by 1. A negative waler
                    ' angle flips rW's sign before the shift, and renderWale also receives the
                    ' flipped value.
                    LfreeTemp = LfreeTemp - 2 * rW

                    If thisWaler.Angle >= 0 Then
                        VerticalOffset = VerticalOffset + 2 * rW
                    Else
                        rW = -rW
                        VerticalOffset = VerticalOffset + 2 * rW
                    End If


                    renderWale(entities, thisWaler, renderer, rh, rW, AngleOfBarOffset, x_Layer, projectModel.Connectors2)

                End If

                Dim DistanceLfreeEnd As Double = 0

                ' The end waler is only drawn when cutHeight is not above 0, and twice its
                ' distance from the far end, Lfree - rW, comes off the length. Example: Lfree 10,
                ' LfreeTemp already 9 and an end waler at rW 9.6 give LfreeTemp 8.2 and
                ' DistanceLfreeEnd (10 - 8.2) / 2 = 0.9, which is then subtracted from the cut
                ' height.
                If Me.Support.WaleBeamIndexEnd >= 0 Then

                    Dim thisWaler As BeamDesignHelpers.LoadRecord = renderer.thisSection.Beams(Me.Support.WaleBeamIndexEnd)

                    Dim rW As Double = thisWaler.PositionX - Me.Support.BaseOffset
                    Dim rh As Double = thisWaler.PositionZ - Me.Support.Elevation

                    If Not (cutHeight > 0) Then
                        renderWale(entities, thisWaler, renderer, rh, rW, AngleOfBarOffset, x_Layer, projectModel.Connectors2)
                    End If

                    LfreeTemp = LfreeTemp - 2 * (Me.Support.Lfree - rW)
                    DistanceLfreeEnd = (Me.Support.Lfree - LfreeTemp) / 2

                End If


                '*******************************************************************************************

                If Me.Support.StrutSectionType <> 0 Then


                    ' Any StrutSectionType other than 0 is drawn as a hydraulic strut model from
                    ' ImageItems; a value of 0 uses a plain beam section from SectionItems through
                    ' SectionRenderer2.
                    Dim ThisSTrutSection As StrutModel.Strut = renderer.Project.ImageItems(Me.Support.Index)
                    ' With showConnections False and angle 0, the start connector uses the
                    ' rectangle layout and no centred rings or end-connector rotation are added.
                    renderHydraulics(entities, renderer, New sVertexType(HorizontalOffset, VerticalOffset), ThisSTrutSection, LfreeTemp, False, 0, cutHeight - DistanceLfreeEnd, x_Layer)

                Else

                    Dim thisStrutBasic As StrutFunctions.StrutSection = renderer.Project.SectionItems(Me.Support.Index)
                    Dim DAJE As New SectionRenderer2(thisStrutBasic.BeamData)
                    ' renderWithCuts draws the section from the possibly shifted start over
                    ' LfreeTemp, cut at cutHeight less the end offset, with 90 for both end
                    ' angles.
                    DAJE.renderWithCuts(entities, renderer, HorizontalOffset, VerticalOffset, AngleOfBarOffset, LfreeTemp, cutHeight - DistanceLfreeEnd, x_Layer, 90, 90)

                    '*******************************************************************************************

                End If

            ' Type 2 is drawn as a waler strut: an optional start waler sets the strut's start
            ' offset, and the body is drawn as a hydraulic strut or as a plain section.
            Case 2

                '*******************************************************************************************
                ' costruzione blocco
                Dim HeightToUse As Double
                Try
                    ' The cut height is converted to a length along the sloped bar in the same way
                    ' as for type 0.
                    HeightToUse = cutHeight / Abs(Cos(BinaryResources.GetDouble(10) * Me.Support.Angle / 180))
                Catch ex As Exception
                    HeightToUse = cutHeight
                End Try

                Dim LfreeTemp As Double = Me.Support.Lfree

                Dim OffsetStartHstrut As New sVertexType(0, 0, 0)

                ' With a start waler, the strut begins one waler depth from the base point in the
                ' direction 90 minus the converted support angle, and the waler is drawn at half
                ' that offset, centred between the base point and the strut start. Example: a
                ' depth of 0.4 puts the waler centre 0.2 from the base point.
                If Me.Support.WaleBeamIndex >= 0 Then

                    Dim thisWaler As BeamDesignHelpers.LoadRecord = renderer.thisSection.Beams(Me.Support.WaleBeamIndex)
                    ' The waler section takes two lookups: the load record's Index selects a
                    ' WalerSupport entry, and that entry's SectionIndex selects the section in
                    ' DesignLoads.
                    Dim thisWalerSupport As BeamDesignHelpers.WalerSupport = BeamDesignHelpers.Entries(thisWaler.Index)

                    Dim thisWalerSection As WaleSectionModule.WaleSection = CountryLookup.Project3D.DesignLoads(thisWalerSupport.SectionIndex)

                    Dim drawingDepth As Double = renderer.convDXtoBig(thisWalerSection.BM.D)

                    OffsetStartHstrut = New sVertexType(0, 0, 0).themA_deg(90 - renderer.convertAngle(Me.Support.Angle), drawingDepth)

                    renderWale(entities, thisWaler, renderer, OffsetStartHstrut.X / 2, OffsetStartHstrut.Y / 2, 90 - renderer.convertAngle(Me.Support.Angle), x_Layer, projectModel.Connectors2)

                End If

                If Me.Support.StrutSectionType <> 0 Then

                    Dim ThisSTrutSection As StrutModel.Strut = renderer.Project.ImageItems(Me.Support.Index)
                    ' Waler struts pass showConnections True, so centred rings and rotated start
                    ' and end connectors are drawn, using the connector angle Support.Angle - 90.
                    renderHydraulics(entities, renderer, OffsetStartHstrut, ThisSTrutSection, LfreeTemp, True, Me.Support.Angle - 90, HeightToUse, x_Layer)

                    '*******************************************************************************************
                Else
                    Dim ThisStrutBasic As StrutFunctions.StrutSection = renderer.Project.SectionItems(Me.Support.Index)
                    Dim PipeSection As New SectionRenderer2(ThisStrutBasic.BeamData)

                    ' The plain section is cut at cutHeight as given, and both of its end cuts are
                    ' drawn at Support.Angle - 90.
                    PipeSection.renderWithCuts(entities, renderer, OffsetStartHstrut.X, OffsetStartHstrut.Y, AngleOfBarOffset, LfreeTemp, cutHeight, x_Layer, Me.Support.Angle - 90, Me.Support.Angle - 90)
                    '*******************************************************************************************

                End If


            ' Type 3 is drawn as a base plate: a rectangle Height deep, centred on the axis. The
            ' cut applies only when it falls strictly inside Lfree; otherwise the full Lfree is
            ' drawn with a square end. Example: Lfree 6 with a cut height of 2.5 gives a body 2.5
            ' long ending in a zigzag, while a cut height of 0 or 7 gives the full 6.
            Case 3
                Dim isCut As Boolean
                Dim drawnLength As Double
                If cutHeight > 0 And cutHeight < Me.Support.Lfree Then
                    drawnLength = cutHeight
                    isCut = True
                Else
                    drawnLength = Me.Support.Lfree
                    isCut = False
                End If

                Dim thisVertexStart As New sVertexType(HorizontalOffset, VerticalOffset)
                Dim ThisWaler As SectionModule.ConcreteSection = renderer.Project.DimensionItems(Me.Support.Index)

                Dim DrawingDepth As Double = renderer.convDXtoBig(ThisWaler.Height)

                Dim thisAngularEndPOintTOP As sVertexType = thisVertexStart.themA_deg(AngleOfBarOffset + 90, DrawingDepth / 2)
                Dim thisAngularEndPOintBOT As sVertexType = thisVertexStart.themA_deg(AngleOfBarOffset - 90, DrawingDepth / 2)

                Dim plineaRenderWaler As New sPolylineType(x_Layer, "DASHED")
                plineaRenderWaler.addVertex(thisAngularEndPOintTOP)

                Dim endPointTop As sVertexType = thisAngularEndPOintTOP.themA_deg(AngleOfBarOffset, drawnLength)
                Dim endPointBot As sVertexType = thisAngularEndPOintBOT.themA_deg(AngleOfBarOffset, drawnLength)
                Dim hatchRenderWaler As sHatchType

                If isCut Then
                    ' The break size scales with the plate depth; the zigzag runs inward from both
                    ' long edges, so the outline stays one closed polygon.
                    Dim breakSize As Double = DrawingDepth / BinaryResources.GetDouble(43)
                    Dim breakTop As sVertexType = endPointTop.themA_deg(AngleOfBarOffset - 90, breakSize)
                    Dim breakTopTip As sVertexType = breakTop.themA_deg(AngleOfBarOffset - BinaryResources.GetDouble(195), breakSize * BinaryResources.GetDouble(199))
                    Dim breakBot As sVertexType = endPointBot.themA_deg(AngleOfBarOffset + 90, breakSize)
                    Dim breakBotTip As sVertexType = breakBot.themA_deg(AngleOfBarOffset + BinaryResources.GetDouble(91), breakSize * BinaryResources.GetDouble(199))

                    plineaRenderWaler.addVertex(endPointTop)
                    plineaRenderWaler.addVertex(breakTop)
                    plineaRenderWaler.addVertex(breakTopTip)
                    plineaRenderWaler.addVertex(breakBotTip)
                    plineaRenderWaler.addVertex(breakBot)
                    plineaRenderWaler.addVertex(endPointBot)
                Else
                    plineaRenderWaler.addVertex(endPointTop)
                    plineaRenderWaler.addVertex(endPointBot)
                End If

                plineaRenderWaler.addVertex(thisAngularEndPOintBOT)
                plineaRenderWaler.closed = True
                entities.addPolyline(plineaRenderWaler)

                hatchRenderWaler = New sHatchType(plineaRenderWaler)
                hatchRenderWaler.ShowBorder = True
                hatchRenderWaler._patternName = "ANSI31"
                hatchRenderWaler.closed = True
                entities.addHatch(hatchRenderWaler)

                ' For an inactive support the HONEY pattern is set on the hatch object.
                If Not Me.Support.IsActive(stage) Then
                    hatchRenderWaler._patternName = "HONEY"
                End If

            ' Type 6 is a wale support whose entry is looked up by Support.Index, and a missing
            ' entry draws nothing. Types 4 and 5 have no case here, so only the insertion is
            ' returned for them.
            Case 6
                Dim thisWaleSupport As BeamDesignHelpers.WalerSupport = BeamDesignHelpers.Entries(Me.Support.Index)
                If thisWaleSupport IsNot Nothing Then
                    renderWaleSupport(entities, thisWaleSupport, renderer, HorizontalOffset, VerticalOffset, AngleOfBarOffset, x_Layer, projectModel.Connectors2)
                End If
        End Select


        ' The insertion is returned even when no geometry was drawn.
        Return NewInsertion
    End Function


    '*******************************************************************************************
    Friend Function calcTiebackCutLength(ByVal height As Double, ByRef freeLength As Double, ByRef fixLength As Double, ByRef isCut As Boolean, ByRef useFirstBreak As Boolean, ByRef useSecondBreak As Boolean) As Double
        ' Splits a cut height between the tieback's fixed and free parts and returns their sum.
        ' Without a cut (height 0 or less, or at least Lfix + Lfree), both full lengths come back
        ' with no breaks. With a cut the sum equals the height: either all of Lfix is kept and the
        ' free part takes the rest, or both parts shrink by height / Ltotal. Example: Lfix 4,
        ' Lfree 6 and height 5 give 4 + 1 in the first case and 2 + 3 in the second.
        useFirstBreak = False
        useSecondBreak = False
        Dim Ltotal As Double = Me.Support.Lfix + Me.Support.Lfree
        '*******************************************************************************************
        If height > 0 And height < Ltotal Then
            ' When Lfix is below the height times a resource factor, the fixed part is kept whole
            ' and only the free part is broken; otherwise both parts are scaled and both break
            ' flags are set.
            If Me.Support.Lfix < height * BinaryResources.GetDouble(251) Then
                fixLength = Me.Support.Lfix
                freeLength = height - Me.Support.Lfix
                useFirstBreak = True
            Else
                Dim PART As Double = height / Ltotal
                fixLength = Me.Support.Lfix * PART
                freeLength = Me.Support.Lfree * PART
                useFirstBreak = True
                useSecondBreak = True
            End If
            ' The break flags are reset at the start of every call, and isCut reports whether any
            ' shortening happened, so the callers' variables need no prior value.
            isCut = True
        Else
            freeLength = Me.Support.Lfree
            fixLength = Me.Support.Lfix
            isCut = False
        End If


        '*******************************************************************************************
        Return freeLength + fixLength
    End Function


    ''' <summary>
    ''' Draws a hydraulic strut along +Y from origin: the start connector, optional centred rings
    ''' and end connector, the hydraulic unit, the left and right transitions, the plates with
    ''' stiffeners, and the main section. length is the length to draw, and a cutHeight strictly
    ''' inside Lfree truncates the strut, omits the end connector and drops right transitions past
    ''' the cut. Everything except the connectors goes into one block, which is shifted up by half a
    ''' connection length at the end.
    ''' </summary>
    Friend Sub renderHydraulics(ByRef entities As classEntitiesCollection, ByRef renderer As SectionRenderer, ByRef origin As sVertexType, ByRef strut As StrutModel.Strut,
                   ByVal length As Double, ByVal showConnections As Boolean, ByVal angle As Double, ByVal cutHeight As Double, ByVal layerName As String)
        '*******************************************************************************************
        '*******************************************************************************************
        Dim isTieback As Boolean
        Dim DistanceFreeStrutEnd As Double
        ' The cut counts only when it lies strictly within Lfree; DistanceFreeStrutEnd is then the
        ' cut height, and otherwise it is the full length.
        If cutHeight > 0 And cutHeight < Me.Support.Lfree Then
            isTieback = True
            DistanceFreeStrutEnd = cutHeight
        Else
            isTieback = False
            DistanceFreeStrutEnd = length
        End If
        '*******************************************************************************************
        Dim HorizontalOffset As Double = origin.X
        Dim VerticalOffset As Double = origin.Y
        ' OffsetHorExt is half the difference between Lfree and the drawn length, and VEindice,
        ' the end-connector position, is the drawn end pulled back by that amount along angle 0.
        Dim OffsetHorExt As Double = (Me.Support.Lfree - length) / 2
        Dim VEindice As sVertexType = origin.themA_deg(0, DistanceFreeStrutEnd - OffsetHorExt)
        '*******************************************************************************************
        Dim Dhydraulic As Double = renderer.convDXtoBig(strut.Dhydraulic)
        Dim DhydInner As Double = renderer.convDXtoBig(strut.DhydInner)
        Dim LhydSect As Double = strut.LHydraulicUnit

        Dim LconnectCut As Double = strut.Lconnect
        ' These are Y stations along the strut: the hydraulic unit starts half a connection length
        ' above the origin, and the left transitions start one LHydraulicUnit length further on.
        Dim PosAfterPlate As Double = VerticalOffset + LconnectCut / 2
        Dim FromplateStart As Double = PosAfterPlate + LhydSect

        ' showConnections is passed as renderConnectorBlock's isStart argument, so a strut without
        ' connections gets the rectangle-style connector at its start.
        Dim StartConnectionBlock As sSimpleBlock = renderConnectorBlock(origin, renderer, strut.StartConnector, strut.StartPlate, LconnectCut, showConnections, False, layerName)

        '*******************************************************************************************
        If showConnections = True Then             'only for connection strut and wale - not for fx bearing tieback
            ' The centred ring is built rotated by 180, given a circle sized as a fraction of the
            ' connection length, and then moved up one connection length.
            Dim CenteredRing As sSimpleBlock = renderConnectorBlock(origin, renderer, strut.StartConnector, strut.StartPlate, LconnectCut, showConnections, True, layerName)

            CenteredRing.addEntity(New sCircleType(New sVertexType(0, -LconnectCut / 2, 0), LconnectCut / BinaryResources.GetDouble(85)), False).layer = layerName
            CenteredRing.moveAll(0, LconnectCut, 0)

            entities.addSimpleBlock(CenteredRing)

            ' The start connector is turned across the strut, using angle - 90 for positive angles
            ' and angle + 90 otherwise.
            If angle > 0 Then
                StartConnectionBlock.rotateAll(angle - 90)
            Else
                StartConnectionBlock.rotateAll(angle + 90)
            End If
        End If

        entities.addSimpleBlock(StartConnectionBlock)


        If isTieback = False Then
            ' The end connector is built at origin with the 180 rotation and, further down, moved
            ' by VEindice, so it ends up at origin plus VEindice.
            Dim EndConnectionBlock As sSimpleBlock = renderConnectorBlock(origin, renderer, strut.EndConnector, strut.EndPlate, LconnectCut, showConnections, True, layerName)
            If showConnections = True Then             'only for connection strut and wale - not for fx bearing tieback
                Dim CenteredRingLfree As sSimpleBlock = renderConnectorBlock(VEindice, renderer, strut.EndConnector, strut.EndPlate, LconnectCut, showConnections, False, layerName)
                CenteredRingLfree.addEntity(New sCircleType(New sVertexType(0, VEindice.Y + LconnectCut / 2, 0), LconnectCut / BinaryResources.GetDouble(85)), False).layer = layerName
                CenteredRingLfree.moveAll(0, -LconnectCut, 0)

                entities.addSimpleBlock(CenteredRingLfree)

                ' The end connector gets the same quarter-turn rule as the start connector.
                If angle > 0 Then
                    EndConnectionBlock.rotateAll(angle - 90)
                Else
                    EndConnectionBlock.rotateAll(angle + 90)
                End If
            End If

            EndConnectionBlock.moveAll(VEindice.X, VEindice.Y, VEindice.Z)

            entities.addSimpleBlock(EndConnectionBlock)
        End If
        '*****************************************************************************************
        'make hydraulics
        Dim singlehydraulics As New sSimpleBlock(layerName, "Hydraulic unit")
        ' The unit is drawn as two rectangles: the inner body is DhydInner wide and starts at
        ' PosAfterPlate, and the outer one is Dhydraulic wide and starts further along; both are a
        ' resource fraction of LhydSect long.
        singlehydraulics.addRectangle(HorizontalOffset - DhydInner / 2, PosAfterPlate, DhydInner, LhydSect * BinaryResources.GetDouble(155), layerName)
        singlehydraulics.addRectangle(HorizontalOffset - Dhydraulic / 2, PosAfterPlate + LhydSect * BinaryResources.GetDouble(82), Dhydraulic, LhydSect * BinaryResources.GetDouble(155), layerName)

        '#######################################################
        Dim ActualDrawingHeight As Double = FromplateStart
        Dim ActualDrawnLen As Double = 0
        ' The left transitions stack upward from the end of the unit, and ActualDrawnLen totals
        ' their length for the length budget below.
        For Each x1 As StrutModel.StrutTransition In strut.LeftTransitions
            renderTransition(singlehydraulics, renderer, New sVertexType(HorizontalOffset, ActualDrawingHeight), x1, False, layerName) 'left
            ActualDrawingHeight += x1.Length
            ActualDrawnLen += x1.Length
        Next

        '###########################################################
        Dim startPointStrutPl As Double = PosAfterPlate + LhydSect + ActualDrawnLen
        Dim endPointStrutPl As Double = 0
        For Each item As StrutModel.StrutTransition In strut.RightTransitions
            endPointStrutPl += item.Length
        Next


        '=========================================================================================
        Dim RightDrawingHeight As Double = VerticalOffset + length - endPointStrutPl - LconnectCut * BinaryResources.GetDouble(83)

        For index As Integer = strut.RightTransitions.Count - 1 To 0 Step -1
            Dim thisItem As StrutModel.StrutTransition = strut.RightTransitions(index)

            ' When the strut is cut, a right transition is drawn only if it would end below the
            ' cut; RightDrawingHeight advances only for drawn items, so the next item takes the
            ' place of a skipped one.
            If isTieback = False Or (VerticalOffset + cutHeight - RightDrawingHeight - thisItem.Length > 0) Then

                renderTransition(singlehydraulics, renderer, New sVertexType(HorizontalOffset, RightDrawingHeight), thisItem, True, layerName) 'right

                RightDrawingHeight += thisItem.Length

            End If

        Next

        '*******************************************************************************************
        ' rendering strut len between hydraulics unit - going to move with backwall logic
        '*******************************************************************************************
        Dim singleActualLen As Double = length - LhydSect - 2 * LconnectCut - ActualDrawnLen - endPointStrutPl

        Dim StrutSectionBASE As New SectionRenderer2(strut.MainStrutSection.BeamData)
        Dim StartStrutPlate As StrutModel.StrutPlate
        Dim EndStrutPlate As StrutModel.StrutPlate
        StartStrutPlate = strut.StartStrutPlate
        EndStrutPlate = strut.EndStrutPlate

        ' Both stiffener calls pass this section depth as both the start width and the end width,
        ' so the gussets have no taper.
        Dim AreaStartStrutPlate As Double = renderer.convDXtoBig(StrutSectionBASE.Section.D)


        Dim PiastraDYStart As Double = renderer.convDXtoBig(StartStrutPlate.LstTop)
        Dim tPiastraDYTop As Double = renderer.convDXtoBig(StartStrutPlate.BottomLength)
        Dim PiastrawideHOR As Double = renderer.convDXtoBig(StartStrutPlate.PlateDepth)
        Dim StiffenersPiastra As Double = renderer.convDXtoBig(StartStrutPlate.Dstiff1)
        Dim thicknessPlateStart As Double = renderer.convDXtoBig(StartStrutPlate.Tplate)

        'End
        Dim PiastraDYSEND As Double = renderer.convDXtoBig(EndStrutPlate.LstTop)
        Dim PiastraDYBOTE As Double = renderer.convDXtoBig(EndStrutPlate.BottomLength)
        Dim PiastrawideHORE As Double = renderer.convDXtoBig(EndStrutPlate.PlateDepth)
        Dim StiffenersPiastraE As Double = renderer.convDXtoBig(EndStrutPlate.Dstiff1)
        Dim thicknessPlateEnd As Double = renderer.convDXtoBig(EndStrutPlate.Tplate)
        ' PointfollowBackWall is the cut position measured from the start of the main section. It
        ' takes one resource value when there is no cut or when the cut lies past the section, and
        ' another when the cut lies before the section starts. The end plate is drawn only when it
        ' is negative, and the section's end angle becomes Support.Angle - 90 only when it is
        ' positive.
        Dim PointfollowBackWall As Double = BinaryResources.GetDouble(3)
        If cutHeight > 0 Then
            PointfollowBackWall = VerticalOffset + cutHeight - startPointStrutPl
            If PointfollowBackWall < 0 Then
                PointfollowBackWall = BinaryResources.GetDouble(17)
            End If
        End If


        If PointfollowBackWall > singleActualLen Then
            PointfollowBackWall = BinaryResources.GetDouble(3)
        End If

        Dim DistanceStartSection As Double = 0
        Dim DistanceEndSection As Double = 0

        ' The start plate sits at the start of the main section; its thickness moves the section
        ' start up and takes the same amount off the section length.
        If StartStrutPlate.UsePlate = True Then
            singlehydraulics.addRectangle(HorizontalOffset - PiastrawideHOR / 2, startPointStrutPl, PiastrawideHOR, thicknessPlateStart, layerName)
            If StartStrutPlate.HasStiffeners = True Then
                renderStiffeners(singlehydraulics, renderer, New sVertexType(HorizontalOffset, startPointStrutPl + thicknessPlateStart), PiastraDYStart, tPiastraDYTop, StiffenersPiastra, thicknessPlateStart, singleActualLen, AreaStartStrutPlate, AreaStartStrutPlate, layerName)
            End If

            DistanceStartSection = thicknessPlateStart
            DistanceEndSection = DistanceEndSection + thicknessPlateStart

        End If


        ' The end plate is drawn flush with the section end, and its stiffeners receive negated
        ' heights and length so that they extend back toward the start.
        If EndStrutPlate.UsePlate = True And PointfollowBackWall < 0 Then
            singlehydraulics.addRectangle(HorizontalOffset - PiastrawideHORE / 2, startPointStrutPl + singleActualLen - thicknessPlateEnd, PiastrawideHORE, thicknessPlateEnd, layerName)
            If EndStrutPlate.HasStiffeners = True Then
                renderStiffeners(singlehydraulics, renderer, New sVertexType(HorizontalOffset, startPointStrutPl + singleActualLen - thicknessPlateEnd), -PiastraDYSEND, -PiastraDYBOTE, StiffenersPiastraE, thicknessPlateEnd, -singleActualLen, AreaStartStrutPlate, AreaStartStrutPlate, layerName)
            End If

            DistanceEndSection = DistanceEndSection + thicknessPlateEnd
        End If

        Dim DrawStrutSection As Double = 0

        If PointfollowBackWall > 0 Then
            StrutSectionBASE.renderWithCutsSimple(singlehydraulics, renderer, HorizontalOffset, startPointStrutPl + DistanceStartSection, DrawStrutSection, singleActualLen - DistanceEndSection, PointfollowBackWall, layerName, 90, Me.Support.Angle - 90)
        Else
            StrutSectionBASE.renderWithCutsSimple(singlehydraulics, renderer, HorizontalOffset, startPointStrutPl + DistanceStartSection, DrawStrutSection, singleActualLen - DistanceEndSection, PointfollowBackWall, layerName, 90, 90)
        End If

        ' The shift of half a connection length is applied once, after all parts of the unit have
        ' been added to the block.
        singlehydraulics.moveAll(0, LconnectCut / 2, 0)
        entities.addSimpleBlock(singlehydraulics)
    End Sub
    '*********************************************************************************************************************

    '*********************************************************************************************************************
    '*********************************************************************************************************************
    Friend Sub renderStiffeners(ByRef block As sSimpleBlock, ByRef renderer As SectionRenderer, ByRef origin As sVertexType, topLength As Double, bottomLength As Double,
                                stiffenerWidth As Double, plateThickness As Double, length As Double, startWidth As Double, endWidth As Double, layerName As String)


        ' Draws two stiffener plates across the section and two side gussets at its edges, all
        ' starting at origin.Y. Negative topLength, bottomLength and length, as passed for the end
        ' plate, mirror the drawing downward.
        Dim fromTopPlateBottomValue As Double = origin.Y
        Dim StartOffsetSection As Double = origin.X
        Dim totalPlateHeight As Double = topLength + bottomLength

        ' Stiffener 0 and stiffener 1 are offset from origin.X by resource fractions of
        ' startWidth; each is a plateThickness-wide rectangle over the full plate height, with a
        ' dashed line across it at topLength.
        For stiffenerIndex As Integer = 0 To 1
            Dim stiffenerX As Double = StartOffsetSection - startWidth / BinaryResources.GetDouble(93) + stiffenerIndex * startWidth / BinaryResources.GetDouble(15)
            block.addRectangle(stiffenerX - plateThickness / 2, fromTopPlateBottomValue, plateThickness, totalPlateHeight, layerName)
            block.addEntity(New slineType(stiffenerX - plateThickness / 2, fromTopPlateBottomValue + topLength, stiffenerX + plateThickness / 2, fromTopPlateBottomValue + topLength, "Stiffener", "DASHED"), False).layer = layerName
        Next
        '###############################################################
        Dim XchangeToDistFromBot As Double = totalPlateHeight * (endWidth - startWidth) / length
        '###############################################################

        Dim PrimoPUnto As New sVertexType(StartOffsetSection - startWidth / 2, fromTopPlateBottomValue)
        Dim secondoPUnto As New sVertexType(StartOffsetSection - startWidth / 2 - stiffenerWidth, fromTopPlateBottomValue)
        Dim TerzoPuntoOC As New sVertexType(StartOffsetSection - startWidth / 2 - stiffenerWidth, fromTopPlateBottomValue + topLength)
        Dim QuartoPUnto As New sVertexType(StartOffsetSection - startWidth / 2 - XchangeToDistFromBot / 2, fromTopPlateBottomValue + (totalPlateHeight))


        Dim Plinea As New sPolylineType(layerName, "DASHED")
        Plinea.addVertex(PrimoPUnto)
        Plinea.addVertex(secondoPUnto)
        Plinea.addVertex(TerzoPuntoOC)
        Plinea.addVertex(QuartoPUnto)
        Plinea.closed = True
        block.addEntity(Plinea, False)

        '################################################################
        Dim PrimoPUntoB As New sVertexType(StartOffsetSection + startWidth / 2, fromTopPlateBottomValue)
        Dim secondoPUntoB As New sVertexType(StartOffsetSection + startWidth / 2 + stiffenerWidth, fromTopPlateBottomValue)
        Dim TerzoPuntoOCB As New sVertexType(StartOffsetSection + startWidth / 2 + stiffenerWidth, fromTopPlateBottomValue + topLength)
        Dim QuartoPUntoB As New sVertexType(StartOffsetSection + startWidth / 2 + XchangeToDistFromBot / 2, fromTopPlateBottomValue + (totalPlateHeight))


        Dim PlineaB As New sPolylineType(layerName, "DASHED")
        PlineaB.addVertex(PrimoPUntoB)
        PlineaB.addVertex(secondoPUntoB)
        PlineaB.addVertex(TerzoPuntoOCB)
        PlineaB.addVertex(QuartoPUntoB)
        PlineaB.closed = True
        block.addEntity(PlineaB, False)


    End Sub


    '*********************************************************************************************************************

    '*********************************************************************************************************************
    '*********************************************************************************************************************
    ''' <summary>
    ''' Draws one strut transition into the block: a taper Length long along +Y from the given
    ''' point, centred on its X, Dstart wide at the transition's start and Dend wide at its end.
    ''' Left transitions run from the strut's start, so their start is at the bottom; right
    ''' ones are listed from the strut's end, so their start is at the top.
    ''' </summary>
    Friend Sub renderTransition(ByRef block As sSimpleBlock, ByRef renderer As SectionRenderer, ByVal basePoint As sVertexType, ByVal transition As StrutModel.StrutTransition, ByVal isRight As Boolean, ByVal layerName As String)
        Dim Dbottom As Double = renderer.convDXtoBig(transition.Dstart)
        Dim Dtop As Double = renderer.convDXtoBig(transition.Dend)
        If isRight Then
            Dbottom = renderer.convDXtoBig(transition.Dend)
            Dtop = renderer.convDXtoBig(transition.Dstart)
        End If
        ' The bottom edge is at basePoint.Y and the top edge Length higher; the four vertices go
        ' once round the trapezoid, and closing the polyline joins the last vertex to the first.
        Dim yTop As Double = basePoint.Y + transition.Length
        Dim outline As New sPolylineType(layerName)
        outline.addVertex(New sVertexType(basePoint.X - Dbottom / 2, basePoint.Y))
        outline.addVertex(New sVertexType(basePoint.X + Dbottom / 2, basePoint.Y))
        outline.addVertex(New sVertexType(basePoint.X + Dtop / 2, yTop))
        outline.addVertex(New sVertexType(basePoint.X - Dtop / 2, yTop))
        outline.closed = True
        block.addEntity(outline)
    End Sub

    ''' <summary>
    ''' Builds a connector block around (0,0), optionally rotates it by 180, and only then moves it
    ''' to position. isStart chooses between a plate with a shaped lug outline and a plate with
    ''' interleaved rectangles.
    ''' </summary>
    Friend Function renderConnectorBlock(ByRef position As sVertexType, ByRef renderer As SectionRenderer, ByRef connector As StrutModel.StrutConnector2, ByRef plate As StrutModel.StrutPlate,
                                         ByVal connectionLength As Double, ByVal isStart As Boolean, rotate As Boolean, ByVal layerName As String) As sSimpleBlock
        Dim offsetAtTOP As Double = 0
        Dim offsetAtLeft As Double = 0
        Dim thisOriginBlock As New sVertexType(0, 0, 0)

        'dimensions of block
        Dim thisheightConnector As Double
        Dim thisplateThickness As Double
        Dim thickB As Double = BinaryResources.GetDouble(2)

        ' The lug width comes from the connector's Depth, while the plate depth and thickness come
        ' from the plate.
        Dim DistanceRings As Double = renderer.convDXtoBig(connector.Depth)


        thisheightConnector = renderer.convDXtoBig(plate.PlateDepth)
        thisplateThickness = renderer.convDXtoBig(plate.Tplate)

        ' The sizes of the rectangles and of the lug scale with connectionLength through resource
        ' factors, not with the plate.
        Dim thistotalHeight As Double = connectionLength * BinaryResources.GetDouble(16)
        Dim thisrealHeight As Double = connectionLength * thickB

        Dim thisBlock As New sSimpleBlock(layerName, "Block_Connector")

        ' The start layout draws the plate as an extruded line of half the plate depth, then a
        ' closed six-point lug whose sides narrow toward thisrealHeight.
        If isStart = True Then     'START
            Dim ppPlate1 As sVertexType = thisOriginBlock.themA_deg(90, thisheightConnector / 2)
            Dim ppPlate2 As sVertexType = thisOriginBlock.themA_deg(BinaryResources.GetDouble(197), thisheightConnector / 2)

            Dim pLinea As sPolylineType = New slineType(ppPlate1, ppPlate2, layerName, "Block_Connector").extrude(thisplateThickness, False, False)

            thisBlock.addEntity(pLinea, False)

            Dim plinea2 As New sPolylineType(layerName, "Block_Connector")
            plinea2.addVertex(New sVertexType(DistanceRings / 2, thisplateThickness))
            plinea2.addVertex(New sVertexType(DistanceRings / 2, thisrealHeight * BinaryResources.GetDouble(2)))
            plinea2.addVertex(New sVertexType(DistanceRings / BinaryResources.GetDouble(15), thisrealHeight))
            plinea2.addVertex(New sVertexType(-DistanceRings / BinaryResources.GetDouble(15), thisrealHeight))
            plinea2.addVertex(New sVertexType(-DistanceRings / 2, thisrealHeight * BinaryResources.GetDouble(2)))
            plinea2.addVertex(New sVertexType(-DistanceRings / 2, thisplateThickness))

            plinea2.closed = True
            thisBlock.addEntity(plinea2, False)

        Else

            ' The other layout draws a plate rectangle, then Npl_Start rectangles on the plate
            ' side and Npl_Strut rectangles at the far end of the connection length, alternating
            ' at a pitch of two widths. Example: width 1 and two of each give offleft -1,
            ' plate-side rectangles at x -1.5 and 0.5, and far-side ones at -0.5 and 1.5. A count
            ' of 0 skips that row.
            Dim SNB As Integer = connector.Npl_Start
            Dim sSNB As Integer = connector.Npl_Strut
            Dim offleft As Double = -((2 * SNB - 1) / 2) * thistotalHeight + thistotalHeight / 2

            thisBlock.addRectangle(offsetAtLeft - thisheightConnector / 2, offsetAtTOP, thisheightConnector, thisplateThickness, layerName)

            For COUNTER1 As Integer = 0 To SNB - 1
                thisBlock.addRectangle(offleft - thistotalHeight / 2 + COUNTER1 * 2 * thistotalHeight, offsetAtTOP + thisplateThickness, thistotalHeight, thisrealHeight - thisplateThickness, layerName)

            Next

            For COUNTER1 As Integer = 0 To sSNB - 1
                thisBlock.addRectangle(offleft + thistotalHeight / 2 + COUNTER1 * 2 * thistotalHeight, offsetAtTOP + connectionLength - thisrealHeight, thistotalHeight, thisrealHeight, layerName)

            Next
        End If

        ' The rotation is applied before the block is moved to position.
        If rotate = True Then
            thisBlock.rotateAll(180)
        End If
        thisBlock.moveAll(position.X, position.Y, position.Z)


        Return thisBlock
    End Function
    '*********************************************************************************************************************

    '*********************************************************************************************************************
    '*********************************************************************************************************************
    Friend Sub renderWale(ByRef entities As classEntitiesCollection, ByRef waler As BeamDesignHelpers.LoadRecord, ByRef renderer As SectionRenderer, originX As Double,
                              originY As Double, angle As Double, layerName As String, ByRef jackBeams As List(Of BeamJackModule.JackBeam))

        '*********************************************************************************************************************
        Dim thisSectionWaler As WaleSectionModule.WaleSection
        ' Draws a waler cross-section at (originX, originY) turned by angle. The profile, beam
        ' count, channel flag and clearance come from the jack beam list when WalerSectionType is
        ' 1, or from the project's layer items when it is 0. The shape code then picks between
        ' steel profiles placed in pairs about the origin and a single hatched rectangle.
        Dim Waleprofilo As SectionRenderer2 = Nothing


        Dim nBeamsToRot As Integer
        Dim isChan As Boolean
        Dim Gsl As SectionModule.ConcreteSection = Nothing

        Dim IndexGsl As Integer

        Dim tclear As Double

        Select Case waler.WalerSectionType
            Case 1
                ' Type 1 walers take their profile from LayerItems only when the support type
                ' equals a resource code; the channel flag, beam count and clearance still come
                ' from the jack beam at the same index, so that index must be valid in both lists.
                If Me.Support.Type = BinaryResources.GetInt(17) Then
                    thisSectionWaler = renderer.Project.LayerItems(waler.Index)
                    Waleprofilo = New SectionRenderer2(thisSectionWaler.BM)
                Else
                    Waleprofilo = New SectionRenderer2(jackBeams(waler.Index).PrimaryBeam)
                End If

                If jackBeams(waler.Index).PrimaryBeam.Type = BinaryResources.GetInt(2) Then
                    isChan = True
                End If

                nBeamsToRot = 1

                If jackBeams(waler.Index).UseMultipleBeams = True Then
                    nBeamsToRot = jackBeams(waler.Index).nBeams
                End If

                IndexGsl = 0 'the variable is not set by choice, but it comes from previous development
                tclear = jackBeams(waler.Index).Cclear
            Case 0
                thisSectionWaler = renderer.Project.LayerItems(waler.Index)
                Waleprofilo = New SectionRenderer2(thisSectionWaler.BM)
                nBeamsToRot = thisSectionWaler.nBeams
                isChan = thisSectionWaler.IsChannel
                Gsl = thisSectionWaler.SL
                IndexGsl = thisSectionWaler.Type
                tclear = renderer.convDXtoBig(thisSectionWaler.Cclear)
            Case 2

        End Select


        Select Case IndexGsl
            Case 0

                ' The pitch between profiles is the flange width plus the clearance. Channels are
                ' drawn back to back, with the second member of each pair turned a further 180.
                Dim XtubLEN As Double = renderer.convDXtoBig(Waleprofilo.Section.bf) + tclear
                Dim AngleROTATEBROP As Double = angle
                Dim iterazDisp As Integer = 1

                If isChan = True Then
                    iterazDisp = CInt(renderer.convDXtoBig(Waleprofilo.Section.bf / 2))
                    AngleROTATEBROP = angle + 180
                End If


                ' With an even count, pairs sit either side of the origin and none sits on it, and
                ' each pair beyond the first is pulled in by i times iterazDisp over 2. Example: 4
                ' beams, pitch 10 and iterazDisp 1 put the pairs at 5 and 14. A count of 0 draws
                ' nothing.
                If nBeamsToRot Mod 2 = 0 Then
                    'per n puntoni pari, il centro non è in mezzo ma entrambi traslati del cc
                    For i = 0 To nBeamsToRot - 2 Step 2
                        Dim _x3 As Double = (XtubLEN) / 2 + XtubLEN * i / 2 - (i * iterazDisp) / 2
                        Dim pSopra As sVertexType = New sVertexType(originX, originY).themA_deg(angle + 90, -_x3)
                        Dim pSotto As sVertexType = New sVertexType(originX, originY).themA_deg(angle - 90, -_x3)

                        Waleprofilo.renderSection(entities, renderer, pSopra.X, pSopra.Y, angle, layerName)
                        Waleprofilo.renderSection(entities, renderer, pSotto.X, pSotto.Y, AngleROTATEBROP, layerName)

                    Next

                Else 'PUNTONI DISPARI
                    ' With an odd count, one profile sits on the origin and the pairs sit (i + 1)
                    ' / 2 pitches either side. Example: 3 beams at pitch 10 give the centre plus a
                    ' pair at 10, and 1 beam gives the centre only.
                    Waleprofilo.renderSection(entities, renderer, originX, originY, angle, layerName)
                    For i = 1 To nBeamsToRot - 2 Step 2

                        Dim _x3 As Double = (XtubLEN) / 2 + XtubLEN * i / 2
                        Dim pSopra As sVertexType = New sVertexType(originX, originY).themA_deg(angle + 90, -_x3)
                        Dim pSotto As sVertexType = New sVertexType(originX, originY).themA_deg(angle - 90, -_x3)

                        Waleprofilo.renderSection(entities, renderer, pSopra.X, pSopra.Y, angle, layerName)
                        Waleprofilo.renderSection(entities, renderer, pSotto.X, pSotto.Y, AngleROTATEBROP, layerName)

                    Next
                End If

            ' Shape code 1 draws a hatched rectangle FlangeWidth wide and Height deep, centred on
            ' the origin, with its depth along angle. It reads Gsl, which only the type 0 waler
            ' branch assigns.
            Case 1



                Dim HeightBeam As Double = renderer.convDXtoBig(Gsl.Height)
                Dim WidthBeam As Double = renderer.convDXtoBig(Gsl.FlangeWidth)


                Dim ind_vert As sVertexType = New sVertexType(originX, originY).themA_deg(angle, HeightBeam / 2)

                Dim p2 As sVertexType = ind_vert.themA_deg(angle + 90, WidthBeam / 2)
                Dim p3 As sVertexType = ind_vert.themA_deg(angle - 90, WidthBeam / 2)

                Dim thisHatch As New sHatchType(layerName, "ANSI31")

                thisHatch.addVertex(p2)
                thisHatch.addVertex(p2.themA_deg(angle + 180, HeightBeam))
                thisHatch.addVertex(p3.themA_deg(angle + 180, HeightBeam))
                thisHatch.addVertex(p3)
                thisHatch.ShowBorder = True
                thisHatch._patternName = "ANSI31"

                thisHatch.closed = True
                thisHatch._associative = True
                thisHatch._patternFileName = "acad.pat"
                thisHatch._solidFill = False
                thisHatch._patternScale = BinaryResources.GetDouble(9)
                entities.addHatch(thisHatch)

                ' A waler drawn on any layer other than the active support layer has the HONEY
                ' pattern set on its hatch.
                If layerName <> renderer._activeSupportLayer Then
                    thisHatch._patternName = "HONEY"
                End If

            Case Else

        End Select

        '*******************************************************************************************
    End Sub
    '*********************************************************************************************************************

    '*********************************************************************************************************************
    '*********************************************************************************************************************
    Friend Sub renderWaleSupport(ByRef entities As classEntitiesCollection, ByRef waleSupport As BeamDesignHelpers.WalerSupport, ByRef renderer As SectionRenderer, originX As Double,
                                 originY As Double, angle As Double, layerName As String, ByRef jackBeams As List(Of BeamJackModule.JackBeam))

        '*********************************************************************************************************************
        Dim thisSectionWaler As WaleSectionModule.WaleSection
        ' Places profiles by the same rules as renderWale, but takes its data from a wale support
        ' entry: UseHydraulicWalers selects the jack beam at SectionIndex, and otherwise the layer
        ' item at SectionIndex is used, whose beam count applies only when UseMultipleBeams is
        ' set.
        Dim Waleprofilo As SectionRenderer2


        Dim nBeamsToRot As Integer
        Dim isChan As Boolean
        Dim Gsl As SectionModule.ConcreteSection = Nothing

        Dim IndexGsl As Integer

        Dim tclear As Double

        ' For hydraulic walers, the channel flag, beam count and clearance all come from the jack
        ' beam at SectionIndex, and the shape code is fixed at 0, so the profiles are always
        ' placed in pairs.
        If waleSupport.UseHydraulicWalers Then
            Waleprofilo = New SectionRenderer2(jackBeams(waleSupport.SectionIndex).PrimaryBeam)

            If jackBeams(waleSupport.SectionIndex).PrimaryBeam.Type = BinaryResources.GetInt(2) Then
                isChan = True
            End If

            nBeamsToRot = 1

            If jackBeams(waleSupport.SectionIndex).UseMultipleBeams = True Then
                nBeamsToRot = jackBeams(waleSupport.SectionIndex).nBeams
            End If

            IndexGsl = 0
            tclear = jackBeams(waleSupport.SectionIndex).Cclear
        Else

            thisSectionWaler = renderer.Project.LayerItems(waleSupport.SectionIndex)
            Waleprofilo = New SectionRenderer2(thisSectionWaler.BM)
            If thisSectionWaler.UseMultipleBeams = True Then
                nBeamsToRot = thisSectionWaler.nBeams
            Else
                nBeamsToRot = 1
            End If

            isChan = thisSectionWaler.IsChannel
            Gsl = thisSectionWaler.SL
            IndexGsl = thisSectionWaler.Type


            tclear = renderer.convDXtoBig(thisSectionWaler.Cclear)
        End If

        ' The placement of profiles for shape code 0 matches renderWale, including the even and
        ' odd pair spacing.
        Select Case IndexGsl
            Case 0

                Dim XtubLEN As Double = renderer.convDXtoBig(Waleprofilo.Section.bf) + tclear
                Dim AngleROTATEBROP As Double = angle
                Dim iterazDisp As Integer = 1

                If isChan = True Then
                    iterazDisp = CInt(renderer.convDXtoBig(Waleprofilo.Section.bf / 2))
                    AngleROTATEBROP = angle + 180
                End If


                If nBeamsToRot Mod 2 = 0 Then
                    'per n puntoni pari, il centro non è in mezzo ma entrambi traslati del cc
                    For i = 0 To nBeamsToRot - 2 Step 2
                        Dim _x3 As Double = (XtubLEN) / 2 + XtubLEN * i / 2 - (i * iterazDisp) / 2
                        Dim pSopra As sVertexType = New sVertexType(originX, originY).themA_deg(angle + 90, -_x3)
                        Dim pSotto As sVertexType = New sVertexType(originX, originY).themA_deg(angle - 90, -_x3)

                        Waleprofilo.renderSection(entities, renderer, pSopra.X, pSopra.Y, angle, layerName)
                        Waleprofilo.renderSection(entities, renderer, pSotto.X, pSotto.Y, AngleROTATEBROP, layerName)

                    Next

                Else 'PUNTONI DISPARI
                    Waleprofilo.renderSection(entities, renderer, originX, originY, angle, layerName)
                    For i = 1 To nBeamsToRot - 2 Step 2

                        Dim _x3 As Double = (XtubLEN) / 2 + XtubLEN * i / 2
                        Dim pSopra As sVertexType = New sVertexType(originX, originY).themA_deg(angle + 90, -_x3)
                        Dim pSotto As sVertexType = New sVertexType(originX, originY).themA_deg(angle - 90, -_x3)

                        Waleprofilo.renderSection(entities, renderer, pSopra.X, pSopra.Y, angle, layerName)
                        Waleprofilo.renderSection(entities, renderer, pSotto.X, pSotto.Y, AngleROTATEBROP, layerName)

                    Next
                End If

            ' The rectangle variant uses the LINEDXU pattern from its own pattern file, and
            ' LINEDXD when it is drawn on a layer other than the active support layer.
            Case 1
                Dim HeightBeam As Double = renderer.convDXtoBig(Gsl.Height)
                Dim WidthBeam As Double = renderer.convDXtoBig(Gsl.FlangeWidth)


                Dim ind_vert As sVertexType = New sVertexType(originX, originY).themA_deg(angle, HeightBeam / 2)

                Dim p2 As sVertexType = ind_vert.themA_deg(angle + 90, WidthBeam / 2)
                Dim p3 As sVertexType = ind_vert.themA_deg(angle - 90, WidthBeam / 2)

                Dim thisHatch As New sHatchType(layerName, "LINEDXU")

                thisHatch.addVertex(p2)
                thisHatch.addVertex(p2.themA_deg(angle + 180, HeightBeam))
                thisHatch.addVertex(p3.themA_deg(angle + 180, HeightBeam))
                thisHatch.addVertex(p3)

                thisHatch.ShowBorder = True
                thisHatch._patternName = "LINEDXU"
                thisHatch.closed = True
                thisHatch._associative = True
                thisHatch._patternFileName = "acadiso.pat"
                thisHatch._solidFill = False
                thisHatch._patternScale = BinaryResources.GetDouble(9)

                entities.addHatch(thisHatch)
                If layerName <> renderer._activeSupportLayer Then
                    thisHatch._patternName = "LINEDXD"
                End If

            Case Else

        End Select

        '*******************************************************************************************
    End Sub

    '*********************************************************************************************************************
End Class
