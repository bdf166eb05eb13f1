' Computes the unit side resistance along the shaft and along the helix cylinder at every stress
' point of a pile for one analysis stage. Before that, it writes a step-by-step description of the
' equations it uses into a formula builder. The method first documents the chosen multipliers, the
' lateral earth pressure method and the adhesion method. It then makes two passes over the stress
' points: the first finds where the pile first reaches the ground surface, and the second works
' out normal stress, adhesion and interface friction for each point. The results go back into the
' stress point arrays, are then cleared along the free length and, in one limit mode, are capped
' for layers that are not type 5.
Imports HelixPile.ModMain


Partial Module MOD_PileSettlementAnalysis

    Partial Public Class PileAnalysisCalculator


        ''' <summary>
        ''' Fills tf_cylinder, tf_shaft and tf_shaftForTorque of STRP for stage MyN, and can also
        ''' overwrite entries of STRP.c and STRP.fr, so callers see the changed soil strengths after
        ''' the call. All per-point arrays of STRP are read with the bounds of Z, so they must share
        ''' its length.
        ''' </summary>
        Public Sub SetStressPointDesignShearNH(ByRef MyN As Integer, ByRef STRP As HelixPile.MOD_HelicalPileResults.StressPoint, ByRef UseSoilBonds As Boolean, ByRef DS As SummaryTableBuilder.DesignSection, ByRef HA As HelixPile.MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef tempECHO As String, ByRef HS As MOD_Helical.Helical_Anchor, ByRef MyXL As FormulaFormatting.FractionBuilder, ByRef HP As MOD_Helical.Helical_Pile)

            Dim QLimitAdjust, FR As Double

            ' ConvC is only used further down, to convert soil bond values into cohesion when
            ' HA.UseSoilBonds is set on material 1 sections; its final value depends on the unit
            ' system.
            Dim ConvC As Double = 1
            If DS.ProjectInfo.UnitSystem = 1 Then
                ConvC = 1 / DS.ProjectInfo.ConvC
                ConvC = 0.144
            Else
                ConvC = 1 / DS.ProjectInfo.ConvC
                ConvC = DS.ProjectInfo.ConvC
                If DS.ProjectInfo.UnitSystem = 5 Then ConvC = ConvC * (10000)
            End If


            FR = HA.Return_Friction_Factor
            ' Clamping to at most 1 means the echo text is only extended when the factor lowers
            ' resistance, e.g. a factor of 0.85 appends " x FRmult(0.85)".
            FR = Math.Min(FR, 1)
            If FR <> 1 Then tempECHO = tempECHO & " x FRmult(" & Math.Round(FR, 3) & ")"
            Dim LastIndex As Integer

            Dim ES, DTOD As Double
            Dim SinglesOrInitial As Boolean
            ' Every per-point array here, including AvgNormalEffStress, is indexed from 0 to
            ' LastIndex.
            LastIndex = STRP.Z.GetUpperBound(0)
            Dim AvgNormalEffStress(LastIndex) As Double, PileStart As Double
            Dim PileAngle As Double = HP.Angle * Math.PI / 180

            Dim ColA As Integer
            Dim al As Double
            Dim Li As Integer, i As Integer, ADJE As Double, ADJ1 As Double
            Dim FrictionFactor As Double = 1, AdditionalCohesionFactor As Double = 1, AdditionalFrictionFactor As Double = 1
            Dim UsingAdditionalFactors As Boolean
            Dim ONBedRock As Boolean ' Increase Cautosion
            ' This block only writes report text; of the values it shows, only the two multipliers
            ' and the disturbance factor set in the first two If blocks feed the calculation
            ' below.
            With MyXL
                .Add_SimpleText("Basic description of shaft strength calculations, stage: " & MyN)

                If HA.Use_AdditionalMultipliersOnShaft Then
                    AdditionalCohesionFactor = HA.MULT_Shaft_Cohesion
                    AdditionalFrictionFactor = HA.MULT_Shaft_Friction
                    .Add_SimpleText("Additional multipliers are assumed on cohesive and frictional resistance:")
                    .Add_SimpleEqual("M", "mult.C", Math.Round(AdditionalCohesionFactor, 3), " multiplier of cohesion or undrained shear strength")
                    .Add_SimpleEqual("M", "mult." & GREEK_PHI, Math.Round(AdditionalFrictionFactor, 3), " multiplier of frictional resistance")
                    UsingAdditionalFactors = True
                End If
                If HA.UseShaftDisturbanceFactor Then
                    ' Negative disturbance factors are raised to 0. The factor only multiplies the
                    ' cohesive term of tf_shaft, not its frictional term or tf_cylinder.
                    FrictionFactor = Math.Max(HA.ShaftDistrurbanceFactor, 0)
                    .Add_SimpleText("Additional disturbance factor is assumed on shaft resistance:")
                    .Add_SimpleEqual(GREEK_ALPHA, "D.Shaft", Math.Round(FrictionFactor, 3), " additional factor on shaft resistance.")
                End If
                Select Case HA.Shaft_Friction_Method
                    Case 0
                        .Add_SimpleText("Lateral earth stresses determined with Ko approach:")
                        .Add_TwoParameterSubtract("k", "h", "1", "", "sin(" & GREEK_PHI & ")", "", " at-rest earth pressure", "")


                    Case 1
                        .Add_SimpleText("Lateral earth stresses determined with Mitch-Clemence approach:")
                        .Add_TwoParameterLastParenthesesPower("k", "h", "0.09", "", "e", "", "0.08 " & GREEK_PHI, " normal stress", " ")

                End Select
                .Add_SimpleText("Adhesion values determine from cohesion or undrained shear strength with the following method:")
                Select Case HA.MyTB.Adhesion_Mode
                    Case 0
                        .Add_SimpleText("By using a tri-linear approach similar to API, where:")
                        .Add_SimpleEqual(GREEK_ALPHA, "c.factor.1", Math.Round(HA.MyTB.AdhesionAtLimit1, 3), " when c is smaller than c= " & Math.Round(HA.MyTB.Clim1, MOD_3D_Project.Project3D.GeneralInfo.RoundF) & MOD_3D_Project.GeneralInfo().UnitS)
                        .Add_SimpleEqual(GREEK_ALPHA, "c.factor.2", Math.Round(HA.MyTB.AdhesionAtLimit2, 3), " when c is greater than c= " & Math.Round(HA.MyTB.Clim2, MOD_3D_Project.Project3D.GeneralInfo.RoundF) & MOD_3D_Project.GeneralInfo().UnitS)
                        .Add_SimpleText("A linear interpolation is assumed for intermediate values")
                    Case 1
                        .Add_SimpleEqual(GREEK_ALPHA, "c.single", Math.Round(HA.MyTB.Cmult, 3), " single factor for all soil types that have a cohesive component.")

                    Case 2
                        Dim CHyperbolic As Double = 1.12
                        If MOD_3D_Project.GeneralInfo().UnitSystem = 2 Then CHyperbolic = 56.2
                        ' For unit systems above 2 the constant is converted with the ratio of
                        ' section modulus conversion factors of the first and the current unit
                        ' system, and rounded one digit finer than the project rounding.
                        If MOD_3D_Project.GeneralInfo().UnitSystem > 2 Then CHyperbolic = Math.Round(56.2 * UnitConvert(1).SectionModulus / UnitConvert(MOD_3D_Project.GeneralInfo().UnitSystem - 1).SectionModulus, MOD_3D_Project.Project3D.GeneralInfo.RoundF + 1)
                        .Add_SimpleText("Alternative FHWA GEC 4 approach assumed, with hyperbolic method where:")
                        .Add_TwoParameterFraction(GREEK_ALPHA, "c.Hyperbolic", CHyperbolic & MOD_3D_Project.GeneralInfo().UnitS, "", "c or S", "u", " adhesion factor, per FHWA GEC 4", " ")
                        .Add_SimpleText("But maximum factor is limited to 3.5")
                    Case 3
                        .Add_SimpleText("FHWA GEC 8 approach assumed, with alpha between 0.55 and 0.45")

                    Case 4
                        .Add_SimpleText("FHWA GEC 010 (2010) approach assumed, with alpha between 0.55 and 0.45")
                    Case 12
                        .Add_SimpleText("FHWA 1999-O Neil-Reese Drilled piles, with alpha similar to FHWA GEC10")
                    Case 5
                        .Add_SimpleText("AASHTO 2012: Adhesion for clays (consistent with FHWA-NHI 2006)")


                    Case 8
                        .Add_SimpleText("Bowles foundation manual (1997)")
                    Case 10
                        .Add_SimpleText("O Neil-Reise drilled piles (1987)")
                    Case 6
                        .Add_SimpleText("Randolph-Murphy driven piles (1987)")
                    Case 7
                        .Add_SimpleText("Semple-Rigden driven offshore piles (1984)")
                    Case 9
                        .Add_FractionTwoByOne("Sladen " & GREEK_ALPHA, " ", "c", "1", "", "S", "u", "-0.45", GREEK_Sigma, "v.eff", "-0.45", " based on pile type", " ")

                        .Add_SimpleText("c1= 0.2 helicals (estimate), 0.4 drilled, 0.45 drilled-in-disp, 0.5 driven")
                    Case 11
                        .Add_SimpleText("USACE trilinear approach 1.0 to Su=0.5 ksf, and 0.5 beyond Su= 1.5ksf")
                    Case 13
                        .Add_SimpleText("IS 2911 (2010), 1 below Su 40 kPa, hyperbolic reduction same for all pile types")

                End Select

                .Add_SimpleEqual(GREEK_BETA, "", Math.Round(PileAngle * 180 / Math.PI, 2), "degrees, pile angle")
                .Add_TwoParameterMultiply(GREEK_Sigma, "he", "K", "h", GREEK_Sigma, "ve", " lateral confining soil stress", " ")
                .Add_SimpleEqual(GREEK_Sigma, "ve", "Vertical effective soil stress", ": calculated along pile.")
                ' The text mirrors the averaging done per point below, where both stresses are
                ' taken as absolute values.
                .Add_ThreeParameterAdd(GREEK_Sigma, "normal", "0.5 cos(" & GREEK_BETA & ") " & GREEK_Sigma, "ve", "", "+", "0.5 sin(" & GREEK_BETA & ") " & GREEK_Sigma, "he", "", "+", "0.5 " & GREEK_Sigma, "he", "", " average normal stress.", " ")
                .Add_SimpleText("For shaft-to-soil resistance the following general equations are used:")

                If UsingAdditionalFactors Then
                    .Add_ThreeParameterMultiply(GREEK_TAU, "side." & GREEK_PHI, "M", "mult." & GREEK_PHI, GREEK_Sigma, "normal", "tan(" & GREEK_DELTA & " x " & GREEK_PHI & ")", "", " frictional resistance", " ")
                    .Add_ThreeParameterMultiply(GREEK_TAU, "side.c or Su", "M", "mult.C", GREEK_ALPHA, "all effects", " (c or Su)", "", " cohesional resistance", " ")
                Else
                    .Add_TwoParameterMultiply(GREEK_TAU, "side." & GREEK_PHI, GREEK_Sigma, "normal", "tan(" & GREEK_DELTA & " x " & GREEK_PHI & ")", "", " frictional resistance", " ")
                    .Add_TwoParameterMultiply(GREEK_TAU, "side.c or Su", GREEK_ALPHA, "all effects", " (c or Su)", "", " cohesional resistance", " ")
                End If

                .Add_TwoParameterAdd(GREEK_TAU, "total", GREEK_TAU, "side." & GREEK_PHI, GREEK_TAU, "side.c or Su", " total side resistance equation", " ")
                ' The cylinder equations are only printed for helical piles, but tf_cylinder is
                ' computed for every pile in the loop below.
                If HP.IsHelical() Then
                    .Add_SimpleText("Cylinder body strength determine from following approach:")
                    .Add_TwoParameterMultiply(GREEK_TAU, "CYL." & GREEK_PHI, GREEK_Sigma, "normal", "tan(" & GREEK_PHI & ")", "", " frictional resistance", " ")
                    .Add_TwoParameterMultiply(GREEK_TAU, "CYL.c or Su", GREEK_ALPHA, "all effects", " (c or Su)", "", " cohesional resistance", " ")
                    .Add_TwoParameterAdd(GREEK_TAU, "total", GREEK_TAU, "CYL." & GREEK_PHI, GREEK_TAU, "CYL.c or Su", " total side resistance equation along cylinder body", " ")
                End If


            End With


            Dim A2 As Integer

            With STRP


                ' Keeps the distance along the pile of the first point lying at or below the
                ' ground surface at its x position. If no point qualifies, PileStart stays 0, and
                ' ES is then 0 for every point.
                For A2 = 0 To LastIndex
                    ADJ1 = ModMain.Y_SurfaceGeneral(MyN, .x(A2), DS)
                    If .z(A2) <= ADJ1 Then
                        PileSTart = StressPointDistanceFromStart(A2, STRP)
                        Exit For
                    End If
                Next
                For A2 = 0 To LastIndex

                    ' Half of the stress normal to the inclined shaft plus half the horizontal
                    ' stress. For example, SVeff 100 and SHeff 50 on a vertical pile give (100 +
                    ' 0)/2 + 50/2 = 75, while at 90 degrees they give (0 + 50)/2 + 25 = 50.
                    AvgNormalEffStress(A2) = (Math.Abs(.SVeff(A2) * Math.Cos(PileAngle)) + Math.Abs(.SHeff(A2) * Math.Sin(PileAngle))) / 2 + Math.Abs(.SHeff(A2)) / 2

                    ADJE = 1
                    al = 1

                    ADJ1 = StressPointDistanceFromStart(A2, STRP)
                    ' Li becomes the zero-based index of the first segment whose range contains
                    ' the point's distance. If no segment contains it, Li keeps its value from the
                    ' previous point, starting at 0.
                    For i = 1 To HP.Li.Count
                        If HP.Li(i - 1).isWithIn(ADJ1) Then
                            Li = i - 1
                            Exit For
                        End If
                    Next i

                    ' ES is the distance to the first embedded point divided by the shaft diameter
                    ' converted with ConvDX. It is the same PileStart for every point, so it only
                    ' varies with diameter.
                    ES = PileSTart / (.D_Shaft(A2) * DS.ProjectInfo.ConvDX)

                    ' External material 0, 1 and 2 map to adhesion columns 2, 0 and 9. Any other
                    ' material keeps the previous point's ColA, starting at 0.
                    If ModMain.NonHelicalSections(HP.Li(Li).NonHelicalIndex).getExternalMaterial() = 0 Then
                        ColA = 2

                    ElseIf ModMain.NonHelicalSections(HP.Li(Li).NonHelicalIndex).getExternalMaterial() = 1 Then
                        ColA = 0
                    ElseIf ModMain.NonHelicalSections(HP.Li(Li).NonHelicalIndex).getExternalMaterial() = 2 Then
                        ColA = 9
                    End If

                    ' Reset for each point so that the rock substitution below only follows a flag
                    ' set for this point.
                    SinglesOrInitial = False

                    ' set up interface friction
                    If .c(A2) > 0 Or .SL(A2).SoilType = 4 Then

                        ' Adhesion is only looked up where cohesion is positive or the soil type
                        ' is 4. Otherwise ADJE stays 1, and the cohesive term uses c as it stands.
                        ADJE = Calculations.Tieback.TB_AdhesionTB(HA.MyTB, .c(A2), ColA, ES, .SL(A2), ADJ1, .SVeff(A2), HP.PileInstallMethod, SinglesOrInitial)
                        ' The replaced cohesion and zeroed friction angle are written into STRP,
                        ' so they also drive tf_cylinder and remain after the call.
                        If SinglesOrInitial Then ' in case it is rock... than change phi and c...
                            .c(A2) = .SL(A2).RockQu
                            .fr(A2) = 0
                        End If


                    End If
                    ' Installation methods 1, 3 or 5 in soil type 5, with side rock methods 1 or
                    ' 2, mark the point as on bedrock for the material rules below.
                    If (HP.PileInstallMethod = 3 Or HP.PileInstallMethod = 1 Or HP.PileInstallMethod = 5) AndAlso .SL(A2).SoilType = 5 Then

                        Select Case HA.DrilledPile_MethodSideRock

                            Case 1
                                ONBedRock = True
                            Case 2
                                ONBedRock = True
                        End Select

                    End If

                    If ModMain.NonHelicalSections(HP.Li(Li).NonHelicalIndex).getExternalMaterial() = 0 Then

                        ' The percentage becomes a fraction that scales the friction angle before
                        ' its tangent, e.g. DFRP 67 gives 0.67.
                        DTOD = HA.DFRP / 100

                        ' Adhesion modes 4 and 12 apply an extra steel adhesion multiplier for
                        ' material 0.
                        If HA.MyTB.Adhesion_Mode = 4 Or HA.MyTB.Adhesion_Mode = 12 Then ADJE = ADJE * HA.DrilledPile_SteelADH

                        ' For material 0 on bedrock both the frictional and the cohesive terms of
                        ' tf_shaft are removed, while tf_cylinder keeps its frictional term.
                        If ONBedRock Then
                            al = 0
                            ADJE = 0

                        End If

                    ElseIf ModMain.NonHelicalSections(HP.Li(Li).NonHelicalIndex).getExternalMaterial() = 1 Then
                        DTOD = HA.DFRC / 100
                        ' For material 1 on bedrock only friction is removed, and the full
                        ' cohesion, which may be RockQu from above, is kept.
                        If ONBedRock Then
                            al = 0
                            ADJE = 1

                        End If
                        ' With soil bonds, cohesion is replaced by the converted bond clamped at
                        ' 0, and friction is dropped. tf_shaft then equals bond × ConvC ×
                        ' FrictionFactor × AdditionalCohesionFactor.
                        If HA.UseSoilBonds Then
                            al = 0
                            ADJE = 1
                            .c(A2) = Math.Max(.SL(A2).Bond * ConvC, 0.0)

                        End If
                    ElseIf ModMain.NonHelicalSections(HP.Li(Li).NonHelicalIndex).getExternalMaterial() = 2 Then

                        DTOD = HA.DFRC / 100


                    End If

                    ' The cylinder uses the full friction angle while the shaft uses the reduced
                    ' one. For example, 30 degrees with DTOD 0.67 gives tan 30 ≈ 0.577 for the
                    ' cylinder and tan 20.1 ≈ 0.366 for the shaft.
                    Dim TanPhiHelical As Double = Math.Tan((.fr(A2) * Math.PI / 180))
                    Dim SoilFriction1 As Double = Math.Tan((.fr(A2) * Math.PI / 180 * DTOD))
                    ' Methods 4 and 7 set both tangents to 1 for qualifying frictional layers, so
                    ' the frictional term becomes the normal stress times the factors. Method 7
                    ' also needs DS.SPTindex to be at least 0 and soil type 0, 2 or 3.
                    Select Case HA.Shaft_Friction_Method
                        Case 4 ' fhwa micropiles
                            If .SL(A2).FrictionAngle > 0 And .SL(A2).SoilType <> 5 And .SL(A2).SoilType <> 4 And .SL(A2).SoilType <> 5 Then
                                TanPhiHelical = 1
                                SoilFriction1 = 1
                            Else
                            End If

                        Case 7
                            If DS.SPTindex >= 0 Then
                                If .SL(A2).FrictionAngle > 0 AndAlso (.SL(A2).SoilType = 0 Or .SL(A2).SoilType = 2 Or .SL(A2).SoilType = 3) Then
                                    TanPhiHelical = 1
                                    SoilFriction1 = 1
                                End If
                            End If
                        Case Else
                    End Select

                    ' The cylinder resistance ignores FR, al, the additional multipliers and the
                    ' disturbance factor.
                    .tf_cylinder(A2) = AvgNormalEffStress(A2) * TanPhiHelical + .c(A2) * ADJE
                    ' For example, FR 0.8, al 1, multipliers 1, normal stress 75, SoilFriction1
                    ' 0.366 and c 0 give 0.8 × 75 × 0.366 ≈ 21.96.
                    .tf_shaft(A2) = FR * al * AdditionalFrictionFactor * AvgNormalEffStress(A2) * SoilFriction1 + .c(A2) * ADJE * FrictionFactor * AdditionalCohesionFactor
                    ' Copied before the limit step below, so the torque value stays uncapped when
                    ' mode 1 caps tf_shaft.
                    .tf_shaftForTorque(A2) = .tf_shaft(A2)
                Next A2
            End With
            For A2 = 0 To LastIndex

                ' Points closer to the pile start than the free length carry no resistance of any
                ' kind.
                If StressPointDistanceFromPileStart(HP, STRP, A2) < HP.Lfree Then

                    STRP.q(A2) = 0
                    STRP.tf_shaft(A2) = 0
                    STRP.tf_shaftForTorque(A2) = 0
                    STRP.tf_cylinder(A2) = 0
                    STRP.q(A2) = 0
                End If

            Next

            ' In mode 1 a single project-wide limit from the FHWA 1999 sand method caps shaft and
            ' cylinder resistance for every layer that is not soil type 5.
            Select Case HA.LimitShaftResistanceMode
                Case 1 'Micropiles
                    Dim GenInfo As ProjectInfoHelper.ProjectInfo2
                    GenInfo = MOD_3D_Project.GeneralInfo()
                    QLimitAdjust = MOD_Pile_DRILLED.FHWA_DRILLED_PILE_METHODS.FHWA_1999_qsMaxSands(GenInfo)
                    For a2 = 0 To STRP.tf_shaft.GetUpperBound(0)
                        If STRP.SL(a2).SoilType <> 5 Then
                            STRP.tf_shaft(a2) = Math.Min(STRP.tf_shaft(a2), QLimitAdjust)
                            STRP.tf_cylinder(a2) = Math.Min(STRP.tf_cylinder(a2), QLimitAdjust)
                        End If
                    Next
            End Select

        End Sub

    End Class
End Module
