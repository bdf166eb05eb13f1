' Rewrites the ultimate tip capacity of a driven open steel or plain concrete pile for stage MyN.
' The new value combines two parts: a term over the full tip area minus the soil bearing area, and
' a plug term taken from internal shaft friction. AdjustTipResistanceForDrivenOpenPilesAuto reads
' the bottom section's geometry and calls CalculatePlugInnerResistance. That function builds a
' modified stress-point copy through SetInnerPlugStressPoints and reruns the shaft shear
' calculation on it. The tip results for MyN must already exist, because CAPGEOULT is overwritten
' and CAPGEO is scaled by the same ratio.
Imports HelixPile.MOD_DesignSection
Imports HelixPile.MOD_SoilCodes
Imports HelixPile.MODsoils


Partial Module MOD_PileSettlementAnalysis


#Region "DrivenOpenPile nodeFlag==1   automatic|user input"

    Partial Public Class PileAnalysisCalculator
        ' SteelBeamSection.Type of a driven open profile: 0 the H (I) section, 1 the pipe, 5 the
        ' rectangular hollow box (bf by D), as the section readers and sType set them.
        Private Enum BeamType
            H = 0
            UB = 1
            BIS = 5
        End Enum
        Public Sub AdjustTipResistanceForDrivenOpenPilesAuto(ByRef P3 As CountryLookup.ProjectModel, ByVal MyN As Integer, ByVal MyB As BoringHelpers.Boring, ByVal nF As Integer, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef DS1 As SummaryTableBuilder.DesignSection, ByRef UseSoilBonds As Boolean, ByRef UseCustomLineMode As Boolean, ByRef UseSlopeCodeB As Boolean, ByRef tempECHO As String, ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef MyXL As FormulaFormatting.FractionBuilder, ByRef HP As Helical_Pile, ByRef HA As Helical_Analysis_Settings, ByRef HRES As HelicalPileResults, OptionLimitSVEtoTopOfPile As Boolean)
            ' Uses the last entry of HP.Li; its NonHelicalIndex picks the section whose areas and
            ' geometry drive the rest of the method.
            Dim [iN] As Integer = HP.Li(HP.Li.Count - 1).NonHelicalIndex
            ' Both areas are scaled by ConvDX squared. The full area depends on the plugged flag,
            ' while the soil area is always asked for with True. A soil area of zero or less
            ' leaves the tip result unchanged.
            Dim dAreaTipFullLoop As Double = ModMain.NonHelicalSections([iN]).getAbearing(HP.PileTipIsPlugged) * (MOD_3D_Project.GeneralInfo.ConvDX ^ 2)
            Dim dAreaTipSoilLoop As Double = ModMain.NonHelicalSections([iN]).getAbearingSoil(True) * (MOD_3D_Project.GeneralInfo.ConvDX ^ 2)
            If dAreaTipSoilLoop <= 0.0 Then Exit Sub

            Dim SX As ConcreteSection = ModMain.NonHelicalSections([iN]).GetConcreteSection

            Dim Htot As Double = 0.0
            Dim iProf As Integer = 1
            Dim innerWidth As Double = 0.0
            Dim innerHeight As Double = 0.0
            ' Htot becomes the size passed to the German factors, and for H and box sections it is
            ' the diagonal of bf and D. iProf keeps the section type so the formula below can be
            ' chosen.
            If SX.Type = ConcreteSectionType.STEELBEAM Then
                If SX.SteelBeams.Count = 0 Then Exit Sub
                Dim MyBeam As PositionedSteelBeam = SX.SteelBeams(0)
                Htot = MyBeam.SteelSection.D * DS1.ProjectInfo.ConvDX
                Select Case MyBeam.SteelSection.Type
                    Case BeamType.BIS
                        Htot = Math.Sqrt(MyBeam.SteelSection.bf ^ 2 + MyBeam.SteelSection.D ^ 2)
                        innerWidth = MyBeam.SteelSection.bf * DS1.ProjectInfo.ConvDX
                        innerHeight = MyBeam.SteelSection.D * DS1.ProjectInfo.ConvDX
                    Case BeamType.H
                        Htot = Math.Sqrt(MyBeam.SteelSection.bf ^ 2 + MyBeam.SteelSection.D ^ 2)
                        innerWidth = MyBeam.SteelSection.bf * DS1.ProjectInfo.ConvDX
                        innerHeight = MyBeam.SteelSection.D * DS1.ProjectInfo.ConvDX
                    Case BeamType.UB
                        'do nothing
                End Select
                iProf = MyBeam.SteelSection.Type

            ElseIf SX.Type = ConcreteSectionType.SIMPLE_CONCRETE Then
                ' Plain concrete keeps iProf at 1, so under the automatic method it follows the
                ' pipe (UB) formula.
                Htot = SX.Height * DS1.ProjectInfo.ConvDX
            Else
                'exit sub do not adjust shaft geotechnical resistance!!
                Exit Sub
            End If

            Dim dMyHeight As Double = Htot
            ' With UnitSystem 1 the sizes are converted from feet to metres, because the plug
            ' factors and clamps below work in metres.
            If DS1.ProjectInfo.UnitSystem = 1 Then
                dMyHeight *= 0.3048
                innerWidth *= 0.3048
                innerHeight *= 0.3048
            End If

            Dim AreaSoilTipIN As Double = dAreaTipFullLoop - dAreaTipSoilLoop

            ' A value of -1 marks that no branch produced a result. A plug method or section type
            ' not handled below therefore leaves the tip capacities untouched.
            Dim dValue As Double = -1
            ' Kept so CAPGEO can be rescaled after CAPGEOULT is overwritten.
            Dim dCapGeoUltInitial As Double = HRES.MyTipPlate.CAPGEOULT(MyN)

            Select Case HA.PlugAnalysisMethod
                Case MethodPlug.AutomaticUserFactor

                    Select Case iProf
                        Case BeamType.UB
                            Dim MyPlugIN As Double = CalculatePlugInnerResistance(P3, MyN, MyB, nF, MySoils, tempUserCode, DS1, UseSoilBonds, UseCustomLineMode, UseSlopeCodeB, tempECHO, STRP, MyXL, HP, HA, HRES, OptionLimitSVEtoTopOfPile)
                            ' Mysigma is the unit tip pressure, the ultimate tip capacity over the
                            ' tip plate area Ah, which is then spread over the two areas.
                            Dim Mysigma As Double = HRES.MyTipPlate.CAPGEOULT(MyN) / HP.MyTipPlate.Ah
                            Dim Rugh1 As Double = 2.25 * Math.Exp(-1.85 * dMyHeight)
                            Dim Rugh2 As Double = Math.Exp(-0.85 * dMyHeight)

                            Dim Tsigma As Double = Mysigma * dAreaTipSoilLoop
                            Dim Msigma As Double = Mysigma * AreaSoilTipIN
                            Dim MyRugh As Double = Tsigma * Rugh1
                            Dim MyCapBOT As Double = MyPlugIN

                            ' psi weights the soil term and X weights the inner plug term. For a
                            ' 1.0 m section psi is 0.5, X is 0.63 and Rugh1 is 2.25·e^-1.85, about
                            ' 0.354. So dValue = Msigma + 0.5·0.354·Tsigma + 0.63·MyPlugIN.
                            Dim psivalue As Double = GermanInnerfactorPSIforPlug(dMyHeight)
                            Dim Xvalue As Double = GermanInnerfactorXforPlug(dMyHeight)

                            dValue = Msigma + psivalue * MyRugh + Xvalue * MyCapBOT

                        Case BeamType.BIS, BeamType.H
                            Dim MyPlugIN As Double = CalculatePlugInnerResistance(P3, MyN, MyB, nF, MySoils, tempUserCode, DS1, UseSoilBonds, UseCustomLineMode, UseSlopeCodeB, tempECHO, STRP, MyXL, HP, HA, HRES, OptionLimitSVEtoTopOfPile)
                            Dim Mysigma As Double = HRES.MyTipPlate.CAPGEOULT(MyN) / HP.MyTipPlate.Ah
                            ' The inner sizes are clamped to 0.3–1.0 m and 0.29–0.5 m before the
                            ' exponential. For example, 0.5 by 0.3 gives Rugh1 = 0.65·e^-0.33,
                            ' about 0.467.
                            innerHeight = Math.Max(innerHeight, 0.3)
                            innerHeight = Math.Min(innerHeight, 1.0)
                            innerWidth = Math.Max(innerWidth, 0.29)
                            innerWidth = Math.Min(innerWidth, 0.5)

                            Dim Rugh1 As Double = 0.65 * Math.Exp(-2.2 * innerHeight * innerWidth)


                            Dim Tsigma As Double = Mysigma * dAreaTipSoilLoop
                            Dim Msigma As Double = Mysigma * AreaSoilTipIN
                            Dim MyRugh As Double = Tsigma * Rugh1
                            Dim MyCapBOT As Double = MyPlugIN

                            ' The soil term is capped by the inner plug resistance. When that call
                            ' finds no stress points it returns -1, which then wins the minimum.
                            dValue = Msigma + Math.Min(MyRugh, MyCapBOT)


                    End Select


                Case MethodPlug.UserInputKp 'user input

                    ' The user Kp is applied to the lateral factors inside
                    ' CalculatePlugInnerResistance. Here the soil term is therefore used
                    ' unfactored (kdrill 1) and only capped by the plug resistance.
                    Dim MyPlugIN As Double = CalculatePlugInnerResistance(P3, MyN, MyB, nF, MySoils, tempUserCode, DS1, UseSoilBonds, UseCustomLineMode, UseSlopeCodeB, tempECHO, STRP, MyXL, HP, HA, HRES, OptionLimitSVEtoTopOfPile)
                    Dim Mysigma As Double = HRES.MyTipPlate.CAPGEOULT(MyN) / HP.MyTipPlate.Ah

                    Dim Tsigma As Double = Mysigma * dAreaTipSoilLoop
                    Dim Msigma As Double = Mysigma * AreaSoilTipIN
                    'effect by Plugging 20201029
                    Dim kdrill As Integer = 1
                    Dim MyRugh As Double = Tsigma * kdrill
                    Dim MyCapBOT As Double = MyPlugIN

                    dValue = Msigma + Math.Min(kdrill * MyRugh, MyCapBOT)


            End Select


            'ADJUST LOADS
            If dValue < 0 Then
                Exit Sub
            End If

            ' CAPGEO is multiplied by the ratio of the new to the initial ultimate value, so the
            ' design value keeps its ratio to the ultimate. For example, 400 falling to 300 scales
            ' CAPGEO by 0.75.
            HRES.MyTipPlate.CAPGEOULT(MyN) = dValue
            Dim Ftip As Double = dValue / dCapGeoUltInitial
            HRES.MyTipPlate.CAPGEO(MyN) *= Ftip

        End Sub 'AdjustTipResistanceForDrivenOpenPilesAuto

        ''' <summary>
        ''' Calculate  user input Kp factor on shaft pile elements to  get N.Hanna plug resistance
        ''' </summary>
        ''' <param name="MyN"></param>
        ''' <param name="DS"></param>
        ''' <param name="HP"></param>
        Function CalculatePlugInnerResistance(ByRef P3 As CountryLookup.ProjectModel, ByVal MyN As Integer, ByVal MyB As BoringHelpers.Boring, ByVal nF As Integer, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef DS As SummaryTableBuilder.DesignSection, ByRef UseSoilBonds As Boolean, ByRef UseCustomLineMode As Boolean, ByRef UseSlopeCodeB As Boolean, ByRef tempECHO As String, ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef MyXL As FormulaFormatting.FractionBuilder, ByRef HP As Helical_Pile, ByRef HA As Helical_Analysis_Settings, ByRef HRES As HelicalPileResults, OptionLimitSVEtoTopOfPile As Boolean)

            ' Filled ByRef with the index of the plug bottom stress point.
            Dim iPLUG As Integer = 0
            Dim SCr As MOD_HelicalPileResults.StressPoint = SetInnerPlugStressPoints(MyN, DS.Stages(MyN), STRP, HP, iPLUG)
            ' A copy without depths counts as no plug and returns -1.
            If SCr.Z Is Nothing Then Return -1
            ' MyXL is not passed on; a fresh builder takes the formula output of this extra shear
            ' pass.
            Dim myResults As New FormulaFormatting.FractionBuilder
            CalculateStressPointDesignShearNH(P3, MyN, MyB, nF, MySoils, tempUserCode, DS, UseSoilBonds, UseCustomLineMode, UseSlopeCodeB, tempECHO, SCr, myResults, HP, HA, HRES, OptionLimitSVEtoTopOfPile, True, True)


            ' 1.25 is the lateral factor for the automatic method, and the user Kp method replaces
            ' it with HA.PlugKfactor.
            Dim AdjustFactorPlug As Double = 1.25
            Select Case HA.PlugAnalysisMethod
                Case MethodPlug.AutomaticUserFactor

                Case MethodPlug.UserInputKp
                    AdjustFactorPlug = HA.PlugKfactor

            End Select

            'reset initial geotechnical resistance along shaft
            For iLI As Integer = 0 To iPLUG
                ' This runs after the shear pass has filled the values. Points from the top down
                ' to the plug bottom then carry no shaft friction, cohesion or lateral factor, so
                ' only deeper points contribute.
                SCr.tf_shaft(iLI) = 0.0
                SCr.KhLat(iLI) = 0.0
                SCr.c(iLI) = 0.0
                SCr.fr(iLI) = 0.0
            Next
            'adjust
            For iLI As Integer = iPLUG To SCr.Z.GetUpperBound(0)
                ' The loop starts at iPLUG, which was just zeroed, so in effect only deeper points
                ' are scaled.
                SCr.KhLat(iLI) *= AdjustFactorPlug
            Next

            ' Return_ShaftGEoNH sums the shaft resistance of the modified copy, and that sum is
            ' returned as the inner plug resistance.
            Dim dPlugInternalGeo As Double = Return_ShaftGEoNH(DS, SCr, HP)

            Return dPlugInternalGeo
        End Function 'CalculatePlugInnerResistance

        Function SetInnerPlugStressPoints(ByRef MyN As Integer, ByRef ST As StageListHelpers.StageSettings, ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef SP As Helical_Pile, ByRef iPLUG1 As Integer) As MOD_HelicalPileResults.StressPoint
            'set geological properties of stress points


            Dim myPlugDepth As Double = STRP.D_Shaft(0) * 0.2
            ' The default plug depth is 0.2 times the first shaft diameter D_Shaft(0);
            ' PlugDepthMode 1 replaces it with the user value.
            If ST.GeneralInfo.PlugDepthMode = 1 Then myPlugDepth = ST.GeneralInfo.PlugDepthUser

            Dim SCR As New MOD_HelicalPileResults.StressPoint

            Dim sPlug0 As Integer = STRP.Z.GetUpperBound(0)
            Dim iPLUG0 As Integer = 0
            Dim iPLUG As Integer = iPLUG0
            ' iPLUG0 becomes the point just above the first one with positive effective stress. If
            ' no point has positive effective stress, it stays 0.
            For iL1 As Integer = 1 To sPlug0
                If STRP.SVeff(iL1) > 0.0 Then
                    iPLUG0 = iL1 - 1
                    Exit For
                End If
            Next


            ' iPLUG is the first deeper point at least the plug depth away from iPLUG0. If none
            ' reaches that depth, iPLUG stays 0.
            For iL1 As Integer = iPLUG0 + 1 To sPlug0

                If MOD_PileSettlementAnalysis.StressPointDistanceFromNodes(iPLUG0, iL1, STRP) >= myPlugDepth Then
                    iPLUG = iL1
                    Exit For

                End If

            Next

            ' SV0 is the total stress gained between iPLUG0 and iPLUG, and it is removed from all
            ' deeper points.
            Dim SV0 As Double = STRP.SVtot(iPLUG) - STRP.SVtot(iPLUG0)

            MOD_HelicalPileResults.CopyStressPoint(STRP, SCR)

            ' Down to iPLUG the copy has no effective stress and no strength, and total stress
            ' equals the pore pressure U.
            For iL As Integer = 0 To iPLUG
                SCR.SVeff(iL) = 0.0
                SCR.SVtot(iL) = SCR.U(iL)
                SCR.SL(iL).Cohesion = 0.0
                SCR.SL(iL).FrictionAngle = 0.0
            Next

            ' For example, with SV0 = 30, a point with SVtot 80 and U 20 becomes SVtot 50 and
            ' SVeff 30. Both values are floored at zero.
            For iL As Integer = iPLUG + 1 To sPlug0
                SCR.SVtot(iL) = SCR.SVtot(iL) - SV0
                SCR.SVtot(iL) = Math.Max(SCR.SVtot(iL), 0.0)
                SCR.SVeff(iL) = SCR.SVtot(iL) - SCR.U(iL)
                SCR.SVeff(iL) = Math.Max(SCR.SVeff(iL), 0.0)

            Next

            ' Hands the plug bottom index back to the reset and scaling loops in
            ' CalculatePlugInnerResistance.
            iPLUG1 = iPLUG

            Return SCR


        End Function 'SetInnerPlugStressPoints

        ''' <summary>
        ''' psi is 1 up to 0.5 m and 0 from 1.5 m, falling linearly in between; for example, 0.8 m
        ''' gives 0.7.
        ''' </summary>
        Function GermanInnerfactorPSIforPlug(ByRef dMeters As Double) As Double

            'German factor psi
            If dMeters <= 0.5 Then
                Return 1.0
            ElseIf dMeters >= 1.5 Then
                Return 0.0
            Else
                Return 1.5 - dMeters
            End If


        End Function 'GermanInnerfactorPSIforPlug


        ''' <summary>
        ''' X is 0 up to 0.5 m and 1 from 1.5 m. The quadratic between meets both ends, giving 0 at
        ''' 0.5 m, 1.0 at 1.5 m and 0.63 at 1.0 m.
        ''' </summary>
        Function GermanInnerfactorXforPlug(ByRef dMeters As Double) As Double

            'German factor X
            If dMeters <= 0.5 Then
                Return 0.0
            ElseIf dMeters >= 1.5 Then
                Return 1.0
            Else
                Return -0.52 * dMeters ^ 2 + 2.04 * dMeters - 0.89
            End If

        End Function 'GermanInnerfactorXforPlug


    End Class 'PileAnalysisCalculator


#End Region 


End Module 'MOD_PileSettlementAnalysis 
