Partial Module PileAnalysisModule4

    Partial Public Class PileAnalyzer

        ''' <summary>
        ''' Sets the properties of a stress point and computes its geotechnical allowable and ultimate capacities
        ''' </summary>
        ''' <param name="index_StressPoint">Index of the stress point</param>
        ''' <param name="designSection">The design section used to expose project variables</param>
        ''' <param name="IsNewLayer">Returns whether this stress point is at the top of the analyzed layer or not</param>
        ''' <param name="IsLayerWithSPTPoints">Returns whether this stress point is within the sampling depth range of the SPT number</param>
        ''' <param name="IsLayerWithCPTPoints">Returns whether this stress point is within the sampling depth range of the CPT number</param>
        ''' <param name="QzErrMsg">Error message if layer too thin</param>
        ''' <param name="report">Object for controlling the default output messages</param>
        ''' <param name="IsCapDown">Boolean to check if the current computation is for a cap down scenario or not</param>
        ''' <remarks></remarks>
        Public Sub SetAllStressPoints(ByRef AxialSets As CountryLookup.ProjectModel, ByVal index_StressPoint As Integer, ByVal BoringLog As BoringHelpers.Boring, ByVal layIndStart As Integer,
                                      ByRef SoilLayers As List(Of EarthPressure.SoilLayer2), ByRef CodeSet As SoilCodeDefaults.SoilCodeSet, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef IsNewLayer As Boolean,
                                      ByRef IsLayerWithSPTPoints As Boolean, ByRef IsLayerWithCPTPoints As Boolean, ByRef QzErrMsg As String, ByRef StressPointRec As MOD_HelicalPileResults.StressPoint,
                                      ByVal DiameterPlate As Double, ByVal MaxSafetyFactor As Double, ByRef report As FormulaFormatting.FractionBuilder, ByRef PileProperties As MOD_Helical.Helical_Pile, ByRef PAram As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings,
                                      ByRef PileResults As MOD_HelicalPileResults.HelicalPileResults, ByVal IsThisIsCapDownTest As Boolean, Optional ByVal IsCapDown As Boolean = False)

            ' These sums are accumulated over all plates further down. The plain pair holds
            ' compression capacities and the pair ending in 2 holds tension. VB starts Doubles at
            ' 0, so the sums begin empty.
            Dim SumAllowable As Double
            Dim SumUltimate As Double
            Dim SumAllowable2 As Double
            Dim SumUltimate2 As Double
            ' These are filled only in the IsActive6 branch, by ReturnEquivalentPhi_AASHTOtype
            ' with the distance to the reference plate. E and F scale the shaft-over-cylinder
            ' capacities.
            Dim PhiFactorC As Double
            Dim PhiFactorD As Double
            Dim PhiFactorE As Double
            Dim PhiFactorF As Double

            ' IsReporting gates the detailed cylinder-method lines. It is turned off further down
            ' when the pile has a single plate.
            Dim IsReporting = True
            Dim IsShowingLayer = True
            If IsCapDown Then
                IsShowingLayer = False 'This avoids repetition of the messages
            End If

            ' psp and psp1 hold plate indices. kx and ky hold the SPT and DCP record indices
            ' handed to SetStressPointSHeffect, where -1 means none.
            Dim psp As Integer
            Dim psp1 As Integer
            Dim kx As Integer = -1
            Dim ky As Integer = -1

            ' Builds the stress point's basic properties first. Every adjustment below then
            ' modifies the StressPointRec produced here.
            SetStressPointBasicProperties(index_StressPoint, BoringLog, layIndStart, designSection.ProjectInfo.UnitSystem, SoilLayers, CodeSet, designSection, IsNewLayer, IsLayerWithSPTPoints, IsLayerWithCPTPoints, QzErrMsg, StressPointRec, True, PileProperties, PileResults, IsThisIsCapDownTest, PileProperties.AnglePlan, AxialSets)

            ' kx takes the SPT index as soon as records exist and the index is non-negative,
            ' before the upper-bound check. The axial and lateral adjustments each check the upper
            ' bound on their own.
            If AxialSets.SptRecords IsNot Nothing AndAlso designSection.SPTindex >= 0 Then
                kx = designSection.SPTindex
                If designSection.SPTindex <= AxialSets.SptRecords.Count - 1 Then
                    AdjustStressPointsFromSPTrecord(index_StressPoint, designSection, AxialSets.SptRecords(designSection.SPTindex), CodeSet, StressPointRec, designSection.Options.SoilFrictionFromSPT(), PAram, PileProperties, PileResults)
                End If
                ' Here the lateral SPT parameters are applied whenever the index is in range. The
                ' DCP branch below also requires EstimatePropertiesFromSPTOrCPT.
                If designSection.SPTindex <= AxialSets.SptRecords.Count - 1 Then AdjustStressPointsLateralAnalysisParameters(index_StressPoint, designSection, AxialSets.SptRecords(designSection.SPTindex), StressPointRec, PAram)
            End If

            ' ky is set only when the DCP record is in range and about to be applied, so it stays
            ' -1 otherwise.
            If designSection.DCP_Index >= 0 Then
                If AxialSets.DCP_Records IsNot Nothing Then
                    If designSection.DCP_Index <= AxialSets.DCP_Records.Count - 1 Then
                        ky = designSection.DCP_Index
                        AdjustStressPointsFromDCPrecord(index_StressPoint, designSection, AxialSets.DCP_Records(designSection.DCP_Index), CodeSet, StressPointRec, PAram.SoilFrictionFromSPT, PAram, PileProperties, PileResults)
                        If PAram.LateralAssume.EstimatePropertiesFromSPTOrCPT Then
                            AdjustStressPointsLateralAnalysisParametersDCP(index_StressPoint, designSection, AxialSets.DCP_Records(designSection.DCP_Index), StressPointRec, PAram)
                        End If
                    End If
                End If
            End If

            ' The CPT log adjusts soil properties whenever the index is non-negative, records
            ' exist and the index is below Count.
            If designSection.CPTindex >= 0 Then
                If AxialSets.CptRecords IsNot Nothing Then
                    If designSection.CPTindex <= AxialSets.CptRecords.Count - 1 Then
                        AdjustStressPointsFromCPTlog(index_StressPoint, designSection, AxialSets.CptRecords(designSection.CPTindex), CodeSet, StressPointRec, designSection.Options.SoilFrictionFromSPT(), PileProperties, PAram, AxialSets)
                    End If

                End If
            End If

            ' Runs after all record adjustments and receives kx and ky.
            SetStressPointSHeffect(index_StressPoint, BoringLog, SoilLayers, CodeSet, designSection, IsNewLayer, IsLayerWithSPTPoints, IsLayerWithCPTPoints, QzErrMsg, StressPointRec, True, kx, PileProperties, PAram, ky)

            ' In a cap-down run, shaft reporting is switched off along with layer display.
            Dim IsReportingShaft = True
            If IsCapDown Then IsReportingShaft = False
            Set_Dshaft_AtStressPoints(StressPointRec, CountryLookup.HelicalAnchors(PileProperties.Index), designSection, PileProperties, IsReportingShaft, IsShowingLayer)
            ' Base design shear. The Texas cone, DCP and CPT blocks below may replace it, so they
            ' must stay after this call.
            SetStressPointDesignShear(index_StressPoint, StressPointRec, IsNewLayer, designSection, PAram, QzErrMsg, CountryLookup.HelicalAnchors(PileProperties.Index), report, PileProperties)

            ' This block has no null or range check on SptRecords. A failure inside the Try is
            ' swallowed and leaves the base design shear in place.
            If designSection.SPTindex >= 0 Then
                Try
                    If PAram.UseTexasDOTcone AndAlso AxialSets.SptRecords(designSection.SPTindex).IsTexasCone Then
                        Select Case PAram.TXdotMethod
                            Case 0 'Alternative Velocity Method
                                SetStressPointDesignShearTexasCone(index_StressPoint, StressPointRec, designSection, PAram, QzErrMsg, CountryLookup.HelicalAnchors(PileProperties.Index), report, PileProperties, AxialSets.SptRecords(designSection.SPTindex))
                            Case 1 'Original Salman Equation
                                SetStressPointDesignShearTexasConeSalman(index_StressPoint, StressPointRec, designSection, PAram, QzErrMsg, CountryLookup.HelicalAnchors(PileProperties.Index), report, PileProperties, AxialSets.SptRecords(designSection.SPTindex))
                            Case 2 'Salman et al. (2024) Equations
                                SetStressPointDesignShearTexasConeSalman2024(index_StressPoint, StressPointRec, designSection, PAram, QzErrMsg, CountryLookup.HelicalAnchors(PileProperties.Index), report, PileProperties, AxialSets.SptRecords(designSection.SPTindex))
                        End Select
                    End If
                Catch ex As Exception
                    'do nothing
                End Try
            End If

            ' Only DCP_Method 1 calls SetStressPointDesignShearTRM_DIP. Other positive values fall
            ' through without a change.
            If designSection.DCP_Index >= 0 Then
                Try
                    If PAram.DCP_Method > 0 Then
                        Select Case PAram.DCP_Method
                            Case 1
                                SetStressPointDesignShearTRM_DIP(index_StressPoint, StressPointRec, designSection, PAram, QzErrMsg, CountryLookup.HelicalAnchors(PileProperties.Index), report, PileProperties, AxialSets.DCP_Records(designSection.DCP_Index))
                        End Select
                    End If
                Catch ex As Exception

                End Try
            End If

            ' Range-guarded CPT side-friction override. It runs only when CPT_fsSideMethod is
            ' positive, and its last three arguments are fixed literals here.
            If designSection.CPTindex >= 0 AndAlso AxialSets.CptRecords IsNot Nothing AndAlso designSection.CPTindex <= AxialSets.CptRecords.Count - 1 Then
                If PAram.CPT_fsSideMethod > 0 Then
                    AdjustStressPointDesignShearFromCPTlog(PAram.CPT_fsSideMethod, index_StressPoint, designSection, AxialSets.CptRecords(designSection.CPTindex), CodeSet, StressPointRec, PAram.CPT_fs_PercentToUpper, PileProperties, PAram, True, False, False)
                End If
            End If

            ' In cap-down runs, SetZeroShearStressHelicalsAboveGroutPlate is applied before the
            ' non-redundant pile adjustment, so that adjustment sees its result.
            If IsCapDown Then SetZeroShearStressHelicalsAboveGroutPlate(index_StressPoint, StressPointRec, PileProperties)
            AdjustDesignShearForNonRedundantPiles(index_StressPoint, StressPointRec, PileProperties, CodeSet, report)

            'Assign Geotechnical Uplift
            If PileProperties.MyPlates.GetUpperBound(0) = 0 Then IsReporting = False

            'Return_ShaftGEO all lengths together
            PileResults.FXshaftGEO_ULT(index_StressPoint) = Return_ShaftGEO(CountryLookup.HelicalAnchors(PileProperties.Index), designSection, StressPointRec, PileProperties)

            ' Chooses the reference plate for the shaft distance. This is the last plate, unless
            ' that plate is virtual and its 3D distance from the previous plate exceeds its D ×
            ' 101.6 × ProjectInfo.x. In that case the previous plate is used, which requires at
            ' least two plates. For example, plates at Z 0 and Z 3 with equal X and Y are 3 apart.
            psp1 = PileProperties.MyPlates.GetUpperBound(0)
            If PileProperties.MyPlates(psp1).IsVirtualPlate Then
                If Math.Sqrt((PileResults.MyPlates(psp1).X - PileResults.MyPlates(psp1 - 1).X) ^ 2 + (PileResults.MyPlates(psp1).Z - PileResults.MyPlates(psp1 - 1).Z) ^ 2 + (PileResults.MyPlates(psp1).Y - PileResults.MyPlates(psp1 - 1).Y) ^ 2) > PileProperties.MyPlates(psp1).D * 101.6 * designSection.ProjectInfo.x Then psp1 -= 1
            End If
            ' The distance from this stress point to the chosen plate is passed to Return_ShaftGEO
            ' below and to the AASHTO-type phi factors.
            Dim StressPoint_DistanceToPlate As Double = StressPointDistanceToHelicalPlate(0, PileProperties.MyPlates(psp1), StressPointRec)

            ' Uplift resistance is computed here, before the plate capacity arrays in
            ' PileResults.MyPlates are read below.
            UpliftResistance_RIL_Code_Helicals(PileProperties, PileResults, PAram, index_StressPoint, AxialSets.ExtraSettings(PileProperties.Index), designSection.ProjectInfo, True, report)

            ' Unlike the all-length shaft value above, this call also receives the distance to the
            ' reference plate. The result is the shaft term used in the cylinder method.
            PileResults.FXshaftCylinderGEO_ULT(index_StressPoint) = Return_ShaftGEO(CountryLookup.HelicalAnchors(PileProperties.Index), designSection, StressPointRec, PileProperties, StressPoint_DistanceToPlate, IsShowingLayer)
            ' When shaft friction is excluded, both shaft ultimates become 0.1 instead of being
            ' left as computed, and a note is added to the report.
            If Not PAram.IncludeShaftFriction Then PileResults.FXshaftGEO_ULT(index_StressPoint) = 0.1 : PileResults.FXshaftCylinderGEO_ULT(index_StressPoint) = 0.1 : report.Add_SimpleText(TextDecoder.Decode("", 57790))
            report.Add_SimpleEqual(TextDecoder.Decode("", 61313), TextDecoder.Decode("", 59534), CStr(Math.Round(PileResults.FXshaftGEO_ULT(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.b & TextDecoder.Decode("", 58814))
            If IsReporting Then
                report.Add_SimpleEqual(TextDecoder.Decode("", 60172), TextDecoder.Decode("", 63254), CStr(Math.Round(StressPoint_DistanceToPlate, 2)) & CountryLookup.GeneralInfo().pan, TextDecoder.Decode("", 59952))
                report.Add_SimpleEqual(TextDecoder.Decode("", 61313), TextDecoder.Decode("", 58203), CStr(Math.Round(PileResults.FXshaftCylinderGEO_ULT(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.b & TextDecoder.Decode("", 58153))
            End If

            ' The cylinder resistance term of the cylinder method, still unfactored.
            PileResults.FXcylinderGEO_ULT(index_StressPoint) = Return_CylinderGEO(CountryLookup.HelicalAnchors(PileProperties.Index), designSection, StressPointRec, PileProperties)

            If IsReporting Then report.Add_SimpleEqual(TextDecoder.Decode("", 61313), TextDecoder.Decode("", 60857), CStr(Math.Round(PileResults.FXcylinderGEO_ULT(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.b & TextDecoder.Decode("", 61934))

            ' Allowable values are ultimate values divided by DiameterPlate. For example, 300 /
            ' 2.5 gives 120. Under IsActive6 this is replaced further down by ultimate × phi.
            PileResults.FXcylinderGEO(index_StressPoint) = PileResults.FXcylinderGEO_ULT(index_StressPoint) / DiameterPlate
            If IsReporting Then
                report.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 61313), TextDecoder.Decode("", 60829), TextDecoder.Decode("", 61313), TextDecoder.Decode("", 60857), "", TextDecoder.Decode("", 60773), TextDecoder.Decode("", 61798), "", CStr(Math.Round(PileResults.FXcylinderGEO(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.b, Math.Round(PileResults.FXcylinderGEO_ULT(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits), Double.NaN, Double.NaN, Math.Round(DiameterPlate, 2))
            End If

            ' Tension cylinder capacity starts equal to the compression value. It diverges only in
            ' the IsActive6 branch, through PhiFactorB.
            PileResults.FXcylinderGEO_Tension(index_StressPoint) = PileResults.FXcylinderGEO(index_StressPoint)
            ' The full-length shaft allowable is always reported, because it feeds the individual
            ' plate method whether or not IsReporting is set.
            PileResults.FXshaftGEO(index_StressPoint) = PileResults.FXshaftGEO_ULT(index_StressPoint) / DiameterPlate
            report.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 61313), TextDecoder.Decode("", 61072), TextDecoder.Decode("", 61313), TextDecoder.Decode("", 63591), "", TextDecoder.Decode("", 60773), TextDecoder.Decode("", 61798), "", CStr(Math.Round(PileResults.FXshaftGEO(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.b, Math.Round(PileResults.FXshaftGEO_ULT(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits), Double.NaN, Double.NaN, Math.Round(DiameterPlate, 2))

            PileResults.FXshaftCylinderGEO(index_StressPoint) = PileResults.FXshaftCylinderGEO_ULT(index_StressPoint) / DiameterPlate
            If IsReporting Then
                report.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 61313), TextDecoder.Decode("", 62152), TextDecoder.Decode("", 61313), TextDecoder.Decode("", 58203), "", TextDecoder.Decode("", 60773), TextDecoder.Decode("", 61798), "", CStr(Math.Round(PileResults.FXshaftCylinderGEO(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.b, Math.Round(PileResults.FXshaftCylinderGEO_ULT(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits), Double.NaN, Double.NaN, Math.Round(DiameterPlate, 2))
            End If

            ' Tension shaft capacities start as copies of the compression ones. IsActive6 later
            ' replaces FXshaftTensionGEO and FXshaftCylinderGEOtension with phi-factored values.
            PileResults.FXshaftTensionGEO(index_StressPoint) = PileResults.FXshaftGEO(index_StressPoint)
            PileResults.FXshaftCylinderGEOtension(index_StressPoint) = PileResults.FXshaftCylinderGEO(index_StressPoint)
            ' psp is the deepest plate index. The tension sums below use only that plate's tension
            ' capacity.
            psp = PileProperties.MyPlates.GetUpperBound(0)

            ' Compression cylinder method = cylinder + first plate + shaft over cylinder + tip
            ' plate. For example, 120 + 80 + 20 + 10 = 230.
            PileResults.FXcylinderMethod(index_StressPoint) = PileResults.FXcylinderGEO(index_StressPoint) + PileResults.MyPlates(0).CAPGEO(index_StressPoint) + PileResults.FXshaftCylinderGEO(index_StressPoint) + PileResults.MyTipPlate.CAPGEO(index_StressPoint)
            If IsReporting Then
                report.Add_SimpleText(TextDecoder.Decode("", 57780))
                report.Add_FourParameterAdd(TextDecoder.Decode("", 61313), TextDecoder.Decode("", 62136), TextDecoder.Decode("", 61313), TextDecoder.Decode("", 60829), "", TextDecoder.Decode("", 60580), TextDecoder.Decode("", 61032), TextDecoder.Decode("", 61172), "", TextDecoder.Decode("", 60580), TextDecoder.Decode("", 61313), TextDecoder.Decode("", 62152), "", TextDecoder.Decode("", 60580), TextDecoder.Decode("", 61032), TextDecoder.Decode("", 63050), "", Math.Round(PileResults.FXcylinderGEO(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits), Math.Round(PileResults.MyPlates(0).CAPGEO(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits), Math.Round(PileResults.FXshaftCylinderGEO(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits), Math.Round(PileResults.MyTipPlate.CAPGEO(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits), CStr(Math.Round(PileResults.FXcylinderMethod(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.b)
            End If

            ' The same four terms built from the ultimate arrays.
            PileResults.FXcylinderMethod_ULT(index_StressPoint) = PileResults.FXcylinderGEO_ULT(index_StressPoint) + PileResults.MyPlates(0).CAPGEOULT(index_StressPoint) + PileResults.FXshaftCylinderGEO_ULT(index_StressPoint) + PileResults.MyTipPlate.CAPGEOULT(index_StressPoint)
            If IsReporting Then
                report.Add_SimpleText(TextDecoder.Decode("", 60733))
                report.Add_FourParameterAdd(TextDecoder.Decode("", 61313), TextDecoder.Decode("", 59145), TextDecoder.Decode("", 61313), TextDecoder.Decode("", 60857), "", TextDecoder.Decode("", 60580), TextDecoder.Decode("", 61032), TextDecoder.Decode("", 58561), "", TextDecoder.Decode("", 60580), TextDecoder.Decode("", 61313), TextDecoder.Decode("", 58203), "", TextDecoder.Decode("", 60580), TextDecoder.Decode("", 61032), TextDecoder.Decode("", 59480), "", Math.Round(PileResults.FXcylinderGEO_ULT(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits), Math.Round(PileResults.MyPlates(0).CAPGEOULT(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits), Math.Round(PileResults.FXshaftCylinderGEO_ULT(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits), Math.Round(PileResults.MyTipPlate.CAPGEOULT(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits), CStr(Math.Round(PileResults.FXcylinderMethod_ULT(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.b)
            End If

            ' Tension cylinder method = cylinder + deepest plate tension + shaft-cylinder tension,
            ' with no tip plate term.
            PileResults.FXcylinderMethod_Tension(index_StressPoint) = PileResults.FXcylinderGEO(index_StressPoint) + PileResults.MyPlates(psp).CAPGEO_TENS(index_StressPoint) + PileResults.FXshaftCylinderGEOtension(index_StressPoint)
            If IsReporting Then
                report.Add_SimpleText(TextDecoder.Decode("", 59865))
                report.Add_ThreeParameterAdd(TextDecoder.Decode("", 61313), TextDecoder.Decode("", 60920), TextDecoder.Decode("", 61313), TextDecoder.Decode("", 60829), "", TextDecoder.Decode("", 60580), TextDecoder.Decode("", 61032), TextDecoder.Decode("", 61457) & CStr(psp + 1) & TextDecoder.Decode("", 60031), "", TextDecoder.Decode("", 60580), TextDecoder.Decode("", 61313), TextDecoder.Decode("", 62152), "", Math.Round(PileResults.FXcylinderGEO(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits), Math.Round(PileResults.MyPlates(psp).CAPGEO_TENS(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits), Math.Round(PileResults.FXshaftCylinderGEOtension(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits), CStr(Math.Round(PileResults.FXcylinderMethod_Tension(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.b)
            End If

            ' The ultimate tension sum reuses FXshaftCylinderGEO_ULT, because there is no separate
            ' ultimate tension shaft-cylinder array.
            PileResults.FXcylinderMethod_Tension_ULT(index_StressPoint) = PileResults.FXcylinderGEO_ULT(index_StressPoint) + PileResults.MyPlates(psp).CAPGEOULT_TENS(index_StressPoint) + PileResults.FXshaftCylinderGEO_ULT(index_StressPoint)
            If IsReporting Then
                report.Add_SimpleText(TextDecoder.Decode("", 59613))
                report.Add_ThreeParameterAdd(TextDecoder.Decode("", 61313), TextDecoder.Decode("", 60555), TextDecoder.Decode("", 61313), TextDecoder.Decode("", 60857), "", TextDecoder.Decode("", 60580), TextDecoder.Decode("", 61032), TextDecoder.Decode("", 61457) & CStr(psp + 1) & TextDecoder.Decode("", 58868), "", TextDecoder.Decode("", 60580), TextDecoder.Decode("", 61313), TextDecoder.Decode("", 58203), "", Math.Round(PileResults.FXcylinderGEO_ULT(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits), Math.Round(PileResults.MyPlates(psp).CAPGEOULT_TENS(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits), Math.Round(PileResults.FXshaftCylinderGEO_ULT(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits), CStr(Math.Round(PileResults.FXcylinderMethod_Tension_ULT(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.b)
            End If

            ' Sums every plate from index 0, giving compression and tension, allowable and
            ' ultimate totals for the individual plate method.
            report.Add_SimpleText(TextDecoder.Decode("", 57567))
            For h = 0 To PileProperties.MyPlates.GetUpperBound(0)
                SumAllowable += PileResults.MyPlates(h).CAPGEO(index_StressPoint)
                SumUltimate += PileResults.MyPlates(h).CAPGEOULT(index_StressPoint)
                SumAllowable2 += PileResults.MyPlates(h).CAPGEO_TENS(index_StressPoint)
                SumUltimate2 += PileResults.MyPlates(h).CAPGEOULT_TENS(index_StressPoint)
            Next

            report.Add_SimpleText(TextDecoder.Decode("", 63083))
            ' Plates are labelled h + 1 in the report, so the first plate prints as 1.
            For h = 0 To PileProperties.MyPlates.GetUpperBound(0)
                report.Add_SimpleEqual(TextDecoder.Decode("", 62994), TextDecoder.Decode("", 61457) & CStr(h + 1) & TextDecoder.Decode("", 59606), CStr(Math.Round(PileResults.MyPlates(h).CAPGEO(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.b)
            Next
            report.Add_SimpleEqual(TextDecoder.Decode("", 61307), TextDecoder.Decode("", 63407), CStr(Math.Round(SumAllowable, CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.b)

            ' Individual plate compression = sum of plate allowables + full shaft + tip plate. For
            ' example, 150 + 40 + 10 = 200.
            PileResults.FXindividualPlate(index_StressPoint) = SumAllowable + PileResults.FXshaftGEO(index_StressPoint) + PileResults.MyTipPlate.CAPGEO(index_StressPoint)
            report.Add_SimpleText(TextDecoder.Decode("", 60879))
            report.Add_ThreeParameterAdd(TextDecoder.Decode("", 61313), TextDecoder.Decode("", 57623), TextDecoder.Decode("", 61032), TextDecoder.Decode("", 63407), "", TextDecoder.Decode("", 60580), TextDecoder.Decode("", 61313), TextDecoder.Decode("", 61072), "", TextDecoder.Decode("", 60580), TextDecoder.Decode("", 61032), TextDecoder.Decode("", 59448), "", Math.Round(SumAllowable, CountryLookup.Project3D.GeneralInfo.RoundingDigits), Math.Round(PileResults.FXshaftGEO(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits), Math.Round(PileResults.MyTipPlate.CAPGEO(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits), CStr(Math.Round(PileResults.FXindividualPlate(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.b)

            report.Add_SimpleText(TextDecoder.Decode("", 58103))
            For h = 0 To PileProperties.MyPlates.GetUpperBound(0)
                report.Add_SimpleEqual(TextDecoder.Decode("", 57792), TextDecoder.Decode("", 61457) & CStr(h + 1) & TextDecoder.Decode("", 61084), CStr(Math.Round(PileResults.MyPlates(h).CAPGEOULT(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.b)
            Next

            ' The ultimate analogue, using the full-length shaft ultimate and the tip plate
            ' ultimate.
            PileResults.FXindividualPlate_ULT(index_StressPoint) = SumUltimate + PileResults.FXshaftGEO_ULT(index_StressPoint) + PileResults.MyTipPlate.CAPGEOULT(index_StressPoint)
            report.Add_SimpleText(TextDecoder.Decode("", 60359))
            report.Add_ThreeParameterAdd(TextDecoder.Decode("", 61313), TextDecoder.Decode("", 58795), TextDecoder.Decode("", 61032), TextDecoder.Decode("", 58039), "", TextDecoder.Decode("", 60580), TextDecoder.Decode("", 61313), TextDecoder.Decode("", 63591), "", TextDecoder.Decode("", 60580), TextDecoder.Decode("", 61032), TextDecoder.Decode("", 60087), "", Math.Round(SumUltimate, CountryLookup.Project3D.GeneralInfo.RoundingDigits), Math.Round(PileResults.FXshaftGEO_ULT(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits), Math.Round(PileResults.MyTipPlate.CAPGEOULT(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits), CStr(Math.Round(PileResults.FXindividualPlate_ULT(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.b)

            report.Add_SimpleText(TextDecoder.Decode("", 57433))
            report.Add_SimpleText(TextDecoder.Decode("", 62709))
            For h = 0 To PileProperties.MyPlates.GetUpperBound(0)
                report.Add_SimpleEqual(TextDecoder.Decode("", 60748), TextDecoder.Decode("", 61457) & CStr(h + 1) & TextDecoder.Decode("", 60031), CStr(Math.Round(PileResults.MyPlates(h).CAPGEO_TENS(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.b)
            Next

            ' Tension individual plate = sum of plate tension allowables + shaft tension. The tip
            ' plate is left out, as in the tension cylinder method.
            PileResults.FXindividualPlateTension(index_StressPoint) = SumAllowable2 + PileResults.FXshaftTensionGEO(index_StressPoint)
            report.Add_TwoParameterAdd(TextDecoder.Decode("", 61313), TextDecoder.Decode("", 60015), TextDecoder.Decode("", 61032), TextDecoder.Decode("", 60453), TextDecoder.Decode("", 61313), TextDecoder.Decode("", 62578), CStr(Math.Round(PileResults.FXindividualPlateTension(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.b, Math.Round(SumAllowable2, CountryLookup.Project3D.GeneralInfo.RoundingDigits), Math.Round(PileResults.FXshaftTensionGEO(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits))

            report.Add_SimpleText(TextDecoder.Decode("", 61102))
            For h = 0 To PileProperties.MyPlates.GetUpperBound(0)
                report.Add_SimpleEqual(TextDecoder.Decode("", 58634), TextDecoder.Decode("", 61457) & CStr(h + 1) & TextDecoder.Decode("", 58868), CStr(Math.Round(PileResults.MyPlates(h).CAPGEOULT_TENS(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.b)
            Next

            ' The ultimate tension uses FXshaftGEO_ULT, the same shaft ultimate as in compression.
            PileResults.FXindividualPlateTension_ULT(index_StressPoint) = SumUltimate2 + PileResults.FXshaftGEO_ULT(index_StressPoint)
            report.Add_TwoParameterAdd(TextDecoder.Decode("", 61313), TextDecoder.Decode("", 62753), TextDecoder.Decode("", 61032), TextDecoder.Decode("", 60193), TextDecoder.Decode("", 61313), TextDecoder.Decode("", 60731), CStr(Math.Round(PileResults.FXindividualPlateTension_ULT(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.b, Math.Round(SumUltimate2, CountryLookup.Project3D.GeneralInfo.RoundingDigits), Math.Round(PileResults.FXshaftGEO_ULT(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits))

            ' With one plate, all four cylinder-method values are replaced by the matching
            ' individual plate value plus the GetDouble(240) value, after the report lines above
            ' were written.
            If PileProperties.MyPlates.GetUpperBound(0) = 0 Then
                report.Add_SimpleText(TextDecoder.Decode("", 62391))
                PileResults.FXcylinderMethod(index_StressPoint) = PileResults.FXindividualPlate(index_StressPoint) + BinaryResources.GetDouble(240)
                PileResults.FXcylinderMethod_ULT(index_StressPoint) = PileResults.FXindividualPlate_ULT(index_StressPoint) + BinaryResources.GetDouble(240)
                PileResults.FXcylinderMethod_Tension(index_StressPoint) = PileResults.FXindividualPlateTension(index_StressPoint) + BinaryResources.GetDouble(240)
                PileResults.FXcylinderMethod_Tension_ULT(index_StressPoint) = PileResults.FXindividualPlateTension_ULT(index_StressPoint) + BinaryResources.GetDouble(240)
            End If

            ' PhiFactorA and B stay NaN unless IsActive6 is set. In that branch, allowables become
            ' ultimate × phi, for example 300 × 0.6 = 180, replacing the division by
            ' DiameterPlate. FXcylinderMethod and its tension value are rebuilt from the factored
            ' parts, which also replaces the single-plate substitution above. Ultimate arrays are
            ' not touched.
            Dim PhiFactorA As Double = Double.NaN
            Dim PhiFactorB As Double = Double.NaN
            ' The reinforcement entry at index 1 of the code set supplies every phi factor here.
            If CodeSet.IsActive6 Then
                Dim CodeIndex As Integer = 1
                psp = PileProperties.MyPlates.GetUpperBound(0)
                ReturnEquivalentPhi_AASHTOtype(PhiFactorA, PhiFactorB, StressPointRec, CodeSet.Reinforcements(CodeIndex), CodeIndex, 0)
                ReturnEquivalentPhi_AASHTOtype(PhiFactorC, PhiFactorD, StressPointRec, CodeSet.Reinforcements(CodeIndex), CodeIndex, 0, StressPoint_DistanceToPlate)
                ReturnEquivalentPhi_AASHTOtype(PhiFactorE, PhiFactorF, StressPointRec, CodeSet.Reinforcements(CodeIndex), CodeIndex, 0, StressPoint_DistanceToPlate)
                ' E and F scale the shaft-over-cylinder term, which was computed with the plate
                ' distance. A and B scale the cylinder term and the full-length shaft.
                PileResults.FXshaftCylinderGEO(index_StressPoint) = PileResults.FXshaftCylinderGEO_ULT(index_StressPoint) * PhiFactorE
                PileResults.FXshaftCylinderGEOtension(index_StressPoint) = PileResults.FXshaftCylinderGEO_ULT(index_StressPoint) * PhiFactorF
                PileResults.FXcylinderGEO(index_StressPoint) = PileResults.FXcylinderGEO_ULT(index_StressPoint) * PhiFactorA
                PileResults.FXcylinderGEO_Tension(index_StressPoint) = PileResults.FXcylinderGEO_ULT(index_StressPoint) * PhiFactorB
                PileResults.FXcylinderMethod(index_StressPoint) = PileResults.FXcylinderGEO(index_StressPoint) + PileResults.FXshaftCylinderGEO(index_StressPoint) + PileResults.MyPlates(0).CAPGEO(index_StressPoint) + PileResults.MyTipPlate.CAPGEO(index_StressPoint)
                PileResults.FXcylinderMethod_Tension(index_StressPoint) = PileResults.FXcylinderGEO_Tension(index_StressPoint) + PileResults.FXshaftCylinderGEOtension(index_StressPoint) + PileResults.MyPlates(psp).CAPGEO_TENS(index_StressPoint)
                PileResults.FXshaftGEO(index_StressPoint) = PileResults.FXshaftGEO_ULT(index_StressPoint) * PhiFactorA
                PileResults.FXshaftTensionGEO(index_StressPoint) = PileResults.FXshaftGEO_ULT(index_StressPoint) * PhiFactorB
                ' Individual plate values are rebuilt from the plate sums gathered earlier, which
                ' are not rescaled here, plus the newly factored shaft terms.
                PileResults.FXindividualPlate(index_StressPoint) = SumAllowable + PileResults.FXshaftGEO(index_StressPoint) + PileResults.MyTipPlate.CAPGEO(index_StressPoint)
                PileResults.FXindividualPlateTension(index_StressPoint) = SumAllowable2 + PileResults.FXshaftTensionGEO(index_StressPoint)
            End If

            ' Each governing capacity is the lesser of the individual plate method and the
            ' cylinder method. For example, an individual value of 200 and a cylinder value of 230
            ' give 200.
            PileResults.PallGEO(index_StressPoint) = Math.Min(PileResults.FXindividualPlate(index_StressPoint), PileResults.FXcylinderMethod(index_StressPoint))
            PileResults.PallGEOtension(index_StressPoint) = Math.Min(PileResults.FXindividualPlateTension(index_StressPoint), PileResults.FXcylinderMethod_Tension(index_StressPoint))
            PileResults.PultGEO(index_StressPoint) = Math.Min(PileResults.FXindividualPlate_ULT(index_StressPoint), PileResults.FXcylinderMethod_ULT(index_StressPoint))
            PileResults.PultGEOtension(index_StressPoint) = Math.Min(PileResults.FXindividualPlateTension_ULT(index_StressPoint), PileResults.FXcylinderMethod_Tension_ULT(index_StressPoint))

            ' With detailed reporting the minimum is shown with both candidates. Otherwise only
            ' the governing values are printed.
            If IsReporting Then
                report.Add_SimpleText(TextDecoder.Decode("", 59913))
                report.Add_TwoParameterMinComma(TextDecoder.Decode("", 61313), TextDecoder.Decode("", 57758), TextDecoder.Decode("", 61313), TextDecoder.Decode("", 57623), TextDecoder.Decode("", 61313), TextDecoder.Decode("", 62136), CStr(Math.Round(PileResults.PallGEO(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.b)
                report.Add_SimpleText(TextDecoder.Decode("", 57427))
                report.Add_TwoParameterMinComma(TextDecoder.Decode("", 61313), TextDecoder.Decode("", 59688), TextDecoder.Decode("", 61313), TextDecoder.Decode("", 58795), TextDecoder.Decode("", 61313), TextDecoder.Decode("", 59145), CStr(Math.Round(PileResults.PultGEO(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.b)
                report.Add_SimpleText(TextDecoder.Decode("", 61581))
                report.Add_TwoParameterMinComma(TextDecoder.Decode("", 61313), TextDecoder.Decode("", 58780), TextDecoder.Decode("", 61313), TextDecoder.Decode("", 60455), TextDecoder.Decode("", 61313), TextDecoder.Decode("", 60920), CStr(Math.Round(PileResults.PallGEOtension(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.b)
                report.Add_SimpleText(TextDecoder.Decode("", 58370))
                report.Add_TwoParameterMinComma(TextDecoder.Decode("", 61313), TextDecoder.Decode("", 57432), TextDecoder.Decode("", 61313), TextDecoder.Decode("", 62753), TextDecoder.Decode("", 61313), TextDecoder.Decode("", 60555), CStr(Math.Round(PileResults.PultGEOtension(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.b)
            Else
                report.Add_SimpleText(TextDecoder.Decode("", 63338))
                report.Add_SimpleText(TextDecoder.Decode("", 57677))
                report.Add_SimpleEqual(TextDecoder.Decode("", 61313), TextDecoder.Decode("", 57758), CStr(Math.Round(PileResults.PallGEO(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.b)
                report.Add_SimpleText(TextDecoder.Decode("", 62433))
                report.Add_SimpleEqual(TextDecoder.Decode("", 61313), TextDecoder.Decode("", 59688), CStr(Math.Round(PileResults.PultGEO(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.b)
                report.Add_SimpleText(TextDecoder.Decode("", 61892))
                report.Add_SimpleEqual(TextDecoder.Decode("", 61313), TextDecoder.Decode("", 58780), CStr(Math.Round(PileResults.PallGEOtension(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.b)
                report.Add_SimpleText(TextDecoder.Decode("", 59652))
                report.Add_SimpleEqual(TextDecoder.Decode("", 61313), TextDecoder.Decode("", 57432), CStr(Math.Round(PileResults.PultGEOtension(index_StressPoint), CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.b)
            End If

            ' When cylinder failure is ignored, the governing values are forced to the individual
            ' plate results after the minimum above. The cylinder-method values are then replaced
            ' by individual plate plus the GetDouble(241) value.
            If PAram.IgnoreCylinderFailure Then
                report.Add_SimpleText(TextDecoder.Decode("", 58399))
                PileResults.PallGEO(index_StressPoint) = PileResults.FXindividualPlate(index_StressPoint)
                PileResults.PallGEOtension(index_StressPoint) = PileResults.FXindividualPlateTension(index_StressPoint)
                PileResults.PultGEO(index_StressPoint) = PileResults.FXindividualPlate_ULT(index_StressPoint)
                PileResults.PultGEOtension(index_StressPoint) = PileResults.FXindividualPlateTension_ULT(index_StressPoint)
                report.Add_SimpleText(TextDecoder.Decode("", 57508))
                PileResults.FXcylinderMethod_ULT(index_StressPoint) = PileResults.FXindividualPlate_ULT(index_StressPoint) + BinaryResources.GetDouble(241)
                PileResults.FXcylinderMethod(index_StressPoint) = PileResults.FXindividualPlate(index_StressPoint) + BinaryResources.GetDouble(241)
                PileResults.FXcylinderMethod_Tension_ULT(index_StressPoint) = PileResults.FXindividualPlateTension_ULT(index_StressPoint) + BinaryResources.GetDouble(241)
                PileResults.FXcylinderMethod_Tension(index_StressPoint) = PileResults.FXindividualPlateTension(index_StressPoint) + BinaryResources.GetDouble(241)
            End If

            ' Safety factor = ultimate / allowable. For example, 300 / 120 gives 2.5. An allowable
            ' of 0.1 or less gives MaxSafetyFactor instead, so a near-zero divisor is never used.
            If PileResults.PallGEO(index_StressPoint) > 0.1 Then
                PileResults.FS_GEO(index_StressPoint) = PileResults.PultGEO(index_StressPoint) / PileResults.PallGEO(index_StressPoint)
            Else
                PileResults.FS_GEO(index_StressPoint) = MaxSafetyFactor
            End If

            ' Runs last, after every capacity for this index has been stored in PileResults, on
            ' that index's StressPoints entry.
            SetCylinderStrenghtToZero(PileResults.StressPoints(index_StressPoint), PileProperties)

        End Sub

    End Class
End Module
