Partial Module WaveAnalysisModule


    Partial Public Class WaveAnalysisSettings

#Region "Shallow and Dry Berm Dimensions"
        Public Shared Function WaveRunUp_kHBerm_C683(ByVal berm As BermDimensions, ByVal waveHeight As Double, ByVal runupLength As Double, ByRef builder As FormulaFormatting.FractionBuilder, ByRef project As ProjectInfoHelper.ProjectInfo2) As Double

            Dim reduction As Double
            If Not berm.IsBreaking Then
                reduction = 0.0
            ElseIf waveHeight <= 0.0 Then
                reduction = 0.0
            ElseIf runupLength <= 0.0 Then
                reduction = 0.0
            Else

                Dim bermDepth As Double = Math.Abs(berm.Velocity)

                If berm.Velocity >= 0.0 Then
                    Dim length As Double = runupLength
                    Dim ratio As Double = Math.Min(bermDepth / length, 1.0)
                    reduction = 0.5 - 0.5 * Math.Cos(3.14 * ratio)

                    If Not (builder Is Nothing) Then
                        builder.Add_SimpleEqual("\eta_{rB},\eta_{rF}", "=", Math.Round(bermDepth, 2), project.Panel)
                        builder.Add_FractionSimple("k_{r}", "=", "\eta_{rB},\eta_{rF}", "", "3.14", "L_{Berm}", Math.Round(reduction, 2), "")
                        builder.Add_SimpleEqual("k_{r}", "=", "" & GeometryHelpers.SecondaryLabel & "" & Math.Round(reduction, 2), "")
                    End If
                Else
                    Dim length As Double = 4.0 * waveHeight
                    Dim ratio As Double = Math.Min(bermDepth / length, 1.0)
                    reduction = 0.5 - 0.5 * Math.Cos(3.14 * ratio)
                    If Not (builder Is Nothing) Then
                        builder.Add_FractionSimple("k_{r}", "=", "\eta_{rB},\eta_{rF}", "", "3.14", "4H_{i}", Math.Round(reduction, 2), "")
                        builder.Add_SimpleEqual("k_{r}", "=", "" & GeometryHelpers.SecondaryLabel & "" & Math.Round(reduction, 2), "")
                    End If
                End If
                If reduction < 0.0 Then
                    reduction = 0.0
                    If Not (builder Is Nothing) Then
                        builder.Add_SimpleEqual("k_{r}", "=", "", "")
                    End If
                End If
                If reduction > 1.0 Then
                    reduction = 1.0
                    If Not (builder Is Nothing) Then
                        builder.Add_SimpleEqual("k_{r}", "=", "", "")
                    End If
                End If
            End If
            Return reduction
        End Function

        Public Shared Function WaveRunUpSetBermDimensions(ByRef stage As StageListHelpers.StageSettings, ByRef gravity As Double, ByRef side As Integer, ByRef waveHeight As Double, ByRef wavePeriod As Double, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef builder As FormulaFormatting.FractionBuilder) As BermDimensions
            Dim surfaceAlpha As Double
            Dim useSurfaceAlpha As Boolean = True
            Dim result As New BermDimensions
            Select Case side
                Case -1 : useSurfaceAlpha = SoilSpringSetup.SingleStageSurfaceAlpha(surfaceAlpha, stage, True)
                Case 1 : useSurfaceAlpha = SoilSpringSetup.SingleStageSurfaceAlpha(surfaceAlpha, stage, False)
            End Select
            surfaceAlpha = surfaceAlpha * 3

            If useSurfaceAlpha Then
                result.IsBreaking = False
                result.Density = surfaceAlpha
                If Not (builder Is Nothing) Then
                    builder.Add_SimpleEqual("\alpha_{right}" & GeometryHelpers.ConfigTextSeven, "", Math.Round(GeometryHelpers.DEG(result.Density), 2), "")
                End If
            Else
                Dim leftLevel As Double = stage.WaterData.Z
                Dim rightLevel As Double = stage.WaterData.PrimaryValue
                stage.GetLeftRightWaterElev(leftLevel, rightLevel, stage.GetSurfaceELleftX)
                result = WaveAnalysisSettings.ComputeBermInputs(stage.LeftSurface, stage.RightSurface, leftLevel, rightLevel, waveHeight, wavePeriod, side, stage.WallBottomActive, gravity, builder, project)
                result.IsBreaking = True
                If Not (builder Is Nothing) Then
                    builder.Add_SimpleEqual("\alpha_{left}" & GeometryHelpers.ConfigTextSeven, "", Math.Round(GeometryHelpers.DEG(result.Density), 2), "")
                    builder.Add_SimpleEqual("d_{b}", "=", Math.Round(result.Height, 2), project.Panel)
                    builder.Add_SimpleEqual("B_{in}", "=", Math.Round(result.Depth, 2), project.Panel)
                    builder.Add_SimpleEqual("C_{in}", "=", Math.Round(result.Diameter, 2), "")
                End If
            End If

            Return result
        End Function
#End Region

#Region "Infer Berm Parameters"
        '===========================================================================
        ' WaveAnalysisSettings.ComputeBermInputs
        ' -----------------------------------------------------------------------
        ' PURPOSE   : Infer berm geometry parameters from the surface profile for
        '             use in the TAW (2002) run-up reduction.
        '
        ' METHOD    : Terrace candidates are taken from the profile segments inside
        '             the elevation band around the still-water level and weighted
        '             by their distance to it; the candidate with the highest
        '             weight is used as the berm.
        ' -----------------------------------------------------------------------
        ' REFERENCE : TAW (2002)
        '===========================================================================

#Region "Berm Properties"
        Public Shared Function ComputeBermInputs(ByVal leftPoints() As GraphDrawing2.DataPoint,
                             ByVal rightPoints() As GraphDrawing2.DataPoint,
                             ByVal leftWaterLevel As Double,
                             ByVal rightWaterLevel As Double,
                             ByVal waveHeight As Double,
                             ByVal wavePeriod As Double,
                             ByVal side As Integer,
                             ByVal wallBottom As Double,
                             ByRef gravity As Double,
                             ByRef builder As FormulaFormatting.FractionBuilder,
                             ByRef project As ProjectInfoHelper.ProjectInfo2
                            ) As BermDimensions

            Dim profile() As GraphDrawing2.DataPoint, waterLevel As Double
            If side = -1 Then
                profile = leftPoints
                waterLevel = leftWaterLevel
            Else
                profile = rightPoints
                waterLevel = rightWaterLevel
            End If

            ' ---- Lower level of the elevation band, not below the end node of the profile
            Dim lowerLevel As Double = waterLevel - 83.0 * waveHeight
            If side < 0 Then
                lowerLevel = Math.Max(lowerLevel, profile(0).Y)
            Else
                lowerLevel = Math.Max(lowerLevel, profile(profile.GetUpperBound(0)).Y)
            End If

            Dim upperLevel As Double = waterLevel + 230.0 * waveHeight
            Dim crossingX As Double = FindSWLCrossingX(profile, waterLevel)

            Dim segments As List(Of Tuple(Of GraphDrawing2.DataPoint, GraphDrawing2.DataPoint)) = ExtractWindowSegments(profile, lowerLevel, upperLevel)

            ' ---- Collect terrace candidates: effective breadth, mid elevation and weight
            Dim candidates As New List(Of Tuple(Of Double, Double, Double))
            If Not (builder Is Nothing) Then
                builder.Add_SimpleText("")
                builder.Add_TwoParameterSubtract("z_{B2}", "\eta_{SWL}", "-", "4", "H_{mo}", "1.96", Math.Round(lowerLevel, 2), project.Panel & "")
                builder.Add_TwoParameterAdd("z_{B2}", "\eta_{SWL}", "-", "4", "H_{mo}", "1.96", Math.Round(upperLevel, 2), project.Panel & "")
                builder.Add_SimpleEqual("y_{ns}", "", Math.Round(crossingX, 2), project.Panel & "")
            End If
            For Each segment In segments
                Dim ratio As Double, length As Double
                If segment.Item1.Y <> segment.Item2.Y Then
                    ratio = SlopeRatio(segment.Item1, segment.Item2)
                    length = HorizontalLength(segment.Item1, segment.Item2, lowerLevel, upperLevel)
                Else
                    ratio = 9.99
                    length = Math.Abs(segment.Item2.X - segment.Item1.X)
                End If

                If length <= 0.0 Then Continue For
                Dim midZ As Double = 0.5 * (segment.Item1.Y + segment.Item2.Y)
                Dim effectiveBreadth As Double = 0.0
                If ratio >= 6.0 Then
                    effectiveBreadth = length
                ElseIf ratio >= 3.0 + 1.0 / 3.0 Then
                    Dim share As Double = (ratio - (3.0 + 1.0 / 3.0)) / (2.0 + 2.0 / 3.0)
                    share = Math.Max(0.0, Math.Min(1.0, share))
                    effectiveBreadth = share * length
                Else
                    Continue For
                End If
                Dim weight As Double = 1.0 / (1.0 + Math.Abs(midZ - waterLevel))
                candidates.Add(System.Tuple.Create(effectiveBreadth, midZ, weight))
            Next

            Dim result As New BermDimensions
            result.IsBreaking = False
            If candidates.Count > 0 Then
                ' Sort candidates in place, descending by their third value (weight), and select the
                ' item with the largest weight (the first entry in the sorted list).
                candidates.Sort(Function(x, y) y.Item3.CompareTo(x.Item3))

                Dim dominant = candidates(0)
                Dim breadth = dominant.Item1
                Dim terraceZ = dominant.Item2

                Dim wavelength As Double = gravity * wavePeriod * wavePeriod / (2.0 * Math.PI)
                Dim maxBreadth As Double = 1.5 * wavelength
                If breadth > maxBreadth Then breadth = maxBreadth


                If Not (builder Is Nothing) Then
                    builder.Add_FractionTwoByOne("b", "=", "d_{mo}", "", "", "2.46", "", "", "" & GeometryHelpers.SecondaryLabel, "", "", Math.Round(wavelength, 2), project.Panel)
                    builder.Add_TwoParameterMultiply("b", "\leq", "2", "", "b", "=", Math.Round(maxBreadth, 2), project.Panel)
                End If

                ' ---- Build input struct

                result.Height = breadth
                result.Period = If(waveHeight > 0.0, breadth / waveHeight, 0.0)
                result.Depth = terraceZ
                result.Velocity = terraceZ - waterLevel
                result.IsBreaking = True
            End If

            result.Diameter = 9.0 * Math.Abs(LocalSlopeAroundX(profile, crossingX, EstimateWindowX(waveHeight, profile)))
            result.Density = EstimateMainSeawardSlopeAngle(profile, lowerLevel, waterLevel, side)
            Return result

        End Function


        ''' <summary>
        ''' Finds the X location where the profile crosses the still-water level (SWL).
        ''' Scans segments for the first sign change in (Y - level), with linear interpolation.
        ''' Falls back to the nearest-Y point if no crossing is found.
        ''' </summary>
        Private Shared Function FindSWLCrossingX(ByVal points() As GraphDrawing2.DataPoint, ByVal level As Double) As Double
            Dim index As Integer
            For index = 0 To UBound(points) - 1
                Dim y0 As Double = points(index).Y
                Dim y1 As Double = points(index + 1).Y
                If (y0 - level) * (y1 - level) <= 0.0 Then
                    Dim t As Double = 0.0
                    Dim dy As Double = y1 - y0
                    If Math.Abs(dy) > 0.0 Then
                        t = (level - y0) / dy
                    End If
                    Return points(index).X + t * (points(index + 1).X - points(index).X)
                End If
            Next

            ' Fallback: closest-Y node
            Dim nearest As Integer = 0
            Dim bestDistance As Double = 1000000.0
            For index = 0 To UBound(points)
                Dim distance As Double = Math.Abs(points(index).Y - level)
                If distance < bestDistance Then
                    bestDistance = distance
                    nearest = index
                End If
            Next
            Return points(nearest).X
        End Function

        ''' <summary>
        ''' Extracts all profile segments that intersect the elevation band.
        ''' A segment qualifies if any part of it lies within [lower, upper],
        ''' including segments that span the whole band.
        ''' </summary>
        Private Shared Function ExtractWindowSegments(ByVal points() As GraphDrawing2.DataPoint,
                                                 ByVal lower As Double,
                                                 ByVal upper As Double) As List(Of Tuple(Of GraphDrawing2.DataPoint, GraphDrawing2.DataPoint))
            Dim result As New List(Of Tuple(Of GraphDrawing2.DataPoint, GraphDrawing2.DataPoint))
            For index = 0 To UBound(points) - 1
                Dim first As GraphDrawing2.DataPoint = points(index)
                Dim second As GraphDrawing2.DataPoint = points(index + 1)
                If SegmentIntersectsYBand(first, second, lower, upper) Then
                    result.Add(New Tuple(Of GraphDrawing2.DataPoint, GraphDrawing2.DataPoint)(first, second))
                End If
            Next
            Return result
        End Function

        ''' <summary>
        ''' True if any part of the segment falls within [lower, upper].
        ''' </summary>
        Private Shared Function SegmentIntersectsYBand(ByVal first As GraphDrawing2.DataPoint, ByVal second As GraphDrawing2.DataPoint,
                                                   ByVal lower As Double,
                                                   ByVal upper As Double) As Boolean
            Dim minY As Double = Math.Min(first.Y, second.Y)
            ' Exclude segments entirely above or entirely below the band
            Return Not (Math.Max(first.Y, second.Y) < lower OrElse minY > upper)
        End Function

        ''' <summary>
        ''' Horizontal length of the segment restricted to [lower, upper].
        ''' Clips each endpoint to the band boundary via linear interpolation.
        ''' Returns 0 if the segment lies outside the band.
        ''' </summary>
        Private Shared Function HorizontalLength(ByVal first As GraphDrawing2.DataPoint, ByVal second As GraphDrawing2.DataPoint,
                                            ByVal lower As Double, ByVal upper As Double) As Double
            Dim p0 As GraphDrawing2.DataPoint = first, p1 As GraphDrawing2.DataPoint = second
            If p0.Y < lower AndAlso p1.Y < lower Then Return 0.0
            If p0.Y > upper AndAlso p1.Y > upper Then Return 0.0

            ' Clip both endpoints to the band
            Dim clipped0 As GraphDrawing2.DataPoint = p0, clipped1 As GraphDrawing2.DataPoint = p1
            If clipped0.Y < lower OrElse clipped0.Y > upper Then clipped0 = InterpY(p0, p1, ClampY(clipped0.Y, lower, upper))
            If clipped1.Y < lower OrElse clipped1.Y > upper Then clipped1 = InterpY(p0, p1, ClampY(clipped1.Y, lower, upper))

            Return Math.Abs(clipped1.X - clipped0.X)
        End Function

        Private Shared Function ClampY(ByVal value As Double,
                                   ByVal lower As Double, ByVal upper As Double) As Double
            Return Math.Max(lower, Math.Min(upper, value))
        End Function

        ''' <summary>Linear interpolation of a point at the given elevation.</summary>
        Private Shared Function InterpY(ByVal first As GraphDrawing2.DataPoint, ByVal second As GraphDrawing2.DataPoint, ByVal level As Double) As GraphDrawing2.DataPoint
            If Math.Abs(second.Y - first.Y) < 0.0001 Then Return New GraphDrawing2.DataPoint With {.X = first.X, .Y = level}
            Dim t As Double = (level - first.Y) / (second.Y - first.Y)
            Return New GraphDrawing2.DataPoint With {.X = first.X + t * (second.X - first.X), .Y = level}
        End Function

        ''' <summary>
        ''' Gentleness proxy 1/tan(alpha) = dX/|dY|.
        ''' Higher value = flatter terrace.  Capped at 99.9 for near-horizontal segments.
        ''' </summary>
        Private Shared Function SlopeRatio(ByVal first As GraphDrawing2.DataPoint, ByVal second As GraphDrawing2.DataPoint) As Double
            Dim dx As Double = second.X - first.X
            Dim dy As Double = second.Y - first.Y
            If Math.Abs(dx) < 0.0001 Then Return 0.0 ' vertical — not a terrace
            Dim tanA As Double = dy / dx
            If Math.Abs(tanA) < 0.0001 Then Return 99.9 ' horizontal
            Return 1.0 / Math.Abs(tanA)
        End Function

        ''' <summary>
        ''' dY/dX slope (tan-alpha) of the profile segment whose X range contains x.
        ''' Returns 0 if no segment contains x or the segment is vertical.
        ''' </summary>
        Private Shared Function LocalSlopeAroundX(ByVal points() As GraphDrawing2.DataPoint,
                                                      ByVal x As Double,
                                                      Optional ByVal window As Double = 0.0) As Double
            ' Find the segment whose X range contains x
            For index = 0 To UBound(points) - 1
                If (points(index).X <= x AndAlso points(index + 1).X >= x) OrElse
               (points(index).X >= x AndAlso points(index + 1).X <= x) Then
                    Dim dX As Double = points(index + 1).X - points(index).X
                    Dim dY As Double = points(index + 1).Y - points(index).Y
                    If Math.Abs(dX) < 0.0001 Then Return 0.0
                    Return dY / dX
                End If
            Next

            ' Fallback: no segment found
            Return 0.0
        End Function

        Private Shared Function EstimateWindowX(ByVal minimumWidth As Double,
                                                     ByVal points() As GraphDrawing2.DataPoint) As Double
            ' Window width: a share of the profile's X span, at least the given minimum.
            Dim firstX As Double = points(0).X
            Dim span As Double = Math.Abs(points(UBound(points)).X - firstX)
            Return Math.Max(0.1 * span, 1.0 * minimumWidth)
        End Function

        ''' <summary>
        ''' Mean slope angle of the profile between the lower band level and the
        ''' still-water level, weighted by the horizontal extent of each segment
        ''' inside that zone. Returns 0 if no segment lies in the zone.
        ''' </summary>
        Private Shared Function EstimateMainSeawardSlopeAngle(ByVal points() As GraphDrawing2.DataPoint,
                                                          ByVal lowerLevel As Double,
                                                          ByVal upperLevel As Double,
                                                          ByVal side As Integer) As Double
            Dim weightedSlope As Double = 0.0
            Dim totalWidth As Double = 0.0

            Dim first As Integer = If(side < 0, 0, UBound(points))
            Dim last As Integer = If(side < 0, UBound(points) - 1, 1)
            Dim stepSize As Integer = If(side < 0, +1, -1)
            For index As Integer = first To last Step stepSize
                Dim pt0 As GraphDrawing2.DataPoint = points(index)
                Dim pt1 As GraphDrawing2.DataPoint = points(index + stepSize)
                Dim dY2 As Double = pt1.Y - pt0.Y
                Dim dX2 As Double = pt1.X - pt0.X

                If Math.Abs(dX2) < 0.011 Then Continue For ' vertical / near-vertical skip

                Dim zLow As Double = Math.Min(pt0.Y, pt1.Y)
                Dim zHigh As Double = Math.Max(pt0.Y, pt1.Y)

                ' Clip to [lowerLevel, upperLevel]
                If zHigh < lowerLevel OrElse zLow > upperLevel Then Continue For
                Dim zLo As Double = Math.Max(zLow, lowerLevel)
                Dim zHi As Double = Math.Min(zHigh, upperLevel)

                ' Horizontal extent associated with the clipped interval
                Dim sm As Double = dY2 / dX2 ' dZ/dX local gradient (positive upward)
                Dim xLo As Double, xHi As Double
                If Math.Abs(sm) > 0.011 Then
                    xLo = pt0.X + (zLo - pt0.Y) / sm
                    xHi = pt0.X + (zHi - pt0.Y) / sm
                Else
                    ' near-horizontal: full segment extent
                    xLo = Math.Min(pt0.X, pt1.X)
                    xHi = Math.Max(pt0.X, pt1.X)
                End If
                Dim zoneWidth As Double = Math.Abs(xHi - xLo)
                If zoneWidth > 0.011 Then
                    ' dZ/dX weighted average: numerator accumulates |sm * dx_zone|,
                    ' denominator accumulates |dx_zone|  ->  ratio = mean |dZ/dX|
                    Dim zLocal As Double = Math.Abs(sm)
                    weightedSlope += zLocal * zoneWidth ' numerator
                    totalWidth += zoneWidth             ' denominator (horizontal extent)
                End If

                ' Early terminate when zone is exhausted
                If side < 0 AndAlso zHigh >= upperLevel Then Exit For
                If side >= 0 AndAlso zLow <= upperLevel Then Exit For
            Next

            If totalWidth > 0.011 Then
                Return Math.Atan(weightedSlope / totalWidth)
            End If

            Return 0.0
        End Function
#End Region
#End Region

    End Class

End Module
