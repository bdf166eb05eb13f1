Partial Friend Module PileAnalysisModule4
    Partial Public Class PileAnalyzer

        ''' <summary>
        ''' Works out one pile's capacities for one stage and writes the working to the report
        ''' builder `lg`. It first builds a one-case load code set and gets the shaft and bearing
        ''' factors for the stage, then sets a mesh count. For an active stage it checks that the
        ''' bearing equation has the SPT or CPT data it needs. It then runs either the helical or
        ''' the non-helical plate-strength and stress-point routines, followed by the structural
        ''' capacity. Last, it takes the lower of the structural and geotechnical values into the
        ''' stage's slots of `SoilCalcs`.
        ''' </summary>
        Public Sub CalculateCapacities_Helical(ByRef proj As ProjectModel, ByRef pro As SummaryTableBuilder.DesignSection, ByRef helicalPile As MOD_Helical.Helical_Pile, ByRef calcOptions As Helical_Analysis_Settings, ByRef Stage As Integer, ByRef Nodes() As MOD_Helical.Helical_Anchor, ByRef bore As BoringHelpers.Boring, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef lg As FractionBuilder, ByRef SoilCalcs As HelicalPileResults, ByVal CalcCritSurf As Boolean, Optional ByVal PrintFactors As Boolean = False, Optional ByRef zmin As Double = 1, Optional ByRef zmax As Double = 1)
            Dim tiebackItem As Calculations.Tieback
            Dim LoadsList1 As New SoilCodeSet
            ' The set is reset before the user code is copied into it further down, so `Cases`
            ' holds only this stage's combination.
            With LoadsList1
                .ResetCases(BinaryResources.GetInt(1))
            End With
            Dim EffFS_shaft_A As Double
            ' These starting values are replaced by the factors returned for the stage a few lines
            ' below.
            Dim EffFS_bearing_A As Double = BinaryResources.GetDouble(9)
            Dim Fratio_C As Double = BinaryResources.GetDouble(9)
            Dim UserCodeIndex As Integer = pro.Return_UserCodeIndex
            If pro.Stages(Stage).UseMultipleCodes Or pro.Stages(Stage).SoilCode_Use Then If Fratio_C <= BinaryResources.GetDouble(8) Then Fratio_C = BinaryResources.GetDouble(9)
            EffFS_shaft_A = pro.Return_FS_ShaftHelical(Stage, pro, helicalPile.ShaftIsGrouted, calcOptions)
            EffFS_bearing_A = pro.Return_FS_BearingHelical(Stage, pro, calcOptions) 'effective FS bearing for code A
            lg.Add_SimpleText("Results As Y less than or equal to Ra" & " for Stage: " & pro.Stages(Stage).Name)
            lg.Add_SimpleEqual(TextDecoder.Decode("", 62887), TextDecoder.Decode("", 62069), CStr(Math.Round(EffFS_shaft_A, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62976))
            lg.Add_SimpleEqual(TextDecoder.Decode("", 62887), TextDecoder.Decode("", 62965), CStr(Math.Round(EffFS_bearing_A, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62976))
            Dim PrintAndAddToReport As Boolean = BinaryResources.GetInt(0) <> 0
            ' The print and report flag stays at its resource default unless the caller asks for
            ' printed factors.
            If PrintFactors Then PrintAndAddToReport = BinaryResources.GetInt(1) <> 0
            Dim SnapToThisMesh As Integer = BinaryResources.GetInt(21)
            ' The mesh count is the total pile length (fixed plus free) divided by a resource
            ' length; a unit system above the base one gets its own conversion below.
            SnapToThisMesh = CInt((helicalPile.Lfix + helicalPile.Lfree) / BinaryResources.GetDouble(1))
            If pro.ProjectInfo.UnitSystem > BinaryResources.GetInt(0) Then
                ' The resource length is scaled by the ratio of the two length factors in
                ' `MaterialTable`, so the count does not depend on the project's length units.
                SnapToThisMesh = CInt((helicalPile.Lfix + helicalPile.Lfree) / (BinaryResources.GetDouble(1) * UnitConversions.MaterialTable(BinaryResources.GetInt(1)).L / UnitConversions.MaterialTable(pro.ProjectInfo.UnitSystem - BinaryResources.GetInt(0)).L))
            End If
            ' The count is raised to at least `LayerCount` and then capped at `StageCount`; when
            ' `LayerCount` exceeds `StageCount`, the cap wins.
            SnapToThisMesh = Math.Min(Me.StageCount, Math.Max(SnapToThisMesh, Me.LayerCount))
            ' A user-defined mesh replaces the computed count completely.
            If pro.userMesh Then SnapToThisMesh = pro.meshNpilePY

            ' An inactive stage skips all capacity work and only sets its `ResultsExist` flag in
            ' the else branch.
            If SoilCalcs.IsActive(Stage) Then
                ' These equation choices need an SPT record; without a valid index, the user is
                ' warned and the equation falls back.
                If calcOptions.BearingCapEquation = BinaryResources.GetInt(3) Or calcOptions.BearingCapEquation = BinaryResources.GetInt(18) Then
                    If pro.SPTindex < BinaryResources.GetInt(1) Then
                        MsgBox("The SPT index does not exist for stage " & pro.Name & ".", CType(BinaryResources.GetInt(1), MsgBoxStyle), "Error")
                        lg.Add_SimpleText("The SPT index does not exist for stage " & pro.Name & ".")
                        ' `calcOptions` is passed ByRef, so the fallback equation stays in place
                        ' for the caller and for any later stage run with the same settings.
                        calcOptions.BearingCapEquation = BinaryResources.GetInt(0)
                    End If
                End If
                If calcOptions.BearingCapEquation = BinaryResources.GetInt(2) Then
                    ' A CPT-based equation needs an index inside the project's CPT record list; an
                    ' out-of-range index or the single-count case forces the same fallback.
                    If pro.CPTindex < BinaryResources.GetInt(1) Or pro.CPTindex > CountryLookup.Project3D.CptRecords.Count - BinaryResources.GetInt(0) Or CountryLookup.Project3D.CptRecords.Count = BinaryResources.GetInt(1) Then
                        MsgBox("The CPT index is not assigned for stage " & pro.Name & ".", CType(BinaryResources.GetInt(1), MsgBoxStyle), "Error")
                        lg.Add_SimpleText("The CPT index is not assigned for stage " & pro.Name & ".")
                        calcOptions.BearingCapEquation = BinaryResources.GetInt(0)
                    End If
                End If

                ' The stage's user load combination must be in `LoadsList1` before its case is
                ' read for the non-redundancy check below.
                Call pro.Return_TempUserCode(Stage, UserCodeIndex, LoadsList1) 'add user defined load combination

                If helicalPile.IsNotRedundant Then
                    If LoadsList1.Cases(BinaryResources.GetInt(1)).HasAdditionalPHIforNonRedundantPiles Then
                        lg.Add_SimpleText("Case B:")
                        lg.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo, "Resistance Factor", CStr(Math.Round(LoadsList1.Cases(BinaryResources.GetInt(1)).F_RES, BinaryResources.GetInt(2))), "for shaft capacity")

                        ' For a non-redundant pile whose case carries the extra resistance factor,
                        ' the bearing factor is rescaled by a resource value divided by that
                        ' case's `F_RES`.
                        EffFS_bearing_A *= BinaryResources.GetDouble(9) / LoadsList1.Cases(BinaryResources.GetInt(1)).F_RES
                        lg.Add_SimpleEqual(TextDecoder.Decode("", 62887), TextDecoder.Decode("", 62965), CStr(Math.Round(EffFS_bearing_A, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62976))

                    End If
                End If

                Dim PileTipText As String
                ' Helical piles go through the plate and stress-point routines that take the
                ' anchor node; other piles use the NH variants. In both paths the plate strengths
                ' are set before the stress points, and each receives the stage's geotechnical
                ' allowable slot.
                If helicalPile.IsHelical Then
                    SetPlate_Strengths(Stage, pro.Stages(Stage), Nodes(helicalPile.Index), tiebackItem, helicalPile, bore, pro.Stages(Stage).WaterData, pro.ProjectInfo.UnitSystem, soilLayers, LoadsList1, pro, EffFS_bearing_A, EffFS_shaft_A, SoilCalcs.PallGEO(Stage), pro.UseCustomLineMode, BinaryResources.GetInt(1) <> 0, helicalPile, calcOptions, SoilCalcs, proj, PrintAndAddToReport)
                    SetAllStressPoints(proj, Stage, bore, SnapToThisMesh, soilLayers, LoadsList1, pro, calcOptions.UseSoilBonds, pro.UseCustomLineMode, BinaryResources.GetInt(1) <> 0, PileTipText, SoilCalcs.StressPoints(Stage), EffFS_shaft_A, EffFS_bearing_A, lg, helicalPile, calcOptions, SoilCalcs, CalcCritSurf, PrintFactors)
                Else
                    SetTipPlate_StrengthsNH(proj, Stage, pro.Stages(Stage), tiebackItem, helicalPile, bore, pro.Stages(Stage).WaterData, pro.ProjectInfo.UnitSystem, soilLayers, LoadsList1, pro, EffFS_bearing_A, EffFS_shaft_A, SoilCalcs.PallGEO(Stage), pro.UseCustomLineMode, BinaryResources.GetInt(1) <> 0, calcOptions, SoilCalcs, BinaryResources.GetDouble(9))
                    SetAllStressPointsNH(proj, Stage, bore, SnapToThisMesh, soilLayers, LoadsList1, pro, calcOptions.UseSoilBonds, pro.UseCustomLineMode, BinaryResources.GetInt(1) <> 0, PileTipText, SoilCalcs.StressPoints(Stage), EffFS_shaft_A, EffFS_bearing_A, lg, helicalPile, calcOptions, SoilCalcs, CalcCritSurf, zmax, BinaryResources.GetInt(1) <> 0)
                End If

                Dim EffectiveFS_A As Double
                ' With a structural code chosen, the factor comes from that code's design alpha,
                ' using the anchor node's `Fy` and `Dp`. Otherwise it comes from the settings, and
                ' the stage's user tieback value takes over when enabled.
                If Not calcOptions.PileSTRcode < BinaryResources.GetInt(1) Then
                    lg.Add_SimpleText(TextDecoder.Decode("", 60489) & BuildingCodeTables.Standards(calcOptions.PileSTRcode).CodeName)
                    EffectiveFS_A = BuildingCodeTables.Standards(calcOptions.PileSTRcode).ReturnDesignAlpha(BinaryResources.GetInt(0), pro.ProjectInfo, Nodes(helicalPile.Index).Fy, helicalPile, Nodes(helicalPile.Index).Dp, BinaryResources.GetInt(3), BinaryResources.GetInt(1) <> 0, TextDecoder.Decode("", 60689), TextDecoder.Decode("", 63410), lg)
                Else
                    EffectiveFS_A = calcOptions.MyTB.AllSTR
                    If pro.Stages(Stage).Use_UserTiebackSTRFS Then EffectiveFS_A = pro.Stages(Stage).FS_TiebackSTR
                End If
                lg.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, "=", CStr(Math.Round(EffectiveFS_A, BinaryResources.GetInt(2))), "for structural capacity")
                lg.Add_SimpleEqual(TextDecoder.Decode("", 62002), TextDecoder.Decode("", 60348), CStr(Math.Round(Nodes(helicalPile.Index).Qshaft, CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.UnitF & TextDecoder.Decode("", 62020))
                lg.Add_SimpleEqual(TextDecoder.Decode("", 62002), TextDecoder.Decode("", 59904), CStr(Math.Round(Nodes(helicalPile.Index).QuT, CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.UnitF & TextDecoder.Decode("", 61600))
                ' The ultimate structural capacity is the node's shaft capacity without any
                ' factor.
                SoilCalcs.PultSTR(Stage) = Nodes(helicalPile.Index).Qshaft
                ' The allowable structural value is the lower of the factored shaft capacity and
                ' the factored tip capacity `QuT`, which is further scaled by a ratio of two
                ' resource values.
                SoilCalcs.PallSTR(Stage) = Math.Min(Nodes(helicalPile.Index).Qshaft * EffectiveFS_A, Nodes(helicalPile.Index).QuT * EffectiveFS_A * BinaryResources.GetDouble(17) / BinaryResources.GetDouble(111))
                lg.Add_TwoParameterMultiply(TextDecoder.Decode("", 61375), TextDecoder.Decode("", 61892), TextDecoder.Decode("", 62002), TextDecoder.Decode("", 60348), GeometryHelpers.ConfigTextSeven, "=", CStr(Math.Round(Nodes(helicalPile.Index).Qshaft * EffectiveFS_A, CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.UnitF)
                lg.Add_TwoParameterMultiply(TextDecoder.Decode("", 61375), TextDecoder.Decode("", 62886), TextDecoder.Decode("", 62002), TextDecoder.Decode("", 59904), TextDecoder.Decode("", 57639) & GeometryHelpers.ConfigTextSeven, "=", CStr(Math.Round(Nodes(helicalPile.Index).QuT * EffectiveFS_A * BinaryResources.GetDouble(17) / BinaryResources.GetDouble(111), CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.UnitF & TextDecoder.Decode("", 61153))
                lg.Add_TwoParameterMinComma(TextDecoder.Decode("", 61375), TextDecoder.Decode("", 58299), TextDecoder.Decode("", 61375), TextDecoder.Decode("", 61892), TextDecoder.Decode("", 61375), TextDecoder.Decode("", 62886), CStr(Math.Round(SoilCalcs.PallSTR(Stage), CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.UnitF)


                If calcOptions.ExamineDesignLife Then
                    ' The design-life corrosion check runs before the governing values are taken
                    ' below.
                    CalculateCapacityDueToCorrosion(Stage, Nodes(helicalPile.Index), lg, SoilCalcs)
                End If
                ' Each governing value is the smaller of its structural and geotechnical
                ' capacities, for both allowable and ultimate.
                SoilCalcs.Pall(Stage) = Math.Min(SoilCalcs.PallSTR(Stage), SoilCalcs.PallGEO(Stage))
                SoilCalcs.Pult(Stage) = Math.Min(SoilCalcs.PultSTR(Stage), SoilCalcs.PultGEO(Stage))
                ' The structural tension capacities are set equal to the compression ones; only
                ' the geotechnical tension values differ.
                SoilCalcs.PultSTRtension(Stage) = SoilCalcs.PultSTR(Stage)
                SoilCalcs.PallSTRtension(Stage) = SoilCalcs.PallSTR(Stage)
                SoilCalcs.PallTension(Stage) = Math.Min(SoilCalcs.PallSTRtension(Stage), SoilCalcs.PallGEOtension(Stage))
                SoilCalcs.PultTension(Stage) = Math.Min(SoilCalcs.PultSTRtension(Stage), SoilCalcs.PultGEOtension(Stage))
                ' The results flag is set from a resource value here and from a different resource
                ' value for an inactive stage.
                SoilCalcs.ResultsExist(Stage) = BinaryResources.GetInt(0) <> 0
            Else
                SoilCalcs.ResultsExist(Stage) = BinaryResources.GetInt(1) <> 0
            End If
        End Sub


    End Class
End Module
