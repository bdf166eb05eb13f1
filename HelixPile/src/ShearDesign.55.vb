Partial Module ShearDesign
    Partial Public Class ShearCalculator

        ''' <summary>
        ''' Builds the shear capacity of a circular column section and writes each step to report.
        ''' The concrete term comes from one of two strength routines chosen by code.GeneralType.
        ''' The reinforcement term comes from Return_Asw and
        ''' AS_Return_Shear_Reinforcement_Resistance. Their sum may then be capped by a
        ''' maximum-shear value.
        ''' </summary>
        Public Function AS_Vu_CIRCOL(ByRef concreteSection As SectionModule.ConcreteSection,
                                     ByVal moment As Double,
                                     ByVal axialForce As Double,
                                     ByRef isColumn As Boolean,
                                     ByRef isSlab As Boolean,
                                     ByRef label As String,
                                     ByVal loadCase As Integer,
                                     ByRef spacingLimit As Double,
                                     ByRef storeResults As Boolean,
                                     ByRef code As ConcreteCodeDefaults.ConcreteCode,
                                     ByVal shear As Double,
                                     ByRef topFibreCheck As Boolean,
                                     ByRef report As FormulaFormatting.FractionBuilder,
                                     ByRef project As ProjectInfoHelper.ProjectInfo2) As Double
            Dim strutAngle As Double
            Dim aswLabel As String
            ' maxFactor is only passed to the AS3600_2018 routine; in the beam-strength branch it
            ' is never assigned and stays at 0.
            Dim maxFactor As Double
            Dim maxShear As Double
            ' The steel modulus is read from a rebar steel entry picked by a resource index, and
            ' only the AS3600_2018 strength and VucMax routines use it.
            Dim steelModulus As Double = CountryLookup.RebarSteel(BinaryResources.GetInt(1)).E
            ' The provided shear reinforcement area is used by the concrete strength routine in
            ' the else-branch and by the reinforcement resistance below; aswLabel goes along for
            ' the report.
            Dim steelArea As Double = Return_Asw(concreteSection, aswLabel, project, report)
            Dim concreteStrength As Double
            ' The code family decides which concrete-strength routine runs; the same GeneralType
            ' value is matched again in the Select Case that picks the maximum-shear formula.
            If code.GeneralType = BinaryResources.GetInt(3) Then
                ' The comparison of axialForce with a resource constant is turned into a Boolean
                ' by way of a 1/0 integer, and passed to the beam routine as its last argument.
                Dim zeroAxial As Boolean = (If(axialForce = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1))
                Dim beamStrength As Double = AS_BeamConcreteShearStrength(concreteSection, shear, moment, report, BinaryResources.GetInt(0) <> 0, project, zeroAxial)
                axialForce = -If(If(zeroAxial, 1UI, 0UI) > CUInt(BinaryResources.GetInt(1)), 1, 0)
                concreteStrength = beamStrength
            Else
                ' Besides the section and actions, the 2018 routine takes the axial force, steel
                ' modulus and Asw, and it also receives strutAngle and maxFactor.
                concreteStrength = AS3600_2018_BeamConcreteShearStrength(concreteSection, shear, moment, report, BinaryResources.GetInt(0) <> 0, project, BinaryResources.GetInt(1) <> 0, axialForce, steelModulus, steelArea, strutAngle, maxFactor)
            End If
            ' Effective depth is the section height less the centre of a chosen RStop bar. For
            ' example, height 600 and bar centre 50 give 550. It is reused for the reinforcement
            ' resistance and for VucMax.
            Dim effectiveDepth As Double = concreteSection.Height - concreteSection.RStop(BinaryResources.GetInt(1)).CentreCoord
            ' shearArea is only used by the 2018 maximum-shear branch, where it turns the returned
            ' value into a force.
            Dim shearArea As Double = AS_ReturnConcreteShearArea(concreteSection, BinaryResources.GetInt(1) <> 0, report, project)
            ' Applies code.AllowShear to the raw concrete strength to give the design concrete
            ' term.
            Dim designConcreteShear As Double = AS_Return_PHI_Vc(code.AllowShear, concreteStrength, report, project)
            ' Capacity is reinforcement resistance plus design concrete shear, for example 150 +
            ' 120 = 270. This value is reported below and returned unless the cap applies.
            Dim capacity As Double = AS_Return_Shear_Reinforcement_Resistance(concreteSection, steelArea, effectiveDepth, code.AllowShear, report, project) + designConcreteShear
            report.Add_TwoParameterAdd(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59698),
                                       TextDecoder.Decode("", 57511),
                                       GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 63455),
                                       TextDecoder.Decode("", 57925),
                                       GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 63455),
                                       TextDecoder.Decode("", 60299),
                                       Math.Round(capacity, project.Style),
                                       project.Material)
            ' Each case computes maxShear for one code family; if GeneralType matches neither
            ' case, maxShear keeps its default of 0.
            Select Case code.GeneralType
                Case BinaryResources.GetInt(3)
                    ' For this family the maximum shear comes from the section alone and does not
                    ' depend on the actions.
                    maxShear = AS_Maximum_Shear_Strength(concreteSection, project, BinaryResources.GetInt(1) <> 0)
                    report.Add_TwoParameterMultiply(TextDecoder.Decode("", 59698),
                                                    TextDecoder.Decode("", 57715),
                                                    TextDecoder.Decode("", 62390),
                                                    TextDecoder.Decode("", 60299),
                                                    TextDecoder.Decode("", 61073),
                                                    TextDecoder.Decode("", 57442),
                                                    Math.Round(maxShear, project.Style),
                                                    TextDecoder.Decode("", 57812))
                Case BinaryResources.GetInt(2)
                    ' The 2018 maximum is only computed when maxFactor exceeds the resource
                    ' threshold; otherwise maxShear stays 0 for this family.
                    If maxFactor > BinaryResources.GetDouble(8) Then
                        ' The VucMax result is multiplied by shearArea and project.Ratio to give a
                        ' force in project units.
                        maxShear = AS3600_2018_Return_VucMax(concreteSection.ConcreteStrength, report, project, moment, axialForce, shear, effectiveDepth, maxFactor, steelModulus, BinaryResources.GetInt(0) <> 0) * shearArea * project.Ratio
                    End If
            End Select
            ' The cap uses the same maxFactor test as the 2018 branch, so in that family a skipped
            ' maxShear is never applied.
            If maxFactor > BinaryResources.GetDouble(8) Then
                ' For example, capacity 270, AllowShear 0.75 and maxShear 320 give a limit of 240,
                ' so 240 is returned.
                capacity = Math.Min(capacity, code.AllowShear * maxShear)
            End If
            Return capacity
        End Function

        ''' <summary>
        ''' Calculations for the shear capacity of the concrete beam using the provisions of the ACI code
        ''' </summary>
        Public Overloads Function ACI_Vcap_Rect(ByRef concreteSection As SectionModule.ConcreteSection,
                                                ByRef code As ConcreteCodeDefaults.ConcreteCode,
                                                ByRef report As FormulaFormatting.FractionBuilder,
                                                ByRef TopFibreCheck As Boolean,
                                                ByRef project As ProjectInfoHelper.ProjectInfo2,
                                                ByRef Forces As BeamLoadFunctions.BeamLoad,
                                              Optional ByVal AREMA_2021_Parallel As Boolean = False) As Object
            ' minDepth is the section height divided by a resource divisor, and it is passed only
            ' to the concrete stress routine.
            Dim minDepth = concreteSection.Height / BinaryResources.GetDouble(DepthDivisor)
            Dim effectiveDepth As Double
            ' Comparing the Boolean with 0 tests for False: False takes the depth to the RStop
            ' layer, True to the RSbot layer.
            If TopFibreCheck = 0 Then
                effectiveDepth = concreteSection.Height - concreteSection.RStop(BinaryResources.GetInt(1)).CentreCoord
            Else
                effectiveDepth = concreteSection.Height - concreteSection.RSbot(BinaryResources.GetInt(1)).CentreCoord
            End If
            ' The web reinforcement ratio at this depth is used only by the concrete stress
            ' routine.
            Dim reinfRatio = concreteSection.Return_ACI_pw(effectiveDepth)
            Dim spacing = concreteSection.ShearSpacingVertical
            Dim shearArea As Double = ACI_ReturnConcreteShearArea(concreteSection, BinaryResources.GetInt(0) <> 0, report, TopFibreCheck, project)
            ' PrestressAngle holds the web thickness and is passed to each minimum-area routine
            ' below.
            Dim PrestressAngle = concreteSection.WebThickness
            Dim aswLabel As String


            ' The provided shear area drives the steel term, is compared against minShearArea at
            ' the end, and also goes into the concrete stress routine.
            Dim shearReinfArea As Double = Return_Asw(concreteSection, aswLabel, project, report)

            ' The steel contribution already includes code.AllowShear, so it adds directly to the
            ' φVc term later.
            Dim steelShear As Double = ACI_Shear_ResistanceSteel(code.AllowShear, shearReinfArea, concreteSection.SteelYieldStrength, spacing, effectiveDepth, report, project)
            Dim minShearArea = 0.0R
            ' code.Index picks the minimum-area rule. Two resource-selected indices use the AREMA
            ' routines, the second the 2021 one, and all others use the ACI rule. The AREMA calls
            ' take one extra resource argument.
            Select Case code.Index
                Case BinaryResources.GetInt(73)
                    minShearArea = AREMA_AvMin(concreteSection.ConcreteStrength, report, shearArea, code, concreteSection.ShearSpacingVertical, concreteSection.SteelYieldStrength, effectiveDepth, PrestressAngle, project, BinaryResources.GetDouble(8))
                Case BinaryResources.GetInt(76)
                    minShearArea = AREMA_AvMin_2021(concreteSection.ConcreteStrength, report, shearArea, code, concreteSection.ShearSpacingVertical, concreteSection.SteelYieldStrength, effectiveDepth, PrestressAngle, project, BinaryResources.GetDouble(8))
                Case Else
                    minShearArea = ACI_AvMin(concreteSection.ConcreteStrength, report, shearArea, code, concreteSection.ShearSpacingVertical, concreteSection.SteelYieldStrength, effectiveDepth, PrestressAngle, project)
            End Select

            ' StrutSpacingCheck defaults to False and is only set when the prestress type is above
            ' a resource value.
            Dim StrutSpacingCheck As Boolean
            If concreteSection.PrestressType() > BinaryResources.GetInt(1) Then
                StrutSpacingCheck = BinaryResources.GetInt(0) <> 0
            End If

            ' The concrete stress depends on both the provided and the minimum area, so
            ' minShearArea must be found first; axial force, moment and shear come from Forces.
            Dim concreteStress = ACI_318_Shear_stress_vc(concreteSection.ConcreteStrength, report, shearReinfArea, minShearArea, Forces.AxialForce,
                                            concreteSection.Area, reinfRatio, effectiveDepth, code, project, StrutSpacingCheck, minDepth, Forces.MomentX, Forces.ShearX, AREMA_2021_Parallel)

            ' Turns the stress into a force over shearArea and applies code.AllowShear, giving
            ' φVc.
            Dim designConcreteShear = ACI_Return_PHI_Vc(shearArea, code.AllowShear, concreteStress, report, project)
            Dim maxSteelShear As Double
            ' The cap on the steel term follows the same code.Index split as the minimum area; for
            ' the 2021 index the parallel-legs flag picks a separate routine.
            Select Case code.Index
                Case BinaryResources.GetInt(73)
                    maxSteelShear = AREMA_2015_MaxShearReinforcementStrength(designConcreteShear, code.AllowShear, report, project)
                Case BinaryResources.GetInt(76)
                    If AREMA_2021_Parallel Then
                        report.Add_SimpleText("Stirrup legs act in parallel for 2021 AREMA vertical stirrups")
                        maxSteelShear = AREMA_2021_MaxShearReinforcementStrengthParallelBars(designConcreteShear, code.AllowShear, report, project)
                    Else
                        maxSteelShear = AREMA_2021_MaxShearReinforcementStrength(designConcreteShear, code.AllowShear, report, project)
                    End If
                Case Else
                    maxSteelShear = ACI_MaxShearReinforcementStrength(designConcreteShear, code.AllowShear, report, project)
            End Select
            ' When the steel term exceeds its cap, the cap is reported and used instead; for
            ' example, 260 capped at 200 gives 200.
            If steelShear > maxSteelShear Then
                report.Add_SimpleEqual(TextDecoder.Decode("", 60963),
                                       TextDecoder.Decode("", 63536),
                                       Math.Round(maxSteelShear, project.Style),
                                       project.Material)
                steelShear = Math.Min(steelShear, maxSteelShear)
            End If

            ' The design capacity is the steel term, possibly capped, plus φVc.
            Dim shearCapacity = steelShear + designConcreteShear
            report.Add_TwoParameterAdd(GeometryHelpers.ConfigTextTwo & "V<sub>s</sub> = ",
                                  "ϕV<sub>s</sub> = ",
                                 GeometryHelpers.ConfigTextTwo & "V<sub>s</sub>&nbsp;+&nbsp;",
                                 "ϕV<sub>s</sub> + ",
                                  GeometryHelpers.ConfigTextTwo & "V<sub>s</sub>&nbsp;+&nbsp;",
                                  "ϕVc",
                                  Math.Round(shearCapacity, project.Style),
                                  project.Material
                                  )
            ' If the absolute shear exceeds a resource multiple of φVc while the provided area is
            ' below the minimum, the computed sum is replaced by a fixed resource value. For
            ' example, with multiplier k and φVc 80, any |ShearX| above 80k with short Av triggers
            ' this.
            If Math.Abs(Forces.ShearX) > BinaryResources.GetDouble(IndexSeventeen) * designConcreteShear AndAlso shearReinfArea < minShearArea Then
                report.Add_SimpleText("(In section where Vu > 4 ϕ Vc, A<sub>vf</sub> does not meet A<sub>v</sub><sub>min</sub>)")
                shearCapacity = BinaryResources.GetDouble(8)
            End If
            ' The Double result is returned through the Object return type.
            Return shearCapacity
        End Function


        ''' <summary>
        ''' Follows ACI_Vcap_Rect up to φVc, but always uses the ACI minimum area. Instead of a
        ''' separate steel cap, it limits the total by a λ-based upper bound. The parallel flag
        ''' skips the minimum-area calculation and is forwarded to the stress routine.
        ''' </summary>
        Public Overloads Function ACI_Vcap_Rect_19(ByRef concreteSection As SectionModule.ConcreteSection,
                                              ByRef code As ConcreteCodeDefaults.ConcreteCode,
                                              ByRef report As FormulaFormatting.FractionBuilder,
                                              ByRef TopFibreCheck As Boolean,
                                              ByRef project As ProjectInfoHelper.ProjectInfo2,
                                              ByRef Forces As BeamLoadFunctions.BeamLoad,
                                               ByVal AREMA_2021_Parallel As Boolean) As Object
            Dim minDepth = concreteSection.Height / BinaryResources.GetDouble(DepthDivisor)
            Dim effectiveDepth As Double
            If TopFibreCheck = 0 Then
                effectiveDepth = concreteSection.Height - concreteSection.RStop(BinaryResources.GetInt(1)).CentreCoord
            Else
                effectiveDepth = concreteSection.Height - concreteSection.RSbot(BinaryResources.GetInt(1)).CentreCoord
            End If
            Dim reinfRatio = concreteSection.Return_ACI_pw(effectiveDepth)
            Dim spacing = concreteSection.ShearSpacingVertical
            Dim shearArea As Double = ACI_ReturnConcreteShearArea(concreteSection, BinaryResources.GetInt(0) <> 0, report, TopFibreCheck, project)
            Dim PrestressAngle = concreteSection.WebThickness
            Dim aswLabel As String


            Dim shearReinfArea As Double = Return_Asw(concreteSection, aswLabel, project, report)

            Dim steelShear As Double = ACI_Shear_ResistanceSteel(code.AllowShear, shearReinfArea, concreteSection.SteelYieldStrength, spacing, effectiveDepth, report, project)

            ' Starts from a resource value and stays there when AREMA_2021_Parallel is True, so
            ' the stress routine then receives that value as the minimum.
            Dim minShearArea = BinaryResources.GetDouble(8)

            If Not AREMA_2021_Parallel Then
                minShearArea = ACI_AvMin(concreteSection.ConcreteStrength, report, shearArea, code, concreteSection.ShearSpacingVertical, concreteSection.SteelYieldStrength, effectiveDepth, PrestressAngle, project)
            Else
                report.Add_SimpleText("Stirrup legs act in parallel for 2021 AREMA vertical stirrups")
            End If


            Dim StrutSpacingCheck As Boolean
            If concreteSection.PrestressType() > BinaryResources.GetInt(1) Then
                StrutSpacingCheck = BinaryResources.GetInt(0) <> 0
            End If

            Dim concreteStress = ACI_318_Shear_stress_vc(concreteSection.ConcreteStrength, report, shearReinfArea, minShearArea, Forces.AxialForce,
                                            concreteSection.Area, reinfRatio, effectiveDepth, code, project, StrutSpacingCheck, minDepth, Forces.MomentX, Forces.ShearX, AREMA_2021_Parallel)

            Dim designConcreteShear = ACI_Return_PHI_Vc(shearArea, code.AllowShear, concreteStress, report, project)

            'Upper limit to be applied to the shear capacity
            Dim λ = BinaryResources.GetDouble(93)

            ' vc_UL is the concrete strength term times λ, worked out by a factor routine from fc
            ' alone.
            Dim vc_UL = ACI_318_Shear_stress_vc_times_Factor(concreteSection.ConcreteStrength, report, project, λ, TextDecoder.Decode("", 62738))
            ' This is the force form of the upper limit: area × stress × AllowShear ×
            ' project.Ratio. For example, 60000 × 0.5 × 0.75 × 0.001 = 22.5.
            Dim Vu_UL = shearArea * vc_UL * code.AllowShear * project.Ratio
            report.Add_TwoParameterMultiply(
                         "V<sub>n</sub>",
                         "V<sub>c</sub>",
                         GeometryHelpers.ConfigTextTwo & "&nbsp;",
                         "b<sub>w</sub>",
                         "d",
                         "&lambda;&radic;f<sub>c</sub><sup>'</sup>&nbsp;&le;&nbsp;",
                          Math.Round(Vu_UL, BinaryResources.GetInt(3)),
                        project.Material)

            ' The limit adds concreteStress to Vu_UL, for example 1.2 + 22.5 = 23.7; the report
            ' shows it with project.Style plus a resource offset of decimals.
            Dim shearLimit = concreteStress + Vu_UL
            report.Add_TwoParameterAdd(
                         "V<sub>n</sub>",
                         "V<sub>c</sub>",
                         GeometryHelpers.ConfigTextTwo & "V<sub>n</sub>",
                         "b<sub>w</sub>",
                         "V<sub>n</sub>",
                         "V<sub>c</sub>",
                          Math.Round(shearLimit, project.Style + BinaryResources.GetInt(0)),
                        project.Material)

            ' Unlike ACI_Vcap_Rect, steelShear here is not capped on its own before the sum.
            Dim shearCapacity = steelShear + designConcreteShear

            report.Add_TwoParameterAdd(
                         GeometryHelpers.ConfigTextTwo & "V<sub>n</sub>",
                         "&phi;V<sub>c</sub>",
                         GeometryHelpers.ConfigTextTwo & "V<sub>s</sub>&nbsp;+&nbsp;",
                         "&phi;V<sub>s</sub>&nbsp;+&nbsp;",
                          GeometryHelpers.ConfigTextTwo & "V<sub>s</sub>&nbsp;+&nbsp;",
                          "b<sub>w</sub>",
                           Math.Round(shearCapacity, project.Style),
                         project.Material)


            ' For example, steel 120 plus φVc 80 gives 200; with shearLimit 180 the method reports
            ' and returns 180.
            If shearCapacity > shearLimit Then
                report.Add_SimpleEqual(
                         "ϕ</sub>V<sub>c</sub>&nbsp;+&nbsp;",
                         "V<sub>c</sub>",
                           Math.Round(shearLimit, project.Style),
                         project.Material)
                shearCapacity = shearLimit

            End If
            Return shearCapacity
        End Function



        ''' <summary>
        ''' Slab capacity is the concrete stress from the 2011 routine, which uses fc only, plus an
        ''' optional steel term for distributed shear bars, capped against the ACI maximum.
        ''' </summary>
        Public Overloads Function ACI_Vcap_Rect_Slab(ByRef concreteSection As SectionModule.ConcreteSection,
                                                    ByRef code As ConcreteCodeDefaults.ConcreteCode,
                                                    ByRef report As FormulaFormatting.FractionBuilder,
                                                    ByRef TopFibreCheck As Boolean,
                                                    ByRef project As ProjectInfoHelper.ProjectInfo2) As Object

            Dim concreteStress = ACI_318_2011_Shear_stress_vc(concreteSection.ConcreteStrength, report, project)
            Dim effectiveDepth As Double
            ' Same depth choice as the beam routines: False uses RStop, True uses RSbot.
            If TopFibreCheck = 0 Then
                effectiveDepth = concreteSection.Height - concreteSection.RStop(BinaryResources.GetInt(1)).CentreCoord
            Else
                effectiveDepth = concreteSection.Height - concreteSection.RSbot(BinaryResources.GetInt(1)).CentreCoord
            End If
            Dim spacing = concreteSection.ShearSpacingVertical
            Dim shearArea As Double = ACI_ReturnConcreteShearArea(concreteSection, BinaryResources.GetInt(0) <> 0, report, TopFibreCheck, project)
            ' φVc is formed before the steel term because the steel cap needs it.
            Dim designConcreteShear = ACI_Return_PHI_Vc(shearArea, code.AllowShear, concreteStress, report, project)
            ' Left at 0 when the spacing test fails, so the capacity is then φVc alone.
            Dim steelShear As Double
            ' Both spacings must pass the threshold; the horizontal one then divides the bar area.
            If concreteSection.ShearSpacingHorizontal > BinaryResources.GetDouble(8) And concreteSection.ShearSpacingVertical > BinaryResources.GetDouble(8) Then
                ' Spreads one bar area over the flange width at the horizontal spacing, for
                ' example 113 × 1000 / 200 = 565.
                Dim shearReinfArea As Double = (concreteSection.ShearRebar.SteelArea * concreteSection.FlangeWidth) / concreteSection.ShearSpacingHorizontal
                steelShear = ACI_Shear_ResistanceSteel(code.AllowShear, shearReinfArea, concreteSection.SteelYieldStrength, spacing, effectiveDepth, report, project)

                ' The cap on the steel term comes from φVc, with the same clamp as in
                ' ACI_Vcap_Rect.
                Dim maxSteelShear = ACI_MaxShearReinforcementStrength(designConcreteShear, code.AllowShear, report, project)
                If steelShear > maxSteelShear Then
                    report.Add_SimpleEqual("V<sub>c</sub>",
                                       "≤",
                                       Math.Round(maxSteelShear, project.Style),
                                       project.Material)
                    steelShear = Math.Min(steelShear, maxSteelShear)
                End If
            End If

            ' The total is steel term plus φVc; with no qualifying bars it equals φVc.
            Dim shearCapacity = steelShear + designConcreteShear
            report.Add_TwoParameterAdd(
                                   GeometryHelpers.ConfigTextTwo & "V<sub>s&nbsp;</sub>",
                                   "=&nbsp;",
                                     GeometryHelpers.ConfigTextTwo & "V<sub>s</sub>&nbsp;+&nbsp;",
                                     "&phi;V<sub>s&nbsp;</sub>+&nbsp;",
                                      GeometryHelpers.ConfigTextTwo & "V<sub>s</sub>&nbsp;+&nbsp;",
                                      "ϕV",
                                       Math.Round(shearCapacity, project.Style),
                                     project.Material)
            Return shearCapacity
        End Function

        ''' <summary>
        ''' Returns a value named fy built from d, fc, bf and A_Vf. Apply_fc_Limit selects between a
        ''' plain ratio and one scaled by sin + cos of an angle derived from A_Vf and bf. Both forms
        ''' are reported with a kN label.
        ''' </summary>
        Public Function ACI_Vs_COL(ByRef A_Vf As Double,
                                   ByRef d As Double,
                                   ByRef fc As Double,
                                   ByRef bf As Double,
                                   ByRef Apply_fc_Limit As Double,
                                   ByRef report As FormulaFormatting.FractionBuilder) As Double

            Dim fy As Double
            Dim ACI As Double
            If Apply_fc_Limit = BinaryResources.GetDouble(8) Then

                ' For example, d 500, fc 30, bf 300 and A_Vf 150 give 500 × 30 × 300 / 150 =
                ' 30000. An A_Vf of 0 gives infinity or NaN, because Double division raises no
                ' exception.
                fy = d * fc * bf / A_Vf
                report.Add_FractionTwoByOne(
                                    "V",
                                    "<sub>s</sub>",
                                    "--------------",
                                    "&nbsp;A<sub>vf</sub></sub>d",
                                    "",
                                    "f<sub>y</sub>",
                                    "b<sub>w</sub>&nbsp;d",
                                     "",
                                     "A<sub>vf</sub>",
                                     "",
                                     "",
                                      Math.Round(fy, BinaryResources.GetInt(2)),
                                    "kN")
            Else
                ' The angle, in radians, comes from a resource multiple of A_Vf/bf, and only this
                ' branch uses it.
                ACI = Math.Atan(BinaryResources.GetDouble(IndexSeventeen) * A_Vf / bf)
                report.Add_TwoParameterFraction(
                                    "V",
                                    "",
                                    "A<sub>vf</sub></sub>d",
                                    "&nbsp;A<sub>vf</sub></sub>d",
                                    "tan(45A<sub>vf</sub>d)",
                                    "",
                                     Math.Round(BinaryResources.GetDouble(IndexSeventeen) * A_Vf / bf),
                                     TextDecoder.Decode("", 59030))
                ' For display, the angle is scaled by the ratio of two resource values and rounded
                ' before the degree sign.
                report.Add_SimpleEqual(
                GeometryHelpers.ConfigTextThirteen,
                "",
                TextDecoder.Decode("", 58310),
                Math.Round(ACI * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(2)) & "°"
                )

                ' This is the same ratio as the other branch times sin θ + cos θ. At θ = 45° the
                ' factor is about 1.414, so 30000 becomes about 42426.
                fy = d * fc * (Math.Sin(ACI) + Math.Cos(ACI)) * bf / A_Vf
                report.Add_FractionTwoByOne(
                                    "V",
                                    "<sub>s</sub>",
                                    "--------------",
                                    "&nbsp;A<sub>vf</sub></sub>&nbsp;d",
                                    "",
                                    "f<sub>y</sub>",
                                     "b<sub>w</sub>&nbsp;d",
                                     "",
                                     "A<sub>vf</sub>",
                                     "&nbsp;A<sub>vf</sub></sub>d",
                                     "",
                                      Math.Round(fy, BinaryResources.GetInt(2)),
                                    "kN")

            End If

            Return fy
        End Function

        ''' <summary>
        ''' Gives φVc alone from the ACI 318 concrete stress, with no steel term. It shares the
        ''' depth, pw, minDepth and StrutSpacingCheck steps with the rectangular routines.
        ''' </summary>
        Public Overloads Function ComputeConcreteShearStrength(ByRef concreteSection As SectionModule.ConcreteSection,
                               ByRef code As ConcreteCodeDefaults.ConcreteCode,
                               ByRef report As FormulaFormatting.FractionBuilder,
                               ByRef TopFibreCheck As Boolean,
                               ByRef project As ProjectInfoHelper.ProjectInfo2,
                               ByRef Forces As BeamLoadFunctions.BeamLoad) As Double
            ' The shear area is a resource value rather than one derived from the section, and
            ' steelArea reaches the stress routine at its default of 0.
            Dim shearArea = BinaryResources.GetDouble(9)
            Dim steelArea As Double
            Dim effectiveDepth As Double
            If TopFibreCheck = 0 Then
                effectiveDepth = concreteSection.Height - concreteSection.RStop(BinaryResources.GetInt(1)).CentreCoord
            Else
                effectiveDepth = concreteSection.Height - concreteSection.RSbot(BinaryResources.GetInt(1)).CentreCoord
            End If
            Dim reinfRatio = concreteSection.Return_ACI_pw(effectiveDepth)
            Dim minDepth = concreteSection.Height / BinaryResources.GetDouble(DepthDivisor)
            Dim StrutSpacingCheck As Boolean
            If concreteSection.PrestressType() > BinaryResources.GetInt(1) Then
                StrutSpacingCheck = BinaryResources.GetInt(0) <> 0
            End If
            ' The minimum area is a resource value here, and the last stress argument is a
            ' resource-derived flag in the AREMA_2021_Parallel position.
            Dim minShearArea = BinaryResources.GetDouble(8)
            Dim concreteStress = ACI_318_Shear_stress_vc(concreteSection.ConcreteStrength, report, steelArea, minShearArea, Forces.AxialForce,
                                            concreteSection.Area, reinfRatio, effectiveDepth, code, project, StrutSpacingCheck, minDepth, Forces.MomentX, Forces.ShearX, BinaryResources.GetInt(1) <> 0)
            ' Multiplies the stress by shearArea and applies code.AllowShear, as in the other ACI
            ' routines.
            Return ACI_Return_PHI_Vc(shearArea, code.AllowShear, concreteStress, report, project)
        End Function

        ''' <summary>
        ''' Combines a GFRP concrete term and a laminate term into a factored strength. MeetsMinArea
        ''' and MaxSpacing report whether the spacing, bar size and area checks pass. The returned
        ''' strength is not reduced by those checks.
        ''' </summary>
        Public Overloads Function GFRP_LRFD_ShearCapacity(ByRef concreteSection As SectionModule.ConcreteSection,
                                                           ByRef gfrpLaminate As MaterialLibrary.Laminate,
                                                          ByRef code As ConcreteCodeDefaults.ConcreteCode,
                                                           ByRef report As FormulaFormatting.FractionBuilder,
                                                          ByRef Forces As BeamLoadFunctions.BeamLoad,
                                                           ByRef StoreFullResults As Boolean,
                                                           ByRef MeetsMinArea As Boolean,
                                                           ByRef MaxSpacing As Double,
                                                           ByVal ShearSpacingMeets As Boolean,
                                                            ByRef project As ProjectInfoHelper.ProjectInfo2,
                                                            ByRef SimpleDesign As Boolean,
                                                            ByRef ShearReinfCheck As Boolean,
                                                            ByRef DeflectionCheck As Boolean,
                                                            ByRef Beta As Double) As Double

            Dim minSize As Double

            ' shearArea comes from CodeSetting and depends on ShearReinfCheck and DeflectionCheck.
            Dim shearArea As Double = CodeSettings.CodeSetting.ReturnConcreteShearArea(concreteSection, ShearReinfCheck, DeflectionCheck, report, project)

            Dim fc As Double = concreteSection.ConcreteStrength
            ' The GFRP_Shear_stress_vc result is multiplied by the area to give the concrete term;
            ' fc is passed in its bw position.
            Dim concreteShear = GFRP_Shear_stress_vc(concreteSection, fc, report, project, gfrpLaminate) * shearArea

            Dim reinfArea As Double
            ' reinfArea is passed to Return_Vf_LRFD, and the checks below read it after this call.
            Dim reinforcementShear = CodeSettings.CodeSetting.Return_Vf_LRFD(gfrpLaminate, Beta, concreteSection, project, DeflectionCheck, report, SimpleDesign, reinfArea)

            ' For example, a factor k with Vf 40 and Vc 60 gives 100k.
            Dim shearStrength = BinaryResources.GetDouble(234) * (reinforcementShear + concreteShear)


            ' Whether the detailing checks run starts from a resource integer masked to its low
            ' byte.
            Dim checkReinforcement As Boolean = (BinaryResources.GetInt(0) And &HFF) <> 0

            ' In full design, a reinfArea equal to the resource constant switches
            ' checkReinforcement to the other resource flag.
            If SimpleDesign = False Then
                If reinfArea = BinaryResources.GetDouble(8) Then
                    checkReinforcement = (BinaryResources.GetInt(1) And &HFF) <> 0
                    ShearSpacingMeets = BinaryResources.GetInt(0) <> 0
                End If
            End If

            ' MeetsMinArea is reset before any check, so a value left by the caller is never kept;
            ' each failing check then sets it.
            MeetsMinArea = BinaryResources.GetInt(0) <> 0
            If checkReinforcement Then
                ' MaxSpacing is only written when the checks run; otherwise the caller's value is
                ' left as it was.
                MaxSpacing = CodeSettings.CodeSetting.MaxShearReinfSpacing(concreteSection, project)
                If concreteSection.ShearSpacingVertical > MaxSpacing Then
                    ShearSpacingMeets = BinaryResources.GetInt(1) <> 0
                Else
                    ShearSpacingMeets = BinaryResources.GetInt(0) <> 0
                End If
                ' Bar size and area are tested independently, and either failure sets MeetsMinArea
                ' the same way.
                If Not CodeSettings.CodeSetting.MeetsMinShearReinfSize(concreteSection, project, minSize) Then
                    MeetsMinArea = BinaryResources.GetInt(1) <> 0
                End If
                ' The minimum area from CodeSetting for this section and laminate is compared with
                ' reinfArea from Return_Vf_LRFD.
                Dim minArea As Double = CodeSettings.CodeSetting.MinShearReinfArea(concreteSection, gfrpLaminate, project)
                If reinfArea < minArea Then
                    MeetsMinArea = BinaryResources.GetInt(1) <> 0
                End If
            End If
            Return shearStrength
        End Function
    End Class


End Module
