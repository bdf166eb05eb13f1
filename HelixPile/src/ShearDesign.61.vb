' Builds piecewise-linear lookup tables whose coordinates all come from BinaryResources by index,
' then reads values off them for fire-exposed slabs. The tables cover scaled time curves, concrete
' and steel strength ratios against temperature, a Kc adjustment and a slab temperature profile by
' distance and fire time. The list-building methods only return points. The evaluating methods
' pass those lists to GeometryHelpers.Find_VALatX and, between two tabulated fire times, combine
' two lookups with GeometryHelpers.Find_VALinBetweenX. No fields are kept, and every call rebuilds
' its tables from the project it is given, so a change to UnitSystem, Span or Scale shows on the
' next call.
Partial Module ShearDesign
    Partial Public Class ShearCalculator

#Region "Temperature-Time Curves for Slabs Relative to Reduce results in comparasion between T1min/T2std"
        ''' <summary>
        ''' Returns twelve points in the order they are added, with both coordinates multiplied by
        ''' the same factor, so the unit branch below moves the whole curve along both axes. The
        ''' project is taken ByRef, but nothing here assigns to it.
        ''' </summary>
        Public Function EC2_SlabsReduceT90(ByRef project As ProjectInfoHelper.ProjectInfo2) As List(Of GraphDrawing2.DataPoint)
            Dim points As New List(Of GraphDrawing2.DataPoint)

            ' The factor starts at the resource value at index 241. It is either replaced outright
            ' or multiplied by Span, never both.
            Dim factor As Double = BinaryResources.GetDouble(241)
            ' When UnitSystem matches resource integer 0, the factor becomes a fixed resource
            ' value and Span has no effect. Otherwise Span scales it linearly, so a Span of 2
            ' gives every coordinate twice the value it has with a Span of 1.
            If project.UnitSystem = BinaryResources.GetInt(0) Then
                factor = BinaryResources.GetDouble(1893)
            Else
                factor *= project.Span
            End If

            ' Each point reads an X index and a Y index from a consecutive run (1956 to 1977) and
            ' scales both. Callers receive the points in this Add order.
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1956) * factor, .Y = BinaryResources.GetDouble(1957) * factor})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1958) * factor, .Y = BinaryResources.GetDouble(1959) * factor})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1960) * factor, .Y = BinaryResources.GetDouble(1961) * factor})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1962) * factor, .Y = BinaryResources.GetDouble(1963) * factor})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1964) * factor, .Y = BinaryResources.GetDouble(1965) * factor})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1966) * factor, .Y = BinaryResources.GetDouble(1967) * factor})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1968) * factor, .Y = BinaryResources.GetDouble(1969) * factor})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1970) * factor, .Y = BinaryResources.GetDouble(1971) * factor})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1972) * factor, .Y = BinaryResources.GetDouble(1973) * factor})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1974) * factor, .Y = BinaryResources.GetDouble(1975) * factor})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1976) * factor, .Y = BinaryResources.GetDouble(1977) * factor})
            ' The last X comes from index 443, not from the run above. The T60 and T30 lists also
            ' end on that index, so all three curves end at the same X.
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(443) * factor, .Y = BinaryResources.GetDouble(1978) * factor})
            ' A new list is built on every call, so a caller may change the returned points
            ' without affecting later calls.
            Return points
        End Function

        ''' <summary>
        ''' Same construction as the T90 list, with nine points from the run 1979 to 1995 and both
        ''' axes scaled by the shared factor.
        ''' </summary>
        Public Function EC2_SlabsReduceT60(ByRef project As ProjectInfoHelper.ProjectInfo2) As List(Of GraphDrawing2.DataPoint)
            Dim points As New List(Of GraphDrawing2.DataPoint)

            Dim factor As Double = BinaryResources.GetDouble(241)
            ' This is the same unit test as in the other curve builders. Changing the rule in one
            ' of them without the others would put these curves on different scales.
            If project.UnitSystem = BinaryResources.GetInt(0) Then
                factor = BinaryResources.GetDouble(1893)
            Else
                factor *= project.Span
            End If

            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1979) * factor, .Y = BinaryResources.GetDouble(1980) * factor})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1981) * factor, .Y = BinaryResources.GetDouble(1982) * factor})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1983) * factor, .Y = BinaryResources.GetDouble(1984) * factor})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1985) * factor, .Y = BinaryResources.GetDouble(1986) * factor})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1987) * factor, .Y = BinaryResources.GetDouble(1988) * factor})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1989) * factor, .Y = BinaryResources.GetDouble(1990) * factor})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1991) * factor, .Y = BinaryResources.GetDouble(1992) * factor})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1993) * factor, .Y = BinaryResources.GetDouble(1994) * factor})
            ' Ends on X index 443, like the T90 and T30 lists.
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(443) * factor, .Y = BinaryResources.GetDouble(1995) * factor})
            Return points
        End Function

        ''' <summary>
        ''' Same construction with eight points from the run 1996 to 2010. This is the shortest of
        ''' the three slab curves.
        ''' </summary>
        Public Function EC2_SlabsReduceT30(ByRef project As ProjectInfoHelper.ProjectInfo2) As List(Of GraphDrawing2.DataPoint)
            Dim points As New List(Of GraphDrawing2.DataPoint)

            Dim factor As Double = BinaryResources.GetDouble(241)
            If project.UnitSystem = BinaryResources.GetInt(0) Then
                factor = BinaryResources.GetDouble(1893)
            Else
                factor *= project.Span
            End If

            ' Both coordinates are scaled here as well. Only the Kc curves further down leave Y
            ' unscaled.
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1996) * factor, .Y = BinaryResources.GetDouble(1997) * factor})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(1998) * factor, .Y = BinaryResources.GetDouble(1999) * factor})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2000) * factor, .Y = BinaryResources.GetDouble(2001) * factor})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2002) * factor, .Y = BinaryResources.GetDouble(2003) * factor})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2004) * factor, .Y = BinaryResources.GetDouble(2005) * factor})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2006) * factor, .Y = BinaryResources.GetDouble(2007) * factor})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2008) * factor, .Y = BinaryResources.GetDouble(2009) * factor})
            ' The last point again uses X index 443, so all three slab curves share their end X.
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(443) * factor, .Y = BinaryResources.GetDouble(2010) * factor})
            Return points
        End Function

#End Region

#Region "Mechanical Material Properties of Concrete As Per EC-2: Part 1.2"


#Region "MMPs of Concrete"

        '###CONCRETE MECHANICAL MATERIAL PROPERTIES

#Region "GENERAL"
#Region "FcTheta_Fck ratio"
        ''' <summary>
        ''' Picks one of four strength-ratio tables from the converted strength that Return_FcMPA
        ''' gives, then returns that table's value at the temperature. The ByRef parameters are only
        ''' read.
        ''' </summary>
        Public Function EC2_FcTHETA_FckRatio(ByRef temperature As Double, ByRef strength As Double, ByRef project As ProjectInfoHelper.ProjectInfo2) As Double
            '1- Find Fc20 in MPa
            Dim fcMpa As Double = Return_FcMPA(strength, project)

            ' Strengths at or below the resource threshold at index 698 go to the normal-concrete
            ' curve. That function returns Object, so CDbl turns its boxed Integer or Double into
            ' a Double.
            If fcMpa <= BinaryResources.GetDouble(698) Then
                Return CDbl(EC2_FireConcrete_FckNormalConcrete(temperature, project))
            ElseIf fcMpa > BinaryResources.GetDouble(698) And If(Not (fcMpa <= BinaryResources.GetDouble(98)), 1, 0) = BinaryResources.GetInt(1) Then
                Return EC2_FcTHETA_FckRatio_Class1(temperature)
            ElseIf fcMpa > BinaryResources.GetDouble(98) And If(Not (fcMpa <= BinaryResources.GetDouble(324)), 1, 0) = BinaryResources.GetInt(1) Then
                Return EC2_FcTHETA_FckRatio_Class2(temperature)
            Else
                ' Anything not caught above lands here. That includes NaN, because every
                ' comparison with NaN is False.
                Return EC2_FcTHETA_FckRatio_Class3(temperature)
            End If
        End Function
        ''' <summary>
        ''' Table of twelve temperature and ratio points. The first three share Y index 9, which
        ''' gives a flat start, and the two points that share Y index 247 give a plateau. The last
        ''' point pairs X index 510 with Y index 8.
        ''' </summary>
        Public Function EC2_FcTHETA_FckRatio_Class1(ByRef temperature As Double) As Double
            '1- Make Table:
            Dim points As New List(Of GraphDrawing2.DataPoint)

            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(9)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(87), .Y = BinaryResources.GetDouble(9)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(97), .Y = BinaryResources.GetDouble(9)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(88), .Y = BinaryResources.GetDouble(247)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(619), .Y = BinaryResources.GetDouble(247)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(443), .Y = BinaryResources.GetDouble(251)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(674), .Y = BinaryResources.GetDouble(234)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(675), .Y = BinaryResources.GetDouble(286)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2011), .Y = BinaryResources.GetDouble(828)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(86), .Y = BinaryResources.GetDouble(1043)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(927), .Y = BinaryResources.GetDouble(241)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(510), .Y = BinaryResources.GetDouble(8)})


            '2- get the ratios
            Dim ratio As Double
            ' Find_VALatX reports through its Boolean result whether it found a value, and the
            ' looked-up value comes back in ratio.
            If GeometryHelpers.Find_VALatX(points, temperature, ratio, BinaryResources.GetInt(1)) Then
                Return ratio
            Else
                ' The fallback reads index 8, the same index as the table's last Y. A failed
                ' lookup therefore gives the same value as the table's final point.
                Return BinaryResources.GetDouble(8)
            End If
        End Function
        ''' <summary>
        ''' A shorter six-point table. Its Y steps from index 9 down to index 234 between X indexes
        ''' 87 and 97, and after that it shares points with the Class1 table.
        ''' </summary>
        Public Function EC2_FcTHETA_FckRatio_Class2(ByRef temperature As Double) As Double

            Dim points As New List(Of GraphDrawing2.DataPoint)
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(9)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(87), .Y = BinaryResources.GetDouble(9)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(97), .Y = BinaryResources.GetDouble(234)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(674), .Y = BinaryResources.GetDouble(234)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(675), .Y = BinaryResources.GetDouble(286)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(510), .Y = BinaryResources.GetDouble(8)})
            Dim ratio As Double
            ' The same lookup and fallback as in Class1. Only the point list differs.
            If GeometryHelpers.Find_VALatX(points, temperature, ratio, BinaryResources.GetInt(1)) Then
                Return ratio
            Else
                Return BinaryResources.GetDouble(8)
            End If
        End Function
        ''' <summary>
        ''' Fourteen points. This table has more intermediate points than the other classes, but it
        ''' starts and ends on the same indexes as Class1.
        ''' </summary>
        Public Function EC2_FcTHETA_FckRatio_Class3(ByRef temperature As Double) As Double
            Dim points As New List(Of GraphDrawing2.DataPoint)
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(9)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(87), .Y = BinaryResources.GetDouble(9)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(97), .Y = BinaryResources.GetDouble(9)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(88), .Y = BinaryResources.GetDouble(234)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(137), .Y = BinaryResources.GetDouble(2)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(443), .Y = BinaryResources.GetDouble(58)})
            ' The Y index here is the named constant IndexTwentyThree instead of a literal number.
            ' It is read the same way as the other indexes.
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(674), .Y = BinaryResources.GetDouble(IndexTwentyThree)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(476), .Y = BinaryResources.GetDouble(5)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(898), .Y = BinaryResources.GetDouble(1)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(675), .Y = BinaryResources.GetDouble(286)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2011), .Y = BinaryResources.GetDouble(828)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(86), .Y = BinaryResources.GetDouble(1043)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(927), .Y = BinaryResources.GetDouble(241)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(510), .Y = BinaryResources.GetDouble(8)})

            Dim ratio As Double
            ' The lookup and fallback are the same as in the other two class tables.
            If GeometryHelpers.Find_VALatX(points, temperature, ratio, BinaryResources.GetInt(1)) Then
                Return ratio
            Else
                Return BinaryResources.GetDouble(8)
            End If
        End Function

#End Region

#Region "FireConcreteAdjust_Kc"
        ''' <summary>
        ''' Returns Kc for a fire time and a distance. At or beyond the end times it reads one
        ''' curve. Between two tabulated times it reads both neighbouring curves at the same clamped
        ''' distance and passes both values, with their times, to Find_VALinBetweenX.
        ''' </summary>
        Public Function EC2_FireConcreteAdjust_Kc(ByRef fireTime As Double, ByRef distance As Double, ByRef project As ProjectInfoHelper.ProjectInfo2) As Double
            '1- Determinte concrete max temperature
            Dim maxDistance As Double
            ' The distance limit is the resource value at index 2012 when UnitSystem matches
            ' resource integer 0. Otherwise it is the value at index 5 times project.Scale. The
            ' curves themselves scale by Span, not Scale.
            If project.UnitSystem = BinaryResources.GetInt(0) Then
                maxDistance = BinaryResources.GetDouble(2012)
            Else
                maxDistance = BinaryResources.GetDouble(5) * project.Scale
            End If
            ' Math.Min caps only large distances, so any depth past the limit is read at the
            ' limit. Negative distances pass through unchanged.
            Dim clampedDistance As Double = Math.Min(maxDistance, distance)

            '2- Adjust for slabs exactly depending on Reduce, clean, no fly ashes
            Dim upperCurve As New List(Of GraphDrawing2.DataPoint)
            Dim lowerCurve As New List(Of GraphDrawing2.DataPoint)
            Dim result, upperTime, lowerTime, upperValue, lowerValue As Double
            ' Fire times at or above the threshold at index 802 use the T240 curve alone, with no
            ' blending.
            If fireTime >= BinaryResources.GetDouble(802) Then
                upperCurve = EC2_FireConcreteAdjust_Kc_T240(project)
                If GeometryHelpers.Find_VALatX(upperCurve, clampedDistance, result, BinaryResources.GetInt(1)) Then
                    Return result
                Else
                    ' This fallback scales the clamped distance, so its result stops growing
                    ' with depth past the clamp limit.
                    Return BinaryResources.GetDouble(247) * clampedDistance
                End If
            ElseIf fireTime <= BinaryResources.GetDouble(195) Then
                ' Fire times at or below the threshold at index 195 use the T30 curve alone. A
                ' failed lookup here returns the value at index 8, not the distance-scaled
                ' fallback used for T240.
                upperCurve = EC2_FireConcreteAdjust_Kc_T30(project)
                If GeometryHelpers.Find_VALatX(upperCurve, clampedDistance, result, BinaryResources.GetInt(1)) Then
                    Return result
                Else
                    Return BinaryResources.GetDouble(8)
                End If
            Else

                ' The bands are separate If blocks, not ElseIf, so each test runs. If bands ever
                ' overlapped, the later match would overwrite the times and curves set here. If
                ' none matches, both times stay zero and both curves stay as the empty lists
                ' declared above.
                If fireTime < BinaryResources.GetDouble(802) And If(Not (fireTime >= BinaryResources.GetDouble(90)), 1, 0) = BinaryResources.GetInt(1) Then
                    ' upperTime is paired with the longer-time curve and lowerTime with the
                    ' shorter one. Find_VALinBetweenX receives them in that upper/lower order.
                    upperTime = BinaryResources.GetDouble(802)
                    lowerTime = BinaryResources.GetDouble(90)
                    upperCurve = EC2_FireConcreteAdjust_Kc_T240(project)
                    lowerCurve = EC2_FireConcreteAdjust_Kc_T180(project)
                End If

                ' The bands step down one pair of curves at a time: T240/T180, T180/T120,
                ' T120/T90, T90/T60, then T60/T30. Each band's lower bound is the next band's
                ' upper bound.
                If fireTime < BinaryResources.GetDouble(90) And If(Not (fireTime >= BinaryResources.GetDouble(99)), 1, 0) = BinaryResources.GetInt(1) Then
                    upperTime = BinaryResources.GetDouble(90)
                    lowerTime = BinaryResources.GetDouble(99)
                    upperCurve = EC2_FireConcreteAdjust_Kc_T180(project)
                    lowerCurve = EC2_FireConcreteAdjust_Kc_T120(project)
                End If
                If fireTime < BinaryResources.GetDouble(99) And If(Not (fireTime >= BinaryResources.GetDouble(198)), 1, 0) = BinaryResources.GetInt(1) Then
                    upperTime = BinaryResources.GetDouble(99)
                    lowerTime = BinaryResources.GetDouble(198)
                    upperCurve = EC2_FireConcreteAdjust_Kc_T120(project)
                    lowerCurve = EC2_FireConcreteAdjust_Kc_T90(project)
                End If
                If fireTime < BinaryResources.GetDouble(198) And If(Not (fireTime >= BinaryResources.GetDouble(98)), 1, 0) = BinaryResources.GetInt(1) Then
                    upperTime = BinaryResources.GetDouble(198)
                    lowerTime = BinaryResources.GetDouble(98)
                    upperCurve = EC2_FireConcreteAdjust_Kc_T90(project)
                    lowerCurve = EC2_FireConcreteAdjust_Kc_T60(project)
                End If
                ' The last band reaches down to the index-195 threshold. Fire times at or below
                ' that value already returned through the T30 branch above.
                If fireTime < BinaryResources.GetDouble(98) And If(Not (fireTime >= BinaryResources.GetDouble(195)), 1, 0) = BinaryResources.GetInt(1) Then
                    upperTime = BinaryResources.GetDouble(98)
                    lowerTime = BinaryResources.GetDouble(195)
                    upperCurve = EC2_FireConcreteAdjust_Kc_T60(project)
                    lowerCurve = EC2_FireConcreteAdjust_Kc_T30(project)
                End If

                '3- Take the values at certain height
                GeometryHelpers.Find_VALatX(upperCurve, clampedDistance, upperValue, BinaryResources.GetInt(1))
                ' The Boolean results of these two lookups are not checked. Whatever they leave in
                ' upperValue and lowerValue is what gets blended.
                GeometryHelpers.Find_VALatX(lowerCurve, clampedDistance, lowerValue, BinaryResources.GetInt(1))
                '4- interpolate betwen the two given times
                result = GeometryHelpers.Find_VALinBetweenX(fireTime, upperTime, upperValue, lowerTime, lowerValue)
                ' The fire time, the band's two times and the two values read at the same clamped
                ' distance determine the result. The distance clamp is therefore the same for both
                ' curves.
                Return result
            End If
        End Function
        ''' <summary>
        ''' Builds twelve points in which only X is multiplied by the factor and Y is used as read.
        ''' A unit or Span change therefore stretches distances but leaves the Kc values themselves
        ''' unchanged.
        ''' </summary>
        Public Function EC2_FireConcreteAdjust_Kc_T240(ByRef project As ProjectInfoHelper.ProjectInfo2) As List(Of GraphDrawing2.DataPoint)
            Dim points As New List(Of GraphDrawing2.DataPoint)

            Dim factor As Double = BinaryResources.GetDouble(241)
            If project.UnitSystem = BinaryResources.GetInt(0) Then
                factor = BinaryResources.GetDouble(1893)
            Else
                factor *= project.Span
            End If
            ' The first X index (2013) is also the first X of the T90 and T30 curves, so those
            ' three curves start at the same distance.
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2013) * factor, .Y = BinaryResources.GetDouble(2014)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2015) * factor, .Y = BinaryResources.GetDouble(2016)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2017) * factor, .Y = BinaryResources.GetDouble(2018)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2019) * factor, .Y = BinaryResources.GetDouble(2020)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2021) * factor, .Y = BinaryResources.GetDouble(2022)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2023) * factor, .Y = BinaryResources.GetDouble(2024)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2025) * factor, .Y = BinaryResources.GetDouble(2026)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2027) * factor, .Y = BinaryResources.GetDouble(2028)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2029) * factor, .Y = BinaryResources.GetDouble(2030)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2031) * factor, .Y = BinaryResources.GetDouble(2032)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2033) * factor, .Y = BinaryResources.GetDouble(2034)})
            ' The last Y is index 9. Every Kc curve here ends on that value, so deep points agree
            ' across fire times and blending between them returns that same value there.
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2035) * factor, .Y = BinaryResources.GetDouble(9)})

            Return points
        End Function
        ''' <summary>
        ''' Thirteen points with the same X-only scaling. Its third Y (index 2022) also appears on
        ''' the T240 curve.
        ''' </summary>
        Public Function EC2_FireConcreteAdjust_Kc_T180(ByRef project As ProjectInfoHelper.ProjectInfo2) As List(Of GraphDrawing2.DataPoint)
            Dim points As New List(Of GraphDrawing2.DataPoint)
            Dim factor As Double = BinaryResources.GetDouble(241)
            If project.UnitSystem = BinaryResources.GetInt(0) Then
                factor = BinaryResources.GetDouble(1893)
            Else
                factor *= project.Span
            End If

            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2036) * factor, .Y = BinaryResources.GetDouble(2037)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2038) * factor, .Y = BinaryResources.GetDouble(2039)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2040) * factor, .Y = BinaryResources.GetDouble(2022)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2041) * factor, .Y = BinaryResources.GetDouble(2042)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2043) * factor, .Y = BinaryResources.GetDouble(2044)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2045) * factor, .Y = BinaryResources.GetDouble(2046)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2047) * factor, .Y = BinaryResources.GetDouble(2048)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2049) * factor, .Y = BinaryResources.GetDouble(2050)})
            ' X index 2051 is shared with the T120 curve, so both curves are sampled at that
            ' distance.
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2051) * factor, .Y = BinaryResources.GetDouble(2052)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2053) * factor, .Y = BinaryResources.GetDouble(2054)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2055) * factor, .Y = BinaryResources.GetDouble(2056)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2057) * factor, .Y = BinaryResources.GetDouble(2058)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2059) * factor, .Y = BinaryResources.GetDouble(9)})

            Return points
        End Function
        ''' <summary>
        ''' Twelve points. Several Y indexes (2024 and 2026) are reused from the T240 curve at
        ''' different distances.
        ''' </summary>
        Public Function EC2_FireConcreteAdjust_Kc_T120(ByRef project As ProjectInfoHelper.ProjectInfo2) As List(Of GraphDrawing2.DataPoint)
            Dim points As New List(Of GraphDrawing2.DataPoint)
            Dim factor As Double = BinaryResources.GetDouble(241)
            If project.UnitSystem = BinaryResources.GetInt(0) Then
                factor = BinaryResources.GetDouble(1893)
            Else
                factor *= project.Span
            End If

            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2060) * factor, .Y = BinaryResources.GetDouble(2061)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2062) * factor, .Y = BinaryResources.GetDouble(2063)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2064) * factor, .Y = BinaryResources.GetDouble(2065)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2066) * factor, .Y = BinaryResources.GetDouble(2067)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2068) * factor, .Y = BinaryResources.GetDouble(2069)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2070) * factor, .Y = BinaryResources.GetDouble(2024)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2071) * factor, .Y = BinaryResources.GetDouble(2026)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2072) * factor, .Y = BinaryResources.GetDouble(2073)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2074) * factor, .Y = BinaryResources.GetDouble(2075)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2051) * factor, .Y = BinaryResources.GetDouble(2076)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2077) * factor, .Y = BinaryResources.GetDouble(2078)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2079) * factor, .Y = BinaryResources.GetDouble(9)})

            Return points
        End Function
        ''' <summary>
        ''' Ten points. This curve's last X is index 443, the same end X used by the slab curves at
        ''' the top of the file.
        ''' </summary>
        Public Function EC2_FireConcreteAdjust_Kc_T90(ByRef project As ProjectInfoHelper.ProjectInfo2) As List(Of GraphDrawing2.DataPoint)
            Dim points As New List(Of GraphDrawing2.DataPoint)
            Dim factor As Double = BinaryResources.GetDouble(241)
            If project.UnitSystem = BinaryResources.GetInt(0) Then
                factor = BinaryResources.GetDouble(1893)
            Else
                factor *= project.Span
            End If

            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2013) * factor, .Y = BinaryResources.GetDouble(2080)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2081) * factor, .Y = BinaryResources.GetDouble(2082)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2083) * factor, .Y = BinaryResources.GetDouble(2084)})
            ' X index 2019 is also used by the T240 curve.
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2019) * factor, .Y = BinaryResources.GetDouble(2085)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2086) * factor, .Y = BinaryResources.GetDouble(2087)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2088) * factor, .Y = BinaryResources.GetDouble(2089)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2090) * factor, .Y = BinaryResources.GetDouble(2091)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2092) * factor, .Y = BinaryResources.GetDouble(2093)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2094) * factor, .Y = BinaryResources.GetDouble(2058)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(443) * factor, .Y = BinaryResources.GetDouble(9)})

            Return points
        End Function
        ''' <summary>
        ''' Nine points. The last two both have Y index 9, so the curve stays flat between those two
        ''' distances.
        ''' </summary>
        Public Function EC2_FireConcreteAdjust_Kc_T60(ByRef project As ProjectInfoHelper.ProjectInfo2) As List(Of GraphDrawing2.DataPoint)
            Dim points As New List(Of GraphDrawing2.DataPoint)
            Dim factor As Double = BinaryResources.GetDouble(241)
            If project.UnitSystem = BinaryResources.GetInt(0) Then
                factor = BinaryResources.GetDouble(1893)
            Else
                factor *= project.Span
            End If

            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2095) * factor, .Y = BinaryResources.GetDouble(2096)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2097) * factor, .Y = BinaryResources.GetDouble(2098)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2099) * factor, .Y = BinaryResources.GetDouble(2100)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2101) * factor, .Y = BinaryResources.GetDouble(2102)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2103) * factor, .Y = BinaryResources.GetDouble(2104)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2105) * factor, .Y = BinaryResources.GetDouble(2106)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2107) * factor, .Y = BinaryResources.GetDouble(2108)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2109) * factor, .Y = BinaryResources.GetDouble(9)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(443) * factor, .Y = BinaryResources.GetDouble(9)})

            Return points
        End Function
        ''' <summary>
        ''' Six points, the fewest of the Kc curves. Like T60, it ends with two points at Y index 9,
        ''' which gives a flat tail.
        ''' </summary>
        Public Function EC2_FireConcreteAdjust_Kc_T30(ByRef project As ProjectInfoHelper.ProjectInfo2) As List(Of GraphDrawing2.DataPoint)
            Dim points As New List(Of GraphDrawing2.DataPoint)
            Dim factor As Double = BinaryResources.GetDouble(241)
            If project.UnitSystem = BinaryResources.GetInt(0) Then
                factor = BinaryResources.GetDouble(1893)
            Else
                factor *= project.Span
            End If
            ' It starts at X index 2013 like T240 and T90, so all three begin at the same
            ' distance.
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2013) * factor, .Y = BinaryResources.GetDouble(2110)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2111) * factor, .Y = BinaryResources.GetDouble(2112)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2113) * factor, .Y = BinaryResources.GetDouble(2106)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2114) * factor, .Y = BinaryResources.GetDouble(2115)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2116) * factor, .Y = BinaryResources.GetDouble(9)})
            points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(443) * factor, .Y = BinaryResources.GetDouble(9)})

            Return points
        End Function

#End Region

#Region "FcTHETA(Fck(Teta,Normal)), NormalConcrete Fck for EC-3 and 4 used in Fy strength reduction Temp ratios..... TEMP DIRECT OVERZERO LIMIT RETURNS>>NO STRENGTH 0"

        ''' <summary>
        ''' Returns Object because the two end branches return integers from GetInt while the middle
        ''' branch returns a Double. Callers must convert the result, as EC2_FcTHETA_FckRatio does
        ''' with CDbl.
        ''' </summary>
        Public Function EC2_FireConcrete_FckNormalConcrete(ByRef temperature As Double, ByRef project As ProjectInfoHelper.ProjectInfo2) As Object

            ' Temperatures at or below the threshold at index 88 return resource integer 0 without
            ' building the table.
            If temperature <= BinaryResources.GetDouble(88) Then
                Return BinaryResources.GetInt(0)
            ElseIf temperature >= BinaryResources.GetDouble(510) Then
                Return BinaryResources.GetInt(1)
            Else
                ' The table's first X (index 88) and last X (index 510) are the same as the two
                ' cut-offs above. So only temperatures strictly inside the table's own range reach
                ' this lookup.
                Dim points As New List(Of GraphDrawing2.DataPoint)
                points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(88), .Y = BinaryResources.GetDouble(9)})
                points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(137), .Y = BinaryResources.GetDouble(248)})
                points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(674), .Y = BinaryResources.GetDouble(373)})
                points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(675), .Y = BinaryResources.GetDouble(286)})
                points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(2011), .Y = BinaryResources.GetDouble(1866)})
                points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(927), .Y = BinaryResources.GetDouble(237)})
                points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(510), .Y = BinaryResources.GetDouble(8)})
                Dim ratio As Double
                ' The lookup's Boolean result is ignored here. ratio, which VB starts at zero,
                ' holds whatever the lookup leaves in it.
                GeometryHelpers.Find_VALatX(points, temperature, ratio, BinaryResources.GetInt(1))
                Return ratio
            End If
        End Function
#End Region

#Region "Steel Strength at T as Ratio, if you add other factor (NOT ONLY Fy, Ratio) then move it to each context!! if Temp> bounds then zero "
        ''' <summary>
        ''' A piecewise-linear ratio made of two constant ends and three sloped bands. The
        ''' breakpoints come from indexes 2117, 476, 874 and 510, read afresh on every comparison.
        ''' </summary>
        Public Function EC2_SteelStrengthAtTemperatureRatio(ByRef temperature As Double) As Double
            ' At or below the threshold at index 2117 the ratio is the value at index 9, and at or
            ' above the one at index 510 it is the value at index 8.
            If temperature <= BinaryResources.GetDouble(2117) Then
                Return BinaryResources.GetDouble(9)
            ElseIf temperature >= BinaryResources.GetDouble(510) Then
                Return BinaryResources.GetDouble(8)
            ElseIf temperature > BinaryResources.GetDouble(2117) And If(Not (temperature <= BinaryResources.GetDouble(476)), 1, 0) = BinaryResources.GetInt(1) Then
                ' Falls linearly from the value at index 9 at the threshold at index 2117. The
                ' drop is the BetaFactor resource times the distance past that threshold, divided
                ' by the value at index 91.
                Return BinaryResources.GetDouble(9) - BinaryResources.GetDouble(BetaFactor) * (temperature - BinaryResources.GetDouble(2117)) / BinaryResources.GetDouble(91)
            ElseIf temperature > BinaryResources.GetDouble(476) And temperature < BinaryResources.GetDouble(874) Then
                ' Restarts from the value at index 1609 at the threshold at index 476. It falls by
                ' the IndexSeventeen resource over a width given by the value at index 137.
                Return BinaryResources.GetDouble(1609) - BinaryResources.GetDouble(IndexSeventeen) * (temperature - BinaryResources.GetDouble(476)) / BinaryResources.GetDouble(137)
            Else
                ' Equals v times (1 minus (T minus T874) divided by the value at index 476), where
                ' v is the IndexSixteen resource. At T874 it returns v, and it reaches zero when T
                ' passes T874 by that width. NaN also ends up here.
                Return BinaryResources.GetDouble(IndexSixteen) - BinaryResources.GetDouble(IndexSixteen) * (temperature - BinaryResources.GetDouble(874)) / BinaryResources.GetDouble(476)
            End If
        End Function
#End Region


#Region "Temperature Profile Slab Celcius, no moisture content or CFFT, or for reduced ratios in codes,... includes Posive Dir Meirght for fakt"
        ''' <summary>
        ''' Returns a slab temperature for a fire time and a distance. It uses the same structure
        ''' and the same time thresholds as the Kc method: a single curve at either end, and two
        ''' neighbouring R-curves read at one clamped distance and blended in between.
        ''' </summary>
        Public Function EC2_TemperatureProfileSlabCelcius(ByRef fireTime As Double, ByRef distance As Double, ByRef project As ProjectInfoHelper.ProjectInfo2) As Double
            '1- Determinte concrete max temperature
            Dim clampedDistance As Double = distance
            Dim maxDistance As Double
            ' The distance limit is the resource value at index 2118 in the matched unit system.
            ' Otherwise it is the IndexSixteen resource times project.Scale, which is a different
            ' limit from the one the Kc method uses.
            If project.UnitSystem = BinaryResources.GetInt(0) Then
                maxDistance = BinaryResources.GetDouble(2118)
            Else
                maxDistance = BinaryResources.GetDouble(IndexSixteen) * project.Scale
            End If
            ' Distances beyond the limit are read at the limit. Smaller or negative distances are
            ' not changed.
            clampedDistance = Math.Min(clampedDistance, maxDistance)

            '2- Adjust for slabs exactly depending on Reduce, clean, no fly ashes
            Dim upperCurve As New List(Of GraphDrawing2.DataPoint)
            Dim lowerCurve As New List(Of GraphDrawing2.DataPoint)
            Dim result, upperTime, lowerTime, upperValue, lowerValue As Double
            ' At or above the index-802 time only the R240 curve is used. A failed lookup returns
            ' the value at index 88, while the R30 branch falls back to the value at index 8.
            If fireTime >= BinaryResources.GetDouble(802) Then
                upperCurve = EC2_TemperatureProfileSlab_R240(project)
                If GeometryHelpers.Find_VALatX(upperCurve, clampedDistance, result, BinaryResources.GetInt(1)) Then
                    Return result
                Else
                    Return BinaryResources.GetDouble(88)
                End If
            ElseIf fireTime <= BinaryResources.GetDouble(195) Then
                ' At or below the index-195 time only the R30 curve is used.
                upperCurve = EC2_TemperatureProfileSlab_R30(project)
                If GeometryHelpers.Find_VALatX(upperCurve, clampedDistance, result, BinaryResources.GetInt(1)) Then
                    Return result
                Else
                    Return BinaryResources.GetDouble(8)
                End If
            Else

                ' These bands match the Kc method's bands one for one. Any change to a threshold
                ' there should be made here as well, or the two results will split at different
                ' times.
                If fireTime < BinaryResources.GetDouble(802) And If(Not (fireTime >= BinaryResources.GetDouble(90)), 1, 0) = BinaryResources.GetInt(1) Then
                    upperTime = BinaryResources.GetDouble(802)
                    lowerTime = BinaryResources.GetDouble(90)
                    upperCurve = EC2_TemperatureProfileSlab_R240(project)
                    lowerCurve = EC2_TemperatureProfileSlab_R180(project)
                End If

                If fireTime < BinaryResources.GetDouble(90) And If(Not (fireTime >= BinaryResources.GetDouble(99)), 1, 0) = BinaryResources.GetInt(1) Then
                    upperTime = BinaryResources.GetDouble(90)
                    lowerTime = BinaryResources.GetDouble(99)
                    upperCurve = EC2_TemperatureProfileSlab_R180(project)
                    lowerCurve = EC2_TemperatureProfileSlab_R120(project)
                End If
                If fireTime < BinaryResources.GetDouble(99) And If(Not (fireTime >= BinaryResources.GetDouble(198)), 1, 0) = BinaryResources.GetInt(1) Then
                    upperTime = BinaryResources.GetDouble(99)
                    lowerTime = BinaryResources.GetDouble(198)
                    upperCurve = EC2_TemperatureProfileSlab_R120(project)
                    lowerCurve = EC2_TemperatureProfileSlab_R90(project)
                End If
                ' Because the bands are separate Ifs, an unmatched fire time leaves both curves
                ' empty and both times at zero before the lookups run.
                If fireTime < BinaryResources.GetDouble(198) And If(Not (fireTime >= BinaryResources.GetDouble(98)), 1, 0) = BinaryResources.GetInt(1) Then
                    upperTime = BinaryResources.GetDouble(198)
                    lowerTime = BinaryResources.GetDouble(98)
                    upperCurve = EC2_TemperatureProfileSlab_R90(project)
                    lowerCurve = EC2_TemperatureProfileSlab_R60(project)
                End If
                If fireTime < BinaryResources.GetDouble(98) And If(Not (fireTime >= BinaryResources.GetDouble(195)), 1, 0) = BinaryResources.GetInt(1) Then
                    upperTime = BinaryResources.GetDouble(98)
                    lowerTime = BinaryResources.GetDouble(195)
                    upperCurve = EC2_TemperatureProfileSlab_R60(project)
                    lowerCurve = EC2_TemperatureProfileSlab_R30(project)
                End If

                '3- Take the values at certain height
                GeometryHelpers.Find_VALatX(upperCurve, clampedDistance, upperValue, BinaryResources.GetInt(1))
                ' As in the Kc method, neither lookup's Boolean result is checked before the two
                ' values are blended.
                GeometryHelpers.Find_VALatX(lowerCurve, clampedDistance, lowerValue, BinaryResources.GetInt(1))
                '4- interpolate betwen the two given times
                result = GeometryHelpers.Find_VALinBetweenX(fireTime, upperTime, upperValue, lowerTime, lowerValue)
                ' The result is whatever Find_VALinBetweenX returns for the fire time between the
                ' band's upper and lower times, with no further clamping.
                Return result
            End If
        End Function

#End Region

#End Region


#End Region

#End Region



    End Class
End Module
