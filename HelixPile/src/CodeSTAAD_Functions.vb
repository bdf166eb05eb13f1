' Supplies two helpers on ShearCalculator: a shared function that clamps a linear expression in
' concrete strength between a lower and an upper bound, and an instance method that builds a list
' of chart points whose X positions scale with a factor chosen from the unit system and span. Both
' methods take a ProjectInfo2 by reference and read every numeric coefficient through
' BinaryResources lookups by index rather than literals. The two methods share no state and may be
' called in any order, and the point list is rebuilt from scratch on each call. A second module
' holds an empty class.
Partial Module ShearDesign

    ''' <summary>
    ''' AS3600-2018
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class ShearCalculator

        ''' <summary>
        ''' Const members are implicitly Shared, so this is read as ShearCalculator.BaseScale
        ''' without an instance; being 1, multiplying by it leaves a value unchanged.
        ''' </summary>
        Public Const BaseScale As Integer = 1

#Region "AS3600_2018_ReturnAlpha1"
        ''' <summary>
        ''' AS3600-2018 5.2.2 (d)
        ''' </summary>
        ''' <param name="fc">[MPa]混凝土抗压强度</param>
        ''' <returns></returns>
        ''' <remarks>AS5.2.2 A</remarks>
#End Region
        ''' <summary>
        ''' Both parameters are ByRef, so any assignment to fc in this function, or in a callee that
        ''' also takes it by reference, reaches the caller's variable. The result depends on Units
        ''' only through that first call, never directly in the formula.
        ''' </summary>
        Public Shared Function AS3600_2018_ReturnAlpha1(ByRef fc As Double, ByRef Units As ProjectInfoHelper.ProjectInfo2) As Double
            ' Runs before the formula so whatever it does with fc and Units takes effect first;
            ' any return value is discarded.
            Return_FcFromMPA(fc, Units)
            ' Takes GetDouble(9) minus GetDouble(1841) times fc, raises it to at least
            ' GetDouble(791), then caps it at GetDouble(251); because Min is applied last, the cap
            ' wins if the lower bound ever exceeds it. For example, with bounds 2 and 4, a linear
            ' term of 5 gives Max 5 then Min 4, and a term of 1 gives Max 2 then Min 2.
            Return Math.Min(Math.Max(BinaryResources.GetDouble(9) - BinaryResources.GetDouble(1841) * fc, BinaryResources.GetDouble(791)), BinaryResources.GetDouble(251))
        End Function
        ''' <summary>
        ''' Units is only read here, even though it is passed by reference; the unit system picks
        ''' the X scale and the span feeds it in one branch.
        ''' </summary>
        Public Function EC2_TemperatureProfileSlab_R30(ByRef Units As ProjectInfoHelper.ProjectInfo2) As List(Of GraphDrawing2.DataPoint)

            ' Starting factor, used only as the multiplicand for the span in the Else branch; the
            ' If branch overwrites it completely.
            Dim Gradient As Double = BinaryResources.GetDouble(241)

            ' The unit system is compared against an integer looked up from BinaryResources; when
            ' they match, the factor becomes a fixed value independent of the span, so the span
            ' affects the X axis only in the other branch.
            If Units.UnitSystem = BinaryResources.GetInt(0) Then
                Gradient = BinaryResources.GetDouble(1893)
            Else
                ' Scales the factor by the span, so a span of 0 collapses every X after the first
                ' point to 0, and a negative span flips their sign.
                Gradient *= Units.Span
            End If



            ' Points keep insertion order, so any consumer that joins them in list order depends
            ' on the sequence of the Add calls below.
            Dim Points As New List(Of GraphDrawing2.DataPoint)
            ' The only point whose X is not multiplied by Gradient, so it stays fixed whatever the
            ' unit system or span.
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(2613)})

            ' Each following point multiplies a stored X coefficient by Gradient while Y is taken
            ' unchanged, so the factor stretches the profile along X only; doubling Gradient
            ' doubles every X from here down, and no Y value moves.
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2614) * Gradient, .Y = BinaryResources.GetDouble(2615)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2616) * Gradient, .Y = BinaryResources.GetDouble(2617)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2618) * Gradient, .Y = BinaryResources.GetDouble(2619)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2620) * Gradient, .Y = BinaryResources.GetDouble(2621)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2622) * Gradient, .Y = BinaryResources.GetDouble(2623)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2624) * Gradient, .Y = BinaryResources.GetDouble(2625)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2626) * Gradient, .Y = BinaryResources.GetDouble(2627)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2628) * Gradient, .Y = BinaryResources.GetDouble(2629)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2630) * Gradient, .Y = BinaryResources.GetDouble(2631)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2632) * Gradient, .Y = BinaryResources.GetDouble(2633)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2634) * Gradient, .Y = BinaryResources.GetDouble(2635)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2439) * Gradient, .Y = BinaryResources.GetDouble(2636)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2441) * Gradient, .Y = BinaryResources.GetDouble(2637)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2638) * Gradient, .Y = BinaryResources.GetDouble(2639)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2640) * Gradient, .Y = BinaryResources.GetDouble(2641)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2642) * Gradient, .Y = BinaryResources.GetDouble(2643)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2644) * Gradient, .Y = BinaryResources.GetDouble(2645)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2646) * Gradient, .Y = BinaryResources.GetDouble(2647)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2648) * Gradient, .Y = BinaryResources.GetDouble(2649)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2650) * Gradient, .Y = BinaryResources.GetDouble(2651)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2652) * Gradient, .Y = BinaryResources.GetDouble(2653)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2654) * Gradient, .Y = BinaryResources.GetDouble(2655)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2656) * Gradient, .Y = BinaryResources.GetDouble(2657)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2158) * Gradient, .Y = BinaryResources.GetDouble(2658)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2558) * Gradient, .Y = BinaryResources.GetDouble(2659)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2660) * Gradient, .Y = BinaryResources.GetDouble(2661)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2662) * Gradient, .Y = BinaryResources.GetDouble(2663)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2664) * Gradient, .Y = BinaryResources.GetDouble(2665)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2666) * Gradient, .Y = BinaryResources.GetDouble(2667)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2668) * Gradient, .Y = BinaryResources.GetDouble(2669)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2670) * Gradient, .Y = BinaryResources.GetDouble(2671)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2672) * Gradient, .Y = BinaryResources.GetDouble(2673)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2674) * Gradient, .Y = BinaryResources.GetDouble(2675)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2386) * Gradient, .Y = BinaryResources.GetDouble(2676)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2677) * Gradient, .Y = BinaryResources.GetDouble(2678)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2679) * Gradient, .Y = BinaryResources.GetDouble(2680)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2286) * Gradient, .Y = BinaryResources.GetDouble(2681)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2393) * Gradient, .Y = BinaryResources.GetDouble(2682)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2683) * Gradient, .Y = BinaryResources.GetDouble(2684)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2397) * Gradient, .Y = BinaryResources.GetDouble(2685)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2686) * Gradient, .Y = BinaryResources.GetDouble(2687)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2298) * Gradient, .Y = BinaryResources.GetDouble(2688)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2402) * Gradient, .Y = BinaryResources.GetDouble(2689)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2404) * Gradient, .Y = BinaryResources.GetDouble(2690)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2691) * Gradient, .Y = BinaryResources.GetDouble(2692)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2408) * Gradient, .Y = BinaryResources.GetDouble(2693)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2410) * Gradient, .Y = BinaryResources.GetDouble(2694)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2695) * Gradient, .Y = BinaryResources.GetDouble(2696)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2414) * Gradient, .Y = BinaryResources.GetDouble(2697)})
            ' This point and the next both read Y from index 2698, giving two consecutive points
            ' at the same Y with X coefficients read from different indices.
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2416) * Gradient, .Y = BinaryResources.GetDouble(2698)})
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2418) * Gradient, .Y = BinaryResources.GetDouble(2698)})
            ' Last of the 53 points returned: one fixed-X point followed by 52 points scaled by
            ' Gradient.
            Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(88) * Gradient, .Y = BinaryResources.GetDouble(2699)})

            ' A new list is built on every call, so changes a caller makes to the returned list do
            ' not carry over to later calls.
            Return Points

        End Function
    End Class
End Module

''' <summary>
''' Module members, nested types included, are promoted to the enclosing namespace, so Placeholder
''' can be named without the Utilities2 qualifier.
''' </summary>
Module Utilities2
    ''' <summary>
    ''' Declares no fields or methods, so instances carry only what is inherited from Object and are
    ''' created through the implicit parameterless constructor.
    ''' </summary>
    Public Class Placeholder


    End Class
End Module
