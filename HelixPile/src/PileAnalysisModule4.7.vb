Partial Module PileAnalysisModule4
    Partial Public Class PileAnalyzer

        ''' <summary>
        ''' Follows the same stage sequence as CalculateCapacities_NH, with three differences. It
        ''' uses SetTipPlate_StrengthsStoneC for the tip. It adds a column settlement pass over the
        ''' stage's stress points. Its final compression capacities come from the geotechnical
        ''' values alone, while tension capacities are set to a resource constant. It also rewrites
        ''' p_Pile.Lfix from the pile length before counting points.
        ''' </summary>
        Public Sub CalculateCapacities_StoneColumn(ByRef p_Project As CountryLookup.ProjectModel, ByRef projSt As SummaryTableBuilder.DesignSection, ByRef i As Integer, ByRef XAremv() As MOD_Helical.Helical_Anchor, ByRef p_Boring As BoringHelpers.Boring,
                                                   ByRef ListOfSoilLayers As List(Of EarthPressure.SoilLayer2), ByRef Output As FormulaFormatting.FractionBuilder, ByRef analysisSettings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings,
                                                   ByRef p_Pile As MOD_Helical.Helical_Pile, ByRef LREFDPileResults As MOD_HelicalPileResults.HelicalPileResults, ByRef Reduction As Boolean,
                                                   Optional ByRef FSreduce As Double = 1, Optional ByRef Multi_VieAdwin As Double = 1)
            ' tipTieback and PulloutV are declared without values and only passed through to the
            ' tip plate and stress point routines.
            Dim tipTieback As Calculations.Tieback
            Dim ZposFictitious As Boolean
            Dim PulloutV As String
            Dim codeSet As New SoilCodeDefaults.SoilCodeSet
            Dim Qf_UpperClay As Double

            ' The fresh code set is reset before SoilAt_XYZ reads it. Return_TempUserCode later
            ' fills it with the stage's code.
            codeSet.ResetCases(BinaryResources.GetInt(1))
            p_Pile.MyPlates = Nothing

            ' Qfront's starting value is always replaced by the bearing factor of safety lookup.
            Dim Qfront As Double = BinaryResources.GetDouble(9)
            Dim bearingLimit As Double = BinaryResources.GetDouble(9)
            Dim OrgUserDefCodeIndex As Integer = projSt.Return_UserCodeIndex()
            If projSt.Stages(i).UseMultipleCodes Or projSt.Stages(i).SoilCode_Use Then
                If bearingLimit <= BinaryResources.GetDouble(8) Then
                    bearingLimit = BinaryResources.GetDouble(9)
                End If
            End If

            Dim DLine As New EarthPressure.SoilLayer2(BinaryResources.GetInt(1) <> 0)

            ' zIntersect is computed from p_Pile.X with Cos, and xIntersect from p_Pile.Z with
            ' Sin. They are passed to SoilAt_XYZ in the same order and slots as the tip point in
            ' CalculateCapacities_NH.
            Dim zIntersect As Double = p_Pile.X - (p_Pile.Lfree + p_Pile.Lfix) * Math.Cos(p_Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            Dim xIntersect As Double = p_Pile.Z - (p_Pile.Lfree + p_Pile.Lfix) * Math.Sin(p_Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            DLine = UnitConversions.SoilAt_XYZ(i, zIntersect, xIntersect, projSt,
             p_Boring, ListOfSoilLayers, codeSet, BinaryResources.GetInt(0) <> 0, projSt.UseCustomLineMode, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, p_Project)

            ' ZposFictitious plays the part AllowOverStress plays in CalculateCapacities_NH. It
            ' becomes the resource flag only when Fx is below the threshold.
            If LREFDPileResults.Fx(i) < BinaryResources.GetDouble(8) Then ZposFictitious = BinaryResources.GetInt(0) <> 0
            ' Qf_UpperClay holds the shaft factor of safety and Qfront the bearing factor of
            ' safety at the tip soil. Both go to the tip plate and stress point routines.
            Qf_UpperClay = projSt.Return_FS_Shaft(i, projSt, BinaryResources.GetInt(1) <> 0, p_Pile.PileInstallMethod, ZposFictitious, analysisSettings)
            Qfront = projSt.Return_FS_Bearing(i, projSt, p_Pile.PileInstallMethod, DLine, analysisSettings)
            Output.Add_SimpleText(TextDecoder.Decode("", 57582) & projSt.Stages(i).Name)
            Output.Add_SimpleEqual(TextDecoder.Decode("", 60979), TextDecoder.Decode("", 61589), Math.Round(Qf_UpperClay, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63567))
            Output.Add_SimpleEqual(TextDecoder.Decode("", 60979), TextDecoder.Decode("", 63040), Math.Round(Qfront, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60744))

            Dim NplotPointY As Integer = BinaryResources.GetInt(21)

            ' Lfix is recomputed as the pile length minus Lfree, floored at a resource value.
            ' p_Pile is ByRef, so the caller and the routines below see the new Lfix.
            p_Pile.Lfix = Math.Max(p_Pile.GetLength - p_Pile.Lfree, BinaryResources.GetDouble(8))
            ' NplotPointY is an Integer, so the Double quotient is converted implicitly, rounding
            ' to the nearest integer with halves going to the even one.
            NplotPointY = (p_Pile.Lfix + p_Pile.Lfree) / BinaryResources.GetDouble(1)

            If projSt.ProjectInfo.UnitSystem > BinaryResources.GetInt(0) Then NplotPointY = (p_Pile.Lfix + p_Pile.Lfree) / (UnitConversions.MaterialTable(BinaryResources.GetInt(1)).L / UnitConversions.MaterialTable(projSt.ProjectInfo.UnitSystem - BinaryResources.GetInt(0)).L)
            ' Unlike CalculateCapacities_NH, the StageCount cap has no install method multiplier.
            ' As there, the cap wins when LayerCount is larger.
            NplotPointY = Math.Min(Me.StageCount, Math.Max(NplotPointY, Me.LayerCount))
            If projSt.userMesh = True Then NplotPointY = projSt.meshNpilePY
            ' The model type check comes after the user mesh override. For that model type the
            ' count is the pile's own Count, whatever the mesh says.
            If projSt.ModelType = BinaryResources.GetInt(0) Then NplotPointY = p_Pile.Count

            ' An inactive stage only sets ResultsExist. Every other Results entry for the stage
            ' keeps its earlier value.
            If LREFDPileResults.IsActive(i) = True Then
                ' Missing SPT data gives a message box and a report line. The bearing equation
                ' then falls back to the resource code, and because analysisSettings is ByRef,
                ' later stages keep that fallback.
                If analysisSettings.BearingCapEquation = BinaryResources.GetInt(3) Or
analysisSettings.BearingCapEquation = BinaryResources.GetInt(18) Then
                    If projSt.SPTindex < BinaryResources.GetInt(1) Then
                        MsgBox("SPT values at " & projSt.Name & " not defined!", BinaryResources.GetInt(1), TextDecoder.Decode("", 58575))
                        Output.Add_SimpleText("SPT values at " & projSt.Name & " not defined!")
                        analysisSettings.BearingCapEquation = BinaryResources.GetInt(0)
                    End If
                End If
                If analysisSettings.BearingCapEquation = BinaryResources.GetInt(2) Then
                    ' CPT data counts as missing on the same index and record count tests as in
                    ' CalculateCapacities_NH.
                    If projSt.CPTindex < BinaryResources.GetInt(1) Or projSt.CPTindex > p_Project.CptRecords.Count - BinaryResources.GetInt(0) Or p_Project.CptRecords.Count = BinaryResources.GetInt(1) Then
                        MsgBox("CPT values at " & projSt.Name & " not defined!", BinaryResources.GetInt(1), TextDecoder.Decode("", 58575))
                        Output.Add_SimpleText("CPT values at " & projSt.Name & " not defined!")
                        analysisSettings.BearingCapEquation = BinaryResources.GetInt(0)
                    End If
                End If
                ' The stage's user code has to be in codeSet before the non-redundant phi is read
                ' from codeSet.Cases below.
                projSt.Return_TempUserCode(i, OrgUserDefCodeIndex, codeSet)
                If p_Pile.IsNotRedundant Then
                    If codeSet.Cases(BinaryResources.GetInt(1)).HasAdditionalPHIforNonRedundantPiles = True Then
                        Output.Add_SimpleText(TextDecoder.Decode("", 63622))
                        Output.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 58986), Math.Round(codeSet.Cases(BinaryResources.GetInt(1)).PHI_NON_REDUNDANT_PILES, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63504))
                        ' Only the bearing factor is scaled, by a resource constant over phi. This
                        ' happens before the tip plate routine, so the tip capacity uses the
                        ' scaled value.
                        Qfront *= BinaryResources.GetDouble(9) / codeSet.Cases(BinaryResources.GetInt(1)).PHI_NON_REDUNDANT_PILES
                        Output.Add_SimpleEqual(TextDecoder.Decode("", 60979), TextDecoder.Decode("", 63040), Math.Round(Qfront, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60744))
                    End If
                End If

                ' FSreduce goes into the same slot that KDfactor fills in the NH tip call.
                SetTipPlate_StrengthsStoneC(p_Project, i, projSt.Stages(i), tipTieback, p_Pile, p_Boring, projSt.Stages(i).WaterData, projSt.ProjectInfo.UnitSystem, ListOfSoilLayers, codeSet, projSt, Qfront, Qf_UpperClay,
LREFDPileResults.PallGEO(i), projSt.UseCustomLineMode, BinaryResources.GetInt(1) <> 0, analysisSettings, LREFDPileResults, FSreduce)
                ' Whatever the tip routine set for tip plate tension capacity is replaced by the
                ' resource constant.
                LREFDPileResults.MyTipPlate.CAPGEOULT_TENS(i) = BinaryResources.GetDouble(8)
                LREFDPileResults.MyTipPlate.CAPGEO_TENS(i) = BinaryResources.GetDouble(8)
                SetAllStressPointsNH(p_Project, i, p_Boring, NplotPointY, ListOfSoilLayers, codeSet, projSt, analysisSettings.UseSoilBonds, projSt.UseCustomLineMode, BinaryResources.GetInt(1) <> 0, PulloutV,
LREFDPileResults.StressPoints(i), Qf_UpperClay, Qfront, Output, p_Pile, analysisSettings, LREFDPileResults, Reduction, Multi_VieAdwin, BinaryResources.GetInt(1) <> 0)
                Dim Settlement_ConfiningPressure As Double = BinaryResources.GetDouble(92)
                ' Outside the default unit system, the confining pressure comes from the first
                ' soil layer's Pref times a resource factor. An empty layer list throws here.
                If p_Project.GeneralInfo.UnitSystem > BinaryResources.GetInt(0) Then Settlement_ConfiningPressure = ListOfSoilLayers(BinaryResources.GetInt(0)).Pref * BinaryResources.GetDouble(43)
                Dim Steps As Double = BinaryResources.GetDouble(103)
                Dim cwf As New SettlementCalculations.ColumnSettlementCalculator
                ' The selector is a resource value. Case 0 runs the _DK variant and a match with
                ' the second case runs the standard one. Any other value skips the settlement pass
                ' entirely.
                Select Case BinaryResources.GetInt(1)
                    Case 0
                        cwf.ColumnSettlementForStressPoints_DK(i, LREFDPileResults.StressPoints(i), projSt.ProjectInfo, Steps, Settlement_ConfiningPressure, ListOfSoilLayers)
                    Case BinaryResources.GetInt(0)
                        cwf.ColumnSettlementForStressPoints(i, LREFDPileResults.StressPoints(i), projSt.ProjectInfo, Steps, Settlement_ConfiningPressure, ListOfSoilLayers)
                End Select

                Dim TimberIndex As Integer = BinaryResources.GetInt(0)
                ' TimberIndex is the same sign flag as NegativePull in CalculateCapacities_NH: -1
                ' only when Fx is below the threshold.
                If LREFDPileResults.Fx(i) < BinaryResources.GetDouble(8) Then TimberIndex = -1

#Disable Warning BC42016 ' Conversion from 'Double' to 'Integer' might lose precision.
                ' Only PultSTRtension keeps its structural value. PultSTR is reassigned from
                ' PultGEO a few lines down.
                LREFDPileResults.PultSTR(i) = AxialCapacityWithPileSTRcode_NH_ULT(p_Pile, TimberIndex, SlabDesign.MaterialCodes(projSt.ConcCodeIndex),
SteelCodes.CodeRecords(projSt.MySupportSteelCodeULT), projSt.ProjectInfo, TimberDesignModule.TimberDesignCodes(BinaryResources.GetInt(0)), p_Project)

                LREFDPileResults.PultSTRtension(i) = AxialCapacityWithPileSTRcode_NH_ULT(p_Pile, -1, SlabDesign.MaterialCodes(projSt.ConcCodeIndex),
SteelCodes.CodeRecords(projSt.MySupportSteelCodeULT), projSt.ProjectInfo, TimberDesignModule.TimberDesignCodes(BinaryResources.GetInt(0)), p_Project)
#Enable Warning BC42016 ' Conversion from 'Double' to 'Integer' might lose precision.

                If analysisSettings.UseMobAxialForSTRcheckAxial = True Then Output.Add_SimpleText(TextDecoder.Decode("", 57628))
                ' The structural allowables are set equal to the geotechnical ones. In
                ' CalculateRatiosAndPassLoads the structural compression ratio then comes out as
                ' Fx over PallGEO, the same as the geotechnical one.
                LREFDPileResults.Pall(i) = LREFDPileResults.PallGEO(i)
                LREFDPileResults.Pult(i) = LREFDPileResults.PultGEO(i)
                LREFDPileResults.PallSTR(i) = LREFDPileResults.PallGEO(i)
                LREFDPileResults.PultSTR(i) = LREFDPileResults.PultGEO(i)
                ' Both tension capacities get a resource constant instead of a computed value.
                LREFDPileResults.PallTension(i) = BinaryResources.GetDouble(16)
                LREFDPileResults.PultTension(i) = BinaryResources.GetDouble(16)
                ' ResultsExist gets one resource flag for a computed stage and the other for an
                ' inactive one.
                LREFDPileResults.ResultsExist(i) = BinaryResources.GetInt(0) <> 0
            Else
                LREFDPileResults.ResultsExist(i) = BinaryResources.GetInt(1) <> 0
            End If
        End Sub

    End Class

End Module
