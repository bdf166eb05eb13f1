' Works out how a wall's vertical load spreads as stress along an inclined base line, and stores
' the stress at each point of that line for one load case. The line's length runs from its first
' to its last point. The ratio of the two loads sets how far the load sits off centre. That offset
' chooses either a stress that varies linearly over the full length or one that covers only a
' segment at one end. Each point's stress is then filled in from that segment, and the segment
' ends are passed back through the ByRef arguments. When dp is supplied, every step also adds a
' line of text to it, and no result depends on it.
Option Strict Off
Option Explicit On

Imports System.Math


Partial Module WallStressCalculator

    ''' <summary>
    ''' Writes SoilGrid_2D.st(·, Index_load) and SoilGrid_2D.ecc(Index_load), and overwrites yBase,
    ''' LeverArmOnBaseLine and Stress_base_d. It returns the larger of the two end stresses of the
    ''' loaded segment.
    ''' </summary>
    Public Function Calc_RT_Wall_BaseStressesOnRTLineInclined(ByRef Index_load As Integer, ByRef SoilGrid_2D As SectionGeometry.RtLine, ByRef WallTopStart As Integer, ByRef Load_1dWall As Double, ByRef Load_2dWall As Double, ByRef yBase As Double, ByRef LeverArmOnBaseLine As Double, ByRef Stress_base_d As Double, ByRef dp As FormulaFormatting.FractionBuilder, ByRef UnitW As ProjectInfoHelper.ProjectInfo2, Optional textSuff As String = "wall") As Double

        Dim AvgWidth As Double
        ' Every stress below is divided by AvgWidth, so the results are per unit of this width.
        AvgWidth = BinaryResources.GetDouble(9)

        Dim loni, d_wall_x, Stress_wall_x_o, Stress_wall_x_d, loni_loc As Double
        Dim i, nLast As Integer
        Dim yStartBase, yEndBase, xStartBase, xEndBase As Double

        ' Every report call is guarded, so passing Nothing for dp skips all text and changes no
        ' result.
        If dp IsNot Nothing Then dp.Add_SimpleText(TextDecoder.Decode("", 59769))
        If dp IsNot Nothing Then dp.Add_SimpleText(TextDecoder.Decode("", 59650) & textSuff & TextDecoder.Decode("", 60256))

        ' The incoming yBase and LeverArmOnBaseLine are only echoed here; both are replaced before
        ' any calculation uses them.
        If dp IsNot Nothing Then dp.Add_SimpleText(TextDecoder.Decode("", 63652) & yBase & TextDecoder.Decode("", 62054) & LeverArmOnBaseLine)
        If dp IsNot Nothing Then dp.Add_SimpleText(TextDecoder.Decode("", 57859) & Math.Round(AvgWidth, BinaryResources.GetInt(2)) & UnitW.Panel & TextDecoder.Decode("", 60900))

        ' The base length uses only the first and last points, so intermediate points do not
        ' change d_wall_x even if the line bends.
        nLast = SoilGrid_2D.xp.GetUpperBound(BinaryResources.GetInt(1))
        d_wall_x = Math.Sqrt((SoilGrid_2D.xp(nLast) - SoilGrid_2D.xp(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11) + (SoilGrid_2D.yp(nLast) - SoilGrid_2D.yp(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11))
        If dp IsNot Nothing Then dp.Add_SimpleText(TextDecoder.Decode("", 62845) & Math.Round(d_wall_x, BinaryResources.GetInt(2)) & UnitW.Panel)


        ' The segment ends start as this constant and the full base length; the branches below
        ' either keep them or move one end.
        yBase = BinaryResources.GetDouble(8)
        LeverArmOnBaseLine = d_wall_x

        xEndBase = LeverArmOnBaseLine
        xStartBase = yBase

        ' Load_1dWall is divided by Load_2dWall, so a zero Load_2dWall gives an infinite or NaN
        ' ratio under .NET double arithmetic, and the branch tests below then decide on that
        ' value.
        loni = Abs(Load_1dWall / Load_2dWall) 'loni è l'eccentricità del carico verticale

        If dp IsNot Nothing Then dp.Add_SimpleText(TextDecoder.Decode("", 57751) & textSuff & TextDecoder.Decode("", 57678) & Math.Round(loni, BinaryResources.GetInt(2)))


        ' WallTopStart decides which end of the line takes the larger stress. The second half of
        ' this If mirrors the first with start and end swapped.
        If WallTopStart <= BinaryResources.GetInt(1) Then

            If dp IsNot Nothing Then dp.Add_SimpleText(TextDecoder.Decode("", 62015))

            ' This is the case where the offset lies within ± d_wall_x divided by the same
            ' constant. The stress then varies linearly over the whole base and both end values
            ' come from the full length.
            If (If(loni <= d_wall_x / BinaryResources.GetDouble(92), 0, 1) = BinaryResources.GetInt(1)) And (If(loni >= -d_wall_x / BinaryResources.GetDouble(92), 0, 1) = BinaryResources.GetInt(1)) Then

                ' Both end stresses are the mean load per length, Load_2dWall / d_wall_x, shifted
                ' up and down by equal amounts proportional to loni / d_wall_x. Their average is
                ' therefore always that mean.
                Stress_wall_x_o = Load_2dWall / d_wall_x * (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(92) * loni / d_wall_x) / AvgWidth
                Stress_wall_x_d = Load_2dWall / d_wall_x * (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(92) * loni / d_wall_x) / AvgWidth

                ' Here the smaller value sits at the start of the line and the larger at its end.
                yStartBase = Stress_wall_x_d
                yEndBase = Stress_wall_x_o

                If dp IsNot Nothing Then
                    ' The report line is built in fixed slots and String.Concat joins them in
                    ' index order, not assignment order. Empty slots add nothing.
                    Dim txt(BinaryResources.GetInt(17) - 1) As String
                    txt(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60486)
                    txt(BinaryResources.GetInt(0)) = textSuff
                    txt(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58014)
                    txt(BinaryResources.GetInt(2)) = CStr(xStartBase)
                    txt(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 62517)
                    txt(BinaryResources.GetInt(16)) = CStr(xEndBase)
                    dp.Add_SimpleText(String.Concat(txt))
                End If
                If dp IsNot Nothing Then dp.Add_SimpleText(TextDecoder.Decode("", 63181) & Math.Round(Stress_wall_x_o, BinaryResources.GetInt(2)))
                If dp IsNot Nothing Then dp.Add_SimpleText(TextDecoder.Decode("", 63214) & Math.Round(Stress_wall_x_d, BinaryResources.GetInt(2)))

            ElseIf loni > d_wall_x / BinaryResources.GetDouble(92) Then

                ' Past the limit only part of the base carries load. The peak stress grows as
                ' d_wall_x minus a multiple of loni shrinks, and the other end gets the constant
                ' used for an unloaded end.
                Stress_wall_x_o = BinaryResources.GetDouble(15) * Load_2dWall / (BinaryResources.GetDouble(43) * (d_wall_x - BinaryResources.GetDouble(11) * loni)) / AvgWidth
                Stress_wall_x_d = BinaryResources.GetDouble(8)

                ' loni_loc holds the length of the loaded segment here; further down it is reused
                ' for each point's stress.
                loni_loc = BinaryResources.GetDouble(11) * Load_2dWall / Stress_wall_x_o / AvgWidth

                ' The loaded segment is placed against the end of the line, ending at the full
                ' base length.
                xEndBase = LeverArmOnBaseLine
                xStartBase = xEndBase - loni_loc

                yStartBase = Stress_wall_x_d
                yEndBase = Stress_wall_x_o

                If dp IsNot Nothing Then
                    Dim txt(BinaryResources.GetInt(17) - 1) As String
                    txt(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60486)
                    txt(BinaryResources.GetInt(0)) = textSuff
                    txt(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62679)
                    txt(BinaryResources.GetInt(2)) = CStr(xStartBase)
                    txt(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 62517)
                    txt(BinaryResources.GetInt(16)) = CStr(xEndBase)
                    dp.Add_SimpleText(String.Concat(txt))
                End If
                If dp IsNot Nothing Then dp.Add_SimpleText(TextDecoder.Decode("", 61491) & Math.Round(Stress_wall_x_o, BinaryResources.GetInt(2)))
                If dp IsNot Nothing Then dp.Add_SimpleText(TextDecoder.Decode("", 62550) & Stress_wall_x_d)

            Else

                ' The same peak formula, but the segment is anchored at the start of the line
                ' instead of the end.
                Stress_wall_x_o = BinaryResources.GetDouble(15) * Load_2dWall / (BinaryResources.GetDouble(43) * (d_wall_x - BinaryResources.GetDouble(11) * Abs(loni))) / AvgWidth
                Stress_wall_x_d = BinaryResources.GetDouble(8)

                xStartBase = yBase

                ' The segment length here is computed with a different grouping of the constant
                ' than in the branch above.
                loni_loc = Load_2dWall / (BinaryResources.GetDouble(11) * Stress_wall_x_o) / AvgWidth

                ' The segment starts at the constant set from yBase and extends by the loaded
                ' length.
                xEndBase = xStartBase + loni_loc

                ' The peak is at the start of the segment and the unloaded value at its far end.
                yStartBase = Stress_wall_x_o
                yEndBase = Stress_wall_x_d

                If dp IsNot Nothing Then
                    Dim txt(BinaryResources.GetInt(17) - 1) As String
                    txt(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60486)
                    txt(BinaryResources.GetInt(0)) = textSuff
                    txt(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62679)
                    txt(BinaryResources.GetInt(2)) = CStr(xStartBase)
                    txt(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 62517)
                    txt(BinaryResources.GetInt(16)) = CStr(xEndBase)
                    dp.Add_SimpleText(String.Concat(txt))
                End If
                If dp IsNot Nothing Then dp.Add_SimpleText(TextDecoder.Decode("", 61674) & Math.Round(Stress_wall_x_o, BinaryResources.GetInt(2)))
                If dp IsNot Nothing Then dp.Add_SimpleText(TextDecoder.Decode("", 62550) & Stress_wall_x_d)

            End If

        Else

            ' From here on, the branches mirror those above, with the peak placed at the opposite
            ' end.
            If dp IsNot Nothing Then dp.Add_SimpleText(TextDecoder.Decode("", 60448))

            If (If(loni <= d_wall_x / BinaryResources.GetDouble(92), 0, 1) = BinaryResources.GetInt(1)) And (If(loni >= -d_wall_x / BinaryResources.GetDouble(92), 0, 1) = BinaryResources.GetInt(1)) Then

                Stress_wall_x_o = Load_2dWall / d_wall_x * (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(92) * loni / d_wall_x) / AvgWidth
                Stress_wall_x_d = Load_2dWall / d_wall_x * (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(92) * loni / d_wall_x) / AvgWidth

                ' The larger stress now sits at the start of the line and the smaller at its end.
                yStartBase = Stress_wall_x_o
                yEndBase = Stress_wall_x_d

                If dp IsNot Nothing Then
                    Dim txt(BinaryResources.GetInt(17) - 1) As String
                    txt(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60486)
                    txt(BinaryResources.GetInt(0)) = textSuff
                    txt(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58014)
                    txt(BinaryResources.GetInt(2)) = CStr(xStartBase)
                    txt(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 62517)
                    txt(BinaryResources.GetInt(16)) = CStr(xEndBase)
                    dp.Add_SimpleText(String.Concat(txt))
                End If
                If dp IsNot Nothing Then dp.Add_SimpleText(TextDecoder.Decode("", 63181) & Math.Round(Stress_wall_x_o, BinaryResources.GetInt(2)))
                If dp IsNot Nothing Then dp.Add_SimpleText(TextDecoder.Decode("", 63214) & Math.Round(Stress_wall_x_d, BinaryResources.GetInt(2)))

            ElseIf loni > d_wall_x / BinaryResources.GetDouble(92) Then

                Stress_wall_x_o = BinaryResources.GetDouble(15) * Load_2dWall / (BinaryResources.GetDouble(43) * (d_wall_x - BinaryResources.GetDouble(11) * loni)) / AvgWidth
                Stress_wall_x_d = BinaryResources.GetDouble(8)

                ' The partial segment now begins at the start of the line, where the first half
                ' put it at the end.
                xStartBase = yBase

                loni_loc = BinaryResources.GetDouble(11) * Load_2dWall / Stress_wall_x_o / AvgWidth

                xEndBase = xStartBase + loni_loc

                ' The peak is at the segment start and the unloaded value at its end.
                yStartBase = Stress_wall_x_o
                yEndBase = Stress_wall_x_d

                If dp IsNot Nothing Then
                    Dim txt(BinaryResources.GetInt(17) - 1) As String
                    txt(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60486)
                    txt(BinaryResources.GetInt(0)) = textSuff
                    txt(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62679)
                    txt(BinaryResources.GetInt(2)) = CStr(xStartBase)
                    txt(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 62517)
                    txt(BinaryResources.GetInt(16)) = CStr(xEndBase)
                    dp.Add_SimpleText(String.Concat(txt))
                End If
                If dp IsNot Nothing Then dp.Add_SimpleText(TextDecoder.Decode("", 61491) & Math.Round(Stress_wall_x_o, BinaryResources.GetInt(2)))
                If dp IsNot Nothing Then dp.Add_SimpleText(TextDecoder.Decode("", 62550) & Stress_wall_x_d)

            Else

                Stress_wall_x_o = BinaryResources.GetDouble(15) * Load_2dWall / (BinaryResources.GetDouble(43) * (d_wall_x - BinaryResources.GetDouble(11) * Abs(loni))) / AvgWidth
                Stress_wall_x_d = BinaryResources.GetDouble(8)

                ' The segment is anchored at the far end, and its start is found by subtracting
                ' the loaded length.
                xEndBase = LeverArmOnBaseLine

                loni_loc = BinaryResources.GetDouble(11) * Load_2dWall / Stress_wall_x_o / AvgWidth

                xStartBase = LeverArmOnBaseLine - loni_loc

                ' The peak is at the far end here, the mirror of the first half's third case.
                yEndBase = Stress_wall_x_o
                yStartBase = Stress_wall_x_d

                If dp IsNot Nothing Then
                    Dim txt(BinaryResources.GetInt(17) - 1) As String
                    txt(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60486)
                    txt(BinaryResources.GetInt(0)) = textSuff
                    txt(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62679)
                    txt(BinaryResources.GetInt(2)) = CStr(xStartBase)
                    txt(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 62517)
                    txt(BinaryResources.GetInt(16)) = CStr(xEndBase)
                    dp.Add_SimpleText(String.Concat(txt))
                End If
                If dp IsNot Nothing Then dp.Add_SimpleText(TextDecoder.Decode("", 61491) & Math.Round(Stress_wall_x_o, BinaryResources.GetInt(2)))
                If dp IsNot Nothing Then dp.Add_SimpleText(TextDecoder.Decode("", 62550) & Stress_wall_x_d)

            End If
        End If

        ' An exception inside this block is caught and ignored. st may then be only partly written
        ' and ecc left unchanged, while the method still sets its outputs and returns.
        Try

            If SoilGrid_2D.xp IsNot Nothing Then

                Dim d_wall_x_loc As Double

                nLast = SoilGrid_2D.xp.GetUpperBound(BinaryResources.GetInt(1))

                ' Each point's position is measured as its distance from the first point, in the
                ' same units as xStartBase and xEndBase.
                For i = BinaryResources.GetInt(1) To nLast Step BinaryResources.GetInt(0)

                    d_wall_x_loc = Math.Sqrt((SoilGrid_2D.xp(i) - SoilGrid_2D.xp(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11) + (SoilGrid_2D.yp(i) - SoilGrid_2D.yp(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11))

                    ' Only points whose distance lies between the segment ends get a value
                    ' interpolated between the segment's end stresses.
                    If (If(d_wall_x_loc >= xStartBase, 0, 1) = BinaryResources.GetInt(1)) And (If(d_wall_x_loc <= xEndBase, 0, 1) = BinaryResources.GetInt(1)) Then
                        ' Find_VALinBetweenX receives the point's distance and the two segment end
                        ' points (xStartBase, yStartBase) and (xEndBase, yEndBase).
                        loni_loc = GeometryHelpers.Find_VALinBetweenX(d_wall_x_loc, xStartBase, yStartBase, xEndBase, yEndBase)

                        SoilGrid_2D.st(i, Index_load) = loni_loc

                    Else
                        ' Points outside the loaded segment get the same constant that the
                        ' branches above give the unloaded end.
                        SoilGrid_2D.st(i, Index_load) = BinaryResources.GetDouble(8)

                    End If

                Next

                ' The eccentricity is stored per load case, next to the stresses written in column
                ' Index_load.
                SoilGrid_2D.ecc(Index_load) = loni

            End If

        Catch ex As Exception

        End Try

        ' The callers' yBase and LeverArmOnBaseLine come back as the start and end of the loaded
        ' segment, not as the values they passed in.
        yBase = xStartBase
        LeverArmOnBaseLine = xEndBase

        ' In the partial-contact cases this is the unloaded end's constant; in the full-length
        ' cases it is the lower trapezoid value.
        Stress_base_d = Stress_wall_x_d

        ' The two segment end values are the only stresses set here, so their maximum is the peak
        ' base stress.
        Return Math.Max(yStartBase, yEndBase)

    End Function

End Module
