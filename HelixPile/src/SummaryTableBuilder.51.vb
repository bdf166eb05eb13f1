Imports Microsoft.VisualBasic.CompilerServices

Partial Module SummaryTableBuilder
    ''' <summary>
    ''' Classe per la memorizzazione dei dati relativi al progetto
    ''' </summary>
    Partial Public Class DesignSection

        ''' <summary>
        ''' Selects how CalculateCost and CalculateCostGradient behave. At zero, both delegate to
        ''' the pile of the first entry in Anchors3. Any other value makes both return the integer
        ''' 0.
        ''' </summary>
        Public DaldaDexanalysisMode As Integer

        ''' <summary>
        ''' Builds a rectangular cap holding a pilesX by pilesY grid of the given pile, sized to
        ''' sizeX by sizeY. It works out the pile diameter, and the largest plate diameter for
        ''' helical piles, then an edge distance. From these it gets the grid spacing.
        ''' GenerateRectPileCap places the piles. The cap is then dimensioned, given a thickness
        ''' scaled from the diameter, and switched on in every stage.
        ''' </summary>
        Public Function GenRectPileCapFixedDimensions(ByRef pilesX As Integer, ByRef pilesY As Integer, ByRef sizeX As Double, ByRef sizeY As Double, ByRef pile As MOD_Helical.Helical_Pile) As FootingModule.Footing
            Dim footing As New FootingModule.Footing(False)
            Dim diameter As Double
            Dim maxDiameter As Double
            Dim edgeDistance As Double
            Dim spacingX As Double
            Dim spacingY As Double
            Dim pileLength As Double
            Dim minThickness As Double

            ' Stages are sized before any per-stage flag is written; the activation loop at the
            ' end indexes up to the same GetNumberOfStages() value.
            footing.RedimStages(GetNumberOfStages(), False)
            footing.Shape = 1

            ' The pile diameter depends on GeneralType. Type 0 reads it late-bound from a
            ' non-helical section. Type 1 takes the anchor's Dp. Both are scaled by
            ' ProjectInfo.Span. Type 2 takes the stone column diameter as stored, unscaled. Any
            ' other type leaves diameter at 0.
            Select Case pile.GeneralType
                Case 0
                    Dim section As Object = CountryLookup.NonHelicalSections(pile.Li(0).NonHelicalIndex)
                    Dim sectionArgs As Object() = New Object() {0, pile.Li(0).PreviousSection, False}
                    Dim sectionCopyBack As Boolean() = New Boolean() {False, True, False}
                    ' The second argument goes by reference, so the late-bound call may change it.
                    ' When the copy-back flag reports it did, the new value is stored back into
                    ' PreviousSection.
                    Dim sectionValue As Object = NewLateBinding.LateGet(section, Nothing, TextDecoder.Decode("", 61001), sectionArgs, Nothing, Nothing, sectionCopyBack)
                    If sectionCopyBack(1) Then
                        pile.Li(0).PreviousSection = CInt(sectionArgs(1))
                    End If
                    diameter = CDbl(sectionValue * ProjectInfo.Span)
                Case 1
                    diameter = CountryLookup.HelicalAnchors(pile.Index).Dp * ProjectInfo.Span
                Case 2
                    diameter = CountryLookup.Project3D.StoneColumnSections(pile.Li(0).NonHelicalIndex).Diameter
            End Select

            ' The edge distance must clear the widest part of the pile. For helical piles, this
            ' loop raises maxDiameter to the largest plate diameter Dh (scaled by Span) when a
            ' plate is wider than the shaft.
            maxDiameter = diameter
            If pile.IsHelical() Then
                For k As Integer = 0 To CountryLookup.HelicalAnchors(pile.Index).MyPlates.GetUpperBound(0)
                    maxDiameter = Math.Max(maxDiameter, CountryLookup.HelicalAnchors(pile.Index).MyPlates(k).Dh * ProjectInfo.Span)
                Next
            End If

            ' The base edge distance depends on the unit system: UnitSystem values above 1 read a
            ' different constant.
            edgeDistance = BinaryResources.GetDouble(9)
            If ProjectInfo.UnitSystem > 1 Then
                edgeDistance = BinaryResources.GetDouble(5)
            End If
            ' The edge distance is the larger of the unit default and the scaled maximum diameter
            ' rounded to one decimal. A share of maxDiameter is then added on top.
            edgeDistance = Math.Max(edgeDistance, Math.Round(BinaryResources.GetDouble(17) * maxDiameter, 1))
            edgeDistance = edgeDistance + maxDiameter / BinaryResources.GetDouble(Code11)

            ' A single pile in a direction needs no spacing, and this branch also avoids dividing
            ' by zero. Otherwise the width left after removing the edge band is split into
            ' pilesX-1 equal gaps, rounded to three decimals.
            If pilesX = 1 Then
                spacingX = BinaryResources.GetDouble(8)
            Else
                spacingX = Math.Round((sizeX - edgeDistance * BinaryResources.GetDouble(Code11)) / (pilesX - 1), 3)
            End If
            If pilesY = 1 Then
                spacingY = BinaryResources.GetDouble(8)
            Else
                spacingY = Math.Round((sizeY - edgeDistance * BinaryResources.GetDouble(Code11)) / (pilesY - 1), 3)
            End If

            ' The pile length comes from the first entry of Anchors3, not from the pile argument.
            pileLength = Anchors3(0).MyPile.GetLength()
            footing.GenerateRectPileCap(pilesX, pilesY, spacingX, spacingY, pileLength, pile)

            ' If the grid is only one pile wide in either direction, every pile in the cap is
            ' marked fixed, and so is the footing as a whole.
            If pilesX = 1 Or pilesY = 1 Then
                For Each capPile As FootingModule.FootingPile In footing.Piles
                    capPile.PileIsFixed = True
                Next
                footing.PilesAreFixed = True
            End If

            ' Shape is 1 while the piles are generated and 0 afterwards. The base widths are set
            ' only after generation.
            footing.Shape = 0
            footing.BaseWidthX = sizeX
            footing.BaseWidthY = sizeY
            footing.Thickness = BinaryResources.GetDouble(9)
            minThickness = BinaryResources.GetDouble(43)
            If ProjectInfo.UnitSystem > 1 Then
                minThickness = BinaryResources.GetDouble(247)
            End If
            ' The final thickness is the scaled pile diameter rounded to a whole number, but never
            ' less than the unit-dependent minimum. This replaces the value set just above.
            footing.Thickness = Math.Max(Math.Round(diameter * BinaryResources.GetDouble(83), 0), minThickness)

            ' The upper bound is inclusive, so indices 0 through GetNumberOfStages() are all
            ' switched on.
            For stage As Integer = 0 To GetNumberOfStages()
                footing.IsActive(stage) = True
            Next
            Return footing
        End Function

        ''' <summary>
        ''' Builds a triangular cap (Shape 2) holding three copies of the pile and centres it at
        ''' posX, posY. The diameter is worked out as in the rectangular case. Inset dimensions are
        ''' then taken from the cap size by subtracting the diameter and offset. Three pile
        ''' positions are placed from these insets and handed to AddListOfPilesAtPositions.
        ''' </summary>
        Public Function GenPileCapTriangular(ByRef sizeX As Double, ByRef sizeY As Double, ByRef offset As Double, ByRef pile As MOD_Helical.Helical_Pile, ByRef posX As Double, ByRef posY As Double) As FootingModule.Footing
            Dim footing As New FootingModule.Footing(False)
            Dim diameter As Double
            Dim pileLength As Double
            Dim halfX As Double
            Dim halfY As Double
            Dim positions As List(Of SlabReinforcement.SlabPoint)
            Dim points() As SlabReinforcement.SlabPoint

            footing.RedimStages(GetNumberOfStages(), False)
            footing.Shape = 2

            Select Case pile.GeneralType
                Case 0
                    Dim section As Object = CountryLookup.NonHelicalSections(pile.Li(0).NonHelicalIndex)
                    Dim sectionArgs As Object() = New Object() {0, pile.Li(0).PreviousSection, True}
                    Dim sectionCopyBack As Boolean() = New Boolean() {False, True, False}
                    Dim sectionValue As Object = NewLateBinding.LateGet(section, Nothing, TextDecoder.Decode("", 59374), sectionArgs, Nothing, Nothing, sectionCopyBack)
                    If sectionCopyBack(1) Then
                        pile.Li(0).PreviousSection = CInt(sectionArgs(1))
                    End If
                    diameter = CDbl(sectionValue * ProjectInfo.Span)
                Case 1
                    diameter = CountryLookup.HelicalAnchors(pile.Index).Dp * ProjectInfo.Span
                Case 2
                    diameter = CountryLookup.Project3D.StoneColumnSections(pile.Li(0).NonHelicalIndex).Diameter
            End Select

            pileLength = pile.GetLength()
            ' halfX and halfY are the cap sizes reduced by one pile diameter and by the offset.
            ' The offset is also stored as the footing Eccentricity.
            halfX = sizeX - diameter - offset
            halfY = sizeY - diameter - offset
            footing.BaseWidthX = sizeX
            footing.BaseWidthY = sizeY
            footing.Eccentricity = offset
            footing.Thickness = BinaryResources.GetDouble(9)

            positions = New List(Of SlabReinforcement.SlabPoint)
            ' Points 0 and 1 share the same negative X and sit at +Y and −Y, mirror images across
            ' the X axis. Point 2 lies on the positive X side, and its Y is never assigned here.
            points = New SlabReinforcement.SlabPoint(2) {}
            points(0) = New SlabReinforcement.SlabPoint()
            points(1) = New SlabReinforcement.SlabPoint()
            points(2) = New SlabReinforcement.SlabPoint()
            points(0).X = Math.Round(-halfX / BinaryResources.GetDouble(43), 3)
            points(0).Y = Math.Round(halfY / BinaryResources.GetDouble(Code11), 3)
            points(1).X = Math.Round(-halfX / BinaryResources.GetDouble(43), 3)
            points(1).Y = Math.Round(-halfY / BinaryResources.GetDouble(Code11), 3)
            points(2).X = Math.Round(halfX * BinaryResources.GetDouble(Code11) / BinaryResources.GetDouble(43), 3)
            ' Every pile head is given Z equal to the pile length before the list is passed on.
            For k As Integer = 0 To 2
                points(k).Z = pileLength
                positions.Add(points(k))
            Next
            ' The last argument here is the fixed index 0; the circular cap passes its running
            ' pileIndex instead.
            footing.AddListOfPilesAtPositions(positions, pile, 0)

            For stage As Integer = 0 To GetNumberOfStages()
                footing.IsActive(stage) = True
            Next
            footing.CenterX = posX
            footing.CenterY = posY
            Return footing
        End Function

        ''' <summary>
        ''' Builds a circular cap of diameter capDiameter from concentric rings of piles, plus one
        ''' centre pile when there is more than one ring. Ring count and per-ring pile count both
        ''' come from a target spacing equal to the largest diameter times spacingFactor. The cap is
        ''' activated in every stage and placed at posX, posY.
        ''' </summary>
        Public Function GenPileCapCircular(ByRef capDiameter As Double, ByRef spacingFactor As Double, ByRef offset As Double, ByRef pile As MOD_Helical.Helical_Pile, ByRef posX As Double, ByRef posY As Double) As FootingModule.Footing
            Dim footing As New FootingModule.Footing(False)
            Dim diameter As Double
            Dim maxDiameter As Double
            Dim ringRadius As Double
            Dim outerRadius As Double
            Dim pileSpacing As Double
            Dim ringCount As Integer
            Dim pileIndex As Integer

            footing.RedimStages(GetNumberOfStages(), False)
            ' The footing radius is taken from capDiameter here; the diameter and plate scan below
            ' repeat the logic of GenRectPileCapFixedDimensions.
            footing.Radius = capDiameter / BinaryResources.GetDouble(Code11)

            Select Case pile.GeneralType
                Case 0
                    Dim section As Object = CountryLookup.NonHelicalSections(pile.Li(0).NonHelicalIndex)
                    Dim sectionArgs As Object() = New Object() {0, pile.Li(0).PreviousSection, True}
                    Dim sectionCopyBack As Boolean() = New Boolean() {False, True, False}
                    Dim sectionValue As Object = NewLateBinding.LateGet(section, Nothing, TextDecoder.Decode("", 59353), sectionArgs, Nothing, Nothing, sectionCopyBack)
                    If sectionCopyBack(1) Then
                        pile.Li(0).PreviousSection = CInt(sectionArgs(1))
                    End If
                    diameter = CDbl(sectionValue * ProjectInfo.Span)
                Case 1
                    diameter = CountryLookup.HelicalAnchors(pile.Index).Dp * ProjectInfo.Span
                Case 2
                    diameter = CountryLookup.Project3D.StoneColumnSections(pile.Li(0).NonHelicalIndex).Diameter
            End Select

            maxDiameter = diameter
            If pile.IsHelical() Then
                For k As Integer = 0 To CountryLookup.HelicalAnchors(pile.Index).MyPlates.GetUpperBound(0)
                    maxDiameter = Math.Max(maxDiameter, CountryLookup.HelicalAnchors(pile.Index).MyPlates(k).Dh * ProjectInfo.Span)
                Next
            End If

            pile.GetLength()
            ' The outer ring radius is the cap radius minus a share of the pile diameter and the
            ' offset, rounded to three decimals.
            ringRadius = Math.Round(capDiameter / BinaryResources.GetDouble(Code11) - diameter / BinaryResources.GetDouble(Code11) - offset, 3)
            outerRadius = ringRadius
            pileSpacing = maxDiameter * spacingFactor
            ' Int floors the quotient, so a ring radius smaller than one spacing gives ringCount
            ' 0. A negative radius gives a negative count, and the Math.Max in the loop below
            ' still runs one ring for that case.
            ringCount = CInt(Int(ringRadius / pileSpacing))

            ' Example with ringCount 2 and outer radius R. Ring 0 is placed at R, and the radius
            ' then becomes R·2/3. Ring 1 is placed there, and the radius becomes R·1/3. Ring 2 is
            ' placed at R/3, and a centre pile is added after the loop. With ringCount 0, one ring
            ' is placed at R and the radius is never changed.
            For ring As Integer = 0 To Math.Max(ringCount, 0)
                ' The pile spacing is treated as a chord of the ring. Asin of the spacing over the
                ' ring diameter gives half the angle the chord subtends, and the constant factor
                ' scales it to the step between neighbouring piles.
                Dim angleStep As Double = BinaryResources.GetDouble(Code11) * Math.Asin(pileSpacing / (BinaryResources.GetDouble(Code11) * ringRadius))
                ' CInt rounds the number of steps that fit in the full angular constant to a whole
                ' pile count. The step is then recomputed so the piles divide the full angle
                ' exactly.
                Dim pileCount As Integer = CInt(BinaryResources.GetDouble(397) / angleStep)
                angleStep = BinaryResources.GetDouble(397) / pileCount
                ' Each angle is spaced at an equal fraction k/pileCount of the full angular
                ' constant, so the piles on a ring are evenly spaced.
                Dim angles(pileCount - 1) As Double
                For k As Integer = 0 To pileCount - 1
                    angles(k) = BinaryResources.GetDouble(397) * k / pileCount
                Next
                ' The first two arguments put the ring's centre at the cap's own origin value.
                ' pileIndex is also passed to the centre-pile call below.
                footing.AddListOfPilesAtAngularIntervals(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), angles, ringRadius, pile, pileIndex)
                If ringCount > 0 Then
                    ringRadius = outerRadius * (ringCount - ring) / (ringCount + 1)
                End If
            Next

            ' A single ring keeps its centre free; with two or more rings, one extra pile is
            ' placed at the centre point.
            If ringCount >= 1 Then
                Dim centerPoints As New List(Of SlabReinforcement.SlabPoint)
                Dim centerPoint As New SlabReinforcement.SlabPoint()
                centerPoint.X = BinaryResources.GetDouble(8)
                centerPoint.Y = BinaryResources.GetDouble(8)
                centerPoints.Add(centerPoint)
                footing.AddListOfPilesAtPositions(centerPoints, pile, pileIndex)
            End If

            For stage As Integer = 0 To GetNumberOfStages()
                footing.IsActive(stage) = True
            Next
            footing.CenterX = posX
            footing.CenterY = posY
            Return footing
        End Function

        Public Sub AddPileCapFromCustomLine(ByRef line As SurfaceLineModule.SurfaceLine)
        End Sub

        ''' <summary>
        ''' Returns the horizontal X seismic component for a stage. If the stage has EQ_Use off, the
        ''' constant fallback is returned. Otherwise EQ_ax is multiplied by the first code case's
        ''' F_EQ factor. When the code set has IsActive6 on, that factor is replaced by
        ''' FS_EQ.ValMax.
        ''' </summary>
        Public Function Return_EQx(ByRef stage As Integer, ByRef codeSet As SoilCodeDefaults.SoilCodeSet) As Double
            Dim result As Double
            If Not Stages(stage).EQ_Use Then
                result = BinaryResources.GetDouble(8)
            Else
                Dim factor As Double = codeSet.Cases(0).F_EQ
                If codeSet.IsActive6 Then
                    factor = codeSet.Cases(0).FS_EQ.ValMax
                End If
                result = Stages(stage).EQ_ax * factor
            End If
            Return result
        End Function

        ''' <summary>
        ''' Same rule as Return_EQx, applied to the stage's EQ_ay component.
        ''' </summary>
        Public Function Return_EQy(ByRef stage As Integer, ByRef codeSet As SoilCodeDefaults.SoilCodeSet) As Double
            Dim result As Double
            If Not Stages(stage).EQ_Use Then
                result = BinaryResources.GetDouble(8)
            Else
                Dim factor As Double = codeSet.Cases(0).F_EQ
                If codeSet.IsActive6 Then
                    factor = codeSet.Cases(0).FS_EQ.ValMax
                End If
                result = Stages(stage).EQ_ay * factor
            End If
            Return result
        End Function

        ''' <summary>
        ''' Same rule as Return_EQx, applied to the stage's EQ_az component.
        ''' </summary>
        Public Function Return_EQz(ByRef stage As Integer, ByRef codeSet As SoilCodeDefaults.SoilCodeSet) As Double
            Dim result As Double
            If Not Stages(stage).EQ_Use Then
                result = BinaryResources.GetDouble(8)
            Else
                Dim factor As Double = codeSet.Cases(0).F_EQ
                If codeSet.IsActive6 Then
                    factor = codeSet.Cases(0).FS_EQ.ValMax
                End If
                result = Stages(stage).EQ_az * factor
            End If
            Return result
        End Function

        ''' <summary>
        ''' Widens the model domain so every pile cap and its pile tips fit inside it. The left,
        ''' right and bottom limits are pushed out where needed. ProjectInfo, Geometry and
        ''' GroundProfile are kept in step, and a surface point is added in every stage for each
        ''' horizontal side that grows.
        ''' </summary>
        Public Sub ResizeForPileCaps()
            Dim minX As Double
            Dim maxX As Double
            Dim oldMinX As Double
            Dim oldMaxX As Double
            Dim minY As Double = ProjectInfo.Bottom
            minX = ProjectInfo.Left
            maxX = ProjectInfo.Right
            oldMinX = minX
            oldMaxX = maxX

            ' Each footing extends the X range by its own extent plus a margin scaled from its
            ' thickness. The bottom is lowered to the footing base and to each pile tip, with each
            ' tip pushed down by a further multiple of the margin.
            For Each capFooting As FootingModule.Footing In Footings
                Dim margin As Double = Math.Round(capFooting.Thickness * BinaryResources.GetDouble(43), 0)
                minX = Math.Min(minX, capFooting.ReturnMinX() - margin)
                maxX = Math.Max(maxX, capFooting.ReturnMaxX() + margin)
                minY = Math.Min(minY, capFooting.BaseElevation)
                For Each capPile As FootingModule.FootingPile In capFooting.Piles
                    minY = Math.Min(minY, capPile.GetPileTipElevation() - BinaryResources.GetDouble(92) * margin)
                Next
            Next

            ' Padding is added only on a side that actually grew. The padding amount depends on
            ' the unit system, and the new limit is rounded to a whole number.
            If oldMinX > minX Or oldMaxX < maxX Then
                Dim extra As Double = BinaryResources.GetDouble(85)
                If ProjectInfo.UnitSystem > 1 Then
                    extra = BinaryResources.GetDouble(43)
                End If
                If oldMinX > minX Then
                    minX = Math.Round(minX - extra, 0)
                    For stage As Integer = 0 To Stages().Count - 1
                        Dim pointCount As Integer = Stages(stage).LeftSurface.Count()
                        ReDim Preserve Stages(stage).LeftSurface(pointCount)
                        ' This inserts a new first point by shifting every entry up one slot. For
                        ' example, surface [a,b,c] becomes [a,a,b,c] after the ReDim and shift.
                        ' Slot 0 then gets X = minX and the Y of the former first point, so the
                        ' ground stays level out to the new edge.
                        For k As Integer = pointCount To 1 Step -1
                            Stages(stage).LeftSurface(k) = Stages(stage).LeftSurface(k - 1)
                        Next
                        Stages(stage).LeftSurface(0).X = minX
                        Stages(stage).LeftSurface(0).Y = Stages(stage).LeftSurface(1).Y
                    Next
                    ProjectInfo.Left = minX
                    Geometry.Left = minX
                    GroundProfile.Xmin = minX
                End If
                ' The right side appends one point at maxX with the Y of the previous last point.
                ' It works on the LeftSurface array, which may already have been extended at the
                ' front in the same call.
                If maxX > oldMaxX Then
                    maxX = Math.Round(maxX + extra, 0)
                    For stage As Integer = 0 To Stages().Count - 1
                        Dim pointCount As Integer = Stages(stage).LeftSurface.Count()
                        ReDim Preserve Stages(stage).LeftSurface(pointCount)
                        Stages(stage).LeftSurface(pointCount).X = maxX
                        Stages(stage).LeftSurface(pointCount).Y = Stages(stage).LeftSurface(pointCount - 1).Y
                    Next
                    ProjectInfo.Right = maxX
                    Geometry.Right = maxX
                    GroundProfile.Xmax = maxX
                End If
            End If

            ' The vertical range is only ever lowered. The top is copied from ProjectInfo.Top so
            ' Geometry and GroundProfile keep matching ranges.
            If minY < ProjectInfo.Bottom Then
                ProjectInfo.Bottom = minY
                Geometry.Bottom = minY
                Geometry.Top = ProjectInfo.Top
                GroundProfile.Ymin = minY
                GroundProfile.Ymax = ProjectInfo.Top
            End If
            ' Geometry.Left is resynchronised from ProjectInfo even when nothing changed.
            Geometry.Left = ProjectInfo.Left
        End Sub

        ''' <summary>
        ''' Returns a drawing scale that maps the range of one pile-cap result onto drawSize. The
        ''' observed minimum and maximum go back through minValue and maxValue. The extremes start
        ''' at 0, the VB default for the locals, so the range always includes zero. Example:
        ''' extremes of −5 and 15 with drawSize 200 give scale 200/20 = 10.
        ''' </summary>
        Public Function ReturnResultDrawScalePileCaps(ByRef resultType As Integer, ByRef drawSize As Integer, ByRef minValue As Double, ByRef maxValue As Double) As Double
            Dim scale As Double = BinaryResources.GetDouble(9)
            ' resultType values other than 3 through 8 leave the default scale and do not touch
            ' minValue or maxValue.
            Select Case resultType
                Case 3
                    Dim maxResult As Double
                    Dim minResult As Double
                    If ModelType = 0 Then
                        For Each capFooting As FootingModule.Footing In Footings
                            maxResult = Math.Max(capFooting.RES.Axial.MaxDz, maxResult)
                            minResult = Math.Min(capFooting.RES.Axial.MinDz, minResult)
                        Next
                    Else
                        For Each capFooting As FootingModule.Footing In Footings
                            maxResult = Math.Max(capFooting.RES.Axial.MaxDz, maxResult)
                            minResult = Math.Min(capFooting.RES.Axial.MinDz, minResult)
                        Next
                    End If
                    minValue = minResult
                    maxValue = maxResult
                    If maxValue > minValue Then
                        scale = drawSize / Math.Abs(maxValue - minValue)
                    End If
                ' For types 4 and 5, slab load and slab stress extremes are merged into one shared
                ' range, so both draw at the same scale.
                Case 4, 5
                    Dim maxResult As Double
                    Dim minResult As Double
                    If ModelType = 0 Then
                        For Each capFooting As FootingModule.Footing In Footings
                            maxResult = Math.Max(capFooting.RES.Axial.MaxSlabLoad, maxResult)
                            minResult = Math.Min(capFooting.RES.Axial.MinSlabLoad, minResult)
                        Next
                        For Each capFooting As FootingModule.Footing In Footings
                            maxResult = Math.Max(capFooting.RES.Axial.MaxSlabStress, maxResult)
                            minResult = Math.Min(capFooting.RES.Axial.MinSlabStress, minResult)
                        Next
                    Else
                        For Each capFooting As FootingModule.Footing In Footings
                            maxResult = Math.Max(capFooting.RES.Axial.MaxSlabLoad, maxResult)
                            minResult = Math.Min(capFooting.RES.Axial.MinSlabLoad, minResult)
                        Next
                        For Each capFooting As FootingModule.Footing In Footings
                            maxResult = Math.Max(capFooting.RES.Axial.MaxSlabStress, maxResult)
                            minResult = Math.Min(capFooting.RES.Axial.MinSlabStress, minResult)
                        Next
                    End If
                    minValue = minResult
                    maxValue = maxResult
                    If maxValue > minValue Then
                        scale = drawSize / Math.Abs(maxValue - minValue)
                    End If
                ' For types 6 and 7, strain and pressure extremes are merged the same way.
                Case 6, 7
                    Dim maxResult As Double
                    Dim minResult As Double
                    If ModelType = 0 Then
                        For Each capFooting As FootingModule.Footing In Footings
                            maxResult = Math.Max(capFooting.RES.Axial.MaxStrain, maxResult)
                            minResult = Math.Min(capFooting.RES.Axial.MinStrain, minResult)
                        Next
                        For Each capFooting As FootingModule.Footing In Footings
                            maxResult = Math.Max(capFooting.RES.Axial.MaxPressure, maxResult)
                            minResult = Math.Min(capFooting.RES.Axial.MinPressure, minResult)
                        Next
                    Else
                        For Each capFooting As FootingModule.Footing In Footings
                            maxResult = Math.Max(capFooting.RES.Axial.MaxStrain, maxResult)
                            minResult = Math.Min(capFooting.RES.Axial.MinStrain, minResult)
                        Next
                        For Each capFooting As FootingModule.Footing In Footings
                            maxResult = Math.Max(capFooting.RES.Axial.MaxPressure, maxResult)
                            minResult = Math.Min(capFooting.RES.Axial.MinPressure, minResult)
                        Next
                    End If
                    minValue = minResult
                    maxValue = maxResult
                    If maxValue > minValue Then
                        scale = drawSize / Math.Abs(maxValue - minValue)
                    End If
                ' For reactions, only the maximum is kept from the scan. The minimum is then reset
                ' to a constant, and the final scale is multiplied by a further constant factor.
                Case 8
                    Dim maxResult As Double
                    Dim minResult As Double
                    For Each capFooting As FootingModule.Footing In Footings
                        maxResult = Math.Max(capFooting.RES.Axial.MaxReaction, maxResult)
                        minResult = Math.Min(capFooting.RES.Axial.MinReaction, minResult)
                    Next
                    minResult = BinaryResources.GetDouble(8)
                    minValue = minResult
                    maxValue = maxResult
                    If maxValue > minValue Then
                        scale = drawSize / Math.Abs(maxValue - minValue)
                    End If
                    scale *= BinaryResources.GetDouble(3)
            End Select
            Return scale
        End Function

        ''' <summary>
        ''' The Object return is either whatever the first pile's calculateCost gives or the integer
        ''' 0, depending on DaldaDexanalysisMode.
        ''' </summary>
        Public Function CalculateCost() As Object
            Dim result As Object
            If DaldaDexanalysisMode = 0 Then
                result = Anchors3(0).MyPile.calculateCost()
            Else
                result = 0
            End If
            Return result
        End Function

        ''' <summary>
        ''' Same switch as CalculateCost, delegating to the first pile's single-pile gradient.
        ''' </summary>
        Public Function CalculateCostGradient() As Object
            Dim result As Object
            If DaldaDexanalysisMode = 0 Then
                result = Anchors3(0).MyPile.CalculatesinglepileCostGradient()
            Else
                result = 0
            End If
            Return result
        End Function

        ''' <summary>
        ''' Copies the IncludeInReport flag stage by stage into target, matching stages by index.
        ''' Any exception, such as target having fewer stages, stops the copy without error. The
        ''' stages copied before the exception keep their new values.
        ''' </summary>
        Public Sub CopyReportStatusToDS(ByRef target As DesignSection)
            Try
                For stage As Integer = 0 To GetNumberOfStages()
                    target.Stages(stage).IncludeInReport = Stages(stage).IncludeInReport
                Next
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Each stage and its own WaterData are passed together to the flood helper, which adjusts
        ''' the water elevations for that stage.
        ''' </summary>
        Public Sub SetWaterElevationsForFloods()
            For stage As Integer = 0 To GetNumberOfStages()
                Dim stageSettings As StageListHelpers.StageSettings = Stages(stage)
                FlowBoundaryHelpers.AdjustWaterElevationsForFlooding(stageSettings, Stages(stage).WaterData)
            Next
        End Sub

        ''' <summary>
        ''' When checkStage is False, the result is False and Stages is never indexed, so any stage
        ''' value is accepted. Otherwise, any WaveSettings.DesignMethod above 0 counts as having
        ''' waves.
        ''' </summary>
        Public Function HasWaves(ByRef stage As Integer, Optional checkStage As Boolean = True) As Boolean
            Dim result As Boolean
            If Not checkStage Then
                result = False
            ElseIf Stages(stage).WaveSettings.DesignMethod > 0 Then
                result = True
            Else
                result = False
            End If
            Return result
        End Function

        ''' <summary>
        ''' Same pattern as HasWaves, keyed on FloodSettings.CalculationMode being above 0.
        ''' </summary>
        Public Function HasFlood(ByRef stage As Integer, Optional checkStage As Boolean = True) As Boolean
            Dim result As Boolean
            If Not checkStage Then
                result = False
            ElseIf Stages(stage).FloodSettings.CalculationMode > 0 Then
                result = True
            Else
                result = False
            End If
            Return result
        End Function

        ''' <summary>
        ''' Recomputes loads for every pile through both of its load objects, then for every
        ''' footing. The two Try blocks are separate, so a failure among the piles still lets the
        ''' footing loads run. Within a block, an exception silently skips the remaining items.
        ''' </summary>
        Public Sub CalculateLoadsAllStages()
            Try
                For Each pileRenderer As MOD_PileClass.Pile In Anchors3
                    Dim pileLoads As Loads.LoadGroup = pileRenderer.MyLoads
                    pileLoads.CalculateAllLoadsAllStages(Me, -1)
                    Dim calculator As LoadCalculator = pileRenderer.myLoadsTrap
                    calculator.CalculateAllLoadsAllStages(Me, 0)
                Next
            Catch ex As Exception
            End Try
            Try
                If Footings IsNot Nothing Then
                    For Each capFooting As FootingModule.Footing In Footings
                        capFooting.CalculateAllLoads(Me)
                    Next
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Brings the stage list to exactly lastStageIndex+1 entries, creating a wall first if
        ''' there is none. An existing list is trimmed or extended one stage at a time. A missing or
        ''' empty list is rebuilt from new StageSettings on Walls(0).
        ''' </summary>
        Public Sub ResetStages(ByRef lastStageIndex As Integer)
            Dim currentLast As Integer = -1
            If Walls.Count = 0 Then
                Walls.Add(New StageHelpers.WallModel())
            End If
            If Stages() IsNot Nothing Then
                currentLast = Stages().Count - 1
            End If
            If currentLast >= 0 Then
                If currentLast <> lastStageIndex Then
                    Dim stageList As List(Of StageListHelpers.StageSettings)
                    ' Deletion runs from the top index down, so each DeleteStage removes the
                    ' current last stage. Example: with stages 0–4 and lastStageIndex 2, stage 4
                    ' is deleted and then stage 3. Growing from 0–1 to 3 adds stage 2 and then
                    ' stage 3.
                    If currentLast > lastStageIndex Then
                        For stage As Integer = currentLast To lastStageIndex + 1 Step -1
                            stageList = Stages()
                            DeleteStage(stageList, stage)
                        Next
                    Else
                        For stage As Integer = currentLast + 1 To lastStageIndex
                            stageList = Stages()
                            AddStage(stageList, stage)
                        Next
                    End If
                End If
            Else
                ' Each new stage gets a two-point LeftSurface, indices 0 and 1, so later code that
                ' reads neighbouring surface points has entries to work on.
                Walls(0).Stages = New List(Of StageListHelpers.StageSettings)
                For stage As Integer = 0 To lastStageIndex
                    Walls(0).Stages.Add(New StageListHelpers.StageSettings())
                    Stages(stage).LeftSurface = New GraphDrawing2.DataPoint(1) {}
                Next
            End If
        End Sub

        ''' <summary>
        ''' Sets the same ignore flag for single-pile lateral analysis on every stage's
        ''' GeneralInfo.LateralAssume.
        ''' </summary>
        Public Sub SetLateralAnalysisModeAllStagesIgnore(ByRef ignore As Boolean)
            For Each stageSettings As StageListHelpers.StageSettings In Stages()
                stageSettings.GeneralInfo.LateralAssume.IgnoreLateralAnalysisSinglepiles = ignore
            Next
        End Sub
    End Class

End Module
