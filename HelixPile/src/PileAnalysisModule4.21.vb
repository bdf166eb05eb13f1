Partial Module PileAnalysisModule4
    Partial Class PileAnalyzer

        ''' <summary>
        ''' Scales the computed shaft and cylinder shear at the stress points by the non-redundant
        ''' resistance factor of case GetInt(1) of the code set. The arrays are changed in place.
        ''' The routine must therefore run after the shear stresses are filled, and it must not run
        ''' twice on the same points, because a second call applies the factor again.
        ''' tf_shaftForTorque is not touched, so torque checks keep the unfactored value. Example: a
        ''' factor of 0.8 and tf_shaft(i) = 50 give 40.
        ''' </summary>
        Public Sub AdjustDesignShearForNonRedundantPiles(ByRef stage As Integer, ByRef points As MOD_HelicalPileResults.StressPoint, ByRef pile As MOD_Helical.Helical_Pile, ByRef codes As SoilCodeDefaults.SoilCodeSet, ByRef report As FormulaFormatting.FractionBuilder)
            ' Both conditions must hold: the pile must report IsNotRedundant and the selected code
            ' case must enable the extra factor. Otherwise the points are returned unchanged.
            If pile.IsNotRedundant AndAlso codes.Cases(BinaryResources.GetInt(1)).HasAdditionalPHIforNonRedundantPiles Then
                Dim FactorGEOstatic_d_FBDs As Double = codes.Cases(BinaryResources.GetInt(1)).PHI_NON_REDUNDANT_PILES
                With report
                    ' The factor is written to the report rounded to GetInt(2) decimals. The
                    ' rounding affects only the printed text; the loop below multiplies by the
                    ' unrounded value.
                    .Add_SimpleEqual(GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 60738), Math.Round(FactorGEOstatic_d_FBDs, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60670))
                End With
                ' The index range comes from tf_shaft alone, so tf_cylinder must be at least as
                ' long as tf_shaft.
                For i = BinaryResources.GetInt(1) To points.tf_shaft.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    ' Each point is multiplied where it stands. For example, tf_cylinder(i) = 30
                    ' with a factor of 0.8 becomes 24.
                    points.tf_shaft(i) *= FactorGEOstatic_d_FBDs
                    points.tf_cylinder(i) *= FactorGEOstatic_d_FBDs
                Next
            End If
        End Sub
        ''' <summary>
        ''' Fills the design side shear at the stress points from the boring's SPT blow counts, then
        ''' clears shear and q along the free length. The first pass writes a point only when its
        ''' SVeff is above the GetDouble(8) threshold, its depth below the reference surface is
        ''' above that threshold and its blow count is not below it. Other points keep whatever the
        ''' arrays already held. The second pass runs afterwards, so the free length ends cleared
        ''' whatever the soil pass wrote.
        ''' </summary>
        Public Sub SetStressPointDesignShearTexasCone(ByRef stage As Integer, ByRef points As MOD_HelicalPileResults.StressPoint, ByRef design As SummaryTableBuilder.DesignSection, ByRef settings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef caseName As String, ByRef anchor As MOD_Helical.Helical_Anchor, ByRef report As FormulaFormatting.FractionBuilder, ByRef pile As MOD_Helical.Helical_Pile, ByRef boring As SptAnalysis.BoringRecord)
            ' The reference level is the ground surface at the pile's X for this stage, ignoring
            ' walls. Depths below are measured from it.
            Dim YRef As Double = SurfaceCalculations.Y_SurfaceNoWalls(stage, pile.X, design.Stages(stage))
            report.Add_SimpleText(TextDecoder.Decode("", 62794))
            report.Add_SimpleText(TextDecoder.Decode("", 63358))
            Dim unitConv As UnitConversions.UnitConversion = Nothing
            ' The converter's SectionModulus member is what the side-shear formula receives as its
            ' units argument.
            unitConv = UnitConversions.DetermineUnitConvertor(BinaryResources.GetInt(0), design.ProjectInfo.UnitSystem)
            Dim installFlag As Boolean = BinaryResources.GetInt(0) <> 0
            ' Only a PileInstallMethod equal to GetInt(3) changes installFlag; every other
            ' installation method keeps the initial value.
            If pile.PileInstallMethod = BinaryResources.GetInt(3) Then installFlag = BinaryResources.GetInt(1) <> 0
            ' The bound taken from tf_shaft is reused for SVeff, Z, SL, MyXML, q and the other
            ' shear arrays, so they must share its length.
            Dim lnn As Integer = points.tf_shaft.GetUpperBound(BinaryResources.GetInt(1))
            For w As Integer = BinaryResources.GetInt(1) To lnn Step BinaryResources.GetInt(0)
                If points.SVeff(w) > BinaryResources.GetDouble(8) Then
                    ' Depth is the drop from YRef to the point's Z. For example, YRef = 10 and Z =
                    ' 4 give a depth of 6. A point level with or above YRef fails the depth check
                    ' below.
                    Dim depth As Double = YRef - points.Z(w)
                    If depth > BinaryResources.GetDouble(8) Then

                        ' A blow count below the GetDouble(8) threshold leaves the point's
                        ' previous shear values in place.
                        Dim n As Double = boring.GetSPTatDepth(depth)
                        If n >= BinaryResources.GetDouble(8) Then
                            points.tf_shaft(w) = SoilFormulas.BearingFormulas.SideShearULT(points.SL(w), n, unitConv.SectionModulus, installFlag, points.MyXML(w))
                            ' The torque and cylinder arrays copy the shaft value, so the three
                            ' stay equal at the points this pass sets.
                            points.tf_shaftForTorque(w) = points.tf_shaft(w)
                            points.tf_cylinder(w) = points.tf_shaft(w)
                        End If
                    End If
                End If
            Next
            ' This pass comes after the soil pass so that points inside the free length are reset
            ' even if the soil pass set them.
            For t = BinaryResources.GetInt(1) To lnn Step BinaryResources.GetInt(0)
                Dim n As Double = StressPointDistanceFromPileStart(pile, points, t)
                ' The comparison is strict, so a point lying exactly at Lfree from the pile start
                ' keeps its shear. This matches Return_iLfix, which treats that point as the first
                ' one past the free length.
                If n < pile.Lfree Then
                    points.q(t) = BinaryResources.GetDouble(8)
                    points.tf_shaft(t) = BinaryResources.GetDouble(8)
                    points.tf_shaftForTorque(t) = BinaryResources.GetDouble(8)
                    points.tf_cylinder(t) = BinaryResources.GetDouble(8)
                    points.q(t) = BinaryResources.GetDouble(8)
                End If
            Next
        End Sub
        ''' <summary>
        ''' Uses the same two-pass scheme as the SPT-only routine above, but the side shear also
        ''' depends on the RQD read from the boring at the same depth and on
        ''' settings.ForceHardShale. Points skipped by the SVeff, depth or blow-count checks keep
        ''' their previous values. The free-length reset afterwards overrides both cases.
        ''' </summary>
        Public Sub SetStressPointDesignShearTexasConeSalman(ByRef stage As Integer, ByRef points As MOD_HelicalPileResults.StressPoint, ByRef design As SummaryTableBuilder.DesignSection, ByRef settings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef caseName As String, ByRef anchor As MOD_Helical.Helical_Anchor, ByRef report As FormulaFormatting.FractionBuilder, ByRef pile As MOD_Helical.Helical_Pile, ByRef boring As SptAnalysis.BoringRecord)
            Dim YRef As Double = SurfaceCalculations.Y_SurfaceNoWalls(stage, pile.X, design.Stages(stage))
            report.Add_SimpleText(TextDecoder.Decode("", 60633))
            report.Add_SimpleText(TextDecoder.Decode("", 62925))
            Dim unitConv As UnitConversions.UnitConversion = Nothing
            unitConv = UnitConversions.DetermineUnitConvertor(BinaryResources.GetInt(0), design.ProjectInfo.UnitSystem)
            Dim installFlag As Boolean = BinaryResources.GetInt(0) <> 0
            If pile.PileInstallMethod = BinaryResources.GetInt(3) Then installFlag = BinaryResources.GetInt(1) <> 0

            Dim lnn As Integer = points.tf_shaft.GetUpperBound(BinaryResources.GetInt(1))
            For w As Integer = BinaryResources.GetInt(1) To lnn Step BinaryResources.GetInt(0)
                If points.SVeff(w) > BinaryResources.GetDouble(8) Then
                    Dim depth As Double = YRef - points.Z(w)
                    If depth > BinaryResources.GetDouble(8) Then
                        Dim n As Double = boring.GetSPTatDepth(depth)

                        If n >= BinaryResources.GetDouble(8) Then
                            Dim lRQD As Double = BinaryResources.GetDouble(3)
                            lRQD = boring.GetRQDatDepth(depth)
                            ' The RQD passed in is read at the same depth as the blow count, so
                            ' both soil inputs describe the same position below YRef.
                            points.tf_shaft(w) = SoilFormulas.BearingFormulas.SideShearULT_Salman(points.SL(w), n, unitConv.SectionModulus, installFlag, points.MyXML(w), lRQD, settings.ForceHardShale)
                            points.tf_shaftForTorque(w) = points.tf_shaft(w)
                            points.tf_cylinder(w) = points.tf_shaft(w)

                        End If
                    End If
                End If
            Next
            ' As in the first variant, points closer to the pile start than Lfree lose q and all
            ' three shear values, whatever the soil pass produced.
            For t = BinaryResources.GetInt(1) To lnn Step BinaryResources.GetInt(0)
                Dim n As Double = StressPointDistanceFromPileStart(pile, points, t)
                If n < pile.Lfree Then
                    points.q(t) = BinaryResources.GetDouble(8)
                    points.tf_shaft(t) = BinaryResources.GetDouble(8)
                    points.tf_shaftForTorque(t) = BinaryResources.GetDouble(8)
                    points.tf_cylinder(t) = BinaryResources.GetDouble(8)
                    points.q(t) = BinaryResources.GetDouble(8)
                End If
            Next
        End Sub
        ''' <summary>
        ''' Third variant of the two-pass side-shear routine. Besides blow count and RQD, it reads
        ''' the boring's REC at the depth and forwards two settings flags and the project info to
        ''' the formula. Unlike the other variants, a formula result below the GetDouble(8)
        ''' threshold does not overwrite tf_shaft. The torque and cylinder arrays are still copied
        ''' from tf_shaft, so they take over whatever value the point already carried.
        ''' </summary>
        Public Sub SetStressPointDesignShearTexasConeSalman2024(ByRef stage As Integer, ByRef points As MOD_HelicalPileResults.StressPoint, ByRef design As SummaryTableBuilder.DesignSection, ByRef settings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef caseName As String, ByRef anchor As MOD_Helical.Helical_Anchor, ByRef report As FormulaFormatting.FractionBuilder, ByRef pile As MOD_Helical.Helical_Pile, ByRef boring As SptAnalysis.BoringRecord)
            Dim YRef As Double = SurfaceCalculations.Y_SurfaceNoWalls(stage, pile.X, design.Stages(stage))
            report.Add_SimpleText(TextDecoder.Decode("", 63030))
            report.Add_SimpleText(TextDecoder.Decode("", 61716))
            Dim unitConv As UnitConversions.UnitConversion = Nothing
            unitConv = UnitConversions.DetermineUnitConvertor(BinaryResources.GetInt(0), design.ProjectInfo.UnitSystem)
            Dim installFlag As Boolean = BinaryResources.GetInt(0) <> 0
            If pile.PileInstallMethod = BinaryResources.GetInt(3) Then installFlag = BinaryResources.GetInt(1) <> 0

            Dim lREC As Double
            Dim lnn As Integer = points.tf_shaft.GetUpperBound(BinaryResources.GetInt(1))
            For w As Integer = BinaryResources.GetInt(1) To lnn Step BinaryResources.GetInt(0)
                If points.SVeff(w) > BinaryResources.GetDouble(8) Then
                    Dim depth As Double = YRef - points.Z(w)
                    If depth > BinaryResources.GetDouble(8) Then
                        Dim n As Double = boring.GetSPTatDepth(depth)

                        If n >= BinaryResources.GetDouble(8) Then
                            Dim lRQD As Double = BinaryResources.GetDouble(3)
                            lRQD = boring.GetRQDatDepth(depth)
                            lREC = boring.GetRECatDepth(depth)
                            Dim lsh As Double = SoilFormulas.BearingFormulas.SideShearULT_Salman2024(points.SL(w), n, unitConv.SectionModulus, installFlag, points.MyXML(w), lRQD, lREC, settings.SalmanUseRockQU, design.ProjectInfo, settings.SalmanDontLimitTCPto2INCH)
                            ' Example: if the formula returns a value under the threshold at a
                            ' point where tf_shaft was 12, tf_shaft stays 12 and the torque and
                            ' cylinder arrays are set to 12 as well.
                            If lsh >= BinaryResources.GetDouble(8) Then points.tf_shaft(w) = lsh
                            points.tf_shaftForTorque(w) = points.tf_shaft(w)
                            points.tf_cylinder(w) = points.tf_shaft(w)
                        End If
                    End If
                End If
            Next
            ' This is the free-length reset of the other variants; q is cleared together with the
            ' three shear arrays.
            For t = BinaryResources.GetInt(1) To lnn Step BinaryResources.GetInt(0)
                Dim n As Double = StressPointDistanceFromPileStart(pile, points, t)
                If n < pile.Lfree Then
                    points.q(t) = BinaryResources.GetDouble(8)
                    points.tf_shaft(t) = BinaryResources.GetDouble(8)
                    points.tf_shaftForTorque(t) = BinaryResources.GetDouble(8)
                    points.tf_cylinder(t) = BinaryResources.GetDouble(8)
                    points.q(t) = BinaryResources.GetDouble(8)
                End If
            Next
        End Sub
        ''' <summary>
        ''' For grouted shafts only, clears tf_shaft and tf_shaftForTorque at the stress points up
        ''' to a limit distance from the pile start; tf_cylinder is left as it is. The limit is
        ''' Lfree + Lfix, unless the grout length is limited. In that case it is the distance from
        ''' the pile reference point to the last plate, minus ShaftGrout_Offset. Run this after the
        ''' shear arrays are filled, or a later fill writes the cleared values back.
        ''' </summary>
        Public Sub SetZeroShearStressHelicalsAboveGroutPlate(ByRef stage As Integer, ByRef points As MOD_HelicalPileResults.StressPoint, ByRef pile As MOD_Helical.Helical_Pile)
            If pile.ShaftIsGrouted Then
                Dim lnn As Integer = points.X.GetUpperBound(BinaryResources.GetInt(1))
                Dim lL1 As Double = pile.Lfree + pile.Lfix
                If pile.ShaftGroutLimitLength Then
                    Dim ln As Integer = pile.MyPlates.GetUpperBound(BinaryResources.GetInt(1))
                    ' The distance combines the X, Z and Y differences between the pile and the
                    ' plate at the upper bound of MyPlates, each raised to the GetDouble(11)
                    ' power, under a square root. MyPlates must hold a plate whenever
                    ' ShaftGroutLimitLength is set. Example: a computed distance of 6 and an
                    ' offset of 0.5 give a limit of 5.5.
                    lL1 = Math.Sqrt((pile.X - pile.MyPlates(ln).X) ^ BinaryResources.GetDouble(11) + (pile.Z - pile.MyPlates(ln).Z) ^ BinaryResources.GetDouble(11) + (pile.Y - pile.MyPlates(ln).Y) ^ BinaryResources.GetDouble(11)) - pile.ShaftGrout_Offset
                End If
                For t = BinaryResources.GetInt(1) To lnn Step BinaryResources.GetInt(0)
                    Dim ln1 As Double = StressPointDistanceFromPileStart(pile, points, t)
                    ' The comparison is inclusive. For lL1 = 5.5, a point at 5.5 is cleared and a
                    ' point at 5.6 keeps its shear.
                    If ln1 <= lL1 Then points.tf_shaft(t) = BinaryResources.GetDouble(8) : points.tf_shaftForTorque(t) = BinaryResources.GetDouble(8)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Returns the index of the first stress point whose distance from the pile start reaches
        ''' Lfree. Both sides are rounded to GetInt(15) decimals before the comparison, so a point
        ''' placed at Lfree but computed with a tiny floating error is still taken as the first
        ''' fixed point. Both shaft surface integrations start their segments from this index.
        ''' </summary>
        Public Function Return_iLfix(ByRef points As MOD_HelicalPileResults.StressPoint, ByRef pile As MOD_Helical.Helical_Pile) As Integer
            For t = BinaryResources.GetInt(1) To points.X.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                Dim n As Double = StressPointDistanceFromPileStart(pile, points, t)
                If Math.Round(n, BinaryResources.GetInt(15)) >= Math.Round(pile.Lfree, BinaryResources.GetInt(15)) Then Return t
            Next
        End Function
        ''' <summary>
        ''' Sums shaft shear over the surface of a non-helical pile below the free length. For each
        ''' stress point after iLfix, it finds the Li entry containing the point and reads that
        ''' section's c value scaled by Span, interpolated through PreviousSection when the entry
        ''' IsTampered. It then adds a segment term built from the segment length, the tf_shaft sum
        ''' at both ends and the c-value sum at both ends. The bottom value then becomes the next
        ''' segment's top value.
        ''' </summary>
        Public Function Return_ShaftGEoNH(ByRef design As SummaryTableBuilder.DesignSection, ByRef points As MOD_HelicalPileResults.StressPoint, ByRef pile As MOD_Helical.Helical_Pile) As Double
            Dim iLfix As Integer = Return_iLfix(points, pile)
            ' The starting top value comes from the Li entry at index GetInt(1), wherever iLfix
            ' lies.
            Dim GeoNH_Top As Double = CountryLookup.NonHelicalSections(pile.Li(BinaryResources.GetInt(1)).NonHelicalIndex).b * design.ProjectInfo.Span
            Dim GeoNH_Top_Foot2 As Double = CountryLookup.NonHelicalSections(pile.Li(BinaryResources.GetInt(1)).NonHelicalIndex).c * design.ProjectInfo.Span
            Dim GeoNH As Double = BinaryResources.GetDouble(8)
            Dim GeoNH_bot As Double
            Dim GeoNH_bot_Foot2 As Double
            Dim lPos As Double
            Dim rabins As Integer
            Dim ri As Integer
            Dim rk As Single
            Dim t As Integer
            If pile.MyFins.Count = 0 Then
                For t = iLfix + BinaryResources.GetInt(0) To points.X.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    lPos = StressPointDistanceFromStart(t, points)
                    Dim lInt As Integer = pile.Li.Count
                    ' Scans Li in order and keeps the first entry whose isWithIn accepts lPos.
                    ' rabins is declared outside the loop, so when no entry matches, the previous
                    ' point's entry is reused; at the first point, the Integer default is used.
                    For ri = BinaryResources.GetInt(0) To lInt Step BinaryResources.GetInt(0)
                        If pile.Li(ri - BinaryResources.GetInt(0)).isWithIn(lPos) Then
                            rabins = ri - BinaryResources.GetInt(0)
                            Exit For
                        End If
                    Next
                    ' rk is the point's fractional position inside the entry. For example, lPos
                    ' 3.5, LowerBound 2.0 and Increment 3.0 give rk = 0.5. It is stored as Single
                    ' and only matters when the entry IsTampered.
                    rk = (lPos - pile.Li(rabins).LowerBound) / pile.Li(rabins).Increment

                    GeoNH_bot = CountryLookup.NonHelicalSections(pile.Li(rabins).NonHelicalIndex).b * design.ProjectInfo.Span
                    GeoNH_bot_Foot2 = CountryLookup.NonHelicalSections(pile.Li(rabins).NonHelicalIndex).c * design.ProjectInfo.Span
                    ' For tampered entries, the section values are evaluated at rk against
                    ' PreviousSection, replacing the plain values read just above.
                    If pile.Li(rabins).IsTampered Then
                        GeoNH_bot = CountryLookup.NonHelicalSections(pile.Li(rabins).NonHelicalIndex).b(rk, pile.Li(rabins).PreviousSection, False) * design.ProjectInfo.Span
                        GeoNH_bot_Foot2 = CountryLookup.NonHelicalSections(pile.Li(rabins).NonHelicalIndex).c(rk, pile.Li(rabins).PreviousSection, False) * design.ProjectInfo.Span
                    End If
                    ' The segment term is the length between point t and the point one loop step
                    ' earlier, times their tf_shaft sum, times the sum of the top and bottom c
                    ' values. Each of the two sums is scaled by GetDouble(17).
                    Dim Area As Double = StressPointDistanceFromNodes(t - BinaryResources.GetInt(0), t, points) * (points.tf_shaft(t) + points.tf_shaft(t - BinaryResources.GetInt(0))) * BinaryResources.GetDouble(17) * (GeoNH_Top_Foot2 + GeoNH_bot_Foot2) * BinaryResources.GetDouble(17)
                    GeoNH += Area
                    ' Carrying the bottom value forward means each point's value is evaluated once
                    ' and shared by the two segments that meet there.
                    GeoNH_Top_Foot2 = GeoNH_bot_Foot2
                Next
            Else
                ' In the fin branch, lStarts and lConfigs are filled together, so position k in
                ' one matches position k in the other. GetPerimeterForDfinsNH relies on that
                ' pairing.
                Dim lStarts As New List(Of Double)
                Dim lLength As Double = pile.GetLength()
                Dim lConfigs As New List(Of PileFinModule.PileFinConfiguration)
                For Each lFin As PileFinModule.PileFinArrangement In pile.MyFins
                    Dim lIndex As Integer = PileFinModule.PileFinConfiguration.ReturnIndexFromTag(CountryLookup.Project3D.PileFinConfigs, lFin.ConfigTag)
                    ' A fin is left out of both lists when its tag does not resolve to an index at
                    ' or above GetInt(1) or when its start position is below GetDouble(8).
                    If lIndex >= BinaryResources.GetInt(1) Then
                        Dim lStart As Double = lFin.GetLstart(lLength, BinaryResources.GetDouble(8))
                        If lStart >= BinaryResources.GetDouble(8) Then
                            lStarts.Add(lStart)
                            lConfigs.Add(CountryLookup.Project3D.PileFinConfigs(lIndex).Clone(BinaryResources.GetInt(1) <> 0))
                        End If
                    End If
                Next
                ' The first segment's top value switches to the fin perimeter when the point one
                ' loop step before iLfix has a fin value above the threshold. The index is clamped
                ' with Math.Max so it is never below GetInt(1).
                If points.D_FINS(Math.Max(iLfix - BinaryResources.GetInt(0), BinaryResources.GetInt(1))) > BinaryResources.GetDouble(8) Then
                    ' GetPerimeterForDfinsNH declares no return type, so its result comes back as
                    ' Object and is converted with CDbl.
                    GeoNH_Top_Foot2 = CDbl(GetPerimeterForDfinsNH(GeoNH_Top_Foot2, lStarts, lConfigs, design.ProjectInfo, points, Math.Max(iLfix - BinaryResources.GetInt(0), BinaryResources.GetInt(1))))
                End If
                For t = iLfix + BinaryResources.GetInt(0) To points.X.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    lPos = StressPointDistanceFromStart(t, points)
                    Dim lInt As Integer = pile.Li.Count
                    For ri = BinaryResources.GetInt(0) To lInt Step BinaryResources.GetInt(0)
                        If pile.Li(ri - BinaryResources.GetInt(0)).isWithIn(lPos) Then
                            rabins = ri - BinaryResources.GetInt(0)
                            Exit For
                        End If
                    Next
                    rk = (lPos - pile.Li(rabins).LowerBound) / pile.Li(rabins).Increment

                    GeoNH_bot = CountryLookup.NonHelicalSections(pile.Li(rabins).NonHelicalIndex).b * design.ProjectInfo.Span
                    GeoNH_bot_Foot2 = CountryLookup.NonHelicalSections(pile.Li(rabins).NonHelicalIndex).c * design.ProjectInfo.Span
                    If pile.Li(rabins).IsTampered Then
                        GeoNH_bot = CountryLookup.NonHelicalSections(pile.Li(rabins).NonHelicalIndex).b(rk, pile.Li(rabins).PreviousSection, False) * design.ProjectInfo.Span
                        GeoNH_bot_Foot2 = CountryLookup.NonHelicalSections(pile.Li(rabins).NonHelicalIndex).c(rk, pile.Li(rabins).PreviousSection, False) * design.ProjectInfo.Span
                    End If
                    If points.D_FINS(t) > BinaryResources.GetDouble(8) Then
                        ' Inside a fin, the section value for this point is replaced by the
                        ' fin-aware perimeter before it enters the segment term.
                        GeoNH_bot_Foot2 = CDbl(GetPerimeterForDfinsNH(GeoNH_bot_Foot2, lStarts, lConfigs, design.ProjectInfo, points, t))
                    End If
                    ' PER records the bottom value used at this point, fin-adjusted where a fin is
                    ' present. The branch without fins does not write PER here.
                    points.PER(t) = GeoNH_bot_Foot2
                    Dim Area As Double = StressPointDistanceFromNodes(t - BinaryResources.GetInt(0), t, points) * (points.tf_shaft(t) + points.tf_shaft(t - BinaryResources.GetInt(0))) * BinaryResources.GetDouble(17) * (GeoNH_Top_Foot2 + GeoNH_bot_Foot2) * BinaryResources.GetDouble(17)
                    GeoNH += Area
                    GeoNH_Top_Foot2 = GeoNH_bot_Foot2
                Next
            End If
            Return GeoNH


        End Function

    End Class

End Module
