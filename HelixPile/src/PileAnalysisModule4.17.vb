Partial Module PileAnalysisModule4

    Partial Public Class PileAnalyzer

        ''' <summary>
        ''' For each depth entry jk, finds the ground slope on both sides of where the pile meets
        ''' the surface and turns them into lateral Coulomb coefficients. The passive side uses
        ''' MySurfaceAng with KoefTheta, and the active side uses the negated left slope with
        ''' BetaTheta. ShowDirectScreeningReport flips SideSign, which swaps which side counts as
        ''' right, and changes both angle terms.
        ''' </summary>
        Public Sub SetStressPointSurfaceAngles(ByRef stressPoint As MOD_HelicalPileResults.StressPoint, ByRef ij As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef ShowDirectScreeningReport As Boolean, ByRef ThisPile As MOD_Helical.Helical_Pile)
            Dim startPoint As Point
            Dim xRight As Double
            Dim xLeft As Double
            ' SideSign multiplies every horizontal offset and the returned slopes, so one flag
            ' mirrors the whole left/right construction without duplicating the loop.
            Dim SideSign As Double = BinaryResources.GetDouble(9)
            If ShowDirectScreeningReport Then
                SideSign = BinaryResources.GetDouble(3)
            End If
            Dim KoefTheta As Double = BinaryResources.GetDouble(90) - ThisPile.Angle
            Dim BetaTheta As Double = ThisPile.Angle
            ' With the flag set, KoefTheta and BetaTheta are each replaced by the resource
            ' constant minus their previous value, so the two angles are measured from the other
            ' reference direction.
            If ShowDirectScreeningReport Then
                KoefTheta = BinaryResources.GetDouble(90) - KoefTheta
                BetaTheta = BinaryResources.GetDouble(90) - BetaTheta
            End If
            ' Both angles are scaled by the same resource constant here, once, because the loop
            ' below passes them unchanged to every Coulomb call.
            KoefTheta = KoefTheta * BinaryResources.GetDouble(242)
            BetaTheta = BetaTheta * BinaryResources.GetDouble(242)

            ' The intersection is computed once and shared by every jk. All offsets and slopes
            ' below are measured from this single point on stage ij.
            startPoint = PileSurfaceIntersect(ij, designSection, ThisPile)

            For jk = 0 To stressPoint.MySurfaceAng.GetUpperBound(0)
                ' The default half-width is a fixed resource offset on each side. It is kept when
                ' neither effective stress nor cohesion at this depth exceeds the constant in the
                ' next test.
                xRight = startPoint.X + SideSign * BinaryResources.GetDouble(16)
                xLeft = startPoint.X - SideSign * BinaryResources.GetDouble(16)
                ' When the point carries stress or cohesion, the half-width grows with depth. It
                ' is the vertical drop from the start point to Z(jk) times a tangent built from
                ' the friction angle. For example, with start Y = 10, Z = 4 and a tangent of 0.5,
                ' the offset is 6 × 0.5 = 3, so xRight = X + 3·SideSign. The friction used is
                ' fr(ij) for every jk.
                If stressPoint.SVeff(jk) > BinaryResources.GetDouble(8) Or stressPoint.c(jk) > BinaryResources.GetDouble(8) Then
                    xRight = startPoint.X + SideSign * (startPoint.Y - stressPoint.Z(jk)) * Math.Tan(BinaryResources.GetDouble(231) - stressPoint.fr(ij) / BinaryResources.GetDouble(11))
                    xLeft = startPoint.X - SideSign * (startPoint.Y - stressPoint.Z(jk)) * Math.Tan(BinaryResources.GetDouble(231) - stressPoint.fr(ij) / BinaryResources.GetDouble(11))
                End If
                ' ReturnSurfaceAngleAtX gives the surface angle between the start X and the offset
                ' X on stage ij. Multiplying by SideSign keeps its sign consistent when the sides
                ' are mirrored.
                stressPoint.MySurfaceAng(jk) = SideSign * designSection.ReturnSurfaceAngleAtX(ij, startPoint.X, xRight)
                ' The left slope is negated relative to the right one, so a surface rising away
                ' from the pile on both sides gives slopes of matching sense for the Ka call.
                Dim LeftSlope As Double = -SideSign * designSection.ReturnSurfaceAngleAtX(ij, startPoint.X, xLeft)

                ' The friction angle is scaled by the ratio of two resource constants before use.
                ' Ka takes BetaTheta and the left slope, while Kp takes the right slope and
                ' KoefTheta. Both store per-depth results in KaLat and KpLat.
                stressPoint.KaLat(jk) = EarthPressure.Coulomb_Ka(stressPoint.fr(ij) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90), BetaTheta, LeftSlope, BinaryResources.GetDouble(8), True, False)
                stressPoint.KpLat(jk) = EarthPressure.Coulomb_Kp(stressPoint.fr(ij) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90), stressPoint.MySurfaceAng(jk), KoefTheta, BinaryResources.GetDouble(8), True, False, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
            Next
        End Sub
        ''' <summary>
        ''' Returns the point where the pile axis meets the ground surface of stage ij, used as the
        ''' origin for surface-angle measurements.
        ''' </summary>
        Public Function PileSurfaceIntersect(ByRef ij As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef ThisPile As MOD_Helical.Helical_Pile) As Point
            Dim m1 As Double
            Dim startPoint As New Point
            ' The cosine of the converted pile angle is rounded to a resource-given number of
            ' digits before comparison, so near-matching angles also take this branch. Here the
            ' pile is treated as passing straight through ThisPile.X, and only the surface
            ' elevation there is needed.
            If Math.Round(Math.Cos(ThisPile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)), BinaryResources.GetInt(2)) = BinaryResources.GetDouble(8) Then
                startPoint.X = ThisPile.X
                startPoint.Y = SurfaceCalculations.Y_SurfaceGeneral(ij, startPoint.X, designSection)
            Else
                ' Otherwise the pile is a line through (X, Z) with slope equal to the tangent of
                ' its angle. Find_Line_StageIntersection writes the hit coordinates straight into
                ' startPoint through its last two arguments.
                m1 = Math.Tan(ThisPile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                StageArrayUtils.Find_Line_StageIntersection(BinaryResources.GetInt(0), ThisPile.X, ThisPile.Z, m1, designSection.Stages(ij), startPoint.X, startPoint.Y)
            End If
            Return startPoint
        End Function
        ''' <summary>
        ''' Overwrites friction, cohesion, undrained strength, elastic modulus, RQD and OCR of each
        ''' stress point from an SPT boring record. Each quantity is gated by its own project
        ''' setting, and values are looked up by depth below the pile top.
        ''' </summary>
        Public Sub AdjustStressPointsFromSPTrecord(OriginalLayerID As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef ThisExcavation As SptAnalysis.BoringRecord, ByRef soilCodes As SoilCodeDefaults.SoilCodeSet, ByRef stressPoint As MOD_HelicalPileResults.StressPoint, ByRef ReadDatFile As Integer, ByRef ProjectSettings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef ThisPile As MOD_Helical.Helical_Pile, ByRef pileResults As MOD_HelicalPileResults.HelicalPileResults)

            ' Leaves immediately when SPT friction is off and neither E nor Su estimation is
            ' requested. The RQD and OCR blocks further down are then skipped too, even if their
            ' own settings are on.
            If ProjectSettings.SoilFrictionFromSPT < BinaryResources.GetInt(0) And ProjectSettings.Soil_EstimateE_FromSPT = False And ProjectSettings.Soil_EstimateSu_FromSPT = False Then
                Exit Sub
            End If
            Dim kl As Integer

            Dim LastPoint As Integer = stressPoint.fr.GetUpperBound(0)
            Dim StageID As Integer = OriginalLayerID

            ' The reference stage is the first stage where the pile is active. If none is active,
            ' StageID keeps OriginalLayerID. Top elevation and the SVeff used in lookups come from
            ' this stage.
            For im = 0 To ThisPile.IsActive.GetUpperBound(0)
                If ThisPile.IsActive(im) = True Then
                    StageID = im
                    Exit For
                End If
            Next

            ' The top elevation is the surface at the pile X ignoring walls. Each depth below is
            ' TopElevation − Z, e.g. top 100 and Z 92 give a lookup depth of 8.
            Dim TopElevation As Double = SurfaceCalculations.Y_SurfaceNoWalls(StageID, ThisPile.X, designSection.Stages(StageID))
            Dim Frictions(LastPoint) As Double
            ' this is that (top of pile minus a ZL coordinate)
            Dim Top_Z_minus_ZL As Double
            ' MyXML is created lazily with one FractionBuilder per stress point. This lets the SPT
            ' lookups below write their formula text into an existing builder for each point.
            If stressPoint.MyXML Is Nothing Then
                ReDim stressPoint.MyXML(0 To LastPoint)
                For i = 0 To LastPoint
                    stressPoint.MyXML(i) = New FormulaFormatting.FractionBuilder
                Next
            End If

            For kl = 0 To LastPoint
                ' this is that (top of pile Z coordinate) minus (ZL coordinate)
                Top_Z_minus_ZL = TopElevation - stressPoint.Z(kl)

                ' if the layer has standard penetration test data
                ' and SPT information has been used to estimate peak friction
                If ReadDatFile > 0 Then
                    ' The friction lookup also fills N60, Nspt and the uncorrected N60 for this
                    ' point through its reference arguments. The later OCR step reads that N60, so
                    ' friction must run first.
                    Frictions(kl) = ThisExcavation.SetFrictionAtElevation(Top_Z_minus_ZL, stressPoint.SL(kl), pileResults.StressPoints(StageID).SVeff(kl), soilCodes, ReadDatFile, False, CountryLookup.GeneralInfo(), stressPoint.MyXML(kl), stressPoint.N60(kl), stressPoint.Nspt(kl), stressPoint.N60_NotDepthCorrected(kl), ProjectSettings.Shaft_Friction_Method)
                    stressPoint.fr(kl) = Frictions(kl)
                    ' The friction is written both to the point array and to the soil layer. The
                    ' Su test below reads SL.FrictionAngle, so an SPT-derived friction can switch
                    ' undrained estimation on or off.
                    stressPoint.SL(kl).FrictionAngle = Frictions(kl)
                    ' Effective cohesion is derived from the uncorrected N60 just produced and
                    ' written into c(kl) by reference.
                    SptAnalysis.BoringRecord.SetEffectiveCohesionMudstonesEtc(stressPoint.SL(kl), stressPoint.N60_NotDepthCorrected(kl), designSection.ProjectInfo, soilCodes, stressPoint.c(kl))
                End If


                ' if undrained shear strength is estimated from the Standard Penetration Test
                ' you can estimate undrained shear strength of clay layers
                If stressPoint.SL(kl).SoilType = BinaryResources.GetInt(0) AndAlso ProjectSettings.Soil_EstimateSu_FromSPT AndAlso stressPoint.SL(kl).FrictionAngle = BinaryResources.GetDouble(8) Then
                    ' Undrained strength is estimated only for the soil type matching the first
                    ' constant whose friction angle equals the resource constant. The result goes
                    ' to both the layer and c(kl).
                    stressPoint.SL(kl).Cohesion = ThisExcavation.SetUndrainedStrengthAtElevation(Top_Z_minus_ZL, stressPoint.SL(kl), pileResults.StressPoints(StageID).SVeff(kl), soilCodes, stressPoint.MyXML(kl), designSection.ProjectInfo)
                    stressPoint.c(kl) = stressPoint.SL(kl).Cohesion
                End If

                ' if you select it to let you estimate soil's elasticity of STandard Penetration resistance
                If stressPoint.SL(kl).SoilType <> BinaryResources.GetInt(16) AndAlso ProjectSettings.Soil_EstimateE_FromSPT Then stressPoint.SL(kl).ElasticModulus = ThisExcavation.SetElasticityAtElevation(Top_Z_minus_ZL, stressPoint.SL(kl), pileResults.StressPoints(StageID).SVeff(kl), soilCodes)


            Next


            Dim RQDLength As Double
            Dim RQDValue As Double

            ' RQD comes from the record only for the two soil types tested below. The averaging
            ' length depends on the unit system, and the setting value selects which lookup is
            ' used.
            If ProjectSettings.Soil_EstimateRQD_FromRecord > 0 Then
                RQDLength = BinaryResources.GetDouble(11)
                If designSection.ProjectInfo.UnitSystem > BinaryResources.GetInt(0) Then RQDLength = BinaryResources.GetDouble(111)
                For i = 0 To LastPoint
                    If stressPoint.SL(i).SoilType = BinaryResources.GetInt(16) Or stressPoint.SL(i).SoilType = BinaryResources.GetInt(15) Then

                        RQDValue = BinaryResources.GetDouble(8)
                        ' this is that (top of pile Z coordinate) minus (ZL coordinate)
                        Top_Z_minus_ZL = TopElevation - stressPoint.Z(i)

                        ' The first case takes a low RQD over RQDLength with a count argument, and
                        ' the second reads RQD at the exact depth. Any other setting value leaves
                        ' RQDValue at its initial constant.
                        Select Case ProjectSettings.Soil_EstimateRQD_FromRecord
                            Case BinaryResources.GetInt(0)
                                RQDValue = ThisExcavation.GetLowRQD(Top_Z_minus_ZL, RQDLength, BinaryResources.GetInt(3))
                            Case BinaryResources.GetInt(3)
                                RQDValue = ThisExcavation.GetRQDatDepth(Top_Z_minus_ZL)
                        End Select
                        ' RQD is written only when the lookup beats the initial constant, so a
                        ' failed or empty lookup keeps the layer's existing RQD.
                        If RQDValue > BinaryResources.GetDouble(8) Then stressPoint.SL(i).RQD = RQDValue
                    End If
                Next

            End If


            If ProjectSettings.Soil_EstimateOCR_FromSPT Then
                For i = 0 To LastPoint
                    ' this is that (top of pile Z coordinate) minus (ZL coordinate)
                    Top_Z_minus_ZL = TopElevation - stressPoint.Z(i)
                    ' OCR is set only for the three listed soil types. It uses the SVeff of the
                    ' active stage together with that of OriginalLayerID, plus the N60 filled
                    ' during the friction pass.
                    If stressPoint.SL(i).SoilType = BinaryResources.GetInt(1) Or stressPoint.SL(i).SoilType = BinaryResources.GetInt(3) Or stressPoint.SL(i).SoilType = BinaryResources.GetInt(2) Then stressPoint.OCR(i) = ThisExcavation.SetOCRatElevation(Top_Z_minus_ZL, stressPoint.SL(i), pileResults.StressPoints(StageID).SVeff(i), stressPoint.N60(i), pileResults.StressPoints(OriginalLayerID).SVeff(i), designSection.ProjectInfo)

                Next
            End If


        End Sub
        ''' <summary>
        ''' Chooses the CPT shaft-resistance method by the value of OriginalLayerID (1 to 7). Each
        ''' routine receives only the inputs it needs, and any other value changes nothing.
        ''' </summary>
        Public Sub AdjustStressPointDesignShearFromCPTlog(ByRef OriginalLayerID As Integer, MaxLen As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef CptLog As CptAnalysis.CptSounding, ByRef soilCodes As SoilCodeDefaults.SoilCodeSet, ByRef stressPoint As MOD_HelicalPileResults.StressPoint, ByRef strokesMax As Double, ByRef ThisPile As MOD_Helical.Helical_Pile, ByRef ProjectSettings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef GermanFlag As Boolean, Optional ShowF As Boolean = False, Optional MaximumQs As Boolean = False)
            Dim Counter As Integer = OriginalLayerID
            Select Case Counter
                Case 1
                    AdjustStressDesignShearCPT_LPCmethod(MaxLen, designSection, CptLog, soilCodes, stressPoint)
                Case 2
                    AdjustStressDesignShearCPT_FHWA_GEC8method(MaxLen, designSection, CptLog, soilCodes, stressPoint, strokesMax)
                Case 3
                    AdjustStressDesignShearCPT_EC7(MaxLen, designSection, CptLog, soilCodes, stressPoint, strokesMax, ThisPile)
                Case 4
                    ' This is the LCPC method
                    AdjustStressDesignShearCPT_LCPC_method(MaxLen, designSection, CptLog, soilCodes, stressPoint, ThisPile)
                Case 5
                    AdjustStressDesignShearCPT_ElsamiFellenius_method(MaxLen, designSection, CptLog, soilCodes, stressPoint, ProjectSettings)

                Case 6
                    AdjustStressDesignShearCPT_DUCTILE_DRIVEN_TRM(MaxLen, designSection, CptLog, soilCodes, stressPoint, ProjectSettings)
                Case 7
                    AdjustStressDesignShearCPT_GermanMethod(MaxLen, designSection, CptLog, soilCodes, stressPoint, ThisPile.PileInstallMethod, GermanFlag, ShowF, MaximumQs)
            End Select

        End Sub
        ''' <summary>
        ''' Performs the same per-point update as the SPT version but from a DCP record. It passes
        ''' N10 to the friction and Su lookups, has no effective-cohesion or RQD step, and calls the
        ''' OCR lookup without ProjectInfo.
        ''' </summary>
        Public Sub AdjustStressPointsFromDCPrecord(OriginalLayerID As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef ThisExcavation As MOD_DCP.DCP_Record, ByRef soilCodes As SoilCodeDefaults.SoilCodeSet, ByRef stressPoint As MOD_HelicalPileResults.StressPoint, ByRef ReadDatFile As Integer, ByRef ProjectSettings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef ThisPile As MOD_Helical.Helical_Pile, ByRef pileResults As MOD_HelicalPileResults.HelicalPileResults)

            ' Uses the same early exit as the SPT version, so disabled friction, E and Su settings
            ' also skip the OCR block.
            If ProjectSettings.SoilFrictionFromSPT < BinaryResources.GetInt(0) And ProjectSettings.Soil_EstimateE_FromSPT = False And ProjectSettings.Soil_EstimateSu_FromSPT = False Then
                Exit Sub
            End If
            Dim kl As Integer

            Dim LastPoint As Integer = stressPoint.fr.GetUpperBound(0)
            Dim StageID As Integer = OriginalLayerID
            Dim TopElevation As Double
            Dim Top_Z_minus_ZL As Double

            ' Takes the first active stage as the reference, falling back to OriginalLayerID when
            ' no stage is active.
            For im = 0 To ThisPile.IsActive.GetUpperBound(0)
                If ThisPile.IsActive(im) = True Then
                    StageID = im
                    Exit For
                End If
            Next

            TopElevation = SurfaceCalculations.Y_SurfaceNoWalls(StageID, ThisPile.X, designSection.Stages(StageID))
            Dim Frictions(LastPoint) As Double

            For kl = 0 To LastPoint
                ' this is that (top of pile Z coordinate) minus (ZL coordinate)
                Top_Z_minus_ZL = TopElevation - stressPoint.Z(kl)
                ' if the layer has standard penetration test data
                ' and SPT information has been used to estimate peak friction

                If ReadDatFile > 0 Then
                    ' Besides returning friction, this call fills N60, Nspt, uncorrected N60 and
                    ' N10 for the point by reference. The OCR step later reads that N60.
                    Frictions(kl) = ThisExcavation.SetFrictionAtElevation(Top_Z_minus_ZL, stressPoint.SL(kl), pileResults.StressPoints(StageID).SVeff(kl), soilCodes, ReadDatFile, False, CountryLookup.GeneralInfo(), stressPoint.MyXML(kl), stressPoint.N60(kl), stressPoint.Nspt(kl), stressPoint.N60_NotDepthCorrected(kl), ProjectSettings.Shaft_Friction_Method, stressPoint.N10(kl))
                    stressPoint.fr(kl) = Frictions(kl)
                    stressPoint.SL(kl).FrictionAngle = Frictions(kl)
                End If

                ' if undrained shear strength is estimated from the Standard Penetration Test
                ' you can estimate undrained shear strength of clay layers
                If stressPoint.SL(kl).SoilType = BinaryResources.GetInt(0) AndAlso ProjectSettings.Soil_EstimateSu_FromSPT AndAlso stressPoint.SL(kl).FrictionAngle = BinaryResources.GetDouble(8) Then
                    stressPoint.SL(kl).Cohesion = ThisExcavation.SetUndrainedStrengthAtElevation(Top_Z_minus_ZL, stressPoint.SL(kl), pileResults.StressPoints(StageID).SVeff(kl), soilCodes, stressPoint.MyXML(kl), stressPoint.N10(kl))
                    stressPoint.c(kl) = stressPoint.SL(kl).Cohesion
                End If

                ' if you select it to let you estimate soil's elasticity of STandard Penetration resistance
                If stressPoint.SL(kl).SoilType <> BinaryResources.GetInt(16) AndAlso ProjectSettings.Soil_EstimateE_FromSPT Then stressPoint.SL(kl).ElasticModulus = ThisExcavation.SetElasticityAtElevation(Top_Z_minus_ZL, stressPoint.SL(kl), pileResults.StressPoints(StageID).SVeff(kl), soilCodes)


            Next

            If ProjectSettings.Soil_EstimateOCR_FromSPT Then
                For i = 0 To LastPoint
                    ' this is that (top of pile Z coordinate) minus (ZL coordinate)
                    Top_Z_minus_ZL = TopElevation - stressPoint.Z(i)
                    ' OCR is set for the three listed soil types from the record, combining the
                    ' SVeff of the active stage and of OriginalLayerID.
                    If stressPoint.SL(i).SoilType = BinaryResources.GetInt(1) Or stressPoint.SL(i).SoilType = BinaryResources.GetInt(3) Or stressPoint.SL(i).SoilType = BinaryResources.GetInt(2) Then stressPoint.OCR(i) = ThisExcavation.SetOCRatElevation(Top_Z_minus_ZL, stressPoint.SL(i), pileResults.StressPoints(StageID).SVeff(i), stressPoint.N60(i), pileResults.StressPoints(OriginalLayerID).SVeff(i))

                Next
            End If

        End Sub

        ''' <summary>
        ''' Returns the NonHelicalIndex of the first Li segment whose range contains the point's
        ''' distance from the start. If no segment matches, the default 0 is returned.
        ''' </summary>
        Public Function setNHsectionIDS(ByRef stressPoint As MOD_HelicalPileResults.StressPoint, ByRef ij As Integer, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef ThisPile As MOD_Helical.Helical_Pile)
            '  determine location of stress point
            Dim distance As Double = StressPointDistanceFromStart(ij, stressPoint)
            Dim sectionIndex As Integer
            For i = 1 To ThisPile.Li.Count
                If ThisPile.Li(i - 1).isWithIn(distance) Then
                    sectionIndex = ThisPile.Li(i - 1).NonHelicalIndex
                    Exit For
                End If
            Next
            Return sectionIndex
        End Function

        ''' <summary>
        ''' Returns how far the point lies through its Li segment as a fraction of the segment's
        ''' Increment. For example, distance 3.5 in a segment with LowerBound 2 and Increment 3
        ''' gives 0.5. If no segment matches, segment 0 is used.
        ''' </summary>
        Function setPercentagesL(ByRef stressPoint As MOD_HelicalPileResults.StressPoint, ByRef ij As Integer, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef ThisPile As MOD_Helical.Helical_Pile)
            '  determine location of stress point
            Dim distance As Double = StressPointDistanceFromStart(ij, stressPoint)
            Dim sectionID As Integer
            For i = 1 To ThisPile.Li.Count
                If ThisPile.Li(i - 1).isWithIn(distance) Then
                    sectionID = i - 1
                    Exit For
                End If
            Next
            Return (distance - ThisPile.Li(sectionID).LowerBound) / ThisPile.Li(sectionID).Increment
        End Function

        ''' <summary>
        ''' Returns the position in Li of the first segment containing the point's distance, or 0 if
        ''' none matches.
        ''' </summary>
        Function setLid(ByRef stressPoint As MOD_HelicalPileResults.StressPoint, ByRef ij As Integer, z As Boolean, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef ThisPile As MOD_Helical.Helical_Pile)
            '  determine location of stress point
            Dim distance As Double = StressPointDistanceFromStart(ij, stressPoint)
            Dim sectionID As Integer
            For i = 1 To ThisPile.Li.Count
                If ThisPile.Li(i - 1).isWithIn(distance) Then
                    sectionID = i - 1
                    Exit For
                End If
            Next
            Return sectionID
        End Function

        ''' <summary>
        ''' Returns the shaft perimeter at a stress point in project units, since the section
        ''' perimeter is multiplied by Span once.
        ''' </summary>
        Public Function setPerimeterNH(ByRef stressPoint As MOD_HelicalPileResults.StressPoint, ByRef ij As Integer, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef ThisPile As MOD_Helical.Helical_Pile)
            '  determine location of stress point
            Dim distance As Double = StressPointDistanceFromStart(ij, stressPoint)
            Dim sectionID As Integer
            For i = 1 To ThisPile.Li.Count
                If ThisPile.Li(i - 1).isWithIn(distance) Then
                    sectionID = i - 1
                    Exit For
                End If
            Next
            Dim ratio As Single
            ' The fraction along the segment is kept as Single. For example, distance 5 with
            ' LowerBound 4 and Increment 2 gives 0.5.
            ratio = (distance - ThisPile.Li(sectionID).LowerBound) / ThisPile.Li(sectionID).Increment

            ' For an IsTampered segment, the perimeter is taken at that fraction between this
            ' section and PreviousSection. This uses a late-bound call on an Object, resolved at
            ' run time, so the section type must expose a matching PerimeterAt.
            If ThisPile.Li(sectionID).IsTampered Then
                Dim nhSection As Object = CountryLookup.NonHelicalSections((ThisPile.Li(sectionID).NonHelicalIndex))
                Return nhSection.PerimeterAt(ratio, ThisPile.Li(sectionID).PreviousSection, True) * projectInfo.Span
            Else

                ' A plain segment uses the section's single perimeter, independent of where in the
                ' segment the point lies.
                Return CountryLookup.NonHelicalSections((ThisPile.Li(sectionID).NonHelicalIndex)).PerimeterAt() * projectInfo.Span
            End If



        End Function

        ' The soil area the non-helical section displaces at a stress point (its getVolume, plugged or
        ' not), in project units, found by section as setPerimeterNH finds the perimeter.
        Public Function setSoilDisplacedVolumeVNH(ByRef stressPoint As MOD_HelicalPileResults.StressPoint, ByRef ij As Integer, ByVal isPlugged As Boolean, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef ThisPile As MOD_Helical.Helical_Pile)
            ' The segment and fraction come from setLid and setPercentagesL, so the distance is
            ' found twice by the same first-match search and both results refer to the same
            ' segment.
            Dim sectionID As Integer = setLid(stressPoint, ij, False, projectInfo, ThisPile)
            Dim ratio As Single = setPercentagesL(stressPoint, ij, projectInfo, ThisPile)

            Dim nhSection As Object = CountryLookup.NonHelicalSections((ThisPile.Li(sectionID).NonHelicalIndex))
            If ThisPile.Li(sectionID).IsTampered Then
                ' The volume is scaled by Span squared, unlike the perimeter's single Span,
                ' because it is an area. isPlugged is forwarded so the section decides whether its
                ' interior counts.
                Return nhSection.getVolume(isPlugged, ratio, ThisPile.Li(sectionID).PreviousSection, True) * projectInfo.Span ^ 2
            Else
                Return nhSection.getVolume(isPlugged) * projectInfo.Span ^ 2
            End If
        End Function

        Public Function setSoilDisplacedVolumeV(ByRef ij As Object, ByRef n As Object, th As Object, ByRef LayerThick As Object)

            Return Nothing
        End Function
        ''' <summary>
        ''' Returns the section perimeter for the segment containing the stress point, without Span
        ''' scaling. For an IsTampered segment, it passes True, PreviousSection and the segment
        ''' Increment to PerimeterAt instead of the fraction.
        ''' </summary>
        Public Function setOmegaNH(ByRef stressPoint As MOD_HelicalPileResults.StressPoint, ByRef ij As Integer, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef ThisPile As MOD_Helical.Helical_Pile)

            '  determine location of stress point
            Dim distance As Double = StressPointDistanceFromStart(ij, stressPoint)


            Dim sectionID As Integer
            ' Uses the same first-match search over Li as the other section helpers, with segment
            ' 0 as the fallback.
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
