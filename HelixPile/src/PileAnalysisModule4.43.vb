Partial Module PileAnalysisModule4
    Partial Public Class PileAnalyzer

        ''' <summary>
        ''' For each stress point, finds the segment in myHP.Li whose NonHelicalIndex matches the
        ''' point's NHsectionID and writes that segment's axial structural capacity into
        ''' PYpileRES().Pcap. PerformSTRcheckMOBILIZED later divides axial forces by this Pcap.
        ''' Segments not flagged IsTampered take their value straight from StressEvaluations, so
        ''' that list must be in the same order as myHP.Li.
        ''' </summary>
        Public Sub CalculatePcapOnStressPoints(ByRef stressPoint As MOD_HelicalPileResults.StressPoint, ByVal StressEvaluations As List(Of Double), ByRef PileIndex As Integer, ByRef PrjInfo As CodeSet, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef ClsStr As FractionBuilder, ByRef myHP As MOD_Helical.Helical_Pile, ByRef theAnalysisPRefs As Helical_Analysis_Settings, ByRef NonHelicalPiles As ProjectModel)
            ' i runs from 1 to the upper bound minus one, and every array is read at i - 1, so
            ' points 0 through UBound-2 are handled. With an X upper bound of 10 that is points
            ' 0..8; the remaining entries keep the Pcap they already had.
            For i = 1 To stressPoint.X.GetUpperBound(0) - 1

                Dim Nli As Integer = myHP.Li.Count

                For k = 1 To Nli
                    ' Only the first segment with a matching section index is used, because the
                    ' Exit For below ends the search. A point with no matching segment is left
                    ' unchanged.
                    If myHP.Li(k - 1).NonHelicalIndex = stressPoint.NHsectionID(i - 1) Then
                        Dim SiN As Integer = i - 1
                        ' Position measured from the segment's arc-length start in increments: (d
                        ' - ArcLength) / (-Increment). For example, d = 3.0, ArcLength = 5.0 and
                        ' Increment = 0.5 give (3 - 5) / -0.5 = 4.
                        Dim NearestHelicalBearing As Single = (StressPointDistanceFromStart(SiN, stressPoint) - myHP.Li(k - 1).ArcLength) / (-myHP.Li(k - 1).Increment)
                        If myHP.Li(k - 1).IsTampered Then
                            ' Type 4 sections go through the concrete/timber path and type 3
                            ' through the steel path. For an IsTampered segment of any other type,
                            ' Pcap is not written.
                            If CountryLookup.NonHelicalSections(myHP.Li(k - 1).NonHelicalIndex).Type = 4 Then

                                ' Capacity of this section at the bearing position computed above.
                                ' It is then passed as the last argument of the project-level
                                ' AxialCapacityWithPileSTRcodeConcTimb call, together with
                                ' PcapTripped.
                                Dim SectionCapacity = CountryLookup.NonHelicalSections(myHP.Li(k - 1).NonHelicalIndex).AxialCapacityWithPileSTRcodeConcTimb(myHP.PileTipIsPlugged, NearestHelicalBearing, myHP.Li(k - 1).PreviousSection, False)

                                Dim PcapTripped As Boolean
                                ' PcapTripped is a new local on each pass, so it is True only when
                                ' this point's layer has the same resource-defined soil type that
                                ' IsConfinedInRock tests for.
                                If stressPoint.SL(i - 1).SoilType = BinaryResources.GetInt(16) Then PcapTripped = True

                                stressPoint.PYpileRES(i - 1).Pcap = AxialCapacityWithPileSTRcodeConcTimb(NonHelicalPiles, theAnalysisPRefs, myHP, PileIndex, PrjInfo, projectInfo, NonHelicalPiles.NonHelicalSections(myHP.Li(k - 1).NonHelicalIndex), ClsStr, PcapTripped, SectionCapacity)

                            Else
                                If CountryLookup.NonHelicalSections(myHP.Li(k - 1).NonHelicalIndex).Type = 3 Then

                                    Dim PointPile As ConcreteSection = NonHelicalPiles.NonHelicalSections(myHP.Li(k - 1).NonHelicalIndex)
                                    Dim Ae, Ai As Double
                                    ' Concrete-filled steel sections pass the internal and
                                    ' external concrete areas and the concrete strength. The
                                    ' unfilled case uses the SteelSection overload that takes the
                                    ' bearing position and the previous section.
                                    If PointPile.SteelSecHasConc = True Then
                                        Dim PcapTripped As Boolean
                                        If stressPoint.SL(i - 1).SoilType = BinaryResources.GetInt(16) Then PcapTripped = True
                                        Ae = PointPile.SteelSection_ExternalConcreteArea
                                        Ai = PointPile.SteelSection_InternalConcreteArea

                                        stressPoint.PYpileRES(i - 1).Pcap = AxialCapacityWithPileSTRcodeSteel(myHP, PileIndex, PrjInfo, projectInfo, NonHelicalPiles.NonHelicalSections(myHP.Li(k - 1).NonHelicalIndex).SteelSection, NonHelicalPiles.NonHelicalSections(myHP.Li(k - 1).NonHelicalIndex).PilePointCheck, ClsStr, Ai, Ae, PointPile.ConcreteStrength, PcapTripped)

                                    Else

                                        stressPoint.PYpileRES(i - 1).Pcap = AxialCapacityWithPileSTRcodeSteel(myHP, PileIndex, PrjInfo, projectInfo, NonHelicalPiles.NonHelicalSections(myHP.Li(k - 1).NonHelicalIndex).SteelSection(NearestHelicalBearing, myHP.Li(k - 1).PreviousSection, False), NonHelicalPiles.NonHelicalSections(myHP.Li(k - 1).NonHelicalIndex).PilePointCheck, ClsStr)

                                    End If
                                End If
                            End If
                        Else
                            ' Segments not flagged IsTampered take the precomputed capacity at
                            ' position k-1 of StressEvaluations.
                            stressPoint.PYpileRES(i - 1).Pcap = StressEvaluations(k - 1)
                        End If

                        Exit For
                    End If
                Next
            Next


        End Sub
        ''' <summary>
        ''' Returns True only when every layer from S to E inclusive has the resource-defined soil
        ''' type, and stops at the first layer that differs. If S &gt; E the loop does not run and
        ''' the result stays True.
        ''' </summary>
        Public Function IsConfinedInRock(ByRef stressPoint As MOD_HelicalPileResults.StressPoint, ByVal S As Integer, ByVal E As Integer) As Boolean
            IsConfinedInRock = True
            For i = S To E
                If stressPoint.SL(i).SoilType <> BinaryResources.GetInt(16) Then
                    IsConfinedInRock = False
                    Exit For
                End If
            Next
        End Function

        ''' <summary>
        ''' Each point's utilisation StressCheckP is the larger of |Paxial| and |PaxialBot| divided
        ''' by Pcap. The function returns the largest utilisation over all points, and theMaxOnly
        ''' receives the Pcap of the point that produced it.
        ''' </summary>
        Public Function PerformSTRcheckMOBILIZED(ByRef stressPoint As MOD_HelicalPileResults.StressPoint, ByRef theMaxOnly As Double) As Double
            PerformSTRcheckMOBILIZED = 0
            theMaxOnly = 0
            For i = 0 To stressPoint.PYpileRES.GetUpperBound(0)
                ' Points whose Pcap is not above zero get a resource-defined fallback ratio
                ' instead of a division. Example: Paxial = -120, PaxialBot = 80 and Pcap = 200
                ' give 0.6 and 0.4, so StressCheckP = 0.6.
                If stressPoint.PYpileRES(i).Pcap > 0 Then
                    Dim as1 = Math.Abs(stressPoint.PYpileRES(i).Paxial / stressPoint.PYpileRES(i).Pcap)
                    Dim as2 = Math.Abs(stressPoint.PYpileRES(i).PaxialBot / stressPoint.PYpileRES(i).Pcap)
                    stressPoint.PYpileRES(i).StressCheckP = Math.Max(as1, as2)
                Else
                    stressPoint.PYpileRES(i).StressCheckP = BinaryResources.GetDouble(88)
                End If
                ' The strict comparison runs before the running maximum is updated, so on a tie
                ' the earlier point's Pcap is kept. If no ratio exceeds zero, theMaxOnly stays 0.
                If stressPoint.PYpileRES(i).StressCheckP > PerformSTRcheckMOBILIZED Then
                    theMaxOnly = stressPoint.PYpileRES(i).Pcap
                End If
                PerformSTRcheckMOBILIZED = Math.Max(PerformSTRcheckMOBILIZED, stressPoint.PYpileRES(i).StressCheckP)
            Next
        End Function

        ''' <summary>
        ''' Overwrites friction, cohesion, elastic modulus, RQD and OCR of each stress point from an
        ''' SPT boring record, each governed by its own setting. Depth for every lookup is measured
        ''' down from the surface elevation at the first active helix.
        ''' </summary>
        Public Sub AdjustStressPointsFromSPTrecord(ByVal GWTindex As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef S As SptAnalysis.BoringRecord, ByRef TopW As SoilCodeSet, ByRef stressPoint As MOD_HelicalPileResults.StressPoint, ByRef PileIndex As Integer, ByRef myHP As MOD_Helical.Helical_Pile, ByRef theAnalysisPrefs As Helical_Analysis_Settings, ByRef PileSTR As HelicalPileResults)

            ' Returns early when friction-from-SPT is below 1 and both the E and Su estimates are
            ' off. In that case the RQD and OCR blocks further down are skipped too, whatever
            ' their own settings are.
            If theAnalysisPrefs.SoilFrictionFromSPT < 1 And theAnalysisPrefs.Soil_EstimateE_FromSPT = False And theAnalysisPrefs.Soil_EstimateSu_FromSPT = False Then Exit Sub
            Dim i As Integer

            ' Falls back to GWTindex when no helix is active; otherwise it is the first True entry
            ' of IsActive. This index also chooses which PileSTR.StressPoints entry supplies the
            ' effective vertical stress.
            Dim FirstActiveHelix = GWTindex
            For i = 0 To myHP.IsActive.GetUpperBound(0)
                If myHP.IsActive(i) = True Then
                    FirstActiveHelix = i
                    Exit For
                End If
            Next

            Dim DeepestProb_mAH As Double = SurfaceCalculations.Y_SurfaceGeneral(FirstActiveHelix, myHP.X, designSection)

            Dim Friction_Resistance(stressPoint.fr.GetUpperBound(0)) As Double
            For i = 0 To stressPoint.fr.GetUpperBound(0)
                ' Depth below the reference elevation: a reference of 100.0 and Z = 92.5 give
                ' pDepth = 7.5.
                Dim pDepth As Double = DeepestProb_mAH - stressPoint.Z(i)

                ' Friction and effective cohesion are re-estimated only when PileIndex > 0; for
                ' pile 0, fr and c keep their current values.
                If PileIndex > 0 Then
                    Friction_Resistance(i) = S.SetFrictionAtElevation(pDepth, stressPoint.SL(i), PileSTR.StressPoints(FirstActiveHelix).SVeff(i), TopW, PileIndex, False, CountryLookup.GeneralInfo, stressPoint.MyXML(i), stressPoint.N60(i), stressPoint.Nspt(i), stressPoint.N60_NotDepthCorrected(i), theAnalysisPrefs.Shaft_Friction_Method)

                    stressPoint.fr(i) = Friction_Resistance(i)
                    ' The value from SetFrictionAtElevation is stored both in fr and in the
                    ' layer's FrictionAngle, so the undrained test below sees the new angle.
                    stressPoint.SL(i).FrictionAngle = Friction_Resistance(i)

                    SptAnalysis.BoringRecord.SetEffectiveCohesionMudstonesEtc(stressPoint.SL(i), stressPoint.N60_NotDepthCorrected(i), designSection.ProjectInfo, TopW, stressPoint.c(i))
                End If

                ' Undrained strength is estimated only for type 0 layers whose friction angle is
                ' zero, which is why this test follows the friction update. c mirrors the new
                ' cohesion.
                If stressPoint.SL(i).SoilType = 0 AndAlso theAnalysisPrefs.Soil_EstimateSu_FromSPT = True AndAlso stressPoint.SL(i).FrictionAngle = 0 Then
                    stressPoint.SL(i).Cohesion = S.SetUndrainedStrengthAtElevation(pDepth, stressPoint.SL(i), PileSTR.StressPoints(FirstActiveHelix).SVeff(i), TopW, stressPoint.MyXML(i), designSection.ProjectInfo)
                    stressPoint.c(i) = stressPoint.SL(i).Cohesion
                End If

                ' Elastic modulus is re-estimated for every layer except those of the
                ' resource-defined type.
                If stressPoint.SL(i).SoilType <> BinaryResources.GetInt(16) AndAlso theAnalysisPrefs.Soil_EstimateE_FromSPT = True Then

                    stressPoint.SL(i).ElasticModulus = S.SetElasticityAtElevation(pDepth, stressPoint.SL(i), PileSTR.StressPoints(FirstActiveHelix).SVeff(i), TopW)
                End If
            Next

            ' Mode 2 reads RQD at the depth, and mode 1 takes the record's low RQD with a
            ' reduction chosen by whether UnitSystem is above 1. Any other positive mode leaves
            ' theRQD at 0.
            If theAnalysisPrefs.Soil_EstimateRQD_FromRecord > 0 Then
                Dim reduction = BinaryResources.GetDouble(11)
                If designSection.ProjectInfo.UnitSystem > 1 Then reduction = BinaryResources.GetDouble(111)
                Dim theRQD As Double
                For i = 0 To stressPoint.fr.GetUpperBound(0)
                    If stressPoint.SL(i).SoilType = BinaryResources.GetInt(16) Or stressPoint.SL(i).SoilType = 4 Then
                        theRQD = 0
                        Dim pDepth As Double = DeepestProb_mAH - stressPoint.Z(i)
                        Select Case theAnalysisPrefs.Soil_EstimateRQD_FromRecord
                            Case 2
                                theRQD = S.GetRQDatDepth(pDepth)
                            Case 1
                                theRQD = S.GetLowRQD(pDepth, reduction, 2)
                        End Select
                        ' A record RQD of zero or less does not overwrite the layer's existing
                        ' RQD.
                        If theRQD > 0 Then stressPoint.SL(i).RQD = theRQD
                    End If
                Next
            End If

            If theAnalysisPrefs.Soil_EstimateOCR_FromSPT = True Then

                For i = 0 To stressPoint.fr.GetUpperBound(0)
                    Dim pDepth As Double = DeepestProb_mAH - stressPoint.Z(i)


                    ' OCR is estimated only for soil types 0, 2 and 3, using the effective stress
                    ' of both the first-active-helix entry and the GWTindex entry.
                    If stressPoint.SL(i).SoilType = 0 Or stressPoint.SL(i).SoilType = 2 Or stressPoint.SL(i).SoilType = 3 Then
                        stressPoint.OCR(i) = S.SetOCRatElevation(pDepth, stressPoint.SL(i), PileSTR.StressPoints(FirstActiveHelix).SVeff(i), stressPoint.N60(i), PileSTR.StressPoints(GWTindex).SVeff(i), CountryLookup.Project3D.GeneralInfo)
                    End If
                Next
            End If

        End Sub
        ''' <summary>
        ''' When the estimate-from-SPT-or-CPT setting is on, the boring record sets lateral analysis
        ''' parameters on every layer in SL, in the project's unit system.
        ''' </summary>
        Public Sub AdjustStressPointsLateralAnalysisParameters(ByRef FirstActiveHelix As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef S As SptAnalysis.BoringRecord, ByRef stressPoint As MOD_HelicalPileResults.StressPoint, ByRef theAnalysisPrefs As Helical_Analysis_Settings)

            If theAnalysisPrefs.LateralAssume.EstimatePropertiesFromSPTOrCPT = True Then

                For i = 0 To stressPoint.SL.GetUpperBound(0)


                    S.SetLateralAnalysisParametersAtElevation(stressPoint.SL(i), CountryLookup.Project3D.GeneralInfo.UnitSystem)

                Next
            End If
        End Sub

        ''' <summary>
        ''' Same flow as the SPT version, but the lateral parameters come from a DCP record.
        ''' </summary>
        Public Sub AdjustStressPointsLateralAnalysisParametersDCP(ByRef FirstActiveHelix As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef DCP1 As MOD_DCP.DCP_Record, ByRef stressPoint As MOD_HelicalPileResults.StressPoint, ByRef theAnalysisPrefs As Helical_Analysis_Settings)

            If theAnalysisPrefs.LateralAssume.EstimatePropertiesFromSPTOrCPT = True Then

                For i = 0 To stressPoint.SL.GetUpperBound(0)


                    DCP1.SetLateralAnalysisParametersAtElevation(stressPoint.SL(i), CountryLookup.Project3D.GeneralInfo.UnitSystem)

                Next
            End If
        End Sub
        ''' <summary>
        ''' Updates strength parameters of each stress point from a CPT sounding, then divides by
        ''' the partial factors in TopW.Cases(0) for friction, undrained strength or cohesion.
        ''' </summary>
        Public Sub AdjustStressPointsFromCPTlog(ByVal GWTindex As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef BHcpt As CptSounding, ByRef TopW As SoilCodeSet, ByRef stressPoint As MOD_HelicalPileResults.StressPoint, ByRef PileIndex As Integer, ByRef myHP As MOD_Helical.Helical_Pile, ByRef theAnalysisPrefs As Helical_Analysis_Settings, ByRef PileSTR As ProjectModel)
            Dim X As Integer
            Dim FirstActiveHelix As Integer = GWTindex
            For X = 0 To myHP.IsActive.GetUpperBound(0)
                If myHP.IsActive(X) = True Then
                    FirstActiveHelix = X
                    Exit For
                End If
            Next
            Dim DeepestProb_mAH As Double = SurfaceCalculations.Y_SurfaceGeneral(FirstActiveHelix, myHP.X, designSection)
            ' Depth is measured from the top layer elevation of the boring at
            ' designSection.BoringIndex.
            DeepestProb_mAH = PileSTR.Borings(designSection.BoringIndex).Layers(0).EL
            For i = 0 To stressPoint.fr.GetUpperBound(0)
                Dim pDepth As Double = DeepestProb_mAH - stressPoint.Z(i)
                ' A negative index means the sounding has no reading at this depth, so the point
                ' is left unchanged.
                Dim r As Integer = BHcpt.FindIndexAtDepth(pDepth)
                If r >= 0 Then
                    If BHcpt.LogPoints(r).SBTn >= 1 Then
                        stressPoint.SL(i).Cohesion = 0
                        ' Cohesion and UndrainedShearStrength are seeded from c, so
                        ' AdjustSoilAtDepth starts from the point's current value. Its resulting
                        ' friction angle is then copied into fr.
                        stressPoint.SL(i).Cohesion = stressPoint.c(i)
                        stressPoint.SL(i).UndrainedShearStrength = stressPoint.SL(i).Cohesion
                        BHcpt.AdjustSoilAtDepth(stressPoint.SL(i), pDepth, designSection.ProjectInfo, False, theAnalysisPrefs.Soil_EstimateE_FromSPT, theAnalysisPrefs.Soil_EstimateOCR_FromSPT)
                        stressPoint.fr(i) = stressPoint.SL(i).FrictionAngle

                        If stressPoint.SL(i).SoilType = 0 Then
                            stressPoint.c(i) = stressPoint.SL(i).UndrainedShearStrength
                        End If

                        ' Friction is reduced only when F_Fr is positive and not 1, which also
                        ' keeps the division defined: phi_d = atan(tan(phi) / F_Fr) in degrees.
                        ' Example: phi = 30 and F_Fr = 1.25 give tan 30 = 0.5774, / 1.25 = 0.4619,
                        ' atan = 24.79.
                        If TopW.Cases(0).F_Fr <> 1 And TopW.Cases(0).F_Fr > 0 Then

                            Dim theta As Double = stressPoint.fr(i)
                            Dim RadToDeg As Double = 1
                            theta = stressPoint.fr(i) * Math.PI / 180
                            RadToDeg = 180 / Math.PI
                            stressPoint.fr(i) = Math.Atan((Math.Tan(theta)) / TopW.Cases(0).F_Fr) * RadToDeg
                            stressPoint.SL(i).FrictionAngle = stressPoint.fr(i)
                        End If
                        If stressPoint.SL(i).SoilType = 0 Then
                            ' For type 0 soil in an undrained stage, friction is set to zero and c
                            ' is reset to Su before the factor is applied. For example, Su = 50
                            ' and F_Su = 1.4 give c = 35.71.
                            If designSection.Stages(FirstActiveHelix).UndrainedAnalysis > 0 Then
                                stressPoint.fr(i) = 0
                                stressPoint.c(i) = stressPoint.SL(i).UndrainedShearStrength
                            End If
                            If TopW.Cases(0).F_Su <> 1 Then
                                stressPoint.c(i) *= 1 / TopW.Cases(0).F_Su
                            End If
                        Else
                            ' All other soil types divide c by F_C instead; a factor of exactly 1
                            ' leaves c as it is.
                            If TopW.Cases(0).F_C <> 1 Then
                                stressPoint.c(i) *= (1 / TopW.Cases(0).F_C)
                            End If
                        End If
                    End If
                End If
            Next
        End Sub
        ''' <summary>
        ''' Uses HelixIndex to pick one of seven CPT shaft-friction methods, numbered 1 through 7,
        ''' each of which fills stressPoint.tf_shaft. Any other value changes nothing.
        ''' </summary>
        Public Sub AdjustStressPointDesignShearFromCPTlog(ByRef HelixIndex As Integer, ByVal PileIndex As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef BHcpt As CptSounding, ByRef TopW As SoilCodeSet, ByRef stressPoint As MOD_HelicalPileResults.StressPoint, ByRef BucketBase As Double, ByRef myHP As MOD_Helical.Helical_Pile, ByRef theAnalysisPrefs As Helical_Analysis_Settings, ByRef PileSTR As HelicalPileResults, ByRef flgSkempton As Boolean, Optional ByVal AdjustFs As Boolean = False, Optional ByVal UseCapFc24 As Boolean = False)

            Select Case HelixIndex
                Case 1
                    AdjustStressDesignShearCPT_LPCmethod(PileIndex, designSection, BHcpt, TopW, stressPoint)
                Case 2
                    AdjustStressDesignShearCPT_FHWA_GEC8method(PileIndex, designSection, BHcpt, TopW, stressPoint, BucketBase)
                Case 3
                    AdjustStressDesignShearCPT_EC7(PileIndex, designSection, BHcpt, TopW, stressPoint, BucketBase, myHP)
                Case 4
                    AdjustStressDesignShearCPT_LCPC_method(PileIndex, designSection, BHcpt, TopW, stressPoint, myHP)
                Case 5
                    AdjustStressDesignShearCPT_ElsamiFellenius_method(PileIndex, designSection, BHcpt, TopW, stressPoint, theAnalysisPrefs)
                Case 6
                    AdjustStressDesignShearCPT_DUCTILE_DRIVEN_TRM(PileIndex, designSection, BHcpt, TopW, stressPoint, theAnalysisPrefs)
                Case 7
                    AdjustStressDesignShearCPT_GermanMethod(PileIndex, designSection, BHcpt, TopW, stressPoint, myHP.PileInstallMethod, flgSkempton, AdjustFs, UseCapFc24)
            End Select

        End Sub


        ''' <summary>
        ''' This and the following method routines walk every layer in SL and skip layers with
        ''' negative qC, whose tf_shaft keeps its previous value. Unit shaft friction is computed
        ''' from qC.
        ''' </summary>
        Public Sub AdjustStressDesignShearCPT_LPCmethod(ByVal PileIndex As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef BHcpt As CptSounding, ByRef TopW As SoilCodeSet, ByRef stressPoint As MOD_HelicalPileResults.StressPoint)
            Dim ClsLPC As New LpclPile
            Dim i As Integer
            For i = 0 To stressPoint.SL.GetUpperBound(0)
                If stressPoint.SL(i).qC >= 0 Then
                    ' The section type comes from the non-helical section assigned to this point,
                    ' so each NHsectionID must be a valid index into
                    ' CountryLookup.NonHelicalSections.
                    Dim ISect As ConcreteSection = CountryLookup.NonHelicalSections(stressPoint.NHsectionID(i))
                    stressPoint.tf_shaft(i) = ClsLPC.Return_fs(ISect.Type, stressPoint.SL(i).qC, stressPoint.SL(i), designSection.ProjectInfo)

                End If
            Next
        End Sub

        Public Sub AdjustStressDesignShearCPT_FHWA_GEC8method(ByVal PileIndex As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef BHcpt As CptSounding, ByRef TopW As SoilCodeSet, ByRef stressPoint As MOD_HelicalPileResults.StressPoint, ByRef BucketBase As Double)
            Dim ClsFHWA8 As New FhwaGec8Pile
            Dim i As Integer
            For i = 0 To stressPoint.SL.GetUpperBound(0)
                If stressPoint.SL(i).qC >= 0 Then
                    Dim myType As Integer = CountryLookup.NonHelicalSections(stressPoint.NHsectionID(i)).Type
                    ' The FHWA result depends on qC, the layer's soil type, the project info and
                    ' BucketBase.
                    stressPoint.tf_shaft(i) = ClsFHWA8.Return_fsBase_FHWA(stressPoint.SL(i).qC, stressPoint.SL(i).SoilType, designSection.ProjectInfo, BucketBase)
                End If
            Next
        End Sub

        Public Sub AdjustStressDesignShearCPT_EC7(ByVal PileIndex As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef BHcpt As CptSounding, ByRef TopW As SoilCodeSet, ByRef stressPoint As MOD_HelicalPileResults.StressPoint, ByRef BucketBase As Double, ByRef myHP As MOD_Helical.Helical_Pile)
            Dim ClsEC7 As New PileCapacityCalculations.PileCapacity
            Dim i As Integer
            For i = 0 To stressPoint.SL.GetUpperBound(0)
                If stressPoint.SL(i).qC >= 0 Then
                    ' The result depends on soil type, the pile's installation method and qC.
                    stressPoint.tf_shaft(i) = ClsEC7.Return_Sidefs(stressPoint.SL(i).SoilType, myHP.PileInstallMethod, stressPoint.SL(i).qC, designSection.ProjectInfo)
                End If
            Next
        End Sub
        Public Sub AdjustStressDesignShearCPT_LCPC_method(ByVal PileIndex As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef BHcpt As CptSounding, ByRef TopW As SoilCodeSet, ByRef stressPoint As MOD_HelicalPileResults.StressPoint, ByRef myHP As MOD_Helical.Helical_Pile)
            Dim LCPCclass As New LcpcPile
            Dim i As Integer
            For i = 0 To stressPoint.SL.GetUpperBound(0)
                If stressPoint.SL(i).qC >= 0 Then
                    Dim ThisSection As ConcreteSection = CountryLookup.NonHelicalSections(stressPoint.NHsectionID(i))
                    ' Concrete type is 1 by default. It becomes 2 when the section has an external
                    ' casing, or when the section is of the resource-defined type and its steel
                    ' section holds no concrete.
                    Dim theConcType As Integer = 1
                    If ThisSection.HasExternalCasing = True Then theConcType = 2
                    If ThisSection.Type = BinaryResources.GetInt(20) Then
                        If ThisSection.SteelSecHasConc = False Then theConcType = 2
                    End If
                    ' The diameter passed is the larger of the shaft diameter and the fin diameter
                    ' at this point.
                    stressPoint.tf_shaft(i) = LCPCclass.Return_fs(myHP.PileInstallMethod, theConcType, Math.Max(stressPoint.D_Shaft(i), stressPoint.D_FINS(i)), stressPoint.SL(i).qC, stressPoint.SL(i).SoilType, designSection.ProjectInfo)
                End If
            Next
        End Sub

    End Class
End Module
