Partial Module WallAnalysis2
    Partial Public Class AnalysisSettings

        ''' <summary>
        ''' Returns the largest seismic active pressure over all bands, each band evaluated by
        ''' SeismicSoilPressureWedgeDiscreteStrengthProf with the same wall, slope, stress and
        ''' factor inputs. The running maximum starts at BinaryResources.GetDouble(8), so an empty
        ''' list returns that value and no band can pull the result below it. When subtractStatic is
        ''' True, the static maximum over the same bands is found the same way and only the seismic
        ''' increment is returned. ActiveSoilPressureWedgeDiscreteStrengthProfs calls this with zero
        ''' coefficients and subtractStatic False, so no second pass runs there.
        ''' </summary>
        Public Shared Function SeismicActiveSoilPressureWedgeDiscreteStrengthProfs(ByRef bands As List(Of EarthPressure.AngleBand), ByRef side As Integer, ByRef wallFrictionAngle As Double, ByRef wallFrictionRatio As Double, ByRef wallFrictionType As Integer, ByRef slopeAngle As Double, ByRef verticalStress As Double, ByRef waterPressure As Double, ByRef slabFactor As Double, ByRef isUndrained As Boolean, ByRef cohesionFactor As Double, ByRef undrainedFactor As Double, ByRef frictionFactor As Double, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef kh As Double, ByRef kv As Double, ByVal subtractStatic As Boolean) As Double
            Dim result As Double = BinaryResources.GetDouble(8) 'settozero
            For Each band In bands
                ' A band rejected by its quadrant test returns BinaryResources.GetDouble(3), which
                ' replaces the running value only if it is larger.
                result = Math.Max(SeismicSoilPressureWedgeDiscreteStrengthProf(band, side, isUndrained, wallFrictionAngle, wallFrictionRatio, wallFrictionType, slopeAngle, verticalStress, waterPressure, slabFactor, cohesionFactor, undrainedFactor, frictionFactor, info, kh, kv), result)
            Next
            If subtractStatic Then
                Dim staticResult As Double = BinaryResources.GetDouble(8) 'settozero
                For Each band In bands
                    ' Same inputs as the seismic pass, routed through the static wrapper so the
                    ' sweep runs with kh = kv = 0.
                    staticResult = Math.Max(ActiveSoilPressureWedgeDiscreteStrengthProf(band, side, isUndrained, wallFrictionAngle, wallFrictionRatio, wallFrictionType, slopeAngle, verticalStress, waterPressure, slabFactor, cohesionFactor, undrainedFactor, frictionFactor, info), staticResult)
                Next
                ' The seismic and static maxima may come from different bands; the difference is
                ' clamped at the floor both maxima start from, so the returned increment never
                ' falls below it.
                result = Math.Max(result - staticResult, BinaryResources.GetDouble(8))
            End If
            Return result
        End Function
        ''' <summary>
        ''' Evaluates one band. Its two bounds, in degrees, become a radian sweep range; the band is
        ''' tested against a quadrant that depends on side and, if that test fails and IsEnabled is
        ''' set, retested once after a shift by BinaryResources.GetDouble(10). An accepted band gets
        ''' friction and cohesion reduced by the factors, a wall friction chosen by
        ''' wallFrictionType, and each sweep angle turned into a wedge angle for
        ''' SeismicActiveSoilPressureWedge, keeping the largest pressure.
        ''' </summary>
        Public Shared Function SeismicSoilPressureWedgeDiscreteStrengthProf(ByRef band As EarthPressure.AngleBand, ByRef side As Integer, ByRef isUndrained As Boolean, ByRef wallFrictionAngle As Double, ByRef wallFrictionRatio As Double, ByRef wallFrictionType As Integer, ByRef slopeAngle As Double, ByRef verticalStress As Double, ByRef waterPressure As Double, ByRef slabFactor As Double, ByRef cohesionFactor As Double, ByRef undrainedFactor As Double, ByRef frictionFactor As Double, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef kh As Double, ByRef kv As Double) As Double
            Dim result As Double = BinaryResources.GetDouble(8)
            Dim startAngle As Double = GeometryHelpers.ToRadians(band.FirstValue) 'degtorad(wwa(a))
            Dim endAngle As Double = GeometryHelpers.ToRadians(band.SecondValue) 'degtorad(wwb(a))
            ' Combines both bounds through BinaryResources.GetDouble(17); this value only drives
            ' the quadrant tests, while the sweep runs over startAngle and endAngle.
            Dim midAngle As Double = BinaryResources.GetDouble(17) * (startAngle + endAngle)
            ' The quadrant tests can only replace this with CBool(BinaryResources.GetInt(0)); if
            ' it ends up False the band is rejected without a sweep.
            Dim isValid As Boolean = CBool(BinaryResources.GetInt(1))
            ' Sides at or below BinaryResources.GetInt(1) test for negative sine with positive
            ' cosine; other sides test negative sine with negative cosine. The sweep filter uses
            ' the same cosine sign per side.
            If side <= BinaryResources.GetInt(1) Then
                If Math.Sin(midAngle) < BinaryResources.GetDouble(8) And Math.Cos(midAngle) > BinaryResources.GetDouble(8) Then
                    isValid = CBool(BinaryResources.GetInt(0))
                ElseIf band.IsEnabled = True Then 'if dblslopes then
                    midAngle = midAngle + BinaryResources.GetDouble(10)
                    If Math.Sin(midAngle) < BinaryResources.GetDouble(8) And Math.Cos(midAngle) > BinaryResources.GetDouble(8) Then
                        isValid = CBool(BinaryResources.GetInt(0))
                        startAngle = startAngle + BinaryResources.GetDouble(10)
                        endAngle = endAngle + BinaryResources.GetDouble(10)
                    End If
                End If
            Else
                If Math.Sin(midAngle) < BinaryResources.GetDouble(8) And Math.Cos(midAngle) < BinaryResources.GetDouble(8) Then
                    isValid = CBool(BinaryResources.GetInt(0))
                ElseIf band.IsEnabled = True Then 'if dblslopes then
                    midAngle = midAngle + BinaryResources.GetDouble(10)
                    If Math.Sin(midAngle) < BinaryResources.GetDouble(8) And Math.Cos(midAngle) < BinaryResources.GetDouble(8) Then
                        isValid = CBool(BinaryResources.GetInt(0))
                        startAngle = startAngle + BinaryResources.GetDouble(10)
                        endAngle = endAngle + BinaryResources.GetDouble(10)
                    End If
                End If
            End If
            ' BinaryResources.GetDouble(3) marks a rejected band; the active caller combines it
            ' with Math.Max, the passive caller filters it against BinaryResources.GetDouble(8).
            If isValid = False Then
                Return BinaryResources.GetDouble(3)
            Else
                ' FrictionRatio is read as an angle in degrees; cohesion is the band's average
                ' value scaled by info.Offset.
                Dim friction As Double = GeometryHelpers.ToRadians(band.FrictionRatio) 'degtorad(FRa(a))
                Dim cohesion As Double = band.AverageValue * info.Offset 'pcpav(a)
                ' Undrained bands drop friction and take cohesion from UndrainedStrength divided
                ' by undrainedFactor; a zero factor yields an infinite or NaN cohesion through
                ' floating-point division, not an exception.
                If isUndrained = True Then 'if sua then
                    friction = BinaryResources.GetDouble(8) 'settozero
                    cohesion = band.UndrainedStrength * info.Offset / undrainedFactor
                Else
                    ' The friction reduction acts on the tangent: 30 degrees with frictionFactor
                    ' 1.5 gives atan(0.577 / 1.5) = atan(0.385), about 21.1 degrees. It applies
                    ' only when the factor exceeds BinaryResources.GetDouble(9).
                    cohesion = cohesion / cohesionFactor
                    If frictionFactor > BinaryResources.GetDouble(9) Then friction = Math.Atan(Math.Tan(friction) / frictionFactor)
                End If
                Dim wedgeAngle As Double
                Dim wallFriction As Double = BinaryResources.GetDouble(8) 'settozero
                ' wallFriction keeps its start value unless wallFrictionType exceeds
                ' BinaryResources.GetInt(1). Case GetInt(0) scales the already reduced soil
                ' friction (0.5236 rad times 0.667 gives 0.349 rad); Case GetInt(3) takes
                ' wallFrictionAngle in degrees; other types keep the start value.
                If wallFrictionType > BinaryResources.GetInt(1) Then
                    Select Case wallFrictionType
                        Case BinaryResources.GetInt(0)
                            wallFriction = friction * wallFrictionRatio
                        Case BinaryResources.GetInt(3)
                            wallFriction = GeometryHelpers.ToRadians(wallFrictionAngle)
                    End Select
                End If
                If side <= BinaryResources.GetInt(1) Then
                    ' The bounds and step are evaluated once, from the smaller bound to the larger
                    ' in steps of BinaryResources.GetDouble(9), so the order of the band's values
                    ' does not matter; the larger bound is visited only if the steps land on it.
                    ' Angles with the wrong cosine sign for the side, or with sine not below
                    ' BinaryResources.GetDouble(687), are skipped.
                    For angle As Double = Math.Min(startAngle, endAngle) To Math.Max(startAngle, endAngle) Step BinaryResources.GetDouble(9)
                        If Math.Cos(angle) > BinaryResources.GetDouble(8) And Math.Sin(angle) < BinaryResources.GetDouble(687) Then
                            ' atan(|sin / cos|) folds the sweep angle into a first-quadrant wedge
                            ' angle so both sides use one formula: 2.5 rad has tangent -0.747,
                            ' giving 0.642 rad, which is pi - 2.5.
                            wedgeAngle = Math.Atan(Math.Abs(Math.Sin(angle) / Math.Cos(angle)))
                            ' The resource flags passed as israd and plandwc decide whether the
                            ' wedge routine converts these radians again and whether it projects
                            ' the result.
                            result = Math.Max(SeismicActiveSoilPressureWedge(friction, wallFriction, slopeAngle, wedgeAngle, cohesion, verticalStress, waterPressure, kh, kv, slabFactor, CBool(BinaryResources.GetInt(0)), BinaryResources.GetDouble(8), CBool(BinaryResources.GetInt(0))), result)
                        End If
                    Next
                Else
                    For angle As Double = Math.Min(startAngle, endAngle) To Math.Max(startAngle, endAngle) Step BinaryResources.GetDouble(9)
                        If Math.Cos(angle) < BinaryResources.GetDouble(8) And Math.Sin(angle) < BinaryResources.GetDouble(687) Then
                            wedgeAngle = Math.Atan(Math.Abs(Math.Sin(angle) / Math.Cos(angle)))
                            result = Math.Max(SeismicActiveSoilPressureWedge(friction, wallFriction, slopeAngle, wedgeAngle, cohesion, verticalStress, waterPressure, kh, kv, slabFactor, CBool(BinaryResources.GetInt(0)), BinaryResources.GetDouble(8), CBool(BinaryResources.GetInt(0))), result)
                        End If
                    Next
                End If
                Return result
            End If
        End Function
        ''' <summary>
        ''' Pressure for one trial wedge under kh and kv. Effective stress (verticalStress minus
        ''' waterPressure) is scaled by the seismic coefficient and by (GetDouble(9) - kv); cohesion
        ''' subtracts a slab term and a term in sqrt(kas) that shrinks as kh grows; when plandwc is
        ''' True the result is projected by |cos(delta + seismic angle - wall angle)|. Angles pass
        ''' through the private ToRadians unless israd is True; slab is only read.
        ''' </summary>
        Public Shared Function SeismicActiveSoilPressureWedge(ByVal phi As Double, ByVal delta As Double, ByVal slope As Double, ByVal wedgeAngle As Double, ByVal cohesion As Double, ByVal verticalStress As Double, ByVal waterPressure As Double, ByVal kh As Double, ByVal kv As Double,
                                                              ByRef slab As Double, ByVal israd As Boolean, Optional ByVal pWallAngleToVert As Double = 0, Optional ByVal plandwc As Boolean = True) As Double
            Dim r1 As Double = ToRadians(phi, israd)
            Dim r2 As Double = ToRadians(delta, israd)
            Dim rsln As Double = ToRadians(slope, israd)
            Dim rsl As Double = ToRadians(wedgeAngle, israd)
            Dim rwa As Double = ToRadians(pWallAngleToVert, israd)
            Dim z = verticalStress - waterPressure
            ' Clamping keeps Math.Sqrt(kas) below from receiving a negative number, which would
            ' give NaN; a NaN coefficient still passes through Math.Max.
            Dim kas As Double = Math.Max(CalculateSeismicCoulombCoefficient(r1, r2, rsln, rwa, rsl, kh, kv), BinaryResources.GetDouble(8))
            ' Seismic inclination; with kh = 0 and a non-zero denominator it is atan(0) = 0, so
            ' the projection reduces to |cos(delta - wall angle)|.
            Dim r4 As Double = Math.Atan(kh / (BinaryResources.GetDouble(9) - kv))
            Dim tau As Double = Math.Max(z * kas * (BinaryResources.GetDouble(9) - kv), BinaryResources.GetDouble(8))
            Dim p3 As Double = cohesion * slab
            ' Cohesion multiplier falling linearly with kh from BinaryResources.GetDouble(155),
            ' floored at BinaryResources.GetDouble(17).
            Dim r5 As Double = Math.Max(BinaryResources.GetDouble(155) - BinaryResources.GetDouble(5) * kh, BinaryResources.GetDouble(17))
            Dim pdwc As Double = BinaryResources.GetDouble(11) * cohesion * Math.Sqrt(kas) * r5
            Dim pas As Double = Math.Max(tau - pdwc - p3, BinaryResources.GetDouble(8))
            Dim wr1 As Double = r2 + r4
            ' With delta 0.349 rad, zero inclination and no wall tilt, pas is multiplied by
            ' cos(0.349) = 0.940.
            If plandwc = True Then pas *= Math.Abs(Math.Cos(wr1 - rwa))
            Return pas
        End Function
        ''' <summary>
        ''' Seismic Coulomb-type active coefficient, all angles in radians. The wedge angle is
        ''' offset by the inclination divided by BinaryResources.GetDouble(11); the result is sin(r2
        ''' - phi)(GetDouble(9) + kh/(GetDouble(9) - kv)) sin(r2 - delta - wallAngle) over
        ''' sin²(r2)(GetDouble(9) - kv) sin(r2 + slope). A zero denominator, as when r2 is zero,
        ''' gives an infinite or NaN value that the caller only clamps with Math.Max.
        ''' </summary>
        Public Shared Function CalculateSeismicCoulombCoefficient(phi As Double, delta As Double, slope As Double, wallAngle As Double, wedgeAngle As Double, kh As Double, kv As Double) As Double
            Dim r1 As Double
            Dim r2 As Double
            Dim r3 As Double
            Dim r4 As Double
            r1 = System.Math.Atan(kh / (BinaryResources.GetDouble(9) - kv))
            r2 = wedgeAngle + r1 / BinaryResources.GetDouble(11)
            r3 = System.Math.Sin(r2) * System.Math.Sin(r2) * (BinaryResources.GetDouble(9) - kv)
            r4 = kh / (BinaryResources.GetDouble(9) - kv)
            Dim r5 = System.Math.Sin(r2 - phi) * (BinaryResources.GetDouble(9) + r4)
            Dim r6 = System.Math.Sin(r2 - delta - wallAngle)
            Dim r7 = System.Math.Sin(r2 + slope)
            Dim rkas As Double = (r5 * r6) / (r3 * r7)
            Dim rsas As Double = BinaryResources.GetDouble(9)
            CalculateSeismicCoulombCoefficient = rkas * rsas
        End Function
        ''' <summary>
        ''' Static passive coefficient. PassiveSoilPressureWedge passes phi, delta, slope, wall
        ''' angle and wedge angle as dA to dE, giving sin(wedge + phi) sin(wedge + delta - wall) /
        ''' (sin²(wedge) sin(wedge - slope)). With phi and wedge 30 degrees and the rest zero: 0.866
        ''' × 0.5 / (0.25 × 0.5) = 3.464. The denominator vanishes when the wedge angle is zero or
        ''' equals the slope.
        ''' </summary>
        Private Shared Function CalculateCoulombCoefficientKp(ByVal dA As Double, ByVal dB As Double, ByVal dC As Double, ByVal dD As Double, ByVal dE As Double) As Double
            Dim r1 As Double
            Dim r2 As Double
            Dim r3 As Double
            r1 = System.Math.Sin(dE) * System.Math.Sin(dE)
            r2 = System.Math.Sin(dE + dA)
            r3 = System.Math.Sin(dE + dB - dD)
            Return r2 * r3 / (r1 * System.Math.Sin(dE - dC))
        End Function
        ''' <summary>
        ''' Unqualified two-argument ToRadians calls in the wedge routines bind to this helper, not
        ''' GeometryHelpers.ToRadians; non-radian input is multiplied by GetDouble(10) /
        ''' GetDouble(90).
        ''' </summary>
        Private Shared Function ToRadians(ByVal t As Double, ByVal israd As Boolean) As Double
            If israd = True Then
                Return t
            Else
                Return t * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            End If
        End Function
        ' The static active pressure of the strength bands: the largest over the bands, the seismic routine above
        ' with no seismic coefficients (kh = kv = 0) and nothing subtracted
        Public Shared Function ActiveSoilPressureWedgeDiscreteStrengthProfs(ByRef bands As List(Of EarthPressure.AngleBand), ByRef side As Integer, ByRef wallFrictionAngle As Double, ByRef wallFrictionRatio As Double, ByRef wallFrictionType As Integer, ByRef slopeAngle As Double, ByRef verticalStress As Double, ByRef waterPressure As Double, ByRef slabFactor As Double, ByRef isUndrained As Boolean, ByRef cohesionFactor As Double, ByRef undrainedFactor As Double, ByRef frictionFactor As Double, ByRef info As ProjectInfoHelper.ProjectInfo2) As Double
            Return SeismicActiveSoilPressureWedgeDiscreteStrengthProfs(bands, side, wallFrictionAngle, wallFrictionRatio, wallFrictionType, slopeAngle, verticalStress, waterPressure, slabFactor, isUndrained, cohesionFactor, undrainedFactor, frictionFactor, info, 0.0, 0.0, False)
        End Function
        ' One band's static active pressure: the band's seismic wedge with no seismic coefficients (kh = kv = 0)
        Public Shared Function ActiveSoilPressureWedgeDiscreteStrengthProf(ByRef band As EarthPressure.AngleBand, ByRef side As Integer, ByRef isUndrained As Boolean, ByRef wallFrictionAngle As Double, ByRef wallFrictionRatio As Double, ByRef wallFrictionType As Integer, ByRef slopeAngle As Double, ByRef verticalStress As Double, ByRef waterPressure As Double, ByRef slabFactor As Double, ByRef cohesionFactor As Double, ByRef undrainedFactor As Double, ByRef frictionFactor As Double, ByRef info As ProjectInfoHelper.ProjectInfo2) As Double
            Return SeismicSoilPressureWedgeDiscreteStrengthProf(band, side, isUndrained, wallFrictionAngle, wallFrictionRatio, wallFrictionType, slopeAngle, verticalStress, waterPressure, slabFactor, cohesionFactor, undrainedFactor, frictionFactor, info, 0.0, 0.0)
        End Function
        ''' <summary>
        ''' Passive resistance is the smallest band value at or above BinaryResources.GetDouble(8),
        ''' starting from BinaryResources.GetDouble(688); an empty list, or one with no qualifying
        ''' band, returns that start value unchanged.
        ''' </summary>
        Public Shared Function PassiveSoilPressureWedgeDiscreteStrengthProfs(ByRef bands As List(Of EarthPressure.AngleBand), ByRef side As Integer, ByRef wallFrictionAngle As Double, ByRef wallFrictionRatio As Double, ByRef wallFrictionType As Integer, ByRef slopeAngle As Double, ByRef verticalStress As Double, ByRef waterPressure As Double, ByRef slabFactor As Double, ByRef isUndrained As Boolean, ByRef cohesionFactor As Double, ByRef undrainedFactor As Double, ByRef frictionFactor As Double, ByRef info As ProjectInfoHelper.ProjectInfo2) As Double
            Dim result As Double = BinaryResources.GetDouble(688) 'largenumber
            For Each band In bands
                Dim pressure As Double = PassiveSoilPressureWedgeDiscreteStrengthProf(band, side, isUndrained, wallFrictionAngle, wallFrictionRatio, wallFrictionType, slopeAngle, verticalStress, waterPressure, slabFactor, cohesionFactor, undrainedFactor, frictionFactor, info)
                If pressure >= BinaryResources.GetDouble(8) Then result = Math.Min(pressure, result)
            Next
            Return result
        End Function
        ''' <summary>
        ''' Same quadrant test, optional shift, strength reduction and wall-friction choice as the
        ''' seismic active band routine, but each sweep angle goes to PassiveSoilPressureWedge with
        ''' no seismic coefficients. The largest wedge value is kept within the band, while the
        ''' caller takes the smallest across bands.
        ''' </summary>
        Public Shared Function PassiveSoilPressureWedgeDiscreteStrengthProf(ByRef band As EarthPressure.AngleBand, ByRef side As Integer, ByRef isUndrained As Boolean, ByRef wallFrictionAngle As Double, ByRef wallFrictionRatio As Double, ByRef wallFrictionType As Integer, ByRef slopeAngle As Double, ByRef verticalStress As Double, ByRef waterPressure As Double, ByRef slabFactor As Double, ByRef cohesionFactor As Double, ByRef undrainedFactor As Double, ByRef frictionFactor As Double, ByRef info As ProjectInfoHelper.ProjectInfo2) As Double
            Dim result As Double = BinaryResources.GetDouble(8)
            Dim startAngle As Double = GeometryHelpers.ToRadians(band.FirstValue)
            Dim endAngle As Double = GeometryHelpers.ToRadians(band.SecondValue)
            Dim midAngle As Double = BinaryResources.GetDouble(17) * (startAngle + endAngle)
            Dim isValid As Boolean = CBool(BinaryResources.GetInt(1))
            If side <= BinaryResources.GetInt(1) Then
                If Math.Sin(midAngle) < BinaryResources.GetDouble(8) And Math.Cos(midAngle) > BinaryResources.GetDouble(8) Then
                    isValid = CBool(BinaryResources.GetInt(0))
                ElseIf band.IsEnabled = True Then 'if dblslopes then
                    midAngle = midAngle + BinaryResources.GetDouble(10)
                    If Math.Sin(midAngle) < BinaryResources.GetDouble(8) And Math.Cos(midAngle) > BinaryResources.GetDouble(8) Then
                        isValid = CBool(BinaryResources.GetInt(0))
                        startAngle = startAngle + BinaryResources.GetDouble(10)
                        endAngle = endAngle + BinaryResources.GetDouble(10)
                    End If
                End If
            Else
                If Math.Sin(midAngle) < BinaryResources.GetDouble(8) And Math.Cos(midAngle) < BinaryResources.GetDouble(8) Then
                    isValid = CBool(BinaryResources.GetInt(0))
                ElseIf band.IsEnabled = True Then 'if dblslopes then
                    midAngle = midAngle + BinaryResources.GetDouble(10)
                    If Math.Sin(midAngle) < BinaryResources.GetDouble(8) And Math.Cos(midAngle) < BinaryResources.GetDouble(8) Then
                        isValid = CBool(BinaryResources.GetInt(0))
                        startAngle = startAngle + BinaryResources.GetDouble(10)
                        endAngle = endAngle + BinaryResources.GetDouble(10)
                    End If
                End If
            End If
            If isValid = False Then
                Return BinaryResources.GetDouble(3)
            Else
                Dim friction As Double = GeometryHelpers.ToRadians(band.FrictionRatio) 'degtorad(FRa(a))
                Dim cohesion As Double = band.AverageValue * info.Offset 'pcpav(a)
                If isUndrained = True Then 'if sua then
                    friction = BinaryResources.GetDouble(8) 'settozero
                    cohesion = band.UndrainedStrength * info.Offset / undrainedFactor
                Else
                    cohesion = cohesion / cohesionFactor

                    If frictionFactor > BinaryResources.GetDouble(9) Then
                        friction = Math.Atan(Math.Tan(friction) / frictionFactor)
                    End If
                End If
                Dim wedgeAngle As Double
                Dim wallFriction As Double = BinaryResources.GetDouble(8) 'settozero
                If wallFrictionType > BinaryResources.GetInt(1) Then
                    Select Case wallFrictionType
                        Case BinaryResources.GetInt(0)
                            wallFriction = friction * wallFrictionRatio
                        Case BinaryResources.GetInt(3)
                            wallFriction = GeometryHelpers.ToRadians(wallFrictionAngle)
                    End Select
                End If
                If side <= BinaryResources.GetInt(1) Then
                    For angle As Double = Math.Min(startAngle, endAngle) To Math.Max(startAngle, endAngle) Step BinaryResources.GetDouble(9)
                        If Math.Cos(angle) > BinaryResources.GetDouble(8) And Math.Sin(angle) < BinaryResources.GetDouble(687) Then
                            wedgeAngle = Math.Atan(Math.Abs(Math.Sin(angle) / Math.Cos(angle)))
                            result = Math.Max(PassiveSoilPressureWedge(friction, wallFriction, slopeAngle, wedgeAngle, cohesion, verticalStress, waterPressure, slabFactor, CBool(BinaryResources.GetInt(0)), BinaryResources.GetDouble(8), CBool(BinaryResources.GetInt(0))), result)
                        End If
                    Next
                Else
                    For angle As Double = Math.Min(startAngle, endAngle) To Math.Max(startAngle, endAngle) Step BinaryResources.GetDouble(9)
                        If Math.Cos(angle) < BinaryResources.GetDouble(8) And Math.Sin(angle) < BinaryResources.GetDouble(687) Then
                            wedgeAngle = Math.Atan(Math.Abs(Math.Sin(angle) / Math.Cos(angle)))
                            result = Math.Max(PassiveSoilPressureWedge(friction, wallFriction, slopeAngle, wedgeAngle, cohesion, verticalStress, waterPressure, slabFactor, CBool(BinaryResources.GetInt(0)), BinaryResources.GetDouble(8), CBool(BinaryResources.GetInt(0))), result)
                        End If
                    Next
                End If
                Return result
            End If
        End Function
        ''' <summary>
        ''' Passive pressure for one trial wedge: effective stress times the static coefficient plus
        ''' both cohesion terms, floored, then projected by |cos(delta - wall angle)| when plandwc
        ''' is True. Effective stress 100, kps 3.464, no cohesion and delta 0 give 346.4.
        ''' </summary>
        Public Shared Function PassiveSoilPressureWedge(ByVal phi As Double, ByVal delta As Double, ByVal slope As Double, ByVal wedgeAngle As Double, ByVal cohesion As Double, ByVal verticalStress As Double, ByVal waterPressure As Double, ByRef slab As Double, ByVal israd As Boolean,
                                                                 Optional ByVal pWallAngleToVert As Double = 0, Optional ByVal plandwc As Boolean = True) As Double
            Dim r1 As Double = ToRadians(phi, israd)
            Dim r2 As Double = ToRadians(delta, israd)
            Dim rsln As Double = ToRadians(slope, israd)
            Dim rsl As Double = ToRadians(wedgeAngle, israd)
            Dim rwa As Double = ToRadians(pWallAngleToVert, israd)
            Dim z = verticalStress - waterPressure
            Dim kps As Double = Math.Max(CalculateCoulombCoefficientKp(r1, r2, rsln, rwa, rsl), BinaryResources.GetDouble(8))
            Dim tau As Double = Math.Max(z * kps, BinaryResources.GetDouble(8))
            Dim p3 As Double = cohesion * slab
            Dim pdwc As Double = BinaryResources.GetDouble(11) * cohesion * Math.Sqrt(kps)
            Dim pas As Double = Math.Max(tau + pdwc + p3, BinaryResources.GetDouble(8))
            ' No seismic inclination is added to the wall friction before projecting, unlike the
            ' seismic routine.
            Dim wr1 As Double = r2
            If plandwc = True Then pas *= Math.Abs(Math.Cos(wr1 - rwa))
            Return pas
        End Function


    End Class

    ''' <summary>
    ''' A value type whose three fields are arrays, so copies of the structure share the same
    ''' arrays; they stay Nothing until assigned and IsCalculated defaults to False.
    ''' </summary>
    Public Structure ArchingRatios
        Public IsCalculated As Boolean
        Public Pressures As Double()
        Public Inclinations As Double()
        Public Elevations As Double()
    End Structure
End Module
