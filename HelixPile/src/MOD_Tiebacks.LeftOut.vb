' Models a tieback section (strands or bar in a free length, plus a grouted fixed length) and
' computes its capacities and response. The constructor fills defaults from the last concrete and
' rebar entries and from design section 0's steel codes, then TiebackFmax turns strand area and
' yield into Fmax and Fall; RecheckTiebackCapacity repeats that for the module-level Tiebacks
' array. Tieback_CAPG integrates ultimate shaft resistance over nF equal elements of the fixed
' length, using TB_Adhesion for the cohesive part. Tieback_R builds node resistances with tf_R and
' iterates a load-transfer model to find the force at a given head displacement. The shared
' TB_AdhesionTB overloads between them cover every Adhesion_Mode constant, and WriteToXML and
' ReadFromXML round-trip the fields by element name.
Partial Module MOD_Tiebacks
    ''' <summary>
    ''' One tieback definition, looked up by supports through Tiebacks(MyTB.Index) in Tieback_R.
    ''' Fields are public and mutable. Fmax and Fall are derived from Afree, Fy and the steel codes,
    ''' so they must be recomputed (TiebackFmax or RecheckTiebackCapacity) whenever those inputs
    ''' change.
    ''' </summary>
    Public Class Tieback
        Public Name As String
        Public StrandColor As Color
        Public FixColor As Color
        ''' <summary>
        ''' Structural capacities from TiebackFmax: Fmax uses the ultimate steel-code factor and
        ''' Fall uses AllSTR. PrintTiebacks prints them as Pu STR and Pa STR, rounded to one place.
        ''' </summary>
        Public Fmax As Double
        Public Fall As Double
        ''' <summary>
        ''' User-entered geotechnical capacities; PrintTiebacks shows them only while UserGeoCap is
        ''' True and prints N/A otherwise.
        ''' </summary>
        Public FmaxGEO As Double
        Public FallGEO As Double
        Public FSgeo As Double
        Public UserGeoCap As Boolean
        ''' <summary>
        ''' While IsPressured is set, Tieback_CAPG ignores soil strength for Type 0 supports and
        ''' takes the bond as Pressure acting over the fixed-length perimeter; the constructor's
        ''' default Pressure is 10.
        ''' </summary>
        Public IsPressured As Boolean
        Public Pressure As Double
        Public Efree As Double
        ''' <summary>
        ''' Afree is Nstrands times Astrand only in the constructor; ReadFromXML and later edits do
        ''' not recompute it.
        ''' </summary>
        Public Nstrands As Double
        Public Dstrand As Double
        ''' <summary>
        ''' Inner diameter used with Dstrand to get the pipe wall in Tieback_SetSxxZxxIxx; a value
        ''' of 0 gives a wall of Dstrand/2.
        ''' </summary>
        Public Dinternal As Double
        Public Astrand As Double
        Public Fy As Double
        Public Afree As Double
        ''' <summary>
        ''' Dfix drives three things: the bond perimeter in Tieback_CAPG, the transfer diameter in
        ''' Tieback_R and the plan line width in DrawPlan_Tieback.
        ''' </summary>
        Public Efix As Double
        Public Afix As Double
        Public Dfix As Double
        Public Fc As Double
        ''' <summary>
        ''' AllSTR is the factor on Afree·Fy that gives Fall. RecheckTiebackCapacity refreshes it
        ''' from the steel code only while it is above 1.
        ''' </summary>
        Public AllSTR As Double
        ''' <summary>
        ''' When UseDFR_mult is set, DFRmult scales only the friction term at each node in
        ''' Tieback_CAPG; otherwise a factor of 1 is used.
        ''' </summary>
        Public UseDFR_mult As Boolean
        Public DFRmult As Double
        ''' <summary>
        ''' Picks the branch in TB_AdhesionTB and TB_Adhesion; it holds one of the constants below.
        ''' </summary>
        Public Adhesion_Mode As Integer

        ''' <summary>
        ''' These mode codes are written to project XML as plain integers. Existing values must keep
        ''' their numbers, and a new mode needs a new value.
        ''' </summary>
        Public Const Adhesion_Mode_Trilinear As Integer = 0
        Public Const Adhesion_Mode_SingleFactor As Integer = 1
        Public Const Adhesion_Mode_Hyperbolic As Integer = 2
        Public Const Adhesion_Mode_FHWA_GEC8_CFA As Integer = 3
        Public Const Adhesion_Mode_FHWA_GEC10_DRILLED As Integer = 4
        Public Const Adhesion_Mode_AASHTO_DrivenPiles As Integer = 5
        Public Const Adhesion_Mode_Randolph_Murphy_Driven_1985 As Integer = 6
        Public Const Adhesion_Mode_Semple_Driven_1984 As Integer = 7
        Public Const Adhesion_Mode_Bowles_1997 As Integer = 8
        Public Const Adhesion_Mode_Sladen_1992 As Integer = 9
        Public Const Adhesion_Mode_Oneil_Reise_Drilled_1987 As Integer = 10
        Public Const Adhesion_Mode_USACE_1991 As Integer = 11
        Public Const Adhesion_Mode_FHWA_1999_DrilledPiles As Integer = 12
        Public Const ADhesion_Mode_IS2911 As Integer = 13

        ''' <summary>
        ''' Cmult has two roles: it is the factor returned in single-factor mode, and Tieback_CAPG
        ''' multiplies each node's adhesion by it whatever mode is active.
        ''' </summary>
        Public Cmult As Double
        ''' <summary>
        ''' Trilinear adhesion curve: factor aC1 up to cohesion Clim1, aC2 from Clim2 upward, and
        ''' linear in between. The constructor sets 1, 0.8, 2 and 0.5.
        ''' </summary>
        Public Clim1 As Double
        Public aC1 As Double
        Public Clim2 As Double
        Public aC2 As Double
        Public UseWire As Boolean 'Select indicates that a strand is being used, or an helical pile is selected
        Public UseHelical As Boolean 'Select indicates that a strand is being used, or an helical pile is selected
        Public Helical_Index As Integer

        ''' <summary>
        ''' Indices into ModMain.Concrete and ModMain.RebarSteel. The constructor points both at the
        ''' last entry, the same entries Efix, Fc, Efree and Fy are copied from.
        ''' </summary>
        Public ConcMatIndex As Integer
        Public RebarMatIndex As Integer

        'For MAnufactured Products
        Public BarName As String 'Name of Bar/Pipe Used
        Public Manufacturer As String 'Pile Manufacturer
        Public Telephone As String 'Pile Manufacturer Telephone
        Public ManWeb As String 'WEb Site if available, or e-mail for purchasing
        Public ManCountry As String 'Origin County
        'CROSS SECTION PROPERTIES-----------------
        Public Ixx As Double 'bar properties xx axis (inertia) of brace
        Public Sxx As Double 'bar properties xx axis (section modulus) of brace
        Public Zxx As Double 'bar properties Z plastic xx axis of brace
        Public MUxx As Double 'max bending moment of real strut (driving)
        Public VUxx As Double 'max traverse load of real strut (driving)


        ''' <summary>
        ''' Persisted through XML only. The capacity routines branch on the support's Type
        ''' (MyTB.Type), not on this field.
        ''' </summary>
        Public Type As Integer
        ''' <summary>
        ''' Builds a default section for the project's unit system. Under On Error Resume Next any
        ''' failing line is skipped and its field keeps its previous value (zero or Nothing for a
        ''' new instance), so a missing material or steel code does not throw.
        ''' </summary>
        Public Sub New(ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            'Constructor
            On Error Resume Next

            StrandColor = Color.Black
            Name = "Tieback"
            FixColor = Color.LightGray
            Dfix = 4.0#
            ' Unit system 1 keeps 4.0. Higher systems convert 15 through UnitConvert(UnitSystem -
            ' 1).Dx, rounded to three places.
            If MyI.UnitSystem > 1 Then Dfix = Math.Round(15.0# / UnitConvert(MyI.UnitSystem - 1).Dx, 3)

            ' Example: Dfix 4.0 gives Afix = π·16/4 = 12.566.
            Afix = Math.Round(Math.PI * Dfix ^ 2 / 4.0#, 3)
            Dstrand = 0.6
            If MyI.UnitSystem > 1 Then Dstrand = Math.Round(1.37 / UnitConvert(MyI.UnitSystem - 1).Dx, 3)
            ' Dstrand 0.6 gives Astrand 0.283, and four strands then give Afree 1.13 after
            ' rounding to two places.
            Astrand = Math.Round(Math.PI * Dstrand ^ 2 / 4.0#, 3)
            Nstrands = 4.0#
            Afree = Math.Round(Astrand * Nstrands, 2)
            ' Moduli and strengths all come from the last entry of each material table, matching
            ' ConcMatIndex and RebarMatIndex set below.
            Efree = ModMain.RebarSteel(ModMain.RebarSteel.GetUpperBound(0)).E
            FSgeo = 1.5
            FmaxGEO = 0.0#
            FallGEO = 0.0#
            Efix = ModMain.Concrete(ModMain.Concrete.GetUpperBound(0)).E
            Fy = ModMain.RebarSteel(ModMain.RebarSteel.GetUpperBound(0)).Ft(0)
            Fc = ModMain.Concrete(ModMain.Concrete.GetUpperBound(0)).Fc
            AllSTR = SteelCodes.CodeRecords(MOD_3D_Project.Project3D.DesignSections(0).MySupportSteelCodeALL).Yield
            ' Order matters: TiebackFmax reads Afree and Fy from this instance, so they must be
            ' assigned above. Fmax uses the ultimate steel-code factor; Fall uses the allowable
            ' factor just stored in AllSTR.
            Fmax = Math.Round(TiebackFmax(MyI, SteelCodes.CodeRecords(MOD_3D_Project.Project3D.DesignSections(0).MySupportSteelCodeULT).Yield), 2)
            Fall = Math.Round(TiebackFmax(MyI, AllSTR), 2)
            Pressure = 10.0#
            IsPressured = False
            ' Defaults to trilinear adhesion with the curve values set below, and no friction
            ' multiplier.
            Adhesion_Mode = 0
            UseDFR_mult = False
            Cmult = 1.0#
            DFRmult = 1.0#
            Clim1 = 1.0#
            Clim2 = 2.0#
            aC1 = 0.8
            aC2 = 0.5
            ConcMatIndex = ModMain.Concrete.GetUpperBound(0)
            RebarMatIndex = ModMain.RebarSteel.GetUpperBound(0)
            UseWire = True
        End Sub
        ''' <summary>
        ''' Returns the factor that multiplies cohesion c for the mode in TB.Adhesion_Mode. Only the
        ''' stress-based modes read sv and only the Semple mode reads LbyD; PileInstallMethod
        ''' matters only in the Sladen mode. Cadh starts at 1.0, which is also what a mode returns
        ''' when its guard fails.
        ''' </summary>
        Public Shared Function TB_AdhesionTB(ByRef TB As Tieback, ByVal c As Double, ByRef sv As Double, ByRef LbyD As Double, ByRef PileInstallMethod As Integer) As Double

            '****************************************************************************************
            'Positive Friction = Retaining Wall
            '****************************************************************************************
            Dim Cadh As Double
            Cadh = 1.0#
            Select Case TB.Adhesion_Mode

                Case Tieback.Adhesion_Mode_Trilinear

                    If c <= TB.Clim1 Then Cadh = TB.aC1
                    ' Linear interpolation. With the defaults (Clim1 1, Clim2 2, aC1 0.8, aC2
                    ' 0.5), c 1.5 gives 0.8 + 0.5·(−0.3) = 0.65.
                    If c > TB.Clim1 And c < TB.Clim2 Then Cadh = TB.aC1 + (c - TB.Clim1) * (TB.aC2 - TB.aC1) / (TB.Clim2 - TB.Clim1)
                    If c >= TB.Clim2 Then
                        Cadh = TB.aC2
                    Else

                    End If

                Case Tieback.Adhesion_Mode_SingleFactor

                    Cadh = TB.Cmult


                Case Tieback.Adhesion_Mode_Hyperbolic

                    ' The factor falls as numerator/c and is clamped to 0.25–3.0. In unit system
                    ' 2, c 28.1 gives 2.0, and c 10 gives 5.62, which is clipped to 3. Zero or
                    ' negative c keeps 1.0.
                    If c > 0.0# Then
                        Dim numerator As Double = 1.12 'Developed for 402 triaxial data with c< 200 psf
                        If MOD_3D_Project.GeneralInfo().UnitSystem = 2 Then numerator = 56.2

                        ' Above system 2, the system-2 numerator is rescaled by the ratio of the
                        ' UnitConvert SectionModulus entries.
                        If MOD_3D_Project.GeneralInfo().UnitSystem > 2 Then numerator = 56.2 * UnitConvert(1).SectionModulus / UnitConvert(MOD_3D_Project.GeneralInfo().UnitSystem - 1).SectionModulus
                        Cadh = numerator / c
                        Cadh = Math.Min(Cadh, 3.0#)
                        Cadh = Math.Max(Cadh, 0.25)
                    Else

                    End If


                Case Tieback.Adhesion_Mode_FHWA_GEC8_CFA
                    Dim FHWA_CFA As New FHWA_CFA_Methods
                    Cadh = FHWA_CFA.FHWA_adhesion_alpha(c, MOD_3D_Project.Project3D.GeneralInfo)

                ' The GEC10 and 1999 drilled modes both use the same FHWA_adhesion_alpha call.
                Case Tieback.Adhesion_Mode_FHWA_GEC10_DRILLED
                    Dim FHWA_DRI As New FHWA_DRILLED_PILE_METHODS
                    Cadh = FHWA_DRI.FHWA_adhesion_alpha(c, MOD_3D_Project.Project3D.GeneralInfo)

                Case Tieback.Adhesion_Mode_FHWA_1999_DrilledPiles
                    Dim FHWA_DRI As New FHWA_DRILLED_PILE_METHODS
                    Cadh = FHWA_DRI.FHWA_adhesion_alpha(c, MOD_3D_Project.Project3D.GeneralInfo)


                Case Tieback.Adhesion_Mode_Randolph_Murphy_Driven_1985

                    '0.5*(sv/pa)^-0.5 'sv<pa
                    '0.5*(sv/pa)^-0.75 'sv>=pa
                    If sv > 0.0# Then
                        If c / sv >= 1.0# Then

                            Cadh = 0.5 * (c / sv) ^ (-0.75)

                        Else

                            Cadh = 0.5 * (c / sv) ^ (-0.5)
                            Cadh = Math.Min(Cadh, 1.0#)

                        End If
                    Else
                        Cadh = 0.0#
                    End If

                Case Tieback.Adhesion_Mode_Semple_Driven_1984
                    'alpha.SV = 10^[LN(0.5)*{LN(c/sv_b) - LN(0.35)}/{LN(0.8) - LN(0.5)}]  if 0.5<=c/sv_b<=0.8
                    'alpha.SV = 1.0                                                       if c/sv <0.35
                    'alpha.SV = 0.5                                                       if c/sv>0.80
                    'alpha.L = 10^[LN(0.7)*{LN(L_b/D_b) - LN(50)}/{LN(120) - LN(50)}] if 50<= L/D <=120
                    If sv > 0.0# And LbyD > 0.0# Then

                        Dim k1 As Double = 10 ^ (Math.Log(0.5) * (Math.Log(c / sv) - Math.Log(0.35)) / (Math.Log(0.8) - Math.Log(0.5)))

                        Dim alpha_c As Double = Math.Min(Math.Max(k1, 0.5), 1.0#)

                        Dim k2 As Double = 10 ^ (Math.Log(0.7) * (Math.Log(LbyD) - Math.Log(50)) / (Math.Log(120) - Math.Log(50)))
                        Dim alpha_l As Double = Math.Min(Math.Max(k2, 0.7), 1.0#)


                        Cadh = alpha_c * alpha_l


                    Else

                    End If

                Case Tieback.Adhesion_Mode_Bowles_1997
                    Dim C1 As Double = 75.0#
                    Dim C2 As Double = 125.0#
                    Dim C3 As Double = 200.0#
                    ' Thresholds are 75, 125 and 200 in unit system 2 and are rescaled by the
                    ' SectionModulus ratio in every other system.
                    If MOD_3D_Project.GeneralInfo().UnitSystem <> 2 Then
                        C1 *= UnitConvert(1).SectionModulus / UnitConvert(MOD_3D_Project.GeneralInfo().UnitSystem - 1).SectionModulus
                        C2 *= UnitConvert(1).SectionModulus / UnitConvert(MOD_3D_Project.GeneralInfo().UnitSystem - 1).SectionModulus
                        C3 *= UnitConvert(1).SectionModulus / UnitConvert(MOD_3D_Project.GeneralInfo().UnitSystem - 1).SectionModulus
                    End If

                    ' Below C1 the factor drops from 1.1 at c = 0 toward 0.8. From C1 to C2 it
                    ' runs from 0.8 down to 0.68; in system 2, c 100 gives 0.98 − 0.24 = 0.74.
                    ' From C2 up it is 0.5.
                    If c < C1 Then
                        Cadh = 1.1 - 0.3 * (c / C1)
                    ElseIf c >= C1 And c < C2 Then
                        Cadh = 0.98 - 0.3 * c / C2
                    Else
                        Cadh = 0.5
                    End If

                Case Tieback.Adhesion_Mode_Sladen_1992
                    Dim Cqu As Double = 0.4
                    ' The coefficient depends on the install method code and is then scaled by a
                    ' power of c/sv. sv ≤ 0 returns 0.5 straight away, bypassing the shared
                    ' Return.
                    Select Case PileInstallMethod
                        Case 2
                            Cqu = 0.5
                        Case 6
                            Cqu = 0.45
                        Case -1
                            Cqu = 0.2
                        Case Else

                            Cqu = 0.4
                    End Select

                    If sv > 0.0# Then

                        Cadh = Cqu * (c / sv) ^ (-55.45)

                    Else
                        Return 0.5
                    End If

                Case Tieback.Adhesion_Mode_Oneil_Reise_Drilled_1987 'Drilled'
                    ' Uses the ratio c/atm, where atm is 100 in unit system 1 and is rescaled
                    ' otherwise. Up to 1.5 the factor is 0.55 and above 2.5 it is 0.45; between
                    ' them it falls linearly, so ratio 2 gives 0.5 and both ends join without a
                    ' step.
                    Dim atm As Double = 100.0#
                    If MOD_3D_Project.GeneralInfo().UnitSystem <> 1 Then atm *= UnitConvert(1).SectionModulus / UnitConvert(MOD_3D_Project.GeneralInfo().UnitSystem - 1).SectionModulus
                    Dim qu_by_pa = c / atm
                    If qu_by_pa <= 1.5 Then
                        Cadh = 0.55
                    ElseIf qu_by_pa > 1.5 And qu_by_pa <= 2.5 Then
                        Cadh = 0.55 - 0.1 * (c / atm - 1.5)
                    Else
                        Cadh = 0.45
                    End If
                Case Tieback.Adhesion_Mode_USACE_1991
                    '(qU/pa - 0.5)/1.5 ' 0.5<= (qU/pa) <2.0
                    Dim pa1 = 0.5
                    Dim pa2 = 1.5
                    If MOD_3D_Project.GeneralInfo().UnitSystem <> 1 Then
                        pa1 *= UnitConvert(0).SectionModulus / UnitConvert(MOD_3D_Project.GeneralInfo().UnitSystem - 1).SectionModulus
                        pa2 *= UnitConvert(0).SectionModulus / UnitConvert(MOD_3D_Project.GeneralInfo().UnitSystem - 1).SectionModulus
                    End If

                    Cadh = 1.0# - 0.5 * (c - pa1) / (pa2 - pa1)
                    Cadh = Math.Min(Math.Max(Cadh, 0.5), 1.0#)
                Case Tieback.ADhesion_Mode_IS2911

                    ' In unit system 1 cohesion is multiplied by 1000 before the curve lookup;
                    ' other systems pass c unchanged.
                    Dim cohesion As Double = c
                    If MOD_3D_Project.GeneralInfo().UnitSystem = 1 Then cohesion = cohesion * 1000.0#

                    Cadh = PileAnalysisCalculator.IS2911_GetAdhesionFactorCurve(cohesion, MOD_3D_Project.GeneralInfo())

                ' Any other mode gives no reduction. This includes the AASHTO driven-pile mode,
                ' which only the friction-pile overload handles.
                Case Else

                    'No friction reduction
                    Cadh = 1.0#

            End Select

            Return Cadh

        End Function
        ''' <summary>
        ''' Friction-pile variant. It handles the modes that need the soil layer or pile material
        ''' (AASHTO, FHWA drilled in SoilType 4 layers, IS 2911) and sends every other mode, or a
        ''' failed layer test, to the retaining-wall overload. IGM_MET_WITH_QU_BASED is an output:
        ''' it is reset to False on entry and set True on some drilled-pile paths.
        ''' </summary>
        Public Shared Function TB_AdhesionTB(ByRef TB As Tieback, ByVal c As Double, ByRef PILE_MAT As Integer, ByRef LbyD As Double, ByRef MySL As EarthPressure.SoilLayer2, ByRef MyDepth As Double, ByRef sv As Double, ByRef PILEINSTALLMETHOD As Integer, ByRef IGM_MET_WITH_QU_BASED As Boolean) As Double

            '****************************************************************************************
            'Friction Pile ONLY
            '****************************************************************************************

            IGM_MET_WITH_QU_BASED = False
            Dim Cadh As Double


            Select Case TB.Adhesion_Mode

                Case Tieback.Adhesion_Mode_AASHTO_DrivenPiles
                    Dim AASHTO As New NorlundMethod
                    ' The NorlundMethod value is divided by c so it is returned as a factor of c.
                    ' With c ≤ 0 the raw value is returned unchanged.
                    Dim Beta_n As Double = AASHTO.Pile_Adhesion(c, MOD_3D_Project.Project3D.GeneralInfo, PILE_MAT, LbyD)
                    Cadh = Beta_n
                    If c > 0.0# Then
                        Cadh = Beta_n / c
                    End If
                Case Tieback.Adhesion_Mode_FHWA_GEC10_DRILLED
                    ' The IGM path needs a SoilType 4 layer with positive c, friction angle and
                    ' RockQu, and an RQD of at least 20. It doubles the FHWA_IGM_Alpha result and
                    ' flags the result as qu-based. If any test fails, the cohesion-based factor
                    ' from the other overload is used.
                    If MySL.SoilType = 4 And c > 0.0# And MySL.FrictionAngle > 0.0# And MySL.RockQu > 0.0# And MySL.RQD >= 20.0# Then
                        Dim FHWA_DRI As New FHWA_DRILLED_PILE_METHODS
                        Dim sigNP As Double = FHWA_DRI.FHWA_IGM_sigmaNByPa(MySL.RockQu, MOD_3D_Project.Project3D.GeneralInfo, MySL.FrictionAngle, MySL.RQD, MySL.Rock_JointsOpen, 150.0#, MyDepth)

                        Cadh = FHWA_DRI.FHWA_IGM_Alpha(MySL.RockQu, MOD_3D_Project.Project3D.GeneralInfo, MySL.WellGradedPercent, MySL.RQD, MySL.Rock_JointsOpen, sigNP)

                        Cadh *= 2.0#
                        IGM_MET_WITH_QU_BASED = True
                    Else


                        Cadh = TB_AdhesionTB(TB, c, sv, LbyD, PILEINSTALLMETHOD)


                    End If
                Case Tieback.Adhesion_Mode_FHWA_1999_DrilledPiles


                    ' Runs the same IGM calculation as the GEC10 branch but without the RQD test.
                    ' Layers that are not SoilType 4 take the cohesion-based factor.
                    If MySL.SoilType = 4 Then
                        If c > 0.0# And MySL.FrictionAngle > 0.0# And MySL.RockQu > 0.0# Then

                            Dim FHWA_DRI As New FHWA_DRILLED_PILE_METHODS
                            Dim sigNP As Double = FHWA_DRI.FHWA_IGM_sigmaNByPa(MySL.RockQu, MOD_3D_Project.Project3D.GeneralInfo, MySL.FrictionAngle, MySL.RQD, MySL.Rock_JointsOpen, 150.0#, MyDepth)

                            Cadh = FHWA_DRI.FHWA_IGM_Alpha(MySL.RockQu, MOD_3D_Project.Project3D.GeneralInfo, MySL.WellGradedPercent, MySL.RQD, MySL.Rock_JointsOpen, sigNP)

                            Cadh *= 2.0#
                        Else
                            IGM_MET_WITH_QU_BASED = True
                            Cadh = TB_AdhesionTB(TB, c, sv, LbyD, PILEINSTALLMETHOD)


                        End If
                    Else
                        Cadh = TB_AdhesionTB(TB, c, sv, LbyD, PILEINSTALLMETHOD)


                    End If

                Case Tieback.ADhesion_Mode_IS2911
                    Dim cohesion As Double = c
                    ' Same unit-system-1 scaling by 1000 as the retaining-wall overload before the
                    ' curve lookup.
                    If MOD_3D_Project.GeneralInfo().UnitSystem = 1 Then cohesion = cohesion * 1000.0#

                    Cadh = PileAnalysisCalculator.IS2911_GetAdhesionFactorCurve(cohesion, MOD_3D_Project.GeneralInfo())


                Case Else
                    ' Delegating here means trilinear, hyperbolic and the other cohesion-only
                    ' modes give the same factor in both overloads.
                    Cadh = TB_AdhesionTB(TB, c, sv, LbyD, PILEINSTALLMETHOD)

            End Select

            Return Cadh

        End Function

        ''' <summary>
        ''' Structural capacity FI·Afree·Fy, times the project's ConvE and ConvAE factors, floored
        ''' at 0 and rounded to two places. Example: FI 0.6, Afree 1.13, Fy 270 and unit factors of
        ''' 1 give 183.06. A negative FI yields 0.
        ''' </summary>
        Public Function TiebackFmax(ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef FI As Double) As Double
            Return Math.Round(Math.Max(FI * Afree * Fy * MyI.ConvE * MyI.ConvAE, 0.0#), 2)
        End Function
        ''' <summary>
        ''' Rounds the product to two places; for example R 0.6 and F 300 give 180.
        ''' </summary>
        Public Function TiebackFall(ByRef R As Double, ByRef F As Double) As Double
            Return Math.Round(R * F, 2)
        End Function
        ''' <summary>
        ''' Treats the bar as a pipe with outer diameter Dstrand and stores Sxx, Zxx and Ixx on the
        ''' instance, where WriteToXML persists them. Rounding uses the project's RoundSX and
        ''' RoundIX plus four extra digits.
        ''' </summary>
        Public Function Tieback_SetSxxZxxIxx(ByRef MyI As ProjectInfoHelper.ProjectInfo2)

            '------
            ' Pipe section properties of the bar
            '------
            With Me
                ' The wall is half the diameter difference; Dstrand 2.0 and Dinternal 1.5 give
                ' 0.25.
                Dim tw As Double = 0.5 * (.Dstrand - .Dinternal)
                .Sxx = PipeSxx(.Dstrand, tw, (MyI.RoundSX + 4))
                .Zxx = PipeZ(.Dstrand, tw, (MyI.RoundSX + 4))
                .Ixx = PipeI(.Dstrand, tw, (MyI.RoundIX + 4))

            End With

        End Function

        ''' <summary>
        ''' Draws one tieback in plan. The head is at (Xcoord, Ycoord), and the free and fixed
        ''' lengths run along THETArad, shortened by cos(Angle) to their horizontal projection.
        ''' Supports not active in MyStage are drawn dashed and gray; active ones are solid, with an
        ''' outlined fixed zone and, when prestressed, a label.
        ''' </summary>
        Public Sub DrawPlan_Tieback(ByRef g As System.Drawing.Graphics, ByRef MySP As ModMain.Support, ByRef MyTB As Tieback, ByRef MyStage As Integer, ByRef Xo As Integer, ByRef Yo As Integer, ByRef Ycoord As Double, ByRef MyG As GraphDrawing2.GraphSettings, ByVal MyI As ProjectInfoHelper.ProjectInfo2, ByRef Xcoord As Double, ByRef THETArad As Double)

            Dim p As New System.Drawing.Pen(Color.DimGray)
            Dim f As System.Drawing.Font
            Dim sng, sng1 As Single
            Dim x11, y11, x12, y12, x13, y13 As Integer
            Dim b As New SolidBrush(Color.Black)
            Dim ScaleX, ScaleY As Double
            Dim XDIR, YDIR As Integer
            Dim Xmin, Ymin As Double

            '--------------------------------------------------------------------------------------
            '
            '       |
            '       |
            '   ____|
            '   |\  |
            '       |
            '       |
            '       |
            '   |   v
            '   V
            '   KN or k
            '-------------|-----------------------| in scale
            '           Lfree                  Lfree+Lfixed
            '--------------------------------------------------------------------------------------

            'SET SCALING -------------------------------------------------------------
            ScaleX = MyG.XScale
            ScaleY = MyG.YScale
            'SET SCALING -------------------------------------------------------------

            If MyG.ReverseXAxis = False Then
                XDIR = 1
                Xmin = MyG.Xmin
            Else
                XDIR = -1
                Xmin = MyG.Xmax
            End If

            If MyG.DrawCurve = False Then
                YDIR = 1
                Ymin = MyG.Ymin
            Else
                YDIR = -1
                Ymin = MyG.Ymax
            End If

            ' Point 1 is the head, point 2 the end of the free length and point 3 the end of the
            ' fixed length. Example: Lfree 20, Lfix 15 and Angle 30° put them 17.32 and 30.31 from
            ' the head.
            x11 = CInt(Xo + ((Xcoord - Xmin) * XDIR) * ScaleX)
            y11 = CInt(Yo + ((Ycoord - Ymin) * YDIR) * ScaleY)
            x12 = CInt(Xo + ((Xcoord + MySP.Lfree * Math.Cos(MySP.Angle * Math.PI / 180) * Math.Cos(THETArad) - Xmin) * XDIR) * ScaleX)
            y12 = CInt(Yo + ((Ycoord + MySP.Lfree * Math.Cos(MySP.Angle * Math.PI / 180) * Math.Sin(THETArad) - Ymin) * YDIR) * ScaleY)
            x13 = CInt(Xo + ((Xcoord + (MySP.Lfree + MySP.Lfix) * Math.Cos(MySP.Angle * Math.PI / 180) * Math.Cos(THETArad) - Xmin) * XDIR) * ScaleX)
            y13 = CInt(Yo + ((Ycoord + (MySP.Lfix + MySP.Lfree) * Math.Cos(MySP.Angle * Math.PI / 180) * Math.Sin(THETArad) - Ymin) * YDIR) * ScaleY)

            'TIE BACK FIXED LENGHT
            p.Color = Color.DimGray
            p.DashStyle = DashStyle.Dash
            ' When active, the segment is first drawn as a black line at least 8 wide (Dfix in
            ' unit system 1, Dfix/100 otherwise). It is then redrawn in FixColor 2 narrower,
            ' leaving a black edge: Dfix 4 gives 8 then 6.
            If MySP.IsActive(MyStage) Then
                p.DashStyle = DashStyle.Solid
                p.Color = Color.Black
                If MyI.UnitSystem = 1 Then
                    p.Width = CSng(Math.Max(8, MyTB.Dfix))
                Else
                    p.Width = CSng(Math.Max(8, MyTB.Dfix / 100))
                End If
                g.DrawLine(p, x13, y13, x12, y12)
                p.Color = MyTB.FixColor
            End If
            ' A new Pen has width 1, so an inactive fixed zone ends up 6 wide.
            p.Width = Math.Max(p.Width - 2.0F, 6.0F)
            g.DrawLine(p, x13, y13, x12, y12)
            'TIE BACK DEFINITION
            p.Width = 2
            p.Color = Color.DimGray
            If MySP.IsActive(MyStage) Then p.Color = MyTB.StrandColor
            ' The strand is drawn last, over the full length from fixed end to head, so it stays
            ' visible on top of the grout line.
            g.DrawLine(p, x13, y13, x11, y11)
            If MySP.IsPrestressed(MyStage) = True Then
                Dim myS As String
                f = New System.Drawing.Font("Arial", 12, FontStyle.Bold)
                ' The label is prestress per unit of spacing S, rounded to a whole number. It is
                ' centred on the fixed zone using an estimate of 5 px per character and 6 px of
                ' half-height.
                myS = "p " & CStr(Math.Round(MySP.Prestress(MyStage) / MySP.S)) & " " & MyI.UnitF & "/" & MyI.UnitL
                sng = CSng((x13 + x12) / 2 - (myS.Length * 5))
                sng1 = CSng((y13 + y12) / 2 - 6)
                g.DrawString(myS, f, b, sng, sng1)
            End If


        End Sub
        ''' <summary>
        ''' Prints the tiebacks as a transposed table: each of the 15 fields becomes a column, with
        ''' field name and unit in a 40-high header, and each tieback becomes a 20-high row beneath
        ''' it. The return value is 40 + 20·nTu.
        ''' </summary>
        Public Function PrintTiebacks(ByVal MyTB() As Tieback, ByVal MyXo As Integer, ByVal MyYo As Integer, ByRef ev As System.Drawing.Printing.PrintPageEventArgs, ByRef MyInfo As ProjectInfoHelper.ProjectInfo2) As Integer


            '*************************************************************************
            'Tiebacks used to support This cross section
            '1 set tables with m elements
            '*************************************************************************
            '
            '             TABLE I TIEBACK
            '
            '        1   **************************
            '        2   TIEBACK Name *************
            'etc
            '--------------------------------------------------------------------------------------------
            'Program variables
            '-----------------

            Dim nTu, ROWi As Integer
            Dim sng1, sng3 As Double
            Dim sng2 As Double
            Dim sng As Integer
            Dim intFS As Integer = 14
            Dim arr(,) As String
            Dim wa() As Integer
            Dim p As New Pen(Color.Black)
            Dim f As Font
            Dim ii, ROWf As Integer
            Dim Ybox, Xbox, Xstart, Wbox, Hbox, Yrow As Single
            Dim Wx As Integer
            Dim b As New SolidBrush(Color.Black)
            '----------------------------------------------------------------




            nTu = MyTB.GetUpperBound(0) + 2
            ReDim arr(15, nTu)
            ReDim wa(15)


            sng2 = MyYo
            sng3 = MyXo
            f = New Font("Arial", CSng(intFS), FontStyle.Bold)

            '------------------------------------------------------------------------------
            'Field names of tieback
            '------------------------------------------------------------------------------
            arr(1, 0) = "Name"
            arr(2, 0) = "Fy "
            arr(3, 0) = "Fc'"
            arr(4, 0) = "Dfix"
            arr(5, 0) = "Afix"
            arr(6, 0) = "Efix"
            arr(7, 0) = "Afree"
            arr(8, 0) = "Efree"
            arr(9, 0) = "Pa STR"
            arr(10, 0) = "Pu STR"
            arr(11, 0) = "PresGr"
            arr(12, 0) = "FSgeo"
            arr(13, 0) = "User Gcap"
            arr(14, 0) = "Pa GEO"
            arr(15, 0) = "Pu GEO"


            ' Unit labels are filled only for unit systems 1 and 2.
            Select Case MyInfo.UnitSystem

                Case 1

                    arr(1, 1) = "  "
                    arr(2, 1) = "(ksi)"
                    arr(3, 1) = "(ksi)"
                    arr(4, 1) = "(in)"
                    arr(5, 1) = "(in^2)"
                    arr(6, 1) = "(ksi)"
                    arr(7, 1) = "(in^2)"
                    arr(8, 1) = "(ksi)"
                    arr(9, 1) = "(k)"
                    arr(10, 1) = "(k)"
                    arr(11, 1) = "(psi)"
                    arr(12, 1) = " "
                    arr(13, 1) = " "
                    arr(14, 1) = "(k)"
                    arr(15, 1) = "(k)"

                Case 2

                    arr(1, 1) = "  "
                    arr(2, 1) = "(MPa)"
                    arr(3, 1) = "(MPa)"
                    arr(4, 1) = "(cm)"
                    arr(5, 1) = "(cm2)"
                    arr(6, 1) = "(MPa)"
                    arr(7, 1) = "(cm2)"
                    arr(8, 1) = "(MPa)"
                    arr(9, 1) = "(kN)"
                    arr(10, 1) = "(kN)"
                    arr(11, 1) = "(kPa)"
                    arr(12, 1) = " "
                    arr(13, 1) = " "
                    arr(14, 1) = "(kN)"
                    arr(15, 1) = "(kN)"

            End Select

            '-------------------------------
            'Tieback headers for columns
            '------------------------------
            'arr(FIELD RESULT, 0),arr(FIELD Results,Column)

            For i = 2 To nTu

                Dim j = i - 2

                arr(1, i) = MyTB(j).Name
                arr(2, i) = CStr(MyTB(j).Fy)
                arr(3, i) = CStr(MyTB(j).Fc)
                arr(4, i) = CStr(MyTB(j).Dfix)
                arr(5, i) = CStr(MyTB(j).Afix)
                arr(6, i) = CStr(MyTB(j).Efix)
                arr(7, i) = CStr(MyTB(j).Afree)
                arr(8, i) = CStr(MyTB(j).Efree)
                arr(9, i) = CStr(Math.Round(MyTB(j).Fall, 1))
                arr(10, i) = CStr(Math.Round(MyTB(j).Fmax, 1))
                ' Grout pressure, and the user geotechnical capacities below, print N/A when their
                ' switches are off.
                If MyTB(j).IsPressured Then
                    arr(11, i) = CStr(MyTB(j).Pressure)
                Else
                    arr(11, i) = "N/A"
                End If
                arr(12, i) = CStr(MyTB(j).FSgeo)
                arr(13, i) = CStr(MyTB(j).UserGeoCap)
                If MyTB(j).UserGeoCap = True Then
                    arr(14, i) = CStr(Math.Round(MyTB(j).FallGEO, 1))
                    arr(15, i) = CStr(Math.Round(MyTB(j).FmaxGEO, 1))
                Else
                    arr(14, i) = "N/A"
                    arr(15, i) = "N/A"
                End If

            Next i


            '------------------
            'Column widths
            '------------------
            wa(1) = 80
            For ii = 2 To 8
                wa(ii) = 40
            Next ii
            For ii = 9 To 15
                wa(ii) = 50
            Next ii
            '------------
            'Write table header
            '-----------------------------------
            f = New Font("Times New Roman", 12, FontStyle.Underline)
            Dim myS As String = "Table: Tieback Data"
            ev.Graphics.DrawString(myS, f, b, CSng(MyXo), CSng(MyYo))
            sng2 = sng2 + 25
            'LOOP FIELDS
            Xstart = MyXo
            Xbox = CSng(Xstart)
            Wx = CInt(Xstart)
            ' Setting wa(0) to 0 lets the running sum Wx put the first column exactly at Xstart.
            ' Each later column starts after the sum of all earlier widths.
            wa(0) = 0
            For ii = 1 To 15
                '------------------------------------------
                'print header rectangle for each column
                Wbox = wa(ii)
                Hbox = 40
                Wx = Wx + wa(ii - 1)
                Xbox = Wx
                Ybox = CSng(sng2)
                ev.Graphics.DrawRectangle(p, Xbox, Ybox, Wbox, Hbox)
                'print over rectangles
                f = New Font("Times New Roman", 8, FontStyle.Italic)
                ' Text is centred by estimating 2.5 px per character for header text and 3 px for
                ' row values.
                sng = CInt(Xbox + (Wbox / 2) - (arr(ii, 0).Length * 2.5))
                sng1 = sng2 + 10
                ev.Graphics.DrawString(arr(ii, 0), f, b, sng, sng1)
                f = New Font("Times New Roman", 8, FontStyle.Regular)
                sng = CInt(Xbox + (Wbox / 2) - (arr(ii, 1).Length * 2.5))
                sng1 = sng2 + 25
                ev.Graphics.DrawString(arr(ii, 1), f, b, sng, sng1)

                'one row for each tieback
                For ROWi = 2 To nTu
                    ROWf = ROWi - 2
                    ' Data row k (counting from 0) starts 40 + 20k below the top of the header
                    ' box.
                    Yrow = Ybox + Hbox + (20 * ROWf)
                    ev.Graphics.DrawRectangle(p, Xbox, Yrow, Wbox, 20)
                    sng = CInt(Xbox + (Wbox / 2) - (arr(ii, ROWi).Length * 3))
                    ev.Graphics.DrawString(arr(ii, ROWi), f, b, sng, Yrow + 5)

                Next ROWi

            Next ii

            ' Three tiebacks return 40 + 20·4 = 120.
            Return CInt(Hbox + (20 * nTu))

        End Function
        ''' <summary>
        ''' Refreshes AllSTR, Fmax and Fall for entries of the module-level Tiebacks array from
        ''' design section 0's steel codes, leaving entries with AllSTR ≤ 1 unchanged. Any exception
        ''' ends the loop silently, and entries already processed keep their new values; an empty DS
        ''' fails at the first qualifying entry.
        ''' </summary>
        Public Sub RecheckTiebackCapacity(ByRef DS() As SummaryTableBuilder.DesignSection)

            Try


                For i = 0 To Tiebacks.GetUpperBound(0)
                    If Tiebacks(i).AllSTR > 1.0# Then
                        Tiebacks(i).AllSTR = SteelCodes.CodeRecords(DS(0).MySupportSteelCodeALL).Yield
                        Tiebacks(i).Fmax = Math.Round(Tiebacks(i).TiebackFmax(DS(0).ProjectInfo, SteelCodes.CodeRecords(DS(0).MySupportSteelCodeULT).Yield), 2)
                        Tiebacks(i).Fall = Math.Round(Tiebacks(i).TiebackFmax(DS(0).ProjectInfo, Tiebacks(i).AllSTR), 2)
                    End If
                Next

            Catch ex As Exception


            End Try

        End Sub

        ''' <summary>
        ''' Returns the anchor force mobilised when the head moves by dx, using a load-transfer
        ''' analysis of the fixed length split into nF elements. Each node gets an ultimate unit
        ''' resistance from tf_R and a shear modulus from its layer. A trial displacement at the top
        ''' of the fixed length is carried down the elements, reduced by the bar's elastic
        ''' shortening, and the mobilised shear is summed back up. The trial is rescaled until
        ''' free-length elongation plus that displacement matches dx within 2%. Supports with Type
        ''' other than 0 return 0.
        ''' </summary>
        Public Function Tieback_R(ByVal MyN As Integer, ByVal dx As Double, ByRef MyTB As ModMain.Support, _
                                    ByRef MyST As StageListHelpers.StageSettings, _
                                    ByRef GWT As GroundWaterStageData, ByVal MyB As BoringHelpers.Boring, _
                                    ByVal nF As Integer, ByRef MyU As Integer, _
                                    ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, _
                                    ByRef DS As SummaryTableBuilder.DesignSection, ByRef UseCustomLineMode As Boolean, _
                                    ByRef UseSlopeCodeB As Boolean, ByRef P3 As CountryLookup.ProjectModel) As Double

            '*****************************************************************
            'USES INTEGRAL EQUATION METHOD

            Dim i, idx, iLayer As Integer

            Dim X(nF), Y(nF), dhu(nF), TFu(nF) As Double
            Dim DX1(nF), dR1(nF), Mi(nF), Eem(nF), DRU(nF), HU(nF), mq(nF) As Double

            Dim MySL As EarthPressure.SoilLayer2 = New EarthPressure.SoilLayer2
            Dim R, DXel, dI, NdT, MLfree As Double

            Dim THETArad As Double
            Dim Uts As Double
            '----------------------------------------------------------------

            '**************************************************
            'SET CONSTANTS
            '-----------------
            THETArad = MyTB.Angle * Math.PI / 180.0#

            ' Uts ends up as the ConvLD length factor. It divides Dfix to give the node diameter
            ' and scales NdT and the free length MLfree.
            Uts = 12.0#

            Uts = DS.ProjectInfo.ConvLD

            Dim Iter As Integer
            Dim AA As Integer
            Dim tolR, toll As Double
            Dim Rc, L_a, H, Rt, SBuii, OLDR, ESA, EA As Double

            'BEGIN for tieback
            If MyTB.Type = 0 Then

                'Start of the fixed length
                X(0) = MyTB.X - MyTB.Lfree * Math.Cos(THETArad)
                Y(0) = MyTB.Z - MyTB.Lfree * Math.Sin(THETArad)

                DXel = MyTB.Lfix / nF
                dhu(0) = Tiebacks(MyTB.Index).Dfix / Uts

                If UseCustomLineMode Then DS.SurfaceLines(0).GenerateEquivalentBoringAtX(MyN, X(0), DS, MyB, MySoils, P3)
                MySL = ModMain.SoilAt_XYZ(MyN, X(0), Y(0), MyST, MyB, MySoils, tempUserCode, False, DS, False, UseSlopeCodeB, False, P3)
                iLayer = ModMain.LayerAt_XYZ(MyN, X(0), Y(0), MyST, MyB, DS, False)


                If iLayer >= 0 Then

                    'ultimate shaft resistance at the node
                    TFu(0) = tf_R(MyN, X(0), Y(0), THETArad, dhu(0), MyST, GWT, MyB, MyU, MySoils, tempUserCode, DS, False, UseSlopeCodeB, P3)
                    ' Shear modulus G = E/(2(1+ν)); E 20000 and ν 0.25 give 8000.
                    dR1(0) = MySoils(MyB.MyLayerIndex(iLayer)).ElasticModulus / (2.0# * (1.0# + MySoils(MyB.MyLayerIndex(iLayer)).PoissonRatio))
                    Eem(0) = MySoils(MyB.MyLayerIndex(iLayer)).ModulusExponent
                    ' Mi = 2^−n. With exponent n = 1 the law HU = Mi·TFu·(DX1/(0.5·TFu/G))^n
                    ' reduces to HU = G·DX1, a linear spring, before the cap at TFu.
                    Mi(0) = 1.0# / (2.0# ^ Eem(0))

                    'IF DRY
                Else

                    TFu(0) = 0.0#
                    Mi(0) = 0.0#
                    Eem(0) = 1.0#

                End If

                'OTHER NODES ALONG THE FIXED LENGTH

                For i = 1 To nF

                    X(i) = X(0) - DXel * Math.Cos(THETArad) * i

                    Y(i) = Y(0) - DXel * Math.Sin(THETArad) * i
                    dhu(i) = dhu(0)

                    If UseCustomLineMode Then DS.SurfaceLines(0).GenerateEquivalentBoringAtX(MyN, X(i), DS, MyB, MySoils, P3)
                    MySL = ModMain.SoilAt_XYZ(MyN, X(i), Y(i), MyST, MyB, MySoils, tempUserCode, False, DS, False, UseSlopeCodeB, False)
                    iLayer = ModMain.LayerAt_XYZ(MyN, X(i), Y(i), MyST, MyB, DS, False)


                    If iLayer >= 0 Then

                        TFu(i) = tf_R(MyN, X(i), Y(i), THETArad, Tiebacks(MyTB.Index).Dfix, MyST, GWT, MyB, MyU, MySoils, tempUserCode, DS, False, UseSlopeCodeB, MOD_3D_Project.Project3D)

                        dR1(i) = MySoils(MyB.MyLayerIndex(iLayer)).ElasticModulus / (2.0# * (1.0# + MySoils(MyB.MyLayerIndex(iLayer)).PoissonRatio))
                        Eem(i) = MySoils(MyB.MyLayerIndex(iLayer)).ModulusExponent
                        Mi(i) = 1.0# / (2.0# ^ Eem(0))

                        'IF DRY
                    Else

                        TFu(i) = 0.0#
                        Mi(i) = 0.0#
                        Eem(i) = 1.0#

                    End If

                Next i

                'SET ITERATION PROCESS
                '---------------------------------------
                idx = 20
                dI = dx / idx

                NdT = 4 * Uts
                MLfree = MyTB.Lfree * Uts

                ' Both tests use a 2% band: one on mobilised force between passes, one on total
                ' head displacement against dx.
                tolR = 0.02
                toll = 0.02

                Iter = 0
                AA = 0

                'total sliding capacity of the fixed length
                For J = 0 To nF - 1

                    SBuii = SBuii + DXel * Math.PI * (TFu(J) * dhu(J) + TFu(J + 1) * dhu(J + 1))

                Next J


                OLDR = -2000.0#

                'zero element
                ESA = Tiebacks(MyTB.Index).Afree * Tiebacks(MyTB.Index).Efree
                EA = Tiebacks(MyTB.Index).Afree * Tiebacks(MyTB.Index).Efree
                DRU(0) = dI
                DX1(0) = DRU(0) / (dhu(0) * NdT)

                Try

                    ' Shear of the first node at the trial displacement, capped at its ultimate
                    ' TFu. HU(1) is still zero here, so the starting force is π·HU(0)·dhu(0)·DXel.
                    HU(0) = Mi(0) * TFu(0) * (DX1(0) / (0.5# * TFu(0) / dR1(0))) ^ Eem(0)

                    HU(0) = Math.Min(TFu(0), HU(0))

                Catch ex As Exception
                    HU(0) = 0.0#
                End Try

                mq(0) = mq(0) + Math.PI * (HU(0) * dhu(0) + HU(1) * dhu(1)) * DXel
                Rc = mq(0)
                Do
                    'DO UNTIL the mobilized force converges
                    '--------------------------------------


                    Iter = Iter + 1
                    ' Forward pass: each element shortens by mq·DXel·12/ESA, so the displacement
                    ' left at node J is the previous value minus that shortening. While it stays
                    ' positive, the node mobilises shear and the force handed on drops by the
                    ' element's friction, never below 0.
                    For J = 1 To nF
                        '----------------------------------
                        'displacement and shear for each element
                        '----------------------------------

                        L_a = mq(J - 1) * DXel * 12.0# / ESA
                        DRU(J) = DRU(J - 1) - L_a

                        If DRU(J) > 0 Then

                            Try
                                DX1(J) = DRU(J) / (dhu(J) * NdT)
                                HU(J) = Mi(J) * TFu(J) * (DX1(J) / (0.5# * TFu(J) / dR1(J))) ^ Eem(J)
                                HU(J) = Math.Min(TFu(J), HU(J))
                                mq(J) = mq(J - 1) - Math.PI * (HU(J) * dhu(J) + HU(J - 1) * dhu(J - 1)) * DXel
                                mq(J) = Math.Max(mq(J), 0.0#)
                            Catch ex As Exception
                                HU(J) = 0.0#
                            End Try


                        ElseIf DRU(J) = 0.0# Then
                            'ZERO DISPLACEMENT i.E. NO LOAD TRANSFER

                            Exit For

                        ElseIf DRU(J) < 0 Then

                            Try
                                mq(J - 1) = mq(J - 1) * (DRU(J - 1) - Math.Abs(DRU(J)) / DRU(J - 1))


                            Catch ex As Exception
                                mq(J - 1) = mq(J - 1)
                            End Try

                            Exit For

                        End If
                    Next J

                    'recalculate mobilized force along the element 
                    '------------------------------------------
                    For J2 As Integer = nF - 1 To 0 Step -1

                        mq(J2) = mq(J2 + 1) + Math.PI * (HU(J2) * dhu(J2) + HU(J2 + 1) * dhu(J2 + 1)) * DXel

                    Next J2
                    '-----------------------------------------


                    If mq(0) > SBuii Then

                        'Reduce to total element sliding capacity

                        mq(0) = SBuii
                        Rc = mq(0)

                    ElseIf mq(0) >= ((1.0# - tolR) * Rc) And mq(0) <= ((1.0# + tolR) * Rc) Then

                        Rc = mq(0)

                    Else

                        If Iter > 100 Then

                            R = OLDR

                        Else

                            Rc = mq(0)

                            Continue Do

                        End If

                    End If

                    ' AA counts the head-displacement corrections made so far.
                    AA = AA + 1

                    'elongation of the free length
                    '---------------------------------------------------------------
                    L_a = Rc * MLfree / EA


                    H = DRU(0) + L_a

                    Rt = dx - H

                    ' For dx 1.0, any H from 0.98 to 1.02 is accepted.
                    If Math.Abs(Rt) <= (toll * dx) Then

                        R = Rc
                        Exit Do

                    End If

                    'ADJUST displacement at top of fixed length

                    If H > 0.0# Then

                        DRU(0) = DRU(0) + Rt * DRU(0) / H

                        mq(0) = mq(0) + mq(0) * ((Rt - DRU(0)) / H)

                        Rc = mq(0)

                    Else

                        DRU(0) = DRU(0) + Rt / 3.0#
                        mq(0) = mq(0)

                    End If

                    Rc = mq(0)

                    ' The first node's shear is recomputed at the new trial displacement before
                    ' the next round of passes uses it.
                    DX1(0) = DRU(0) / (dhu(0) * NdT)

                    Try
                        HU(0) = Mi(0) * TFu(0) * (DX1(0) / (0.5# * TFu(0) / dR1(0))) ^ Eem(0)

                        HU(0) = Math.Min(TFu(0), HU(0))
                    Catch ex As Exception
                        HU(0) = 0.0#
                    End Try


                    ' After more than 100 corrections the current force is returned even though it
                    ' has not converged.
                    If AA > 100 Then

                        R = Rc
                        Exit Do

                    End If

                    ' Resetting the pass counter gives each correction its own budget of 100
                    ' passes.
                    Iter = 0

                    '-----------------------------------------------
                Loop

            End If

            Return R

        End Function
        ''' <summary>
        ''' Ultimate unit shaft resistance at (X, Y) for a member at theta = A·π/180. Effective
        ''' vertical stress comes from SVE using the groundwater elevation and pore pressure at X,
        ''' and horizontal stress is the layer's Ko times it (0 outside any layer). The result is
        ''' normal stress·tanφ + c/dfsh.
        ''' </summary>
        Public Function tf_R(ByVal MyN As Integer, ByVal X As Double, ByVal Y As Double, ByVal A As Double, ByVal D As Double, _
                                    ByRef MyST As StageListHelpers.StageSettings, _
                                    ByRef GWT As GroundWaterStageData, ByVal MyB As BoringHelpers.Boring, _
                                    ByRef MyU As Integer, _
                                    ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, _
                                    ByRef DS As SummaryTableBuilder.DesignSection, ByRef UseCustomLineMode As Boolean, ByRef UseSlopeCodeB As Boolean, ByRef P3 As CountryLookup.ProjectModel) As Double

            '*****************************************************************
            'Ultimate shaft resistance at a point

            Dim Rtot, theta As Double
            Dim MySL As EarthPressure.SoilLayer2
            Dim RWT, ShortTermU, sig1, shminint As Double
            Dim MyLayerIndex As Integer
            Dim UsedKO, dfsh As Double

            theta = A * Math.PI / 180.0#
            MySL = New EarthPressure.SoilLayer2


            dfsh = 1000.0#
            ' The 1000 is overwritten: dfsh = 1/ConvC converts the layer cohesion to the stress
            ' units of SVE.
            dfsh = 1.0# / DS.ProjectInfo.ConvC

            RWT = MODwater.Water_EL(MyN, GWT, X)


            ShortTermU = MODwater.Water_U(MyN, GWT, X, Y, MyU, DS.ProjectInfo, DS)
            If UseCustomLineMode Then DS.SurfaceLines(0).GenerateEquivalentBoringAtX(MyN, X, DS, MyB, MySoils, P3)
            sig1 = ModMain.SVE(MyN, X, Y, RWT, ShortTermU, MyST, MyB, True, MyU, MySoils, DS, True, False, SoilCodeDefaults.Columns(0), False)

            'Horizontal stress from KO of that soil (Approximate method)
            MySL = ModMain.SoilAt_XYZ(MyN, X, Y, MyST, MyB, MySoils, tempUserCode, False, DS, False, UseSlopeCodeB, False)
            MyLayerIndex = ModMain.LayerAt_XYZ(MyN, X, Y, MyST, MyB, DS, False)

            If MyLayerIndex >= 0 Then

                UsedKO = sig1 * MyB.Ko(MyLayerIndex)

            Else
                UsedKO = 0.0#
            End If

            ' The normal stress is the average of σv′·|cosθ| and twice Ko·σv′·|sinθ|, so θ 0 gives
            ' σv′/2 and θ 90° gives Ko·σv′. Example: σv′ 100, θ 0 and φ 30° give 50·0.577 = 28.9
            ' plus cohesion.
            shminint = (Math.Abs(sig1 * Math.Cos(theta)) + Math.Abs(UsedKO * Math.Sin(theta)) + Math.Abs(UsedKO * Math.Sin(theta))) / 2.0#

            Rtot = shminint * Math.Tan(MySL.FrictionAngle * Math.PI / 180.0#) + MySL.Cohesion / dfsh


            Return Rtot

        End Function
        ''' <summary>
        ''' Ultimate pull-out capacity of the fixed length, found one of three ways. It is user
        ''' grout pressure when IsPressured and the support Type is 0, a trapezoidal integral of
        ''' friction plus adhesion over nF elements for other Type 0 supports, or an integral of
        ''' each layer's Bond when UseSoilBonds is set. The method used is appended to tempECHO.
        ''' Without soil bonds, a Type other than 0 returns 0.
        ''' </summary>
        Public Function Tieback_CAPG(ByVal MyN As Integer, ByRef MyTB As ModMain.Support, _
                                     ByRef MyST As StageListHelpers.StageSettings, _
                                     ByRef GWT As GroundWaterStageData, ByVal MyB As BoringHelpers.Boring, _
                                    ByVal nF As Integer, ByRef MyU As Integer, _
                                    ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, _
                                     ByRef DS As SummaryTableBuilder.DesignSection, ByRef UseSoilBonds As Boolean, ByRef UseCustomLineMode As Boolean, ByRef UseSlopeCodeB As Boolean, ByRef tempECHO As String, _
                                     ByRef P3 As CountryLookup.ProjectModel) As Double

            '*****************************************************************
            'Tieback_CAP

            Dim i As Integer
            Dim X(nF), Y(nF), B(nF), Gmax(nF), D1(nF), UsedKO(nF), Fi(nF) As Double
            Dim Cadh(nF) As Double

            Dim DX1 As Double
            Dim MySL As EarthPressure.SoilLayer2 = New EarthPressure.SoilLayer2
            Dim MyLayerIndex As Integer
            Dim Uts, dfsh As Double

            '*************************************************************************************
            'Unit conversion
            '---------------------------------------------------OK-----------------------------------
            dfsh = 1000.0#
            ' dfsh is 1/ConvC in both branches. Uts is 0.144 for MyU 1, ConvC otherwise, and
            ' ConvC·10000 for MyU 5.
            If MyU = 1 Then


                dfsh = 1.0# / DS.ProjectInfo.ConvC

                '-------------------------------
                Uts = 0.144#
                '-------------------------------

            Else

                dfsh = 1.0# / DS.ProjectInfo.ConvC


                Uts = DS.ProjectInfo.ConvC


                If MyU = 5 Then
                    Uts = Uts * 10000.0#
                End If

            End If


            Dim THETArad = MyTB.Angle * Math.PI / 180.0#
            Dim ShortTermU As Double
            Dim RWT As Double

            If UseSoilBonds = False Then
                If MyTB.Type = 0 And IsPressured = True Then

                    'Pressure bond from user input pressure
                    'TIEBACK CAPACITY=PI*Dfix*Pressure*UTS*MyTB.Lfix
                    Tieback_CAPG = Math.PI * (Dfix / DS.ProjectInfo.ConvLD) * Pressure * MyTB.Lfix * Uts
                    tempECHO = tempECHO & "User pressure bond (tieback section): qU= " & CStr(Pressure)

                ElseIf MyTB.Type = 0 Then

                    '-------------------------------------------------------------
                    'Integral Method along the fixed length
                    '-------------------------------------------------------------

                    'Start of the fixed length
                    X(0) = MyTB.X - MyTB.Lfree * Math.Cos(THETArad)
                    Y(0) = MyTB.Z - MyTB.Lfree * Math.Sin(THETArad)

                    RWT = MODwater.Water_EL(MyN, GWT, X(0))
                    ShortTermU = MODwater.Water_UatXYZ(MyN, GWT, MyST, MyST, X(0), Y(0), 0.0#, MyU, DS.ProjectInfo, DS)
                    If UseCustomLineMode Then DS.SurfaceLines(0).GenerateEquivalentBoringAtX(MyN, X(0), DS, MyB, MySoils, P3)

                    'Vertical SigV Effective
                    D1(0) = ModMain.SVE(MyN, X(0), Y(0), RWT, ShortTermU, MyST, MyB, True, MyU, MySoils, DS, True, False, SoilCodeDefaults.Columns(0), False)
                    B(0) = Dfix / DS.ProjectInfo.ConvLD
                    DX1 = MyTB.Lfix / nF

                    MySL = ModMain.SoilAt_XYZ(MyN, X(0), Y(0), MyST, MyB, MySoils, tempUserCode, False, DS, False, UseSlopeCodeB, False)
                    MyLayerIndex = ModMain.LayerAt_XYZ(MyN, X(0), Y(0), MyST, MyB, DS, False)


                    If MyLayerIndex >= 0 Then

                        UsedKO(0) = D1(0) * MyB.Ko(MyLayerIndex)

                    Else

                        UsedKO(0) = 0.0#

                    End If

                    'normal stress on the anchor surface
                    Fi(0) = (Math.Abs(D1(0) * Math.Cos(THETArad)) + Math.Abs(UsedKO(0) * Math.Sin(THETArad)) + Math.Abs(UsedKO(0) * Math.Sin(THETArad))) / 2.0#
                    Gmax(0) = Fi(0) * Math.Tan(MySL.FrictionAngle * Math.PI / 180.0#) + MySL.Cohesion / dfsh

                    tempECHO = tempECHO & " Integral sv.eff at each node" & CStr(Pressure)

                    Dim DFRmulti, CADHi As Double

                    ' DFRmulti multiplies only the friction term, and it is echoed when it differs
                    ' from 1.
                    If UseDFR_mult Then
                        DFRmulti = DFRmult
                    Else
                        DFRmulti = 1.0#
                    End If
                    If DFRmulti <> 1.0# Then tempECHO = tempECHO & " x FRmult(" & CStr(Math.Round(DFRmulti, 3)) & ")"

                    'first node
                    i = 0
                    RWT = MODwater.Water_EL(MyN, GWT, X(i))
                    ShortTermU = MODwater.Water_UatXYZ(MyN, GWT, MyST, MyST, X(i), Y(i), 0.0#, MyU, DS.ProjectInfo, DS)
                    If UseCustomLineMode Then DS.SurfaceLines(0).GenerateEquivalentBoringAtX(MyN, X(i), DS, MyB, MySoils, P3)
                    ' The first node recomputes σv′ with tempUserCode in place of the default
                    ' column.
                    D1(i) = ModMain.SVE(MyN, X(i), Y(i), RWT, ShortTermU, MyST, MyB, True, MyU, MySoils, DS, True, False, tempUserCode, True)
                    B(i) = B(0)

                    MySL = ModMain.SoilAt_XYZ(MyN, X(i), Y(i), MyST, MyB, MySoils, tempUserCode, False, DS, False, UseSlopeCodeB, False)
                    MyLayerIndex = ModMain.LayerAt_XYZ(MyN, X(i), Y(i), MyST, MyB, DS, False)

                    If MyLayerIndex >= 0 Then
                        UsedKO(0) = D1(0) * MyB.Ko(MyLayerIndex)
                    Else
                        UsedKO(0) = 0.0#
                    End If

                    CADHi = 1.0#

                    ' The adhesion factor comes from TB_Adhesion for the layer cohesion. Zero
                    ' cohesion leaves the factor at 1, and the adhesion term is 0 anyway.
                    If MySL.Cohesion > 0.0# Then
                        CADHi = TB_Adhesion(Me, MySL.Cohesion / dfsh)
                    End If

                    Fi(i) = (Math.Abs(D1(i) * Math.Cos(THETArad)) + Math.Abs(UsedKO(i) * Math.Sin(THETArad)) + Math.Abs(UsedKO(i) * Math.Sin(THETArad))) / 2.0#
                    Gmax(i) = DFRmulti * Fi(i) * Math.Tan(MySL.FrictionAngle * Math.PI / 180.0#)
                    ' Adhesion is factor·Cmult·c/dfsh. It is kept apart from the friction term so
                    ' each node carries both, and Cmult applies in every mode.
                    Cadh(i) = CADHi * Cmult * MySL.Cohesion / dfsh

                    For i = 1 To nF

                        'AT NEXT NODE
                        '-------------------
                        X(i) = X(0) - DX1 * Math.Cos(THETArad) * i
                        Y(i) = Y(0) - DX1 * Math.Sin(THETArad) * i

                        RWT = MODwater.Water_EL(MyN, GWT, X(i))
                        ShortTermU = MODwater.Water_UatXYZ(MyN, GWT, MyST, MyST, X(i), Y(i), 0.0#, MyU, DS.ProjectInfo, DS)
                        If UseCustomLineMode Then DS.SurfaceLines(0).GenerateEquivalentBoringAtX(MyN, X(i), DS, MyB, MySoils, P3)

                        D1(i) = ModMain.SVE(MyN, X(i), Y(i), RWT, ShortTermU, MyST, MyB, True, MyU, MySoils, DS, True, False, SoilCodeDefaults.Columns(0), False)
                        B(i) = B(0)

                        MySL = ModMain.SoilAt_XYZ(MyN, X(i), Y(i), MyST, MyB, MySoils, tempUserCode, False, DS, False, UseSlopeCodeB, False)
                        MyLayerIndex = ModMain.LayerAt_XYZ(MyN, X(i), Y(i), MyST, MyB, DS, False)

                        If MyLayerIndex >= 0 Then

                            UsedKO(i) = D1(0) * MyB.Ko(MyLayerIndex)

                        Else

                            UsedKO(i) = 0.0#

                        End If

                        CADHi = 1.0#

                        If MySL.Cohesion > 0.0# Then
                            CADHi = TB_Adhesion(Me, MySL.Cohesion / dfsh)
                        End If

                        Fi(i) = (Math.Abs(D1(i) * Math.Cos(THETArad)) + Math.Abs(UsedKO(i) * Math.Sin(THETArad)) + Math.Abs(UsedKO(i) * Math.Sin(THETArad))) / 2.0#
                        Gmax(i) = DFRmulti * Fi(i) * Math.Tan(MySL.FrictionAngle * Math.PI / 180.0#)
                        Cadh(i) = CADHi * Cmult * MySL.Cohesion / dfsh

                        'integrate friction plus adhesion over the element
                        Tieback_CAPG = Tieback_CAPG + Math.PI * DX1 * ((Gmax(i - 1) + Cadh(i - 1)) * B(i - 1) + (Gmax(i) + Cadh(i)) * B(i)) / 2.0#
                    Next i
                Else

                End If

            ElseIf UseSoilBonds = True Then
                '******************************************************************
                'BOND FROM qSkin.ultimate OF EACH SOIL
                '*******************************************************************
                tempECHO = tempECHO & " From qSkin.ultimate each soil type"


                X(0) = MyTB.X - MyTB.Lfree * Math.Cos(THETArad)
                Y(0) = MyTB.Z - MyTB.Lfree * Math.Sin(THETArad)

                B(0) = Dfix / DS.ProjectInfo.ConvLD

                DX1 = MyTB.Lfix / nF

                '*********************************************************

                If UseCustomLineMode Then DS.SurfaceLines(0).GenerateEquivalentBoringAtX(MyN, X(0), DS, MyB, MySoils, P3)
                MySL = ModMain.SoilAt_XYZ(MyN, X(0), Y(0), MyST, MyB, MySoils, tempUserCode, False, DS, False, UseSlopeCodeB, False)
                MyLayerIndex = ModMain.LayerAt_XYZ(MyN, X(0), Y(0), MyST, MyB, DS, False)


                If MyLayerIndex >= 0 Then

                    ' Each layer's Bond value serves directly as the unit resistance, and points
                    ' outside every layer add nothing.
                    Gmax(0) = MySL.Bond
                Else

                    Gmax(0) = 0.0#

                End If

                'first node
                i = 0
                B(i) = B(0)
                If UseCustomLineMode Then DS.SurfaceLines(0).GenerateEquivalentBoringAtX(MyN, X(i), DS, MyB, MySoils, P3)
                MySL = ModMain.SoilAt_XYZ(MyN, X(i), Y(i), MyST, MyB, MySoils, tempUserCode, False, DS, False, UseSlopeCodeB, False)
                MyLayerIndex = ModMain.LayerAt_XYZ(MyN, X(i), Y(i), MyST, MyB, DS, False)

                If MyLayerIndex >= 0 Then
                    Gmax(i) = MySL.Bond
                Else
                    Gmax(i) = 0.0#
                End If

                For i = 1 To nF

                    X(i) = X(0) - DX1 * Math.Cos(THETArad) * i
                    Y(i) = Y(0) - DX1 * Math.Sin(THETArad) * i
                    B(i) = B(0)
                    If UseCustomLineMode Then DS.SurfaceLines(0).GenerateEquivalentBoringAtX(MyN, X(i), DS, MyB, MySoils, P3)
                    MySL = ModMain.SoilAt_XYZ(MyN, X(i), Y(i), MyST, MyB, MySoils, tempUserCode, False, DS, False, UseSlopeCodeB, False)
                    MyLayerIndex = ModMain.LayerAt_XYZ(MyN, X(i), Y(i), MyST, MyB, DS, False)


                    If MyLayerIndex >= 0 Then

                        Gmax(i) = MySL.Bond
                    Else

                        Gmax(i) = 0.0#

                    End If

                    'bond integrated over the element
                    Tieback_CAPG = Tieback_CAPG + Math.PI * DX1 * (Gmax(i - 1) * B(i - 1) + Gmax(i) * B(i)) / 2.0#

                Next i

                ' The bond integral is converted by Uts once, after summation.
                Tieback_CAPG = Tieback_CAPG * Uts


            End If

            Return Tieback_CAPG

        End Function
        ''' <summary>
        ''' Runs the same three capacity methods as the overload above, and also records per-node
        ''' data in STRP. It stores coordinates, σv′, total σv, the Ko horizontal stress, friction
        ''' in tf_shaft and the diameter in D_Shaft. STRP's arrays are reallocated with nF + 1
        ''' entries on every call, discarding earlier contents; arrays this method does not fill
        ''' stay zero or Nothing.
        ''' </summary>
        Public Function Tieback_CAPG(ByVal MyN As Integer, ByRef MyTB As ModMain.Support, _
                                                    ByRef MyST As StageListHelpers.StageSettings, _
                                                    ByRef GWT As GroundWaterStageData, ByVal MyB As BoringHelpers.Boring, _
                                                   ByVal nF As Integer, ByRef MyU As Integer, _
                                                   ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, _
                                                     ByRef DS As SummaryTableBuilder.DesignSection, ByRef UseSoilBonds As Boolean, _
                                            ByRef UseCustomLineMode As Boolean, _
                                            ByRef UseSlopeCodeB As Boolean, ByRef tempECHO As String, _
                                                     ByRef STRP As MOD_HelicalPileResults.StressPoint, _
                                                    ByRef P3 As CountryLookup.ProjectModel) As Double

            '*****************************************************************
            'Tieback_CAP
            STRP.c = New Double(nF) {}
            STRP.X = New Double(nF) {}
            STRP.Y = New Double(nF) {}
            STRP.Z = New Double(nF) {}
            STRP.Vpile = New Double(nF) {}
            STRP.Omega = New Double(nF) {}
            STRP.NHsectionID = New Integer(nF) {}
            STRP.HasExternalCasing = New Boolean(nF) {}
            STRP.percentageL = New Double(nF) {}
            STRP.Lid = New Integer(nF) {}
            ' --- inside stress calculation
            STRP.PER = New Double(nF) {}
            STRP.SHeff = New Double(nF) {}
            STRP.SVeff = New Double(nF) {}
            STRP.SVtot = New Double(nF) {}
            STRP.KhLat = New Double(nF) {}
            STRP.KaLat = New Double(nF) {}
            STRP.KpLat = New Double(nF) {}
            STRP.SVtot = New Double(nF) {}
            STRP.fr = New Double(nF) {}
            STRP.tf_shaft = New Double(nF) {}
            STRP.tf_down = New Double(nF) {}
            STRP.dyGlobal = New Double(nF) {}
            STRP.tf_shaftForTorque = New Double(nF) {}
            STRP.tf_cylinder = New Double(nF) {}
            STRP.N60 = New Double(nF) {}
            STRP.N60_NotDepthCorrected = New Double(nF) {}
            STRP.Nspt = New Double(nF) {}
            STRP.N10 = New Double(nF) {}
            STRP.q = New Double(nF) {}
            STRP.D_Cylinder = New Double(nF) {}
            STRP.D_Shaft = New Double(nF) {}
            STRP.D_FINS = New Double(nF) {}
            STRP.xWidth = New Double(nF) {}
            STRP.yWidth = New Double(nF) {}
            STRP.dz_soil = New Double(nF) {}
            STRP.uWaveX = New Double(nF) {}
            STRP.uWaveY = New Double(nF) {}
            STRP.uFlowX = New Double(nF) {}
            STRP.uFlowY = New Double(nF) {}
            STRP.FRADIAL = New MOD_HelicalPileResults.PYresponse(nF) {}
            Dim i As Integer
            Dim B(nF), Fi(nF), Cadh(nF) As Double

            Dim DX1 As Double
            Dim MySL As EarthPressure.SoilLayer2 = New EarthPressure.SoilLayer2
            Dim MyLayerIndex As Integer
            Dim Uts, dfsh As Double

            '*************************************************************************************
            'Unit conversion
            '---------------------------------------------------OK-----------------------------------
            dfsh = 1000.0#
            If MyU = 1 Then


                dfsh = 1.0# / DS.ProjectInfo.ConvC

                '-------------------------------
                Uts = 0.144#
                '-------------------------------

            Else

                dfsh = 1.0# / DS.ProjectInfo.ConvC


                Uts = DS.ProjectInfo.ConvC


                If MyU = 5 Then
                    Uts = Uts * 10000.0#
                End If

            End If


            Dim THETArad = MyTB.Angle * Math.PI / 180.0#
            Dim ShortTermU As Double
            Dim RWT As Double

            If UseSoilBonds = False Then
                If MyTB.Type = 0 And IsPressured = True Then

                    'Pressure bond from user input pressure
                    'TIEBACK CAPACITY=PI*Dfix*Pressure*UTS*MyTB.Lfix
                    Tieback_CAPG = Math.PI * (Dfix / DS.ProjectInfo.ConvLD) * Pressure * MyTB.Lfix * Uts
                    tempECHO = tempECHO & "User pressure bond (tieback section): qU= " & CStr(Pressure)

                ElseIf MyTB.Type = 0 Then

                    '-------------------------------------------------------------
                    'Integral Method along the fixed length
                    '-------------------------------------------------------------

                    'Start of the fixed length
                    STRP.X(0) = MyTB.X - MyTB.Lfree * Math.Cos(THETArad)
                    STRP.Z(0) = MyTB.Z - MyTB.Lfree * Math.Sin(THETArad)

                    RWT = MODwater.Water_EL(MyN, GWT, STRP.X(0))
                    ShortTermU = MODwater.Water_UatXYZ(MyN, GWT, MyST, MyST, STRP.X(0), STRP.Z(0), 0.0#, MyU, DS.ProjectInfo, DS)
                    If UseCustomLineMode Then DS.SurfaceLines(0).GenerateEquivalentBoringAtX(MyN, STRP.X(0), DS, MyB, MySoils, P3)

                    'Vertical SigV Effective and total
                    STRP.SVeff(0) = ModMain.SVE(MyN, STRP.X(0), STRP.Z(0), RWT, ShortTermU, MyST, MyB, True, MyU, MySoils, DS, True, False, SoilCodeDefaults.Columns(0), False)
                    ' Total vertical stress is the effective stress plus the pore pressure at the
                    ' point.
                    STRP.SVtot(0) = STRP.SVeff(0) + ShortTermU

                    B(0) = Dfix / DS.ProjectInfo.ConvLD
                    DX1 = MyTB.Lfix / nF

                    MySL = ModMain.SoilAt_XYZ(MyN, STRP.X(0), STRP.Z(0), MyST, MyB, MySoils, tempUserCode, False, DS, False, UseSlopeCodeB, False)
                    MyLayerIndex = ModMain.LayerAt_XYZ(MyN, STRP.X(0), STRP.Z(0), MyST, MyB, DS, False)


                    If MyLayerIndex >= 0 Then

                        'TB FOR SIMPLICITY USE KO INSITU STRESS STATE
                        STRP.SHeff(0) = STRP.SVeff(0) * MyB.Ko(MyLayerIndex)

                    Else

                        STRP.SHeff(0) = 0.0#

                    End If

                    'normal stress on the anchor surface
                    Fi(0) = (Math.Abs(STRP.SVeff(0) * Math.Cos(THETArad)) + Math.Abs(STRP.SHeff(0) * Math.Sin(THETArad)) + Math.Abs(STRP.SHeff(0) * Math.Sin(THETArad))) / 2.0#

                    ' This node-0 tf_shaft, which includes cohesion, is overwritten by the
                    ' first-node block before integration.
                    STRP.tf_shaft(0) = Fi(0) * Math.Tan(MySL.FrictionAngle * Math.PI / 180.0#) + MySL.Cohesion / dfsh

                    tempECHO = tempECHO & " Integral sv.eff at each node" & CStr(Pressure)

                    Dim DFRmulti, CADHi As Double

                    If UseDFR_mult Then
                        DFRmulti = DFRmult
                    Else
                        DFRmulti = 1.0#
                    End If
                    If DFRmulti <> 1.0# Then tempECHO = tempECHO & " x FRmult(" & CStr(Math.Round(DFRmulti, 3)) & ")"

                    'first node
                    i = 0
                    RWT = MODwater.Water_EL(MyN, GWT, STRP.X(i))
                    ShortTermU = MODwater.Water_UatXYZ(MyN, GWT, MyST, MyST, STRP.X(i), STRP.Z(i), 0.0#, MyU, DS.ProjectInfo, DS)
                    If UseCustomLineMode Then DS.SurfaceLines(0).GenerateEquivalentBoringAtX(MyN, STRP.X(i), DS, MyB, MySoils, P3)
                    STRP.SVeff(i) = ModMain.SVE(MyN, STRP.X(i), STRP.Z(i), RWT, ShortTermU, MyST, MyB, True, MyU, MySoils, DS, True, False, tempUserCode, True)
                    STRP.SVtot(i) = STRP.SVeff(i) + ShortTermU
                    B(i) = B(0)

                    MySL = ModMain.SoilAt_XYZ(MyN, STRP.X(i), STRP.Z(i), MyST, MyB, MySoils, tempUserCode, False, DS, False, UseSlopeCodeB, False)
                    MyLayerIndex = ModMain.LayerAt_XYZ(MyN, STRP.X(i), STRP.Z(i), MyST, MyB, DS, False)

                    If MyLayerIndex >= 0 Then
                        STRP.SHeff(0) = STRP.SVeff(0) * MyB.Ko(MyLayerIndex)
                    Else
                        STRP.SHeff(0) = 0.0#
                    End If

                    CADHi = 1.0#

                    If MySL.Cohesion > 0.0# Then
                        CADHi = TB_Adhesion(Me, MySL.Cohesion / dfsh)
                    End If

                    Fi(i) = (Math.Abs(STRP.SVeff(i) * Math.Cos(THETArad)) + Math.Abs(STRP.SHeff(i) * Math.Sin(THETArad)) + Math.Abs(STRP.SHeff(i) * Math.Sin(THETArad))) / 2.0#
                    ' tf_shaft holds friction only. Adhesion stays in the local Cadh array and is
                    ' not written to STRP.
                    STRP.tf_shaft(i) = DFRmulti * Fi(i) * Math.Tan(MySL.FrictionAngle * Math.PI / 180.0#)
                    Cadh(i) = CADHi * Cmult * MySL.Cohesion / dfsh
                    STRP.D_Shaft(0) = B(0)

                    For i = 1 To nF

                        'AT NEXT NODE
                        '-------------------
                        STRP.X(i) = STRP.X(0) - DX1 * Math.Cos(THETArad) * i
                        STRP.Z(i) = STRP.Z(0) - DX1 * Math.Sin(THETArad) * i
                        STRP.D_Shaft(i) = B(0)

                        RWT = MODwater.Water_EL(MyN, GWT, STRP.X(i))
                        ShortTermU = MODwater.Water_UatXYZ(MyN, GWT, MyST, MyST, STRP.X(i), STRP.Z(i), 0.0#, MyU, DS.ProjectInfo, DS)
                        If UseCustomLineMode Then DS.SurfaceLines(0).GenerateEquivalentBoringAtX(MyN, STRP.X(i), DS, MyB, MySoils, P3)

                        STRP.SVeff(i) = ModMain.SVE(MyN, STRP.X(i), STRP.Z(i), RWT, ShortTermU, MyST, MyB, True, MyU, MySoils, DS, True, False, SoilCodeDefaults.Columns(0), False)
                        STRP.SVtot(i) = STRP.SVeff(i) + ShortTermU
                        B(i) = B(0)

                        MySL = ModMain.SoilAt_XYZ(MyN, STRP.X(i), STRP.Z(i), MyST, MyB, MySoils, tempUserCode, False, DS, False, UseSlopeCodeB, False)
                        MyLayerIndex = ModMain.LayerAt_XYZ(MyN, STRP.X(i), STRP.Z(i), MyST, MyB, DS, False)

                        If MyLayerIndex >= 0 Then

                            STRP.SHeff(i) = STRP.SVeff(0) * MyB.Ko(MyLayerIndex)

                        Else

                            STRP.SHeff(i) = 0.0#

                        End If

                        CADHi = 1.0#

                        If MySL.Cohesion > 0.0# Then
                            CADHi = TB_Adhesion(Me, MySL.Cohesion / dfsh)
                        End If

                        Fi(i) = (Math.Abs(STRP.SVeff(i) * Math.Cos(THETArad)) + Math.Abs(STRP.SHeff(i) * Math.Sin(THETArad)) + Math.Abs(STRP.SHeff(i) * Math.Sin(THETArad))) / 2.0#
                        STRP.tf_shaft(i) = DFRmulti * Fi(i) * Math.Tan(MySL.FrictionAngle * Math.PI / 180.0#)
                        Cadh(i) = CADHi * Cmult * MySL.Cohesion / dfsh

                        'integrate friction plus adhesion over the element
                        Tieback_CAPG = Tieback_CAPG + Math.PI * DX1 * ((STRP.tf_shaft(i - 1) + Cadh(i - 1)) * B(i - 1) + (STRP.tf_shaft(i) + Cadh(i)) * B(i)) / 2.0#
                    Next i
                Else

                End If

            ElseIf UseSoilBonds = True Then
                '******************************************************************
                'BOND FROM qSkin.ultimate OF EACH SOIL
                '*******************************************************************
                tempECHO = tempECHO & " From qSkin.ultimate each soil type"

                STRP.X(0) = MyTB.X - MyTB.Lfree * Math.Cos(THETArad)
                STRP.Z(0) = MyTB.Z - MyTB.Lfree * Math.Sin(THETArad)
                B(0) = Dfix / DS.ProjectInfo.ConvLD

                DX1 = MyTB.Lfix / nF

                If UseCustomLineMode Then DS.SurfaceLines(0).GenerateEquivalentBoringAtX(MyN, STRP.X(0), DS, MyB, MySoils, P3)
                MySL = ModMain.SoilAt_XYZ(MyN, STRP.X(0), STRP.Z(0), MyST, MyB, MySoils, tempUserCode, False, DS, False, UseSlopeCodeB, False)
                MyLayerIndex = ModMain.LayerAt_XYZ(MyN, STRP.X(0), STRP.Z(0), MyST, MyB, DS, False)


                If MyLayerIndex >= 0 Then

                    ' In bond mode tf_shaft holds the layer Bond value instead of friction.
                    STRP.tf_shaft(0) = MySL.Bond

                Else

                    STRP.tf_shaft(0) = 0.0#


                End If

                'first node
                i = 0
                B(i) = B(0)
                STRP.D_Shaft(i) = B(0)
                If UseCustomLineMode Then DS.SurfaceLines(0).GenerateEquivalentBoringAtX(MyN, STRP.X(i), DS, MyB, MySoils, P3)
                MySL = ModMain.SoilAt_XYZ(MyN, STRP.X(i), STRP.Z(i), MyST, MyB, MySoils, tempUserCode, False, DS, False, UseSlopeCodeB, False)
                MyLayerIndex = ModMain.LayerAt_XYZ(MyN, STRP.X(i), STRP.Z(i), MyST, MyB, DS, False)

                If MyLayerIndex >= 0 Then
                    STRP.tf_shaft(i) = MySL.Bond
                Else
                    STRP.tf_shaft(i) = 0.0#
                End If

                For i = 1 To nF

                    STRP.X(i) = STRP.X(0) - DX1 * Math.Cos(THETArad) * i
                    STRP.Z(i) = STRP.Z(0) - DX1 * Math.Sin(THETArad) * i
                    B(i) = B(0)
                    STRP.D_Shaft(i) = B(0)
                    If UseCustomLineMode Then DS.SurfaceLines(0).GenerateEquivalentBoringAtX(MyN, STRP.X(i), DS, MyB, MySoils, P3)
                    MySL = ModMain.SoilAt_XYZ(MyN, STRP.X(i), STRP.Z(i), MyST, MyB, MySoils, tempUserCode, False, DS, False, UseSlopeCodeB, False)
                    MyLayerIndex = ModMain.LayerAt_XYZ(MyN, STRP.X(i), STRP.Z(i), MyST, MyB, DS, False)


                    If MyLayerIndex >= 0 Then

                        STRP.tf_shaft(i) = MySL.Bond

                    Else

                        STRP.tf_shaft(i) = 0.0#

                    End If

                    'bond integrated over the element
                    Tieback_CAPG = Tieback_CAPG + Math.PI * DX1 * (STRP.tf_shaft(i - 1) * B(i - 1) + STRP.tf_shaft(i) * B(i)) / 2.0#

                Next i

                ' The bond integral is converted by Uts once, after summation.
                Tieback_CAPG = Tieback_CAPG * Uts

            Else

            End If

            Return Tieback_CAPG

        End Function
        ''' <summary>
        ''' Instance counterpart of TB_AdhesionTB, called by Tieback_CAPG with Me. It covers only
        ''' the trilinear, single-factor, hyperbolic, CFA and the two drilled-pile modes; every
        ''' other Adhesion_Mode returns 1.0. It reads the mode and curve values from TB.
        ''' </summary>
        Public Function TB_Adhesion(ByRef TB As Tieback, ByVal c As Double) As Double


            '****************************************************************************************
            'Positive Friction = Retaining Wall
            '****************************************************************************************
            Dim Cadh As Double
            Cadh = 1.0#
            Select Case TB.Adhesion_Mode

                Case Tieback.Adhesion_Mode_Trilinear

                    ' Same trilinear curve as TB_AdhesionTB; with the defaults, c 1.5 gives 0.65.
                    If c <= TB.Clim1 Then Cadh = TB.aC1
                    If c > TB.Clim1 And c < TB.Clim2 Then Cadh = TB.aC1 + (c - TB.Clim1) * (TB.aC2 - TB.aC1) / (TB.Clim2 - TB.Clim1)
                    If c >= TB.Clim2 Then
                        Cadh = TB.aC2

                    Else

                    End If

                Case Tieback.Adhesion_Mode_SingleFactor

                    Cadh = TB.Cmult


                Case Tieback.Adhesion_Mode_Hyperbolic

                    ' Clamped to 0.25–3.0 as in TB_AdhesionTB; zero or negative c keeps 1.0.
                    If c > 0.0# Then
                        Dim numerator As Double = 1.12 'Developed for 402 triaxial data with c< 200 psf
                        If MOD_3D_Project.GeneralInfo().UnitSystem = 2 Then numerator = 56.2
                        If MOD_3D_Project.GeneralInfo().UnitSystem > 2 Then numerator = 56.2 * UnitConvert(1).SectionModulus / UnitConvert(MOD_3D_Project.GeneralInfo().UnitSystem - 1).SectionModulus
                        Cadh = numerator / c
                        Cadh = Math.Min(Cadh, 3.0#)
                        Cadh = Math.Max(Cadh, 0.25)
                    Else

                    End If


                Case Tieback.Adhesion_Mode_FHWA_GEC8_CFA
                    Dim FHWA_CFA As New FHWA_CFA_Methods
                    Cadh = FHWA_CFA.FHWA_adhesion_alpha(c, MOD_3D_Project.Project3D.GeneralInfo)

                ' Both drilled-pile modes share the FHWA_adhesion_alpha call.
                Case Tieback.Adhesion_Mode_FHWA_GEC10_DRILLED, Tieback.Adhesion_Mode_FHWA_1999_DrilledPiles
                    Dim FHWA_DRI As New FHWA_DRILLED_PILE_METHODS
                    Cadh = FHWA_DRI.FHWA_adhesion_alpha(c, MOD_3D_Project.Project3D.GeneralInfo)


            End Select
            Return Cadh

        End Function
        ''' <summary>
        ''' Writes one TiebackSection element with an ID attribute and one child per field; colours
        ''' are written as ARGB integers. Numbers and Booleans become text through Visual Basic's
        ''' implicit conversion, which follows the current culture, as CDbl does when ReadFromXML
        ''' parses them back.
        ''' </summary>
        Public Sub WriteToXML(ByRef X As System.Xml.XmlWriter, ByRef ID As String)

            X.WriteStartElement("TiebackSection")

            X.WriteAttributeString("ID", ID)

            X.WriteElementString("Name", Name)
            X.WriteElementString("StrandColor", StrandColor.ToArgb)
            X.WriteElementString("FixColor", FixColor.ToArgb)
            X.WriteElementString("Fmax", Fmax)
            X.WriteElementString("Fall", Fall)
            X.WriteElementString("FmaxGEO", FmaxGEO)
            X.WriteElementString("FallGEO", FallGEO)
            X.WriteElementString("FSgeo", FSgeo)
            X.WriteElementString("UserGeoCap", UserGeoCap)
            X.WriteElementString("IsPressured", IsPressured)
            X.WriteElementString("Pressure", Pressure)
            X.WriteElementString("Efree", Efree)
            X.WriteElementString("Nstrands", Nstrands)
            X.WriteElementString("Dstrand", Dstrand)
            X.WriteElementString("Dinternal", Dinternal)
            X.WriteElementString("Astrand", Astrand)
            X.WriteElementString("Fy", Fy)
            X.WriteElementString("Afree", Afree)
            X.WriteElementString("Efix", Efix)
            X.WriteElementString("Afix", Afix)
            X.WriteElementString("Dfix", Dfix)
            X.WriteElementString("Fc", Fc)
            X.WriteElementString("AllSTR", AllSTR)
            X.WriteElementString("UseDFR_mult", UseDFR_mult)
            X.WriteElementString("DFRmult", DFRmult)
            X.WriteElementString("Cmult", Cmult)
            X.WriteElementString("Adhesion_Mode", Adhesion_Mode)
            X.WriteElementString("Clim1", Clim1)
            X.WriteElementString("aC1", aC1)
            X.WriteElementString("Clim2", Clim2)
            X.WriteElementString("aC2", aC2)
            X.WriteElementString("UseWire", UseWire)
            X.WriteElementString("UseHelical", UseHelical)
            X.WriteElementString("Helical_Index", Helical_Index)
            X.WriteElementString("ConcMatIndex", ConcMatIndex)
            X.WriteElementString("RebarMatIndex", RebarMatIndex)
            X.WriteElementString("BarName", BarName)
            X.WriteElementString("Manufacturer", Manufacturer)
            X.WriteElementString("Telephone", Telephone)
            X.WriteElementString("ManWeb", ManWeb)
            X.WriteElementString("ManCountry", ManCountry)
            X.WriteElementString("Ixx", Ixx)
            X.WriteElementString("Sxx", Sxx)
            X.WriteElementString("Zxx", Zxx)
            X.WriteElementString("MUxx", MUxx)
            X.WriteElementString("VUxx", VUxx)
            X.WriteElementString("Type", Type)


            X.WriteEndElement()


        End Sub
        ''' <summary>
        ''' Reads children by local name in document order. Unknown names are ignored, and absent
        ''' ones keep the current values, such as constructor defaults. Derived values like Afree,
        ''' Fmax and Sxx are taken as stored, not recomputed. CInt, CDbl and CBool throw on text
        ''' they cannot convert.
        ''' </summary>
        Public Sub ReadFromXML(ByRef XL As System.Xml.XmlNode)


            For Each xN As Xml.XmlNode In XL.ChildNodes

                Dim nodeName As String = xN.LocalName

                Dim iVal As Integer

                Select Case nodeName
                    Case Is = "Name"
                        Name = xN.InnerText
                    Case Is = "StrandColor"
                        ' StrandColor and FixColor come back from the signed ARGB integers
                        ' WriteToXML wrote.
                        iVal = CInt(xN.InnerText)
                        StrandColor = Color.FromArgb(iVal)
                    Case Is = "FixColor"
                        iVal = CInt(xN.InnerText)
                        FixColor = Color.FromArgb(iVal)
                    Case Is = "Fmax"
                        Fmax = CDbl(xN.InnerText)
                    Case Is = "Fall"
                        Fall = CDbl(xN.InnerText)
                    Case Is = "FmaxGEO"
                        FmaxGEO = CDbl(xN.InnerText)
                    Case Is = "FallGEO"
                        FallGEO = CDbl(xN.InnerText)
                    Case Is = "FSgeo"
                        FSgeo = CDbl(xN.InnerText)
                    Case Is = "UserGeoCap"
                        UserGeoCap = CBool(xN.InnerText)
                    Case Is = "IsPressured"
                        IsPressured = CBool(xN.InnerText)
                    Case Is = "Pressure"
                        Pressure = CDbl(xN.InnerText)
                    Case Is = "Efree"
                        Efree = CDbl(xN.InnerText)
                    Case Is = "Nstrands"
                        Nstrands = CDbl(xN.InnerText)
                    Case Is = "Dstrand"
                        Dstrand = CDbl(xN.InnerText)
                    Case Is = "Dinternal"
                        Dinternal = CDbl(xN.InnerText)
                    Case Is = "Astrand"
                        Astrand = CDbl(xN.InnerText)
                    Case Is = "Fy"
                        Fy = CDbl(xN.InnerText)
                    Case Is = "Afree"
                        Afree = CDbl(xN.InnerText)
                    Case Is = "Efix"
                        Efix = CDbl(xN.InnerText)
                    Case Is = "Afix"
                        Afix = CDbl(xN.InnerText)
                    Case Is = "Dfix"
                        Dfix = CDbl(xN.InnerText)
                    Case Is = "Fc"
                        Fc = CDbl(xN.InnerText)
                    Case Is = "AllSTR"
                        AllSTR = CDbl(xN.InnerText)
                    Case Is = "UseDFR_mult"
                        UseDFR_mult = CBool(xN.InnerText)
                    Case Is = "DFRmult"
                        DFRmult = CDbl(xN.InnerText)
                    ' UseC_mult True switches to single-factor mode. An Adhesion_Mode element
                    ' later in the document overrides it, because children are applied in order.
                    Case Is = "UseC_mult"
                        If CBool(xN.InnerText) Then Adhesion_Mode = Tieback.Adhesion_Mode_SingleFactor
                    Case Is = "Cmult"
                        Cmult = CDbl(xN.InnerText)
                    Case Is = "UseAdhesionFactors"
                        ' The value is parsed and then discarded, so malformed text here still
                        ' throws.
                        Dim a As Boolean = CBool(xN.InnerText)
                    Case Is = "Adhesion_Mode"

                        Adhesion_Mode = CInt(xN.InnerText)

                    Case Is = "Clim1"
                        Clim1 = CDbl(xN.InnerText)
                    Case Is = "aC1"
                        aC1 = CDbl(xN.InnerText)


                    Case Is = "Clim2"
                        Clim2 = CDbl(xN.InnerText)
                    Case Is = "aC2"
                        aC2 = CDbl(xN.InnerText)
                    Case Is = "UseWire"
                        UseWire = CBool(xN.InnerText)
                    Case Is = "UseHelical"
                        UseHelical = CBool(xN.InnerText)
                    Case Is = "Helical_Index"
                        Helical_Index = CInt(xN.InnerText)
                    Case Is = "ConcMatIndex"
                        ConcMatIndex = CInt(xN.InnerText)
                    Case Is = "RebarMatIndex"
                        RebarMatIndex = CInt(xN.InnerText)


                    Case Is = "BarName"
                        BarName = xN.InnerText
                    Case Is = "Manufacturer"
                        Manufacturer = xN.InnerText
                    Case Is = "Telephone"
                        Telephone = xN.InnerText
                    Case Is = "ManWeb"
                        ManWeb = xN.InnerText
                    Case Is = "ManCountry"
                        ManCountry = xN.InnerText
                    Case Is = "Ixx"
                        Ixx = CDbl(xN.InnerText)
                    Case Is = "Sxx"
                        Sxx = CDbl(xN.InnerText)
                    Case Is = "Zxx"
                        Zxx = CDbl(xN.InnerText)
                    Case Is = "MUxx"
                        MUxx = CDbl(xN.InnerText)
                    Case Is = "VUxx"
                        VUxx = CDbl(xN.InnerText)
                    Case Is = "Type"
                        Type = CInt(xN.InnerText)

                End Select

            Next

        End Sub

    End Class

End Module
