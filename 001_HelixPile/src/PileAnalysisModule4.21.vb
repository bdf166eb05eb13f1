Partial Module PileAnalysisModule4
    Partial Class PileAnalyzer

        Public Sub AdjustDesignShearForNonRedundantPiles(ByRef stage As Integer, ByRef points As PileResultCopier.StressPoint, ByRef pile As CodeTables.PileModel, ByRef codes As SoilCodeDefaults.SoilCodeSet, ByRef report As FormulaFormatting.FractionBuilder)
            If pile.IsNotRedundant AndAlso codes.Cases(BinaryResources.GetInt(1)).class_NotForRedundantPiles Then
                Dim FactorGEOstatic_d_FBDs As Double = codes.Cases(BinaryResources.GetInt(1)).FactorGEOstatic_d_FBDs
                With report
                    .Add_SimpleEqual(GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 60738), Math.Round(FactorGEOstatic_d_FBDs, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60670))
                End With
                For i = BinaryResources.GetInt(1) To points.d.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    points.d(i) *= FactorGEOstatic_d_FBDs
                    points.k(i) *= FactorGEOstatic_d_FBDs
                Next
            End If
        End Sub
        Public Sub SetStressPointDesignShearTexasCone(ByRef stage As Integer, ByRef points As PileResultCopier.StressPoint, ByRef design As SummaryTableBuilder.DesignSection, ByRef settings As PileAnalysisModule3.PileAnalysisSettings, ByRef caseName As String, ByRef anchor As CodeTables.HelicalAnchor, ByRef report As FormulaFormatting.FractionBuilder, ByRef pile As CodeTables.PileModel, ByRef boring As SptAnalysis.BoringRecord)
            Dim YRef As Double = SurfaceCalculations.Y_SurfaceNoWalls(stage, pile.CoordX, design.Stages(stage))
            report.Add_SimpleText(TextDecoder.Decode("", 62794))
            report.Add_SimpleText(TextDecoder.Decode("", 63358))
            Dim unitConv As UnitConversions.UnitConversion = Nothing
            unitConv = UnitConversions.DetermineUnitConvertor(BinaryResources.GetInt(0), design.ProjectInfo.UnitSystem)
            Dim installFlag As Boolean = BinaryResources.GetInt(0) <> 0
            If pile.PileInstallMethod = BinaryResources.GetInt(3) Then installFlag = BinaryResources.GetInt(1) <> 0
            Dim lnn As Integer = points.d.GetUpperBound(BinaryResources.GetInt(1))
            For w As Integer = BinaryResources.GetInt(1) To lnn Step BinaryResources.GetInt(0)
                If points.SVeff(w) > BinaryResources.GetDouble(8) Then
                    Dim depth As Double = YRef - points.ZCoord(w)
                    If depth > BinaryResources.GetDouble(8) Then

                        Dim n As Double = boring.GetSPTatDepth(depth)
                        If n >= BinaryResources.GetDouble(8) Then
                            points.d(w) = SoilFormulas.BearingFormulas.SideShearULT(points.SoilLayers(w), n, unitConv.SectionModulus, installFlag, points.MyXML(w))
                            points.h(w) = points.d(w)
                            points.k(w) = points.d(w)
                        End If
                    End If
                End If
            Next
            For t = BinaryResources.GetInt(1) To lnn Step BinaryResources.GetInt(0)
                Dim n As Double = StressPointDistanceFromPileStart(pile, points, t)
                If n < pile.Lfree Then
                    points.q(t) = BinaryResources.GetDouble(8)
                    points.d(t) = BinaryResources.GetDouble(8)
                    points.h(t) = BinaryResources.GetDouble(8)
                    points.k(t) = BinaryResources.GetDouble(8)
                    points.q(t) = BinaryResources.GetDouble(8)
                End If
            Next
        End Sub
        Public Sub SetStressPointDesignShearTexasConeSalman(ByRef stage As Integer, ByRef points As PileResultCopier.StressPoint, ByRef design As SummaryTableBuilder.DesignSection, ByRef settings As PileAnalysisModule3.PileAnalysisSettings, ByRef caseName As String, ByRef anchor As CodeTables.HelicalAnchor, ByRef report As FormulaFormatting.FractionBuilder, ByRef pile As CodeTables.PileModel, ByRef boring As SptAnalysis.BoringRecord)
            Dim YRef As Double = SurfaceCalculations.Y_SurfaceNoWalls(stage, pile.CoordX, design.Stages(stage))
            report.Add_SimpleText(TextDecoder.Decode("", 60633))
            report.Add_SimpleText(TextDecoder.Decode("", 62925))
            Dim unitConv As UnitConversions.UnitConversion = Nothing
            unitConv = UnitConversions.DetermineUnitConvertor(BinaryResources.GetInt(0), design.ProjectInfo.UnitSystem)
            Dim installFlag As Boolean = BinaryResources.GetInt(0) <> 0
            If pile.PileInstallMethod = BinaryResources.GetInt(3) Then installFlag = BinaryResources.GetInt(1) <> 0

            Dim lnn As Integer = points.d.GetUpperBound(BinaryResources.GetInt(1))
            For w As Integer = BinaryResources.GetInt(1) To lnn Step BinaryResources.GetInt(0)
                If points.SVeff(w) > BinaryResources.GetDouble(8) Then
                    Dim depth As Double = YRef - points.ZCoord(w)
                    If depth > BinaryResources.GetDouble(8) Then
                        Dim n As Double = boring.GetSPTatDepth(depth)

                        If n >= BinaryResources.GetDouble(8) Then
                            Dim lRQD As Double = BinaryResources.GetDouble(3)
                            lRQD = boring.GetRQDatDepth(depth)
                            points.d(w) = SoilFormulas.BearingFormulas.SideShearULT_Salman(points.SoilLayers(w), n, unitConv.SectionModulus, installFlag, points.MyXML(w), lRQD, settings.ForceHardShale)
                            points.h(w) = points.d(w)
                            points.k(w) = points.d(w)

                        End If
                    End If
                End If
            Next
            For t = BinaryResources.GetInt(1) To lnn Step BinaryResources.GetInt(0)
                Dim n As Double = StressPointDistanceFromPileStart(pile, points, t)
                If n < pile.Lfree Then
                    points.q(t) = BinaryResources.GetDouble(8)
                    points.d(t) = BinaryResources.GetDouble(8)
                    points.h(t) = BinaryResources.GetDouble(8)
                    points.k(t) = BinaryResources.GetDouble(8)
                    points.q(t) = BinaryResources.GetDouble(8)
                End If
            Next
        End Sub
        Public Sub SetStressPointDesignShearTexasConeSalman2024(ByRef stage As Integer, ByRef points As PileResultCopier.StressPoint, ByRef design As SummaryTableBuilder.DesignSection, ByRef settings As PileAnalysisModule3.PileAnalysisSettings, ByRef caseName As String, ByRef anchor As CodeTables.HelicalAnchor, ByRef report As FormulaFormatting.FractionBuilder, ByRef pile As CodeTables.PileModel, ByRef boring As SptAnalysis.BoringRecord)
            Dim YRef As Double = SurfaceCalculations.Y_SurfaceNoWalls(stage, pile.CoordX, design.Stages(stage))
            report.Add_SimpleText(TextDecoder.Decode("", 63030))
            report.Add_SimpleText(TextDecoder.Decode("", 61716))
            Dim unitConv As UnitConversions.UnitConversion = Nothing
            unitConv = UnitConversions.DetermineUnitConvertor(BinaryResources.GetInt(0), design.ProjectInfo.UnitSystem)
            Dim installFlag As Boolean = BinaryResources.GetInt(0) <> 0
            If pile.PileInstallMethod = BinaryResources.GetInt(3) Then installFlag = BinaryResources.GetInt(1) <> 0

            Dim lREC As Double
            Dim lnn As Integer = points.d.GetUpperBound(BinaryResources.GetInt(1))
            For w As Integer = BinaryResources.GetInt(1) To lnn Step BinaryResources.GetInt(0)
                If points.SVeff(w) > BinaryResources.GetDouble(8) Then
                    Dim depth As Double = YRef - points.ZCoord(w)
                    If depth > BinaryResources.GetDouble(8) Then
                        Dim n As Double = boring.GetSPTatDepth(depth)

                        If n >= BinaryResources.GetDouble(8) Then
                            Dim lRQD As Double = BinaryResources.GetDouble(3)
                            lRQD = boring.GetRQDatDepth(depth)
                            lREC = boring.GetRECatDepth(depth)
                            Dim lsh As Double = SoilFormulas.BearingFormulas.SideShearULT_Salman2024(points.SoilLayers(w), n, unitConv.SectionModulus, installFlag, points.MyXML(w), lRQD, lREC, settings.SalmanUseRockQU, design.ProjectInfo, settings.SalmanDontLimitTCPto2INCH)
                            If lsh >= BinaryResources.GetDouble(8) Then points.d(w) = lsh
                            points.h(w) = points.d(w)
                            points.k(w) = points.d(w)
                        End If
                    End If
                End If
            Next
            For t = BinaryResources.GetInt(1) To lnn Step BinaryResources.GetInt(0)
                Dim n As Double = StressPointDistanceFromPileStart(pile, points, t)
                If n < pile.Lfree Then
                    points.q(t) = BinaryResources.GetDouble(8)
                    points.d(t) = BinaryResources.GetDouble(8)
                    points.h(t) = BinaryResources.GetDouble(8)
                    points.k(t) = BinaryResources.GetDouble(8)
                    points.q(t) = BinaryResources.GetDouble(8)
                End If
            Next
        End Sub
        Public Sub SetZeroShearStressHelicalsAboveGroutPlate(ByRef stage As Integer, ByRef points As PileResultCopier.StressPoint, ByRef pile As CodeTables.PileModel)
            If pile.ShaftIsGrouted Then
                Dim lnn As Integer = points.XCoord.GetUpperBound(BinaryResources.GetInt(1))
                Dim lL1 As Double = pile.Lfree + pile.Lfix
                If pile.ShaftGroutLimitLength Then
                    Dim ln As Integer = pile.HelixPlates.GetUpperBound(BinaryResources.GetInt(1))
                    lL1 = Math.Sqrt((pile.CoordX - pile.HelixPlates(ln).PositionX) ^ BinaryResources.GetDouble(11) + (pile.CoordZ - pile.HelixPlates(ln).TopElevation) ^ BinaryResources.GetDouble(11) + (pile.CoordY - pile.HelixPlates(ln).PositionY) ^ BinaryResources.GetDouble(11)) - pile.ShaftGrout_Offset
                End If
                For t = BinaryResources.GetInt(1) To lnn Step BinaryResources.GetInt(0)
                    Dim ln1 As Double = StressPointDistanceFromPileStart(pile, points, t)
                    If ln1 <= lL1 Then points.d(t) = BinaryResources.GetDouble(8) : points.h(t) = BinaryResources.GetDouble(8)
                Next
            End If
        End Sub
        Public Function Return_iLfix(ByRef points As PileResultCopier.StressPoint, ByRef pile As CodeTables.PileModel) As Integer
            For t = BinaryResources.GetInt(1) To points.XCoord.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                Dim n As Double = StressPointDistanceFromPileStart(pile, points, t)
                If Math.Round(n, BinaryResources.GetInt(15)) >= Math.Round(pile.Lfree, BinaryResources.GetInt(15)) Then Return t
            Next
        End Function
        Public Function Return_ShaftGEoNH(ByRef design As SummaryTableBuilder.DesignSection, ByRef points As PileResultCopier.StressPoint, ByRef pile As CodeTables.PileModel) As Double
            Dim iLfix As Integer = Return_iLfix(points, pile)
            Dim GeoNH_Top As Double = CountryLookup.NonHelicalSections(pile.Sections(BinaryResources.GetInt(1)).NonHelicalIndex).b * design.ProjectInfo.Span
            Dim GeoNH_Top_Foot2 As Double = CountryLookup.NonHelicalSections(pile.Sections(BinaryResources.GetInt(1)).NonHelicalIndex).c * design.ProjectInfo.Span
            Dim GeoNH As Double = BinaryResources.GetDouble(8)
            Dim GeoNH_bot As Double
            Dim GeoNH_bot_Foot2 As Double
            Dim lPos As Double
            Dim rabins As Integer
            Dim ri As Integer
            Dim rk As Single
            Dim t As Integer
            If pile.MyFins.Count = 0 Then
                For t = iLfix + BinaryResources.GetInt(0) To points.XCoord.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    lPos = StressPointDistanceFromStart(t, points)
                    Dim lInt As Integer = pile.Sections.Count
                    For ri = BinaryResources.GetInt(0) To lInt Step BinaryResources.GetInt(0)
                        If pile.Sections(ri - BinaryResources.GetInt(0)).isWithIn(lPos) Then
                            rabins = ri - BinaryResources.GetInt(0)
                            Exit For
                        End If
                    Next
                    rk = (lPos - pile.Sections(rabins).LowerBound) / pile.Sections(rabins).Increment

                    GeoNH_bot = CountryLookup.NonHelicalSections(pile.Sections(rabins).NonHelicalIndex).b * design.ProjectInfo.Span
                    GeoNH_bot_Foot2 = CountryLookup.NonHelicalSections(pile.Sections(rabins).NonHelicalIndex).c * design.ProjectInfo.Span
                    If pile.Sections(rabins).IsTampered Then
                        GeoNH_bot = CountryLookup.NonHelicalSections(pile.Sections(rabins).NonHelicalIndex).b(rk, pile.Sections(rabins).PreviousSection, False) * design.ProjectInfo.Span
                        GeoNH_bot_Foot2 = CountryLookup.NonHelicalSections(pile.Sections(rabins).NonHelicalIndex).c(rk, pile.Sections(rabins).PreviousSection, False) * design.ProjectInfo.Span
                    End If
                    Dim Area As Double = StressPointDistanceFromNodes(t - BinaryResources.GetInt(0), t, points) * (points.d(t) + points.d(t - BinaryResources.GetInt(0))) * BinaryResources.GetDouble(17) * (GeoNH_Top_Foot2 + GeoNH_bot_Foot2) * BinaryResources.GetDouble(17)
                    GeoNH += Area
                    GeoNH_Top_Foot2 = GeoNH_bot_Foot2
                Next
            Else
                Dim lStarts As New List(Of Double)
                Dim lLength As Double = pile.GetLength()
                Dim lConfigs As New List(Of PileFinModule.PileFinConfiguration)
                For Each lFin As PileFinModule.PileFinArrangement In pile.MyFins
                    Dim lIndex As Integer = PileFinModule.PileFinConfiguration.ReturnIndexFromTag(CountryLookup.Project3D.PileFinConfigs, lFin.ConfigTag)
                    If lIndex >= BinaryResources.GetInt(1) Then
                        Dim lStart As Double = lFin.GetLstart(lLength, BinaryResources.GetDouble(8))
                        If lStart >= BinaryResources.GetDouble(8) Then
                            lStarts.Add(lStart)
                            lConfigs.Add(CountryLookup.Project3D.PileFinConfigs(lIndex).Clone(BinaryResources.GetInt(1) <> 0))
                        End If
                    End If
                Next
                If points.j(Math.Max(iLfix - BinaryResources.GetInt(0), BinaryResources.GetInt(1))) > BinaryResources.GetDouble(8) Then
                    GeoNH_Top_Foot2 = CDbl(GetPerimeterForDfinsNH(GeoNH_Top_Foot2, lStarts, lConfigs, design.ProjectInfo, points, Math.Max(iLfix - BinaryResources.GetInt(0), BinaryResources.GetInt(1))))
                End If
                For t = iLfix + BinaryResources.GetInt(0) To points.XCoord.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    lPos = StressPointDistanceFromStart(t, points)
                    Dim lInt As Integer = pile.Sections.Count
                    For ri = BinaryResources.GetInt(0) To lInt Step BinaryResources.GetInt(0)
                        If pile.Sections(ri - BinaryResources.GetInt(0)).isWithIn(lPos) Then
                            rabins = ri - BinaryResources.GetInt(0)
                            Exit For
                        End If
                    Next
                    rk = (lPos - pile.Sections(rabins).LowerBound) / pile.Sections(rabins).Increment

                    GeoNH_bot = CountryLookup.NonHelicalSections(pile.Sections(rabins).NonHelicalIndex).b * design.ProjectInfo.Span
                    GeoNH_bot_Foot2 = CountryLookup.NonHelicalSections(pile.Sections(rabins).NonHelicalIndex).c * design.ProjectInfo.Span
                    If pile.Sections(rabins).IsTampered Then
                        GeoNH_bot = CountryLookup.NonHelicalSections(pile.Sections(rabins).NonHelicalIndex).b(rk, pile.Sections(rabins).PreviousSection, False) * design.ProjectInfo.Span
                        GeoNH_bot_Foot2 = CountryLookup.NonHelicalSections(pile.Sections(rabins).NonHelicalIndex).c(rk, pile.Sections(rabins).PreviousSection, False) * design.ProjectInfo.Span
                    End If
                    If points.j(t) > BinaryResources.GetDouble(8) Then
                        GeoNH_bot_Foot2 = CDbl(GetPerimeterForDfinsNH(GeoNH_bot_Foot2, lStarts, lConfigs, design.ProjectInfo, points, t))
                    End If
                    points.PileEccentricityRatio(t) = GeoNH_bot_Foot2
                    Dim Area As Double = StressPointDistanceFromNodes(t - BinaryResources.GetInt(0), t, points) * (points.d(t) + points.d(t - BinaryResources.GetInt(0))) * BinaryResources.GetDouble(17) * (GeoNH_Top_Foot2 + GeoNH_bot_Foot2) * BinaryResources.GetDouble(17)
                    GeoNH += Area
                    GeoNH_Top_Foot2 = GeoNH_bot_Foot2
                Next
            End If
            Return GeoNH


        End Function

    End Class

End Module
