' Builds downdrag loading for a pile's stress points. Shaft resistance is first turned into a
' downdrag force at each point, and those forces are then laid out as trapezoidal distributed
' loads running from point 0 down to a neutral-zone length. GenerateDownDragLoads is the entry
' point. It takes the neutral length from a fixed depth or an elevation, or, under global
' settlement, from UnifiedMethod, which reruns the pile analysis and moves a trial depth until tip
' resistance and tip force agree. Every position along the pile is measured as straight-line
' distance from stress point 0, and PassDownDragFromShaftResistance must run before the load
' generators because they read PdownDrag.
Imports System.Math
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Tab
Imports System.Xml
Imports colors = System.Drawing.Color
Imports MODELER = HelixPile.MODELER
Imports MODgraphs = HelixPile.MODgraphs
Imports MODLG = HelixPile.MODLG
Imports MODfd = HelixPile.MODfd
Imports MOD_Helical = HelixPile.MOD_Helical
Imports MOD_HelicalPileAnalysisSettings = HelixPile.MOD_HelicalPileAnalysisSettings
Imports MOD_HelicalPileResults = HelixPile.MOD_HelicalPileResults


Module MOD_DownDrag

    Class DownDragAnalysis


        ''' <summary>
        ''' Fills PdownDrag from the unit shaft resistance, for
        ''' GenerateTrapezoidalLoadListForDownDrag to divide by segment length. tf_down is written
        ''' in place and must be at least as long as tf_shaft.
        ''' </summary>
        Public Shared Sub PassDownDragFromShaftResistance(ByRef STRP As MOD_HelicalPileResults.StressPoint)
            Dim MyN As Integer = STRP.tf_shaft.GetUpperBound(0)
            Dim Lz(MyN) As Double
            For i As Integer = 0 To MyN


                STRP.tf_down(i) = STRP.tf_shaft(i)

                Lz(i) = sqrt((STRP.X(i) - STRP.X(0)) ^ 2 + (STRP.Y(i) - STRP.Y(0)) ^ 2 + (STRP.Z(i) - STRP.Z(0)) ^ 2)
            Next

            ' ReDim without Preserve leaves every entry zero, so PdownDrag(0) stays 0 and the head
            ' point adds no force of its own.
            ReDim STRP.PdownDrag(MyN)
            For i As Integer = 1 To MyN

                ' Averages resistance times perimeter at the two ends of segment i. For example,
                ' tf times PER of 4 at point i-1 and 8 at point i gives 6.
                STRP.PdownDrag(i) = 0.5 * (STRP.tf_down(i) * STRP.PER(i) + STRP.tf_down(i - 1) * STRP.PER(i - 1))
            Next

        End Sub

        ''' <summary>
        ''' Returns an empty group when downdrag is ignored, or when no point lies at or below
        ''' DA.NeutralZoneElevation. In those cases iNeutralZone is left unchanged.
        ''' </summary>
        Public Shared Function GenerateDownDragLoads(ByRef DA As DownDragAnalysisSettings, ByRef STRP As MOD_HelicalPileResults.StressPoint, ByVal OptAdjustShaftSprings As Boolean, ByRef iNeutralZone As Integer, ByRef HRES As HelicalPileResults, ByRef MyN As Integer, ByRef PA As PileAnalysisModule4.PileAnalyzer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef SP As Helical_Pile, ByRef HA As Helical_Analysis_Settings, ByRef MyAxLoads As LoadGroup, ByRef MyTrapLoads As SummaryTableBuilder.LoadCalculator, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef P3 As CountryLookup.ProjectModel) As SummaryTableBuilder.LoadCalculator
            ' Returned with no segments when downdrag is off or when no point meets the elevation
            ' test.
            Dim TrapLoadsDD As New SummaryTableBuilder.LoadCalculator
            Dim L_UseStartDownDrag As Double
            Dim iNeutral As Integer = -1
            Select Case DA.ANALYSIS_TYPE
                Case DownDragAnalysisSettings.AnalysisNone
                    Return TrapLoadsDD
                Case DownDragAnalysisSettings.AnalysisNeutralZone
                    Select Case DA.NeutralZoneDefinition

                        Case DownDragAnalysisSettings.NeutralZoneFromElevation

                            Dim iStart As Integer = -1
                            ' Takes the first point in index order, from 1, whose Z is at or below
                            ' DA.NeutralZoneElevation. Point 0 is never chosen.
                            For i As Integer = 1 To STRP.Z.GetUpperBound(0)
                                If STRP.Z(i) <= DA.NeutralZoneElevation Then
                                    iStart = i
                                    Exit For
                                End If
                            Next
                            If iStart < 0 Then
                                Return TrapLoadsDD
                            End If
                            L_UseStartDownDrag = sqrt((STRP.X(iStart) - STRP.X(0)) ^ 2 + (STRP.Y(iStart) - STRP.Y(0)) ^ 2 + (STRP.Z(iStart) - STRP.Z(0)) ^ 2)
                            iNeutral = iStart
                        Case DownDragAnalysisSettings.NeutralZoneFixedDepth
                            ' For a fixed depth, iNeutral stays -1, so iNeutralZone becomes -1 and
                            ' the shaft springs are never reduced; only the load length is used.
                            L_UseStartDownDrag = DA.Depth
                    End Select
                Case DownDragAnalysisSettings.AnalysisGlobalSettlement
                    ' Writes the settlement profile into dz_soil first, because UnifiedMethod
                    ' measures soil movement relative to the tip from it.
                    SetGlobalSettlement(DA, STRP)
                    ' UnifiedMethod returns -1 when it does not converge; L_UseStartDownDrag then
                    ' keeps its default of 0.
                    iNeutral = UnifiedMethod(HRES, MyN, DA.InitialDepth, PA, DS, SP, HA, MyAxLoads, MyTrapLoads, tempUserCode,P3)

                    If iNeutral > 0 Then
                        L_UseStartDownDrag = sqrt((STRP.X(iNeutral) - STRP.X(0)) ^ 2 + (STRP.Y(iNeutral) - STRP.Y(0)) ^ 2 + (STRP.Z(iNeutral) - STRP.Z(0)) ^ 2)
                    End If

            End Select
            ' A NeutralZoneDefinition other than the two handled cases reaches this point with a
            ' length of 0 and an index of -1.
            iNeutralZone = iNeutral

            TrapLoadsDD = GenerateTrapezoidalLoadGroupForDownDrag(STRP, L_UseStartDownDrag)
            ' Springs can only be reduced with a point index, so this runs only for the elevation
            ' case or for a positive UnifiedMethod result.
            If OptAdjustShaftSprings And iNeutral > 0 Then
                AdjustShaftSpringsForDownDrag(STRP, iNeutral)
            End If
            ' Only this second group, built after any spring reduction, is returned; it uses the
            ' same length as the first.
            TrapLoadsDD = GenerateTrapezoidalLoadGroupForDownDrag(STRP, L_UseStartDownDrag)

            Return TrapLoadsDD
        End Function

        ''' <summary>
        ''' Scales the compression and tension axial spring curves from point 1 down to the
        ''' neutral-zone point by 1e-11, so they carry almost no load along the length where
        ''' downdrag acts. Point 0 and all points below the neutral zone keep their springs.
        ''' </summary>
        Public Shared Sub AdjustShaftSpringsForDownDrag(ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef iNeutralZone As Integer)
            If iNeutralZone > 0 Then
                Dim AX_reduction As Double = 0.00000000001
                For i As Integer = 1 To iNeutralZone
                    Array_Multiply(STRP.AxialSpring(i).P, AX_reduction)

                    Array_Multiply(STRP.AxialSpringTension(i).P, AX_reduction)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Puts the same StagedLoad objects into both Segments and StageSegments. When the list is
        ''' Nothing, an empty calculator is returned instead of Nothing, which is why callers test
        ''' Segments.Count.
        ''' </summary>
        Public Shared Function GenerateTrapezoidalLoadGroupForDownDrag(ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef Lneutral As Double) As SummaryTableBuilder.LoadCalculator
            Dim TRPGrDD As New SummaryTableBuilder.LoadCalculator
            Dim MyTrapLoadList As New List(Of Loads.StagedLoad)
            MyTrapLoadList = GenerateTrapezoidalLoadListForDownDrag(STRP, Lneutral)
            If MyTrapLoadList IsNot Nothing Then
                TRPGrDD.Segments.AddRange(MyTrapLoadList)
                TRPGrDD.StageSegments.AddRange(MyTrapLoadList)
            End If

            Return TRPGrDD
        End Function
        Public Shared Function GenerateTrapezoidalLoadListForDownDrag(ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef Lneutral As Double) As List(Of Loads.StagedLoad)
            Dim MYN As Integer = STRP.tf_shaft.GetUpperBound(0)
            Dim Lz(MYN) As Double
            For i As Integer = 0 To MYN


                Lz(i) = sqrt((STRP.X(i) - STRP.X(0)) ^ 2 + (STRP.Y(i) - STRP.Y(0)) ^ 2 + (STRP.Z(i) - STRP.Z(0)) ^ 2)
            Next
            ' Maps the neutral length to a point index; a result of 0 or less gives Nothing.
            Dim iStart As Integer = Find_StartPointInX(Lz, Lneutral)

            If iStart <= 0 Then Return Nothing

            Dim MyLoadList As New List(Of Loads.StagedLoad)
            Dim dx As Double
            ' Makes one linearly varying load per segment, from the head down to point iStart.
            ' Intensity is force over segment length: PdownDrag of 0 and 6 over a dx of 2 gives
            ' Qzs 0 and Qzf 3.
            For i As Integer = 1 To iStart
                Dim MyLoad As New Loads.StagedLoad
                ' One set of values at index 0 applies to every stage.
                MyLoad.IsSameAllStages = True
                MyLoad.ResetStages(0)
                MyLoad.Li(0) = Lz(i - 1)
                MyLoad.Lf(0) = Lz(i)
                dx = Lz(i) - Lz(i - 1)
                MyLoad.Qzs(0) = STRP.PdownDrag(i - 1) / dx
                MyLoad.Qzf(0) = STRP.PdownDrag(i) / dx
                MyLoad.LoadIsULT = True
                MyLoad.name = "DDRAG_PT" & i
                MyLoad.Type = 5
                ' Segments with zero intensity at both ends are dropped, so the list can be empty
                ' even when iStart is positive.
                If MyLoad.Qzs(0) <> 0 Or MyLoad.Qzf(0) <> 0 Then MyLoadList.Add(MyLoad)
            Next

            Return MyLoadList
        End Function
        ''' <summary>
        ''' Searches for the neutral-zone point under global settlement and returns its index. It
        ''' returns -1 when the tip-curve lookup fails or no trial converges. Each trial reruns the
        ''' one-stage analysis with downdrag down to firstTryDepth. It then compares the tip-plate
        ''' resistance at the relative soil-pile movement with the axial force that reaches the tip.
        ''' </summary>
        Public Shared Function UnifiedMethod(ByRef HRES As HelicalPileResults, ByRef MyN As Integer, ByRef Depth0 As Double, ByRef PA As PileAnalysisModule4.PileAnalyzer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef SP As Helical_Pile, ByRef HA As Helical_Analysis_Settings, ByRef MyAxLoads As LoadGroup, ByRef MyTrapLoads As SummaryTableBuilder.LoadCalculator, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef P3 As CountryLookup.ProjectModel) As Integer
            Dim firstTryDepth As Double = Depth0
            firstTryDepth = Math.Max(firstTryDepth, SP.Lfree + 1) ' lfree is measured upwards, so below pulez30 no st pt should exist 
            ' Gives the first point at or beyond the trial length, or -1 if the pile is shorter.
            Dim iGuess As Integer = FindIatDepth(HRES.StressPoints(MyN), firstTryDepth)
            Dim myN1 As Integer = HRES.StressPoints(MyN).Z.GetUpperBound(0)

            Dim dx_xn_tip(myN1) As Double
            Dim dx_PY_tip(myN1) As Double
            Dim Lt_pt(myN1) As Double
            Dim StressPointOrig As New MOD_HelicalPileResults.StressPoint
            StressPointOrig.AxialSpring = New PYresponse(myN1) {}
            StressPointOrig.AxialSpringTension = New PYresponse(myN1) {}

            For i As Integer = 0 To myN1
                ' Soil settlement of each point relative to the tip; it is used to find the tip
                ' movement for a trial.
                dx_xn_tip(i) = HRES.StressPoints(MyN).dz_soil(i) - HRES.StressPoints(MyN).dz_soil(myN1)
                dx_PY_tip(i) = HRES.StressPoints(MyN).PYpileRES(i).DZ - HRES.StressPoints(MyN).PYpileRES(myN1).DZ
                ' Backs up the spring curves so that each compared trial restores the original
                ' springs.
                MOD_HelicalPileResults.CopyPYresponse(HRES.StressPoints(MyN).AxialSpring(i), StressPointOrig.AxialSpring(i))
                MOD_HelicalPileResults.CopyPYresponse(HRES.StressPoints(MyN).AxialSpringTension(i), StressPointOrig.AxialSpringTension(i))
                Lt_pt(i) = sqrt((HRES.StressPoints(MyN).X(i) - HRES.StressPoints(MyN).X(0)) ^ 2 + (HRES.StressPoints(MyN).Y(i) - HRES.StressPoints(MyN).Y(0)) ^ 2 + (HRES.StressPoints(MyN).Z(i) - HRES.StressPoints(MyN).Z(0)) ^ 2)
            Next

            Dim MAx_iter As Integer = 100
            Dim TOL_abs As Double = 0.05  '5% of initial load on pile tip

            ' A user Tolerance is a percentage, so 10 becomes 0.1.
            If HA.DownDragSettings.Tolerance > 0 Then TOL_abs = HA.DownDragSettings.Tolerance / 100

            Dim dL_Iter As Double
            dL_Iter = 3 'in ft
            ' The search step is 3 when UnitSystem is 1 or less and 1 otherwise.
            If MOD_3D_Project.GeneralInfo.UnitSystem > 1 Then
                dL_Iter = 1 'in m
            End If


            ' This baseline run has no downdrag loads and fills the tf_shaft that the first trial
            ' reads.
            PA.PerformLateralAnalysisOneStage(MyN,0, True, DS, SP, HA, HRES, MyAxLoads, MyTrapLoads, tempUserCode.Cases(0).F_RES, Nothing,-1,False,Nothing,P3, True)



            Dim L_Ret As Double = HRES.StressPoints(MyN).PYpileRES(myN1 - 1).DZ
            Dim iStart As Integer
            Dim iloop As Integer
            iStart = MAx_iter
            ' VB evaluates the For limit once, so later assignments to iStart leave the count
            ' unchanged: at most 101 trials.
            For i As Integer = 0 To iStart

                Dim DDtrap As New SummaryTableBuilder.LoadCalculator

                ' Downdrag force is recomputed each trial from the shaft resistance of the latest
                ' analysis.
                PassDownDragFromShaftResistance(HRES.StressPoints(MyN))
                DDtrap = GenerateTrapezoidalLoadGroupForDownDrag(HRES.StressPoints(MyN), firstTryDepth)
                ' An empty group means no loaded segment at this depth, so the trial moves one
                ' step deeper without running the analysis.
                If DDtrap Is Nothing Then
                    firstTryDepth += dL_Iter
                    Continue For
                End If
                If DDtrap.Segments.Count = 0 Then
                    firstTryDepth += dL_Iter
                    Continue For
                End If


                PA.PerformLateralAnalysisOneStage(MyN,0, True, DS, SP, HA, HRES, MyAxLoads, MyTrapLoads, tempUserCode.Cases(0).F_RES, DDtrap,iGuess,False,Nothing,P3, True)

                Dim Pzpt As Double
                Pzpt = (HRES.StressPoints(MyN).PYpileRES(iGuess).DZ - HRES.StressPoints(MyN).PYpileRES(myN1).DZ)
                Dim L_Tip As Double
                ' Relative movement at the tip is the soil settlement at iGuess relative to the
                ' tip plus the pile displacement at iGuess relative to the tip.
                L_Tip = dx_xn_tip(iGuess) + Pzpt

                Dim Fs_Tip As Double
                ' Axial force at the bottom of the element just above the tip point.
                Fs_Tip = HRES.StressPoints(MyN).PYpileRES(myN1 - 1).PaxialBot


                Dim soil_Ult As Double

                If Find_VALatX(HRES.MyTipPlate.MyPY(MyN).y, HRES.MyTipPlate.MyPY(MyN).P, L_Tip, soil_Ult, 0) Then
                    ' For example, an Fs_Tip of 200 with the default tolerance gives a dF of 10.
                    Dim dF As Double = Fs_Tip * TOL_abs
                    If (VAL_IsWithinTolerance(soil_Ult, Fs_Tip, dF)) Then
                        iStart = myN1
                        For iloop = 0 To iStart
                            MOD_HelicalPileResults.CopyPYresponse(StressPointOrig.AxialSpring(iloop), HRES.StressPoints(MyN).AxialSpring(iloop))
                            MOD_HelicalPileResults.CopyPYresponse(StressPointOrig.AxialSpringTension(iloop), HRES.StressPoints(MyN).AxialSpringTension(iloop))
                        Next

                        Return iGuess
                    Else

                        iStart = myN1
                        For iloop = 0 To iStart
                            MOD_HelicalPileResults.CopyPYresponse(StressPointOrig.AxialSpring(iloop), HRES.StressPoints(MyN).AxialSpring(iloop))
                            MOD_HelicalPileResults.CopyPYresponse(StressPointOrig.AxialSpringTension(iloop), HRES.StressPoints(MyN).AxialSpringTension(iloop))
                        Next
                        ' If resistance exceeds the tip force, the trial moves deeper by the
                        ' current step; otherwise the step is halved and the trial moves up. With
                        ' a step of 3, the trial goes 3 deeper, then 1.5 up, and after that moves
                        ' 1.5 deeper or 0.75 up.
                        If soil_Ult > Fs_Tip Then
                            firstTryDepth += dL_Iter
                        Else
                            dL_Iter *= 0.5
                            firstTryDepth += -dL_Iter
                        End If
                        iGuess = FindIatDepth(HRES.StressPoints(MyN), firstTryDepth)
                    End If
                Else
                    Return -1
                End If

            Next

            Return -1
        End Function
        ''' <summary>
        ''' Returns the first point from index 1 whose straight-line distance from point 0 reaches
        ''' MyDepth, or -1 if there is none. Point 0 is never returned.
        ''' </summary>
        Shared Function FindIatDepth(ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef MyDepth As Double) As Integer
            Dim MYN As Integer = STRP.Z.GetUpperBound(0)

            For i As Integer = 1 To MYN
                Dim Lzi = sqrt((STRP.X(i) - STRP.X(0)) ^ 2 + (STRP.Y(i) - STRP.Y(0)) ^ 2 + (STRP.Z(i) - STRP.Z(0)) ^ 2)
                If Lzi >= MyDepth Then Return i
            Next

            Return -1
        End Function

        Public Shared Sub SetGlobalSettlement(ByRef DA As DownDragAnalysisSettings, ByRef STRP As MOD_HelicalPileResults.StressPoint)

            ' Only the user-defined mode changes STRP; any other mode leaves dz_soil as it was.
            Select Case DA.SettlementMode
                Case DownDragAnalysisSettings.SettlementUserDefined
                    SetGlobalSettlementUser(DA, STRP)
            End Select

        End Sub
        ''' <summary>
        ''' Interpolates the user settlement points, with X compared against each point's distance
        ''' from point 0, and writes the Y value into dz_soil. A Nothing list or one with fewer than
        ''' two points changes nothing. Points where the lookup fails keep their previous dz_soil.
        ''' </summary>
        Public Shared Sub SetGlobalSettlementUser(ByRef DA As DownDragAnalysisSettings, ByRef STRP As MOD_HelicalPileResults.StressPoint)
            If DA.SettlementPoints IsNot Nothing Then

                If DA.SettlementPoints.Count > 1 Then


                    Dim myN As Integer = STRP.Z.GetUpperBound(0)
                    Dim Lz(myN) As Double
                    For i As Integer = 0 To myN
                        Lz(i) = sqrt((STRP.X(i) - STRP.X(0)) ^ 2 + (STRP.Y(i) - STRP.Y(0)) ^ 2 + (STRP.Z(i) - STRP.Z(0)) ^ 2)
                    Next

                    Dim Myn1 As Integer = DA.SettlementPoints.Count - 1

                    Dim SettX(Myn1) As Double
                    Dim SettY(Myn1) As Double
                    For i As Integer = 0 To Myn1

                        SettY(i) = DA.SettlementPoints(i).Y
                        SettX(i) = DA.SettlementPoints(i).X
                    Next
                    Dim bb As Double

                    For i As Integer = 0 To myN

                        If Find_VALatX(SettX, SettY, Lz(i), bb, 0) Then
                            STRP.dz_soil(i) = bb
                        End If
                    Next

                End If
            End If
        End Sub

    End Class
End Module
