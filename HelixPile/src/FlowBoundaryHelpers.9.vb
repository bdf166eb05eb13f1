Partial Module FlowBoundaryHelpers
    ''' <summary>
    ''' Computes, for one stage, the smallest factored ratio between at-rest earth pressure and
    ''' water pressure along the wall, each reduced by a head-based uplift term, and returns it.
    ''' Ground levels come from the stage surfaces, water levels from the options or from a custom
    ''' water line, and the uplift for each side comes from their difference. One pass over the
    ''' solver's depth rows tracks the minimum ratio and its depth separately for each side. The two
    ''' side results are then combined into the return value. When writeReport is set, the same
    ''' values are written to builder as a step-by-step derivation.
    ''' </summary>
    Public Function FSHYD_SimpleFlow(ByRef stageIndex As Integer, ByRef solver As WallAnalysis.WallSolver, ByRef stage As StageListHelpers.StageSettings, ByRef options As FlowBoundaryHelpers.AnalysisOptions, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2,
                                              ByRef codeCase As SoilCodeDefaults.SoilCodeCase, ByRef writeReport As Boolean, ByRef builder As FormulaFormatting.FractionBuilder, ByRef flowSettings As FlowBoundaryHelpers.FlowSettings) As Double
        Dim groundLeft, groundRight, waterLeft, waterRight, upliftLeft, upliftRight As Double
        ' Uplift per unit of head excess; both sides scale their water-over-ground height by this
        ' one product.
        Dim waterWeight As Double = flowSettings.Height * projectInfo.Gap
        Dim index As Integer
        Dim stabFactor As Double = BinaryResources.GetDouble(9)
        Dim dstFactor As Double = BinaryResources.GetDouble(9)
        ' The codeCase factors replace the resource defaults loaded just above, so only codeCase
        ' decides the two factors used below.
        stabFactor = codeCase.F_HYDgSTAB
        dstFactor = codeCase.F_HYDgDST

        ' The left ground level is the point at LeftSurface's upper bound, while the right ground
        ' level is read from a fixed index of RightSurface.
        groundLeft = stage.LeftSurface(stage.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y
        groundRight = stage.RightSurface(BinaryResources.GetInt(1)).Y
        waterLeft = options.Z
        waterRight = options.PrimaryValue
        If options.UseWaterLine = True Then
            ' With a custom water line, the left level is sampled at the solver's x and the right
            ' level at the X of the same right-surface point that gave groundRight.
            waterLeft = options.CustomSurface.Y_Surface(solver.RES.x)
            waterRight = options.CustomSurface.Y_Surface(stage.RightSurface(BinaryResources.GetInt(1)).X)
        End If

        ' Uplift is only set when water stands above ground; otherwise it stays at its default 0.
        ' Example: waterLeft 10.5, groundLeft 8.5 and waterWeight 10 give upliftLeft = 2.0 × 10 =
        ' 20.
        If waterLeft > groundLeft Then
            upliftLeft = (waterLeft - groundLeft) * waterWeight
        End If
        If waterRight > groundRight Then
            upliftRight = (waterRight - groundRight) * waterWeight
        End If

        Dim pmk, pm As Double
        Dim pmkOK, pmOK As Boolean
        Dim ptmk, ptm As Double
        Dim k4 As Integer = -1
        Dim k4m As Integer = -1
        ' Both running minima start from the same resource value, so a depth only counts as
        ' governing once its ratio falls below that start.
        pmk = BinaryResources.GetDouble(320)
        pm = BinaryResources.GetDouble(320)
        ' Each depth row is checked for both sides in the same pass, but the two sides keep
        ' separate minima, governing indices and flags.
        For index = BinaryResources.GetInt(1) To solver.WaterPressureO.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
            ' A depth counts for the left side only if its water pressure exceeds the threshold
            ' and it lies below the left ground level.
            If solver.WaterPressureO(index, stageIndex) > BinaryResources.GetDouble(8) And solver.RES.EL(index) < groundLeft Then
                Try
                    ' Worked example: stabFactor 0.9, AtRestT 120, upliftLeft 20, dstFactor 1.35,
                    ' WaterPressureO 80 gives 0.9 × 100 / (1.35 × 60) = 1.11.
                    ptmk = stabFactor * ((solver.AtRestT(index, stageIndex) - upliftLeft) / (dstFactor * (solver.WaterPressureO(index, stageIndex) - upliftLeft)))
                    ' k4 is compared before pmk is updated, so it marks the depth that set the new
                    ' minimum. The clamp on the next lines can raise pmk afterwards without moving
                    ' k4.
                    If ptmk < pmk Then k4 = index
                    pmk = Math.Min(pmk, ptmk)
                    pmk = Math.Max(pmk, BinaryResources.GetDouble(8))
                    pmkOK = CBool(BinaryResources.GetInt(0))
                Catch ex As Exception
                End Try
            End If
            ' The right side mirrors the left, using WaterPressureP, AtRestU, upliftRight and
            ' groundRight.
            If solver.WaterPressureP(index, stageIndex) > BinaryResources.GetDouble(8) And solver.RES.EL(index) < groundRight Then
                Try
                    ptm = stabFactor * ((solver.AtRestU(index, stageIndex) - upliftRight) / (dstFactor * (solver.WaterPressureP(index, stageIndex) - upliftRight)))
                    If ptm < pm Then k4m = index
                    pm = Math.Min(pm, ptm)
                    pm = Math.Max(pm, BinaryResources.GetDouble(8))
                    pmOK = CBool(BinaryResources.GetInt(0))
                Catch ex As Exception
                End Try
            End If
        Next

        ' The branches compare the side flags with a resource value to choose pmk, pm or the
        ' smaller of the two. When no branch matches, esmin keeps this starting value.
        Dim esmin As Double = BinaryResources.GetDouble(3)
        If pmkOK And If(pmOK, 1, 0) = BinaryResources.GetInt(1) Then
            esmin = pmk
        ElseIf If(pmkOK, 1, 0) = BinaryResources.GetInt(1) And pmOK Then
            esmin = pm
        ElseIf pmkOK And pmOK Then
            esmin = Math.Min(pmk, pm)
        End If

        If writeReport = True Then
            builder.Add_SimpleText(TextDecoder.Decode("", 61530))
            builder.Add_SimpleText(TextDecoder.Decode("", 59808) & stage.Name)
            ' The two factors are reported rounded, while the unrounded values were used in the
            ' ratios.
            builder.Add_SimpleEqual(TextDecoder.Decode("", 58142), TextDecoder.Decode("", 60841), Math.Round(stabFactor, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62688))
            builder.Add_SimpleEqual(TextDecoder.Decode("", 58142), TextDecoder.Decode("", 63143), Math.Round(dstFactor, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58643))

            ' These label arrays are shared by the left and right blocks. The right block
            ' overwrites the same slots, and ol3, ol4, ol7 and ol8 are passed with their default
            ' entries.
            Dim ol1(BinaryResources.GetInt(15) - 1), ol2(BinaryResources.GetInt(15) - 1), ol3(BinaryResources.GetInt(15) - 1), ol4(BinaryResources.GetInt(15) - 1), ol5(BinaryResources.GetInt(15) - 1), ol6(BinaryResources.GetInt(15) - 1), ol7(BinaryResources.GetInt(15) - 1), ol8(BinaryResources.GetInt(15) - 1) As String
            If pmkOK Then
                ' k4 starts at -1 and only changes when a depth lowers the minimum. This check
                ' compares it with the loop's start index before it is used to index RES.EL and
                ' the pressure arrays.
                If k4 >= BinaryResources.GetInt(1) Then
                    builder.Add_SimpleEqual(TextDecoder.Decode("", 60624), TextDecoder.Decode("", 58675), Math.Round(solver.RES.EL(k4), BinaryResources.GetInt(2)), projectInfo.Panel)
                    builder.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 62564) & Math.Round(solver.RES.EL(k4), BinaryResources.GetInt(2)), Math.Round(solver.AtRestT(k4, stageIndex), BinaryResources.GetInt(2)), projectInfo.Grade & TextDecoder.Decode("", 60041))
                    ' The breakdown of the uplift into water level, ground level and result is
                    ' shown only when uplift exceeds the threshold. The uplift value on the next
                    ' line is always shown.
                    If upliftLeft > BinaryResources.GetDouble(8) Then
                        builder.Add_ThreeParameterMerge(TextDecoder.Decode("", 60141), TextDecoder.Decode("", 61808), GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 58362), "", TextDecoder.Decode("", 59805), "", Math.Round(waterLeft, BinaryResources.GetInt(2)) & projectInfo.Panel, "", "", TextDecoder.Decode("", 61296), Math.Round(groundLeft, BinaryResources.GetInt(2)) & projectInfo.Panel, "", "", TextDecoder.Decode("", 61835), Math.Round(upliftLeft, BinaryResources.GetInt(2)), projectInfo.Grade)
                    End If
                    builder.Add_SimpleEqual(TextDecoder.Decode("", 60141), TextDecoder.Decode("", 61808), Math.Round(upliftLeft, BinaryResources.GetInt(2)), projectInfo.Grade & TextDecoder.Decode("", 58776))
                    builder.Add_SimpleEqual(TextDecoder.Decode("", 60141), TextDecoder.Decode("", 59843) & Math.Round(solver.RES.EL(k4), BinaryResources.GetInt(2)), Math.Round(solver.WaterPressureO(k4, stageIndex), BinaryResources.GetInt(2)), projectInfo.Grade & TextDecoder.Decode("", 58637))

                    ' Numerator labels for the fraction: the earth-pressure term at the governing
                    ' elevation, minus uplift, scaled by the stabilising factor.
                    ol1(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58142)
                    ol2(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60841)
                    ol1(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59805) & GeometryHelpers.ConfigTextFour
                    ol2(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62564) & Math.Round(solver.RES.EL(k4), BinaryResources.GetInt(2))
                    ol1(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60100)
                    ol2(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61808)
                    ol1(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 61835)

                    ' Denominator labels: the water-pressure term at the same elevation, minus
                    ' uplift, scaled by the destabilising factor.
                    ol5(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58142)
                    ol6(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63143)
                    ol5(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62231)
                    ol6(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59843) & Math.Round(solver.RES.EL(k4), BinaryResources.GetInt(2))
                    ol5(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60100)
                    ol6(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61808)
                    ol5(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 61835)

                    ' The displayed result is pmk after clamping, rounded, so it can differ from
                    ' the raw ratio at k4.
                    builder.Add_FractionGeneric(TextDecoder.Decode("", 60936), TextDecoder.Decode("", 62895), ol4, ol1, ol2, ol3, ol8, ol5, ol6, ol7, Math.Round(pmk, BinaryResources.GetInt(2)), TextDecoder.Decode("", 57706))

                    ' An extra note is added when the water pressure at the governing depth lies
                    ' below the threshold.
                    If solver.WaterPressureO(k4, stageIndex) < BinaryResources.GetDouble(8) Then
                        builder.Add_SimpleText(TextDecoder.Decode("", 62631))
                    End If
                End If
            End If

            If pmOK Then
                If k4m >= BinaryResources.GetInt(1) Then
                    ' The right-side report follows the left layout, using k4m, AtRestU,
                    ' WaterPressureP and the right levels.
                    builder.Add_SimpleEqual(TextDecoder.Decode("", 60002), TextDecoder.Decode("", 59892), Math.Round(solver.RES.EL(k4m), BinaryResources.GetInt(2)), projectInfo.Panel)
                    builder.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 61638) & Math.Round(solver.RES.EL(k4m), BinaryResources.GetInt(2)), Math.Round(solver.AtRestU(k4m, stageIndex), BinaryResources.GetInt(2)), projectInfo.Grade & TextDecoder.Decode("", 60041))
                    If upliftRight > BinaryResources.GetDouble(8) Then
                        builder.Add_ThreeParameterMerge(TextDecoder.Decode("", 60141), TextDecoder.Decode("", 61579), GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 58362), "", TextDecoder.Decode("", 59805), "", Math.Round(waterRight, BinaryResources.GetInt(2)) & projectInfo.Panel, "", "", TextDecoder.Decode("", 61296), Math.Round(groundRight, BinaryResources.GetInt(2)) & projectInfo.Panel, "", "", TextDecoder.Decode("", 61835), Math.Round(upliftRight, BinaryResources.GetInt(2)), projectInfo.Grade)
                    End If
                    builder.Add_SimpleEqual(TextDecoder.Decode("", 60141), TextDecoder.Decode("", 61579), Math.Round(upliftRight, BinaryResources.GetInt(2)), projectInfo.Grade & TextDecoder.Decode("", 58776))
                    builder.Add_SimpleEqual(TextDecoder.Decode("", 60141), TextDecoder.Decode("", 63413) & Math.Round(solver.RES.EL(k4m), BinaryResources.GetInt(2)), Math.Round(solver.WaterPressureP(k4m, stageIndex), BinaryResources.GetInt(2)), projectInfo.Grade & TextDecoder.Decode("", 58637))

                    ol1(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58142)
                    ol2(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60841)
                    ol1(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59805) & GeometryHelpers.ConfigTextFour
                    ol2(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61638) & Math.Round(solver.RES.EL(k4m), BinaryResources.GetInt(2))
                    ol1(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60100)
                    ol2(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61579)
                    ol1(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 61835)

                    ol5(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58142)
                    ol6(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63143)
                    ol5(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62231)
                    ol6(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63413) & Math.Round(solver.RES.EL(k4m), BinaryResources.GetInt(2))
                    ol5(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60100)
                    ol6(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61579)
                    ol5(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 61835)

                    builder.Add_FractionGeneric(TextDecoder.Decode("", 60936), TextDecoder.Decode("", 63372), ol4, ol1, ol2, ol3, ol8, ol5, ol6, ol7, Math.Round(pm, BinaryResources.GetInt(2)), TextDecoder.Decode("", 57706))

                    If solver.WaterPressureP(k4m, stageIndex) < BinaryResources.GetDouble(8) Then
                        builder.Add_SimpleText(TextDecoder.Decode("", 62631))
                    End If
                End If
            End If
            ' The combined value is reported only if at least one side produced a ratio. Otherwise
            ' the report has no result line.
            If pmOK Or pmkOK Then
                builder.Add_SimpleEqual(TextDecoder.Decode("", 60936), TextDecoder.Decode("", 63640), Math.Round(esmin, BinaryResources.GetInt(2)), TextDecoder.Decode("", 61530))
            End If
        End If
        ' esmin is returned whether or not a report was written, so callers get the same value
        ' either way.
        Return esmin
    End Function
End Module
