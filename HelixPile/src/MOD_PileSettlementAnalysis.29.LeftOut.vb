' Computes a pile's weight by integrating per-stress-point values along its length, and runs the
' steel structural capacity checks for each load stage. For a single stage, the axial load is
' split into compression or tension, an area stress ratio is formed, the beam checker is run, and
' the capacities and ratios stored in RES are reduced. The stress-point routine dispatches on pile
' type to per-point combined checks and builds one formula builder per point. It then copies the
' formulas of the point with the highest stress check into the stage report and raises the running
' maxima held in RES.
Option Strict Off
Option Explicit On

Partial Module MOD_PileSettlementAnalysis


    Partial Public Class PileAnalysisCalculator

        ''' <summary>
        ''' Each stress point gets a value from the HP.Li segment whose NonHelicalIndex matches the
        ''' point's section ID. The values are then integrated with the trapezoid rule over the
        ''' spacing between consecutive points. A point with no matching segment, or a tapered
        ''' segment whose section type is neither 3 nor 4, keeps the value 0.
        ''' </summary>
        Public Shared Function CalculatePileWeightOnStressPoints(ByRef STRP As MOD_HelicalPileResults.StressPoint, ByVal capVal As List(Of Double), ByRef LoadType As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyXML As FormulaFormatting.FractionBuilder, ByRef MCONC() As MaterialRoutines.Material, ByRef MSTL() As MaterialRoutines.Material, ByRef MTIMB() As MaterialRoutines.Material, ByRef HP As Helical_Pile) As Double
            'Int (StressPointDistanceBetweenNodes (x)*(yi+(STRP.X(b-1))/Li)dx, a, b)
            Dim dX As Double
            ' Holds one entry per stress point, indices 0 to UB, filled in the loop below.
            Dim capValSp(STRP.X.GetUpperBound(0)) As Double 'capcacity at stress points
            Dim PileWeigth As Double
            Dim UB As Integer = STRP.X.GetUpperBound(0)
            Dim b, i As Integer
            Dim mySecI As Integer
            Dim LocatDist As Single
            Dim S1 As Object
            Dim S2 As Object
            ' The loop index is 1-based, so b - 1 addresses the stress point and i - 1 addresses
            ' the segment.
            For b = 1 To UB + 1
                For i = 1 To HP.Li.Count
                    ' The first matching segment decides the value, because every branch that
                    ' assigns leaves the inner loop.
                    If HP.Li(i - 1).NonHelicalIndex = STRP.NHsectionID(b - 1) Then
                        If HP.Li(i - 1).IsTampered Then
                            mySecI = b - 1
                            ' Worked example: a point 5 from the start on a segment with Li = 8
                            ' and dL = 2 gives (5 - 8) / -2 = 1.5. The result is kept as a Single.
                            LocatDist = (StressPointDistanceFromStart(mySecI, STRP) - HP.Li(i - 1).Li) / -HP.Li(i - 1).dL 'so the distance is from the 1.tip level
                            If ModMain.NonHelicalSections(HP.Li(i - 1).NonHelicalIndex).SectionType = 4 Then
                                S1 = ModMain.NonHelicalSections(HP.Li(i - 1).NonHelicalIndex).getAbearing(HP.PileTipIsPlugged, 0, HP.Li(i - 1).PreviousSection, True)
                                S2 = ModMain.NonHelicalSections(HP.Li(i - 1).NonHelicalIndex).getAbearing(HP.PileTipIsPlugged, LocatDist, HP.Li(i - 1).PreviousSection, True)
                                ' Scales the segment value by the bearing-area ratio at the point
                                ' against the ratio at distance 0. For example, capVal 10 with S1
                                ' = 0.2 and S2 = 0.1 gives 5.
                                capValSp(b - 1) = capVal(i - 1) * S2 / S1
                                Exit For
                            ElseIf ModMain.NonHelicalSections(HP.Li(i - 1).NonHelicalIndex).SectionType = 3 Then
                                Dim mySec As ConcreteSection = ModMain.NonHelicalSections(HP.Li(i - 1).NonHelicalIndex).getConcreteSection
                                ' For type 3 tapered sections the concrete section weight replaces
                                ' the supplied segment value entirely.
                                capValSp(b - 1) = mySec.GetWeight(MyI, MCONC, MTIMB, MSTL, ModMain.RebarSteel)
                                Exit For
                            End If
                        Else
                            ' A segment that is not tapered passes its supplied value through
                            ' unchanged.
                            capValSp(b - 1) = capVal(i - 1)
                            Exit For
                        End If
                    End If
                Next
            Next
            ' Visits each adjacent pair of points (i, i + 1), so n points give n - 1 intervals.
            For i = 0 To STRP.X.GetUpperBound(0) - 1
                Dim k As Integer = i + 1
                dX = StressPointDistanceFromNodes(i, k, STRP)
                ' Trapezoid step: values 2 and 4 over dX = 3 add (2 + 4) * 3 / 2 = 9.
                PileWeigth = PileWeigth + (capValSp(i) + capValSp(i + 1)) * dX / 2
            Next
            Return PileWeigth
        End Function

        ''' <summary>
        ''' Runs the single-stage check for each stage index in SP.IsActive, but only for helical
        ''' piles and active stages. HA must hold an entry for every such index.
        ''' </summary>
        Public Sub CalculateStructuralCapAllStages(ByRef SP As Helical_Pile, ByRef DS As SummaryTableBuilder.DesignSection, ByRef H() As Helical_Anchor, ByRef RES As HelicalPileResults, ByRef MyAxLoads As LoadGroup, ByRef HA As List(Of Helical_Analysis_Settings))

            For i As Integer = 0 To SP.IsActive.GetUpperBound(0)
                If SP.IsHelical Then
                    If SP.IsActive(i) Then
                        ' Each stage writes into its own report builder RES.MyXML(i) and uses its
                        ' own analysis settings HA(i).
                        CalculateStructuralCapacityWithCodes(i, SP, DS, H, RES.MyXML(i), MyAxLoads, RES, HA(i))
                    End If
                End If
            Next

        End Sub

        Public Sub CalculateStructuralCapacityWithCodes(ByRef MyN As Integer, ByRef SP As Helical_Pile, ByRef DS As SummaryTableBuilder.DesignSection, ByRef H() As Helical_Anchor, ByRef MyXL As FormulaFormatting.FractionBuilder, ByRef MyAxlLoads As LoadGroup, ByRef RES As HelicalPileResults, ByRef HA As Helical_Analysis_Settings)

            Dim MyBeamLoad As BeamLoad
            Dim beamCheck As SteelBeamXml.BeamCheckData
            Dim STIF As SteelBeamXml.SteelBeamSection
            Dim LoadFactor As Double
            Dim modNo As Integer

            ' Builds the steel section STIF for this stage from the anchor at SP.Index; both beam
            ' checks below use it.
            PassToSteelBeam(STIF, H(SP.Index), MyN, RES, SP)

            ' A positive primary axial force counts as compression. Zero or negative goes to the
            ' tension branch and is reported with its sign flipped.
            If MyAxlLoads.AxialPrimary(MyN) > 0 Then 'in compression
                MyXL.Add_SimpleText("Pile is in compression for stage " & MyN)
                MyXL.Add_SimpleEqual("F", "comp", Math.Round(MyAxlLoads.AxialPrimary(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF)
                PassLoadToBeamLoad(MyAxlLoads, MyBeamLoad, MyN, False)
            Else
                MyXL.Add_SimpleText("Pile is in tension for stage " & MyN)
                MyXL.Add_SimpleEqual("F", "tension", Math.Round(-MyAxlLoads.AxialPrimary(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF)
                PassLoadToBeamLoad(MyAxlLoads, MyBeamLoad, MyN, True)
            End If

            ' A zero or negative allowable means no section remains, so the ratio gets the flag
            ' value 100 instead of dividing.
            If RES.PallSTR(MyN) > 0 Then 'if resistance stress check is zero then the section is lost due to corossion 
                ' Example: a design force of 50 against PallSTR = 100 gives 0.5.
                RES.StressCheckSTRcomp(MyN) = Math.Abs(MyBeamLoad.AxialForce) / RES.PallSTR(MyN) 'stress check only in compression
                MyXL.Add_TwoParameterFractionExtended("Stress check STR", "basic", "F", "Design", "", "P", "Design.STR", "", System.Math.Round(RES.StressCheckSTRcomp(MyN), 3), " (structural check)", System.Math.Round(Math.Abs(MyBeamLoad.AxialForce), MOD_3D_Project.Project3D.GeneralInfo.RoundF), 1, 1, System.Math.Round(RES.PallSTR(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF))
                If RES.StressCheckSTRcomp(MyN) > 1 Then
                    MyXL.Add_SimpleText("Warning: Design load exceeds design structural capacity (Stress check is greater than 1.0)")
                End If
            Else
                RES.StressCheckSTRcomp(MyN) = 100
                MyXL.Add_SimpleText("Warning: Design load exceeds design structural capacity (Design capacity is zero, section lost due to corrosion)")
            End If

            LoadFactor = 1
            ' The factor applies only when the steel code record is enabled and the stage asks for
            ' the wall factor. After this point MyBeamLoad stays factored for both analyses.
            If SteelCodes.CodeRecords(DS.SteelCodeIndex).IsEnabled And DS.Stages(MyN).UseWallFS Then
                LoadFactor = DS.Stages(MyN).FS_STR_Wall

                MultiplyBeamLoadsByFactor(MyBeamLoad, LoadFactor)
                MyXL.Add_SimpleEqual("Multiply loads by load factor LF", "user", Math.Round(LoadFactor, 3), " since design code is LRFD")
            End If

            PassBeamCheckOptions(beamCheck, MyN, DS, RES)
            Dim MyXLhlp As New FormulaFormatting.FractionBuilder
            Dim BC As New SteelDesignChecks.BeamChecker
            ' First analysis with the stage's own steel code; it fills beamCheck, whose
            ' StressCheck is compared below.
            BC.Analyze_SteelBeamComb(STIF, MyBeamLoad, beamCheck, Nothing, SteelCodes.CodeRecords(DS.SteelCodeIndex), DS.ProjectInfo.UnitSystem, Nothing, False, MyXL, DS.ProjectInfo) 'don't need to calculate Pa for service state since resistance can not be greater than factored ultimate resistance, stresses will be smaller anyway


            'If service resistance is greater than factored ultimate then we should try the higher load case
            'the idea is that this stage may control resistance.
            If MyAxlLoads.AxialPrimary(MyN) > 0 Then
                ' When the beam check is harsher than the area check, the allowable is reduced in
                ' proportion. For example, PallSTR 100, area ratio 0.5 and beam ratio 0.8 give 100
                ' * 0.5 / 0.8 = 62.5.
                If RES.StressCheckSTRcomp(MyN) < beamCheck.StressCheck Then
                    If RES.PallSTR(MyN) > 0 Then
                        RES.PallSTR(MyN) *= RES.StressCheckSTRcomp(MyN) / beamCheck.StressCheck
                        MyXL.Add_TwoParameterFraction("P", "DES.STR", "P.design x STR", "basic", System.Math.Round(beamCheck.StressCheck, 3), "", System.Math.Round(RES.PallSTR(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF)
                    Else
                        ' Reached only when PallSTR is zero or negative, so the result is the
                        ' lesser of that value and the checker's Pa.
                        RES.PallSTR(MyN) = Math.Min(RES.PallSTR(MyN), beamCheck.Pa)
                    End If
                End If
            End If

            ' The stage ratio becomes the larger of the area ratio and the beam-check ratio.
            RES.StressCheckSTRcomp(MyN) = Math.Max(RES.StressCheckSTRcomp(MyN), beamCheck.StressCheck)
            MyXL.Add_SimpleEqual("Stress check STR", "2", Math.Round(RES.StressCheckSTRcomp(MyN), 3), " maximum from area check and buckling.")
            MyXL.Add_SimpleText("Calculate ultimate structural capacity:")
            ' Service codes use code record 2 for the ultimate run; other codes reuse the stage's
            ' own code.
            modNo = 2
            If Not SteelCodes.CodeRecords(DS.SteelCodeIndex).IsService Then
                modNo = DS.SteelCodeIndex
            End If

            ' Second analysis; it overwrites beamCheck with the results for the chosen ultimate
            ' code.
            BC.Analyze_SteelBeamComb(STIF, MyBeamLoad, beamCheck, Nothing, SteelCodes.CodeRecords(modNo), DS.ProjectInfo.UnitSystem, Nothing, False, MyXL, DS.ProjectInfo)

            ' Takes the lesser of the stored value and the new Pa, so whatever RES.PultSTR held on
            ' entry acts as an upper bound.
            RES.PultSTR(MyN) = Math.Min(RES.PultSTR(MyN), beamCheck.Pa)
            MyXL.Add_SimpleEqual("P", "CAP.STR.ULT", Math.Round(RES.PultSTR(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF & " structural capacity")
            CheckMechanicalStrength(SP, H(SP.Index), MyN, DS, SteelCodes.CodeRecords(DS.SteelCodeIndex), MyXL, RES, HA)

        End Sub

        ''' <summary>
        ''' Runs combined checks at every stress point for one stage. It dispatches on
        ''' SP.GeneralType: 0 is non-helical, 1 is helical and 2 is stone column. It can pass the
        ''' critical point's formulas to the stage report, and it always updates the overall maxima.
        ''' </summary>
        Public Sub CalculateStructuralCapacityWithCodesStressPoints(ByRef MyN As Integer, ByRef SP As Helical_Pile, ByRef DS As SummaryTableBuilder.DesignSection, ByRef H() As Helical_Anchor, ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef HA As Helical_Analysis_Settings, ByRef RES As HelicalPileResults, ByRef MyAxLoads As LoadGroup, ByVal OptRecalcNHenvelopes As Boolean, ByVal OptPassCriticalToRES As Boolean)

            Dim i As Integer
            Dim xtra() As FormulaFormatting.FractionBuilder
            Dim UB As Integer

            UB = STRP.PYpileRES.GetUpperBound(0)
            ' One formula builder per stress point, so the critical point's equations can be
            ' picked out afterwards.
            ReDim xtra(UB)

            Select Case SP.GeneralType
                Case 0 'nonhelical pile
                    'first we have to redetermine the axial capacity of the section as axial capctity is redetermined for stageses
                    If OptRecalcNHenvelopes And Not IgnoreGlobalCapacityRecalc Then 'sometimes in automatic analysis we wish to skip this step because we recalcultaed the global pile resistance just a step ago
                        ' Re-parametrizes the section types 3 and 4 before the plastic moments are
                        ' reset from them.
                        For i = 1 To ModMain.NonHelicalSections.Count
                            If ModMain.NonHelicalSections(i - 1).SectionType = 3 OrElse ModMain.NonHelicalSections(i - 1).SectionType = 4 Then
                                'redetermine the axial capacity of concrete section only of they are of concrete type
                                ModMain.NonHelicalSections(i - 1).ParametrizationConcreteDetailedSection(DS.ConcCodeIndex)
                            End If
                        Next
                        SetMPlsForNonHelicalSections(DS)
                    Else
                        ' Even when recalculation is skipped, the plastic moments are built once
                        ' if they do not exist yet.
                        If MPLwithConc Is Nothing Then
                            SetMPlsForNonHelicalSections(DS)
                        End If
                    End If
                    For i = 0 To UB
                        'the time xtra variables is redetermined within the following subroutine in case of nonhelical pile
                        xtra(i) = New FormulaFormatting.FractionBuilder
                    Next
                    ' Non-helical piles are checked for all points in one call, which also
                    ' receives the mobilized-axial option.
                    CalculateStructuralCapacityWithCodesStressPointNH_AllPTS(MyN, SP, DS, H, xtra, STRP, HA.UseMobAxialForSTRcheckAxial, RES, MyAxLoads, HA)

                    ' A negative code index means no building code was selected for axial
                    ' capacity.
                    If HA.PileSTRcode >= 0 Then
                        Dim sign As Integer
                        ' The sign passed on follows RES.Fx, and zero is treated as positive.
                        If RES.Fx(MyN) < 0 Then
                            sign = -1
                        Else
                            sign = 1
                        End If
                        RES.MyXML(MyN).Add_SimpleText("Axial capacity along all stress poins with calculated according to building code: " & BuildingCodeTables.Standards(HA.PileSTRcode).CodeName)
                        AxialCapacityWithPileSTRcode_NH(SP, MyN, sign, BuildingCodeTables.Standards(HA.PileSTRcode), DS.ProjectInfo, New FormulaFormatting.FractionBuilder, False, RES, HA)
                    End If

                    If HA.UseMobAxialForSTRcheckAxial Then
                        RES.MyXML(MyN).Add_SimpleText("Axial structural capacity determined from critical location from mobilized axial force acting on pile.")
                        Dim MobPall As Double
                        ' The returned ratio goes to the compression field when Fx is zero or
                        ' positive, and to the tension field otherwise.
                        Dim MaxRatio = PerformSTRcheckMOBILIZED(STRP, MobPall)
                        RES.PallSTR(MyN) = MobPall
                        If RES.Fx(MyN) >= 0 Then
                            RES.StressCheckSTRcomp(MyN) = MaxRatio
                        Else
                            RES.StressCheckSTRtension(MyN) = MaxRatio
                        End If
                    End If

                Case 1 'case of helical pile
                    If OptRecalcNHenvelopes And Not IgnoreGlobalCapacityRecalc Then
                        Dim j As Integer
                        ' Only anchors with external reinforced concrete are re-parametrized for
                        ' the concrete code.
                        For j = 0 To ModMain.HelicalAnchors.GetUpperBound(0)
                            If ModMain.HelicalAnchors(j).HasExternalRC Then
                                ModMain.HelicalAnchors(j).ParametrizationConcreteDetailedSection(DS.ConcCodeIndex)
                            End If
                        Next
                    End If
                    ' Helical piles are checked one stress point at a time, each with its own
                    ' builder.
                    For i = 0 To UB
                        xtra(i) = New FormulaFormatting.FractionBuilder
                        'since pile is helical then the stagewise axial capacities remain constant regarding the moment capacity reduction
                        'therefore we can determine critical point before any moment reduction is taken into account
                        CalculateStructuralCapacityWithCodesStressPoint(MyN, SP, DS, H, xtra(i), STRP, i, MyAxLoads, RES)
                        'this output additional xml has to be passed to original xml file
                    Next
                ' Stone columns get only a message; no per-point checks run.
                Case 2
                    RES.MyXML(MyN).Add_SimpleText("Combined structural stress checks not available for stone columns in lateral analysis.")
            End Select

            If OptPassCriticalToRES Then

                'determine which point is the critical
                Dim critical As Integer = -1
                ' critVal starts at 0, so only a positive stress check can be chosen. On ties the
                ' earliest point is kept.
                Dim critVal As Double
                For i = 0 To UB
                    If STRP.PYpileRES(i).StressCheck > critVal Then
                        critical = i
                        critVal = STRP.PYpileRES(i).StressCheck
                    End If
                Next

                ' critical stays -1 when no point has a positive check, and then nothing is
                ' copied.
                If critical >= 0 Then
                    'write down only the critical
                    RES.MyXML(MyN).Add_SimpleText("Critical pile structural capacity equations with combined loads:")
                    ' Appends the critical point's formulas to the stage report after the heading
                    ' line.
                    RES.MyXML(MyN).Formulas.AddRange(xtra(critical).Formulas)
                End If

            End If

            ' Running maxima across stages: the structural maximum takes this stage's
            ' StressCheckSTR, and the overall maximum takes the structural maximum.
            RES.StressCheckMaxSTR = Math.Max(RES.StressCheckMaxSTR, RES.StressCheckSTR(MyN))
            RES.StressCheckMax = Math.Max(RES.StressCheckMax, RES.StressCheckMaxSTR)
        End Sub
    End Class

End Module
