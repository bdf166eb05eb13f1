Partial Module PileAnalysisModule4
    Partial Public Class PileAnalyzer

        ''' <summary>
        ''' Sums an uplift resistance for one plate by walking the stress points upward from
        ''' StressPointNumber. Each segment adds shaft cohesion and friction over the perimeter plus
        ''' an overburden cone increment. The walk covers the full overburden when it is thinner
        ''' than Hmax; otherwise it stops at Hmax and adds one closing increment. Each intermediate
        ''' value is also written to MyReport, and only the summed resistance is returned.
        ''' </summary>
        Public Shared Function UpliftResistanceMeyerhoffAdams(ByRef helicalPile As MOD_Helical.Helical_Pile, ByRef stressPoint As MOD_HelicalPileResults.StressPoint, ByRef StressPointNumber As Integer, ByRef NP As Integer, ByRef AnchorType As MOD_Helical.Helical_Plate, ByRef SectionDisplayUnits As ProjectInfoHelper.ProjectInfo2, ByRef MyReport As FormulaFormatting.FractionBuilder) As Double
            'Anchor Properties
            Dim AnchorHoleD As Double = AnchorType.Dh * SectionDisplayUnits.Span
            Dim AnchorPerimeter As Double = AnchorType.ReturnPerimeter(SectionDisplayUnits)

            ' The cone area is built from AnchorHoleD raised to a stored exponent and two stored
            ' factors; it multiplies every cone increment below.
            Dim PU_Cone_Area As Double = BinaryResources.GetDouble(10) * AnchorHoleD ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(15)

            'Pullout Resistance Along Anchor Shaft
            MyReport.Add_SimpleText(TextDecoder.Decode("", 63449))
            MyReport.Add_SimpleEqual(TextDecoder.Decode("", 58261), TextDecoder.Decode("", 62706), Math.Round(AnchorHoleD, BinaryResources.GetInt(2)), SectionDisplayUnits.Panel)
            MyReport.Add_SimpleEqual(TextDecoder.Decode("", 59866), TextDecoder.Decode("", 62706), Math.Round(AnchorPerimeter, BinaryResources.GetInt(2)), SectionDisplayUnits.Panel)
            MyReport.Add_SimpleEqual(TextDecoder.Decode("", 62022), TextDecoder.Decode("", 62706), Math.Round(PU_Cone_Area, BinaryResources.GetInt(2)), SectionDisplayUnits.Panel)

            ' The scan goes upward with Step -1 and stops at the first node whose SVeff is at or
            ' below the stored threshold. A node below the threshold places the end one offset
            ' deeper, and an equal node becomes the end itself.
            Dim AnchorEndLevelStress As Integer = BinaryResources.GetInt(1)
            For i As Integer = StressPointNumber To BinaryResources.GetInt(1) Step -1
                If stressPoint.SVeff(i) < BinaryResources.GetDouble(8) Then
                    AnchorEndLevelStress = i + BinaryResources.GetInt(0)
                    Exit For
                ElseIf stressPoint.SVeff(i) = BinaryResources.GetDouble(8) Then
                    AnchorEndLevelStress = i
                    Exit For
                End If
            Next
            ' ALL_SUB gathers fr values and ALL_PHI gathers c values, starting with the anchor
            ' node itself.
            Dim ALL_SUB As New List(Of Double)
            Dim ALL_PHI As New List(Of Double)
            ALL_SUB.Add(stressPoint.fr(StressPointNumber))
            ALL_PHI.Add(stressPoint.c(StressPointNumber))

            ' Collection stops at the end level or at the first node farther from the anchor node
            ' than a stored multiple of the hole diameter.
            For i As Integer = StressPointNumber - BinaryResources.GetInt(0) To AnchorEndLevelStress Step -1
                If StressPointDistanceFromNodes(StressPointNumber, i, stressPoint) > BinaryResources.GetDouble(83) * AnchorHoleD Then Exit For
                ALL_SUB.Add(stressPoint.fr(i))
                ALL_PHI.Add(stressPoint.c(i))
            Next i

            ' Only the averaged fr feeds a calculation, through Meyerhoff_H_by_Diam; the averaged
            ' c is only reported.
            Dim fr As Double = List_FindAverage(ALL_SUB)
            Dim c As Double = List_FindAverage(ALL_PHI)
            MyReport.Add_SimpleEqual(TextDecoder.Decode("", 59843) & ConfigTextTwo, TextDecoder.Decode("", 60782), Math.Round(fr, BinaryResources.GetInt(2)), TextDecoder.Decode("", 61763))
            MyReport.Add_SimpleEqual(TextDecoder.Decode("", 57506), TextDecoder.Decode("", 60782), Math.Round(c, BinaryResources.GetInt(2)), SectionDisplayUnits.Grade & TextDecoder.Decode("", 59698))
            'Check if Maximum stress point is at ground level
            Dim OVERBURDEN_INCLUSIVE As Boolean = BinaryResources.GetInt(1) <> 0
            ' In a single-line If, every statement joined by a colon runs only when the condition
            ' holds, so the report note appears only with the switch.
            If stressPoint.SL(StressPointNumber).SoilType = BinaryResources.GetInt(0) AndAlso stressPoint.fr(StressPointNumber) = BinaryResources.GetDouble(8) Then OVERBURDEN_INCLUSIVE = BinaryResources.GetInt(0) <> 0 : MyReport.Add_SimpleText(TextDecoder.Decode("", 60953))


            ' This thickness decides which summation branch runs at the comparison with Hmax.
            Dim AnchorTopOverburdenThickness As Double = StressPointDistanceFromNodes(StressPointNumber, AnchorEndLevelStress, stressPoint)
            MyReport.Add_SimpleEqual(TextDecoder.Decode("", 61822), "", Math.Round(AnchorTopOverburdenThickness, BinaryResources.GetInt(2)), SectionDisplayUnits.Panel)

            ' The pile angle splits each overburden increment into a sine part and a cosine part.
            Dim PHI_Block As Double = ToRadians(helicalPile.Angle)

            Dim CF As Double = Meyerhoff_H_by_Diam(fr, BinaryResources.GetInt(1) <> 0)
            MyReport.Add_SimpleText(TextDecoder.Decode("", 62576))
            MyReport.Add_SimpleEqual(TextDecoder.Decode("", 62753), TextDecoder.Decode("", 58603), Math.Round(CF, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60434))
            Dim Hmax As Double = CF * AnchorHoleD
            MyReport.Add_TwoParameterMultiply(TextDecoder.Decode("", 63450), TextDecoder.Decode("", 63687), TextDecoder.Decode("", 59297), TextDecoder.Decode("", 58603), TextDecoder.Decode("", 62509), TextDecoder.Decode("", 62706), Math.Round(Hmax, BinaryResources.GetInt(2)), SectionDisplayUnits.Panel)
            'For Sands there is no Maximum Resistance, only for cohesive soils
            If OVERBURDEN_INCLUSIVE Then
                If fr = BinaryResources.GetDouble(8) Then
                    Hmax = Math.Max(Hmax, BinaryResources.GetDouble(43) * AnchorHoleD)
                    MyReport.Add_TwoParameterMaxComma(TextDecoder.Decode("", 60738), TextDecoder.Decode("", 63687), TextDecoder.Decode("", 60738), TextDecoder.Decode("", 63687), TextDecoder.Decode("", 61069), TextDecoder.Decode("", 62706), Math.Round(Hmax, BinaryResources.GetInt(2)), SectionDisplayUnits.Panel & TextDecoder.Decode("", 59442))
                Else
                    Hmax = Math.Max(Hmax, BinaryResources.GetDouble(50) * AnchorHoleD)
                    MyReport.Add_TwoParameterMaxComma(TextDecoder.Decode("", 60738), TextDecoder.Decode("", 63687), TextDecoder.Decode("", 60738), TextDecoder.Decode("", 63687), TextDecoder.Decode("", 61764), TextDecoder.Decode("", 62706), Math.Round(Hmax, BinaryResources.GetInt(2)), SectionDisplayUnits.Panel & TextDecoder.Decode("", 61596))
                End If
            End If

            ' The values taken at the anchor node seed the summation; each _1 variable then
            ' carries the previous node's value into the next segment.
            Dim Meyerhoff_m_r As Double = Meyerhoff_m(stressPoint.fr(StressPointNumber), BinaryResources.GetInt(1) <> 0)
            Dim Meyerhoff_maxS_r As Double = Meyerhoff_maxS(stressPoint.fr(StressPointNumber), BinaryResources.GetInt(1) <> 0)
            Dim TURN_r_1 As Double = stressPoint.SVeff(StressPointNumber) * Meyrhoff_Ku(stressPoint.fr(StressPointNumber), BinaryResources.GetInt(1) <> 0)
            Dim PHI_r_1 As Double = ToRadians(stressPoint.fr(StressPointNumber))
            Dim PHI_r As Double = PHI_r_1
            Dim TURN_r As Double = BinaryResources.GetDouble(8)
            Dim sur_r_1 As Double = stressPoint.c(StressPointNumber)
            Dim sur_r As Double = BinaryResources.GetDouble(8)
            Dim Uplift_Resistance As Double = BinaryResources.GetDouble(8)
            ' This start value survives into the closing increment of the Hmax branch only when
            ' that branch's loop adds no segment.
            Dim DIFF_POINT_DIS_r As Double = BinaryResources.GetDouble(16)
            Dim DIFF_OVERBURDEN_r As Double = BinaryResources.GetDouble(8)
            Dim Meyerhoff_Kp0_r As Double
            ' The minimum and maximum Ku over visited nodes are tracked only for the final report
            ' lines.
            Dim Meyerhoff_Kp0_min = Meyrhoff_Ku(stressPoint.fr(StressPointNumber), BinaryResources.GetInt(1) <> 0)
            Dim Meyerhoff_Kp0_max = Meyerhoff_Kp0_min
            MyReport.Add_SimpleEqual(TextDecoder.Decode("", 58846), TextDecoder.Decode("", 61297), Math.Round(Meyerhoff_Kp0_min, BinaryResources.GetInt(2)), TextDecoder.Decode("", 61826))
            MyReport.Add_SimpleEqual(TextDecoder.Decode("", 59260), "", Math.Round(Meyerhoff_m_r, BinaryResources.GetInt(2)), TextDecoder.Decode("", 57699))
            MyReport.Add_SimpleEqual(TextDecoder.Decode("", 60785), TextDecoder.Decode("", 59315), Math.Round(Meyerhoff_maxS_r, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60247))

            If AnchorTopOverburdenThickness < Hmax Then
                MyReport.Add_SimpleText(TextDecoder.Decode("", 60927))
                ' The ratio adds m times thickness over hole diameter to a stored base; for
                ' example, m 0.25, thickness 3 and diameter 0.3 add 2.5.
                Dim Meyerhoff_m_t As Double = BinaryResources.GetDouble(9) + Meyerhoff_m_r * AnchorTopOverburdenThickness / AnchorHoleD
                MyReport.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 63135), "", TextDecoder.Decode("", 63687), "", TextDecoder.Decode("", 58496), TextDecoder.Decode("", 63515), "", TextDecoder.Decode("", 62509), TextDecoder.Decode("", 62706), Math.Round(Meyerhoff_m_t, BinaryResources.GetInt(2)), TextDecoder.Decode("", 57377))

                Dim Meyerhoff_maxS_t As Double = Math.Min(Meyerhoff_m_t, Meyerhoff_maxS_r) 'For trial Anchor level, find Critical Inclination
                MyReport.Add_TwoParameterMinComma(TextDecoder.Decode("", 60785), "", TextDecoder.Decode("", 60785), "", TextDecoder.Decode("", 60785), TextDecoder.Decode("", 59315), Math.Round(Meyerhoff_maxS_t, BinaryResources.GetInt(2)), "")
                TURN_r_1 = TURN_r_1 * Meyerhoff_maxS_t
                ' Each step covers the segment between node j and its deeper neighbour. It
                ' combines both ends' cohesion scaled by the stored factor with both ends' normal
                ' stress times tan(phi) scaled by the same factor, and the perimeter multiplies
                ' only the friction part.
                For j As Integer = StressPointNumber - BinaryResources.GetInt(0) To AnchorEndLevelStress Step -1
                    Dim JPLUS1 As Integer = j + BinaryResources.GetInt(0)
                    DIFF_POINT_DIS_r = StressPointDistanceFromNodes(j, JPLUS1, stressPoint)

                    Meyerhoff_Kp0_r = Meyrhoff_Ku(stressPoint.fr(j), BinaryResources.GetInt(1) <> 0)
                    Meyerhoff_Kp0_min = Math.Min(Meyerhoff_Kp0_r, Meyerhoff_Kp0_min)
                    Meyerhoff_Kp0_max = Math.Max(Meyerhoff_Kp0_r, Meyerhoff_Kp0_max)

                    Meyerhoff_m_r = Meyerhoff_m(stressPoint.fr(j), BinaryResources.GetInt(1) <> 0)
                    Meyerhoff_m_t = BinaryResources.GetDouble(9) + Meyerhoff_m_r * AnchorTopOverburdenThickness / AnchorHoleD
                    Meyerhoff_maxS_r = Meyerhoff_maxS(stressPoint.fr(j), BinaryResources.GetInt(1) <> 0)

                    Meyerhoff_maxS_t = Math.Min(Meyerhoff_m_t, Meyerhoff_maxS_r) 'For all other levels, find the minimum between points
                    TURN_r = stressPoint.SVeff(j) * Meyerhoff_Kp0_r * Meyerhoff_maxS_t
                    sur_r = stressPoint.c(j)
                    PHI_r = ToRadians(stressPoint.fr(j))
                    Uplift_Resistance += DIFF_POINT_DIS_r * BinaryResources.GetDouble(17) * (sur_r + sur_r_1) + DIFF_POINT_DIS_r * (BinaryResources.GetDouble(17) * (TURN_r_1 * Math.Tan(PHI_r_1) + TURN_r * Math.Tan(PHI_r))) * AnchorPerimeter

                    ' The cone increment uses the SVeff change across the segment: the signed
                    ' change times length times sin(angle), plus the absolute change times the
                    ' summed tangents, length, cos(angle) and cone area.
                    DIFF_OVERBURDEN_r = (stressPoint.SVeff(j) - stressPoint.SVeff(JPLUS1)) * DIFF_POINT_DIS_r * Math.Sin(PHI_Block) + Math.Abs(stressPoint.SVeff(j) - stressPoint.SVeff(JPLUS1)) * BinaryResources.GetDouble(17) * (Math.Tan(PHI_r_1) + Math.Tan(PHI_r)) * DIFF_POINT_DIS_r * Math.Cos(PHI_Block) * PU_Cone_Area
                    Uplift_Resistance += DIFF_OVERBURDEN_r

                    ' Shifting the current node into the previous-node variables makes the next
                    ' segment use these values as its upper end.
                    sur_r_1 = sur_r
                    PHI_r_1 = PHI_r
                    TURN_r_1 = TURN_r

                Next j

            Else
                ' This branch repeats the summation but stops before any node farther than Hmax
                ' from the anchor node, and TempPoint records the last node included.
                MyReport.Add_SimpleText(TextDecoder.Decode("", 59691))
                Dim TempPoint As Integer = StressPointNumber
                ' Only this starting ratio uses Hmax; inside the loop the ratio is again based on
                ' AnchorTopOverburdenThickness.
                Dim Meyerhoff_m_t As Double = BinaryResources.GetDouble(9) + Meyerhoff_m_r * Hmax / AnchorHoleD
                Dim Meyerhoff_maxS_t As Double = Math.Min(Meyerhoff_m_t, Meyerhoff_maxS_r)
                MyReport.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 63135), "", TextDecoder.Decode("", 63687), "", TextDecoder.Decode("", 58496), TextDecoder.Decode("", 60484), TextDecoder.Decode("", 63687), TextDecoder.Decode("", 62509), TextDecoder.Decode("", 62706), Math.Round(Meyerhoff_m_t, BinaryResources.GetInt(2)), TextDecoder.Decode("", 57377))

                MyReport.Add_TwoParameterMinComma(TextDecoder.Decode("", 60785), "", TextDecoder.Decode("", 60785), "", TextDecoder.Decode("", 60785), TextDecoder.Decode("", 59315), Math.Round(Meyerhoff_maxS_t, BinaryResources.GetInt(2)), "")
                TURN_r_1 = TURN_r_1 * Meyerhoff_maxS_t
                For j As Integer = StressPointNumber - BinaryResources.GetInt(0) To AnchorEndLevelStress Step -1

                    If StressPointDistanceFromNodes(StressPointNumber, j, stressPoint) > Hmax Then
                        Exit For
                    End If
                    TempPoint = j
                    Dim JPLUS1 As Integer = j + BinaryResources.GetInt(0)
                    DIFF_POINT_DIS_r = StressPointDistanceFromNodes(j, JPLUS1, stressPoint)
                    Meyerhoff_Kp0_r = Meyrhoff_Ku(stressPoint.fr(j), BinaryResources.GetInt(1) <> 0)
                    Meyerhoff_Kp0_min = Math.Min(Meyerhoff_Kp0_r, Meyerhoff_Kp0_min)
                    Meyerhoff_Kp0_max = Math.Max(Meyerhoff_Kp0_r, Meyerhoff_Kp0_max)
                    Meyerhoff_m_r = Meyerhoff_m(stressPoint.fr(j), BinaryResources.GetInt(1) <> 0)

                    'For current point, recalculate the critical ratio
                    Meyerhoff_m_t = BinaryResources.GetDouble(9) + Meyerhoff_m_r * AnchorTopOverburdenThickness / AnchorHoleD
                    Meyerhoff_maxS_r = Meyerhoff_maxS(stressPoint.fr(j), BinaryResources.GetInt(1) <> 0)
                    Meyerhoff_maxS_t = Math.Min(Meyerhoff_m_t, Meyerhoff_maxS_r)
                    TURN_r = stressPoint.SVeff(j) * Meyerhoff_Kp0_r * Meyerhoff_maxS_t
                    sur_r = stressPoint.c(j)
                    PHI_r = ToRadians(stressPoint.fr(j))
                    Uplift_Resistance += DIFF_POINT_DIS_r * BinaryResources.GetDouble(17) * (sur_r + sur_r_1) + DIFF_POINT_DIS_r * (BinaryResources.GetDouble(17) * (TURN_r_1 * Math.Tan(PHI_r_1) + TURN_r * Math.Tan(PHI_r))) * AnchorPerimeter

                    DIFF_OVERBURDEN_r = (stressPoint.SVeff(j) - stressPoint.SVeff(JPLUS1)) * DIFF_POINT_DIS_r * Math.Sin(PHI_Block) + Math.Abs(stressPoint.SVeff(j) - stressPoint.SVeff(JPLUS1)) * BinaryResources.GetDouble(17) * (Math.Tan(PHI_r_1) + Math.Tan(PHI_r)) * DIFF_POINT_DIS_r * Math.Cos(PHI_Block) * PU_Cone_Area
                    Uplift_Resistance += DIFF_OVERBURDEN_r

                    sur_r_1 = sur_r
                    PHI_r_1 = PHI_r
                    TURN_r_1 = TURN_r

                Next j
                ' The closing increment spans from TempPoint (StressPointNumber if no segment was
                ' added) to the end level. It reuses the last segment length and previous-node
                ' angle and takes the friction angle at the end level.
                PHI_r = ToRadians(stressPoint.fr(AnchorEndLevelStress))
                DIFF_OVERBURDEN_r = (stressPoint.SVeff(TempPoint) - stressPoint.SVeff(AnchorEndLevelStress)) * DIFF_POINT_DIS_r * Math.Sin(PHI_Block) + Math.Abs(stressPoint.SVeff(TempPoint) - stressPoint.SVeff(AnchorEndLevelStress)) * BinaryResources.GetDouble(17) * (Math.Tan(PHI_r_1) + Math.Tan(PHI_r)) * DIFF_POINT_DIS_r * Math.Cos(PHI_Block) * PU_Cone_Area
                Uplift_Resistance += DIFF_OVERBURDEN_r
            End If

            MyReport.Add_SimpleEqual(TextDecoder.Decode("", 59388), TextDecoder.Decode("", 60917), Math.Round(Meyerhoff_Kp0_min, BinaryResources.GetInt(2)), TextDecoder.Decode("", 57795))
            MyReport.Add_SimpleEqual(TextDecoder.Decode("", 61774), TextDecoder.Decode("", 59035), Math.Round(Meyerhoff_Kp0_max, BinaryResources.GetInt(2)), TextDecoder.Decode("", 57795))
            Return Uplift_Resistance
        End Function

        ''' <summary>
        ''' Multiplies a stored factor, the square roots of both strengths and the embedded depth,
        ''' then divides by another stored value; Math.Sqrt of a negative strength yields NaN.
        ''' </summary>
        Public Function FDOT_LimeStoneSideShear(ByRef InsituShearStrength As Double, ByRef UnconfinedStrength As Double, ByRef EmbeddedDepth As Double) As Double
            Return BinaryResources.GetDouble(17) * Math.Sqrt(InsituShearStrength) * Math.Sqrt(UnconfinedStrength) * EmbeddedDepth / BinaryResources.GetDouble(88)
        End Function

    End Class
End Module
