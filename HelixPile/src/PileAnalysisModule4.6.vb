Partial Module PileAnalysisModule4

    Partial Public Class PileAnalyzer

        ''' <summary>
        ''' Computes one stage's axial capacities for a pile. It first finds the soil at the pile
        ''' tip and gets the shaft and bearing factors of safety from d. It then sizes the p-y point
        ''' count. For an active stage it checks the SPT/CPT inputs and loads the stage's user code.
        ''' It runs the tip plate and stress point routines, then the structural capacities, and
        ''' stores the governing minimum of structural and geotechnical values in Results. Pile and
        ''' AnalysisSettings are ByRef, so changes made here, such as clearing MyPlates or switching
        ''' BearingCapEquation, reach the caller and any later stage.
        ''' </summary>
        Public Sub CalculateCapacities_NH(ByRef U As CountryLookup.ProjectModel, ByRef d As SummaryTableBuilder.DesignSection,
                              ByRef StageIndex As Integer, ByRef verts() As MOD_Helical.Helical_Anchor,
                              ByRef SoilBoring As BoringHelpers.Boring, ByRef SoilLayers As List(Of EarthPressure.SoilLayer2),
                              ByRef Report As FormulaFormatting.FractionBuilder, ByRef AnalysisSettings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings,
                              ByRef Pile As MOD_Helical.Helical_Pile, ByRef Results As MOD_HelicalPileResults.HelicalPileResults,
                              ByRef ByOverStress0 As Boolean,
                              Optional ByRef KDfactor As Double = 1, Optional ByRef TotalMultiplier As Double = 1)

            ' A fresh code set is reset here before anything reads it. SoilAt_XYZ uses it for the
            ' tip soil, and Return_TempUserCode later fills it with the stage's own code.
            Dim SoilCodes As New SoilCodeDefaults.SoilCodeSet()
            SoilCodes.ResetCases(BinaryResources.GetInt(1))

            ' Pile is ByRef, so the caller's pile loses its plate list here, before the tip plate
            ' and stress point routines run.
            Pile.MyPlates = Nothing

            Dim FS_PB As Double = BinaryResources.GetDouble(9)
            Dim nQSFact_Sup As Double = BinaryResources.GetDouble(9)

            ' The user code index is read once, up front, and handed to Return_TempUserCode after
            ' the SPT/CPT checks.
            Dim UserCodeIndex As Integer = d.Return_UserCodeIndex

            If d.Stages(StageIndex).UseMultipleCodes = True Or d.Stages(StageIndex).SoilCode_Use = True Then
                If nQSFact_Sup <= BinaryResources.GetDouble(8) Then nQSFact_Sup = BinaryResources.GetDouble(9)
            End If


            Dim TipSoil As New EarthPressure.SoilLayer2(CBool(BinaryResources.GetInt(1)))
            ' The tip point starts at the pile head (X, Z) and steps back along the pile axis by
            ' the full length Lfree + Lfix. The angle is scaled by the ratio of two resource
            ' constants before Cos and Sin.
            Dim x1 As Double = Pile.X - (Pile.Lfree + Pile.Lfix) * Math.Cos(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            Dim z1 As Double = Pile.Z - (Pile.Lfree + Pile.Lfix) * Math.Sin(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            ' TipSoil replaces the layer built just above. It is used only to pick the bearing
            ' factor of safety at the tip.
            TipSoil = UnitConversions.SoilAt_XYZ(StageIndex, x1, z1, d, SoilBoring, SoilLayers, SoilCodes, CBool(BinaryResources.GetInt(0)), d.UseCustomLineMode, CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)), U)

            Dim AllowOverStress As Boolean
            ' AllowOverStress stays False unless the stage's axial load Fx is below the resource
            ' threshold. It then feeds the shaft factor of safety lookup.
            If Results.Fx(StageIndex) < BinaryResources.GetDouble(8) Then AllowOverStress = CBool(BinaryResources.GetInt(0))

            Dim FS_GEO As Double
            ' FS_GEO (shaft) and FS_PB (bearing) are passed on to both SetTipPlate_StrengthsNH and
            ' SetAllStressPointsNH. FS_PB may still be scaled for non-redundant piles before that.
            FS_GEO = d.Return_FS_Shaft(StageIndex, d, CBool(BinaryResources.GetInt(1)), Pile.PileInstallMethod, AllowOverStress, AnalysisSettings)
            FS_PB = d.Return_FS_Bearing(StageIndex, d, Pile.PileInstallMethod, TipSoil, AnalysisSettings)

            If AnalysisSettings.RiskSettings.RiskMethod > BinaryResources.GetInt(1) Then Report.Add_SimpleText(TextDecoder.Decode("", 62439))

            Report.Add_SimpleText(TextDecoder.Decode("", 60830) + d.Stages(StageIndex).Name)
            Report.Add_SimpleEqual(TextDecoder.Decode("", 60408), TextDecoder.Decode("", 60101), Math.Round(FS_GEO, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59904))
            Report.Add_SimpleEqual(TextDecoder.Decode("", 60408), TextDecoder.Decode("", 62649), Math.Round(FS_PB, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58772))

            Dim D_PY As Integer = BinaryResources.GetInt(21)
            ' The p-y point count is the total pile length divided by a resource spacing. CInt
            ' rounds to the nearest integer, with halves going to the even one. The initial value
            ' from the line above is always replaced.
            D_PY = CInt((Pile.Lfix + Pile.Lfree) / BinaryResources.GetDouble(1))
            If d.ProjectInfo.UnitSystem > BinaryResources.GetInt(0) Then
                ' In other unit systems the spacing is rescaled by the ratio of two MaterialTable
                ' lengths, so the point density follows the project's length unit.
                D_PY = CInt((Pile.Lfix + Pile.Lfree) / (UnitConversions.MaterialTable(BinaryResources.GetInt(1)).L / UnitConversions.MaterialTable(d.ProjectInfo.UnitSystem - BinaryResources.GetInt(0)).L))
            End If

            ' The upper bound is StageCount, raised by a resource multiplier for two install
            ' method codes. The lower bound is LayerCount.
            Dim MaxPY As Integer = StageCount
            If Pile.PileInstallMethod = BinaryResources.GetInt(2) Or Pile.PileInstallMethod = BinaryResources.GetInt(15) Then MaxPY = MaxPY * BinaryResources.GetInt(15)
            ' Math.Min is applied last, so the cap wins if LayerCount exceeds it. Example: length
            ' gives 40 points, LayerCount 12, MaxPY 30 → 30. Length gives 5 points → 12.
            D_PY = Math.Min(MaxPY, Math.Max(D_PY, LayerCount))
            ' A user mesh replaces the computed count outright, bypassing the clamp.
            If d.userMesh = True Then D_PY = d.meshNpilePY

            ' An inactive stage skips every calculation and only sets ResultsExist. The other
            ' Results entries for that stage keep whatever they held.
            If Results.IsActive(StageIndex) = True Then

                ' These two bearing equation codes need SPT data. Without an SPT index the user
                ' gets a blocking message box and a report line. The equation falls back to the
                ' resource code, and because AnalysisSettings is ByRef that fallback stays for
                ' later stages.
                If AnalysisSettings.BearingCapEquation = BinaryResources.GetInt(3) Or AnalysisSettings.BearingCapEquation = BinaryResources.GetInt(18) Then
                    If d.SPTindex < BinaryResources.GetInt(1) Then
                        MsgBox(TextDecoder.Decode("", 59955) + d.Name + TextDecoder.Decode("", 62322), CType(BinaryResources.GetInt(1), MsgBoxStyle), Title:=TextDecoder.Decode("", 63294))
                        Report.Add_SimpleText(TextDecoder.Decode("", 59955) + d.Name + TextDecoder.Decode("", 62322))
                        AnalysisSettings.BearingCapEquation = BinaryResources.GetInt(0)
                    End If
                End If
                If AnalysisSettings.BearingCapEquation = BinaryResources.GetInt(2) Then
                    ' CPT data counts as missing when the index is below the lower bound, above
                    ' the record count limit, or the record count equals the resource value.
                    If d.CPTindex < BinaryResources.GetInt(1) Or d.CPTindex > U.CptRecords.Count - BinaryResources.GetInt(0) Or U.CptRecords.Count = BinaryResources.GetInt(1) Then
                        MsgBox(TextDecoder.Decode("", 62257) + d.Name + TextDecoder.Decode("", 62322), CType(BinaryResources.GetInt(1), MsgBoxStyle), Title:=TextDecoder.Decode("", 63294))
                        Report.Add_SimpleText(TextDecoder.Decode("", 62257) + d.Name + TextDecoder.Decode("", 62322))
                        AnalysisSettings.BearingCapEquation = BinaryResources.GetInt(0)
                    End If
                End If
                ' The stage's user code must be loaded into SoilCodes here, because the
                ' non-redundant check reads SoilCodes.Cases right after.
                d.Return_TempUserCode(StageIndex, UserCodeIndex, SoilCodes)

                If Pile.IsNotRedundant AndAlso SoilCodes.Cases(BinaryResources.GetInt(1)).HasAdditionalPHIforNonRedundantPiles Then
                    Report.Add_SimpleText(TextDecoder.Decode("", 61014))
                    Report.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 61519), Math.Round(SoilCodes.Cases(BinaryResources.GetInt(1)).PHI_NON_REDUNDANT_PILES, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60246))
                    ' Only the bearing factor is scaled, by a resource constant over
                    ' PHI_NON_REDUNDANT_PILES, so a smaller phi gives a larger FS_PB. Example: phi
                    ' 0.8 multiplies FS_PB by constant/0.8. FS_GEO is left as is, and the scaling
                    ' precedes the tip plate routine, so it affects tip capacity.
                    FS_PB *= BinaryResources.GetDouble(9) / SoilCodes.Cases(BinaryResources.GetInt(1)).PHI_NON_REDUNDANT_PILES
                    Report.Add_SimpleEqual(TextDecoder.Decode("", 60408), TextDecoder.Decode("", 62649), Math.Round(FS_PB, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58772))
                End If

                Dim TipAnchor As Calculations.Tieback
                ' The tip plate routine gets both factors of safety, KDfactor, Results and the
                ' stage's PallGEO entry. TipAnchor is declared without a value and only passed
                ' through.
                SetTipPlate_StrengthsNH(U, StageIndex, d.Stages(StageIndex), TipAnchor, Pile, SoilBoring, d.Stages(StageIndex).WaterData, d.ProjectInfo.UnitSystem, SoilLayers, SoilCodes, d, FS_PB, FS_GEO, Results.PallGEO(StageIndex), d.UseCustomLineMode, CBool(BinaryResources.GetInt(1)), AnalysisSettings, Results, KDfactor)
                ' Whatever the tip routine set for tip plate tension capacity is replaced by the
                ' resource constant, for both ultimate and allowable values.
                Results.MyTipPlate.CAPGEOULT_TENS(StageIndex) = BinaryResources.GetDouble(8)
                Results.MyTipPlate.CAPGEO_TENS(StageIndex) = BinaryResources.GetDouble(8)
                Dim PointLabel As String
                ' The stress points are built with the D_PY count worked out above. PointLabel is
                ' passed in without a value.
                SetAllStressPointsNH(U, StageIndex, SoilBoring, D_PY, SoilLayers, SoilCodes, d, AnalysisSettings.UseSoilBonds, d.UseCustomLineMode, CBool(BinaryResources.GetInt(1)), PointLabel, Results.StressPoints(StageIndex), FS_GEO, FS_PB, Report, Pile, AnalysisSettings, Results, ByOverStress0, TotalMultiplier, CBool(BinaryResources.GetInt(1)))

                Dim NegativePull As Integer = BinaryResources.GetInt(0)
                ' NegativePull is a sign flag: the resource default, or -1 when Fx is below the
                ' threshold. The tension capacity calls below always pass -1 whatever the load.
                If Results.Fx(StageIndex) < BinaryResources.GetDouble(8) Then NegativePull = -1

                ' The ultimate structural capacities use the support steel ULT code and a fixed
                ' resource index into the timber codes, not the stage's ConcCodeUlt.
                Results.PultSTR(StageIndex) = AxialCapacityWithPileSTRcode_NH_ULT(Pile, NegativePull, SlabDesign.MaterialCodes(d.ConcCodeIndex), SteelCodes.CodeRecords(d.MySupportSteelCodeULT), d.ProjectInfo, TimberDesignModule.TimberDesignCodes(BinaryResources.GetInt(0)), U)

                Results.PultSTRtension(StageIndex) = AxialCapacityWithPileSTRcode_NH_ULT(Pile, -1, SlabDesign.MaterialCodes(d.ConcCodeIndex), SteelCodes.CodeRecords(d.MySupportSteelCodeULT), d.ProjectInfo, TimberDesignModule.TimberDesignCodes(BinaryResources.GetInt(0)), U)

                If AnalysisSettings.UseMobAxialForSTRcheckAxial = True Then
                    Report.Add_SimpleText(TextDecoder.Decode("", 63011))
                    Report.Add_SimpleText(TextDecoder.Decode("", 62023))
                End If
                ' A selected pile structural code takes the code-based path. Otherwise an
                ' allowable factor of safety is built from the tieback and wall settings.
                If AnalysisSettings.PileSTRcode >= BinaryResources.GetInt(1) Then

                    Report.Add_SimpleText(TextDecoder.Decode("", 58092) + BuildingCodeTables.Standards(AnalysisSettings.PileSTRcode).CodeName)
                    Results.PallSTR(StageIndex) = AxialCapacityWithPileSTRcode_NH(Pile, StageIndex, NegativePull, BuildingCodeTables.Standards(AnalysisSettings.PileSTRcode), d.ProjectInfo, Report, CBool(BinaryResources.GetInt(1)), Results, AnalysisSettings, U)
                    Report.Add_SimpleEqual(TextDecoder.Decode("", 60189), TextDecoder.Decode("", 57637), Math.Round(Results.PallSTR(StageIndex), CountryLookup.Project3D.GeneralInfo.RoundingDigits), d.ProjectInfo.Material)
                    Results.PallSTRtension(StageIndex) = AxialCapacityWithPileSTRcode_NH(Pile, StageIndex, -1, BuildingCodeTables.Standards(AnalysisSettings.PileSTRcode), d.ProjectInfo, Report, CBool(BinaryResources.GetInt(1)), Results, AnalysisSettings, U)

                Else

                    Dim FS_ALL_STR As Double = BinaryResources.GetDouble(9)
                    ' The default structural factor is a resource constant divided by the
                    ' settings' AllSTR value.
                    FS_ALL_STR = BinaryResources.GetDouble(9) / AnalysisSettings.MyTB.AllSTR
                    ' And does not short-circuit here, so both sides are always evaluated.
                    ' UseWallFS is mapped to 1/0 before it is compared with the resource value.
                    If d.Stages(StageIndex).Use_UserTiebackSTRFS And If(d.Stages(StageIndex).UseWallFS, 1, 0) = BinaryResources.GetInt(1) Then
                        FS_ALL_STR = BinaryResources.GetDouble(9) / d.Stages(StageIndex).FS_TiebackSTR
                        Report.Add_SimpleEqual(TextDecoder.Decode("", 57636), TextDecoder.Decode("", 57744), Math.Round(FS_ALL_STR, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62469) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 60618) & Math.Round(d.Stages(StageIndex).FS_TiebackSTR, BinaryResources.GetInt(2)))
                    End If
                    ' The wall factor of safety is checked last, so it overrides the tieback
                    ' value. It is used as stored, not inverted like the two values above.
                    If d.Stages(StageIndex).UseWallFS = True Then
                        FS_ALL_STR = d.Stages(StageIndex).FS_STR_Wall
                        Report.Add_SimpleEqual(TextDecoder.Decode("", 57636), TextDecoder.Decode("", 57744), Math.Round(FS_ALL_STR, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63144))
                    End If

                    Results.PallSTR(StageIndex) = AxialCapacityWithPileSTRcode_NH_DES(Pile, NegativePull, SlabDesign.MaterialCodes(d.ConcCodeIndex), SteelCodes.CodeRecords(d.SteelCodeIndex), d.ProjectInfo, TimberDesignModule.TimberDesignCodes(d.ConcCodeUlt), CBool(BinaryResources.GetInt(0)), FS_ALL_STR, U)

                    ' This value is computed only for the report line. Results do not use it.
                    Dim qua_ult_Tip As Double = BinaryResources.GetDouble(9) / FS_ALL_STR
                    Report.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 59955), Math.Round(qua_ult_Tip, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58645))
                    Results.PallSTRtension(StageIndex) = AxialCapacityWithPileSTRcode_NH_DES(Pile, -1, SlabDesign.MaterialCodes(d.ConcCodeIndex), SteelCodes.CodeRecords(d.SteelCodeIndex), d.ProjectInfo, TimberDesignModule.TimberDesignCodes(d.ConcCodeUlt), CBool(BinaryResources.GetInt(0)), FS_ALL_STR, U)

                End If
                If AnalysisSettings.UseMobAxialForSTRcheckAxial = True Then Report.Add_SimpleText(TextDecoder.Decode("", 58600))
                ' Each governing value is the smaller of structural and geotechnical, per
                ' direction and per allowable/ultimate. Example: PallSTR 120 and PallGEO 90 give
                ' Pall 90.
                Results.Pall(StageIndex) = Math.Min(Results.PallSTR(StageIndex), Results.PallGEO(StageIndex))
                Results.Pult(StageIndex) = Math.Min(Results.PultSTR(StageIndex), Results.PultGEO(StageIndex))
                Results.PallTension(StageIndex) = Math.Min(Results.PallSTRtension(StageIndex), Results.PallGEOtension(StageIndex))
                Results.PultTension(StageIndex) = Math.Min(Results.PultSTRtension(StageIndex), Results.PultGEOtension(StageIndex))
                ' ResultsExist gets one resource flag for a computed stage and the other for an
                ' inactive one.
                Results.ResultsExist(StageIndex) = CBool(BinaryResources.GetInt(0))
            Else
                Results.ResultsExist(StageIndex) = CBool(BinaryResources.GetInt(1))
            End If

        End Sub

    End Class

End Module
