' Computes the per-stage axial capacities of a single pile and stores them in the RES arrays at
' index MyN, with one routine for normal helical piles and one for stone columns. Both locate the
' soil at the pile tip, get shaft and bearing safety factors, size the pile mesh, and, for an
' active stage, check that the chosen bearing method has its SPT or CPT record before loading the
' stage's soil code. Each then calls a tip-strength routine and SetAllStressPointsNH, computes
' structural capacities, and combines them with the geotechnical values read back from RES.
' Changes to HA and SP stay with the caller because every argument is passed ByRef.
#Region "Imports"
Imports HelixPile.MOD_BoringClass
Imports HelixPile.MOD_Helical
Imports HelixPile.MOD_HelicalPileResults
Imports HelixPile.MOD_PileSettlementAnalysis
Imports HelixPile.MOD_XmlResults
Imports HelixVB
Imports Microsoft.Office.Interop
Imports OpenTK

#End Region

Partial Module MOD_PileSettlementAnalysis
    Partial Public Class PileAnalysisCalculator

        ''' <summary>
        ''' Calculates the capacities that will be used for redesign or analysis
        ''' Normal helix pile design
        ''' </summary>
        ''' <param name="MyN"></param>
        ''' <param name="HP"></param>
        ''' <param name="MyB"></param>
        ''' <param name="MySoils"></param>
        ''' <remarks></remarks>
        Public Sub CalculateCapacities_NH(ByRef P3 As CountryLookup.ProjectModel, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyN As Integer, ByRef HP() As Helical_Anchor, ByRef MyB As BoringHelpers.Boring,
                                ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef MyXL As FormulaFormatting.FractionBuilder, ByRef HA As Helical_Analysis_Settings,
                                ByRef SP As Helical_Pile,
                                ByRef RES As HelicalPileResults,
                                ByRef OptionLimitSVEtoTopOfPile As Boolean,
                           Optional ByRef PRED_Axial As Double = 1.0, Optional ByRef PRED_SIDE As Double = 1.0)

            Dim MyTB As Calculations.Tieback
            Dim SoilsToUseNeg As New SoilCodeDefaults.SoilCodeSet
            Dim SC = SoilsToUseNeg
            Dim FS_Side, FS_Bearing As Double
            Dim PHI_DES As Double = 1.0
            Dim iCode As Integer
            Dim Soils_N As EarthPressure.SoilLayer2
            Dim XN As Double
            Dim YN As Double
            Dim GroundUplift As Boolean
            Dim StressNote As String
            Dim PHI_STR As Double

            SC.ResetCases(0)
            ' Drops any plates SP held from an earlier call before the tip-strength routine below
            ' runs.
            SP.MyPlates = Nothing

            FS_Bearing = 1.0
            PHI_DES = 1.0
            ' iCode is used later by Return_TempUserCode to load this stage's soil code into
            ' SoilsToUseNeg.
            iCode = DS.Return_UserCodeIndex()
            'support soil conditions/code
            If DS.Stages(MyN).UseMultipleCodes Or DS.Stages(MyN).SoilCode_Use Then
                If PHI_DES <= 0 Then PHI_DES = 1.0
            End If
            Soils_N = New EarthPressure.SoilLayer2
            ' Tip coordinates are the head point (SP.X, SP.Z) moved back by the full length
            ' Lfree+Lfix along SP.Angle, which is in degrees. Example: X=0, Z=0, length 10, Angle
            ' 90 gives XN≈0 and YN=-10, a vertical pile whose tip is 10 below its head.
            XN = SP.X - (SP.Lfree + SP.Lfix) * Math.Cos((SP.Angle) * Math.PI / 180)
            YN = SP.Z - (SP.Lfree + SP.Lfix) * Math.Sin((SP.Angle) * Math.PI / 180)
            ' The soil found at the tip is passed to Return_FS_Bearing, so the bearing factor
            ' depends on the tip layer.
            Soils_N = ModMain.SoilAt_XYZ(MyN, XN, YN, DS, MyB, MySoils, SoilsToUseNeg, True, DS.UseCustomLineMode, False, False, P3)
            GroundUplift = False
            ' A negative axial force Fx for this stage counts as uplift, which Return_FS_Shaft
            ' receives when choosing the shaft factor.
            If RES.Fx(MyN) < 0 Then GroundUplift = True
            FS_Side = DS.Return_FS_Shaft(MyN, DS, False, SP.PileInstallMethod, GroundUplift, HA)
            FS_Bearing = DS.Return_FS_Bearing(MyN, DS, SP.PileInstallMethod, Soils_N, HA)
            ' The risk method only adds a note to the report here; the factors themselves come
            ' from the two calls above.
            If HA.RiskSettings.RiskMethod > 0 Then
                MyXL.Add_SimpleText("Safety factors determined by AS risk based method, 1/PHI")
            End If
            MyXL.Add_SimpleText("Calculate pile capacities for stage : " & DS.Stages(MyN).Name)
            MyXL.Add_SimpleEqual("FS", "SHAFT.RESISTANCE", Math.Round(FS_Side, 3), " (preliminary geotechnical)")
            MyXL.Add_SimpleEqual("FS", "BEARING.RESISTANCE", Math.Round(FS_Bearing, 3), " (geotechnical)")

            Dim MeshN As Integer = 10
            'pile nfFEM is number of mesh in FE model. Only applies to piles that can be exported to FEM
            'but this is the penetration area into soil, so nf is better
            MeshN = CInt((SP.Lfix + SP.Lfree) / 0.25)
            If DS.ProjectInfo.UnitSystem > 1 Then MeshN = CInt((SP.Lfix + SP.Lfree) / (UnitConvert(0).L / UnitConvert(DS.ProjectInfo.UnitSystem - 1).L))
            ' Clamps the count between minmeshPile and MaxMeshPile. The two overrides below are
            ' applied after the clamp, so they are not limited by it, and a 3D FE model (ModelType
            ' 1) wins over a user mesh.
            MeshN = Math.Min(ModMain.MaxMeshPile, Math.Max(MeshN, ModMain.minmeshPile))
            If DS.userMesh Then MeshN = DS.meshNpilePY
            If DS.ModelType = 1 Then MeshN = SP.nfFEM '3D FE project uses same mesh for py curves
            ' For an inactive stage nothing is calculated and only ResultsExist(MyN) is set to
            ' False.
            If RES.IsActive(MyN) = True Then
                'without a boring record, the bearing method falls back to Meyerhoff/Hansen
                If HA.BearingCapEquation = 2 Or HA.BearingCapEquation = 7 Then
                    If DS.SPTindex < 0 Then
                        MsgBox("SPT Record not defined for design section: " & DS.Name & ", analysis method switched to Meyerhoff/Hansen", vbOKOnly, "DeepEX: Warning")
                        MyXL.Add_SimpleText("SPT Record not defined for design section: " & DS.Name & ", analysis method switched to Meyerhoff/Hansen")
                        ' HA is ByRef, so the switch to method 1 persists for later stages and
                        ' later calls, and the message box only appears the first time.
                        HA.BearingCapEquation = 1
                    End If
                End If
                If HA.BearingCapEquation = 3 Then
                    ' Falls back when the CPT index is negative, past the last record, or when
                    ' there are no records at all. Example: with 2 records, an index of 2 triggers
                    ' the fallback.
                    If DS.CPTindex < 0 Or DS.CPTindex > P3.CptRecords.Count - 1 Or P3.CptRecords.Count = 0 Then
                        MsgBox("CPT Record not defined for design section: " & DS.Name & ", analysis method switched to Meyerhoff/Hansen", vbOKOnly, "DeepEX: Warning")
                        MyXL.Add_SimpleText("CPT Record not defined for design section: " & DS.Name & ", analysis method switched to Meyerhoff/Hansen")
                        HA.BearingCapEquation = 1
                    End If
                End If

                ' Must run before Cases(0) is read in the non-redundant check below.
                DS.Return_TempUserCode(MyN, iCode, SoilsToUseNeg)

                'nonredundant...
                If SP.IsNotRedundant Then
                    If SoilsToUseNeg.Cases(0).HasAdditionalPHIforNonRedundantPiles Then
                        MyXL.Add_SimpleText("Pile is nonredundant")
                        MyXL.Add_SimpleEqual(GeometryHelpers.GREEK_PHI, "non-redundant", Math.Round(SoilsToUseNeg.Cases(0).PHI_NON_REDUNDANT_PILES, 3), " applied on bearing FS")
                        ' Dividing by the resistance factor raises the bearing FS. Example: FS 2.0
                        ' with PHI 0.8 gives 2.5, which is the value the tip routine receives.
                        FS_Bearing *= (1 / SoilsToUseNeg.Cases(0).PHI_NON_REDUNDANT_PILES)
                        MyXL.Add_SimpleEqual("FS", "BEARING.RESISTANCE", Math.Round(FS_Bearing, 3), " (geotechnical)")
                    End If
                End If

                SetTipPlate_StrengthsNH(P3, MyN, DS.Stages(MyN), MyTB, SP, MyB, DS.Stages(MyN).WaterData, DS.ProjectInfo.UnitSystem, MySoils, SoilsToUseNeg,
                                        DS, FS_Bearing, FS_Side, RES.PallGEO(MyN), DS.UseCustomLineMode, False, HA, RES, PRED_Axial)

                'non of the tension piles have plates
                RES.MyTipPlate.CAPGEOULT_TENS(MyN) = 0.0
                ' These are set after the tip routine, so they replace any tension tip capacity it
                ' produced for this stage.
                RES.MyTipPlate.CAPGEO_TENS(MyN) = 0.0

                'settlements are done outside this, quicker
                SetAllStressPointsNH(P3, MyN, MyB, MeshN, MySoils, SoilsToUseNeg, DS, HA.UseSoilBonds, DS.UseCustomLineMode, False, StressNote, RES.StressPoints(MyN), FS_Side, FS_Bearing, MyXL, SP, HA, RES, OptionLimitSVEtoTopOfPile, PRED_SIDE, False)
                ' p selects the compression capacity (+1), or tension (-1) when the stage force is
                ' uplift. The separate tension capacities below always pass -1, whatever the load.
                Dim p As Integer = 1
                If RES.Fx(MyN) < 0 Then
                    p = -1
                End If

                'structural capacity
                RES.PultSTR(MyN) = AxialCapacityWithPileSTRcode_NH_ULT(SP, p, MOD_Concrete.ConcreteCodes(DS.ConcCodeIndex),
                                                                SteelCodes.CodeRecords(DS.MySupportSteelCodeULT),
                                                                DS.ProjectInfo, MOD_TimberDesign.TimberCodes(1))
                RES.PultSTRtension(MyN) = AxialCapacityWithPileSTRcode_NH_ULT(SP, -1, MOD_Concrete.ConcreteCodes(DS.ConcCodeIndex),
                                                                SteelCodes.CodeRecords(DS.MySupportSteelCodeULT),
                                                                DS.ProjectInfo, MOD_TimberDesign.TimberCodes(1))
                If HA.UseMobAxialForSTRcheckAxial Then
                    MyXL.Add_SimpleText("Preliminary structural pile capacities will be calculated next:")
                    MyXL.Add_SimpleText("Final structural capacities and stress checks to be determined from mobilized axial forces along pile at end.")
                End If
                ' A non-negative PileSTRcode uses the building code's allowable stress factor;
                ' otherwise an FS on ultimate code capacities is used.
                If HA.PileSTRcode >= 0 Then
                    MyXL.Add_SimpleText("Allowable stress factor selected according to building code: " & BuildingCodeTables.Standards(HA.PileSTRcode).CodeName)
                    RES.PallSTR(MyN) = AxialCapacityWithPileSTRcode_NH(SP, MyN, p, BuildingCodeTables.Standards(HA.PileSTRcode), DS.ProjectInfo, MyXL, False, RES, HA)
                    MyXL.Add_SimpleEqual("P", "DES.CAP.STR.1", Math.Round(RES.PallSTR(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), DS.ProjectInfo.UnitF)
                    RES.PallSTRtension(MyN) = AxialCapacityWithPileSTRcode_NH(SP, MyN, -1, BuildingCodeTables.Standards(HA.PileSTRcode), DS.ProjectInfo, MyXL, False, RES, HA)
                Else
                    Dim FS_STR As Double = 1.0
                    ' The default FS is the inverse of the allowable ratio, so AllSTR 0.6 gives
                    ' 1.667. The stage's tieback FS replaces it only when the wall FS is off. The
                    ' wall FS, when on, takes precedence and is used as given rather than
                    ' inverted.
                    FS_STR = 1 / HA.MyTB.AllSTR
                    If DS.Stages(MyN).Use_UserTiebackSTRFS And DS.Stages(MyN).UseWallFS = False Then
                        FS_STR = 1 / DS.Stages(MyN).FS_TiebackSTR
                        MyXL.Add_SimpleEqual("Safety factor for structural design FS", "STR", Math.Round(FS_STR, 3), " with ultimate codes, based on " & GeometryHelpers.GREEK_ALPHA & "= " & Math.Round(DS.Stages(MyN).FS_TiebackSTR, 3))
                    End If
                    If DS.Stages(MyN).UseWallFS = True Then
                        FS_STR = DS.Stages(MyN).FS_STR_Wall
                        MyXL.Add_SimpleEqual("Safety factor for structural design FS", "STR", Math.Round(FS_STR, 3), " used with ultimate codes only")
                    End If
                    RES.PallSTR(MyN) = AxialCapacityWithPileSTRcode_NH_DES(SP, p, MOD_Concrete.ConcreteCodes(DS.ConcCodeIndex), SteelCodes.CodeRecords(DS.SteelCodeIndex), DS.ProjectInfo,
                                                                        MOD_TimberDesign.TimberCodes(DS.ConcCodeUlt), True, FS_STR)
                    MyXL.Add_SimpleEqual(GeometryHelpers.GREEK_ALPHA, "DES.STR", Math.Round(PHI_STR, 3), " design stress factor for structural section.")
                    RES.PallSTRtension(MyN) = AxialCapacityWithPileSTRcode_NH_DES(SP, -1, MOD_Concrete.ConcreteCodes(DS.ConcCodeIndex), SteelCodes.CodeRecords(DS.SteelCodeIndex), DS.ProjectInfo,
                                                                        MOD_TimberDesign.TimberCodes(DS.ConcCodeUlt), True, FS_STR)
                End If
                If HA.UseMobAxialForSTRcheckAxial Then
                    MyXL.Add_SimpleText("End of preliminary structural capacity calculations.")
                End If

                ' Governing capacity is the lower of structural and geotechnical, separately for
                ' allowable, ultimate, compression and tension. Example: PallSTR 500 with PallGEO
                ' 320 gives Pall 320.
                RES.Pall(MyN) = Math.Min(RES.PallSTR(MyN), RES.PallGEO(MyN))
                RES.Pult(MyN) = Math.Min(RES.PultSTR(MyN), RES.PultGEO(MyN))
                RES.PallTension(MyN) = Math.Min(RES.PallSTRtension(MyN), RES.PallGEOtension(MyN))
                RES.PultTension(MyN) = Math.Min(RES.PultSTRtension(MyN), RES.PultGEOtension(MyN))
                ' Marks that this stage has results, so the stored capacities can be read for it.
                RES.ResultsExist(MyN) = True
            Else
                RES.ResultsExist(MyN) = False
            End If

        End Sub

        ''' <summary>
        ''' Stone columns, calculates the capacity of the column
        ''' </summary>
        ''' <param name="MyN"></param>
        ''' <param name="HP"></param>
        ''' <param name="MyB"></param>
        ''' <param name="MySoils"></param>
        ''' <remarks></remarks>
        Public Sub CalculateCapacities_StoneColumn(ByRef P3 As CountryLookup.ProjectModel, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyN As Integer, ByRef HP() As Helical_Anchor, ByRef MyB As BoringHelpers.Boring,
                                ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef MyXL As FormulaFormatting.FractionBuilder, ByRef HA As Helical_Analysis_Settings,
                                ByRef SP As Helical_Pile,
                                ByRef RES As HelicalPileResults,
                                ByRef OptionLimitSVEtoTopOfPile As Boolean,
                           Optional ByRef PRED_Axial As Double = 1.0, Optional ByRef PRED_SIDE As Double = 1.0)

            Dim MyTB As Calculations.Tieback
            Dim SoilsToUseNeg As New SoilCodeDefaults.SoilCodeSet
            ' The stone-column routine follows the same steps as the helical one up to the stress
            ' points, but uses its own tip routine and adds column settlement.
            Dim SC = SoilsToUseNeg
            Dim FS_Side, FS_Bearing As Double
            Dim PHI_DES As Double = 1.0
            Dim iCode As Integer
            Dim Soils_N As EarthPressure.SoilLayer2
            Dim XN As Double
            Dim YN As Double
            Dim GroundUplift As Boolean
            Dim StressNote As String
            Dim MeshN As Integer

            SC.ResetCases(0)
            SP.MyPlates = Nothing

            FS_Bearing = 1.0
            PHI_DES = 1.0
            iCode = DS.Return_UserCodeIndex()
            'support soil conditions/code
            If DS.Stages(MyN).UseMultipleCodes Or DS.Stages(MyN).SoilCode_Use Then
                If PHI_DES <= 0 Then PHI_DES = 1.0
            End If
            Soils_N = New EarthPressure.SoilLayer2
            XN = SP.X - (SP.Lfree + SP.Lfix) * Math.Cos((SP.Angle) * Math.PI / 180)
            YN = SP.Z - (SP.Lfree + SP.Lfix) * Math.Sin((SP.Angle) * Math.PI / 180)
            ' As in the helical routine, the tip soil found here sets the bearing safety factor.
            Soils_N = ModMain.SoilAt_XYZ(MyN, XN, YN, DS, MyB, MySoils, SoilsToUseNeg, True, DS.UseCustomLineMode, False, False, P3)
            GroundUplift = False
            If RES.Fx(MyN) < 0 Then GroundUplift = True
            FS_Side = DS.Return_FS_Shaft(MyN, DS, False, SP.PileInstallMethod, GroundUplift, HA)
            FS_Bearing = DS.Return_FS_Bearing(MyN, DS, SP.PileInstallMethod, Soils_N, HA)

            MyXL.Add_SimpleText("Calculate stone column capacities for stage : " & DS.Stages(MyN).Name)
            MyXL.Add_SimpleEqual("FS", "SHAFT.RESISTANCE", Math.Round(FS_Side, 3), " (preliminary geotechnical)")
            MyXL.Add_SimpleEqual("FS", "BEARING.RESISTANCE", Math.Round(FS_Bearing, 3), " (geotechnical)")
            'use all piles same mesh criteria
            MeshN = 10
            ' Lfix is recomputed from the column length before meshing and written back to SP.
            ' Example: length 8 with Lfree 2 gives Lfix 6. If Lfree exceeds the length, Lfix
            ' becomes 0 and the meshed length is just Lfree.
            SP.Lfix = Math.Max(SP.GetLength() - SP.Lfree, 0.0)
            MeshN = CInt((SP.Lfix + SP.Lfree) / 0.25)
            If DS.ProjectInfo.UnitSystem > 1 Then MeshN = CInt((SP.Lfix + SP.Lfree) / (UnitConvert(0).L / UnitConvert(DS.ProjectInfo.UnitSystem - 1).L))
            MeshN = Math.Min(ModMain.MaxMeshPile, Math.Max(MeshN, ModMain.minmeshPile))
            If DS.userMesh Then MeshN = DS.meshNpilePY
            ' Same precedence as the helical routine: the clamp applies first, then the user mesh,
            ' then the 3D FE mesh.
            If DS.ModelType = 1 Then MeshN = SP.nfFEM '3D FE project uses same mesh for py curves

            If RES.IsActive(MyN) = True Then
                'without a boring record, the bearing method falls back to Meyerhoff/Hansen
                If HA.BearingCapEquation = 2 Or HA.BearingCapEquation = 7 Then
                    If DS.SPTindex < 0 Then
                        MsgBox("SPT Record not defined for design section: " & DS.Name & ", analysis method switched to Meyerhoff/Hansen", vbOKOnly, "DeepEX: Warning")
                        MyXL.Add_SimpleText("SPT Record not defined for design section: " & DS.Name & ", analysis method switched to Meyerhoff/Hansen")
                        ' The fallback method is written into HA, so it carries over to the calls
                        ' that follow.
                        HA.BearingCapEquation = 1
                    End If
                End If
                If HA.BearingCapEquation = 3 Then
                    If DS.CPTindex < 0 Or DS.CPTindex > P3.CptRecords.Count - 1 Or P3.CptRecords.Count = 0 Then
                        MsgBox("CPT Record not defined for design section: " & DS.Name & ", analysis method switched to Meyerhoff/Hansen", vbOKOnly, "DeepEX: Warning")
                        MyXL.Add_SimpleText("CPT Record not defined for design section: " & DS.Name & ", analysis method switched to Meyerhoff/Hansen")
                        HA.BearingCapEquation = 1
                    End If
                End If

                ' Loads the stage code before Cases(0) is read for the non-redundant factor.
                DS.Return_TempUserCode(MyN, iCode, SoilsToUseNeg)

                'nonredundant...
                If SP.IsNotRedundant Then
                    If SoilsToUseNeg.Cases(0).HasAdditionalPHIforNonRedundantPiles Then
                        MyXL.Add_SimpleText("Pile is nonredundant")
                        MyXL.Add_SimpleEqual(GeometryHelpers.GREEK_PHI, "non-redundant", Math.Round(SoilsToUseNeg.Cases(0).PHI_NON_REDUNDANT_PILES, 3), " applied on bearing FS")
                        FS_Bearing *= (1 / SoilsToUseNeg.Cases(0).PHI_NON_REDUNDANT_PILES)
                        MyXL.Add_SimpleEqual("FS", "BEARING.RESISTANCE", Math.Round(FS_Bearing, 3), " (geotechnical)")
                    End If
                End If

                ' The stone-column tip routine takes the same arguments as the helical one,
                ' including the adjusted bearing FS and PRED_Axial.
                SetTipPlate_StrengthsStoneC(P3, MyN, DS.Stages(MyN), MyTB, SP, MyB, DS.Stages(MyN).WaterData, DS.ProjectInfo.UnitSystem, MySoils, SoilsToUseNeg,
                                        DS, FS_Bearing, FS_Side, RES.PallGEO(MyN), DS.UseCustomLineMode, False, HA, RES, PRED_Axial)

                'non of the tension piles have plates
                RES.MyTipPlate.CAPGEOULT_TENS(MyN) = 0.0
                ' Applied after the tip routine, replacing any tension tip capacity for this
                ' stage.
                RES.MyTipPlate.CAPGEO_TENS(MyN) = 0.0

                ' This fills the stress-point entry for the stage that the settlement call below
                ' works on, so it must run first.
                SetAllStressPointsNH(P3, MyN, MyB, MeshN, MySoils, SoilsToUseNeg, DS, HA.UseSoilBonds, DS.UseCustomLineMode, False, StressNote, RES.StressPoints(MyN), FS_Side, FS_Bearing, MyXL, SP, HA, RES, OptionLimitSVEtoTopOfPile, PRED_SIDE, False)
                Dim STATIC_SPH_DIAMETER As Double = 6.0
                ' Default sphere diameter is 6.0. For unit systems above 1 it is three times Pref
                ' of MySoils(1), the second layer in the list, so that list needs at least two
                ' entries.
                If P3.GeneralInfo.UnitSystem > 1 Then STATIC_SPH_DIAMETER = MySoils(1).Pref * 3
                Dim KESTATIC As Double = 0.35

                Dim SCA As New StoneColumnAnalyzer
                ' The _DK routine is the one run, and it works in place on RES.StressPoints(MyN)
                ' with the two constants above.
                Select Case 0
                    Case 0
                        Call SCA.ColumnSettlementForStressPoints_DK(MyN, RES.StressPoints(MyN), DS.ProjectInfo, KESTATIC, STATIC_SPH_DIAMETER, MySoils)
                    Case 1
                        Call SCA.ColumnSettlementForStressPoints(MyN, RES.StressPoints(MyN), DS.ProjectInfo, KESTATIC, STATIC_SPH_DIAMETER, MySoils)
                    Case Else
                End Select

                ' p is +1 for compression and -1 when the stage force Fx is negative.
                Dim p As Integer = 1
                If RES.Fx(MyN) < 0 Then
                    p = -1
                End If

                'structural capacity
                RES.PultSTR(MyN) = AxialCapacityWithPileSTRcode_NH_ULT(SP, p, MOD_Concrete.ConcreteCodes(DS.ConcCodeIndex),
                                                                SteelCodes.CodeRecords(DS.MySupportSteelCodeULT),
                                                                DS.ProjectInfo, MOD_TimberDesign.TimberCodes(1))
                ' The tension ultimate always uses -1.
                RES.PultSTRtension(MyN) = AxialCapacityWithPileSTRcode_NH_ULT(SP, -1, MOD_Concrete.ConcreteCodes(DS.ConcCodeIndex),
                                                                SteelCodes.CodeRecords(DS.MySupportSteelCodeULT),
                                                                DS.ProjectInfo, MOD_TimberDesign.TimberCodes(1))
                If HA.UseMobAxialForSTRcheckAxial Then
                    MyXL.Add_SimpleText("End of preliminary structural capacity calculations.")
                End If

                ' The final capacities are taken from the geotechnical results alone. PallSTR and
                ' PultSTR are set equal to them, replacing the structural ultimate computed above.
                RES.Pall(MyN) = RES.PallGEO(MyN)
                RES.Pult(MyN) = RES.PultGEO(MyN)
                RES.PallSTR(MyN) = RES.PallGEO(MyN)
                RES.PultSTR(MyN) = RES.PultGEO(MyN)
                ' Tension capacity is a fixed 0.1 in every unit system, instead of a calculated
                ' value.
                RES.PallTension(MyN) = 0.1
                RES.PultTension(MyN) = 0.1

                ' Flags results for this stage as in the helical routine.
                RES.ResultsExist(MyN) = True

            Else
                RES.ResultsExist(MyN) = False
            End If

        End Sub

    End Class
End Module
