' Computes the ultimate geotechnical bearing capacity of one helical plate for one analysis stage
' and writes each step as a formatted line into a calculation report. The single method first
' resolves the soil at the plate and adjusts its strength from nearby samples, SPT or CPT records
' and optional installation effects. It then gets the vertical effective stress and chooses a
' unit-bearing formulation by code. The unit value is multiplied by the plate area. The soil,
' stiffness, strength, Nq, stress and capacity results are stored into the plate's per-stage
' arrays at index MyN, and the force is returned and copied into QT.
Option Strict Off
Partial Module MOD_PileSettlementAnalysis

    Partial Public Class PileAnalysisCalculator

        ''' <summary>
        ''' Returns the plate's ultimate capacity as a force, meaning unit bearing times P.Ah. Most
        ''' parameters are ByRef, but only P, QT and MyXL are written to on purpose. P receives
        ''' soil, modulus, strength and capacity entries at stage index MyN, and MyXL receives the
        ''' report lines in calculation order. OptSetCap chooses which of the compression and
        ''' tension capacity arrays receive the result.
        ''' </summary>
        Public Function CalculatePlateCapGEO_ULT_BearingEquations(ByRef P As MOD_Helical.HelicPlateResults, ByRef MyN As Integer, ByRef ST As StageListHelpers.StageSettings, ByRef GWT As FlowBoundaryHelpers.AnalysisOptions, ByRef MyB As BoringHelpers.Boring, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef DS1 As SummaryTableBuilder.DesignSection, ByRef UseCustomLineMode As Boolean, ByRef SP As MOD_Helical.Helical_Pile, ByRef QT As Double, ByRef MyXL As FormulaFormatting.FractionBuilder, ByRef HA As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef IncludeSuInstallEffects As Boolean, ByVal OptSetCap As Integer, ByRef P3 As CountryLookup.ProjectModel) As Double

            'bearing capacity of the plate from the bearing capacity equations at the plate elevation

            'declare local variables
            Dim a, Nq, Ngamma, gamma_cap, qUnit As Double
            Dim WaterFlag As Integer
            ' These flags record whether SPT data replaced the undrained strength or the friction
            ' angle. When one is set, the later report skips echoing the matching input strength
            ' value.
            Dim is_SPT_Used_4_Su, is_SPT_Used_4_Phi As Boolean
            ' These are output slots filled by the SPT and CPT estimation routines. FRspt is then
            ' passed on to the effective-cohesion routine.
            Dim vv, FRspt, ss, PHIcpt, SUcpt As Double
            Dim AdhesionFlag As Boolean
            Dim Eav As Double
            Dim s As New EarthPressure.SoilLayer2
            Dim c, FR As Double
            Dim qFactor As Double
            Dim convF As Double = 1000, convL As Double = 12, convS As Double
            ' For unit systems 2 and above, the force and length conversion factors come from the
            ' project's general info. Otherwise they keep the defaults of 1000 and 12. Cohesion is
            ' later divided by convF, so this choice sets the scale of c in every equation.
            If DS1.ProjectInfo.UnitSystem >= 2 Then convF = MOD_3D_Project.GeneralInfo.ConvC : convL = MOD_3D_Project.GeneralInfo.ConvLD
            If DS1.ProjectInfo.UnitSystem = 1 Then
                convS = 0.144
            Else
                convS = DS1.ProjectInfo.ConvC
                If DS1.ProjectInfo.UnitSystem = 5 Then convS = convS * 100 ^ 2
            End If

            'find plate effective stress
            Dim ERplate As Double 'Effective stress at the plate
            Dim ERplateWT As Double  'Water pressure at the plate
            Dim ERplateWTEL As Double

            ' The SPT-for-Su flag starts out false and is set only inside the SPT
            ' undrained-strength branch.
            is_SPT_Used_4_Su = False

            'find soil at plate
            s = ModMain.SoilAt_XYZ(MyN, P.X, P.Z, DS1, MyB, MySoils, tempUserCode, False, UseCustomLineMode, False, False, P3)
            ' OCR is replaced by the layer's own value only when a layer index above zero is found
            ' at the plate point.
            If ModMain.LayerAt_XYZ(MyN, P.X, P.Z, DS1.Stages(MyN), MyB, DS1, UseCustomLineMode) > 0 Then s.OCR = ModMain.LayerOCR_At_XYZ(MyN, P.X, P.Z, DS1.Stages(MyN), MyB, DS1, UseCustomLineMode)
            'adjust Su
            If DS1.SuProfileTags.Count > 0 Then 'look for su profiles
                ' The Su averaging applies only when su profiles exist and the plate sits in clay.
                ' Other soils keep the strength returned by the soil lookup.
                If s.SoilType = MODsoils.SoilType.CLAY Then
                    ' D_P is half the plate diameter after ConvDX conversion. The two extra
                    ' samples therefore reach down to one full diameter below the plate.
                    Dim D_P = P.D * DS1.ProjectInfo.ConvDX / 2
                    Dim SL As New List(Of Double)
                    SL.Add(s.Cohesion)
                    ' Pass I1 samples at P.Z - I1 * D_P, and a sample is added only if it is also
                    ' undrained fine-grained. So SL holds the plate value plus up to two more.
                    For I1 = 1 To 2
                        Dim P_El = P.Z - D_P * I1
                        Dim s1 = ModMain.SoilAt_XYZ(MyN, P.X, P_El, DS1, MyB, MySoils, tempUserCode, False, UseCustomLineMode, False, False, P3)

                        If s1.SoilType = MODsoils.SoilType.CLAY Then
                            SL.Add(s1.Cohesion)
                        End If
                    Next
                    ' The average includes the plate value itself. For example, a plate value of
                    ' 50 with one clay sample of 30 gives an average of 40.
                    Dim Avg_SU = List_FindAverage(SL)
                    List_FindMIN(SL)
                    ' Taking the smaller of the average and the plate value means this step can
                    ' only lower Su. With samples {50, 30}, Su becomes 40. With samples {50, 60},
                    ' the average is 55, so Su stays 50.
                    s.Cohesion = Math.Min(Avg_SU, s.Cohesion) 'use minimum of both
                End If
            End If
            ' The water pressure at the plate, the water elevation above the plate's X, and the
            ' effective vertical stress are computed in that order. SVE uses both water results.
            ERplateWT = MODwater.Water_UatXYZ(MyN, DS1, P.X, P.Z, 0, DS1.ProjectInfo)
            ERplateWTEL = MODwater.Water_EL(MyN, P.X, DS1, WaterFlag)
            ERplate = ModMain.SVE(MyN, P.X, P.Z, ERplateWTEL, ERplateWT, MyB, True, DS1.ProjectInfo.UnitSystem, MySoils, DS1, True, UseCustomLineMode, SoilCodeDefaults.Columns(0), False, P3)

            '2. COMPUTE VERTICAL EFFECTIVE STRESS AT PILE PLATE
            MyXL.Add_SimpleEqual("Water table EL", "GWT", Math.Round(ERplateWTEL, 3), MOD_3D_Project.Project3D.GeneralInfo.UnitL)
            MyXL.Add_SimpleEqual("Water pressure u", "", Math.Round(ERplateWT, 3), MOD_3D_Project.Project3D.GeneralInfo.UnitS)
            ' If writing the effective stress line fails, the exception text is shown in a message
            ' box and the calculation goes on.
            Try
                MyXL.Add_SimpleEqual("Effective stress at plate " & GREEK_Sigma, "ve", Math.Round(ERplate, 3), MOD_3D_Project.Project3D.GeneralInfo.UnitS)
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try

            'find average SPT for plate.
            Dim SPTavgPlateTip As Double = 0
            ' A negative SPTindex means no SPT record is chosen, so the SPT average stays 0.
            If DS1.SPTindex >= 0 Then
                Dim y = ModMain.Y_SurfaceGeneral(0, P.X, DS1) : y = y - P.Z 'depth below surface
                ' Depth below the surface is floored at 0, so a plate above the ground line is
                ' sampled at the surface.
                y = Math.Max(y, 0)
                Dim Di = P.D * DS1.ProjectInfo.ConvDX / 2
                ' Three readings are averaged at depth y, y plus half a diameter, and y plus one
                ' diameter. For example, with y = 10 and a diameter of 1, the readings at 10, 10.5
                ' and 11 are summed and then divided by 3.
                SPTavgPlateTip = P3.SptRecords(DS1.SPTindex).GetSPTatDepth(y) + P3.SptRecords(DS1.SPTindex).GetSPTatDepth(y + Di) + P3.SptRecords(DS1.SPTindex).GetSPTatDepth(y + 2 * Di)
                SPTavgPlateTip *= 1 / 3
            End If
            'estimate OCR from SPT
            If (HA.Soil_EstimateOCR_FromSPT And DS1.SPTindex >= 0) AndAlso (s.SoilType = 0 Or s.SoilType = 2 Or s.SoilType = 3) Then
                If P3.SptRecords(DS1.SPTindex).Points IsNot Nothing Then
                    Dim el_at_in = ModMain.Y_SurfaceGeneral(0, P.X, DS1) : el_at_in -= P.Z : el_at_in = (Math.Max(el_at_in, 0)) 'ground elevation minus plate elevation
                    s.OCR = P3.SptRecords(DS1.SPTindex).SetOCRatElevation(el_at_in, s, ERplate, SPTavgPlateTip, ERplate, DS1.ProjectInfo) 'passing average n-spt at plate.
                End If

            End If
            'compute Su from SPT
            Dim is_Clay_drained = False

            If HA.Soil_EstimateSu_FromSPT = True And DS1.SPTindex >= 0 Then
                If s.SoilType = MODsoils.SoilType.CLAY Then
                    ' The stage setting chooses whether the SPT undrained strength is applied. A
                    ' value of 1 always applies it, 0 never does, and 2 follows the soil's
                    ' IsUndrained flag. Any other value leaves the flag false.
                    Select Case DS1.Stages(MyN).UndrainedAnalysis
                        Case Is = 0
                            is_Clay_drained = False
                        Case Is = 1

                            is_Clay_drained = True
                        Case Is = 2

                            is_Clay_drained = s.IsUndrained
                    End Select


                    If is_Clay_drained = True Then
                        Dim el_at = ModMain.Y_SurfaceGeneral(0, P.X, DS1) : el_at -= P.Z : el_at = (Math.Max(el_at, 0)) 'ground elevation minus plate elevation
                        s.Cohesion = P3.SptRecords(DS1.SPTindex).SetUndrainedStrengthAtElevation(el_at, s, ERplate, tempUserCode, MyXL, DS1.ProjectInfo)
                        ' Multiplying by convF puts the SPT value on the same scale as the stored
                        ' cohesion. The division by convF further down then returns the value the
                        ' SPT routine produced.
                        s.Cohesion *= convF
                        is_SPT_Used_4_Su = True
                    End If

                End If
            End If
            'estimate friction angle using N-SPT
            If HA.SoilFrictionFromSPT > 0 And s.SoilType <> MODsoils.SoilType.CLAY And DS1.SPTindex >= 0 Then
                Dim el_at_in = ModMain.Y_SurfaceGeneral(0, P.X, DS1) : el_at_in = el_at_in - P.Z : el_at_in = (Math.Max(el_at_in, 0)) 'ground elevation minus plate elevation
                s.FrictionAngle = P3.SptRecords(DS1.SPTindex).SetFrictionAtElevation(el_at_in, s, ERplate, tempUserCode, HA.SoilFrictionFromSPT, False, DS1.ProjectInfo, MyXL, vv, ss, FRspt, HA.Shaft_Friction_Method)

                ' The effective cohesion is then reset using the SPT-derived friction output FRspt
                ' and the current absolute cohesion.
                SptAnalysis.BoringRecord.SetEffectiveCohesionMudstonesEtc(s, FRspt, DS1.ProjectInfo, tempUserCode, Math.Abs(s.Cohesion))
                is_SPT_Used_4_Phi = True
            End If
            'estimate friction angle and Su from CPT
            If P3.CptRecords.Count > 0 And DS1.CPTindex >= 0 And HA.CPT_EstTipProperties Then
                Dim el_at_in = ModMain.Y_SurfaceGeneral(0, P.X, DS1) : el_at_in -= P.Z : el_at_in = (Math.Max(el_at_in, 0)) 'ground elevation minus plate elevation
                ' The CPT averaging window runs from the plate depth down to two plate diameters
                ' below it, with the diameter converted by ConvDX.
                Dim el_at_Out As Double = el_at_in + P.D * DS1.ProjectInfo.ConvDX * 2
                If HA.SoilFrictionFromSPT > 0 Then
                    If P3.CptRecords(DS1.CPTindex).FindAveragePHI(el_at_in, el_at_Out, PHIcpt, False, tempUserCode, ST.UndrainedAnalysis) Then s.FrictionAngle = PHIcpt
                End If
                If HA.Soil_EstimateSu_FromSPT Then
                    If P3.CptRecords(DS1.CPTindex).FindAverageSU(el_at_in, el_at_Out, SUcpt, tempUserCode, ST.UndrainedAnalysis) Then s.Cohesion = SUcpt
                End If
            End If

            ' An adhesion fraction of 1 means no installation reduction. It changes only in the
            ' installation-effects branch.
            Dim adhesion_fractionBEARING As Double = 1
            Dim distance As Double 'to center of plate
            ' L/d defaults to 10 when the plate diameter is zero, which avoids a division by zero.
            ' Otherwise it is the 3D distance from SP to the plate centre divided by P.D.
            Dim L_over_d As Double = 10 'default
            distance = Math.Sqrt((SP.X - P.X) ^ 2 + (SP.Y - P.Y) ^ 2 + (SP.Z - P.Z) ^ 2)
            If P.D > 0 Then L_over_d = distance / P.D

            ' c is the cohesion scaled by convF and is the strength used in every Nc·c term. For
            ' example, with the default convF, a stored cohesion of 2000 gives c = 2.
            c = s.Cohesion / convF

            'installation effects on Su or c
            If IncludeSuInstallEffects And s.SoilType = MODsoils.SoilType.CLAY Then
                MyXL.Add_SimpleText("Helical pile installation effects considered on bearing capacity for clay soil.")
                MyXL.Add_SimpleText("Effects considered on Su or c with adhesion equations for general pile.")
                ' The installation factor comes from the tieback adhesion routine, using c, L/d,
                ' distance and effective stress.
                adhesion_fractionBEARING = Calculations.Tieback.TB_AdhesionTB(HA.MyTB, c, 2, L_over_d, s, distance, ERplate, -1, AdhesionFlag)
                ' Capping the factor at 1 ensures installation effects can only reduce strength,
                ' never raise it.
                adhesion_fractionBEARING = Math.Min(adhesion_fractionBEARING, 1)
                MyXL.Add_SimpleEqual(GREEK_ALPHA, "Su or c", Math.Round(adhesion_fractionBEARING, 3), " adjustment on Su or c")
                MyXL.Add_SimpleEqual("Su or c", "initial", Math.Round(c, DS1.ProjectInfo.RoundF + 1), DS1.ProjectInfo.UnitS & " initial Su or c")
                ' The factor is applied to the local c, the soil's cohesion and its undrained
                ' shear strength together. This keeps the stored soil record consistent with the
                ' value used in the equations.
                c *= adhesion_fractionBEARING
                s.Cohesion *= adhesion_fractionBEARING
                s.UndrainedShearStrength *= adhesion_fractionBEARING
            End If

            'convert to radians
            FR = s.FrictionAngle * Math.PI / 180


            MyXL.Add_SimpleText("Soil type: " & s.Name)

            ' The strength is reported only when SPT did not supply Su. Clay with a positive
            ' friction angle is labelled drained effective cohesion, and clay with zero friction
            ' is labelled undrained Su.
            If is_SPT_Used_4_Su = False Then
                If s.SoilType <> MODsoils.SoilType.CLAY Then
                    MyXL.Add_SimpleEqual("Effective cohesion c", "", Math.Round(c, MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitS)
                Else
                    If s.FrictionAngle > 0 Then 'drained in plate analysis
                        MyXL.Add_SimpleEqual("Effective cohesion c", "", Math.Round(c, MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitS & " (drained clay)")
                    Else
                        MyXL.Add_SimpleEqual("Undrained shear strength S", "u", Math.Round(c, MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitS & " (undrained clay)")
                    End If
                End If
            End If
            If is_SPT_Used_4_Phi = False Then
                MyXL.Add_SimpleEqual(GREEK_PHI, "", (Math.Round(s.FrictionAngle, 3)), " degrees")
            End If

            'add to pile array
            Try
                ' Storing the adjusted soil for this stage is wrapped so that a failure is ignored
                ' and the calculation continues.
                P.MySL(MyN) = s
            Catch ex As Exception

            End Try

            ' The modulus comes from the soil model at the plate's effective stress. Shear modulus
            ' is G = E / (2(1 + ν)); for example, E = 10000 and ν = 0.3 give G ≈ 3846.
            P.Esoil(MyN) = MODsoils.SoilModel_ReturnE(s, ERplate, False)
            P.Gsoil(MyN) = P.Esoil(MyN) / (2 * (1 + s.PoissonRatio))

            ' Formulation 6 takes the soil's user-entered ultimate bearing pressure directly. This
            ' skips Nq, Nγ, the unit weight and the optional limit on bearing.
            If HA.BearingCapacityFormulation = 6 Then
                'user defined bearing capacity from the soil properties
                a = s.qBearingULT
                MyXL.Add_SimpleEqual("User defined bearing capacity q", "Bearing.ULT", (Math.Round(a, DS1.ProjectInfo.RoundF)), " for soil type " & s.Name)

            Else
                'compute Nq
                Select Case HA.BearingCapEquation
                    Case 0, 3, 8
                        ' Here φ is in degrees. For example, φ = 30 gives 0.5 · 360^(30/54) ≈ 0.5
                        ' · 26.3 ≈ 13.2.
                        Nq = 0.5 * Math.Pow(s.FrictionAngle * 12, s.FrictionAngle / 54) 'Vesic 1974
                        MyXL.Add_TwoParameterMultiplyLastParenthesesPower("N", "q", "0.5", "", "(", "", GREEK_PHI, "", "12)", "", "(" & GREEK_PHI & "/54)", Math.Round(Nq, 3), " (Vesic 1974)")
                    Case 1, 4, 5, 6
                        'Meyerhoff Hansen EQUATION
                        Nq = Math.E ^ (Math.PI * Math.Tan(FR)) * Math.Tan(Math.PI / 4 + FR / 2) ^ 2
                        MyXL.Add_ThreeParameterMergePower("N", "q", "", "", "", "", "", "", "e", "", GREEK_PI & " tan(" & GREEK_PHI & ")", "", "(tan(0.25" & GREEK_PI & " + 0.5 " & GREEK_PHI & "))", "", "2", "", Math.Round(Nq, 3), " Meyerhoff-Hansen equation")
                    Case 10 'IS 2911 2010
                        Nq = Nq_IS_2911_2010_FULL(SP, FR, True, MyXL)

                End Select

                ' qFactor multiplies the overburden term in every formulation below and stays at 1
                ' in this method.
                qFactor = 1
                ' For any soil type other than code 5, an SPT-based modulus replaces the
                ' soil-model value when that option is on.
                If HA.Soil_EstimateE_FromSPT = True And DS1.SPTindex >= 0 Then
                    Dim el_at = ModMain.Y_SurfaceGeneral(0, P.X, DS1) : el_at -= P.Z : el_at = (Math.Max(el_at, 0)) 'ground elevation minus plate elevation
                    If s.SoilType <> 5 Then 'don't alter for rock cases
                        P.Esoil(MyN) = P3.SptRecords(DS1.SPTindex).SetElasticityAtElevation(el_at, s, ERplate, tempUserCode)
                    End If
                End If
                'override E with CPT data
                If P3.CptRecords.Count > 0 And DS1.CPTindex >= 0 And HA.CPT_EstTipProperties = True Then
                    ' The CPT modulus overrides only when the SPT-for-E option is also on. The
                    ' shear modulus is then recomputed so it matches the final E.
                    If HA.Soil_EstimateE_FromSPT = True Then  'only if the user selects the SPT for e
                        Dim el_at_in = ModMain.Y_SurfaceGeneral(0, P.X, DS1) : el_at_in -= P.Z : el_at_in = (Math.Max(el_at_in, 0)) 'ground elevation minus plate elevation
                        Dim el_at_Out As Double = el_at_in + P.D * DS1.ProjectInfo.ConvDX * 2

                        If P3.CptRecords(DS1.CPTindex).FindAverageE(el_at_in, el_at_Out, Eav) Then
                            P.Esoil(MyN) = Eav
                        End If
                    End If
                End If

                P.Gsoil(MyN) = P.Esoil(MyN) / (2 * (1 + s.PoissonRatio))

                ' The optional cap limits σ'v before it enters the equations. The capped value is
                ' also the one stored later in V_SVE.
                If HA.UseLimitingEffectiveStress = True Then
                    ERplate = Math.Min(ERplate, HA.LimitSVE)
                    MyXL.Add_SimpleEqual("Limiting vertical stress defined as: " & GREEK_Sigma, "ve.max", (Math.Round(HA.LimitSVE, 3)), MOD_3D_Project.Project3D.GeneralInfo.UnitS)

                End If

                MyXL.Add_SimpleEqual("Effective stress at plate " & GREEK_Sigma, "ve.calc", Math.Round(ERplate, 3), MOD_3D_Project.Project3D.GeneralInfo.UnitS)

                'compute Ngamma
                Ngamma = (Nq - 1) * Math.Tan(1.4 * FR)

                ' Alternative Nγ forms apply only when this option is on, and each replaces the
                ' default for its equation code. For example, code 0 or 8 at φ = 30° with Nq =
                ' 18.4 gives 2 · 19.4 · 0.577 ≈ 22.4.
                If HA.UseBearingEQ_Ngamma = True Then
                    Select Case HA.BearingCapEquation
                        Case 0, 8
                            Ngamma = 2 * (Nq + 1) * Math.Tan(FR)
                            MyXL.Add_ThreeParameterMerge("N", GREEK_GAMMA, "2 (N", "q", "", "+", "", "1)", "", "", "", "tan(" & GREEK_PHI & ")", "", "", "", Math.Round(Ngamma, 3), " Vesic")
                        Case 4
                            Ngamma = 2 * (Nq - 1) * Math.Tan(FR)
                            MyXL.Add_ThreeParameterMerge("N", GREEK_GAMMA, "2 (N", "q", "", "-", "", "1)", "", "", "", "tan(" & GREEK_PHI & ")", "", "", "", Math.Round(Ngamma, 3), " EC7")
                        Case 5
                            Ngamma = 1.1 * (Nq - 1) * Math.Tan((1.3 * FR))
                            MyXL.Add_ThreeParameterMerge("N", GREEK_GAMMA, "1.1 (N", "q", "", "-", "", "1)", "", "", "", "tan(1.3 " & GREEK_PHI & ")", "", "", "", Math.Round(Ngamma, 3), " Springler-Handy")
                        Case 6
                            Ngamma = 1.5 * (Nq - 1) * Math.Tan(FR)
                            MyXL.Add_ThreeParameterMerge("N", GREEK_GAMMA, "1.5 (N", "q", "", "-", "", "1)", "", "", "", "tan(" & GREEK_PHI & ")", "", "", "", Math.Round(Ngamma, 3), " Brinch-Hansen")
                        Case 10 'IS 2911 2010
                            Ngamma = (Nq - 1) * Math.Tan(FR)
                            MyXL.Add_ThreeParameterMerge("N", GREEK_GAMMA, "1 (N", "q", "", "-", "", "1)", "", "", "", "tan(" & GREEK_PHI & ")", "", "", "", Math.Round(Ngamma, 3), " Most conservative from Terzaghi Peck")

                        Case Else
                            MyXL.Add_ThreeParameterMerge("N", GREEK_GAMMA, "(N", "q", "", "-", "", "1)", "", "", "", "tan(1.4" & GREEK_PHI & ")", "", "", "", Math.Round(Ngamma, 3), " Meyerhoff")
                    End Select

                Else

                    MyXL.Add_ThreeParameterMerge("N", GREEK_GAMMA, "(N", "q", "", "-", "", "1)", "", "", "", "tan(1.4" & GREEK_PHI & ")", "", "", "", Math.Round(Ngamma, 3), " ")

                End If

                ' Above the water table the dry unit weight is used. At or below it, the water
                ' value is subtracted from the total unit weight.
                gamma_cap = s.UnitWeightDry
                If P.Z <= ERplateWTEL Then 'plate below water table
                    gamma_cap = (s.UnitWeightTotal - DS1.Water.Height)
                    MyXL.Add_TwoParameterSubtract(GREEK_GAMMA, "soil", GREEK_GAMMA, "total", GREEK_GAMMA, "water", Math.Round(gamma_cap, 3), MOD_3D_Project.Project3D.GeneralInfo.UnitDS)
                Else
                    MyXL.Add_SimpleEqual(GREEK_GAMMA, "soil", Math.Round(gamma_cap, 3), MOD_3D_Project.Project3D.GeneralInfo.UnitDS & " (moist above water table)")
                End If

                ' Nq is raised to at least 1 so that the (Nq − 1) terms can never go negative. Nγ
                ' has already been computed from the unclamped value.
                Nq = Math.Max(Nq, 1)

                'unit bearing capacity
                Select Case HA.BearingCapacityFormulation
                    Case 0
                        ' Formulation 0 gives 9c + (Nq − 1)σ' + 0.5γDNγ. For example, c = 2, Nq =
                        ' 18.4 and σ' = 1.5 give 18 + 26.1 = 44.1 before the γ term is added. The
                        ' Txt and Subs arrays only build the report line.
                        a = 9 * c + qFactor * (Nq - 1) * ERplate
                        ' The unit weight is converted by ConvG and the diameter by ConvDX, so the
                        ' γ term matches the units of the other terms.
                        gamma_cap *= DS1.ProjectInfo.ConvG
                        Dim qGamma As Double = 0.5 * gamma_cap * P.D * Ngamma * DS1.ProjectInfo.ConvDX
                        a += qGamma
                        Dim Txt(4), Subs(4), Pre(4), Post(4) As String
                        Txt(0) = "9 c + (N"
                        Subs(0) = "q"
                        Txt(1) = "-1)" & GREEK_Sigma
                        Subs(1) = "ve.calc"
                        Txt(2) = "+0.5 " & GREEK_GAMMA
                        Subs(2) = "soil"
                        Txt(3) = "D"
                        Subs(3) = "PL"
                        Txt(4) = "N"
                        Subs(4) = GREEK_GAMMA
                        MyXL.Add_MergeGeneric("q", "ult", Pre, Txt, Subs, Post, Math.Round(a, MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitS & " (General bearing capacity eq)")
                    Case 1
                        ' Formulation 1 uses the full Nq with no −1 and no γ term, giving 9c +
                        ' Nq·σ'.
                        a = 9 * c + qFactor * Nq * ERplate
                        Dim Txt(1), Subs(1), Pre(1), Post(1) As String
                        Txt(0) = "9 c + N"
                        Subs(0) = "q"
                        Txt(1) = GREEK_Sigma
                        Subs(1) = "ve.calc"
                        MyXL.Add_MergeGeneric("q", "ult", Pre, Txt, Subs, Post, Math.Round(a, MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitS & " (General Helicap)")
                    Case 2
                        ' For φ = 0, Nq is set to 0, which overrides the earlier clamp. The result
                        ' reduces to 9c, and this zero is also the value stored in P.nQ.
                        If FR = 0 Then
                            MyXL.Add_SimpleEqual("Set N", "q", 0, " since friction angle " & GREEK_PHI & "= 0 deg")
                            Nq = 0
                        End If
                        a = 9 * c + qFactor * Nq * ERplate
                        Dim Txt(1), Subs(1), Pre(1), Post(1) As String
                        Txt(0) = "9 c + N"
                        Subs(0) = "q"
                        Txt(1) = GREEK_Sigma
                        Subs(1) = "ve.calc"
                        MyXL.Add_MergeGeneric("q", "ult", Pre, Txt, Subs, Post, Math.Round(a, MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitS & " (General Helicap, Perko)")
                    Case 10
                        If FR = 0 Then
                            MyXL.Add_SimpleEqual("Set N", "q", 0, " since friction angle " & GREEK_PHI & "= 0 deg")
                            Nq = 0
                        End If
                        ' This formulation zeroes Nq when φ = 0. The γ term is added only for
                        ' frictional soil, so undrained soil gets just 9c.
                        a = 9 * c + qFactor * Nq * ERplate
                        gamma_cap *= DS1.ProjectInfo.ConvG
                        If FR > 0 Then
                            Dim qGamma As Double = 0.5 * gamma_cap * P.D * Ngamma * DS1.ProjectInfo.ConvDX
                            a += qGamma
                            Dim Txt(4), Subs(4), Pre(4), Post(4) As String
                            Txt(0) = "9 c + (N"
                            Subs(0) = "q"
                            Txt(1) = ")" & GREEK_Sigma
                            Subs(1) = "ve.calc"
                            Txt(2) = "+0.5 " & GREEK_GAMMA
                            Subs(2) = "soil"
                            Txt(3) = "D"
                            Subs(3) = "PL"
                            Txt(4) = "N"
                            Subs(4) = GREEK_GAMMA
                            MyXL.Add_MergeGeneric("q", "ult", Pre, Txt, Subs, Post, Math.Round(a, MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitS & " (IS 2911-2010 code)")
                        Else
                            MyXL.Add_TwoParameterMultiply("q", "ult", "9", "", "c", "", Math.Round(a, MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitS & " (IS 2911-2010 code undrained soils)")
                        End If
                    Case 3
                        If FR = 0 Then
                            MyXL.Add_SimpleEqual("Set N", "q", 0, " since friction angle " & GREEK_PHI & "= 0 deg")
                            Nq = 0
                        End If
                        Dim Nc As Double = 9
                        Dim CFA As New MOD_Pile_CFA.FHWA_CFA_Methods
                        ' L/D is the vertical distance from SP down to the plate, converted by
                        ' ConvLD and divided by the plate diameter, then floored at 0. For
                        ' example, a drop of 10 with ConvLD = 12 and D = 12 gives L/D = 10.
                        Dim LD As Double = Math.Max((SP.Z - P.Z) * MOD_3D_Project.GeneralInfo.ConvLD / P.D, 0)
                        ' Nc comes from the method object using E, c and L/D instead of the fixed
                        ' 9.
                        Nc = CFA.FHWA_Nc(P.Esoil(MyN), c, LD, MOD_3D_Project.Project3D.GeneralInfo)
                        a = Nc * c + qFactor * Nq * ERplate
                        Dim Txt(1), Subs(1), Pre(1), Post(1) As String
                        Txt(0) = Math.Round(Nc, 3) & " c + N"
                        Subs(0) = "q"
                        Txt(1) = GREEK_Sigma
                        Subs(1) = "ve.calc"
                        MyXL.Add_MergeGeneric("q", "ult", Pre, Txt, Subs, Post, Math.Round(a, MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitS & " (FHWA GEC8 - CFA Piles)")
                    Case 4
                        If FR = 0 Then
                            MyXL.Add_SimpleEqual("Set N", "q", 0, " since friction angle " & GREEK_PHI & "= 0 deg")
                            Nq = 0
                        End If
                        Dim Nc As Double = 9
                        Dim Drilled As New MOD_Pile_DRILLED.FHWA_DRILLED_PILE_METHODS
                        ' For soil type 5 with rock method 1, the tip value is the factor times
                        ' the rock compressive strength, and no soil terms are used. Otherwise Nc
                        ' comes from the drilled-pile method.
                        If P.MySL(MyN).SoilType = 5 And HA.DrilledPile_QRockMethod = 1 Then
                            a = HA.DrilledPile_NcrRock * P.MySL(MyN).RockQu
                            MyXL.Add_TwoParameterMultiply("q", "ult", "N", "cr*", "Q", "u.rock", Math.Round(a, MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF & " FHWA-GEC10 for rock based on comp. strength", Math.Round(HA.DrilledPile_NcrRock, 3), Math.Round(P.MySL(MyN).RockQu, 3) & MOD_3D_Project.GeneralInfo.UnitQ)
                        Else
                            Dim LD As Double = Math.Max((SP.Z - P.Z) * MOD_3D_Project.GeneralInfo.ConvLD / P.D, 0)
                            Nc = Drilled.FHWA_Nc(P.Esoil(MyN), c, LD, MOD_3D_Project.Project3D.GeneralInfo)
                            a = Nc * c + qFactor * Nq * ERplate
                            Dim Txt(1), Subs(1), Pre(1), Post(1) As String
                            Txt(0) = Math.Round(Nc, 3) & " c + N"
                            Subs(0) = "q"
                            Txt(1) = GREEK_Sigma
                            Subs(1) = "ve.calc"
                            MyXL.Add_MergeGeneric("q", "ult", Pre, Txt, Subs, Post, Math.Round(a, MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitS & " (FHWA GEC10)")
                        End If
                    Case 7
                        If FR = 0 Then
                            MyXL.Add_SimpleEqual("Set N", "q", 0, " since friction angle " & GREEK_PHI & "= 0 deg")
                            Nq = 0
                        End If
                        Dim Nc As Double = 9
                        Dim Drilled As New MOD_Pile_DRILLED.FHWA_DRILLED_PILE_METHODS
                        If P.MySL(MyN).SoilType = 5 And HA.DrilledPile_QRockMethod = 1 Then
                            a = HA.DrilledPile_NcrRock * P.MySL(MyN).RockQu
                            MyXL.Add_TwoParameterMultiply("q", "ult", "N", "cr*", "Q", "u.rock", Math.Round(a, MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF & " FHWA-GEC10 for rock based on comp. strength", Math.Round(HA.DrilledPile_NcrRock, 3), Math.Round(P.MySL(MyN).RockQu, 3) & MOD_3D_Project.GeneralInfo.UnitQ)
                        Else
                            Dim UseNc As Boolean = True
                            ' SPT-based tip resistance is tried only for frictional soil with an
                            ' SPT record. N is averaged from the plate elevation down to two
                            ' diameters below it.
                            If DS1.SPTindex >= 0 AndAlso P.MySL(MyN).FrictionAngle > 0 Then
                                P.MyNSPT(MyN) = P3.SptRecords(DS1.SPTindex).GetAverageSPTfrom_EL1_To_EL2(MyB, P.Z, P.Z - P.D * 2 * MOD_3D_Project.GeneralInfo.ConvDX)
                                Select Case P.MySL(MyN).SoilType
                                    Case 0, 2, 3, 4
                                        If P.MyNSPT(MyN) > 0 Then
                                            ' N is scaled by hammer efficiency over 60. For
                                            ' example, N = 20 at an efficiency of 75 gives N60 =
                                            ' 25.
                                            Dim N60 As Double = P.MyNSPT(MyN) * P3.SptRecords(DS1.SPTindex).nEfficiency / 60
                                            Dim qTip As Double = Drilled.FHWA_1999_TipResistanceSPT(N60, ERplate, P.MySL(MyN), MOD_3D_Project.Project3D.GeneralInfo)
                                            ' A non-positive tip value is treated as no result, so
                                            ' the Nc equation is kept as the fallback.
                                            If qTip > 0 Then
                                                a = qTip
                                                UseNc = False
                                            End If
                                        End If
                                End Select
                            End If
                            ' The clay tip applies only for soil type codes 1 or 2 with zero
                            ' friction angle. The SPT branch needs φ > 0, so at most one of these
                            ' two overrides can set a.
                            If (P.MySL(MyN).SoilType = 1 Or P.MySL(MyN).SoilType = 2) AndAlso P.MySL(MyN).FrictionAngle = 0 Then
                                Dim LDclay As Double = Math.Max((SP.Z - P.Z) * MOD_3D_Project.GeneralInfo.ConvLD / P.D, 0)
                                Dim qTipClay As Double = Drilled.FHWA_1999_qtipClays(LDclay, P.MySL(MyN).Cohesion, MOD_3D_Project.Project3D.GeneralInfo)
                                If qTipClay > 0 Then
                                    a = qTipClay
                                    UseNc = False
                                End If
                            End If
                            ' If neither the SPT nor the clay tip produced a positive value, the
                            ' Nc·c + Nq·σ' form with the method's Nc is used.
                            If UseNc Then
                                Dim LD As Double = Math.Max((SP.Z - P.Z) * MOD_3D_Project.GeneralInfo.ConvLD / P.D, 0)
                                Nc = Drilled.FHWA_Nc(P.Esoil(MyN), c, LD, MOD_3D_Project.Project3D.GeneralInfo)
                                a = Nc * c + qFactor * Nq * ERplate
                                Dim Txt(1), Subs(1), Pre(1), Post(1) As String
                                Txt(0) = Math.Round(Nc, 3) & " c + N"
                                Subs(0) = "q"
                                Txt(1) = GREEK_Sigma
                                Subs(1) = "ve.calc"
                                MyXL.Add_MergeGeneric("q", "ult", Pre, Txt, Subs, Post, Math.Round(a, MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitS & " (FHWA 1999-O Neil-Reese)")
                            End If
                        End If
                    Case 5
                        ' Formulation 5 sets a = 9c + (Nq − 1)σ'. For soil type codes 0, 2 or 3,
                        ' the depth ratio and the chart coefficients αT and Nq* are written to the
                        ' report, but only when φ is at least 20°.
                        a = 9 * c + qFactor * (Nq - 1) * ERplate
                        If P.MySL(MyN).SoilType = 0 Or P.MySL(MyN).SoilType = 3 Or P.MySL(MyN).SoilType = 2 Then
                            Dim alphaT As Double = 1
                            MyXL.Add_SimpleText("Norlund method used for tip resistance of driven piles (sand or gravel)")
                            Dim PhiMin As Double = 20
                            If P.MySL(MyN).FrictionAngle < PhiMin Then
                                MyXL.Add_SimpleText("Norlund method cannot be used because friction angle is smaller than 20 deg.")
                            Else
                                Dim LB As Double = Math.Max((SP.Z - P.Z) * MOD_3D_Project.GeneralInfo.ConvLD / P.D, 0)
                                MyXL.Add_TwoParameterFraction("Depth to size ratio", "", "L", "", "B", "", Math.Round(LB, 3), " ")
                                Dim Norlund As New MOD_Norlund_Method.NorlundMethod
                                Dim NqStar As Double = CDbl(Norlund.getNc(s.FrictionAngle))
                                alphaT = CDbl(Norlund.getAcoefficient(s.FrictionAngle, SP))
                                MyXL.Add_SimpleEqual(GREEK_ALPHA, "T", Math.Round(alphaT, 3), " from AASHTO LRFD 12: Fig. 10.7.3.8.6f-7")
                                MyXL.Add_SimpleEqual("N", "q*", Math.Round(NqStar, 3), " from AASHTO LRFD 12: Fig. 10.7.3.8.6f-8 (after Hannigan 2006, Bowles 1977)")
                            End If
                        End If
                    Case 8
                        ' D is the plate depth below the ground surface, floored at 0. B is the
                        ' converted plate diameter, and their ratio drives the depth factors.
                        Dim Dpl = ModMain.Y_SurfaceGeneral(0, P.X, DS1) : Dpl -= P.Z : Dpl = Math.Max(Dpl, 0)
                        Dim Bpl As Double = P.D * DS1.ProjectInfo.ConvDX
                        MyXL.Add_SimpleEqual("D", "", Math.Round(Dpl, 3), DS1.ProjectInfo.UnitL & " depth for bearing calculation.")
                        Dim NcB As Double = 5.14
                        If FR > 0 Then
                            ' For φ > 0, the formula uses tan²(45° + φ/2) · e^(π tanφ). At φ = 0
                            ' the constant 5.14 is used instead.
                            NcB = Math.Tan(Math.PI / 4 + FR / 2) ^ 2 * Math.Exp(Math.PI * Math.Tan(FR))
                            MyXL.Add_SimpleEqual("N", "c", "tan(45 + 0.5 " & GREEK_PHI & ")^2 e^(" & GREEK_PI & " tan(" & GREEK_PHI & ")= " & Math.Round(NcB, 3), " ")
                        Else
                            MyXL.Add_SimpleEqual("N", "c", "5.14", " for zero friction angle")
                        End If
                        ' At φ = 0 the tanφ term vanishes, so zqd = 1.
                        Dim zqd As Double = 1 + 2 * Math.Tan(FR) * (1 - Math.Sin(FR)) ^ 2 * Math.Atan(Dpl / Bpl)
                        MyXL.Add_ThreeParameterMerge("z", "qd", "1", "", "", "+", "", "2 tan(" & GREEK_PHI & ") [1-sin(" & GREEK_PHI & ")]", "", "2", "", "atan(D/B)", "", "", "", Math.Round(zqd, 3), " depth factor")
                        ' For φ = 0 the zcd form is 1 + 2·atan(D/B)/Nc. For example, D/B = 2 gives
                        ' 1 + 2·1.107/5.14 ≈ 1.43. For φ > 0 it is derived from zqd.
                        Dim zcd As Double = If(FR > 0, zqd - (1 - zqd) / (NcB * Math.Tan(FR)), 1 + 2 * Math.Atan(Dpl / Bpl) / NcB)
                        MyXL.Add_OneParameterMergeTwoParameterFraction("z", "cd", "z", "qd", "-", "1 - z", "qd", "tan(" & GREEK_PHI & ") N", "c", Math.Round(zcd, 3), " cohesion depth factor")
                        MyXL.Add_SimpleEqual("z", "gd", "1", " depth factor for soil density")
                        ' Both shape factors take L = B. This gives zcs = 1 + Nq/Nc and zqs = 1 +
                        ' tanφ.
                        Dim zcs As Double = 1 + Nq / NcB
                        Dim zqs As Double = 1 + Math.Tan(FR)
                        MyXL.Add_OneParameterMergeTwoParameterFraction("z", "cs", "1", "", "+", "B N", "q", "L N", "c", Math.Round(zcs, 3), " shape factor for cohesion L=B")
                        MyXL.Add_OneParameterMergeTwoParameterFraction("z", "qs", "1", "", "+", "B tan(" & GREEK_PHI & ")", "", "L", "", Math.Round(zqs, 3), " shape factor for overburden L=B")
                        ' The cohesion and overburden terms are each multiplied by their depth and
                        ' shape factors. The γ term is then added with a depth factor of 1.
                        a = zcd * zcs * NcB * c + zqd * zqs * (Nq - 1) * ERplate
                        gamma_cap *= DS1.ProjectInfo.ConvG
                        Dim qGamma As Double = 0.5 * gamma_cap * P.D * Ngamma * DS1.ProjectInfo.ConvDX
                        a += qGamma
                        Dim Txt(4), Subs(4), Pre(4), Post(4) As String
                        Txt(0) = "zCD zCS Nc c + zQD zQS(N"
                        Subs(0) = "q"
                        Txt(1) = "-1)" & GREEK_Sigma
                        Subs(1) = "ve.calc"
                        Txt(2) = "+0.5 " & GREEK_GAMMA
                        Subs(2) = "soil"
                        Txt(3) = "D"
                        Subs(3) = "PL"
                        Txt(4) = "N"
                        Subs(4) = GREEK_GAMMA
                        MyXL.Add_MergeGeneric("q", "ult", Pre, Txt, Subs, Post, Math.Round(a, MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitS & " (General eq.)")
                    Case 9
                        If FR = 0 Then
                            MyXL.Add_SimpleEqual("Set N", "q", 0, " since friction angle " & GREEK_PHI & "= 0 deg")
                            Nq = 0
                        End If
                        Dim Nc As Double = 9
                        Dim Drilled As New MOD_Pile_DRILLED.FHWA_DRILLED_PILE_METHODS
                        ' Clay of type code 1 with zero friction angle uses embedment into the
                        ' clay layer at the plate. Rock of type code 5 with rock method 1 uses the
                        ' compressive-strength product, and everything else falls back to the Nc
                        ' equation.
                        If P.MySL(MyN).SoilType = 1 And FR = 0 Then
                            MyXL.Add_SimpleText("Follow CALTRANS 8th 2019 for tip resistance in clays.")
                            Dim Caltrans As New MOD_Pile_DRILLED.FHWA_DRILLED_PILE_METHODS
                            Dim LayerIndex As Integer = SurfaceLineModule.LayerIndexAtEL(MyB, P.Z)
                            ' The layer index is floored at 1. zBase is then the smaller of the
                            ' layer elevation and the ground surface, minus the plate elevation,
                            ' with negative values set to 0.
                            LayerIndex = Math.Max(LayerIndex, 1)
                            Dim ySurface As Double = ModMain.Y_SurfaceGeneral(0, P.X, DS1)
                            Dim zBase As Double = Math.Min(MyB.EL(LayerIndex), ySurface) - P.Z
                            zBase = Math.Max(zBase, 0)
                            MyXL.Add_SimpleEqual("Z", "base", Math.Round(zBase, 3), MOD_3D_Project.Project3D.GeneralInfo.UnitL & " embedment into base clay layer")
                            a = Caltrans.CALTRANS8_Qu_Clays(c, zBase, P.D, MOD_3D_Project.Project3D.GeneralInfo, MyXL)
                        ElseIf P.MySL(MyN).SoilType = 5 And HA.DrilledPile_QRockMethod = 1 Then
                            a = HA.DrilledPile_NcrRock * P.MySL(MyN).RockQu
                            MyXL.Add_TwoParameterMultiply("q", "ult", "N", "cr*", "Q", "u.rock", Math.Round(a, MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF & " FHWA-GEC10 for rock based on comp. strength", Math.Round(HA.DrilledPile_NcrRock, 3), Math.Round(P.MySL(MyN).RockQu, 3) & MOD_3D_Project.GeneralInfo.UnitQ)
                        Else
                            Dim LD As Double = Math.Max((SP.Z - P.Z) * MOD_3D_Project.GeneralInfo.ConvLD / P.D, 0)
                            Nc = Drilled.FHWA_Nc(P.Esoil(MyN), c, LD, MOD_3D_Project.Project3D.GeneralInfo)
                            a = Nc * c + qFactor * Nq * ERplate
                            Dim Txt(1), Subs(1), Pre(1), Post(1) As String
                            Txt(0) = Math.Round(Nc, 3) & " c + N"
                            Subs(0) = "q"
                            Txt(1) = GREEK_Sigma
                            Subs(1) = "ve.calc"
                            MyXL.Add_MergeGeneric("q", "ult", Pre, Txt, Subs, Post, Math.Round(a, MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitS & " (FHWA GEC10)")
                        End If
                End Select

                'optional limit on bearing capacity
                If HA.OptionLimitBearingDgamma AndAlso s.SoilType <> MODsoils.SoilType.CLAY Then
                    Dim qMax As Double = gamma_cap * HA.LimitFactorBearingDgamma * (Nq - 1) * P.D / convL
                    MyXL.Add_SimpleText("User has selected To limit bearing capacity according To:")
                    MyXL.Add_ThreeParameterMerge("q", "max", GREEK_GAMMA, "soil", "", "", "", HA.LimitFactorBearingDgamma & "(N", "q", "", "", "-1) D", "PL", "", "", Math.Round(qMax, 3), MOD_3D_Project.Project3D.GeneralInfo.UnitS)
                    a = Math.Min(a, qMax)
                    MyXL.Add_SimpleEqual("q", "ult", Math.Round(a, 3), MOD_3D_Project.Project3D.GeneralInfo.UnitS)
                End If
            End If

            'ultimate plate capacity
            qUnit = a
            a *= P.Ah
            MyXL.Add_TwoParameterMultiply("Q", "ult", "q", "ult", "A", "pl", Math.Round(a, 3), MOD_3D_Project.Project3D.GeneralInfo.UnitF, Math.Round(qUnit, 3) & MOD_3D_Project.GeneralInfo.UnitS, Math.Round(P.Ah, 3) & MOD_3D_Project.GeneralInfo.UnitL & "2")
            ' Per-stage results are written at index MyN. They are φ in degrees rounded to 3
            ' places, the scaled c, the final Nq and the possibly capped σ'v.
            P.PHI(MyN) = Math.Round(FR * 180 / Math.PI, 3)
            P.c(MyN) = c
            P.nQ(MyN) = Nq
            P.V_SVE(MyN) = ERplate

            ' With equation code 8 and rock type 5, a non-negative rock tip value replaces the
            ' force. A negative return is read as no result and leaves a unchanged. The values
            ' already stored above are not changed.
            If HA.BearingCapEquation = 8 Then
                If P.MySL(MyN).SoilType = 5 Then
                    Dim qRock As Double = MOD_TexasDotPiles.TXDOTpileCap.Fb_RockSalman2024FromQu(P.MySL(MyN), P.MySL(MyN).RQD, P.MySL(MyN).REC, MOD_3D_Project.Project3D.GeneralInfo, MyXL, HA.SalmanDontLimitTCPto2INCH)
                    If qRock >= 0 Then
                        MyXL.Add_SimpleText("Tip resistance set from Salman 2024 based on RQD, REC, MC from soil type dialog properties.")
                        a = qRock * P.Ah
                        MyXL.Add_TwoParameterMultiply("Q", "ult", "q", "ult.Salman24", "A", "pl", Math.Round(a, 3), MOD_3D_Project.Project3D.GeneralInfo.UnitF, Math.Round(qRock, 3) & MOD_3D_Project.GeneralInfo.UnitS, Math.Round(P.Ah, 3) & MOD_3D_Project.GeneralInfo.UnitL & "2")
                    Else
                        MyXL.Add_SimpleText("Tip resistance-Salman 2024 did not produce a result because data is missing or rock type is not applicable.")
                    End If
                Else
                    MyXL.Add_SimpleText("Tip resistance-Salman 2024 not applicable for soil types.")
                End If
            End If

            ' OptSetCap 0 stores the force in both the compression and tension arrays, 1 stores it
            ' in compression only, and −1 in tension only. Any other value stores neither.
            If OptSetCap = 0 Or OptSetCap = 1 Then
                P.CAPGEOULT(MyN) = a
            End If
            If OptSetCap = 0 Or OptSetCap = -1 Then
                P.CAPGEOULT_TENS(MyN) = a
            End If

            ' QT receives the same force that is returned.
            QT = a
            Return a
        End Function

    End Class

End Module
