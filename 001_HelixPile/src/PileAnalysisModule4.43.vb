Partial Module PileAnalysisModule4
    Partial Public Class PileAnalyzer

        Public Sub CalculatePcapOnStressPoints(ByRef Pile As PileResultCopier.StressPoint, ByVal StressEvaluations As List(Of Double), ByRef PileIndex As Integer, ByRef PrjInfo As CodeSet, ByRef TopWtr As EarthPressure.ProjectInfo2, ByRef ClsStr As FractionBuilder, ByRef myHP As CodeTables.PileModel, ByRef theAnalysisPRefs As PileAnalysisSettings, ByRef NonHelicalPiles As ProjectModel)
            For i = 1 To Pile.XCoord.GetUpperBound(0) - 1

                Dim Nli As Integer = myHP.Sections.Count

                For k = 1 To Nli
                    If myHP.Sections(k - 1).NonHelicalIndex = Pile.ab(i - 1) Then
                        Dim SiN As Integer = i - 1
                        Dim NearestHelicalBearing As Single = (StressPointDistanceFromStart(SiN, Pile) - myHP.Sections(k - 1).ArcLength) / (-myHP.Sections(k - 1).Increment)
                        If myHP.Sections(k - 1).IsTampered Then
                            If CountryLookup.NonHelicalSections(myHP.Sections(k - 1).NonHelicalIndex).Type = 4 Then

                                Dim SectionCapacity = CountryLookup.NonHelicalSections(myHP.Sections(k - 1).NonHelicalIndex).AxialCapacityWithPileSTRcodeConcTimb(myHP.PileTipIsPlugged, NearestHelicalBearing, myHP.Sections(k - 1).PreviousSection, False)

                                Dim PcapTripped As Boolean
                                If Pile.SoilLayers(i - 1).SoilType = BinaryResources.GetInt(16) Then PcapTripped = True

                                Pile.PYpileRES(i - 1).Pcap = AxialCapacityWithPileSTRcodeConcTimb(NonHelicalPiles, theAnalysisPRefs, myHP, PileIndex, PrjInfo, TopWtr, NonHelicalPiles.NonHelicalSections(myHP.Sections(k - 1).NonHelicalIndex), ClsStr, PcapTripped, SectionCapacity)

                            Else
                                If CountryLookup.NonHelicalSections(myHP.Sections(k - 1).NonHelicalIndex).Type = 3 Then

                                    Dim PointPile As ConcreteSection = NonHelicalPiles.NonHelicalSections(myHP.Sections(k - 1).NonHelicalIndex)
                                    Dim Ae, Ai As Double
                                    If PointPile.SteelSecHasConc = True Then
                                        Dim PcapTripped As Boolean
                                        If Pile.SoilLayers(i - 1).SoilType = BinaryResources.GetInt(16) Then PcapTripped = True
                                        Ae = PointPile.SteelSection_ExternalConcreteArea
                                        Ai = PointPile.SteelSection_InternalConcreteArea

                                        Pile.PYpileRES(i - 1).Pcap = AxialCapacityWithPileSTRcodeSteel(myHP, PileIndex, PrjInfo, TopWtr, NonHelicalPiles.NonHelicalSections(myHP.Sections(k - 1).NonHelicalIndex).SteelSection, NonHelicalPiles.NonHelicalSections(myHP.Sections(k - 1).NonHelicalIndex).PilePointCheck, ClsStr, Ai, Ae, PointPile.ConcreteStrength, PcapTripped)

                                    Else

                                        Pile.PYpileRES(i - 1).Pcap = AxialCapacityWithPileSTRcodeSteel(myHP, PileIndex, PrjInfo, TopWtr, NonHelicalPiles.NonHelicalSections(myHP.Sections(k - 1).NonHelicalIndex).SteelSection(NearestHelicalBearing, myHP.Sections(k - 1).PreviousSection, False), NonHelicalPiles.NonHelicalSections(myHP.Sections(k - 1).NonHelicalIndex).PilePointCheck, ClsStr)

                                    End If
                                End If
                            End If
                        Else
                            Pile.PYpileRES(i - 1).Pcap = StressEvaluations(k - 1)
                        End If

                        Exit For
                    End If
                Next
            Next


        End Sub
        Public Function IsConfinedInRock(ByRef Pile As PileResultCopier.StressPoint, ByVal S As Integer, ByVal E As Integer) As Boolean
            IsConfinedInRock = True
            For i = S To E
                If Pile.SoilLayers(i).SoilType <> BinaryResources.GetInt(16) Then
                    IsConfinedInRock = False
                    Exit For
                End If
            Next
        End Function

        Public Function PerformSTRcheckMOBILIZED(ByRef Pile As PileResultCopier.StressPoint, ByRef theMaxOnly As Double) As Double
            PerformSTRcheckMOBILIZED = 0
            theMaxOnly = 0
            For i = 0 To Pile.PYpileRES.GetUpperBound(0)
                If Pile.PYpileRES(i).Pcap > 0 Then
                    Dim as1 = Math.Abs(Pile.PYpileRES(i).Paxial / Pile.PYpileRES(i).Pcap)
                    Dim as2 = Math.Abs(Pile.PYpileRES(i).AxialLoad / Pile.PYpileRES(i).Pcap)
                    Pile.PYpileRES(i).StressCheckP = Math.Max(as1, as2)
                Else
                    Pile.PYpileRES(i).StressCheckP = BinaryResources.GetDouble(88)
                End If
                If Pile.PYpileRES(i).StressCheckP > PerformSTRcheckMOBILIZED Then
                    theMaxOnly = Pile.PYpileRES(i).Pcap
                End If
                PerformSTRcheckMOBILIZED = Math.Max(PerformSTRcheckMOBILIZED, Pile.PYpileRES(i).StressCheckP)
            Next
        End Function

        Public Sub AdjustStressPointsFromSPTrecord(ByVal GWTindex As Integer, ByRef BH As SummaryTableBuilder.DesignSection, ByRef S As SptAnalysis.BoringRecord, ByRef TopW As SoilCodeSet, ByRef Pile As PileResultCopier.StressPoint, ByRef PileIndex As Integer, ByRef myHP As CodeTables.PileModel, ByRef theAnalysisPrefs As PileAnalysisSettings, ByRef PileSTR As PileAnalysis)

            If theAnalysisPrefs.SoilFrictionFromSPT < 1 And theAnalysisPrefs.Soil_EstimateE_FromSPT = False And theAnalysisPrefs.Soil_EstimateSu_FromSPT = False Then Exit Sub
            Dim i As Integer

            Dim FirstActiveHelix = GWTindex
            For i = 0 To myHP.IsActive.GetUpperBound(0)
                If myHP.IsActive(i) = True Then
                    FirstActiveHelix = i
                    Exit For
                End If
            Next

            Dim DeepestProb_mAH As Double = SurfaceCalculations.Y_SurfaceGeneral(FirstActiveHelix, myHP.CoordX, BH)

            Dim Friction_Resistance(Pile.FrictionResistance.GetUpperBound(0)) As Double
            For i = 0 To Pile.FrictionResistance.GetUpperBound(0)
                Dim pDepth As Double = DeepestProb_mAH - Pile.ZCoord(i)

                If PileIndex > 0 Then
                    Friction_Resistance(i) = S.SetFrictionAtElevation(pDepth, Pile.SoilLayers(i), PileSTR.StressPoints(FirstActiveHelix).SVeff(i), TopW, PileIndex, False, CountryLookup.GeneralInfo, Pile.MyXML(i), Pile.SptN60(i), Pile.PointValue14(i), Pile.w(i), theAnalysisPrefs.Shaft_Friction_Method)

                    Pile.FrictionResistance(i) = Friction_Resistance(i)
                    Pile.SoilLayers(i).FrictionAngle = Friction_Resistance(i)

                    SptAnalysis.BoringRecord.SetEffectiveCohesionMudstonesEtc(Pile.SoilLayers(i), Pile.w(i), BH.ProjectInfo, TopW, Pile.c(i))
                End If

                If Pile.SoilLayers(i).SoilType = 0 AndAlso theAnalysisPrefs.Soil_EstimateSu_FromSPT = True AndAlso Pile.SoilLayers(i).FrictionAngle = 0 Then
                    Pile.SoilLayers(i).Cohesion = S.SetUndrainedStrengthAtElevation(pDepth, Pile.SoilLayers(i), PileSTR.StressPoints(FirstActiveHelix).SVeff(i), TopW, Pile.MyXML(i), BH.ProjectInfo)
                    Pile.c(i) = Pile.SoilLayers(i).Cohesion
                End If

                If Pile.SoilLayers(i).SoilType <> BinaryResources.GetInt(16) AndAlso theAnalysisPrefs.Soil_EstimateE_FromSPT = True Then

                    Pile.SoilLayers(i).ElasticModulus = S.SetElasticityAtElevation(pDepth, Pile.SoilLayers(i), PileSTR.StressPoints(FirstActiveHelix).SVeff(i), TopW)
                End If
            Next

            If theAnalysisPrefs.Soil_EstimateRQD_FromRecord > 0 Then
                Dim reduction = BinaryResources.GetDouble(11)
                If BH.ProjectInfo.UnitSystem > 1 Then reduction = BinaryResources.GetDouble(111)
                Dim theRQD As Double
                For i = 0 To Pile.FrictionResistance.GetUpperBound(0)
                    If Pile.SoilLayers(i).SoilType = BinaryResources.GetInt(16) Or Pile.SoilLayers(i).SoilType = 4 Then
                        theRQD = 0
                        Dim pDepth As Double = DeepestProb_mAH - Pile.ZCoord(i)
                        Select Case theAnalysisPrefs.Soil_EstimateRQD_FromRecord
                            Case 2
                                theRQD = S.GetRQDatDepth(pDepth)
                            Case 1
                                theRQD = S.GetLowRQD(pDepth, reduction, 2)
                        End Select
                        If theRQD > 0 Then Pile.SoilLayers(i).RQD = theRQD
                    End If
                Next
            End If

            If theAnalysisPrefs.Soil_EstimateOCR_FromSPT = True Then

                For i = 0 To Pile.FrictionResistance.GetUpperBound(0)
                    Dim pDepth As Double = DeepestProb_mAH - Pile.ZCoord(i)


                    If Pile.SoilLayers(i).SoilType = 0 Or Pile.SoilLayers(i).SoilType = 2 Or Pile.SoilLayers(i).SoilType = 3 Then
                        Pile.OverConsolidationRatio(i) = S.SetOCRatElevation(pDepth, Pile.SoilLayers(i), PileSTR.StressPoints(FirstActiveHelix).SVeff(i), Pile.SptN60(i), PileSTR.StressPoints(GWTindex).SVeff(i), CountryLookup.Project3D.GeneralInfo)
                    End If
                Next
            End If

        End Sub
        Public Sub AdjustStressPointsLateralAnalysisParameters(ByRef FirstActiveHelix As Integer, ByRef BH As SummaryTableBuilder.DesignSection, ByRef S As SptAnalysis.BoringRecord, ByRef Pile As PileResultCopier.StressPoint, ByRef theAnalysisPrefs As PileAnalysisSettings)

            If theAnalysisPrefs.Multipliers.i = True Then

                For i = 0 To Pile.SoilLayers.GetUpperBound(0)


                    S.SetLateralAnalysisParametersAtElevation(Pile.SoilLayers(i), CountryLookup.Project3D.GeneralInfo.UnitSystem)

                Next
            End If
        End Sub

        Public Sub AdjustStressPointsLateralAnalysisParametersDCP(ByRef FirstActiveHelix As Integer, ByRef BH As SummaryTableBuilder.DesignSection, ByRef DCP1 As MOD_DCP.DCP_Record, ByRef Pile As PileResultCopier.StressPoint, ByRef theAnalysisPrefs As PileAnalysisSettings)

            If theAnalysisPrefs.Multipliers.i = True Then

                For i = 0 To Pile.SoilLayers.GetUpperBound(0)


                    DCP1.SetLateralAnalysisParametersAtElevation(Pile.SoilLayers(i), CountryLookup.Project3D.GeneralInfo.UnitSystem)

                Next
            End If
        End Sub
        Public Sub AdjustStressPointsFromCPTlog(ByVal GWTindex As Integer, ByRef BH As SummaryTableBuilder.DesignSection, ByRef BHcpt As CptSounding, ByRef TopW As SoilCodeSet, ByRef Pile As PileResultCopier.StressPoint, ByRef PileIndex As Integer, ByRef myHP As CodeTables.PileModel, ByRef theAnalysisPrefs As PileAnalysisSettings, ByRef PileSTR As ProjectModel)
            Dim X As Integer
            Dim FirstActiveHelix As Integer = GWTindex
            For X = 0 To myHP.IsActive.GetUpperBound(0)
                If myHP.IsActive(X) = True Then
                    FirstActiveHelix = X
                    Exit For
                End If
            Next
            Dim DeepestProb_mAH As Double = SurfaceCalculations.Y_SurfaceGeneral(FirstActiveHelix, myHP.CoordX, BH)
            DeepestProb_mAH = PileSTR.Borings(BH.BoringIndex).Layers(0).EL
            For i = 0 To Pile.FrictionResistance.GetUpperBound(0)
                Dim pDepth As Double = DeepestProb_mAH - Pile.ZCoord(i)
                Dim r As Integer = BHcpt.FindIndexAtDepth(pDepth)
                If r >= 0 Then
                    If BHcpt.LogPoints(r).SBTn >= 1 Then
                        Pile.SoilLayers(i).Cohesion = 0
                        Pile.SoilLayers(i).Cohesion = Pile.c(i)
                        Pile.SoilLayers(i).UndrainedShearStrength = Pile.SoilLayers(i).Cohesion
                        BHcpt.AdjustSoilAtDepth(Pile.SoilLayers(i), pDepth, BH.ProjectInfo, False, theAnalysisPrefs.Soil_EstimateE_FromSPT, theAnalysisPrefs.Soil_EstimateOCR_FromSPT)
                        Pile.FrictionResistance(i) = Pile.SoilLayers(i).FrictionAngle

                        If Pile.SoilLayers(i).SoilType = 0 Then
                            Pile.c(i) = Pile.SoilLayers(i).UndrainedShearStrength
                        End If

                        If TopW.Cases(0).F_Fr <> 1 And TopW.Cases(0).F_Fr > 0 Then

                            Dim theta As Double = Pile.FrictionResistance(i)
                            Dim PiOver4 As Double = 1
                            theta = Pile.FrictionResistance(i) * Math.PI / 180
                            PiOver4 = 180 / Math.PI
                            Pile.FrictionResistance(i) = Math.Atan((Math.Tan(theta)) / TopW.Cases(0).F_Fr) * PiOver4
                            Pile.SoilLayers(i).FrictionAngle = Pile.FrictionResistance(i)
                        End If
                        If Pile.SoilLayers(i).SoilType = 0 Then
                            If BH.Stages(FirstActiveHelix).UndrainedAnalysis > 0 Then
                                Pile.FrictionResistance(i) = 0
                                Pile.c(i) = Pile.SoilLayers(i).UndrainedShearStrength
                            End If
                            If TopW.Cases(0).F_Su <> 1 Then
                                Pile.c(i) *= 1 / TopW.Cases(0).F_Su
                            End If
                        Else
                            If TopW.Cases(0).F_C <> 1 Then
                                Pile.c(i) *= (1 / TopW.Cases(0).F_C)
                            End If
                        End If
                    End If
                End If
            Next
        End Sub
        Public Sub AdjustStressPointDesignShearFromCPTlog(ByRef HelixIndex As Integer, ByVal PileIndex As Integer, ByRef BH As SummaryTableBuilder.DesignSection, ByRef BHcpt As CptSounding, ByRef TopW As SoilCodeSet, ByRef Pile As PileResultCopier.StressPoint, ByRef BucketBase As Double, ByRef myHP As CodeTables.PileModel, ByRef theAnalysisPrefs As PileAnalysisSettings, ByRef PileSTR As PileAnalysis, ByRef flgSkempton As Boolean, Optional ByVal AdjustFs As Boolean = False, Optional ByVal UseCapFc24 As Boolean = False)

            Select Case HelixIndex
                Case 1
                    AdjustStressDesignShearCPT_LPCmethod(PileIndex, BH, BHcpt, TopW, Pile)
                Case 2
                    AdjustStressDesignShearCPT_FHWA_GEC8method(PileIndex, BH, BHcpt, TopW, Pile, BucketBase)
                Case 3
                    AdjustStressDesignShearCPT_EC7(PileIndex, BH, BHcpt, TopW, Pile, BucketBase, myHP)
                Case 4
                    AdjustStressDesignShearCPT_LCPC_method(PileIndex, BH, BHcpt, TopW, Pile, myHP)
                Case 5
                    AdjustStressDesignShearCPT_ElsamiFellenius_method(PileIndex, BH, BHcpt, TopW, Pile, theAnalysisPrefs)
                Case 6
                    AdjustStressDesignShearCPT_DUCTILE_DRIVEN_TRM(PileIndex, BH, BHcpt, TopW, Pile, theAnalysisPrefs)
                Case 7
                    AdjustStressDesignShearCPT_GermanMethod(PileIndex, BH, BHcpt, TopW, Pile, myHP.PileInstallMethod, flgSkempton, AdjustFs, UseCapFc24)
            End Select

        End Sub


        Public Sub AdjustStressDesignShearCPT_LPCmethod(ByVal PileIndex As Integer, ByRef BH As SummaryTableBuilder.DesignSection, ByRef BHcpt As CptSounding, ByRef TopW As SoilCodeSet, ByRef Pile As PileResultCopier.StressPoint)
            Dim ClsLPC As New LpclPile
            Dim i As Integer
            For i = 0 To Pile.SoilLayers.GetUpperBound(0)
                If Pile.SoilLayers(i).qC >= 0 Then
                    Dim ISect As ConcreteSection = CountryLookup.NonHelicalSections(Pile.ab(i))
                    Pile.d(i) = ClsLPC.Return_fs(ISect.Type, Pile.SoilLayers(i).qC, Pile.SoilLayers(i), BH.ProjectInfo)

                End If
            Next
        End Sub

        Public Sub AdjustStressDesignShearCPT_FHWA_GEC8method(ByVal PileIndex As Integer, ByRef BH As SummaryTableBuilder.DesignSection, ByRef BHcpt As CptSounding, ByRef TopW As SoilCodeSet, ByRef Pile As PileResultCopier.StressPoint, ByRef BucketBase As Double)
            Dim ClsFHWA8 As New FhwaGec8Pile
            Dim i As Integer
            For i = 0 To Pile.SoilLayers.GetUpperBound(0)
                If Pile.SoilLayers(i).qC >= 0 Then
                    Dim myType As Integer = CountryLookup.NonHelicalSections(Pile.ab(i)).Type
                    Pile.d(i) = ClsFHWA8.Return_fsBase_FHWA(Pile.SoilLayers(i).qC, Pile.SoilLayers(i).SoilType, BH.ProjectInfo, BucketBase)
                End If
            Next
        End Sub

        Public Sub AdjustStressDesignShearCPT_EC7(ByVal PileIndex As Integer, ByRef BH As SummaryTableBuilder.DesignSection, ByRef BHcpt As CptSounding, ByRef TopW As SoilCodeSet, ByRef Pile As PileResultCopier.StressPoint, ByRef BucketBase As Double, ByRef myHP As CodeTables.PileModel)
            Dim ClsEC7 As New PileCapacityCalculations.PileCapacity
            Dim i As Integer
            For i = 0 To Pile.SoilLayers.GetUpperBound(0)
                If Pile.SoilLayers(i).qC >= 0 Then
                    Pile.d(i) = ClsEC7.Return_Sidefs(Pile.SoilLayers(i).SoilType, myHP.PileInstallMethod, Pile.SoilLayers(i).qC, BH.ProjectInfo)
                End If
            Next
        End Sub
        Public Sub AdjustStressDesignShearCPT_LCPC_method(ByVal PileIndex As Integer, ByRef BH As SummaryTableBuilder.DesignSection, ByRef BHcpt As CptSounding, ByRef TopW As SoilCodeSet, ByRef Pile As PileResultCopier.StressPoint, ByRef myHP As CodeTables.PileModel)
            Dim LCPCclass As New LcpcPile
            Dim i As Integer
            For i = 0 To Pile.SoilLayers.GetUpperBound(0)
                If Pile.SoilLayers(i).qC >= 0 Then
                    Dim ThisSection As ConcreteSection = CountryLookup.NonHelicalSections(Pile.ab(i))
                    Dim theConcType As Integer = 1
                    If ThisSection.HasExternalCasing = True Then theConcType = 2
                    If ThisSection.Type = BinaryResources.GetInt(20) Then
                        If ThisSection.SteelSecHasConc = False Then theConcType = 2
                    End If
                    Pile.d(i) = LCPCclass.Return_fs(myHP.PileInstallMethod, theConcType, Math.Max(Pile.i(i), Pile.j(i)), Pile.SoilLayers(i).qC, Pile.SoilLayers(i).SoilType, BH.ProjectInfo)
                End If
            Next
        End Sub

    End Class
End Module
