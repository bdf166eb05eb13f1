' Computes one stage's geotechnical capacities for a pile, in compression and tension. It first
' prepares the stress point through a fixed chain of helpers: basic properties, a bond adjustment
' for drilled-type piles, design shear, then a tip adjustment for plugged open driven piles. Next
' it takes the ultimate shaft friction and reduces it to a design value, either by dividing by a
' factor of safety or, when the AASHTO code set is active, by multiplying by resistance factors.
' Shaft and tip values are summed into plate-mode totals, and the cylinder-mode totals are set
' just above them so the plate mode governs the final minimum. Every result goes into the HRES
' arrays at index MyN, each step is written to MyXL as a report line, and pile self weight is
' optionally added to tension.
Imports HelixPile.MOD_HelicalPileAnalysisSettings
Imports HelixPile.MOD_HelicalPileResults
Imports HelixPile.MOD_XmlResults
Imports System.Text.Json
Imports System.Runtime.CompilerServices
Partial Module MOD_PileSettlementAnalysis

    Partial Public Class PileAnalysisCalculator
        ''' <summary>
        ''' MyN is the index used for every HRES array written here and also for DS.Stages, so it
        ''' must be valid for both. FS_Shaft divides ultimate shaft resistance outside the AASHTO
        ''' path. FS_Bearing is only a fallback for FS_GEO when the design capacity is not positive.
        ''' HP.PileWeight is overwritten as a side effect.
        ''' </summary>
        Public Sub SetAllStressPointsNH(ByRef P3 As CountryLookup.ProjectModel, ByVal MyN As Integer, MyB As BoringHelpers.Boring, ByVal nF As Integer, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef DS As SummaryTableBuilder.DesignSection, ByRef UseSoilBonds As Boolean, ByRef UseCustomLineMode As Boolean, ByRef UseSlopeCodeB As Boolean, ByRef tempECHO As String, ByRef STRP As MOD_HelicalPileResults.StressPoint, FS_Shaft As Double, FS_Bearing As Double, ByRef MyXL As FormulaFormatting.FractionBuilder, ByRef HP As Helical_Pile, ByRef HA As Helical_Analysis_Settings, ByRef HRES As HelicalPileResults, OptionLimitSVEtoTopOfPile As Boolean, Optional ByRef PSIDEREDUCTION As Double = 1, Optional DoNotPassCapacitiesToResults As Boolean = False)
            Dim ShaftFriction As Double
            Dim R_tip_uplift As Double
            Dim PlateShaft As Double
            Dim y As Integer
            Dim PhiShaft_Comp As Double
            Dim PhiTip_Comp As Double
            Dim phi_tension As Double
            Dim x As Double
            Dim YesCalculateCapacities As Boolean
            Dim DebugMode As Integer = 0

            Dim IndividualFailure_Plate_ULT As Double

            'set stress values
            If DS.ModelType = 1 Then
                ' Runs first so STRP holds its basic properties before it is passed to the later
                ' helpers. HP.AnglePlan and P3 are forwarded unchanged.
                SetStressPointBasicProperties(MyN, MyB, nF, DS.ProjectInfo.UnitSystem, MySoils,
                                         tempUserCode, DS, UseSoilBonds, UseCustomLineMode, UseSlopeCodeB, tempECHO, STRP, False, HP, HRES, OptionLimitSVEtoTopOfPile, HP.AnglePlan, P3)
            Else
                SetStressPointBasicProperties(MyN, MyB, nF, DS.ProjectInfo.UnitSystem, MySoils,
                                         tempUserCode, DS, UseSoilBonds, UseCustomLineMode, UseSlopeCodeB, tempECHO, STRP, False, HP, HRES, OptionLimitSVEtoTopOfPile, HP.AnglePlan, P3)
            End If


            'calculate stress point design shear
            If HP.PileInstallMethod = PileInstallMethodType.Cast_in_place_pile_using_hollow_stem_auger Or HP.PileInstallMethod = PileInstallMethodType.Drilled Or HP.PileInstallMethod = PileInstallMethodType.TorqueDown Then
                DrilledPile_AdjustSideForBonds(MyN, MyB, nF, DS.ProjectInfo.UnitSystem, MySoils, tempUserCode, DS, UseSoilBonds, UseCustomLineMode, UseSlopeCodeB, tempECHO, STRP, HA, HP)
            End If
            ' CapProvided is True only for a regular pile that PileCanBePlugged accepts and whose
            ' PileTipPlugCondition is above zero. Every other case, including non-regular geometry
            ' types, leaves it False.
            Dim CapProvided As Boolean = False
            If HP.GeneralType = HelicalPileGeometryType.RegularPile Then
                If PileCanBePlugged(HP) Then
                    If HP.PileTipPlugCondition > 0 Then
                        CapProvided = True
                    Else
                        CapProvided = False
                    End If
                Else
                    CapProvided = False
                End If
            End If


            ' This runs before HRES.MyTipPlate.CAPGEO and CAPGEOULT at index MyN are read below,
            ' so the tip terms in every sum come after this call.
            CalculateStressPointDesignShearNH(P3, MyN, MyB, nF, MySoils, tempUserCode, DS, UseSoilBonds, UseCustomLineMode, UseSlopeCodeB, tempECHO, STRP, MyXL, HP, HA, HRES, OptionLimitSVEtoTopOfPile, CapProvided, YesCalculateCapacities)


            'ALTERNATIVE RESISTANCE in AASHTO method
            If HP.GeneralType = HelicalPileGeometryType.RegularPile Then
                If PileCanBePlugged(HP) Then
                    If HP.PileTipPlugCondition = PileTipPlugConditionType.Plugged Then
                        If HP.PileInstallMethod = PileInstallMethodType.DrivenOpen Then
                            AdjustTipResistanceForDrivenOpenPilesAuto(P3, MyN, MyB, nF, MySoils, tempUserCode, DS, UseSoilBonds,
                                                           UseCustomLineMode, UseSlopeCodeB, tempECHO, STRP, MyXL, HP, HA, HRES, True)
                        End If
                    End If
                End If
            End If


            ' The returned value is the ultimate shaft friction. Every later shaft figure is
            ' derived from it, in both the design and the tension paths.
            ShaftFriction = Return_ShaftGEoNH(DS, STRP, HP)


            'Calculate Friction on stress points
            HRES.FXshaftGEO_ULT(MyN) = ShaftFriction

            'avoid cylinder calculation for tension for stone columns
            If HP.GeneralType = HelicalPileGeometryType.X_StoneColumn Then
                MyXL.Add_SimpleText("Ultimate shaft resistance set to zero for stone columns because soil settles with column in analytical methods.")
                HRES.FXshaftGEO_ULT(MyN) = 0
            End If


            y = Nothing
            PlateShaft = Nothing
            ' Only helical piles get a plate distance. y is 0 at this point, so the first entry of
            ' HP.MyPlates is measured. PlateShaft is later passed to the AASHTO phi lookups.
            If HP.IsHelical Then
                Dim w As Integer = 0
                PlateShaft = StressPointDistanceToHelicalPlate(w, HP.MyPlates(y), STRP)
            End If

            ' Shaft resistance in cylinder mode is fixed at zero, so FXshaftCylinderGEO and its
            ' tension copy are also zero.
            HRES.FXshaftCylinderGEO_ULT(MyN) = 0
            MyXL.Add_SimpleEqual("R", "GEO.SHAFT_PL.ULT", Math.Round(HRES.FXshaftGEO_ULT(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF & " (Shaft resistance for plate mode)")


            If HP.GeneralType = HelicalPileGeometryType.X_StoneColumn Then
                HRES.FXshaftCylinderGEO_ULT(MyN) = 0
            End If

            'cylinder mode, not for regular piles
            If DebugMode Then
                MyXL.Add_SimpleEqual("L", "CYL.1", Math.Round(PlateShaft, 3) & MOD_3D_Project.GeneralInfo.UnitL, " length from tip to top plate for shaft resistance in cylinder mode.")
                MyXL.Add_SimpleEqual("R", "GEO.SHAFT_CYL.ULT", Math.Round(HRES.FXshaftCylinderGEO_ULT(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF & " (Shaft resistance for cylinder mode)")
            End If


            'Cylinder mode
            HRES.FXcylinderGEO_ULT(MyN) = Nothing
            If DebugMode Then
                MyXL.Add_SimpleEqual("R", "GEO.CYL.ULT", Math.Round(HRES.FXcylinderGEO_ULT(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF & " (Cylinder body ultimate geotechnical strength)")


            End If
            HRES.FXcylinderGEO(MyN) = Nothing
            If DebugMode Then
                MyXL.Add_TwoParameterFractionExtended("R", "GEO.CYL.DES", "R", "GEO.CYL.ULT", "", "FS", "SHAFT.GEO", "", Math.Round(HRES.FXcylinderGEO(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF, Math.Round(HRES.FXcylinderGEO_ULT(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), 1, 1, Math.Round(FS_Shaft, 3))
            End If
            ' Cylinder tension resistance is taken equal to the compression design value rather
            ' than computed separately.
            HRES.FXcylinderGEO_Tension(MyN) = HRES.FXcylinderGEO(MyN)

            'PLATE MODE
            HRES.FXshaftGEO(MyN) = HRES.FXshaftGEO_ULT(MyN) / FS_Shaft
            MyXL.Add_TwoParameterFractionExtended("R", "GEO.SHAFT.DES", "R", "GEO.SHAFT.ULT", "", "FS", "SHAFT.GEO", "", Math.Round(HRES.FXshaftGEO(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF, Math.Round(HRES.FXshaftGEO_ULT(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), 1, 1, Math.Round(FS_Shaft, 3))


            'cylinder mode
            HRES.FXshaftCylinderGEO(MyN) = HRES.FXshaftCylinderGEO_ULT(MyN) / FS_Shaft
            If DebugMode Then
                MyXL.Add_TwoParameterFractionExtended("R", "GEO.SHAFT_CYL.DES", "R", "GEO.SHAFT_CYL.ULT", "", "FS", "SHAFT.GEO", "", Math.Round(HRES.FXshaftCylinderGEO(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF, Math.Round(HRES.FXshaftCylinderGEO_ULT(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), 1, 1, Math.Round(FS_Shaft, 3))
            End If

            ' Tension shaft resistance starts as a copy of the compression design value. Only the
            ' AASHTO block below gives it its own factor.
            HRES.FXshaftTensionGEO(MyN) = HRES.FXshaftGEO(MyN)
            HRES.FXshaftCylinderGEOtension(MyN) = HRES.FXshaftCylinderGEO(MyN)


            '===========================================================
            '================================================ QUICK DESIGN
            '===========================================================
            'RESISTANCE
            HRES.FXcylinderMethod(MyN) = HRES.FXcylinderGEO(MyN) + HRES.FXshaftCylinderGEO(MyN) + HRES.MyTipPlate.CAPGEO(MyN)
            HRES.FXcylinderMethod_ULT(MyN) = HRES.FXcylinderGEO_ULT(MyN) + HRES.FXshaftCylinderGEO_ULT(MyN) + HRES.MyTipPlate.CAPGEOULT(MyN)
            HRES.FXcylinderMethod_Tension(MyN) = HRES.FXcylinderGEO(MyN) + HRES.FXshaftCylinderGEOtension(MyN)
            HRES.FXcylinderMethod_Tension_ULT(MyN) = HRES.FXcylinderGEO_ULT(MyN) + HRES.FXshaftCylinderGEO_ULT(MyN)

            MyXL.Add_SimpleText("Calculate tip bearing capacities:")

            ' The compression design total is R_tip_uplift plus the design shaft plus the tip
            ' design capacity. For example, with R_tip_uplift 0, shaft 50 and tip 120, the total
            ' is 170.
            HRES.FXindividualPlate(MyN) = R_tip_uplift + HRES.FXshaftGEO(MyN) + HRES.MyTipPlate.CAPGEO(MyN) 'adds tip bearing capacities
            MyXL.Add_SimpleText("Geotechnical Design capacity for compression:")
            MyXL.Add_TwoParameterAdd("R", "SHAFT.DES", "R", "GEO.SHAFT.DES", "Q", "GEO.TIP.DES", Math.Round(HRES.FXindividualPlate(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.GeneralInfo.UnitF, Math.Round(HRES.FXshaftGEO(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), Math.Round(HRES.MyTipPlate.CAPGEO(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF))


            '===========================================================
            '========================================== ULTIMATE CAPACITIES
            '===========================================================
            'RESISTANCE
            HRES.FXindividualPlate_ULT(MyN) = IndividualFailure_Plate_ULT + HRES.FXshaftGEO_ULT(MyN) + HRES.MyTipPlate.CAPGEOULT(MyN)
            MyXL.Add_SimpleText("Calculate ultimate geotechnical capacity in compression:")
            MyXL.Add_SimpleText("Ultimate capacity for individual failure mode in compression:")
            MyXL.Add_TwoParameterAdd("R", "SHAFT.ULT", "R", "GEO.SHAFT.ULT", "Q", "GEO.TIP.ULT", Math.Round(HRES.FXindividualPlate_ULT(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.GeneralInfo.UnitF, Math.Round(HRES.FXshaftGEO_ULT(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), Math.Round(HRES.MyTipPlate.CAPGEOULT(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF))

            '=====================================================
            '================================ Calculate tension resistance
            '=====================================================
            MyXL.Add_SimpleText("Calculate capacities for individual plate mode in tension:")

            'calculate tension resistance
            MyXL.Add_SimpleText("Calculate design capacity:")
            ' The tension totals leave out the tip bearing capacity. Only R_tip_uplift and shaft
            ' terms are added.
            HRES.FXindividualPlateTension(MyN) = R_tip_uplift + HRES.FXshaftTensionGEO(MyN) 'adds tip bearing capacities
            MyXL.Add_SimpleEqual("R", "SHAFT.DES.TENSION", Math.Round(HRES.FXindividualPlateTension(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF)
            MyXL.Add_SimpleText("Calculate ultimate capacity:")
            HRES.FXindividualPlateTension_ULT(MyN) = IndividualFailure_Plate_ULT + HRES.FXshaftGEO_ULT(MyN)
            MyXL.Add_SimpleEqual("R", "SHAFT.ULT.TENSION", Math.Round(HRES.FXindividualPlateTension_ULT(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF)
            MyXL.Add_SimpleText("Note: Cylinder failure mode not calculated for regular pile types (applies to helical piles)")


            ' Assign cylinder method equal to plate method.
            HRES.FXcylinderMethod(MyN) = HRES.FXindividualPlate(MyN) + 0.001
            HRES.FXcylinderMethod_ULT(MyN) = HRES.FXindividualPlate_ULT(MyN) + 0.001
            HRES.FXcylinderMethod_Tension(MyN) = HRES.FXindividualPlateTension(MyN) + 0.001
            HRES.FXcylinderMethod_Tension_ULT(MyN) = HRES.FXindividualPlateTension_ULT(MyN) + 0.001
            HRES.FXshaftCylinderGEO(MyN) = HRES.FXshaftCylinderGEO(MyN)
            HRES.FXshaftCylinderGEO_ULT(MyN) = HRES.FXshaftCylinderGEO_ULT(MyN)


            ' Both factors default to 1, so outside the AASHTO path they stay neutral. Inside it
            ' they are replaced by ReturnEquivalentPhi_AASHTOtype.
            Dim PhiT, Phi_T_ult As Double
            PhiT = 1
            Phi_T_ult = 1
            ' With the AASHTO code set active, the design shaft values are the ultimate value
            ' times a resistance factor instead of divided by FS_Shaft. For example, an ultimate
            ' of 100 with PhiT 0.45 gives 45. Compression uses PhiT and tension uses Phi_T_ult.
            If tempUserCode.IsActive6 Then
                Dim PileType As Integer = HP.ReturnAASHTOpileType()
                Dim ShaftMethod As Integer = HA.Shaft_Friction_Method
                ReturnEquivalentPhi_AASHTOtype(PhiT, Phi_T_ult, STRP, tempUserCode.Reinforcements(PileType), PileType, ShaftMethod)
                ReturnEquivalentPhi_AASHTOtype(PhiShaft_Comp, PhiTip_Comp, STRP, tempUserCode.Reinforcements(PileType), PileType, ShaftMethod, PlateShaft)
                ReturnEquivalentPhi_AASHTOtype(phi_tension, x, STRP, tempUserCode.Reinforcements(PileType), PileType, ShaftMethod, PlateShaft)
                HRES.FXshaftGEO(MyN) = HRES.FXshaftGEO_ULT(MyN) * PhiT
                HRES.FXshaftTensionGEO(MyN) = HRES.FXshaftGEO_ULT(MyN) * Phi_T_ult

                ' The plate totals are rebuilt from the factored shaft values. The cylinder values
                ' are then reset to stay 0.001 above them, so the plate mode still governs.
                ' FXcylinderMethod_ULT keeps the value set earlier.
                HRES.FXindividualPlate(MyN) = R_tip_uplift + HRES.FXshaftGEO(MyN) + HRES.MyTipPlate.CAPGEO(MyN) 'adds tip bearing capacities
                HRES.FXindividualPlateTension(MyN) = R_tip_uplift + HRES.FXshaftTensionGEO(MyN)

                ' Assign cylinder method equal to plate method.
                HRES.FXcylinderMethod_Tension(MyN) = HRES.FXindividualPlateTension(MyN) + 0.001
                'revise value not to use none at unity FS model. for AFS this changes the values.
                HRES.FXcylinderMethod_Tension_ULT(MyN) = HRES.FXindividualPlateTension_ULT(MyN) + 0.001
                HRES.FXcylinderMethod(MyN) = HRES.FXindividualPlate(MyN) + 0.001
            End If

            ' The governing design and ultimate capacities are the smaller of the two failure
            ' modes. Because of the 0.001 offsets, this is the plate mode in practice.
            HRES.PallGEO(MyN) = Math.Min(HRES.FXindividualPlate(MyN), HRES.FXcylinderMethod(MyN))
            HRES.PallGEOtension(MyN) = Math.Min(HRES.FXindividualPlateTension(MyN), HRES.FXcylinderMethod_Tension(MyN))

            'ULT
            HRES.PultGEO(MyN) = Math.Min(HRES.FXindividualPlate_ULT(MyN), HRES.FXcylinderMethod_ULT(MyN))
            HRES.PultGEOtension(MyN) = Math.Min(HRES.FXindividualPlateTension_ULT(MyN), HRES.FXcylinderMethod_Tension_ULT(MyN))


            ' Both branches report the same four capacities in the same order. Only the wording of
            ' the ultimate lines differs.
            If DebugMode Then
                MyXL.Add_SimpleText("The critical design geotechnical capacity in compression is:")
                MyXL.Add_SimpleEqual("R", "GEO.DES.COMP", Math.Round(HRES.PallGEO(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF)
                MyXL.Add_SimpleText("The critical ultimate geotechnical capacity in compression is: ")
                MyXL.Add_SimpleEqual("R", "GEO.ULT.COMP", Math.Round(HRES.PultGEO(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF)
                MyXL.Add_SimpleText("The critical design geotechnical capacity in tension is determined from:")
                MyXL.Add_SimpleEqual("R", "GEO.DES.TENSION", Math.Round(HRES.PallGEOtension(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF)
                MyXL.Add_SimpleText("The critical ultimate geotechnical capacity in tension is:")
                MyXL.Add_SimpleEqual("R", "GEO.ULT.TENSION", Math.Round(HRES.PultGEOtension(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF)
            Else
                MyXL.Add_SimpleText("The critical design geotechnical capacity in compression is:")
                MyXL.Add_SimpleEqual("R", "GEO.DES.COMP", Math.Round(HRES.PallGEO(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF)
                MyXL.Add_SimpleText("The ultimate design geotechnical capacity in compression is:")
                MyXL.Add_SimpleEqual("R", "GEO.ULT.COMP", Math.Round(HRES.PultGEO(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF)

                MyXL.Add_SimpleText("The critical design geotechnical capacity in tension is:")
                MyXL.Add_SimpleEqual("R", "GEO.DES.TENSION", Math.Round(HRES.PallGEOtension(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF)
                MyXL.Add_SimpleText("The ultimate design geotechnical capacity in tension is:")
                MyXL.Add_SimpleEqual("R", "GEO.ULT.TENSION", Math.Round(HRES.PultGEOtension(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF)
            End If

            ' The reported factor of safety is the ultimate divided by the design capacity. For
            ' example, 340 over 170 gives 2. A zero or negative design capacity would make that
            ' ratio meaningless, so FS_Bearing is used instead.
            If HRES.PallGEO(MyN) > 0 Then
                'default for GEO FS
                HRES.FS_GEO(MyN) = HRES.PultGEO(MyN) / HRES.PallGEO(MyN)
            Else
                HRES.FS_GEO(MyN) = FS_Bearing
            End If

            'PILE WEIGHT ADDITIONAL
            HP.PileWeight = PileWeight_NH(MyN, 0, DS.ProjectInfo, HP, HRES)
            ' Self weight only changes the tension capacities. The compression values and FS_GEO
            ' are already set and are not recomputed afterward.
            If HA.IncludePileWeight > 0 Then

                MyXL.Add_SimpleText("Resistance will also include pile self weight for tension according to user settings")
                ' The weight divisor defaults to FS_Shaft. When the stage uses a soil code or
                ' multiple codes, it becomes the favourable load factor F_LPfavor from the first
                ' code case. With AASHTO active as well, it becomes the minimum dead-load factor
                ' from that case.
                Dim Fsweight = FS_Shaft
                If DS.Stages(MyN).SoilCode_Use = True Or DS.Stages(MyN).UseMultipleCodes = True Then

                    Dim LRFD_phiP = tempUserCode.Cases(0).F_LP
                    Dim LRFD_phiPtens = tempUserCode.Cases(0).F_LPfavor
                    Fsweight = LRFD_phiPtens
                    If tempUserCode.IsActive6 Then
                        Dim AASHTO_Phi_P = tempUserCode.Cases(0).FS_DeadLoad.ValMax
                        Dim AASHTO_Phi_Ten = tempUserCode.Cases(0).FS_DeadLoad.ValMin
                        Fsweight = AASHTO_Phi_Ten

                    End If
                End If

                MyXL.Add_SimpleEqual("PILE", "WEIGHT", Math.Round(HP.PileWeight, DS.ProjectInfo.RoundF), DS.ProjectInfo.UnitF)
                ' The ultimate tension receives the full weight, while the design tension receives
                ' the weight divided by Fsweight. For example, a weight of 10 with Fsweight 2 adds
                ' 5. A Fsweight of zero would give Infinity.
                HRES.PultGEOtension(MyN) += HP.PileWeight
                MyXL.Add_TwoParameterAdd("R", "GEO.ULT.TENSION.W", "R", "GEO.ULT.TENSION", "PILE", "WEIGHT", Math.Round(HRES.PultGEOtension(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF)
                HRES.PallGEOtension(MyN) += HP.PileWeight / Fsweight
                MyXL.Add_TwoParameterAdd("R", "GEO.ALL.TENSION.W", "R", "GEO.ULT.TENSION", Math.Round(1 / Fsweight, 3) & " x PILE", "WEIGHT", Math.Round(HRES.PallGEOtension(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF)

            End If

        End Sub

    End Class

End Module
