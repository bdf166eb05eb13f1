Partial Module SoilSpringSetup
    ''' <summary>
    ''' Builds a user-defined pressure profile against the wall for one stage and applies it. It
    ''' takes a ground surface point and uses that point's elevation as the profile top. It gets a
    ''' water elevation from FlowBoundaryHelpers.Water_EL. Depending on where that water level lies,
    ''' it fills a two- or three-point pressure-versus-elevation polyline in a PressureProfile,
    ''' using the weights above and below water. When DrawCircleOrNot is True, it also writes each
    ''' derived quantity as a formula line into strB. The profile is then passed with a division
    ''' count to CustomPressure_ApplyToWall. Nothing is computed or written when the surface point
    ''' lies at or below the wall's active bottom.
    ''' </summary>
    Public Sub Drive_UserDefinedSlopeMethod(ByRef SuModB As Integer, ByRef SurfaceB As Integer, ByRef GeoPa As WallAnalysis.WallSolver, ByRef SoilLayer As StageListHelpers.StageSettings, ByRef Water As SummaryTableBuilder.DesignSection, ByRef DrawCircleOrNot As Boolean, ByRef strB As FormulaFormatting.FractionBuilder)
        Dim Water_EL_Point As Double
        Dim Bottom_EL_Point As Double
        ' SurfaceB chooses the side. At or below the BinaryResources index it takes a fixed entry
        ' of RightSurface. Otherwise it takes the entry at the upper bound of LeftSurface. The
        ' point's Y becomes the profile top elevation, and its X is the position handed to the
        ' water-level lookup.
        If SurfaceB <= BinaryResources.GetInt(1) Then
            Bottom_EL_Point = SoilLayer.RightSurface(BinaryResources.GetInt(1)).Y
            Water_EL_Point = SoilLayer.RightSurface(BinaryResources.GetInt(1)).X
        Else
            Bottom_EL_Point = SoilLayer.LeftSurface(SoilLayer.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y
            Water_EL_Point = SoilLayer.LeftSurface(SoilLayer.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).X
        End If
        Dim Bottom_EL As Double = Bottom_EL_Point
        Dim S_WEL As Double
        Dim Slip_PIndex As Integer
        ' The whole calculation runs only when the top elevation is strictly above
        ' WallBottomActive. If the two are equal, nothing is applied to the wall and no report
        ' text is added.
        If Not (Bottom_EL <= SoilLayer.WallBottomActive) Then
            ' S_WEL is the water elevation at the chosen X for stage SuModB, taken from the first
            ' wall's stage of the same index. Slip_PIndex is passed along uninitialised.
            S_WEL = FlowBoundaryHelpers.Water_EL(SuModB, Water_EL_Point, Water, Slip_PIndex, Water.Walls(BinaryResources.GetInt(1)).Stages(SuModB))
            ' SlipEndIndex points at the last entry of GeoPa.RES.EL. That entry is the lowest
            ' elevation the profile reaches in every branch below.
            Dim SlipEndIndex As Integer = GeoPa.RES.EL.GetUpperBound(BinaryResources.GetInt(1))
            Dim WallStr_NewList(SlipEndIndex + BinaryResources.GetInt(0) - 1) As Double
            Dim WallPre_NewList(SlipEndIndex + BinaryResources.GetInt(0) - 1) As Double
            Dim _pa As New UnitConversions.PressureProfile()
            ' Pp is the pressure at the profile top. It starts as the surface surcharge and is
            ' replaced only inside the reporting branch below. So when DrawCircleOrNot is False,
            ' the surcharge is used even when IfMember is True.
            Dim Pp As Double = SoilLayer.BasicSoilInfo.Surcharge
            If DrawCircleOrNot = True Then
                strB.Add_SimpleText(TextDecoder.Decode("main_Text_Calculate_SlopeMethod", 57924))
                ' IfMember decides whether the top pressure comes straight from the surcharge or
                ' is derived from Potent_Valu times a height difference.
                If SoilLayer.BasicSoilInfo.IfMember = False Then
                    strB.Add_SimpleEqual(TextDecoder.Decode("Equal_Calculate_SlopeMethod_Normal_Standard", 61145), TextDecoder.Decode("Symbol_Delta", 59014), Math.Round(SoilLayer.BasicSoilInfo.Surcharge, BinaryResources.GetInt(15)), Water.ProjectInfo.DisplayUnit & TextDecoder.Decode("Symbol_Meter", 59770))
                Else
                    ' The height difference is the higher of the two outer surface elevations
                    ' minus the chosen top elevation. For example, surfaces at 5 and 3 with the
                    ' top taken at 3 give 2.
                    Dim Max_Bottom_Differ As Double = Math.Max(SoilLayer.LeftSurface(SoilLayer.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y, SoilLayer.RightSurface(BinaryResources.GetInt(1)).Y) - Bottom_EL_Point
                    ' The difference is floored at a BinaryResources constant, so it never drops
                    ' below that value even when the chosen point is the higher one.
                    Max_Bottom_Differ = Math.Max(Max_Bottom_Differ, BinaryResources.GetDouble(8))
                    ' Example: Potent_Valu 10 and a difference of 2 give Pp = 20.
                    Pp = SoilLayer.BasicSoilInfo.Potent_Valu * Max_Bottom_Differ
                    strB.Add_TwoParameterMultiply(TextDecoder.Decode("Equal_Calculate_SlopeMethod_Normal_Standard", 61145), TextDecoder.Decode("Symbol_Delta", 59014), TextDecoder.Decode("Symbol_Alpha", 60783), "", TextDecoder.Decode("", 60506), TextDecoder.Decode("Symbol_Delta", 59014), Math.Round(Pp, BinaryResources.GetInt(15)) & Water.ProjectInfo.DisplayUnit, TextDecoder.Decode("Symbol_Spce", 63232), Math.Round(SoilLayer.BasicSoilInfo.Potent_Valu, BinaryResources.GetInt(15)), Math.Round(Max_Bottom_Differ, BinaryResources.GetInt(2)))
                    strB.Add_SimpleEqual(TextDecoder.Decode("Equal_Calculate_SlopeMethod_Normal_Standard", 61145), TextDecoder.Decode("Symbol_Delta", 59014), Math.Round(SoilLayer.BasicSoilInfo.Surcharge, BinaryResources.GetInt(15)), Water.ProjectInfo.DisplayUnit & TextDecoder.Decode("Symbol_Meter", 59770))
                End If
                ' These lines report the unit weights above and below water, the top elevation and
                ' the water elevation. Values are rounded to digit counts from BinaryResources.
                strB.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("Equal_Calculate_Sigma_Normal_Standard", 59230), TextDecoder.Decode("Symbol_Sigma", 58346), Math.Round(SoilLayer.BasicSoilInfo.UnitWeightAbove, BinaryResources.GetInt(2)), "", "", Water.ProjectInfo.Unit_Deg, "", Water.ProjectInfo.Unit_Font & TextDecoder.Decode("Symbol_Forcekn", 58976), "", TextDecoder.Decode("Symbol_Spce", 63232), TextDecoder.Decode("Symbol_Spce", 63232))
                strB.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("Equal_Calculate_Sigma_Normal_Standard", 59146), TextDecoder.Decode("Symbol_KoEmpty", 57990), Math.Round(SoilLayer.BasicSoilInfo.UnitWeightBelow, BinaryResources.GetInt(2)), "", "", Water.ProjectInfo.Unit_Deg, "", Water.ProjectInfo.Unit_Font & TextDecoder.Decode("Symbol_Forcekn", 58976), "", TextDecoder.Decode("Symbol_Spce", 63232), TextDecoder.Decode("Symbol_Spce", 63232))
                strB.Add_SimpleEqual(TextDecoder.Decode("Equal_Calculate_GroundWater_Normal_Standard", 59231), TextDecoder.Decode("Symbol_Delta", 59014), Math.Round(Bottom_EL_Point, BinaryResources.GetInt(2)) & Water.ProjectInfo.Unit_Font, TextDecoder.Decode("Symbol_Spce_Meters_Elevation", 59220))
                strB.Add_TwoParameterSubtract(TextDecoder.Decode("Equal_Calculate_GroundWater_Normal_Standard", 59231), TextDecoder.Decode("Symbol_Ha", 60255), TextDecoder.Decode("Equal_Calculate_GroundWater_Normal_Standard", 59231), TextDecoder.Decode("Symbol_Delta", 59014), TextDecoder.Decode("", 61924), TextDecoder.Decode("Symbol_Ha", 60255), Math.Round(Bottom_EL, BinaryResources.GetInt(2)) & Water.ProjectInfo.Unit_Font, TextDecoder.Decode("Symbol_Spce_Meters_Elevation", 61782))
                strB.Add_SimpleEqual(TextDecoder.Decode("Equal_Calculate_GroundWater_Normal_Standard", 59231), TextDecoder.Decode("Symbol_Hw", 57596), Math.Round(S_WEL, BinaryResources.GetInt(2)) & Water.ProjectInfo.Unit_Font, TextDecoder.Decode("Symbol_Spce_Meters_Elevation", 61211))
            End If

            ' The first case applies when the water level lies strictly between the lowest
            ' elevation and the top. The profile then bends at the water table, with the
            ' above-water weight over the upper part and the below-water weight under it.
            If S_WEL > GeoPa.RES.EL(SlipEndIndex) And S_WEL < Bottom_EL Then
                ' A fresh list is filled with placeholder points first. The indexed assignments
                ' that follow need existing entries, because a List indexer cannot append.
                _pa.Points = New List(Of GraphDrawing2.DataPoint)
                _pa.Points.Add(New GraphDrawing2.DataPoint)
                _pa.Points.Add(New GraphDrawing2.DataPoint)
                _pa.Points.Add(New GraphDrawing2.DataPoint)
                _pa.Points(BinaryResources.GetInt(1)) = New GraphDrawing2.DataPoint With {.Y = Bottom_EL, .X = Pp}
                ' Each point's X is built on _pa.P at the previously written index plus depth
                ' times weight. Example, if P returns that stored X: Pp 10, top 0, water -2 and
                ' UnitWeightAbove 18 give 10 + 2*18 = 46.
                _pa.Points(BinaryResources.GetInt(0)) = New GraphDrawing2.DataPoint With {.Y = S_WEL, .X = _pa.P(BinaryResources.GetInt(1)) + (Bottom_EL - S_WEL) * SoilLayer.BasicSoilInfo.UnitWeightAbove}
                ' Continuing the example: lowest elevation -6 and UnitWeightBelow 8 give 46 + 4*8
                ' = 78. At S_WEL equal to either bound, the result matches the neighbouring
                ' single-weight branch.
                _pa.Points(BinaryResources.GetInt(3)) = New GraphDrawing2.DataPoint With {.Y = GeoPa.RES.EL(SlipEndIndex), .X = _pa.P(BinaryResources.GetInt(0)) + (S_WEL - GeoPa.RES.EL(SlipEndIndex)) * SoilLayer.BasicSoilInfo.UnitWeightBelow}
                ' The report marks the water-table break. It shows the height above water, the
                ' pressure at the water table, the lowest elevation and the pressure there.
                If DrawCircleOrNot = True Then
                    strB.Add_SimpleText(TextDecoder.Decode("当量土标注", 60639))
                    strB.Add_TwoParameterSubtract(TextDecoder.Decode("Symbol_Sigma", 58039), TextDecoder.Decode("Symbol_Ha", 60623), TextDecoder.Decode("Equal_Calculate_GroundWater_Normal_Standard", 59231), TextDecoder.Decode("Symbol_Ha", 60255), TextDecoder.Decode("Equal_Calculate_GroundWater_Normal_Standard", 59231), TextDecoder.Decode("Symbol_Hw", 57596), Math.Round(Bottom_EL - S_WEL, BinaryResources.GetInt(2)), Water.ProjectInfo.Unit_Font)
                    strB.Add_ThreeParameterMerge(TextDecoder.Decode("Equal_Calculate_SlopeMethod_Normal_Standard", 61145), TextDecoder.Decode("", 59951) & Math.Round(S_WEL, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61885), TextDecoder.Decode("Equal_Calculate_SlopeMethod_Normal_Standard", 61145), TextDecoder.Decode("Symbol_Delta", 59014), "", TextDecoder.Decode("", 60026), "", TextDecoder.Decode("Symbol_Sigma", 58039), TextDecoder.Decode("Symbol_Ha", 60623), "", "", TextDecoder.Decode("Symbol_Alpha", 60783), TextDecoder.Decode("Symbol_Sigma", 58346), "", "", Math.Round(_pa.P(BinaryResources.GetInt(0)), BinaryResources.GetInt(15)), Water.ProjectInfo.DisplayUnit & TextDecoder.Decode("", 59340))
                    strB.Add_SimpleEqual(TextDecoder.Decode("Equal_Calculate_GroundWater_Normal_Standard", 59231), TextDecoder.Decode("Symbol_Sub_EmptyEmpty", 62917), Math.Round(GeoPa.RES.EL(SlipEndIndex), BinaryResources.GetInt(2)), Water.ProjectInfo.Unit_Font)
                    strB.Add_TwoParameterSubtract(TextDecoder.Decode("Symbol_Sigma", 58039), TextDecoder.Decode("", 59139), TextDecoder.Decode("Equal_Calculate_GroundWater_Normal_Standard", 59231), TextDecoder.Decode("Symbol_Hw", 57596), TextDecoder.Decode("Equal_Calculate_GroundWater_Normal_Standard", 59231), TextDecoder.Decode("Symbol_Sub_EmptyEmpty", 62917), Math.Round(Bottom_EL - GeoPa.RES.EL(SuModB), BinaryResources.GetInt(2)), Water.ProjectInfo.Unit_Font)
                    strB.Add_ThreeParameterMerge(TextDecoder.Decode("Equal_Calculate_SlopeMethod_Normal_Standard", 61145), TextDecoder.Decode("", 59951) & Math.Round(GeoPa.RES.EL(SlipEndIndex), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61885), TextDecoder.Decode("Equal_Calculate_SlopeMethod_Normal_Standard", 61145), TextDecoder.Decode("", 60473) & Math.Round(S_WEL, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61885), "", TextDecoder.Decode("", 60026), "", TextDecoder.Decode("Symbol_Sigma", 58039), TextDecoder.Decode("", 59139), "", "", TextDecoder.Decode("Symbol_Alpha", 60783), TextDecoder.Decode("Symbol_KoEmpty", 57990), "", "", Math.Round(_pa.P(BinaryResources.GetInt(3)), BinaryResources.GetInt(15)), Water.ProjectInfo.DisplayUnit & TextDecoder.Decode("Symbol_End_Point", 63060))
                End If
            ElseIf S_WEL >= Bottom_EL Then
                ' The second case applies when water is at or above the top. The whole depth is
                ' submerged, so two points with the below-water weight suffice.
                _pa.Points = New List(Of GraphDrawing2.DataPoint)
                _pa.Points.Add(New GraphDrawing2.DataPoint)
                _pa.Points.Add(New GraphDrawing2.DataPoint)
                _pa.Points(BinaryResources.GetInt(1)) = New GraphDrawing2.DataPoint With {.Y = Bottom_EL, .X = Pp}
                ' Example: Pp 10, top 0, lowest elevation -6 and UnitWeightBelow 8 give 10 + 6*8 =
                ' 58.
                _pa.Points(BinaryResources.GetInt(0)) = New GraphDrawing2.DataPoint With {.Y = GeoPa.RES.EL(SlipEndIndex), .X = _pa.P(BinaryResources.GetInt(1)) + (Bottom_EL - GeoPa.RES.EL(SlipEndIndex)) * SoilLayer.BasicSoilInfo.UnitWeightBelow}
                If DrawCircleOrNot = True Then
                    strB.Add_SimpleText(TextDecoder.Decode("仅仅采用当量土标注", 58944))
                    strB.Add_SimpleEqual(TextDecoder.Decode("Equal_Calculate_GroundWater_Normal_Standard", 59231), TextDecoder.Decode("Symbol_Sub_EmptyEmpty", 62917), Math.Round(GeoPa.RES.EL(SlipEndIndex), BinaryResources.GetInt(2)), Water.ProjectInfo.Unit_Font)
                    strB.Add_TwoParameterSubtract(TextDecoder.Decode("Symbol_Sigma", 58039), TextDecoder.Decode("", 59139), TextDecoder.Decode("Equal_Calculate_GroundWater_Normal_Standard", 59231), TextDecoder.Decode("Symbol_Ha", 60255), TextDecoder.Decode("Equal_Calculate_GroundWater_Normal_Standard", 59231), TextDecoder.Decode("Symbol_Sub_EmptyEmpty", 62917), Math.Round(Bottom_EL - GeoPa.RES.EL(SlipEndIndex), BinaryResources.GetInt(2)), Water.ProjectInfo.Unit_Font)
                    strB.Add_ThreeParameterMerge(TextDecoder.Decode("Equal_Calculate_SlopeMethod_Normal_Standard", 61145), TextDecoder.Decode("", 59951) & Math.Round(GeoPa.RES.EL(SlipEndIndex), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61885), TextDecoder.Decode("Equal_Calculate_SlopeMethod_Normal_Standard", 61145), TextDecoder.Decode("Symbol_Delta", 59014), "", TextDecoder.Decode("", 60026), "", TextDecoder.Decode("Symbol_Sigma", 58039), TextDecoder.Decode("", 59139), "", "", TextDecoder.Decode("Symbol_Alpha", 60783), TextDecoder.Decode("Symbol_KoEmpty", 57990), "", "", Math.Round(_pa.P(BinaryResources.GetInt(0)), BinaryResources.GetInt(15)), Water.ProjectInfo.DisplayUnit & TextDecoder.Decode("Symbol_End_Point", 63060))
                End If
            Else
                ' The third case covers water at or below the lowest elevation. The whole depth is
                ' dry and is loaded with the above-water weight.
                _pa.Points = New List(Of GraphDrawing2.DataPoint)
                _pa.Points.Add(New GraphDrawing2.DataPoint)
                _pa.Points.Add(New GraphDrawing2.DataPoint)
                _pa.Points(BinaryResources.GetInt(1)) = New GraphDrawing2.DataPoint With {.Y = Bottom_EL, .X = Pp}
                ' Example: Pp 10, top 0, lowest elevation -6 and UnitWeightAbove 18 give 10 + 6*18
                ' = 118.
                _pa.Points(BinaryResources.GetInt(0)) = New GraphDrawing2.DataPoint With {.Y = GeoPa.RES.EL(SlipEndIndex), .X = _pa.P(BinaryResources.GetInt(1)) + (Bottom_EL - GeoPa.RES.EL(SlipEndIndex)) * SoilLayer.BasicSoilInfo.UnitWeightAbove}
                ' The report shows the lowest elevation, the depth from the top and the resulting
                ' bottom pressure.
                If DrawCircleOrNot = True Then
                    strB.Add_SimpleText(TextDecoder.Decode("仅仅采用主动土压力标注", 59217))
                    strB.Add_SimpleEqual(TextDecoder.Decode("Equal_Calculate_GroundWater_Normal_Standard", 59231), TextDecoder.Decode("Symbol_Sub_EmptyEmpty", 62917), Math.Round(GeoPa.RES.EL(SlipEndIndex), BinaryResources.GetInt(2)), Water.ProjectInfo.Unit_Font)
                    strB.Add_TwoParameterSubtract(TextDecoder.Decode("Symbol_Sigma", 58039), TextDecoder.Decode("Symbol_Ha", 60623), TextDecoder.Decode("Equal_Calculate_GroundWater_Normal_Standard", 59231), TextDecoder.Decode("Symbol_Ha", 60255), TextDecoder.Decode("Equal_Calculate_GroundWater_Normal_Standard", 59231), TextDecoder.Decode("Symbol_Sub_EmptyEmpty", 62917), Math.Round(Bottom_EL - GeoPa.RES.EL(SlipEndIndex), BinaryResources.GetInt(2)), Water.ProjectInfo.Unit_Font)
                    strB.Add_ThreeParameterMerge(TextDecoder.Decode("Equal_Calculate_SlopeMethod_Normal_Standard", 61145), TextDecoder.Decode("", 59951) & Math.Round(S_WEL, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61885), TextDecoder.Decode("Equal_Calculate_SlopeMethod_Normal_Standard", 61145), TextDecoder.Decode("Symbol_Delta", 59014), "", TextDecoder.Decode("", 60026), "", TextDecoder.Decode("Symbol_Sigma", 58039), TextDecoder.Decode("Symbol_Ha", 60623), "", "", TextDecoder.Decode("Symbol_Alpha", 60783), TextDecoder.Decode("Symbol_Ha", 60623), "", "", Math.Round(_pa.P(BinaryResources.GetInt(0)), BinaryResources.GetInt(15)), Water.ProjectInfo.DisplayUnit & TextDecoder.Decode("Symbol_End_Point", 63060))
                End If
            End If
            ' The division count for stage SuModB is floored at a BinaryResources constant, so a
            ' zero or negative count is never passed on.
            Dim temp_n As Integer = GeoPa.RES.DivisionCount(SuModB)
            temp_n = Math.Max(temp_n, BinaryResources.GetInt(1))
            '调用入口
            CustomPressure_ApplyToWall(SuModB, SurfaceB, GeoPa, _pa, temp_n)
        End If
    End Sub

End Module
