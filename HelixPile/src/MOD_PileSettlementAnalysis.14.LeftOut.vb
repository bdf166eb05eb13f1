' Computes, for one analysis stage, the shaft-to-soil and helix-cylinder side resistance at every
' stress point of a pile, storing the results in the StressPoint arrays. While doing so it writes
' a readable account of the method and its settings into a formula builder.
' SetStressPointDesignShear first prints the description, then computes a normal stress and a
' friction-plus-adhesion value at each point. It then makes several passes that overwrite shaft
' values for grouted or bonded zones, zero the free length and optionally cap values; later passes
' win over earlier ones. AdjustDesignShearForNonRedundantPiles scales the stored results
' afterwards, so it must run after the first method.
Imports HelixPile.MOD_Pile_DEEP_FOUNDATION
Imports DeepExLinkC
Imports DeepExLinkC.LinkVariables

Partial Module MOD_PileSettlementAnalysis

    Partial Public Class PileAnalysisCalculator

        ''' <summary>
        ''' Fills STRP.tf_cylinder, tf_shaft, tf_shaftForTorque and, for pressured or free-length
        ''' points, q in place; tempECHO gets a friction-factor note appended. Every loop runs from
        ''' 0 to the upper bound of STRP.Z, so X, SVeff, SHeff, c, fr, D_Shaft, q and SL must be at
        ''' least that long.
        ''' </summary>
        Sub SetStressPointDesignShear(ByRef MyN As Integer, ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef UseSoilBonds As Boolean, ByRef DS As SummaryTableBuilder.DesignSection, ByRef HA As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef tempECHO As String, ByRef HS As Helical_Anchor, ByRef MyXL As FormulaFormatting.FractionBuilder, ByRef HP As Helical_Pile)

            Dim a As Integer
            Dim UBstr As Integer
            ' cUM converts bond values q and grout pressure into the units of tf_shaft; it ends as
            ' 0.144 for unit system 1, ConvC otherwise, and ConvC x 10000 for unit system 5.
            Dim cUM As Double = 1.0
            If DS.ProjectInfo.UnitSystem = 1 Then
                cUM = 1 / DS.ProjectInfo.ConvC
                cUM = 0.144
            Else
                cUM = 1 / DS.ProjectInfo.ConvC
                cUM = DS.ProjectInfo.ConvC
                If DS.ProjectInfo.UnitSystem = 5 Then

                    cUM *= 10000
                End If
            End If

            Dim PileDist As Double
            ' The friction factor is capped at 1, so it can only reduce friction: 1.2 becomes 1
            ' and prints nothing, while 0.85 appends " x FRmult(0.85)". No lower bound is applied
            ' here.
            Dim FRmult As Double = HA.Return_Friction_Factor
            FRmult = Math.Min(FRmult, 1.0)
            If FRmult <> 1 Then
                tempECHO &= " x FRmult(" & Math.Round(FRmult, 3) & ")" 'Friction factor is applied
            End If
            ' UBstr sets the range of every loop below, and q_norm is sized to match it.
            UBstr = STRP.Z.GetUpperBound(0)
            Dim dl As Double
            Dim q_norm(UBstr) As Double
            Dim q0 As Double,
                DFR As Double,
                Ang As Double,
                dpp As Double
            Dim DSHmult1 As Double, DSHmult2 As Double, DSHmult3 As Double

            ' The angle is held in radians for the Cos/Sin calls in the normal-stress formula and
            ' converted back to degrees only for printing.
            Ang = HP.Angle * Math.PI / 180
            ' Each multiplier starts at 1, so it has no effect unless its setting is enabled
            ' below.
            DSHmult1 = 1.0   'Multiplier on shaft friction
            dpp = 1
            DSHmult2 = 1  'This addresses disturbance of the pile penetrating through the soil...
            DSHmult3 = 1    'Multiplier on shaft cohesion

            With MyXL
                Dim bUsesGroutAdhesion As Boolean
                Dim boolApplyMultipliers As Boolean
                Dim GrDepth As Double
                .Add_SimpleText("Basic description of shaft and cylinder body strength calculations, stage: " & MyN)
                ' bUsesGroutAdhesion is set only when the grout is wider than the pile (strict
                ' greater-than), so only then is the concrete interface friction printed.
                If HP.ShaftIsGrouted = True Then
                    .Add_SimpleEqual("Pile is grouted, grout diameter specified as D", "grout", Math.Round(HP.ShaftGroutDiameter, MOD_3D_Project.Project3D.GeneralInfo.RoundDX), MOD_3D_Project.Project3D.GeneralInfo.UnitD)
                    If HP.ShaftGroutDiameter > HS.Dp Then
                        .Add_SimpleEqual("Pile is grouted externally since grout diameter is greater than pile size D", "pile", Math.Round(HS.Dp, MOD_3D_Project.Project3D.GeneralInfo.RoundDX), MOD_3D_Project.Project3D.GeneralInfo.UnitD)
                        If HP.ShaftGroutLimitLength = True Then
                            .Add_SimpleEqual("Grout column extends from tip of pile to L", "limit.grout", Math.Round(HP.ShaftGrout_Offset, 3), MOD_3D_Project.Project3D.GeneralInfo.UnitL & ", from bottom.")
                        End If
                        bUsesGroutAdhesion = True
                    End If
                End If
                ' These multipliers act only on tf_shaft; the cylinder formula in the main loop
                ' ignores them. boolApplyMultipliers only chooses which form of the equation is
                ' printed.
                If HA.Use_AdditionalMultipliersOnShaft Then
                    DSHmult3 = HA.MULT_Shaft_Cohesion
                    DSHmult1 = HA.MULT_Shaft_Friction
                    .Add_SimpleText("Additional multipliers are assumed on cohesive and frictional resistance:")
                    .Add_SimpleEqual("M", "mult.C", Math.Round(DSHmult3, 3), " multiplier of cohesion or undrained shear strength")
                    .Add_SimpleEqual("M", "mult." & GREEK_PHI, Math.Round(DSHmult1, 3), " multiplier of frictional resistance")
                    boolApplyMultipliers = True
                End If

                If HA.UseShaftDisturbanceFactor = True Then
                    ' Negative factors are clamped to 0. In the main loop this factor multiplies
                    ' only the cohesive term of tf_shaft, not the frictional one.
                    DSHmult2 = Math.Max(HA.ShaftDistrurbanceFactor, 0.0)
                    .Add_SimpleText("Additional disturbance factor is assumed on shaft resistance:")
                    .Add_SimpleEqual(GREEK_ALPHA, "D.Shaft", Math.Round(DSHmult2, 3), " additional factor on shaft resistance.")
                End If

                If bUsesGroutAdhesion = True Then
                    ' DFRC and DFRP are percentages; the loop divides them by 100 and scales the
                    ' friction angle itself, not its tangent.
                    .Add_SimpleEqual(GREEK_DELTA, "grout", Math.Round(HA.DFRC, 2), "% interface friction between soil and concrete.")
                End If
                .Add_SimpleEqual(GREEK_DELTA, "steel", Math.Round(HA.DFRP, 2), "% interface friction between soil and steel.")

                If HA.UseSoilBonds = True And bUsesGroutAdhesion = True Then
                    .Add_SimpleText("Analysis is utilizing bond values (in soil types) for resistance between concrete and soil.")
                End If

                ' Only text is added here; the lateral stress used in the calculation is read from
                ' STRP.SHeff. Any other method value prints nothing.
                Select Case HA.Shaft_Friction_Method
                    Case 0
                        .Add_SimpleText("Lateral earth stresses determined with Ko approach:")
                        .Add_TwoParameterSubtract("k", "h", "1", "", "sin(" & GREEK_PHI & ")", "", " at-rest earth pressure", "")
                    Case 1
                        .Add_SimpleText("Lateral earth stresses determined with Mitch-Clemence approach:")
                        .Add_TwoParameterLastParenthesesPower("k", "h", "0.09", "", "e", "", "0.08 " & GREEK_PHI, " normal stress", " ")
                End Select

                .Add_SimpleText("Adhesion values determine from cohesion or undrained shear strength with the following method:")
                ' This Select only documents the adhesion rule. The factor actually used comes
                ' from TB_AdhesionTB with the same HA.MyTB settings, and modes not listed print
                ' only the heading line.
                Select Case HA.MyTB.Adhesion_Mode
                    Case 0
                        .Add_SimpleText("By using a tri-linear approach similar to API, where:")
                        .Add_SimpleEqual(GREEK_ALPHA, "c.factor.1", Math.Round(HA.MyTB.AdhesionAtLimit1, 3), " when c is smaller than c= " & Math.Round(HA.MyTB.Clim1, MOD_3D_Project.Project3D.GeneralInfo.RoundF) & MOD_3D_Project.GeneralInfo().UnitS)
                        .Add_SimpleEqual(GREEK_ALPHA, "c.factor.2", Math.Round(HA.MyTB.AdhesionAtLimit2, 3), " when c is greater than c= " & Math.Round(HA.MyTB.Clim2, MOD_3D_Project.Project3D.GeneralInfo.RoundF) & MOD_3D_Project.GeneralInfo().UnitS)
                        .Add_SimpleText("A linear interpolation is assumed for intermediate values")
                    Case 1
                        .Add_SimpleEqual(GREEK_ALPHA, "c.single", Math.Round(HA.MyTB.Cmult, 3), " single factor for all soil types that have a cohesive component.")
                    Case 2
                        Dim myFoo As Double = 1.12 '1.12 tons per square feet Imperial unit...
                        If MOD_3D_Project.GeneralInfo().UnitSystem = 2 Then myFoo = 56.2 'kPa adjusts for PSF (from FHWA papers)
                        ' For unit systems above 2, the printed constant is scaled by the ratio of
                        ' SectionModulus conversion factors and rounded to one more digit than
                        ' RoundF. It is display only.
                        If MOD_3D_Project.GeneralInfo().UnitSystem > 2 Then myFoo = Math.Round(56.2 * UnitConvert(1).SectionModulus / UnitConvert(MOD_3D_Project.GeneralInfo().UnitSystem - 1).SectionModulus, MOD_3D_Project.Project3D.GeneralInfo.RoundF + 1)
                        .Add_SimpleText("Alternative FHWA GEC 4 approach assumed, with hyperbolic method where:")
                        .Add_TwoParameterFraction(GREEK_ALPHA, "c.Hyperbolic", myFoo & MOD_3D_Project.GeneralInfo().UnitS, "", "c or S", "u", " adhesion factor, per FHWA GEC 4", " ")
                        .Add_SimpleText("But maximum factor is limited to 3.5")

                    Case 8
                        .Add_SimpleText("Bowles foundation manual (1997)")
                    Case 10
                        .Add_SimpleText("Oneil-Reise drilled piles (1987)")
                    Case 6
                        .Add_SimpleText("Randolph-Murphy driven piles (1987)")
                    Case 7
                        .Add_SimpleText("Semple-Rigden driven offshore piles (1984)")
                    Case 9
                        .Add_FractionTwoByOne("Sladen " & GREEK_ALPHA, " ", "c", "1", "", "S", "u", "-0.45", GREEK_Sigma, "v.eff", "-0.45", " based on pile type", " ")
                        .Add_SimpleText("c1= 0.2 helicals (estimate), 0.4 drilled, 0.45 drilled-in-disp, 0.5 driven")
                    Case 11
                        .Add_SimpleText("USACE trilinear approach 1.0 to Su=0.5 ksf, and 0.5 beyond Su= 1.5ksf")

                End Select
                .Add_SimpleEqual(GREEK_BETA, "", Math.Round(Ang * 180 / Math.PI, 2), "degrees, pile angle")
                .Add_TwoParameterMultiply(GREEK_Sigma, "he", "K", "h", GREEK_Sigma, "ve", " lateral confining soil stress", " ")
                .Add_SimpleEqual(GREEK_Sigma, "ve", "Vertical effective soil stress", ": calculated along pile.")
                .Add_ThreeParameterAdd(GREEK_Sigma, "normal", "0.5 cos(" & GREEK_BETA & ") " & GREEK_Sigma, "ve", "", "+", "0.5 sin(" & GREEK_BETA & ") " & GREEK_Sigma, "he", "", "+", "0.5 " & GREEK_Sigma, "he", "", " average normal stress.", " ")
                .Add_SimpleText("For shaft-to-soil resistance the following general equations are used:")

                If boolApplyMultipliers Then
                    .Add_ThreeParameterMultiply(GREEK_TAU, "side." & GREEK_PHI, "M", "mult." & GREEK_PHI, GREEK_Sigma, "normal", "tan(" & GREEK_DELTA & " x " & GREEK_PHI & ")", "", " frictional resistance", " ")
                    .Add_ThreeParameterMultiply(GREEK_TAU, "side.c or Su", "M", "mult.C", GREEK_ALPHA, "all effects", " (c or Su)", "", " cohesional resistance", " ")
                Else
                    .Add_TwoParameterMultiply(GREEK_TAU, "side." & GREEK_PHI, GREEK_Sigma, "normal", "tan(" & GREEK_DELTA & " x " & GREEK_PHI & ")", "", " frictional resistance", " ")
                    .Add_TwoParameterMultiply(GREEK_TAU, "side.c or Su", GREEK_ALPHA, "all effects", " (c or Su)", "", " cohesional resistance", " ")
                End If

                .Add_TwoParameterAdd(GREEK_TAU, "total", GREEK_TAU, "side." & GREEK_PHI, GREEK_TAU, "side.c or Su", " total side resistance equation", " ")
                .Add_SimpleText("Cylinder body strength determine from following approach:")
                .Add_TwoParameterMultiply(GREEK_TAU, "CYL." & GREEK_PHI, GREEK_Sigma, "normal", "tan(" & GREEK_PHI & ")", "", " frictional resistance", " ")
                .Add_TwoParameterMultiply(GREEK_TAU, "CYL.c or Su", GREEK_ALPHA, "all effects", " (c or Su)", "", " cohesional resistance", " ")
                .Add_TwoParameterAdd(GREEK_TAU, "total", GREEK_TAU, "CYL." & GREEK_PHI, GREEK_TAU, "CYL.c or Su", " total side resistance equation along cylinder body", " ")


                'Note: all types of Stress and Shear calculations routed through 
                'SetStressPointDesignShear. This keeps calcs and changes in one place.
                For a = 0 To UBstr
                    ' Finds the first stress point whose Z is at or below the ground surface at
                    ' its X. GrDepth is that point's distance from the start and stays 0 if no
                    ' point qualifies.
                    dl = ModMain.Y_SurfaceGeneral(MyN, STRP.X(a), DS)
                    If STRP.Z(a) <= dl Then
                        GrDepth = StressPointDistanceFromStart(a, STRP)
                        Exit For
                    End If
                Next

                ' Main pass: the normal stress averages the angle-resolved vertical and horizontal
                ' stresses with the horizontal stress. For SVeff 100, SHeff 50 at 0 degrees: (100
                ' + 0)/2 + 50/2 = 75; at 90 degrees: (0 + 50)/2 + 25 = 50.
                For a = 0 To UBstr
                    q_norm(a) = (Math.Abs(STRP.SVeff(a) * Math.Cos(Ang)) + Math.Abs(STRP.SHeff(a) * Math.Sin(Ang))) / 2 + Math.Abs(STRP.SHeff(a)) / 2
                    q0 = 1
                    ' The embedment ratio uses the same GrDepth at every point; only the shaft
                    ' diameter changes it. It is passed to the adhesion function.
                    dpp = GrDepth / STRP.D_Shaft(a)
                    ' q0 stays 1 when c is not positive, but then the cohesive term c x q0 is zero
                    ' anyway.
                    If STRP.c(a) > 0 Then q0 = Calculations.Tieback.TB_AdhesionTB(HA.MyTB, STRP.c(a), STRP.SVeff(a), dpp, HP.PileInstallMethod)
                    ' The cylinder acts as soil against soil, so it uses the full friction angle,
                    ' with no interface ratio, FRmult or multipliers.
                    STRP.tf_cylinder(a) = q_norm(a) * Math.Tan(STRP.fr(a) * Math.PI / 180) + STRP.c(a) * q0
                    ' DFR choice: an ungrouted pile uses steel friction; a grouted pile uses
                    ' concrete only when the grout is wider than Dp. The checks that follow can
                    ' switch it back to steel or to concrete by depth.
                    If HP.ShaftIsGrouted = False Then
                        DFR = HA.DFRP / 100
                    Else
                        If HP.ShaftGroutDiameter > HS.Dp Then
                            DFR = HA.DFRC / 100
                        Else
                            DFR = HA.DFRP / 100
                        End If
                        If HP.ShaftGroutLimitLength Then
                            PileDist = StressPointDistanceFromPileStart(HP, STRP, a)
                            ' Points farther than Lfix + Lfree - ShaftGrout_Offset lie below the
                            ' grout column. For example, Lfix 10, Lfree 2 and offset 4 give steel
                            ' friction beyond 8.
                            If PileDist > (HP.Lfix + HP.Lfree - HP.ShaftGrout_Offset) Then
                                'Shaft is limited
                                DFR = HA.DFRP / 100
                            End If
                        End If
                        If HS.HasExternalPipe Then
                            PileDist = StressPointDistanceFromPileStart(HP, STRP, a)
                            ' Beyond Lexternal or the grout limit, DFR keeps the value chosen
                            ' above. Within the external pipe, concrete is used only if the grout
                            ' is at least as wide as the pipe.
                            If PileDist > HP.Lexternal Then
                                'Handled near the end of sub
                            ElseIf PileDist >= (HP.Lfix + HP.Lfree - HP.ShaftGrout_Offset) Then
                                'Handled near the end of sub
                            ElseIf HP.ShaftGroutDiameter < HS.ExternalPipe.Dp Then
                                'Grout does not exceed the diameter of the pipe
                                DFR = HA.DFRP / 100
                            Else
                                'Larger grout shaft
                                DFR = HA.DFRC / 100
                            End If
                        End If
                        ' Within Lexternal an external RC section forces concrete friction;
                        ' otherwise DFR is unchanged.
                        If HS.HasExternalRC Then
                            PileDist = StressPointDistanceFromPileStart(HP, STRP, a)
                            If PileDist > HP.Lexternal Then
                                'Handled near the end of sub
                            ElseIf PileDist >= (HP.Lexternal) Then
                                'Handled near the end of sub
                            Else
                                'Larger grout shaft
                                DFR = HA.DFRC / 100
                            End If
                        End If

                    End If
                    'Calculating Shear Side to determine resistance...
                    STRP.tf_shaft(a) = FRmult * DSHmult1 * q_norm(a) * Math.Tan(STRP.fr(a) * Math.PI / 180 * DFR) + STRP.c(a) * q0 * DSHmult2 * DSHmult3
                    ' The copy is taken before the grout overrides below, so bond or pressure
                    ' values never reach tf_shaftForTorque; only the free-length zeroing changes
                    ' it later.
                    STRP.tf_shaftForTorque(a) = STRP.tf_shaft(a) '<- all calculations are assumed the same with torque.
                    If STRP.tf_shaft(a) = 0 Then a = a
                Next a

                'The following changes how shaft friction is estimated for grouted piles.
                'This is used to estimate helical cylinder versus inner pipe resistance...
                If HP.ShaftIsGrouted Then
                    ' Overrides apply only when the grout is at least as wide as Dp, so equal
                    ' diameters still get them even though the concrete friction above needed a
                    ' strictly wider grout.
                    If HS.HasExternalPipe = False Then
                        If HP.ShaftGroutLimitLength = False Then
                            If HS.Dp <= HP.ShaftGroutDiameter Then
                                ' Bond values replace the computed shaft resistance. A pressured
                                ' system runs next and overwrites both q and tf_shaft, so pressure
                                ' wins when both are set.
                                If UseSoilBonds Then
                                    For a = 0 To UBstr
                                        STRP.tf_shaft(a) = STRP.q(a) * cUM
                                    Next a
                                End If
                                If HA.MyTB.IsPressured Then 'Checking for pressured grout system
                                    For a = 0 To UBstr
                                        STRP.q(a) = HA.MyTB.Pressure
                                        STRP.tf_shaft(a) = HA.MyTB.Pressure * cUM
                                    Next a
                                End If

                            End If
                        Else
                            ' With a limited grout length, overrides touch only points within Lfix
                            ' + Lfree - ShaftGrout_Offset.
                            If HS.Dp <= HP.ShaftGroutDiameter Then
                                If UseSoilBonds Then
                                    For a = 0 To UBstr
                                        PileDist = StressPointDistanceFromPileStart(HP, STRP, a)
                                        If PileDist <= (HP.Lfix + HP.Lfree - HP.ShaftGrout_Offset) Then
                                            STRP.tf_shaft(a) = STRP.q(a) * cUM
                                        End If
                                    Next a
                                End If
                                If HA.MyTB.IsPressured Then 'Checking for pressured grout system
                                    For a = 0 To UBstr
                                        PileDist = StressPointDistanceFromPileStart(HP, STRP, a)
                                        If PileDist <= (HP.Lfix + HP.Lfree - HP.ShaftGrout_Offset) Then
                                            STRP.q(a) = HA.MyTB.Pressure
                                            STRP.tf_shaft(a) = HA.MyTB.Pressure * cUM
                                        End If
                                    Next a
                                End If
                            End If
                        End If
                    Else
                        'Includes both inner and outer pipe...
                        If HS.Dp <= HP.ShaftGroutDiameter Then
                            'Helix lies within grouted zone above the inner pipe attachment...
                            dpp = HP.Lfix + HP.Lfree
                            If HP.ShaftGroutLimitLength = True Then  'This limits the zone of grout
                                dpp -= HP.ShaftGrout_Offset
                            End If

                            If UseSoilBonds Then
                                For a = 0 To UBstr
                                    PileDist = StressPointDistanceFromPileStart(HP, STRP, a)
                                    If PileDist <= dpp Then
                                        ' Alongside the external pipe, the bond replaces friction
                                        ' only if the grout is wider than that pipe; below the
                                        ' pipe it always applies.
                                        If PileDist <= HP.Lexternal Then
                                            If HP.ShaftGroutDiameter > HS.ExternalPipe.Dp Then
                                                STRP.tf_shaft(a) = STRP.q(a) * cUM
                                            End If
                                        Else
                                            STRP.tf_shaft(a) = STRP.q(a) * cUM  '<- helix adhesion
                                        End If
                                    End If
                                Next a
                            End If

                            If HA.MyTB.IsPressured Then 'Checking for pressured grout system
                                For a = 0 To UBstr
                                    PileDist = StressPointDistanceFromPileStart(HP, STRP, a)
                                    If PileDist <= dpp Then
                                        ' Same zoning as the bond pass; pressure also replaces q
                                        ' so later steps see the grout pressure as the bond value.
                                        If PileDist <= HP.Lexternal Then
                                            If HP.ShaftGroutDiameter > HS.ExternalPipe.Dp Then
                                                STRP.q(a) = HA.MyTB.Pressure
                                                STRP.tf_shaft(a) = HA.MyTB.Pressure * cUM
                                            End If
                                        Else
                                            STRP.q(a) = HA.MyTB.Pressure
                                            STRP.tf_shaft(a) = HA.MyTB.Pressure * cUM
                                        End If
                                    End If
                                Next a
                            End If
                        End If
                    End If
                End If

                ' Exit For stops at the first point at or beyond Lexternal, which relies on stress
                ' points being ordered by increasing distance from the pile start.
                If HS.HasExternalRC And UseSoilBonds Then
                    For a = 0 To UBstr
                        PileDist = StressPointDistanceFromPileStart(HP, STRP, a)
                        If PileDist < HP.Lexternal Then
                            STRP.tf_shaft(a) = STRP.q(a) * cUM
                        Else
                            Exit For
                        End If
                    Next a
                End If

                'The segement is pulled from above since it cannot generate negative resistance
                For a = 0 To UBstr
                    PileDist = StressPointDistanceFromPileStart(HP, STRP, a)
                    If PileDist < HP.Lfree Then
                        STRP.q(a) = 0
                        STRP.tf_shaft(a) = 0
                        STRP.tf_shaftForTorque(a) = 0
                        STRP.tf_cylinder(a) = 0
                        STRP.q(a) = 0
                    End If
                Next a

                ' Mode 1 caps both shaft and cylinder resistance at the FHWA maximum for sands, in
                ' project units, skipping points whose soil type is 5. Any other mode applies no
                ' cap.
                Select Case HA.LimitShaftResistanceMode
                    Case 1
                        'Limit is based on FHWA figures provide in Figure 10-1 and 10-4 of GEC 4
                        Dim UK As Double = MOD_Pile_DRILLED.FHWA_DRILLED_PILE_METHODS.FHWA_1999_qsMaxSands(MOD_3D_Project.GeneralInfo())
                        Dim tempValue As Double

                        For kl = 0 To STRP.tf_shaft.GetUpperBound(0)
                            If STRP.SL(kl).SoilType <> 5 Then
                                'Assumed soil type V is rock
                                tempValue = Math.Min(STRP.tf_shaft(kl), UK)
                                STRP.tf_shaft(kl) = tempValue
                                tempValue = Math.Min(STRP.tf_cylinder(kl), UK)
                                STRP.tf_cylinder(kl) = tempValue
                            End If
                        Next

                    Case Else
                        'default is no limit...
                End Select

            End With
        End Sub
        ''' <summary>
        ''' Runs only when the pile is flagged non-redundant and the first code case enables the
        ''' extra factor; other cases in Cases are not consulted. Only tf_shaft and tf_cylinder are
        ''' scaled, not q or tf_shaftForTorque. Because it multiplies stored results, calling it
        ''' twice applies the factor twice. With a factor of 0.8, a tf_shaft of 28.8 becomes 23.04.
        ''' </summary>
        Sub AdjustDesignShearForNonRedundantPiles(ByRef MyN As Integer, ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef HP As Helical_Pile, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef MyXL As FormulaFormatting.FractionBuilder)
            If HP.IsNotRedundant = False Then Exit Sub
            If tempUserCode.Cases(0).HasAdditionalPHIforNonRedundantPiles = False Then Exit Sub

            Dim PHImult As Double = tempUserCode.Cases(0).PHI_NON_REDUNDANT_PILES
            With MyXL
                .Add_SimpleEqual(GREEK_PHI, "non-redundant", Math.Round(PHImult, 3), " applied on top of other factors for nonredundant pile.")
            End With

            ' The loop bound comes from tf_shaft, so tf_cylinder must be at least as long.
            For I = 0 To STRP.tf_shaft.GetUpperBound(0)
                STRP.tf_shaft(I) *= PHImult
                STRP.tf_cylinder(I) *= PHImult
            Next I
        End Sub

    End Class
End Module
