' Computes a dynamic pressure increase factor for a stepped wall from two stage polygons, and
' writes how it was derived to a notation string and, optionally, to a formula report.
' SteppedWalls_ImpactFactor reads a height and a low height from each polygon, then picks one of
' two cases by comparing surface point elevations. In the first case it swaps the two sets of
' heights. It then divides a horizontal offset by a weighted equivalent height, clamps the result
' from below and, when the wall polygon's StageFlag is set, scales it by LimitScale.
' ConditionNotation, Condition and report are changed in place, so the caller sees the added text
' and the case flag.
Partial Friend Module SoilSpringSetup
    Partial Public Class MseCalculator

#Region "ImpactFactor Calculation"

        ''' <summary>
        ''' Returns 0 when either polygon lacks shape limits or no case matches. Returns
        ''' BinaryResources.GetDouble(8) when any step throws, for example an index outside a
        ''' surface array. Otherwise it returns the clamped and possibly scaled factor.
        ''' </summary>
        Public Shared Function SteppedWalls_ImpactFactor(
                                        ByRef InputModelCode As Integer,
                                        ByRef Wall As WallAnalysis.RetainingWall,
                                        ByRef SoilSurface As WallAnalysis.RetainingWall,
                                        ByRef WallPoly As StageListHelpers.StageSettings,
                                        ByRef SoilPoly As StageListHelpers.StageSettings,
                                        ByRef Condition As Boolean,
                                        ByRef ConditionNotation As String,
                                        ByRef Ref As String,
                                        ByRef HasSimpleText As Boolean,
                                        ByRef report As FormulaFormatting.FractionBuilder,
                                        ByRef ds As ProjectInfoHelper.ProjectInfo2) As Double

            ' Assigning the function name sets the value that every early Exit Function returns,
            ' so the guard clauses and the unmatched-case exit all yield 0 and add no notation.
            SteppedWalls_ImpactFactor = 0

            If SoilPoly.HasShapeLimits = False Then Exit Function
            If WallPoly.HasShapeLimits = False Then Exit Function

            Try
                ' GetUpperBound gives the last valid index, so these values address the last point
                ' of WallPoly.LeftSurface and of WallPoly.RightSurface.
                Dim Soil_NumOfPoints_H As Integer = WallPoly.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
                Dim Wall_NumOfPoints_H As Integer = WallPoly.RightSurface.GetUpperBound(BinaryResources.GetInt(1))
                Dim Soil_NumOfPoints_SoilSurface As Integer = SoilPoly.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))

                'Soil Setup
                Dim Soil_Highest_H As Double = Math.Max(WallPoly.RightSurface(BinaryResources.GetInt(1)).Y, WallPoly.LeftSurface(WallPoly.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y)
                ' The Soil_ heights are taken from WallPoly. The height is the gap between its
                ' RightSurface point at index GetInt(1) and its last LeftSurface point. For
                ' example, elevations 5 and 3 give a highest of 5, a lowest of 3 and Soil_H = 2.
                Dim Soil_Lowest_H As Double = Math.Min(WallPoly.RightSurface(BinaryResources.GetInt(1)).Y, WallPoly.LeftSurface(WallPoly.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y)
                Dim Soil_H As Double = Soil_Highest_H - Soil_Lowest_H
                ' The low height is measured from the active wall bottom. Continuing the example,
                ' a WallBottomActive of 1 gives Soil_Low_h = 3 - 1 = 2.
                Dim Soil_Low_h As Double = Soil_Lowest_H - WallPoly.WallBottomActive

                'Wall Setup
                Dim Wall_Highest_H As Double = Math.Max(SoilPoly.RightSurface(BinaryResources.GetInt(1)).Y, SoilPoly.LeftSurface(SoilPoly.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y)
                ' The Wall_ heights are built the same way but from SoilPoly, so the later swap
                ' decides which polygon's heights feed Equivalent_Ht.
                Dim Wall_Lowest_H As Double = Math.Min(SoilPoly.RightSurface(BinaryResources.GetInt(1)).Y, SoilPoly.LeftSurface(SoilPoly.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y)
                Dim Wall_H As Double = Wall_Highest_H - Wall_Lowest_H
                Dim Wall_Low_h As Double = Wall_Lowest_H - SoilPoly.WallBottomActive

                ' The inline If turns the negated comparison into 1 or 0, which is then compared
                ' with BinaryResources.GetInt(1). That result is combined with a check that the
                ' last WallPoly.RightSurface point lies below SoilPoly's RightSurface point at
                ' index GetInt(1).
                If (If(Not (WallPoly.LeftSurface(Soil_NumOfPoints_H).Y <= WallPoly.RightSurface(BinaryResources.GetInt(1)).Y), 1, 0) = BinaryResources.GetInt(1)) And WallPoly.RightSurface(Wall_NumOfPoints_H).Y < SoilPoly.RightSurface(BinaryResources.GetInt(1)).Y Then

                    ' Each notation entry is built as Ref, a decoded label, the model code and a
                    ' decoded closing piece, all appended to the caller's ConditionNotation.
                    ConditionNotation = ConditionNotation & Ref & TextDecoder.Decode("", 59968) & CStr(InputModelCode) & TextDecoder.Decode("", 58522)

                    If HasSimpleText Then
                        report.Add_SimpleText("Case 1:" & "h<H")
                    End If

                    'Swapping values
                    GeometryHelpers.SwapValues(Wall_H, Soil_H)
                    ' After this swap, Wall_H and Wall_Low_h hold the values measured from
                    ' WallPoly, so Equivalent_Ht below is weighted by that polygon's heights.
                    GeometryHelpers.SwapValues(Wall_Low_h, Soil_Low_h)
                    ' Condition is set from a comparison of a resource value rather than a
                    ' literal, and the caller reads it back through ByRef.
                    Condition = BinaryResources.GetInt(1) <> 0
                Else
                    ' This second route into the first case requires equal elevations at the
                    ' wall's last RightSurface point and at SoilPoly's RightSurface point, and the
                    ' wall's last LeftSurface point lying below both of WallPoly's RightSurface
                    ' points.
                    If WallPoly.LeftSurface(Soil_NumOfPoints_H).Y < WallPoly.RightSurface(BinaryResources.GetInt(1)).Y And WallPoly.RightSurface(Wall_NumOfPoints_H).Y = SoilPoly.RightSurface(BinaryResources.GetInt(1)).Y And WallPoly.LeftSurface(Soil_NumOfPoints_H).Y < WallPoly.RightSurface(Wall_NumOfPoints_H).Y Then

                        ConditionNotation = ConditionNotation & Ref & TextDecoder.Decode("", 59968) & CStr(InputModelCode) & TextDecoder.Decode("", 58522)

                        If HasSimpleText Then
                            report.Add_SimpleText("Case 1:" & "h<H")
                        End If

                        'Swapping values
                        GeometryHelpers.SwapValues(Wall_H, Soil_H)
                        GeometryHelpers.SwapValues(Wall_Low_h, Soil_Low_h)
                        Condition = BinaryResources.GetInt(1) <> 0
                    Else
                        ' The second case mirrors the first with the comparisons reversed. No swap
                        ' is done here, so Wall_ values stay as measured from SoilPoly.
                        If WallPoly.LeftSurface(Soil_NumOfPoints_H).Y > WallPoly.RightSurface(BinaryResources.GetInt(1)).Y And (If(Not (WallPoly.RightSurface(Wall_NumOfPoints_H).Y >= SoilPoly.RightSurface(BinaryResources.GetInt(1)).Y), 1, 0) = BinaryResources.GetInt(1)) Then

                            ConditionNotation = ConditionNotation & Ref & TextDecoder.Decode("", 57728) & CStr(InputModelCode) & TextDecoder.Decode("", 58522)

                            If HasSimpleText Then
                                report.Add_SimpleText("Case 2:" & "h>H")
                            End If

                            Condition = BinaryResources.GetInt(0) <> 0
                        Else
                            ' This route to the second case needs the wall's last LeftSurface
                            ' point to be level with its RightSurface point at index GetInt(1),
                            ' and both of the wall's RightSurface points to lie above SoilPoly's.
                            If WallPoly.RightSurface(Wall_NumOfPoints_H).Y > SoilPoly.RightSurface(BinaryResources.GetInt(1)).Y And WallPoly.LeftSurface(Soil_NumOfPoints_H).Y = WallPoly.RightSurface(BinaryResources.GetInt(1)).Y And WallPoly.RightSurface(BinaryResources.GetInt(1)).Y > SoilPoly.RightSurface(BinaryResources.GetInt(1)).Y Then

                                ConditionNotation = ConditionNotation & Ref & TextDecoder.Decode("", 57728) & CStr(InputModelCode) & TextDecoder.Decode("", 58522)

                                If HasSimpleText Then
                                    report.Add_SimpleText("Case 2:" & "h>H")
                                End If

                                Condition = BinaryResources.GetInt(0) <> 0
                            Else
                                ' None of the four elevation patterns matched, so the function
                                ' leaves with the default 0 and adds nothing to the notation or
                                ' report.
                                Exit Function
                            End If
                        End If
                    End If
                End If

                ' The horizontal distance from the wall polygon's RightSurface point to the
                ' SoilSurface wall's X position.
                Dim Diagram_S_value As Double = SoilSurface.X - WallPoly.RightSurface(BinaryResources.GetInt(1)).X
                ' A weighted sum: one coefficient applies to the full upper height (Wall_H +
                ' Wall_Low_h) and another to the lower soil height alone.
                Dim Equivalent_Ht As Double = BinaryResources.GetDouble(111) * (Wall_H + Wall_Low_h) + BinaryResources.GetDouble(475) * Soil_Low_h

                'Dynamic Pressure Increase
                SteppedWalls_ImpactFactor = Math.Max(BinaryResources.GetDouble(9) - Diagram_S_value / Equivalent_Ht, BinaryResources.GetDouble(8))

                ' These entries record the values before any LimitScale is applied, each rounded
                ' to GetInt(2) digits and followed by the project's ds.Panel text.
                ConditionNotation = ConditionNotation & Ref & TextDecoder.Decode("", 62798) & CStr(Math.Round(Diagram_S_value, BinaryResources.GetInt(2))) & ds.Panel & TextDecoder.Decode("", 58522)
                ConditionNotation = ConditionNotation & Ref & TextDecoder.Decode("", 62736) & CStr(Math.Round(Wall_H, BinaryResources.GetInt(2))) & ds.Panel & TextDecoder.Decode("", 58522)
                ConditionNotation = ConditionNotation & Ref & TextDecoder.Decode("", 57560) & CStr(Math.Round(Wall_H, BinaryResources.GetInt(2))) & ds.Panel & TextDecoder.Decode("", 58522)
                ConditionNotation = ConditionNotation & Ref & TextDecoder.Decode("", 63650) & CStr(Math.Round(Soil_H, BinaryResources.GetInt(2))) & ds.Panel & TextDecoder.Decode("", 58522)
                ConditionNotation = ConditionNotation & Ref & TextDecoder.Decode("", 59767) & CStr(Math.Round(Equivalent_Ht, BinaryResources.GetInt(2))) & ds.Panel & TextDecoder.Decode("", 58522)
                ConditionNotation = ConditionNotation & Ref & TextDecoder.Decode("", 62667) & CStr(Math.Round(SteppedWalls_ImpactFactor, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 58522)

                If HasSimpleText Then

                    ' The report receives the same quantities as formatted equations, with
                    ' Wall_Low_h and Soil_Low_h shown separately.
                    report.Add_SimpleEqual("s", TextDecoder.Decode("", 63097), CStr(Math.Round(Diagram_S_value, BinaryResources.GetInt(2))), ds.Panel & TextDecoder.Decode("", 61384))
                    report.Add_SimpleEqual(TextDecoder.Decode("", 58433), TextDecoder.Decode("", 60671), CStr(Math.Round(Wall_H, BinaryResources.GetInt(2))), ds.Panel & TextDecoder.Decode("", 58236))
                    report.Add_SimpleEqual(TextDecoder.Decode("", 60777), TextDecoder.Decode("", 60671), CStr(Math.Round(Wall_Low_h, BinaryResources.GetInt(2))), ds.Panel & TextDecoder.Decode("", 58440))
                    report.Add_SimpleEqual(TextDecoder.Decode("", 58433), TextDecoder.Decode("", 60771), CStr(Math.Round(Soil_H, BinaryResources.GetInt(2))), ds.Panel & TextDecoder.Decode("", 62732))
                    report.Add_SimpleEqual(TextDecoder.Decode("", 60777), TextDecoder.Decode("", 60771), CStr(Math.Round(Soil_Low_h, BinaryResources.GetInt(2))), ds.Panel & TextDecoder.Decode("", 60909))
                    report.Add_ThreeParameterMerge(TextDecoder.Decode("", 58222), TextDecoder.Decode("", 57736), TextDecoder.Decode("", 63375), TextDecoder.Decode("", 60671), "",
                                                    TextDecoder.Decode("", 63554), "", TextDecoder.Decode("", 60777), TextDecoder.Decode("", 60671), "",
                                                    TextDecoder.Decode("", 59965), TextDecoder.Decode("", 58441), TextDecoder.Decode("", 60771), "", "",
                                                    CStr(Math.Round(Equivalent_Ht, BinaryResources.GetInt(2))), ds.Panel & TextDecoder.Decode("", 59629))
                    report.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 63228), TextDecoder.Decode("", 62576), TextDecoder.Decode("", 60771), "",
                                                    TextDecoder.Decode("", 61956), TextDecoder.Decode("", 58222), TextDecoder.Decode("", 63097), TextDecoder.Decode("", 58222),
                                                    TextDecoder.Decode("", 57736), CStr(Math.Round(SteppedWalls_ImpactFactor, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63598))
                End If

                ' Scaling happens after the unscaled value has been logged, so the notation shows
                ' both the base factor and the scaled result.
                If WallPoly.StageFlag Then
                    SteppedWalls_ImpactFactor *= WallPoly.LimitScale
                    ConditionNotation = ConditionNotation & Ref & TextDecoder.Decode("", 61870) & CStr(Math.Round(WallPoly.LimitScale, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 63163) & CStr(Math.Round(SteppedWalls_ImpactFactor, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 58522)
                End If

                'Add the simple formulas
                If HasSimpleText Then
                    ' This records the multiplication by LimitScale together with the final factor
                    ' held at this point.
                    report.Add_TwoParameterMultiply(
                        TextDecoder.Decode("", 60951), TextDecoder.Decode("", 62576), TextDecoder.Decode("", 63228), TextDecoder.Decode("", 62576),
                        CStr(Math.Round(WallPoly.LimitScale, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58010),
                        CStr(Math.Round(SteppedWalls_ImpactFactor, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58010))
                End If

            Catch ex As Exception
                ' Any exception discards partial work and returns the same floor value used in the
                ' clamp above, although text already appended to ConditionNotation or report
                ' stays.
                SteppedWalls_ImpactFactor = BinaryResources.GetDouble(8)
            End Try

        End Function

#End Region

    End Class

End Module
