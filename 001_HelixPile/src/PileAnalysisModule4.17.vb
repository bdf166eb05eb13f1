Partial Module PileAnalysisModule4

    Partial Public Class PileAnalyzer

        Public Sub SetStressPointSurfaceAngles(ByRef Stratigraphy As MOD_HelicalPileResults.StressPoint, ByRef ij As Integer, ByRef WaterTable As SummaryTableBuilder.DesignSection, ByRef ShowDirectScreeningReport As Boolean, ByRef ThisPile As MOD_Helical.Helical_Pile)
            Dim startPoint As Point
            Dim xRight As Double
            Dim xLeft As Double
            Dim SideSign As Double = BinaryResources.GetDouble(9)
            If ShowDirectScreeningReport Then
                SideSign = BinaryResources.GetDouble(3)
            End If
            Dim KoefTheta As Double = BinaryResources.GetDouble(90) - ThisPile.Angle
            Dim BetaTheta As Double = ThisPile.Angle
            If ShowDirectScreeningReport Then
                KoefTheta = BinaryResources.GetDouble(90) - KoefTheta
                BetaTheta = BinaryResources.GetDouble(90) - BetaTheta
            End If
            KoefTheta = KoefTheta * BinaryResources.GetDouble(242)
            BetaTheta = BetaTheta * BinaryResources.GetDouble(242)

            startPoint = PileSurfaceIntersect(ij, WaterTable, ThisPile)

            For jk = 0 To Stratigraphy.MySurfaceAng.GetUpperBound(0)
                xRight = startPoint.X + SideSign * BinaryResources.GetDouble(16)
                xLeft = startPoint.X - SideSign * BinaryResources.GetDouble(16)
                If Stratigraphy.SVeff(jk) > BinaryResources.GetDouble(8) Or Stratigraphy.c(jk) > BinaryResources.GetDouble(8) Then
                    xRight = startPoint.X + SideSign * (startPoint.Y - Stratigraphy.Z(jk)) * Math.Tan(BinaryResources.GetDouble(231) - Stratigraphy.fr(ij) / BinaryResources.GetDouble(11))
                    xLeft = startPoint.X - SideSign * (startPoint.Y - Stratigraphy.Z(jk)) * Math.Tan(BinaryResources.GetDouble(231) - Stratigraphy.fr(ij) / BinaryResources.GetDouble(11))
                End If
                Stratigraphy.MySurfaceAng(jk) = SideSign * WaterTable.ReturnSurfaceAngleAtX(ij, startPoint.X, xRight)
                Dim LeftSlope As Double = -SideSign * WaterTable.ReturnSurfaceAngleAtX(ij, startPoint.X, xLeft)

                Stratigraphy.KaLat(jk) = EarthPressure.Coulomb_Ka(Stratigraphy.fr(ij) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90), BetaTheta, LeftSlope, BinaryResources.GetDouble(8), True, False)
                Stratigraphy.KpLat(jk) = EarthPressure.Coulomb_Kp(Stratigraphy.fr(ij) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90), Stratigraphy.MySurfaceAng(jk), KoefTheta, BinaryResources.GetDouble(8), True, False, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
            Next
        End Sub
        Public Function PileSurfaceIntersect(ByRef ij As Integer, ByRef WaterTable As SummaryTableBuilder.DesignSection, ByRef ThisPile As MOD_Helical.Helical_Pile) As Point
            Dim m1 As Double
            Dim startPoint As New Point
            If Math.Round(Math.Cos(ThisPile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)), BinaryResources.GetInt(2)) = BinaryResources.GetDouble(8) Then
                startPoint.X = ThisPile.X
                startPoint.Y = SurfaceCalculations.Y_SurfaceGeneral(ij, startPoint.X, WaterTable)
            Else
                m1 = Math.Tan(ThisPile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                StageArrayUtils.Find_Line_StageIntersection(BinaryResources.GetInt(0), ThisPile.X, ThisPile.Z, m1, WaterTable.Stages(ij), startPoint.X, startPoint.Y)
            End If
            Return startPoint
        End Function
        Public Sub AdjustStressPointsFromSPTrecord(OriginalLayerID As Integer, ByRef WaterTable As SummaryTableBuilder.DesignSection, ByRef ThisExcavation As SptAnalysis.BoringRecord, ByRef EffectiveStresses As SoilCodeDefaults.SoilCodeSet, ByRef Stratigraphy As MOD_HelicalPileResults.StressPoint, ByRef ReadDatFile As Integer, ByRef ProjectSettings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef ThisPile As MOD_Helical.Helical_Pile, ByRef TestLayer As MOD_HelicalPileResults.HelicalPileResults)

            If ProjectSettings.SoilFrictionFromSPT < BinaryResources.GetInt(0) And ProjectSettings.Soil_EstimateE_FromSPT = False And ProjectSettings.Soil_EstimateSu_FromSPT = False Then
                Exit Sub
            End If
            Dim kl As Integer

            Dim LastPoint As Integer = Stratigraphy.fr.GetUpperBound(0)
            Dim StageID As Integer = OriginalLayerID

            For im = 0 To ThisPile.IsActive.GetUpperBound(0)
                If ThisPile.IsActive(im) = True Then
                    StageID = im
                    Exit For
                End If
            Next

            Dim TopElevation As Double = SurfaceCalculations.Y_SurfaceNoWalls(StageID, ThisPile.X, WaterTable.Stages(StageID))
            Dim Frictions(LastPoint) As Double
            ' this is that (top of pile minus a ZL coordinate)
            Dim Top_Z_minus_ZL As Double
            If Stratigraphy.MyXML Is Nothing Then
                ReDim Stratigraphy.MyXML(0 To LastPoint)
                For i = 0 To LastPoint
                    Stratigraphy.MyXML(i) = New FormulaFormatting.FractionBuilder
                Next
            End If

            For kl = 0 To LastPoint
                ' this is that (top of pile Z coordinate) minus (ZL coordinate)
                Top_Z_minus_ZL = TopElevation - Stratigraphy.Z(kl)

                ' if the layer has standard penetration test data
                ' and SPT information has been used to estimate peak friction
                If ReadDatFile > 0 Then
                    Frictions(kl) = ThisExcavation.SetFrictionAtElevation(Top_Z_minus_ZL, Stratigraphy.SL(kl), TestLayer.StressPoints(StageID).SVeff(kl), EffectiveStresses, ReadDatFile, False, CountryLookup.GeneralInfo(), Stratigraphy.MyXML(kl), Stratigraphy.N60(kl), Stratigraphy.Nspt(kl), Stratigraphy.N60_NotDepthCorrected(kl), ProjectSettings.Shaft_Friction_Method)
                    Stratigraphy.fr(kl) = Frictions(kl)
                    Stratigraphy.SL(kl).FrictionAngle = Frictions(kl)
                    SptAnalysis.BoringRecord.SetEffectiveCohesionMudstonesEtc(Stratigraphy.SL(kl), Stratigraphy.N60_NotDepthCorrected(kl), WaterTable.ProjectInfo, EffectiveStresses, Stratigraphy.c(kl))
                End If


                ' if undrained shear strength is estimated from the Standard Penetration Test
                ' you can estimate undrained shear strength of clay layers
                If Stratigraphy.SL(kl).SoilType = BinaryResources.GetInt(0) AndAlso ProjectSettings.Soil_EstimateSu_FromSPT AndAlso Stratigraphy.SL(kl).FrictionAngle = BinaryResources.GetDouble(8) Then
                    Stratigraphy.SL(kl).Cohesion = ThisExcavation.SetUndrainedStrengthAtElevation(Top_Z_minus_ZL, Stratigraphy.SL(kl), TestLayer.StressPoints(StageID).SVeff(kl), EffectiveStresses, Stratigraphy.MyXML(kl), WaterTable.ProjectInfo)
                    Stratigraphy.c(kl) = Stratigraphy.SL(kl).Cohesion
                End If

                ' if you select it to let you estimate soil's elasticity of STandard Penetration resistance
                If Stratigraphy.SL(kl).SoilType <> BinaryResources.GetInt(16) AndAlso ProjectSettings.Soil_EstimateE_FromSPT Then Stratigraphy.SL(kl).ElasticModulus = ThisExcavation.SetElasticityAtElevation(Top_Z_minus_ZL, Stratigraphy.SL(kl), TestLayer.StressPoints(StageID).SVeff(kl), EffectiveStresses)


            Next


            Dim RQDLength As Double
            Dim RQDValue As Double

            If ProjectSettings.Soil_EstimateRQD_FromRecord > 0 Then
                RQDLength = BinaryResources.GetDouble(11)
                If WaterTable.ProjectInfo.UnitSystem > BinaryResources.GetInt(0) Then RQDLength = BinaryResources.GetDouble(111)
                For i = 0 To LastPoint
                    If Stratigraphy.SL(i).SoilType = BinaryResources.GetInt(16) Or Stratigraphy.SL(i).SoilType = BinaryResources.GetInt(15) Then

                        RQDValue = BinaryResources.GetDouble(8)
                        ' this is that (top of pile Z coordinate) minus (ZL coordinate)
                        Top_Z_minus_ZL = TopElevation - Stratigraphy.Z(i)

                        Select Case ProjectSettings.Soil_EstimateRQD_FromRecord
                            Case BinaryResources.GetInt(0)
                                RQDValue = ThisExcavation.GetLowRQD(Top_Z_minus_ZL, RQDLength, BinaryResources.GetInt(3))
                            Case BinaryResources.GetInt(3)
                                RQDValue = ThisExcavation.GetRQDatDepth(Top_Z_minus_ZL)
                        End Select
                        If RQDValue > BinaryResources.GetDouble(8) Then Stratigraphy.SL(i).RQD = RQDValue
                    End If
                Next

            End If


            If ProjectSettings.Soil_EstimateOCR_FromSPT Then
                For i = 0 To LastPoint
                    ' this is that (top of pile Z coordinate) minus (ZL coordinate)
                    Top_Z_minus_ZL = TopElevation - Stratigraphy.Z(i)
                    If Stratigraphy.SL(i).SoilType = BinaryResources.GetInt(1) Or Stratigraphy.SL(i).SoilType = BinaryResources.GetInt(3) Or Stratigraphy.SL(i).SoilType = BinaryResources.GetInt(2) Then Stratigraphy.OCR(i) = ThisExcavation.SetOCRatElevation(Top_Z_minus_ZL, Stratigraphy.SL(i), TestLayer.StressPoints(StageID).SVeff(i), Stratigraphy.N60(i), TestLayer.StressPoints(OriginalLayerID).SVeff(i), WaterTable.ProjectInfo)

                Next
            End If


        End Sub
        Public Sub AdjustStressPointDesignShearFromCPTlog(ByRef OriginalLayerID As Integer, MaxLen As Integer, ByRef WaterTable As SummaryTableBuilder.DesignSection, ByRef CptLog As CptAnalysis.CptSounding, ByRef EffectiveStresses As SoilCodeDefaults.SoilCodeSet, ByRef Stratigraphy As MOD_HelicalPileResults.StressPoint, ByRef strokesMax As Double, ByRef ThisPile As MOD_Helical.Helical_Pile, ByRef ProjectSettings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef GermanFlag As Boolean, Optional ShowF As Boolean = False, Optional MaximumQs As Boolean = False)
            Dim Counter As Integer = OriginalLayerID
            Select Case Counter
                Case 1
                    AdjustStressDesignShearCPT_LPCmethod(MaxLen, WaterTable, CptLog, EffectiveStresses, Stratigraphy)
                Case 2
                    AdjustStressDesignShearCPT_FHWA_GEC8method(MaxLen, WaterTable, CptLog, EffectiveStresses, Stratigraphy, strokesMax)
                Case 3
                    AdjustStressDesignShearCPT_EC7(MaxLen, WaterTable, CptLog, EffectiveStresses, Stratigraphy, strokesMax, ThisPile)
                Case 4
                    ' This is the LCPC method
                    AdjustStressDesignShearCPT_LCPC_method(MaxLen, WaterTable, CptLog, EffectiveStresses, Stratigraphy, ThisPile)
                Case 5
                    AdjustStressDesignShearCPT_ElsamiFellenius_method(MaxLen, WaterTable, CptLog, EffectiveStresses, Stratigraphy, ProjectSettings)

                Case 6
                    AdjustStressDesignShearCPT_DUCTILE_DRIVEN_TRM(MaxLen, WaterTable, CptLog, EffectiveStresses, Stratigraphy, ProjectSettings)
                Case 7
                    AdjustStressDesignShearCPT_GermanMethod(MaxLen, WaterTable, CptLog, EffectiveStresses, Stratigraphy, ThisPile.PileInstallMethod, GermanFlag, ShowF, MaximumQs)
            End Select

        End Sub
        Public Sub AdjustStressPointsFromDCPrecord(OriginalLayerID As Integer, ByRef WaterTable As SummaryTableBuilder.DesignSection, ByRef ThisExcavation As MOD_DCP.DCP_Record, ByRef EffectiveStresses As SoilCodeDefaults.SoilCodeSet, ByRef Stratigraphy As MOD_HelicalPileResults.StressPoint, ByRef ReadDatFile As Integer, ByRef ProjectSettings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef ThisPile As MOD_Helical.Helical_Pile, ByRef TestLayer As MOD_HelicalPileResults.HelicalPileResults)

            If ProjectSettings.SoilFrictionFromSPT < BinaryResources.GetInt(0) And ProjectSettings.Soil_EstimateE_FromSPT = False And ProjectSettings.Soil_EstimateSu_FromSPT = False Then
                Exit Sub
            End If
            Dim kl As Integer

            Dim LastPoint As Integer = Stratigraphy.fr.GetUpperBound(0)
            Dim StageID As Integer = OriginalLayerID
            Dim TopElevation As Double
            Dim Top_Z_minus_ZL As Double

            For im = 0 To ThisPile.IsActive.GetUpperBound(0)
                If ThisPile.IsActive(im) = True Then
                    StageID = im
                    Exit For
                End If
            Next

            TopElevation = SurfaceCalculations.Y_SurfaceNoWalls(StageID, ThisPile.X, WaterTable.Stages(StageID))
            Dim Frictions(LastPoint) As Double

            For kl = 0 To LastPoint
                ' this is that (top of pile Z coordinate) minus (ZL coordinate)
                Top_Z_minus_ZL = TopElevation - Stratigraphy.Z(kl)
                ' if the layer has standard penetration test data
                ' and SPT information has been used to estimate peak friction

                If ReadDatFile > 0 Then
                    Frictions(kl) = ThisExcavation.SetFrictionAtElevation(Top_Z_minus_ZL, Stratigraphy.SL(kl), TestLayer.StressPoints(StageID).SVeff(kl), EffectiveStresses, ReadDatFile, False, CountryLookup.GeneralInfo(), Stratigraphy.MyXML(kl), Stratigraphy.N60(kl), Stratigraphy.Nspt(kl), Stratigraphy.N60_NotDepthCorrected(kl), ProjectSettings.Shaft_Friction_Method, Stratigraphy.N10(kl))
                    Stratigraphy.fr(kl) = Frictions(kl)
                    Stratigraphy.SL(kl).FrictionAngle = Frictions(kl)
                End If

                ' if undrained shear strength is estimated from the Standard Penetration Test
                ' you can estimate undrained shear strength of clay layers
                If Stratigraphy.SL(kl).SoilType = BinaryResources.GetInt(0) AndAlso ProjectSettings.Soil_EstimateSu_FromSPT AndAlso Stratigraphy.SL(kl).FrictionAngle = BinaryResources.GetDouble(8) Then
                    Stratigraphy.SL(kl).Cohesion = ThisExcavation.SetUndrainedStrengthAtElevation(Top_Z_minus_ZL, Stratigraphy.SL(kl), TestLayer.StressPoints(StageID).SVeff(kl), EffectiveStresses, Stratigraphy.MyXML(kl), Stratigraphy.N10(kl))
                    Stratigraphy.c(kl) = Stratigraphy.SL(kl).Cohesion
                End If

                ' if you select it to let you estimate soil's elasticity of STandard Penetration resistance
                If Stratigraphy.SL(kl).SoilType <> BinaryResources.GetInt(16) AndAlso ProjectSettings.Soil_EstimateE_FromSPT Then Stratigraphy.SL(kl).ElasticModulus = ThisExcavation.SetElasticityAtElevation(Top_Z_minus_ZL, Stratigraphy.SL(kl), TestLayer.StressPoints(StageID).SVeff(kl), EffectiveStresses)


            Next

            If ProjectSettings.Soil_EstimateOCR_FromSPT Then
                For i = 0 To LastPoint
                    ' this is that (top of pile Z coordinate) minus (ZL coordinate)
                    Top_Z_minus_ZL = TopElevation - Stratigraphy.Z(i)
                    If Stratigraphy.SL(i).SoilType = BinaryResources.GetInt(1) Or Stratigraphy.SL(i).SoilType = BinaryResources.GetInt(3) Or Stratigraphy.SL(i).SoilType = BinaryResources.GetInt(2) Then Stratigraphy.OCR(i) = ThisExcavation.SetOCRatElevation(Top_Z_minus_ZL, Stratigraphy.SL(i), TestLayer.StressPoints(StageID).SVeff(i), Stratigraphy.N60(i), TestLayer.StressPoints(OriginalLayerID).SVeff(i))

                Next
            End If

        End Sub

        Public Function setNHsectionIDS(ByRef Stratigraphy As MOD_HelicalPileResults.StressPoint, ByRef ij As Integer, ByRef nhSectionIDS As ProjectInfoHelper.ProjectInfo2, ByRef ThisPile As MOD_Helical.Helical_Pile)
            '  determine location of stress point
            Dim distance As Double = StressPointDistanceFromStart(ij, Stratigraphy)
            Dim sectionIndex As Integer
            For i = 1 To ThisPile.Li.Count
                If ThisPile.Li(i - 1).isWithIn(distance) Then
                    sectionIndex = ThisPile.Li(i - 1).NonHelicalIndex
                    Exit For
                End If
            Next
            Return sectionIndex
        End Function

        Function setPercentagesL(ByRef Stratigraphy As MOD_HelicalPileResults.StressPoint, ByRef ij As Integer, ByRef nhSectionIDS As ProjectInfoHelper.ProjectInfo2, ByRef ThisPile As MOD_Helical.Helical_Pile)
            '  determine location of stress point
            Dim distance As Double = StressPointDistanceFromStart(ij, Stratigraphy)
            Dim sectionID As Integer
            For i = 1 To ThisPile.Li.Count
                If ThisPile.Li(i - 1).isWithIn(distance) Then
                    sectionID = i - 1
                    Exit For
                End If
            Next
            Return (distance - ThisPile.Li(sectionID).LowerBound) / ThisPile.Li(sectionID).Increment
        End Function

        Function setLid(ByRef Stratigraphy As MOD_HelicalPileResults.StressPoint, ByRef ij As Integer, z As Boolean, ByRef nhSectionIDS As ProjectInfoHelper.ProjectInfo2, ByRef ThisPile As MOD_Helical.Helical_Pile)
            '  determine location of stress point
            Dim distance As Double = StressPointDistanceFromStart(ij, Stratigraphy)
            Dim sectionID As Integer
            For i = 1 To ThisPile.Li.Count
                If ThisPile.Li(i - 1).isWithIn(distance) Then
                    sectionID = i - 1
                    Exit For
                End If
            Next
            Return sectionID
        End Function

        Public Function setPerimeterNH(ByRef Stratigraphy As MOD_HelicalPileResults.StressPoint, ByRef ij As Integer, ByRef nhSectionIDS As ProjectInfoHelper.ProjectInfo2, ByRef ThisPile As MOD_Helical.Helical_Pile)
            '  determine location of stress point
            Dim distance As Double = StressPointDistanceFromStart(ij, Stratigraphy)
            Dim sectionID As Integer
            For i = 1 To ThisPile.Li.Count
                If ThisPile.Li(i - 1).isWithIn(distance) Then
                    sectionID = i - 1
                    Exit For
                End If
            Next
            Dim ratio As Single
            ratio = (distance - ThisPile.Li(sectionID).LowerBound) / ThisPile.Li(sectionID).Increment

            If ThisPile.Li(sectionID).IsTampered Then
                Dim nhSection As Object = CountryLookup.NonHelicalSections((ThisPile.Li(sectionID).NonHelicalIndex))
                Return nhSection.PerimeterAt(ratio, ThisPile.Li(sectionID).PreviousSection, True) * nhSectionIDS.Span
            Else

                Return CountryLookup.NonHelicalSections((ThisPile.Li(sectionID).NonHelicalIndex)).PerimeterAt() * nhSectionIDS.Span
            End If



        End Function

        ' The soil area the non-helical section displaces at a stress point (its getVolume, plugged or
        ' not), in project units, found by section as setPerimeterNH finds the perimeter.
        Public Function setSoilDisplacedVolumeVNH(ByRef Stratigraphy As MOD_HelicalPileResults.StressPoint, ByRef ij As Integer, ByVal isPlugged As Boolean, ByRef nhSectionIDS As ProjectInfoHelper.ProjectInfo2, ByRef ThisPile As MOD_Helical.Helical_Pile)
            Dim sectionID As Integer = setLid(Stratigraphy, ij, False, nhSectionIDS, ThisPile)
            Dim ratio As Single = setPercentagesL(Stratigraphy, ij, nhSectionIDS, ThisPile)

            Dim nhSection As Object = CountryLookup.NonHelicalSections((ThisPile.Li(sectionID).NonHelicalIndex))
            If ThisPile.Li(sectionID).IsTampered Then
                Return nhSection.getVolume(isPlugged, ratio, ThisPile.Li(sectionID).PreviousSection, True) * nhSectionIDS.Span ^ 2
            Else
                Return nhSection.getVolume(isPlugged) * nhSectionIDS.Span ^ 2
            End If
        End Function

        Public Function setSoilDisplacedVolumeV(ByRef ij As Object, ByRef n As Object, th As Object, ByRef LayerThick As Object)

            Return Nothing
        End Function
        Public Function setOmegaNH(ByRef Stratigraphy As MOD_HelicalPileResults.StressPoint, ByRef ij As Integer, ByRef nhSectionIDS As ProjectInfoHelper.ProjectInfo2, ByRef ThisPile As MOD_Helical.Helical_Pile)

            '  determine location of stress point
            Dim distance As Double = StressPointDistanceFromStart(ij, Stratigraphy)


            Dim sectionID As Integer
            For i = 1 To ThisPile.Li.Count
                If ThisPile.Li(i - 1).isWithIn(distance) Then
                    sectionID = i - 1
                    Exit For
                End If
            Next
            Dim ratio As Single
            ratio = (distance - ThisPile.Li(sectionID).LowerBound) / ThisPile.Li(sectionID).Increment
            If ThisPile.Li(sectionID).IsTampered Then
                Return CountryLookup.NonHelicalSections((ThisPile.Li(sectionID).NonHelicalIndex)).PerimeterAt(True, ThisPile.Li(sectionID).PreviousSection, ThisPile.Li(sectionID).Increment)
            Else

                Return CountryLookup.NonHelicalSections((ThisPile.Li(sectionID).NonHelicalIndex)).PerimeterAt()
            End If

        End Function
    End Class
End Module
