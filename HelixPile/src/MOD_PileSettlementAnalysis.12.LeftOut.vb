' Refines the soil parameters held at each stress point along a pile from field test records, and
' supplies per-point shaft geometry and a lateral stress coefficient for shaft friction. The SPT
' and DCP routines pick the first active stage, take the ground surface at the pile position for
' that stage, turn each stress point's Z into a soil elevation, and overwrite friction angle,
' cohesion, modulus, RQD and OCR in place on the StressPoint and its layers. The CPT routine only
' dispatches to a method-specific adjuster chosen by an integer. The geometry functions all
' convert a stress point to a distance from the start, find the first HP.Li segment containing it,
' and read that segment's non-helical section. Set_StressPointLateralStress_K starts from the
' boring's Ko and may replace it according to the shaft friction method and soil type.
Imports HelixPile.MODsoils
Imports HelixPile.MOD_Pile_DRILLED
Imports HelixPile.MOD_DesignSection
Imports HelixPile.MOD_SoilCodes
Imports HelixPile.MODprojectInfo
Imports HelixPile.MOD_Helical
Imports HelixPile.MOD_HelicalPileAnalysisSettings
Imports HelixPile.MOD_ImportCPT
Imports HelixPile.MOD_HelicalPileResults
Imports HelixPile.MOD_Norlund_Method
Imports HelixPile.MOD_Pile_CFA
Partial Module MOD_PileSettlementAnalysis
    Partial Public Class PileAnalysisCalculator


        Public Sub AdjustStressPointsFromSPTrecord(ByVal MyN1 As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MySPT As SptAnalysis.BoringRecord, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef EQ_TYPE As Integer, ByRef HA As Helical_Analysis_Settings, ByRef HP As Helical_Pile, ByRef HRES As HelicalPileResults)
            ' Returns early unless at least one of friction, modulus or undrained strength
            ' estimation from SPT is enabled; the RQD and OCR steps below are then skipped too,
            ' even when their own settings are on.
            If HA.SoilFrictionFromSPT < 1 And Not HA.Soil_EstimateE_FromSPT And Not HA.Soil_EstimateSu_FromSPT Then Exit Sub


            Dim j1 As Integer

            Dim j2 As Integer
            ' The upper bound of fr sets the number of stress points visited; every other
            ' per-point STRP array indexed by j1 must be at least this long.
            j2 = STRP.fr.GetUpperBound(0)
            Dim ZZpile As Double
            Dim ZZSoil As Double
            Dim i As Integer
            ' Falls back to MyN1 when no stage is active; otherwise the first active stage
            ' supplies both the surface elevation and the SVeff values used below.
            Dim jL1 As Integer = MyN1

            For i = 0 To HP.IsActive.GetUpperBound(0)
                If HP.IsActive(i) Then
                    jL1 = i
                    Exit For
                End If
            Next

            ' Soil elevation is this surface minus the stress point depth, e.g. surface 100.0 and
            ' Z 3.5 give 96.5.
            ZZpile = ModMain.Y_Surface(jL1, HP.X, DS.Stages(jL1))
            Dim fr_soil(j2) As Double

            For j1 = 0 To j2

                ZZSoil = ZZpile - STRP.Z(j1)

                ' When EQ_TYPE is zero or negative, fr_soil keeps its default of 0, so the next
                ' two lines set a zero friction angle for every point, which then makes clay
                ' points eligible for the Su step.
                If EQ_TYPE > 0 Then fr_soil(j1) = MySPT.SetFrictionAtElevation(ZZSoil, STRP.SL(j1), HRES.StressPoints(jL1).SVeff(j1), tempUserCode, EQ_TYPE, False, DS.ProjectInfo, STRP.MyXML(j1), STRP.N60(j1), STRP.Nspt(j1), STRP.N60_NotDepthCorrected(j1), HA.Shaft_Friction_Method)
                STRP.fr(j1) = fr_soil(j1)
                STRP.SL(j1).FrictionAngle = fr_soil(j1)
                ' Runs for every stress point whatever EQ_TYPE is, using the N60 value without
                ' depth correction.
                Call SptAnalysis.BoringRecord.SetEffectiveCohesionMudstonesEtc(STRP.SL(j1), STRP.N60_NotDepthCorrected(j1), DS.ProjectInfo, tempUserCode, STRP.c(j1))

            Next j1

            ' Kept as a second pass so the Su test sees the friction angles written by the first
            ' pass.
            For j1 = 0 To j2
                ZZSoil = ZZpile - STRP.Z(j1)
                ' Only clay with a zero friction angle is treated as undrained and given an
                ' SPT-based Su; the cohesion is mirrored into STRP.c.
                If STRP.SL(j1).SoilType = SoilType.CLAY And HA.Soil_EstimateSu_FromSPT AndAlso STRP.SL(j1).FrictionAngle = 0 Then
                    STRP.SL(j1).Cohesion = MySPT.SetUndrainedStrengthAtElevation(ZZSoil, STRP.SL(j1), HRES.StressPoints(jL1).SVeff(j1), tempUserCode, STRP.MyXML(j1), MOD_3D_Project.GeneralInfo())
                    STRP.c(j1) = STRP.SL(j1).Cohesion
                End If
                ' Modulus is estimated for every soil type except VOID.
                If Not STRP.SL(j1).SoilType = SoilType.VOID And HA.Soil_EstimateE_FromSPT Then
                    STRP.SL(j1).ElasticModulus = MySPT.SetElasticityAtElevation(ZZSoil, STRP.SL(j1), HRES.StressPoints(jL1).SVeff(j1), tempUserCode)
                End If
            Next j1

            If HA.Soil_EstimateRQD_FromRecord > 0 Then 'only needed in rock
                Dim cri As Double

                ' Threshold handed to GetLowRQD; it switches to 0.6 when UnitSystem is above 1.
                cri = 2.0
                If DS.ProjectInfo.UnitSystem > 1 Then cri = 0.6

                For j1 = 0 To j2
                    If STRP.SL(j1).SoilType = SoilType.ROCK2 Or STRP.SL(j1).SoilType = SoilType.ROCK1 Then
                        Dim RQDest As Double = 0.0
                        ZZSoil = ZZpile - STRP.Z(j1)

                        ' Values other than 1 and 2 leave RQDest at 0, so the layer RQD is left
                        ' unchanged.
                        Select Case HA.Soil_EstimateRQD_FromRecord
                            Case 1 'criteria to use for measuring WEATHERED ROCK / WEAK ROCK / STRONG ROCK
                                RQDest = MySPT.GetLowRQD(ZZSoil, cri, 2)
                            Case 2
                                RQDest = MySPT.GetRQDatDepth(ZZSoil)

                        End Select
                        ' Only a positive estimate overwrites the layer RQD, so depths with no
                        ' record keep their existing value.
                        If RQDest > 0 Then STRP.SL(j1).RQD = RQDest
                    End If
                Next j1
            End If

            If HA.Soil_EstimateOCR_FromSPT Then
                For j1 = 0 To j2
                    ZZSoil = ZZpile - STRP.Z(j1)
                    If STRP.SL(j1).SoilType = SoilType.CLAY Or STRP.SL(j1).SoilType = SoilType.SANDSILT Or STRP.SL(j1).SoilType = SoilType.SAND Then
                        ' OCR uses SVeff from both the first active stage and stage MyN1, and is
                        ' set only for clay, sand-silt and sand.
                        STRP.OCR(j1) = MySPT.SetOCRatElevation(ZZSoil, STRP.SL(j1), HRES.StressPoints(jL1).SVeff(j1), STRP.N60(j1), HRES.StressPoints(MyN1).SVeff(j1), MOD_3D_Project.GeneralInfo())
                    End If

                Next j1
            End If


        End Sub

        ''' <summary>
        ''' Dispatches on MyMethodSide; values outside 1 to 7 change nothing. PercentP reaches only
        ''' methods 2 and 3, HP only 3, 4 and 7, HA only 5 and 6, and the plugging, inner skin and
        ''' service flags only method 7.
        ''' </summary>
        Public Sub AdjustStressPointDesignShearFromCPTlog(ByRef MyMethodSide As Integer, ByVal MyN1 As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyCPT As CptAnalysis.CptSounding, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef PercentP As Double, ByRef HP As Helical_Pile, ByRef HA As Helical_Analysis_Settings, ByRef IsPlugged As Boolean, Optional IsInnerSkinFriction As Boolean = False, Optional IsServiceValue As Boolean = False)
            Select Case MyMethodSide
                Case 1
                    Call AdjustStressDesignShearCPT_LPCmethod(MyN1, DS, MyCPT, tempUserCode, STRP) 'modify design Shear for soil E,c with CPT
                Case 2
                    Call AdjustStressDesignShearCPT_FHWA_GEC8method(MyN1, DS, MyCPT, tempUserCode, STRP, PercentP) 'modify design Shear for soil E,c with CPT
                Case 3
                    Call AdjustStressDesignShearCPT_EC7(MyN1, DS, MyCPT, tempUserCode, STRP, PercentP, HP) 'modify design Shear on soil code
                Case 4
                    Call AdjustStressDesignShearCPT_LCPC_method(MyN1, DS, MyCPT, tempUserCode, STRP, HP) 'YIELD SHEAR FOR SHAFT SIDE RESISTANCE
                Case 5
                    Call AdjustStressDesignShearCPT_ElsamiFellenius_method(MyN1, DS, MyCPT, tempUserCode, STRP, HA) 'YIELD SHEAR FOR SHAFT SIDE RESISTANCE
                Case 6
                    Call AdjustStressDesignShearCPT_DUCTILE_DRIVEN_TRM(MyN1, DS, MyCPT, tempUserCode, STRP, HA) 'YIELD SHEAR FOR SHAFT SIDE RESISTANCE
                Case 7
                    Call AdjustStressDesignShearCPT_GermanMethod(MyN1, DS, MyCPT, tempUserCode, STRP, HP.PileInstallMethod, IsPlugged, IsInnerSkinFriction, IsServiceValue) 'YIELD SHEAR FOR SHAFT SIDE RESISTANCE
                    Exit Sub

            End Select
        End Sub

        ''' <summary>
        ''' Mirrors the SPT routine for a DCP record, passing N10 to the friction and Su estimators,
        ''' but it has no RQD step and runs friction, Su and modulus in a single loop.
        ''' </summary>
        Public Sub AdjustStressPointsFromDCPrecord(ByVal MyN1 As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyDCP As DCP_Record, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef EQ_TYPE As Integer, ByRef HA As Helical_Analysis_Settings, ByRef HP As Helical_Pile, ByRef HRES As HelicalPileResults)
            If HA.SoilFrictionFromSPT < 1 And Not HA.Soil_EstimateE_FromSPT And Not HA.Soil_EstimateSu_FromSPT Then Exit Sub

            Dim j1 As Integer

            Dim j2 As Integer
            j2 = STRP.fr.GetUpperBound(0)
            Dim ZZpile As Double
            Dim ZZSoil As Double
            Dim i As Integer
            Dim jL1 As Integer = MyN1

            For i = 0 To HP.IsActive.GetUpperBound(0)
                If HP.IsActive(i) Then
                    jL1 = i
                    Exit For
                End If
            Next

            ZZpile = ModMain.Y_Surface(jL1, HP.X, DS.Stages(jL1))
            Dim fr_soil(j2) As Double

            For j1 = 0 To j2
                ZZSoil = ZZpile - STRP.Z(j1)


                ' Unlike the SPT routine, friction is only written when EQ_TYPE is positive, so
                ' otherwise the existing friction angle stays in place.
                If EQ_TYPE > 0 Then
                    fr_soil(j1) = MyDCP.SetFrictionAtElevation(ZZSoil, STRP.SL(j1), HRES.StressPoints(jL1).SVeff(j1), tempUserCode, EQ_TYPE, False, MOD_3D_Project.GeneralInfo(), STRP.MyXML(j1), STRP.N60(j1), STRP.Nspt(j1), STRP.N60_NotDepthCorrected(j1), HA.Shaft_Friction_Method, STRP.N10(j1))
                    STRP.fr(j1) = fr_soil(j1)
                    STRP.SL(j1).FrictionAngle = fr_soil(j1)
                End If

                ' Sits after the friction update in the same iteration, so a clay point whose new
                ' friction angle is zero is then given an undrained strength.
                If STRP.SL(j1).SoilType = SoilType.CLAY And HA.Soil_EstimateSu_FromSPT AndAlso STRP.SL(j1).FrictionAngle = 0 Then
                    STRP.SL(j1).Cohesion = MyDCP.SetUndrainedStrengthAtElevation(ZZSoil, STRP.SL(j1), HRES.StressPoints(jL1).SVeff(j1), tempUserCode, STRP.MyXML(j1), STRP.N10(j1))
                    STRP.c(j1) = STRP.SL(j1).Cohesion
                End If
                If Not STRP.SL(j1).SoilType = SoilType.VOID And HA.Soil_EstimateE_FromSPT Then
                    STRP.SL(j1).ElasticModulus = MyDCP.SetElasticityAtElevation(ZZSoil, STRP.SL(j1), HRES.StressPoints(jL1).SVeff(j1), tempUserCode)
                End If
            Next j1


            If HA.Soil_EstimateOCR_FromSPT Then
                For j1 = 0 To j2
                    ZZSoil = ZZpile - STRP.Z(j1)
                    ' DCP-based OCR covers undefined, sand-silt and sand layers; clay is not
                    ' included here, unlike the SPT routine.
                    If STRP.SL(j1).SoilType = SoilType.UNDEFINED Or STRP.SL(j1).SoilType = SoilType.SANDSILT Or STRP.SL(j1).SoilType = SoilType.SAND Then
                        STRP.OCR(j1) = MyDCP.SetOCRatElevation(ZZSoil, STRP.SL(j1), HRES.StressPoints(jL1).SVeff(j1), STRP.N60(j1), HRES.StressPoints(MyN1).SVeff(j1))
                    End If

                Next j1
            End If


        End Sub


        ''' <summary>
        ''' Returns the NonHelicalIndex of the first segment whose range contains the point's
        ''' distance; if no segment contains it, 0 is returned.
        ''' </summary>
        Public Function setNHsectionIDS(ByRef SP As MOD_HelicalPileResults.StressPoint, ByRef i As Integer, ByRef ProjectInfo As ProjectInfoHelper.ProjectInfo2, ByRef HP As Helical_Pile)
            Dim y As Double = StressPointDistanceFromStart(i, SP)
            Dim j As Integer
            Dim iL1 As Integer
            Dim L1 As Integer

            L1 = HP.Li.Count
            ' The loop counts from 1 to Count, but HP.Li is read with iL1 - 1, so it scans indices
            ' 0 to Count - 1.
            For iL1 = 1 To L1
                If HP.Li(iL1 - 1).isWithIn(y) Then
                    j = HP.Li(iL1 - 1).NonHelicalIndex
                    Exit For
                End If
            Next
            Return j
        End Function
        ''' <summary>
        ''' Returns the fractional position of the point inside its segment, (y - Li) / dL; for
        ''' example a segment starting at 2.0 with dL 4.0 and y = 3.0 gives 0.25.
        ''' </summary>
        Public Function setPercentagesL(ByRef SP As MOD_HelicalPileResults.StressPoint, ByRef i As Integer, ByRef ProjectInfo As ProjectInfoHelper.ProjectInfo2, ByRef HP As Helical_Pile)
            Dim y As Double = StressPointDistanceFromStart(i, SP)
            Dim j As Integer
            Dim iL1 As Integer
            Dim L1 As Integer

            L1 = HP.Li.Count
            For iL1 = 1 To L1
                If HP.Li(iL1 - 1).isWithIn(y) Then
                    ' If no segment matches, j stays 0 and the ratio is taken against the first
                    ' segment, so it can fall outside 0 to 1.
                    j = iL1 - 1
                    Exit For
                End If
            Next
            Return (y - HP.Li(j).Li) / HP.Li(j).dL

        End Function
        ''' <summary>
        ''' Returns the 0-based index of the containing segment, or 0 when none contains the point.
        ''' </summary>
        Public Function setLid(ByRef SP As MOD_HelicalPileResults.StressPoint, ByRef i As Integer, ByVal isPlugged As Boolean, ByRef ProjectInfo As ProjectInfoHelper.ProjectInfo2, ByRef HP As Helical_Pile)
            Dim y As Double = StressPointDistanceFromStart(i, SP)
            Dim j As Integer
            Dim iL1 As Integer
            Dim L1 As Integer

            L1 = HP.Li.Count
            For iL1 = 1 To L1
                If HP.Li(iL1 - 1).isWithIn(y) Then
                    j = iL1 - 1
                    Exit For
                End If
            Next

            Return j

        End Function
        ''' <summary>
        ''' Returns the shaft perimeter at the point, scaled by ProjectInfo.ConvDX.
        ''' </summary>
        Public Function setPerimeterNH(ByRef SP As MOD_HelicalPileResults.StressPoint, ByRef i As Integer, ByRef ProjectInfo As ProjectInfoHelper.ProjectInfo2, ByRef HP As Helical_Pile)
            Dim y As Double = StressPointDistanceFromStart(i, SP)
            Dim j As Integer
            Dim iL1 As Integer
            Dim L1 As Integer
            Dim positionRatio As Single

            L1 = HP.Li.Count
            For iL1 = 1 To L1
                If HP.Li(iL1 - 1).isWithIn(y) Then
                    j = iL1 - 1
                    Exit For
                End If
            Next

            ' Stored as Single, so the ratio passed to getPerimeter has single precision.
            positionRatio = (y - HP.Li(j).Li) / HP.Li(j).dL
            ' A tapered segment interpolates between the previous section and this one using the
            ' position ratio; otherwise the section's fixed perimeter is used.
            If HP.Li(j).IsTampered Then
                Return ModMain.NonHelicalSections(HP.Li(j).NonHelicalIndex).getPerimeter(positionRatio, HP.Li(j).PreviousSection, True) * ProjectInfo.ConvDX
            Else
                Return ModMain.NonHelicalSections(HP.Li(j).NonHelicalIndex).getPerimeter() * ProjectInfo.ConvDX
            End If
        End Function
        ''' <summary>
        ''' Always returns Nothing; its arguments are untyped and are not read.
        ''' </summary>
        Public Function setSoilDisplacedVolumeV(ByRef STRP, ByRef index, isPlugged, ByRef ProjectInfo)
            Return Nothing
        End Function
        ''' <summary>
        ''' Returns the section volume for the containing segment, with isPlugged passed through;
        ''' unlike the perimeter, it is not scaled by ConvDX.
        ''' </summary>
        Public Function setSoilDisplacedVolumeVNH(ByRef SP As MOD_HelicalPileResults.StressPoint, ByRef i As Integer, isPlugged As Boolean, ByRef ProjectInfo As ProjectInfoHelper.ProjectInfo2, ByRef HP As Helical_Pile)
            Dim y As Double = StressPointDistanceFromStart(i, SP)
            Dim j As Integer
            Dim iL1 As Integer

            For iL1 = 1 To HP.Li.Count
                If HP.Li(iL1 - 1).isWithIn(y) Then
                    j = iL1 - 1
                    Exit For
                End If
            Next

            Return ModMain.NonHelicalSections(HP.Li(j).NonHelicalIndex).getVolume(isPlugged)
        End Function


        ''' <summary>
        ''' For a tapered segment, getOmega receives the previous section and the segment length dL;
        ''' otherwise the section's own omega is returned.
        ''' </summary>
        Public Function setOmegaNH(ByRef SP As MOD_HelicalPileResults.StressPoint, ByRef i As Integer, ByRef ProjectInfo As ProjectInfoHelper.ProjectInfo2, ByRef HP As Helical_Pile)
            Dim y As Double = StressPointDistanceFromStart(i, SP)
            Dim j As Integer
            Dim iL1 As Integer
            Dim L1 As Integer
            Dim ripi As Single

            L1 = HP.Li.Count
            For iL1 = 1 To L1
                If HP.Li(iL1 - 1).isWithIn(y) Then
                    j = iL1 - 1
                    Exit For
                End If
            Next

            ripi = (y - HP.Li(j).Li) / HP.Li(j).dL
            If HP.Li(j).IsTampered Then
                Return ModMain.NonHelicalSections(HP.Li(j).NonHelicalIndex).getOmega(True, HP.Li(j).PreviousSection, HP.Li(j).dL)
            Else
                Return ModMain.NonHelicalSections(HP.Li(j).NonHelicalIndex).getOmega()
            End If

        End Function

        ''' <summary>
        ''' Ko starts as the boring's value for layer MyL1, or 0 when MyL1 is negative. Each Case
        ''' below may replace it, and a Shaft_Friction_Method with no matching Case returns that
        ''' starting value.
        ''' </summary>
        Public Function Set_StressPointLateralStress_K(ByVal H As Helical_Analysis_Settings, ByRef MyB As BoringHelpers.Boring, ByRef MyL1 As Integer, ByRef SL1 As EarthPressure.SoilLayer2, ByRef N60 As Double, ByRef Zdepth As Double, ByRef Vpile As Double, ByRef omega As Double, ByRef NorlundPileType As Integer, ByRef SPTindex As Integer, ByRef MyOCR As Double, ByRef MySVE As Double, ByRef N60_NoDepthCor As Double, ByRef HP As Helical_Pile, ByRef HAS_EXTERNAL_CASING As Boolean, ByRef DCPindex As Integer) As Double

            Dim Ko As Double

            Select Case H.Shaft_Friction_Method

                Case 0 'CASIUS_1990_Sands
                    If (MyL1 >= 0) Then Ko = MyB.Ko(MyL1)
                    ' Cases 0 and 3 behave the same: with an SPT index and OCR estimation enabled,
                    ' granular layers take the Mayne-Kulhawy Ko from OCR and friction angle in
                    ' degrees.
                    If SPTindex >= 0 And H.Soil_EstimateOCR_FromSPT Then
                        If SL1.SoilType = SoilType.SAND Or SL1.SoilType = SoilType.UNDEFINED Or SL1.SoilType = SoilType.SANDSILT Then
                            Ko = MODsoils.Ko_MayneKullhawy_1982_Sands(MyOCR, SL1.FrictionAngle, IsRAD:=False)
                        End If
                    End If
                Case 1
                    ' Ignores the boring value; for example a friction angle of 30 degrees gives
                    ' 0.09 times e to the 2.4, about 0.99.
                    Ko = 0.09 * Math.Exp(0.08 * SL1.FrictionAngle)
                Case 2
                    If (MyL1 >= 0) Then Ko = MyB.Ko(MyL1)
                    If SL1.FrictionAngle > 0 And N60_NoDepthCor >= 0 And Zdepth >= 0 And SPTindex >= 0 Then
                        Dim MySettlement As New FHWA_CFA_Methods
                        ' The friction angle is converted from degrees to radians for this call.
                        Ko = MySettlement.FHWA_Ksands_Nspt(N60_NoDepthCor, Zdepth, MOD_3D_Project.[Project3D].GeneralInfo, SL1.FrictionAngle * Math.PI / 180)
                    End If
                Case 5
                    If (MyL1 >= 0) Then Ko = MyB.Ko(MyL1)
                    ' Sand-silt and undefined layers use the alternative silt formula; sand uses
                    ' the N60-based formula only when friction angle, N60, depth and SPT index are
                    ' all valid.
                    If (SL1.SoilType = SoilType.SANDSILT Or SL1.SoilType = SoilType.UNDEFINED) Then
                        Dim MySettlement As New FHWA_CFA_Methods
                        Ko = MySettlement.FHWA_KsandsSilts_Alt(SL1, Zdepth, MOD_3D_Project.[Project3D].GeneralInfo, MySVE, IsRAD:=False)
                    ElseIf SL1.FrictionAngle > 0 And N60_NoDepthCor >= 0 And Zdepth >= 0 And SPTindex >= 0 AndAlso SL1.SoilType = SoilType.SAND Then
                        Dim MySettlement As New FHWA_CFA_Methods
                        Ko = MySettlement.FHWA_Ksands_Nspt(N60_NoDepthCor, Zdepth, MOD_3D_Project.[Project3D].GeneralInfo, SL1.FrictionAngle * Math.PI / 180)
                    End If
                Case 6
                    If (MyL1 >= 0) Then Ko = MyB.Ko(MyL1)
                    If SL1.FrictionAngle > 0 And N60_NoDepthCor >= 0 And Zdepth >= 0 And SPTindex >= 0 Then
                        Dim MySettlement As New FHWA_CFA_Methods
                        ' The current Ko is passed in as an input to this estimate.
                        Ko = MySettlement.FHWA_DDpiles_KsandsSilts_n60(N60_NoDepthCor, SL1, MOD_3D_Project.[Project3D].GeneralInfo, Ko, MySVE, IsRAD:=False)

                        If SL1.SoilType = SoilType.UNDEFINED Or SL1.SoilType = SoilType.SANDSILT Then
                            ' SL1 is passed ByRef, so zeroing cohesion here changes the caller's
                            ' layer.
                            SL1.Cohesion = 0
                        End If
                    End If
                Case 3
                    If (MyL1 >= 0) Then Ko = MyB.Ko(MyL1)
                    If SPTindex >= 0 And H.Soil_EstimateOCR_FromSPT Then
                        If SL1.SoilType = SoilType.SAND Or SL1.SoilType = SoilType.UNDEFINED Or SL1.SoilType = SoilType.SANDSILT Then
                            Ko = MODsoils.Ko_MayneKullhawy_1982_Sands(MyOCR, SL1.FrictionAngle, IsRAD:=False)
                        End If
                    End If

                Case 7

                    If (MyL1 >= 0) Then Ko = MyB.Ko(MyL1)
                    If SPTindex >= 0 Then
                        If SL1.SoilType = SoilType.SAND Or SL1.SoilType = SoilType.UNDEFINED Or SL1.SoilType = SoilType.SANDSILT Then
                            Dim MySettlement As New FHWA_DRILLED_PILE_METHODS
                            ' MyL1 and the external casing flag are passed as given, along with
                            ' the gravel percentage.
                            Ko = MySettlement.FHWA_1999_BetaSands(N60_NoDepthCor, MyL1, MOD_3D_Project.[Project3D].GeneralInfo, SL1.SoilType, HAS_EXTERNAL_CASING, SL1.PercentGravel)
                        End If
                    End If

                    If SPTindex >= 0 Then
                        ' ROCK1 with zero cohesion is treated as an intermediate geomaterial only
                        ' when OCR estimation is enabled, and this runs after the granular branch.
                        If SL1.SoilType = SoilType.ROCK1 And SL1.Cohesion = 0 And H.Soil_EstimateOCR_FromSPT Then
                            'potrei usare anche le formule di CALTRANS cosi avrei anche Ko
                            Ko = MODsoils.Estimate_IGM_Koi_FHWA_1999(N60_NoDepthCor, MySVE, SL1.FrictionAngle, MOD_3D_Project.[Project3D].GeneralInfo, IsDEg:=False)
                        End If

                    End If

                Case 4

                    If (MyL1 >= 0) Then Ko = MyB.Ko(MyL1)

                    ' Norlund applies only to layers with a positive friction angle that are
                    ' neither VOID nor ROCK1.
                    If SL1.FrictionAngle > 0 And Not SL1.SoilType = SoilType.VOID And Not SL1.SoilType = SoilType.ROCK1 And Not SL1.SoilType = SoilType.VOID Then
                        Dim Norlund As New NorlundMethod
                        Dim K_delta As Double
                        Dim KDKD As Double
                        Dim Kd As Double

                        K_delta = Norlund.Norlund_DeltaByFriction_for_PileType(Vpile, NorlundPileType, MOD_3D_Project.[Project3D].GeneralInfo)

                        Kd = Norlund.getKdvalues(HP, SL1.FrictionAngle, NorlundPileType, Vpile, omega, MOD_3D_Project.[Project3D].GeneralInfo)


                        ' A K_delta of exactly 1 skips the correction lookup and uses a factor of
                        ' 1.
                        If K_delta <> 1 Then
                            KDKD = Norlund.getCdValues(SL1.FrictionAngle, K_delta, MOD_3D_Project.[Project3D].GeneralInfo)
                        Else
                            KDKD = 1
                        End If

                        ' Ko = Cd times Kd times sin(K_delta times phi plus omega) divided by
                        ' cos(omega), with angles in degrees converted to radians; for example phi
                        ' 30, K_delta 1 and omega 0 give 0.5 times Kd.
                        Ko = KDKD * Kd * Math.Sin(SL1.FrictionAngle * Math.PI / 180 * K_delta + omega * Math.PI / 180) / Math.Cos(omega * Math.PI / 180)

                    End If

                Case 8

                    If (MyL1 >= 0) Then Ko = MyB.Ko(MyL1)

                    If SPTindex >= 0 Then
                        Dim funz As New FHWA_DRILLED_PILE_METHODS()
                        If SL1.SoilType = SoilType.SAND Or SL1.SoilType = SoilType.UNDEFINED Or SL1.SoilType = SoilType.SANDSILT Then

                            ' Uncased shafts use the CALTRANS cohesionless formula with depth and
                            ' N60; cased shafts use the FHWA 1999 beta formula instead.
                            If Not HAS_EXTERNAL_CASING Then
                                Ko = funz.CALTRANS_CohesionlessSideResistanceDrilledShafts_Ko(MySVE, MOD_3D_Project.[Project3D].GeneralInfo, Zdepth, N60, SL1.SoilType)
                            Else
                                If SL1.SoilType = SoilType.SAND Or SL1.SoilType = SoilType.UNDEFINED Or SL1.SoilType = SoilType.SANDSILT Then
                                    Ko = funz.FHWA_1999_BetaSands(N60_NoDepthCor, MyL1, MOD_3D_Project.[Project3D].GeneralInfo, SL1.SoilType, HAS_EXTERNAL_CASING, SL1.PercentGravel)
                                End If

                            End If
                        End If

                        ' Same intermediate-geomaterial rule as Case 7, checked inside the
                        ' SPT-index guard.
                        If SL1.SoilType = SoilType.ROCK1 And SL1.Cohesion = 0 And H.Soil_EstimateOCR_FromSPT Then
                            'potrei usare anche le formule di CALTRANS cosi avrei anche Ko
                            Ko = MODsoils.Estimate_IGM_Koi_FHWA_1999(N60_NoDepthCor, MySVE, SL1.FrictionAngle, MOD_3D_Project.[Project3D].GeneralInfo, IsDEg:=False)
                        End If
                    End If

            End Select

            ' Returns the boring value, 0, or the method estimate, depending on which branch ran
            ' last.
            Return Ko
        End Function

    End Class


End Module
