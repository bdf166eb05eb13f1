Imports SurfaceLineModule

Partial Module SlopeStability2
    Partial Public Class SlopeAnalysis
        ''' <summary>
        ''' Detects depth ranges containing soft soil layers and fills a list of (Z1, Z2, average softness) entries, softest first.
        ''' </summary>
        Public Shared Sub IdentifySoftDepthRangesDepthAware(ByRef clsSTB As BoringHelpers.Boring, ByRef sgt As CountryLookup.ProjectModel, _
                                               ByRef designSection As SummaryTableBuilder.DesignSection, ByVal BenchNo As Integer, _
                                               ByRef Soil_List As SoilCodeDefaults.SoilCodeSet, _
                                               ByRef XData As SlopeSearchSettings, _
                                               ByRef MYBoreholes As List(Of EarthPressure.SoilLayer2), _
                                               ByRef soft_ranges As List(Of Double())) '(0)=Z1, (1)=Z2, (2)=average softness
            Try
                soft_ranges.Clear()
                ' Thresholds for what counts as "soft"
                Dim chat As Double = BinaryResources.GetDouble(316) 'kN/m2
                Dim alpha_limit As Double = BinaryResources.GetDouble(3247)
                If designSection.ProjectInfo.UnitSystem <> 2 Then
                    chat *= UnitConversions.DetermineUnitConvertorStress(2, designSection.ProjectInfo.UnitSystem)
                End If

                ' Scan depth with dynamic range based on slope stability requirements
                Dim xL As Double = Math.Min(XData.AUTO_XLmin, XData.AUTO_XRmin) - BinaryResources.GetDouble(60)
                Dim xR As Double = Math.Max(XData.AUTO_XLmax, XData.AUTO_XRmax) + BinaryResources.GetDouble(60)

                Dim exploration_bottom As Double = designSection.ProjectInfo.Bottom

                ' Use exploration bottom as the scanning limit
                Dim scan_bottom As Double = exploration_bottom

                Dim middlePoint = (xL + xR) / 2
                Dim surface_Y = SurfaceCalculations.Y_SurfaceGeneral(BenchNo, middlePoint, designSection, sgt)

                Dim scan_top = surface_Y
                Dim scan_height = Math.Abs(scan_top - scan_bottom)

                ' Get the layer boundary elevations
                Dim layer_boundaries As List(Of Double) = clsSTB.GenerateLayerAwareSearchElevations(scan_top, scan_height)

                ' Safety check: ensure we have layer boundaries
                If layer_boundaries.Count = 0 Then Return

                ' Scan for soft layers ONLY at layer boundaries
                Dim scan_lines As Integer = BinaryResources.GetInt(21)
                Dim x_spacing As Double = (xR - xL) / scan_lines
                Dim average_firmness(layer_boundaries.Count - 1) As Double

                ' Sample at vertical lines and accumulate softness at layer boundary elevations
                For ix As Integer = 0 To scan_lines
                    Dim xk As Double = xL + ix * x_spacing

                    ' Sample ONLY at layer boundary elevations
                    For k As Integer = 0 To layer_boundaries.Count - 1
                        Try
                            Dim Zk As Double = layer_boundaries(k)

                            ' Only sample within exploration range
                            If (Zk >= scan_bottom) Then
                                Dim ground_y As Double = SurfaceCalculations.Y_SurfaceGeneral(BenchNo, xk, designSection, sgt)
                                If (Zk <= ground_y - 2) Then ' Sample below surface
                                    Dim MaterialPointq = UnitConversions.SoilAt_XYZ_DS(BenchNo, xk, Zk, _
                                                                             designSection, clsSTB, MYBoreholes, Soil_List, True, _
                                                                             designSection.UseCustomLineMode, False, False, Nothing, sgt, 0)
                                    If MaterialPointq IsNot Nothing Then
                                        MaterialPointq.Cohesion *= designSection.ProjectInfo.w

                                        Dim Qu = CalculateSoftnessFactor(MaterialPointq, chat, alpha_limit)

                                        ' Accumulate softness value at this layer boundary
                                        average_firmness(k) += Qu
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                            ' Skip this sample point if there's an error
                            Continue For
                        End Try
                    Next
                Next

                ' Average the softness at each layer boundary over all scan lines
                For k As Integer = 0 To layer_boundaries.Count - 1
                    average_firmness(k) /= (scan_lines + 1)  ' Average over all scan lines
                Next

                ' Identify continuous depth ranges with significant softness
                Dim in_soft_range As Boolean = False
                Dim range_start_index As Integer = -1
                Dim min_thickness As Double = BinaryResources.GetDouble(9)
                Dim range_firmness As Double() = Nothing

                Dim softZ_threshold As Double = BinaryResources.GetDouble(5)
                ' Scan layer boundaries for continuous "soft" zones
                For k As Integer = 0 To layer_boundaries.Count - 1
                    ' A level is soft when its average softness reaches the threshold
                    If average_firmness(k) >= softZ_threshold Then
                        If Not in_soft_range Then
                            ' Start of a potential soft range
                            in_soft_range = True
                            range_start_index = k
                        End If
                    Else
                        ' Not soft at this level
                        If in_soft_range Then
                            ' End of current soft range
                            in_soft_range = False
                            Dim thickness As Double = Math.Abs(layer_boundaries(range_start_index) - layer_boundaries(k - 1))
                            If thickness >= min_thickness Then ' Minimum thickness
                                ' Calculate average softness for this range
                                Dim range_avg_firmness As Double = 0.0 ' Start with no softness
                                For ix As Integer = range_start_index To k - 1
                                    range_avg_firmness += average_firmness(ix)
                                Next
                                range_avg_firmness /= (k - range_start_index) ' Average over the levels of the range

                                range_firmness = {layer_boundaries(range_start_index), layer_boundaries(k - 1), range_avg_firmness}
                                soft_ranges.Add(range_firmness)
                            End If
                        End If
                    End If
                Next

                ' Handle case where soft range extends to the bottom
                If in_soft_range Then
                    Dim thickness As Double = Math.Abs(layer_boundaries(range_start_index) - layer_boundaries(layer_boundaries.Count - 1))
                    If thickness >= min_thickness Then
                        Dim range_avg_firmness As Double = 0.0
                        For ix As Integer = range_start_index To layer_boundaries.Count - 1
                            range_avg_firmness += average_firmness(ix)
                        Next
                        range_avg_firmness /= (layer_boundaries.Count - range_start_index) ' Average over the levels of the range
                        range_firmness = {layer_boundaries(range_start_index), layer_boundaries(layer_boundaries.Count - 1), range_avg_firmness}
                        soft_ranges.Add(range_firmness)
                    End If
                End If

                ' Sort soft ranges by average softness, softest first
                soft_ranges.Sort(Function(a, b) b(2).CompareTo(a(2)))

            Catch ex As Exception
                ' If soft range detection fails, return empty list
                soft_ranges.Clear()
            End Try
        End Sub

        ''' <summary>
        ''' Scores how soft a soil is from its cohesion, friction and name.
        ''' </summary>
        Private Shared Function CalculateSoftnessFactor(ByRef MaterialPointq As EarthPressure.SoilLayer2, _
                                                        ByVal Coh_min As Double, _
                                                        ByVal FR_min As Double) As Double
            Try
                Dim softness_factor As Double = 0.0

                If MaterialPointq.SoilType = 1 Then
                    If MaterialPointq.FrictionAngle = 0.0 Then
                        ' No friction value: judge softness by cohesion
                        ' Softer (lower c) gives a higher factor

                        If MaterialPointq.Cohesion < Coh_min Then
                            softness_factor += (Coh_min - MaterialPointq.Cohesion) / Coh_min * BinaryResources.GetDouble(9)
                        End If

                    Else
                        If MaterialPointq.FrictionAngle < FR_min Then
                            softness_factor += (FR_min - MaterialPointq.FrictionAngle) / FR_min * BinaryResources.GetDouble(9)
                        End If
                    End If
                Else
                    If MaterialPointq.FrictionAngle < FR_min Then
                        softness_factor += (FR_min - MaterialPointq.FrictionAngle) / FR_min * BinaryResources.GetDouble(9)
                    End If
                End If

                ' Boost softness for matching soil names
                Dim soil_name As String = MaterialPointq.Name.ToLower()
                If soil_name.Contains("sand") Or soil_name.Contains("cat") Or
                soil_name.Contains("peat") Or soil_name.Contains("clay") Then
                    softness_factor += BinaryResources.GetDouble(82)
                Else
                    ' Also check description for type clues
                    Dim desc As String = MaterialPointq.Description.ToLower()
                    If desc.Contains("sand") Or desc.Contains("cat") Or
                   desc.Contains("peat") Or desc.Contains("clay") Then
                        softness_factor += BinaryResources.GetDouble(82)
                    End If
                End If

                ' Cap the softness factor
                Return Math.Min(BinaryResources.GetDouble(9), softness_factor)

            Catch ex As Exception
                Return 0.0
            End Try
        End Function

        ''' <summary>
        ''' Generates critical surfaces targeting specific depth ranges containing soft soil layers.
        ''' </summary>
        Public Shared Sub GenerateSurfacesTargetingDepthRange(ByVal ZZ1 As Double, ByVal ZZ2 As Double, _
                                                              ByVal H_range_center As Double, ByVal Z_first As Double, _
                                                              ByRef sur As SlopeSearchSettings, ByRef designSection As SummaryTableBuilder.DesignSection, _
                                                              ByVal BenchNo As Integer, ByRef numCri As Integer, _
                                                              ByRef Soil_List As SoilCodeDefaults.SoilCodeSet, ByRef clsSTB As BoringHelpers.Boring, _
                                                              ByRef Boreholes As List(Of EarthPressure.SoilLayer2), ByRef sgt As CountryLookup.ProjectModel,
                                                              ByVal min_bottom_to_Ys As Integer, _
                                                              ByRef foundSurfaces As List(Of SurfaceLine), _
                                                              ByVal XL As Double, ByVal XR As Double, _
                                                              ByVal y_Bottom As Double, _
                                                              ByRef river_points As Double(), _
                                                              ByRef river_pointsL As Double())
            Try
                Dim NUM_TENSION_CIRCLES = 3
                ' Scan through the depth range with small increments
                Dim dy As Double = ZZ1 - ZZ2
                For k As Integer = 0 To NUM_TENSION_CIRCLES - 1
                    Try
                        ' Scan through the entire range systematically
                        Dim dxy As Double = ((k / NUM_TENSION_CIRCLES) - BinaryResources.GetDouble(17)) * dy * BinaryResources.GetDouble(155)
                        Dim center_z_k As Double = H_range_center + dxy

                        ' Generate radius variants
                        Dim x_shift_l As Double = (sur.AUTO_XLmax - sur.AUTO_XLmin) * (k * BinaryResources.GetDouble(5))
                        Dim x_shift_r As Double = (sur.AUTO_XRmax - sur.AUTO_XRmin) * (k * BinaryResources.GetDouble(5))
                        Dim CC As Double = sur.AUTO_XLmin + x_shift_l
                        Dim DD As Double = sur.AUTO_XRmin + x_shift_r

                        ' Ensure they are within the user-defined X-range and have correct order
                        ' XL must always be < XR for a valid surface.
                        CC = Math.Max(sur.AUTO_XLmin, Math.Min(sur.AUTO_XLmax, CC))
                        DD = Math.Max(Math.Min(sur.AUTO_XRmin, sur.AUTO_XRmax), Math.Min(Math.Max(sur.AUTO_XRmin, sur.AUTO_XRmax), DD))


                        ' Create and add the critical surface to the list
                        Dim new_surf As New SurfaceLine()
                        If GenerateDepthTargetedSurface(CC, DD, center_z_k, ZZ1, ZZ2, BenchNo, designSection,
                                                        min_bottom_to_Ys, numCri, Soil_List, clsSTB, Boreholes, sur,
                                                         sgt, new_surf, river_points, river_pointsL) Then
                            foundSurfaces.Add(new_surf)
                        End If
                    Catch ex As Exception
                        Continue For
                    End Try
                Next
            Catch ex As Exception
                ' If generation fails, continue without these surfaces
            End Try
        End Sub

        ''' <summary>
        ''' Generates a global critical surface that passes through the specified depth range (Z1,Z2).
        ''' Always generates a complete circular surface that extends below the specified range.
        ''' </summary>
        Public Shared Function GenerateDepthTargetedSurface(ByVal XL As Double, ByVal XR As Double, ByVal Yo As Double, ByVal Z1 As Double, ByVal Z2 As Double,
                                                             ByVal benchNo As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByVal numCri As Integer,
                                                             ByRef NumsurpassL As Integer,
                                                             ByRef SOIL_LIST As SoilCodeDefaults.SoilCodeSet, _
                                                              ByRef clsSTB As BoringHelpers.Boring, _
                                                             ByRef Boreholes As List(Of EarthPressure.SoilLayer2), ByRef sur As SlopeSearchSettings, _
                                                             ByRef sgt As CountryLookup.ProjectModel, ByRef surface As SurfaceLine,
                                                             ByRef river_points As Double(), _
                                                              ByRef river_pointsL As Double()) As Boolean
            Try
                Dim xArr = New Double(numCri) {}
                Dim surface_arr = New Double(numCri) {}

                'STEP 1: Cal Y_ground(x)
                surface = New SurfaceLine()

                xArr(0) = XL
                For i = 0 To numCri - 1
                    xArr(i) = XL + i * (XR - XL) / (numCri)
                Next
                xArr(numCri) = XR
                Dim surfaceY(numCri) As Double  ' Store original surface elevations
                For i = 0 To numCri
                    surfaceY(i) = SurfaceCalculations.Y_SurfaceGeneral(benchNo, xArr(i), designSection, sgt)
                Next
                surface_arr(0) = surfaceY(0)
                surface_arr(numCri) = surfaceY(numCri)

                ' Ground elevations at both ends, restored later
                Dim YR As Double = surfaceY(0)         ' Ground elevation at the left end
                Dim YL As Double = surfaceY(numCri)    ' Ground elevation at the right end

                'STEP 2: Large circle that intersects the specified range

                ' ELEGANT LARGE CIRCLE APPROACH: Start from top, curve to bottom with large radius
                Dim Xco_ma0 = (XL + XR) / 2

                ' Calculate large circle parameters that ensure intersection with the specified range
                Dim Ya_ma0 = Yo
                ' Calculate optimal radius to intersect both ground surface and target range
                Dim R_ma0 As Double
                Dim single_value As Boolean = CalculateThreePointCircle(
                                                XL, surface_arr(0),
                                                XR, surface_arr(numCri),
                                                Xco_ma0, Ya_ma0, Xco_ma0, Ya_ma0, R_ma0)
                If single_value = False Then
                    Xco_ma0 = (XL + XR) / 2
                    Ya_ma0 = Yo + Math.Abs(XR - XL) * BinaryResources.GetDouble(5)
                    R_ma0 = System.Math.Sqrt(System.Math.Pow(Xco_ma0 - XL, 2) + System.Math.Pow(Ya_ma0 - surface_arr(0), 2))
                End If


                'STEP 3: ANALYTIC LARGE CIRCLE GEOMETRY
                'Calculate exact circle surface points using analytic solution
                'Traverse from left to right, calculating corresponding y-value for each x-coordinate

                For i = 0 To numCri - 1
                    Try
                        Dim xDiff As Double = xArr(i) - Xco_ma0
                        Dim discriminant As Double = R_ma0 ^ 2 - xDiff ^ 2

                        If discriminant >= 0 Then
                            Dim sqrt_discriminant As Double = System.Math.Sqrt(discriminant)
                            Dim y_value_2 As Double = Ya_ma0 - sqrt_discriminant

                            ' Use the lower root of the circle
                            surface_arr(i) = y_value_2
                        Else
                            ' Interpolate between the end points
                            surface_arr(i) = surface_arr(0) + (surface_arr(numCri) - surface_arr(0)) * i / numCri
                        End If
                    Catch ex As Exception
                        ' Interpolate between the end points
                        surface_arr(i) = surface_arr(0) + (surface_arr(numCri) - surface_arr(0)) * i / numCri
                    End Try
                Next

                ' Ensure surface stays below ground level with adequate safety margin
                Dim margin As Double = BinaryResources.GetDouble(9)
                For i = 0 To numCri - 1
                    If surface_arr(i) >= surfaceY(i) - margin Then
                        surface_arr(i) = surfaceY(i) - margin
                    End If
                    If surface_arr(i) < designSection.ProjectInfo.Bottom Then
                        surface_arr(i) = designSection.ProjectInfo.Bottom + BinaryResources.GetDouble(9)
                    End If
                Next

                ' Lower the surface where a segment crosses the river profile
                Dim xi As Double
                Dim yi As Double
                For i = 2 To numCri - 1
                    If GeometryHelpers.Path_Segment_Intersect_Array(river_points, river_pointsL, xArr(i - 1), surface_arr(i - 1), xArr(i), surface_arr(i), xi, yi) Then
                        surface_arr(i - 1) = surface_arr(i - 1) - 2
                        If surface_arr(i - 1) < designSection.ProjectInfo.Bottom Then
                            Return False
                        End If
                    End If
                Next

                'STEP 4: Ensure reference points are preserved
                'Restore original surface elevations at reference points
                surfaceY(0) = YR
                surfaceY(numCri) = YL

                TensionCrack_AdjustSurface(xArr, surface_arr, designSection, SOIL_LIST, clsSTB, benchNo, Boreholes, sur, NumsurpassL, designSection.UseCustomLineMode, False, sgt)

                surface.GenerateFromXYvalues(xArr, surface_arr, False, 0, 0)
                Return True

            Catch ex As Exception
                ' If surface generation fails, return False
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Calculates the circle that passes exactly through three specified points.
        ''' This creates a smooth circular arc that hits both boundary points and the depth-range point.
        ''' </summary>
        Public Shared Function CalculateThreePointCircle( _
                                                          ByVal x1 As Double, ByVal y1 As Double, _
                                                          ByVal x2 As Double, ByVal y2 As Double, _
                                                          ByVal x3 As Double, ByVal y3 As Double, _
                                                          ByRef center_x As Double, ByRef center_y As Double, _
                                                          ByRef radius As Double) As Boolean
            Try
                ' Check for collinear points (would cause division by zero)
                If BinaryResources.GetDouble(17) * Math.Abs(x1 * (y2 - y3) + x2 * (y3 - y1) + x3 * (y1 - y2)) < BinaryResources.GetDouble(240) Then
                    Return False ' Points are collinear, no unique circle
                End If

                ' Calculate center using the circumcenter formula
                Dim d1 As Double = x1 ^ 2 + y1 ^ 2
                Dim d2 As Double = x2 ^ 2 + y2 ^ 2
                Dim d3 As Double = x3 ^ 2 + y3 ^ 2

                Dim determinant As Double = 2 * (x1 * (y2 - y3) + x2 * (y3 - y1) + x3 * (y1 - y2))
                If Math.Abs(determinant) < BinaryResources.GetDouble(426) Then Return False

                center_x = (d1 * (y2 - y3) + d2 * (y3 - y1) + d3 * (y1 - y2)) / determinant
                center_y = (d1 * (x3 - x2) + d2 * (x1 - x3) + d3 * (x2 - x1)) / determinant

                ' Calculate radius
                radius = System.Math.Sqrt((center_x - x1) ^ 2 + (center_y - y1) ^ 2)

                ' Validate that all three points are roughly equidistant from center
                Dim r1 As Double = System.Math.Sqrt((center_x - x2) ^ 2 + (center_y - y2) ^ 2)
                Dim r2 As Double = System.Math.Sqrt((center_x - x3) ^ 2 + (center_y - y3) ^ 2)

                If Math.Abs(radius - r1) > BinaryResources.GetDouble(16) Or Math.Abs(radius - r2) > BinaryResources.GetDouble(16) Then
                    Return False ' Points don't form a valid circle
                End If

                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Generates multiple depth-range tension cracked surfaces for up to 3 strongest soft layers.
        ''' Creates enhanced surfaces for each depth range and adds them to the surface list.
        ''' </summary>
        Public Shared Sub GenerateMultiDepthRangeSurfaces(ByRef soft_ranges As List(Of Double()), ByRef sur As SlopeSearchSettings, _
                                                          ByRef designSection As SummaryTableBuilder.DesignSection, ByVal BenchNo As Integer, _
                                                          ByRef numCri As Integer, ByRef Soil_List As SoilCodeDefaults.SoilCodeSet, _
                                                          ByRef clsSTB As BoringHelpers.Boring, ByRef Boreholes As List(Of EarthPressure.SoilLayer2), _
                                                          ByRef sgt As CountryLookup.ProjectModel, ByVal min_bottom_to_Ys As Integer, _
                                                          ByRef foundSurfaces As List(Of SurfaceLine), _
                                                          ByVal XL As Double, ByVal XR As Double, _
                                                          ByVal y_Bottom As Double, _
                                                          ByRef river_points As Double(), _
                                                          ByRef river_pointsL As Double())
            Try
                ' Generate enhanced surfaces for up to 3 strongest soft layers
                Dim max_layers_to_process As Integer = Math.Min(2, soft_ranges.Count - 1)  ' Process up to 3 layers

                For i As Integer = 0 To max_layers_to_process - 1
                    For j As Integer = i + 1 To Math.Min(i + 1, soft_ranges.Count - 1)  ' Use adjacent layers if available
                        Try

                            Dim range1 As Double() = soft_ranges(i)
                            Dim range2 As Double() = soft_ranges(j)
                            Dim ZZ1 As Double = range1(0)
                            Dim ZZ2 As Double = range2(1)

                            Dim H_center As Double = (((range1(0) + range1(1)) / 2 + (range2(0) + range2(1)) / 2) / 2)
                            Dim XLL As Double = sur.AUTO_XLmin + (sur.AUTO_XLmax - sur.AUTO_XLmin) * BinaryResources.GetDouble(82)
                            Dim XRR As Double = sur.AUTO_XRmin + (sur.AUTO_XRmax - sur.AUTO_XRmin) * BinaryResources.GetDouble(155)

                            ' Create critical surface within the specified range
                            Dim NewSurface As New SurfaceLine()
                            If GenerateDepthTargetedSurface(XLL, XRR, H_center, ZZ1, ZZ2, BenchNo, designSection, min_bottom_to_Ys, numCri, Soil_List, clsSTB,
                                                  Boreholes, sur, sgt, NewSurface, river_points, river_pointsL) Then
                                foundSurfaces.Add(NewSurface)
                            End If

                        Catch ex As Exception
                            ' Continue with next layer if one fails
                            Continue For
                        End Try
                    Next
                Next

            Catch ex As Exception
                ' If multi-layer generation fails entirely, continue with standard critical search
            End Try
        End Sub

    End Class


End Module
