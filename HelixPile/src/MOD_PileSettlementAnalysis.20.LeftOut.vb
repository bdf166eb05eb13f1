' Computes the ultimate geotechnical compression and tension capacity of one helix plate, the
' plate at index MyN in P, from boring data at the plate's X and Z. Each function reads the soil
' at the plate and the groundwater there, then the effective vertical stress. It then asks the SPT
' record for a bearing pressure over a zone below the plate (compression) and a zone of equal
' height above it (tension). The Texas cone variant then replaces those pressures using the
' selected point-bearing method. Both pressures are scaled by the plate area, written to the
' formula report, and stored in P's per-plate arrays; compression is returned and tension comes
' back through Q1T.
Imports HelixPile.MOD_HelicalPileAnalysisSettings
Imports HelixPile.MOD_SoilCodes

Partial Module MOD_PileSettlementAnalysis

    Partial Public Class PileAnalysisCalculator

        ''' <summary>
        ''' GEOTECHNICAL capacity ULTIMATE (line to line mode not implemented yet)
        ''' </summary>
        Function CalculatePlateCapGEO_ULT_SPT(ByRef P As HelicPlateResults, ByRef MyN As Integer, ByRef ST As StageListHelpers.StageSettings, ByRef GWT As FlowBoundaryHelpers.AnalysisOptions, ByRef MyB As BoringHelpers.Boring, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef DS1 As SummaryTableBuilder.DesignSection, ByRef UseCustomLineMode As Boolean, ByRef SP As Helical_Pile, ByRef SPTrec As SptAnalysis.BoringRecord, ByRef SPTbearingAssume As SptAnalysis.SPT_Bearing_Analysis, ByRef Q1T As Double, ByRef MyXL As FormulaFormatting.FractionBuilder, ByRef MyDES As String, ByRef HA As Helical_Analysis_Settings, ByRef P3 As CountryLookup.ProjectModel) As Double
            ' Q1T carries the tension capacity back to the caller, so it is reset first and is
            ' zero on any path that does not set it.
            Q1T = 0.0#
            Dim MySl As New EarthPressure.SoilLayer2
            Dim c As Double
            Dim fr As Double
            ' Cohesion is divided by conv; with the English default, a layer cohesion of 2000 is
            ' stored as 2.0.
            Dim conv As Double = 1000 'initialize as English units
            If DS1.ProjectInfo.UnitSystem >= 2 Then
                conv = MOD_3D_Project.GeneralInfo.ConvC
                Dim UnitL As String = MOD_3D_Project.GeneralInfo.UnitL '"m" or "ft"

            End If

            ' The layer found at the plate elevation supplies the cohesion and friction angle that
            ' are saved for reporting.
            MySl = ModMain.SoilAt_XYZ(MyN, P.X, P.Z, DS1, MyB, MySoils, tempUserCode, False, UseCustomLineMode, False, False, P3)
            c = MySl.Cohesion / conv
            ' Kept in radians here and converted back to degrees, rounded to 3 places, when stored
            ' in P.PHI.
            fr = MySl.FrictionAngle * Math.PI / 180
            Try
                ' The layer must be stored in P.MySL(MyN) before the EurRatio assignment further
                ' down, which writes into this stored object.
                P.MySL(MyN) = MySl  'save soil layer data
            Catch ex As Exception
            End Try

            ' Pore pressure at the plate and the water elevation h are both inputs to the
            ' effective-stress call below.
            Dim gamma_w_ft As Double = MODwater.Water_UatXYZ(MyN, DS1, P.X, P.Z, 0, DS1.ProjectInfo)
            Dim el_ft As Integer
            Dim h As Double = MODwater.Water_EL(MyN, P.X, DS1, el_ft)

            'just integrate 2x because SAL,SCH leave the C-phi. assumption the same
            Dim Leff_tens As Double
            ' Influence height is two plate diameters, or 1.5 for a helical pile; e.g. D*ConvDX =
            ' 1.0 on a helical pile gives Leff_tens = 1.5.
            Dim Leff As Double = 2.0#
            If SP.IsHelical Then Leff = 1.5#
            Leff_tens = P.D * DS1.ProjectInfo.ConvDX * Leff


            ' Effective vertical stress at the plate; it only feeds the reference nQ value and the
            ' positive-stress guard further down.
            Dim sigma_v_ksf As Double =
                ModMain.SVE(MyN, P.X, P.Z, h, gamma_w_ft, MyB, True, DS1.ProjectInfo.UnitSystem, MySoils, DS1,
                    True, UseCustomLineMode, SoilCodeDefaults.Columns(0), False, P3)

            MyXL.Add_SimpleText("For compression: Examine SPT blow counts from El. " & Math.Round(P.Z, 3) & MOD_3D_Project.GeneralInfo.UnitL & " to El. " & Math.Round(P.Z - Leff_tens, 3) &
                MOD_3D_Project.GeneralInfo.UnitL)
            Dim Esoil As Double
            Dim UnitWT_PCF As Double
            Dim DEsoil As Double
            ' A positive height makes the routine scan downward from P.Z; with Z = 100 and
            ' Leff_tens = 1.5 the report shows El. 100 to El. 98.5.
            Dim SPTqa_comp_STD As Double = SPTrec.GetLowBearingPressure(MyN, DS1, ST, MyB, MySoils, tempUserCode, SPTbearingAssume, P.Z, P.X, 2.0#, Leff_tens,
                                                                    UseCustomLineMode, True, Esoil, UnitWT_PCF, P.MyNSPT(MyN),
                                                                    MyXL, SP.PileInstallMethod, DEsoil,
                                                                    P3)


            MyXL.Add_SimpleText("For tension: Examine SPT blow counts from El. " & Math.Round(P.Z, 3) & MOD_3D_Project.GeneralInfo.UnitL & " to El. " & Math.Round(P.Z + Leff_tens, 3) &
                MOD_3D_Project.GeneralInfo.UnitL)
            Dim Esoil_tens As Double
            Dim UnitWT_PCF_tens As Double
            ' The negated height scans upward for the tension zone, El. 100 to El. 101.5 in the
            ' same example, and fills the tension blow-count slot.
            Q1T = SPTrec.GetLowBearingPressure(MyN, DS1, ST, MyB, MySoils, tempUserCode, SPTbearingAssume, P.Z, P.X, 2.0#, -Leff_tens,
                                                                        UseCustomLineMode, True, Esoil_tens, UnitWT_PCF_tens, P.MyNSPT_TENS(MyN),
                                                                        MyXL, SP.PileInstallMethod, DEsoil,
                                                                        P3)


            Dim nQ As Double

            ' With zero or negative effective stress both capacities are forced to zero, and nQ
            ' keeps its default of zero.
            If sigma_v_ksf > 0 Then
                ' nQ is reported only; e.g. a pressure of 20 over a stress of 4 gives nQ = 6.
                nQ = SPTqa_comp_STD / sigma_v_ksf + 1

                MyXL.Add_OneParameterMergeTwoParameterFraction("N", "q", "1", "", "+", "q", "comp", GREEK_Sigma, "ve", Math.Round(nQ, 3), " for reference, not used")
            Else
                SPTqa_comp_STD = 0
                Q1T = 0

            End If

            ' Pressures become forces here; a pressure of 6 on a plate area Ah of 0.5 gives 3, and
            ' the stored and returned values are these forces.
            SPTqa_comp_STD *= P.Ah
            Q1T *= P.Ah
            MyXL.Add_TwoParameterMultiply("Q", MyDES & ".ULT.Comp", "q", "comp.ULT", "A", "PL", Math.Round(SPTqa_comp_STD, 3), MOD_3D_Project.Project3D.GeneralInfo.UnitS)
            MyXL.Add_TwoParameterMultiply("Q", MyDES & ".ULT.Tension", "q", "tension.ULT", "A", "PL", Math.Round(Q1T, 3), MOD_3D_Project.Project3D.GeneralInfo.UnitS)


            'save for reporting
            P.Esoil(MyN) = Esoil
            ' Reporting values come from the compression call; the tension call's Esoil and unit
            ' weight are left out.
            P.Gsoil(MyN) = UnitWT_PCF
            P.MySL(MyN).EurRatio = DEsoil
            P.PHI(MyN) = Math.Round(fr * 180 / Math.PI, 3)
            P.c(MyN) = c
            P.nQ(MyN) = nQ
            P.V_SVE(MyN) = sigma_v_ksf
            P.CAPGEOULT(MyN) = SPTqa_comp_STD
            P.CAPGEOULT_TENS(MyN) = Q1T

            ' Only compression is returned; tension is available through Q1T and
            ' P.CAPGEOULT_TENS(MyN).
            Return SPTqa_comp_STD
        End Function
        ''' <summary>
        ''' GEOTECHNICAL capacity ULTIMATE (line to line mode not implemented yet)
        ''' </summary>
        Function CalculatePlateCapGEO_ULT_TexasCone(ByRef P As HelicPlateResults, ByRef MyN As Integer, ByRef ST As StageListHelpers.StageSettings, ByRef GWT As FlowBoundaryHelpers.AnalysisOptions, ByRef MyB As BoringHelpers.Boring, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef DS1 As SummaryTableBuilder.DesignSection, ByRef UseCustomLineMode As Boolean, ByRef SP As Helical_Pile, ByRef SPTrec As SptAnalysis.BoringRecord, ByRef SPTbearingAssume As SptAnalysis.SPT_Bearing_Analysis, ByRef Q1T As Double, ByRef MyXL As FormulaFormatting.FractionBuilder, ByRef MyDES As String, ByRef HA As Helical_Analysis_Settings, ByRef P3 As CountryLookup.ProjectModel) As Double
            ' Same reset as in the SPT routine: tension is reported through Q1T and is zero unless
            ' set below.
            Q1T = 0.0#
            Dim MySl As New EarthPressure.SoilLayer2
            Dim c As Double
            Dim fr As Double
            Dim conv As Double = 1000 'initialize as English units
            If DS1.ProjectInfo.UnitSystem >= 2 Then
                conv = MOD_3D_Project.GeneralInfo.ConvC
                Dim UnitL As String = MOD_3D_Project.GeneralInfo.UnitL '"m" or "ft"

            End If

            ' Soil, water and effective-stress steps match the SPT routine, so both give the same
            ' nQ guard and reporting values for a plate.
            MySl = ModMain.SoilAt_XYZ(MyN, P.X, P.Z, DS1, MyB, MySoils, tempUserCode, False, UseCustomLineMode, False, False, P3)
            c = MySl.Cohesion / conv
            fr = MySl.FrictionAngle * Math.PI / 180
            Try
                P.MySL(MyN) = MySl  'save soil layer data
            Catch ex As Exception
            End Try

            Dim gamma_w_ft As Double = MODwater.Water_UatXYZ(MyN, DS1, P.X, P.Z, 0, DS1.ProjectInfo)
            Dim el_ft As Integer
            Dim h As Double = MODwater.Water_EL(MyN, P.X, DS1, el_ft)

            'just integrate 2x because SAL,SCH leave the C-phi. assumption the same
            Dim Leff_tens As Double
            ' Same influence height as the SPT routine, two diameters or 1.5 for helical piles,
            ' used for both scan directions.
            Dim Leff As Double = 2.0#
            If SP.IsHelical Then Leff = 1.5#
            Leff_tens = P.D * DS1.ProjectInfo.ConvDX * Leff


            Dim sigma_v_ksf As Double =
                ModMain.SVE(MyN, P.X, P.Z, h, gamma_w_ft, MyB, True, DS1.ProjectInfo.UnitSystem, MySoils, DS1,
                    True, UseCustomLineMode, SoilCodeDefaults.Columns(0), False, P3)

            MyXL.Add_SimpleText("For compression: Examine initial SPT blow counts from El. " & Math.Round(P.Z, 3) & MOD_3D_Project.GeneralInfo.UnitL & " to El. " & Math.Round(P.Z - Leff_tens, 3) &
                MOD_3D_Project.GeneralInfo.UnitL)
            Dim Esoil As Double
            Dim UnitWT_PCF As Double
            Dim DEsoil As Double
            ' The SPT result is kept only if no Texas method below matches. The call is still
            ' needed for the modulus, unit weight, report lines, and the blow-count slot
            ' P.MyNSPT(MyN) that the Texas methods read.
            Dim SPTqa_comp_STD As Double = SPTrec.GetLowBearingPressure(MyN, DS1, ST, MyB, MySoils, tempUserCode, SPTbearingAssume, P.Z, P.X, 2.0#, Leff_tens,
                                                                    UseCustomLineMode, True, Esoil, UnitWT_PCF, P.MyNSPT(MyN),
                                                                    MyXL, SP.PileInstallMethod, DEsoil,
                                                                    P3)
            ' Stress conversion factor for one unit in the active unit system, passed to every
            ' Texas point-bearing method.
            Dim convV As Double = ModMain.DetermineUnitConvertorStress(1, DS1.ProjectInfo.UnitSystem)
            ' Replaces the SPT compression pressure with the selected Texas cone method; any other
            ' setting leaves the SPT value in place.
            Select Case HA.TXdotMethod
                Case Texas_Cone_Type.Original_N_TxD
                    SPTqa_comp_STD = MOD_TexasDotPiles.TXDOTpileCap.PointBearing(P.MySL(MyN), P.MyNSPT(MyN), convV, MyXL)
                Case Texas_Cone_Type.Salman
                    ' Depth below the stage-0 ground surface at the plate's X, clamped at zero;
                    ' surface 120 with Z 100 gives 20, and a plate above the surface gives 0.
                    Dim DRS As Double = Math.Max(ModMain.Y_Surface(0, P.X, DS1.Stages(0)) - P.Z, 0.0#)
                    Dim RQD As Double = SPTrec.GetRQDatDepth(DRS)
                    SPTqa_comp_STD = MOD_TexasDotPiles.TXDOTpileCap.PointBearingSalman(P.MySL(MyN), P.MyNSPT(MyN), convV, MyXL, RQD, HA.ForceHardShale)
                Case Texas_Cone_Type.Salman_2024
                    Dim DRS As Double = Math.Max(ModMain.Y_Surface(0, P.X, DS1.Stages(0)) - P.Z, 0.0#)
                    Dim RQD As Double = SPTrec.GetRQDatDepth(DRS)
                    Dim RE As Double = SPTrec.GetRECatDepth(DRS)
                    ' The 2024 method also takes core recovery at that depth plus switches for
                    ' rock strength and the cone penetration limit.
                    SPTqa_comp_STD = MOD_TexasDotPiles.TXDOTpileCap.PointBearingSalman2024(P.MySL(MyN), P.MyNSPT(MyN), convV, MyXL, RQD, RE, HA.SalmanUseRockQU, DS1.ProjectInfo, HA.SalmanDontLimitTCPto2INCH)

            End Select

            MyXL.Add_SimpleText("For tension: Examine SPT blow counts from El. " & Math.Round(P.Z, 3) & MOD_3D_Project.GeneralInfo.UnitL & " to El. " & Math.Round(P.Z + Leff_tens, 3) &
                MOD_3D_Project.GeneralInfo.UnitL)
            Dim Esoil_tens As Double
            Dim UnitWT_PCF_tens As Double
            ' Run for its upward scan and report text, and to fill the tension blow-count slot
            ' that the Texas methods below read.
            Q1T = SPTrec.GetLowBearingPressure(MyN, DS1, ST, MyB, MySoils, tempUserCode, SPTbearingAssume, P.Z, P.X, 2.0#, -Leff_tens,
                                                                        UseCustomLineMode, True, Esoil_tens, UnitWT_PCF_tens, P.MyNSPT_TENS(MyN),
                                                                        MyXL, SP.PileInstallMethod, DEsoil,
                                                                        P3)
            ' Same method choice as compression, but fed the tension blow count from the zone
            ' above the plate.
            Select Case HA.TXdotMethod
                Case Texas_Cone_Type.Original_N_TxD
                    Q1T = MOD_TexasDotPiles.TXDOTpileCap.PointBearing(P.MySL(MyN), P.MyNSPT_TENS(MyN), convV, MyXL)
                Case Texas_Cone_Type.Salman
                    Dim DRS As Double = Math.Max(ModMain.Y_Surface(0, P.X, DS1.Stages(0)) - P.Z, 0.0#)
                    Dim RQD As Double = SPTrec.GetRQDatDepth(DRS)
                    Q1T = MOD_TexasDotPiles.TXDOTpileCap.PointBearingSalman(P.MySL(MyN), P.MyNSPT_TENS(MyN), convV, MyXL, RQD, HA.ForceHardShale)
                Case Texas_Cone_Type.Salman_2024
                    Dim DRS As Double = Math.Max(ModMain.Y_Surface(0, P.X, DS1.Stages(0)) - P.Z, 0.0#)
                    Dim RQD As Double = SPTrec.GetRQDatDepth(DRS)
                    Dim RE As Double = SPTrec.GetRECatDepth(DRS)
                    Q1T = MOD_TexasDotPiles.TXDOTpileCap.PointBearingSalman2024(P.MySL(MyN), P.MyNSPT_TENS(MyN), convV, MyXL, RQD, RE, HA.SalmanUseRockQU, DS1.ProjectInfo, HA.SalmanDontLimitTCPto2INCH)

            End Select

            Dim nQ As Double

            ' Same guard as the SPT routine: non-positive effective stress zeroes both
            ' Texas-derived capacities.
            If sigma_v_ksf > 0 Then
                nQ = SPTqa_comp_STD / sigma_v_ksf + 1

                MyXL.Add_OneParameterMergeTwoParameterFraction("N", "q", "1", "", "+", "q", "comp", GREEK_Sigma, "ve", Math.Round(nQ, 3), " for reference, not used")
            Else
                SPTqa_comp_STD = 0
                Q1T = 0

            End If

            ' Texas pressures are turned into forces with the same plate area Ah before being
            ' reported and stored.
            SPTqa_comp_STD *= P.Ah
            Q1T *= P.Ah
            MyXL.Add_TwoParameterMultiply("Q", MyDES & ".ULT.Comp", "q", "comp.ULT", "A", "PL", Math.Round(SPTqa_comp_STD, 3), MOD_3D_Project.Project3D.GeneralInfo.UnitS)
            MyXL.Add_TwoParameterMultiply("Q", MyDES & ".ULT.Tension", "q", "tension.ULT", "A", "PL", Math.Round(Q1T, 3), MOD_3D_Project.Project3D.GeneralInfo.UnitS)


            'save for reporting
            P.Esoil(MyN) = Esoil
            P.Gsoil(MyN) = UnitWT_PCF
            P.MySL(MyN).EurRatio = DEsoil
            P.PHI(MyN) = Math.Round(fr * 180 / Math.PI, 3)
            P.c(MyN) = c
            P.nQ(MyN) = nQ
            P.V_SVE(MyN) = sigma_v_ksf
            P.CAPGEOULT(MyN) = SPTqa_comp_STD
            P.CAPGEOULT_TENS(MyN) = Q1T

            ' Returns the compression force; the tension force is left in Q1T and
            ' P.CAPGEOULT_TENS(MyN).
            Return SPTqa_comp_STD
        End Function
    End Class
End Module
