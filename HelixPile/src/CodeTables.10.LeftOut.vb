Imports Microsoft.VisualBasic.CompilerServices

Partial Module CodeTables

    Partial Public Class PileModel

        ''' <summary>
        ''' Draws one pile's side view on canvas. First each section is drawn as a filled four-sided
        ''' outline along the pile axis, then fin plates and optional flanges, then an optional bell
        ''' at the base. World positions become pixels through settings' axis start, direction and
        ''' scale, offset by originX and originY. Nothing is drawn unless IsActive(pileIndex) is
        ''' True. sectionObjects is indexed by each section's NonHelicalIndex and called late-bound,
        ''' so its items must provide the TubificationPileSoil overloads used and the property read
        ''' by name when choosing the fill.
        ''' </summary>
        Public Sub drawNH(ByRef canvas As Graphics, ByRef sectionObjects As List(Of Object), pileIndex As Integer, originX As Integer, originY As Integer, ByRef settings As GraphDrawing2.GraphSettings, project As ProjectInfoHelper.ProjectInfo2, ByRef useTransparency As Boolean, ByRef alpha As Integer, ByRef highlight As Boolean, ByRef highlightAlpha As Integer, ByRef labelFont As Font, Optional ByVal useSectionList As Boolean = False, Optional ByRef useTopOffset As Boolean = False, Optional ByRef topOffset As Double = 0, Optional ByRef extraValue1 As Double = 0, Optional ByRef extraValue2 As Double = 0)
            ' Only its colour is used, as the colour of finPen. Section and bell outlines use
            ' Pens.DarkGray.
            Dim borderPen As Pen = New Pen(Color.DimGray)
            ' Widths and the bell diameter are scaled by scaleX, even for their Y offsets. Only
            ' axis positions use scaleY, so unequal scales stretch positions but not widths.
            Dim scaleX, scaleY As Double
            scaleX = settings.XScale
            scaleY = settings.YScale


            Dim dirX, dirY, topX, topY, bottomX, bottomY As Integer
            Dim axisStartX, axisStartY As Double
            ' With ReverseXAxis set, dirX is -1 and distances are measured from Xmax, so larger
            ' world X moves left. For example, Xmax 20, scaleX 10, originX 50 and world X 18 give
            ' 50 + (18-20)*(-1)*10 = 70. Otherwise dirX comes from a resource value and
            ' measurement starts at Xmin.
            If settings.ReverseXAxis = False Then
                dirX = BinaryResources.GetInt(0)
                axisStartX = settings.Xmin
            Else
                dirX = -1
                axisStartX = settings.Xmax
            End If
            ' DrawCurve sets the vertical direction in the same way. When it is True, dirY is -1
            ' and distances are measured from Ymax; otherwise they are measured from Ymin.
            If settings.DrawCurve = False Then
                dirY = BinaryResources.GetInt(0)
                axisStartY = settings.Ymin
            Else
                dirY = -1
                axisStartY = settings.Ymax
            End If
            Dim segment As Integer
            Dim topLeft, bottomLeft, topRight, bottomRight, baseLeft, baseRight As Drawing.PointF
            Dim fillBrush As Drawing2D.LinearGradientBrush
            Dim path As Drawing2D.GraphicsPath
            If IsActive(pileIndex) Then
                ' One path object is reused for every section and for the bell. It is reset before
                ' each shape is built.
                path = New Drawing2D.GraphicsPath
                ' Collects position-along-pile and diameter pairs for each section. The fin node
                ' generators read it later, so it must be complete before the fin loop.
                Dim profileNodes As New List(Of SlabReinforcement.SlabPoint)
                Dim lastIndex As Integer = Sections.Count
                ' The bounds and step come from resource values, with Sections.Count as the upper
                ' bound. Each section is addressed as segment minus a resource integer, and that
                ' result is also stored in the Single sectionIndex.
                For segment = BinaryResources.GetInt(0) To lastIndex Step BinaryResources.GetInt(0)
                    Dim startOffset As Double
                    Dim sectionIndex As Single
                    Dim topWidth, bottomWidth As Single
                    Dim topDiameter, bottomDiameter As Double
                    ' startOffset defaults to a resource value. It is replaced by topOffset *
                    ' project.Span only when segment is 0 and useTopOffset is True, which shifts
                    ' the top end of the first section.
                    startOffset = BinaryResources.GetDouble(8)
                    If segment = 0 Then
                        If useTopOffset Then
                            startOffset = topOffset * project.Span
                        End If
                    End If
                    ' Top centre point: (CoordX, CoordZ) is moved along the pile by LowerBound
                    ' less startOffset. X is projected with Cos of the scaled Angle times Cos of
                    ' the scaled AnglePlan, and Z with Sin of the scaled Angle. The result is made
                    ' relative to the axis start, then direction and scale are applied. topX and
                    ' the other points are Integer, so the Double result is rounded to a whole
                    ' pixel.
                    topX = originX + (CoordX - (Sections(segment - BinaryResources.GetInt(0)).LowerBound - startOffset) * Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * Math.Cos(AnglePlan / BinaryResources.GetDouble(719) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10)) - axisStartX) * dirX * scaleX
                    topY = originY + (CoordZ - (Sections(segment - BinaryResources.GetInt(0)).LowerBound - startOffset) * Math.Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - axisStartY) * dirY * scaleY
                    ' The bottom centre uses UpperBound with no startOffset, so the offset moves
                    ' only the top end.
                    bottomX = originX + (CoordX - Sections(segment - BinaryResources.GetInt(0)).UpperBound * Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * Math.Cos(AnglePlan / BinaryResources.GetDouble(719) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10)) - axisStartX) * dirX * scaleX
                    bottomY = originY + (CoordZ - Sections(segment - BinaryResources.GetInt(0)).UpperBound * Math.Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - axisStartY) * dirY * scaleY
                    sectionIndex = segment - BinaryResources.GetInt(0)
                    ' A section with IsTampered set gets different top and bottom widths. The top
                    ' comes from the TubificationPileSoil overload that takes PreviousSection, the
                    ' bottom from the plain overload. useSectionList switches to the overloads
                    ' that also receive sectionObjects.
                    If Sections(sectionIndex).IsTampered = True Then
                        If useSectionList = True Then
                            ' Diameters are the returned value times project.Span, in world units,
                            ' and feed profileNodes. Widths multiply that by scaleX and pass it,
                            ' with a resource integer, to a Math member named by a decoded string.
                            ' The result is stored in a Single.
                            topDiameter = sectionObjects(Sections(sectionIndex).NonHelicalIndex).TubificationPileSoil(sectionObjects, BinaryResources.GetInt(1), Sections(sectionIndex).PreviousSection, BinaryResources.GetInt(0) <> 0) * project.Span
                            bottomDiameter = sectionObjects(Sections(sectionIndex).NonHelicalIndex).TubificationPileSoil(sectionObjects) * project.Span
                            topWidth = NewLateBinding.LateGet(Nothing, GetType(Math), TextDecoder.Decode("", 61195), New Object() {sectionObjects(Sections(sectionIndex).NonHelicalIndex).TubificationPileSoil(sectionObjects, BinaryResources.GetInt(1), Sections(sectionIndex).PreviousSection, BinaryResources.GetInt(0) <> 0) * project.Span * scaleX, BinaryResources.GetInt(3)}, Nothing, Nothing, Nothing)
                            bottomWidth = NewLateBinding.LateGet(Nothing, GetType(Math), TextDecoder.Decode("", 61195), New Object() {sectionObjects(Sections(sectionIndex).NonHelicalIndex).TubificationPileSoil(sectionObjects) * project.Span * scaleX, BinaryResources.GetInt(3)}, Nothing, Nothing, Nothing)
                        Else
                            topDiameter = sectionObjects(Sections(sectionIndex).NonHelicalIndex).TubificationPileSoil(BinaryResources.GetInt(1), Sections(sectionIndex).PreviousSection, BinaryResources.GetInt(0) <> 0) * project.Span
                            bottomDiameter = sectionObjects(Sections(sectionIndex).NonHelicalIndex).TubificationPileSoil() * project.Span
                            topWidth = NewLateBinding.LateGet(Nothing, GetType(Math), TextDecoder.Decode("", 61195), New Object() {sectionObjects(Sections(sectionIndex).NonHelicalIndex).TubificationPileSoil(BinaryResources.GetInt(1), Sections(sectionIndex).PreviousSection, BinaryResources.GetInt(0) <> 0) * project.Span * scaleX, BinaryResources.GetInt(3)}, Nothing, Nothing, Nothing)
                            bottomWidth = NewLateBinding.LateGet(Nothing, GetType(Math), TextDecoder.Decode("", 61195), New Object() {sectionObjects(Sections(sectionIndex).NonHelicalIndex).TubificationPileSoil() * project.Span * scaleX, BinaryResources.GetInt(3)}, Nothing, Nothing, Nothing)
                        End If
                    Else
                        ' Otherwise one width and one diameter serve both ends, so the outline has
                        ' parallel sides.
                        topWidth = NewLateBinding.LateGet(Nothing, GetType(Math), TextDecoder.Decode("", 61195), New Object() {sectionObjects(Sections(sectionIndex).NonHelicalIndex).TubificationPileSoil() * project.Span * scaleX, BinaryResources.GetInt(3)}, Nothing, Nothing, Nothing)
                        bottomWidth = topWidth
                        topDiameter = sectionObjects(Sections(sectionIndex).NonHelicalIndex).TubificationPileSoil() * project.Span
                        bottomDiameter = topDiameter
                    End If

                    ' The first segment adds two nodes: one at a resource position with
                    ' topDiameter, and one at UpperBound with bottomDiameter. Later segments add a
                    ' node at UpperBound. A section without IsTampered first adds a node at the
                    ' previous section's UpperBound plus a resource offset, carrying the new
                    ' diameter, so a constant section has points near both ends.
                    If segment = BinaryResources.GetInt(0) Then
                        profileNodes.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = topDiameter})
                        profileNodes.Add(New SlabReinforcement.SlabPoint With {.X = Sections(sectionIndex).UpperBound, .Y = bottomDiameter})
                    Else
                        If segment > BinaryResources.GetInt(0) Then
                            If Sections(sectionIndex).IsTampered = False Then
                                profileNodes.Add(New SlabReinforcement.SlabPoint With {.X = Sections(sectionIndex - BinaryResources.GetFloat(0)).UpperBound + BinaryResources.GetDouble(426), .Y = bottomDiameter})
                            End If
                        End If
                        profileNodes.Add(New SlabReinforcement.SlabPoint With {.X = Sections(sectionIndex).UpperBound, .Y = bottomDiameter})
                    End If
                    ' Each corner is its centre point moved by the width divided by a resource
                    ' value. X moves by the Sin term; Y moves by the Cos term times the plan Cos.
                    ' Left corners subtract and right corners add.
                    topLeft.X = topX - topWidth * Math.Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11)
                    topLeft.Y = topY - topWidth * Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11) * Math.Cos(AnglePlan / BinaryResources.GetDouble(719) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10))
                    topRight.X = topX + topWidth * Math.Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11)
                    topRight.Y = topY + topWidth * Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11) * Math.Cos(AnglePlan / BinaryResources.GetDouble(719) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10))
                    bottomLeft.X = bottomX - bottomWidth * Math.Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11)
                    bottomLeft.Y = bottomY - bottomWidth * Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11) * Math.Cos(AnglePlan / BinaryResources.GetDouble(719) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10))
                    bottomRight.X = bottomX + bottomWidth * Math.Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11)
                    bottomRight.Y = bottomY + bottomWidth * Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11) * Math.Cos(AnglePlan / BinaryResources.GetDouble(719) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10))
                    ' The outline runs topLeft, topRight, bottomRight, bottomLeft. CloseFigure
                    ' adds the last edge back to topLeft.
                    path.Reset()
                    path.AddLine(topLeft, topRight)
                    path.AddLine(topRight, bottomRight)
                    path.AddLine(bottomRight, bottomLeft)
                    path.CloseFigure()

                    Dim gradientStart, gradientEnd As Drawing.PointF
                    ' The gradient runs from the smaller left X to the larger right X. When
                    ' AnglePlan equals the resource value, both Y ends take bottomRight.Y, which
                    ' gives a purely horizontal gradient.
                    gradientStart.X = Math.Min(topLeft.X, bottomLeft.X)
                    If Not AnglePlan = BinaryResources.GetDouble(8) Then
                        gradientStart.Y = Math.Min(topLeft.Y, bottomLeft.Y)
                    Else
                        gradientStart.Y = bottomRight.Y
                    End If
                    gradientEnd.X = Math.Max(topRight.X, bottomRight.X)
                    If Not AnglePlan = BinaryResources.GetDouble(8) Then
                        gradientEnd.Y = Math.Max(topRight.Y, bottomRight.Y)
                    Else
                        gradientEnd.Y = bottomRight.Y
                    End If


                    ' The fill depends on a property read by name from the section's object and
                    ' compared with resource integers. One value gives DimGray to DarkGray and
                    ' another gives DarkGray to White. A third gives a SaddleBrown to SandyBrown
                    ' gradient across whichever edge, top or bottom, has its left corner further
                    ' left.
                    If CallByName(sectionObjects(Sections(sectionIndex).NonHelicalIndex), TextDecoder.Decode("", 59705), CallType.Get) = BinaryResources.GetInt(1) Then
                        fillBrush = New Drawing2D.LinearGradientBrush(gradientStart, gradientEnd, Color.DimGray, Color.DarkGray)
                    Else
                        If CallByName(sectionObjects(Sections(sectionIndex).NonHelicalIndex), TextDecoder.Decode("", 59705), CallType.Get) = BinaryResources.GetInt(0) Then
                            fillBrush = New Drawing2D.LinearGradientBrush(gradientStart, gradientEnd, Color.DarkGray, Color.White)
                        Else
                            If CallByName(sectionObjects(Sections(sectionIndex).NonHelicalIndex), TextDecoder.Decode("", 59705), CallType.Get) = BinaryResources.GetInt(3) Then
                                If topLeft.X < bottomLeft.X Then
                                    fillBrush = New Drawing2D.LinearGradientBrush(topLeft, topRight, Color.SaddleBrown, Color.SandyBrown)
                                Else
                                    fillBrush = New Drawing2D.LinearGradientBrush(bottomLeft, bottomRight, Color.SaddleBrown, Color.SandyBrown)
                                End If
                            End If
                        End If
                    End If
                    ' Each section is filled and outlined before the next one, so later sections
                    ' paint over earlier ones where they overlap.
                    canvas.FillPath(fillBrush, path)
                    canvas.DrawPath(Pens.DarkGray, path)

                Next
                ' Fins are drawn only when MyFins.Count exceeds a resource value. Each fin's
                ' configuration is found by tag in CountryLookup.Project3D.PileFinConfigs. A fin
                ' is skipped when that index or its start position falls below a resource
                ' threshold.
                If MyFins.Count > BinaryResources.GetInt(1) Then
                    Dim pileLength As Double = GetLength()
                    For Each fin As PileFinModule.PileFinArrangement In MyFins
                        Dim configIndex As Integer = PileFinModule.PileFinConfiguration.ReturnIndexFromTag(CountryLookup.Project3D.PileFinConfigs, fin.ConfigTag)
                        If configIndex >= BinaryResources.GetInt(1) Then
                            Dim finStart As Double = fin.GetLstart(pileLength, BinaryResources.GetDouble(8))
                            If finStart >= BinaryResources.GetDouble(8) Then
                                Dim finConfig As PileFinModule.PileFinConfiguration = CountryLookup.Project3D.PileFinConfigs(configIndex)
                                Dim finPen As Pen = New Pen(borderPen.Color)
                                finPen.Width = BinaryResources.GetFloat(0)
                                ' The plate step is a resource value divided by NPLATES. The
                                ' starting angle adds one step and THETA_DEG in radians, and the
                                ' loop adds another step before each plate. The first plate
                                ' therefore sits two steps past the base, plus theta. An NPLATES
                                ' of 0 makes the Double division give Infinity or NaN.
                                Dim plateStep As Double = BinaryResources.GetDouble(397) / finConfig.NPLATES
                                Dim plateAngle As Double = BinaryResources.GetDouble(397) + plateStep + GeometryHelpers.ToRadians(fin.THETA_DEG)
                                Dim finBrush As SolidBrush = New SolidBrush(Color.DarkSlateGray)
                                ' With useTransparency, the fin fill takes alpha as its
                                ' transparency. The outline pen stays opaque.
                                If useTransparency Then
                                    finBrush.Color = Color.FromArgb(alpha, Color.DarkSlateGray)
                                End If
                                For plate As Integer = BinaryResources.GetInt(0) To finConfig.NPLATES Step BinaryResources.GetInt(0)
                                    plateAngle += plateStep
                                    ' The loop ends early once the plate angle, rounded to a
                                    ' resource-given number of digits, drops below a resource
                                    ' value.
                                    If Math.Round(plateAngle, BinaryResources.GetInt(2)) < BinaryResources.GetDouble(10) Then Exit For
                                    ' Inclination starts as Angle in radians. Unless the rounded
                                    ' Cos of the inclination matches a resource value, or
                                    ' AnglePlan matches another, it becomes
                                    ' Atan(sin/(cos*cos(plan))). This is the steeper slope seen
                                    ' once the horizontal part is shortened by the plan rotation.
                                    Dim inclination As Double = GeometryHelpers.ToRadians(Angle)
                                    If Not Math.Round(Math.Cos(inclination), BinaryResources.GetInt(15)) = BinaryResources.GetDouble(9) Then
                                        If Not AnglePlan = BinaryResources.GetDouble(8) Then
                                            Dim horizontalComponent As Double = Math.Cos(inclination) * Math.Cos(GeometryHelpers.ToRadians(AnglePlan))
                                            inclination = Math.Atan(Math.Sin(inclination) / horizontalComponent)
                                        End If
                                    End If
                                    ' Node generation uses the finished profileNodes, the pile
                                    ' position, the inclination, this plate's angle and the fin
                                    ' start. The same settings and origin as the sections turn the
                                    ' nodes into a screen path. An empty node list draws nothing.
                                    Dim finNodes As List(Of SlabReinforcement.SlabPoint) = finConfig.GenerateDrawNodesPileNH(profileNodes, CoordX, CoordZ, inclination, plateAngle, finStart, project, GeometryHelpers.ToRadians(AnglePlan))
                                    If finNodes.Count > BinaryResources.GetInt(0) Then
                                        Dim finPath As Drawing2D.GraphicsPath = CylinderDrawings.PileRenderer.GenerateGraphicsPathFromNode3D(finNodes, originX, originY, settings)
                                        canvas.FillPath(finBrush, finPath)
                                        canvas.DrawPath(finPen, finPath)
                                        ' A configuration whose SECTION_TYPE matches a resource
                                        ' value also gets a flange, at the plate angle shifted by
                                        ' a resource value. The flange is drawn only when its node
                                        ' list is non-null and longer than a resource count.
                                        If finConfig.SECTION_TYPE = BinaryResources.GetInt(0) Then
                                            Dim flangeNodes As List(Of SlabReinforcement.SlabPoint) = finConfig.GenerateDrawNodesPileTFlangeExact(profileNodes, CoordX, CoordZ, inclination, plateAngle + BinaryResources.GetDouble(12), finStart, project, finConfig, GeometryHelpers.ToRadians(AnglePlan))
                                            If Not flangeNodes Is Nothing AndAlso flangeNodes.Count > BinaryResources.GetInt(2) Then
                                                Dim flangePath As Drawing2D.GraphicsPath = CylinderDrawings.PileRenderer.GenerateGraphicsPathFromNode3D(flangeNodes, originX, originY, settings)
                                                ' The hatch style and background alpha come from
                                                ' resource values. With useTransparency the
                                                ' foreground takes alpha and the background takes
                                                ' alpha divided, in integer division, by a resource
                                                ' integer. The flange brush is disposed after use.
                                                Dim flangeBrush As Drawing2D.HatchBrush = New Drawing2D.HatchBrush(BinaryResources.GetInt(16), Color.DarkSlateGray, Color.FromArgb(BinaryResources.GetInt(54), Color.DarkSlateGray))
                                                If useTransparency Then
                                                    flangeBrush = New Drawing2D.HatchBrush(BinaryResources.GetInt(16), Color.FromArgb(alpha, Color.DarkSlateGray), Color.FromArgb(alpha \ BinaryResources.GetInt(3), Color.DarkSlateGray))
                                                End If
                                                canvas.FillPath(flangeBrush, flangePath)
                                                canvas.DrawPath(finPen, flangePath)
                                                flangeBrush.Dispose()
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next
                End If
                ' The bell hangs from the last section's UpperBound. Its top sits BelledHeight
                ' above that and meets the shaft width. At BelledTbase above the base it widens to
                ' BelledDiam, and it stays at that width down to UpperBound. Unlike the sections,
                ' these points leave out the AnglePlan factor.
                If UseBelledCaisson = True Then
                    segment = Sections.Count
                    Dim bellTopX, bellTopY As Double
                    bellTopX = originX + (CoordX - (Sections(segment - BinaryResources.GetInt(0)).UpperBound - BelledHeight) * Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - axisStartX) * dirX * scaleX
                    bellTopY = originY + (CoordZ - (Sections(segment - BinaryResources.GetInt(0)).UpperBound - BelledHeight) * Math.Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - axisStartY) * dirY * scaleY
                    topX = originX + (CoordX - (Sections(segment - BinaryResources.GetInt(0)).UpperBound - BelledTbase) * Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - axisStartX) * dirX * scaleX
                    topY = originY + (CoordZ - (Sections(segment - BinaryResources.GetInt(0)).UpperBound - BelledTbase) * Math.Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - axisStartY) * dirY * scaleY
                    bottomX = originX + (CoordX - Sections(segment - BinaryResources.GetInt(0)).UpperBound * Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - axisStartX) * dirX * scaleX
                    bottomY = originY + (CoordZ - Sections(segment - BinaryResources.GetInt(0)).UpperBound * Math.Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - axisStartY) * dirY * scaleY
                    Dim lastSectionIndex As Single = segment - BinaryResources.GetInt(0)
                    Dim bellShaftWidth As Single
                    ' The shaft width is worked out the same way as for a constant section, from
                    ' the last section's object.
                    bellShaftWidth = NewLateBinding.LateGet(Nothing, GetType(Math), TextDecoder.Decode("", 61195), New Object() {sectionObjects(Sections(lastSectionIndex).NonHelicalIndex).TubificationPileSoil() * project.Span * scaleX, BinaryResources.GetInt(3)}, Nothing, Nothing, Nothing)
                    path.Reset()
                    topLeft.X = bellTopX - bellShaftWidth * Math.Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11)
                    topLeft.Y = bellTopY - bellShaftWidth * Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11)
                    topRight.X = bellTopX + bellShaftWidth * Math.Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11)
                    topRight.Y = bellTopY + bellShaftWidth * Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11)
                    bottomLeft.X = topX - BelledDiam * scaleX * Math.Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11)
                    bottomLeft.Y = topY - BelledDiam * scaleX * Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11)
                    bottomRight.X = topX + BelledDiam * scaleX * Math.Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11)
                    bottomRight.Y = topY + BelledDiam * scaleX * Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11)
                    baseLeft.X = bottomX - BelledDiam * scaleX * Math.Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11)
                    baseLeft.Y = bottomY - BelledDiam * scaleX * Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11)
                    baseRight.X = bottomX + BelledDiam * scaleX * Math.Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11)
                    baseRight.Y = bottomY + BelledDiam * scaleX * Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11)
                    ' A six-sided outline: across the shaft top, down the taper to full diameter
                    ' on the left, down to the base, across it, up the right side, then closed
                    ' back to topRight.
                    path.AddLine(topRight, topLeft)
                    path.AddLine(topLeft, bottomLeft)
                    path.AddLine(bottomLeft, baseLeft)
                    path.AddLine(baseLeft, baseRight)
                    path.AddLine(baseRight, bottomRight)
                    path.CloseFigure()

                    ' The gradient runs across the base from DarkGray to White, matching the
                    ' constant-section fill.
                    fillBrush = New Drawing2D.LinearGradientBrush(baseLeft, baseRight, Color.DarkGray, Color.White)
                    canvas.FillPath(fillBrush, path)
                    canvas.DrawPath(Pens.DarkGray, path)

                End If
            End If
        End Sub
    End Class

End Module
