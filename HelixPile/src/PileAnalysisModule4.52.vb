Partial Module PileAnalysisModule4

    Partial Public Class PileAnalyzer
        ' Start of the running minimum of a stone column's capacities: any capacity found is lower.
        Private Const noValue As Double = Double.MaxValue

        ''' <summary>
        ''' Scans the layer list and returns one message per failed property; an empty list means
        ''' nothing was flagged. Each soil type is held to its own rule: type 1 needs
        ''' UndrainedShearStrength other than 0 and a positive e50, type 16 needs a positive Krm,
        ''' and every other type needs kReese other than 0.
        ''' </summary>
        Public Shared Function ConsistencyChecks(ByRef Layers As List(Of EarthPressure.SoilLayer2)) As List(Of String)
            Dim ErrorList As New List(Of String)

            ' The loop starts at index 1, so with zero or one layer the body never runs and the
            ' returned list is empty.
            For i As Integer = 1 To Layers.Count - 1
                Select Case Layers(i).SoilType
                    Case 1
                        ' Type 1 tests its two properties separately, so one layer can add two
                        ' messages.
                        If Layers(i).UndrainedShearStrength = 0 Then
                            ErrorList.Add("Layer " & Layers(i).Name & " requires a non-zero undrained shear strength")
                        End If
                        If Layers(i).e50 <= 0 Then
                            ErrorList.Add("Layer " & Layers(i).Name & " requires a non-zero e50 factor")
                        End If
                    Case 16
                        If Layers(i).Krm <= 0 Then
                            ErrorList.Add("Layer " & Layers(i).Name & " requires a non-zero Krm factor")
                        End If
                    Case Else
                        ' Every soil type other than 1 and 16 is judged only by kReese, and only
                        ' an exact 0 is flagged.
                        If Layers(i).kReese = 0 Then
                            ErrorList.Add("Layer " & Layers(i).Name & " requires a non-zero krm factor")
                        End If
                End Select
            Next
            Return ErrorList
        End Function

        'calculates the stiffness of the spring only
        Public Function SetStructuralKsprings(ByRef S As MOD_HelicalPileResults.HelicalPileResults, ByRef PileIndex As Integer, ByRef h As MOD_Helical.Helical_Pile, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef cm As CountryLookup.ProjectModel) As Double()
            'set the stiffness of the spring linked to each pile element
            Dim UB As Integer = S.StressPoints(PileIndex).Z.GetUpperBound(0)
            ' G goes up on every pass, even when the segment is skipped, so slot G is always j - 1
            ' and k(j - 1) belongs to the segment from point j - 1 to point j.
            Dim G As Integer = -1
            Dim zAvg As Double
            Dim JJ As Integer = 1
            ' The array has UB entries, one per segment between consecutive stress points; when UB
            ' is 0 the array is empty and the loop below does not run.
            Dim k(UB - 1) As Double
            For j = 1 To UB
                G = G + 1

                ' The segment length is the straight 3D distance between neighbouring points, e.g.
                ' (0,0,0) and (0,0,-0.5) give 0.5, and it is passed to Kaxial_NH as the element
                ' length.
                zAvg = Math.Sqrt((S.StressPoints(PileIndex).X(j) - S.StressPoints(PileIndex).X(j - 1)) ^ 2 + (S.StressPoints(PileIndex).Y(j) - S.StressPoints(PileIndex).Y(j - 1)) ^ 2 + (S.StressPoints(PileIndex).Z(j) - S.StressPoints(PileIndex).Z(j - 1)) ^ 2)

                ' Coincident points give a length of 0, and their slot keeps the default stiffness
                ' of 0.
                If zAvg > 0 Then
                    ' Called on the segment's start point; its returned distance is not kept, and
                    ' the calls below read percentageL of that same point.
                    Call StressPointDistanceFromPileStart(h, S.StressPoints(PileIndex), j - 1)
                    ' The section is looked up through the start point's NHsectionID, so a segment
                    ' takes the section of its upper end.
                    If h.Li.Item(S.StressPoints(PileIndex).NHsectionID(j - 1)).IsTampered Then
                        ' Ratio is the distribution value at the point's percentageL, taken
                        ' against PreviousSection, divided by the value of the call without
                        ' arguments; only this branch passes it on.
                        Dim Ratio As Object = CountryLookup.NonHelicalSections(S.StressPoints(PileIndex).NHsectionID(j - 1)).Return_DistributionOfMobilizedAxialCapacityAlongStructure(S.StressPoints(PileIndex).percentageL(j - 1), h.Li.Item(S.StressPoints(PileIndex).NHsectionID(j - 1)).PreviousSection, True) / CountryLookup.NonHelicalSections(S.StressPoints(PileIndex).NHsectionID(j - 1)).Return_DistributionOfMobilizedAxialCapacityAlongStructure()
                        ' JJ stays 1 for every call in this loop.
                        k(G) = Kaxial_NH(CountryLookup.NonHelicalSections()(S.StressPoints(PileIndex).NHsectionID(j - 1)), cm, zAvg, projectInfo, JJ, True, Ratio)
                    Else
                        k(G) = Kaxial_NH(CountryLookup.NonHelicalSections()(S.StressPoints(PileIndex).NHsectionID(j - 1)), cm, zAvg, projectInfo, JJ, False)
                    End If
                End If
            Next j
            Return k
        End Function

        ''' <summary>
        ''' Walks stages 0 to GetNumberOfStages and appends exactly one PileRecord per stage to
        ''' WaveFlowPressures.Groups, so Groups index equals stage number; inactive stages get an
        ''' empty record. For an active stage it stores the flow direction, optionally computes wave
        ''' pressures and hands them to the piles and side walls, then always computes flow
        ''' pressures.
        ''' </summary>
        Public Sub CalculateWaveAndFlowPressuresForAllStagesSingleFooting(ByRef p As SummaryTableBuilder.DesignSection, ByRef f As FootingModule.Footing, ByRef WaveFlowPressures As DeformationPlotHelpers.PileCapResults, ByRef cm As CountryLookup.ProjectModel, ByVal CallFromAllPiles As Boolean)

            ' Clearing first keeps the Groups index aligned with the stage number for this run.
            WaveFlowPressures.Groups.Clear()
            '''''''repeat for each stage
            ReDim f.SectionStations(p.GetNumberOfStages)
            For Stage = 0 To p.GetNumberOfStages
                Dim waveandflowpressures As New DeformationPlotHelpers.PileRecord
                If f.IsActive(Stage) Then

                    ' q stays 0 unless the wave side is 2, where it becomes 0.9; the same q goes
                    ' to the pile transfer and to the flow pressure routine.
                    Dim q As Double = 0
                    'calculate the wave pressures and flowpressures up to the Base of Cap, then transfer them to Helical pile results

                    f.SectionStations(Stage) = CDbl(WaveAnalysisModule.WaveAnalysisSettings.GetFlowDirection(p.Stages(Stage)))

                    ' A DesignMethod of 0 skips all wave work, but the flow pressures below are
                    ' still computed.
                    If p.Stages(Stage).WaveSettings.DesignMethod > 0 Then
                        Dim PassToFEA As Boolean = False

                        Dim DPW As New SoilCodeDefaults.SoilCodeSet

                        ' DPW is filled with this stage's code settings before it is handed to the
                        ' wave routines.
                        Call p.Return_TempUserCode(Stage, DPW)

                        ' The same MinFlowDepth and Floodway variables go first to
                        ' CalculateWavePressures and then to the side-wall routine, in that order.
                        Dim MinFlowDepth As Double = 0.5
                        Dim Floodway As Boolean = False
                        If p.Stages(Stage).WaveSettings.Side = 2 Then q = 0.9
                        If p.Stages(Stage).GeneralInfo.LateralAssume.IgnoreWaveLoads = False Then
                            ' MyXML is reset only when it is missing or empty, so MyXML(Stage) can
                            ' be indexed; a non-empty one is reused as is.
                            If WaveFlowPressures.MyXML Is Nothing Then
                                WaveFlowPressures.Reset(p.GetNumberOfStages())
                            ElseIf WaveFlowPressures.MyXML.Count = 0 Then
                                WaveFlowPressures.Reset(p.GetNumberOfStages())
                            End If
                            p.Stages(Stage).WaveSettings.CalculateWavePressures(Stage, p, f, WaveFlowPressures.MyXML(Stage), waveandflowpressures, PassToFEA, DPW, Floodway, MinFlowDepth)
                            ' The footing base elevation is the level handed to each pile's
                            ' transfer.
                            Dim Z31 As Double = f.BaseElevation
                            ' When called for all piles, the per-pile transfer is left out here.
                            If CallFromAllPiles = False Then
                                For Each item In f.Piles
                                    Call PassWaveResultsToHelicalPileResultsStopAtVerticalStressGreaterThanZero(Stage, item.Element.MyRes, waveandflowpressures, q, True, Z31)
                                Next
                            End If
                            SoilSpringSetup.MseCalculator.WaveCalculationsFootingSideWalls(Stage, f, p, cm, DPW, Floodway, MinFlowDepth)
                        End If

                    End If

                    ' Runs for every active stage, whatever DesignMethod or IgnoreWaveLoads say.
                    Call CalculateFlowPressuresPileCapAllPiles(cm, Stage, p, f, q, CallFromAllPiles)
                End If
                ' Added for inactive stages too, so the record count is always GetNumberOfStages +
                ' 1.
                WaveFlowPressures.Groups.Add(waveandflowpressures)
            Next

        End Sub

        ' Pile cap results of the 3D FE pile group Indx, per stage (the body of the twin PileAnalysisCalculator, whose
        ' only caller, ZalreRel, now calls here)
        Public Shared Sub PassCapResultsFrom3DFEM(ByRef F As FootingModule.Footing, ByRef DS As SummaryTableBuilder.DesignSection, ByRef Indx As Integer)
            ' PileSprings is emptied and then receives one entry per stage, 0 to
            ' GetNumberOfStages.
            F.PileSprings.Clear()
            ' Indx selects the pile group; an index outside the list raises an exception.
            Dim P As FEpilegroup3D = DS.systematicFEMmodel.pilegroups(Indx)
            ' Every entry reads the same slab results object, so all stages receive equal values.
            For i As Integer = 0 To DS.GetNumberOfStages
                Dim c As New DeformationPlotHelpers.DeformationPlot
                ' Ao and Ap take the m11 and m22 moment envelopes, Ar and As the q1 and q2 shear
                ' envelopes, Dx and Dy the matching displacements, and Ag the Dz displacements.
                c.AoMax = P.slab.PileCapResults.m11max
                c.AoMin = P.slab.PileCapResults.m11min
                c.ApMax = P.slab.PileCapResults.m22max
                c.ApMin = P.slab.PileCapResults.m22min
                c.ArMax = P.slab.PileCapResults.q1max
                c.ArMin = P.slab.PileCapResults.q1min
                c.AsMax = P.slab.PileCapResults.q2max
                c.AsMin = P.slab.PileCapResults.q2min
                c.Dxmax = P.slab.PileCapResults.Dxmax
                c.Dxmin = P.slab.PileCapResults.Dxmin
                c.Dymax = P.slab.PileCapResults.Dymax
                c.Dymin = P.slab.PileCapResults.Dymin
                c.AgMax = P.slab.PileCapResults.Dzmax
                c.AgMin = P.slab.PileCapResults.Dzmin


                ' The moment envelopes are stored a second time under the moment names, and the
                ' stress envelope comes from Recmax and Recmin.
                c.MaxMomentX = P.slab.PileCapResults.m11max
                c.MinMomentX = P.slab.PileCapResults.m11min
                c.MaxMomentY = P.slab.PileCapResults.m22max
                c.MinMomentY = P.slab.PileCapResults.m22min
                c.MaxStress = P.slab.PileCapResults.Recmax
                c.MinStress = P.slab.PileCapResults.Recmin

                F.PileSprings.Add(c)
            Next

        End Sub

        ''' <summary>
        ''' For each stress point that has a radial curve and a geotextile found by tag, reads the
        ''' radial force at the axial load and compares it with the geosynthetic strength. It keeps
        ''' the lowest capacity, the lowest ultimate load and the highest ratio, and writes them to
        ''' PR at iStage only if at least one point was checked.
        ''' </summary>
        Public Sub SetStoneColumnChecks(ByRef stressPoint As MOD_HelicalPileResults.StressPoint, ByRef cm As CountryLookup.ProjectModel, ByRef stageSettings As StageListHelpers.StageSettings, ByRef iStage As Integer, ByRef PR As MOD_HelicalPileResults.HelicalPileResults)
            ' Unity takes the section's strength mode and selects which strength ReturnStrength
            ' gives back.
            Dim Unity As Integer = 1
            Dim MinPcap As Double = noValue
            Dim MinPult As Double = noValue
            Dim ValidCheck As Boolean = False
            Dim StressCheckMax As Double = 0
            Dim MinUnityPlastic As Double

            'calculate pcap and compare with max simulation external force
            For kk As Integer = 0 To stressPoint.Z.GetUpperBound(0)
                'check axial
                If stressPoint.FRADIAL(kk).P Is Nothing = False Then
                    ' The radial force is read off the point's radial curve at its axial load.
                    stressPoint.PYpileRES(kk).Fradial = ReturnYatP(stressPoint.FRADIAL(kk), stressPoint.PYpileRES(kk).Paxial)

                    ' The stone column section is looked up by the point's NHsectionID in the
                    ' project model.
                    Dim SC As StoneColumnCalculator.StoneColumn = cm.StoneColumnSections(stressPoint.NHsectionID(kk))
                    Unity = CType(SC.GeosyntheticStrengthMode, Integer)
                    Dim GCSTRobbject As ReinforcementLists.GeoTextile = ReinforcementLists.GeoTextile.ReturnFromTag(SC.GeosyntheticTag, cm.GeoTextiles)
                    ' A tag with no matching geotextile skips the point, and it adds nothing to
                    ' the minima or maxima.
                    If GCSTRobbject Is Nothing = False Then
                        Dim TultGEOSYNTHETIC As Double = GCSTRobbject.ReturnStrength(Unity)
                        ValidCheck = True
                        Dim PHIfs As Double = stageSettings.SoilLayerData.ReturnRfactor()
                        ' Pult is the load at which the curve reaches the unfactored strength; it
                        ' is taken before the strength is factored on the next line.
                        Dim Pult As Double = ReturnPatY(stressPoint.FRADIAL(kk), TultGEOSYNTHETIC) '  kilonewtons
                        TultGEOSYNTHETIC *= PHIfs
                        ' With the factored strength, e.g. Fradial 40, strength 100 and PHIfs 0.8:
                        ' 40 / 80 gives a ratio of 0.5.
                        stressPoint.PYpileRES(kk).StressCheckP = stressPoint.PYpileRES(kk).Fradial / TultGEOSYNTHETIC
                        ' Pcap is the load at which the curve reaches the factored strength.
                        Dim Pcap = ReturnPatY(stressPoint.FRADIAL(kk), TultGEOSYNTHETIC)
                        stressPoint.PYpileRES(kk).Pcap = Pcap
                        ' Running minima start from noValue, so the first checked point always
                        ' sets them.
                        MinPcap = Math.Min(MinPcap, Pcap)
                        MinPult = Math.Min(MinPult, Pult)
                        StressCheckMax = Math.Max(StressCheckMax, stressPoint.PYpileRES(kk).StressCheckP)
                    End If
                End If
            Next
            ' If no point was checked, PR keeps whatever it held for this stage.
            If ValidCheck Then
                PR.PallSTR(iStage) = MinPcap
                PR.PultSTR(iStage) = MinPult
                ' The installation stress check is set to 0 for stone columns.
                PR.InstallationStressCheck(iStage) = 0
                PR.InstallationStressCheckPlastic(iStage) = MinUnityPlastic
                PR.StressCheck(iStage) = StressCheckMax
                PR.StressCheckMax = Math.Max(PR.StressCheckMax, StressCheckMax)
                ' NaN marks StressCheckMaxSTR as not yet set; it is replaced outright because
                ' Math.Max with a NaN argument returns NaN.
                If Double.IsNaN(PR.StressCheckMaxSTR) = False Then
                    PR.StressCheckMaxSTR = Math.Max(PR.StressCheckMaxSTR, StressCheckMax)
                Else
                    PR.StressCheckMaxSTR = StressCheckMax
                End If
            End If
        End Sub

        ''' <summary>
        ''' Stages where the pile is inactive are skipped, and their PR entries stay unchanged.
        ''' </summary>
        Public Sub CalculateStoneColumnStressChecks(ByRef h As MOD_Helical.Helical_Pile, ByRef p As SummaryTableBuilder.DesignSection, ByRef PR As MOD_HelicalPileResults.HelicalPileResults)
            'calculate stresschecks at each stage
            For Stage = 0 To p.GetNumberOfStages()
                If h.IsActive(Stage) Then
                    ' The stress points are taken per stage index, and the project model is always
                    ' CountryLookup.Project3D.
                    SetStoneColumnChecks(PR.StressPoints(Stage), CountryLookup.Project3D, p.Stages(Stage), Stage, PR)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Runs two passes over the stress points. The first replaces shaft friction with values
        ''' derived from N10 data at each point's depth below the surface. The second then zeroes
        ''' bearing and friction inside the free length, so the zeroing wins where both apply.
        ''' </summary>
        Public Sub SetStressPointDesignShearTRM_DIP(ByRef N As Integer, ByRef stressPoint As MOD_HelicalPileResults.StressPoint, ByRef p As SummaryTableBuilder.DesignSection, ByRef analysisSettings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef StrType As String, ByRef anchor As MOD_Helical.Helical_Anchor, ByRef TableResults As FormulaFormatting.FractionBuilder, ByRef h As MOD_Helical.Helical_Pile, ByRef nlbNcor As MOD_DCP.DCP_Record)

            'grab the assumed depth of the bottom of the DIP
            'For further scour, the group contribution is probably the worst case because it is possible that the last few piles are at the elevation of the cap with no DIP... the scour increases the likelihood
            Dim TRMYsurface As Double = SurfaceCalculations.Y_SurfaceNoWalls(N, h.X, p.Stages(N))

            ' The two notes are written to the table before any value is calculated.
            Call TableResults.Add_SimpleText("Install_DIP_Minimum_Manual: Assumption that 5XD developed group shaft-helix reduction due to installation")
            Call TableResults.Add_SimpleText("Calculate fs Rainey97 within DIP based on assumed CPT values equals to previous CPT value at elevation of the base of RAP/DIP within the soil types of adjacent layers ")

            Dim UnitX As Integer = 1
            UnitConversions.DetermineUnitConvertor(UnitX, p.ProjectInfo.UnitSystem)
            'if there is N10 data, then calculate the fs values within the DIP
            Dim UB As Integer = stressPoint.tf_shaft.GetUpperBound(0)
            Dim fObject As New CalculationModule2.StressCalculator
            For II As Integer = 0 To UB
                ' Only points with positive effective vertical stress are recalculated; the others
                ' keep their friction values.
                If stressPoint.SVeff(II) > 0 Then
                    Dim DistanceFromPileTop As Double = TRMYsurface - stressPoint.Z(II)
                    ' Points at or above the surface give a distance of 0 or less and are skipped.
                    If DistanceFromPileTop > 0 Then
                        Dim Nc As Double = nlbNcor.GetN10atDepth(DistanceFromPileTop)
                        ' A depth with no positive N10 value leaves the point's friction
                        ' unchanged.
                        If Nc > 0 Then
                            ' The one computed fs is copied into the shaft, torque and cylinder
                            ' friction arrays alike.
                            stressPoint.tf_shaft(II) = fObject.Returnfs(stressPoint.SL(II).SoilType, Nc, p.ProjectInfo, analysisSettings.CPT_fs_PercentToUpper, DistanceFromPileTop, stressPoint.SVeff(II))
                            stressPoint.tf_shaftForTorque(II) = stressPoint.tf_shaft(II)
                            stressPoint.tf_cylinder(II) = stressPoint.tf_shaft(II)

                        End If
                    End If
                End If
            Next

            'added Nov 2018 for FLM stress checks... otherwise no data is stored at the stress points in the free length
            For II As Integer = 0 To UB
                ' Covers every point, including those left untouched by the first pass.
                Dim DeltaD As Double = StressPointDistanceFromPileStart(h, stressPoint, II)
                ' The test is strict, so a point exactly at Lfree keeps its values.
                If DeltaD < h.Lfree Then
                    stressPoint.q(II) = 0
                    stressPoint.tf_shaft(II) = 0
                    stressPoint.tf_shaftForTorque(II) = 0
                    stressPoint.tf_cylinder(II) = 0
                    stressPoint.q(II) = 0
                End If

            Next

        End Sub

        ''' <summary>
        ''' GeneralType selects the installation effect: 1 uses effect 1, 0 uses the pile's
        ''' PileInstallMethod, and 2 uses effect 1 with Auto forced to 1. Any other type matches no
        ''' case and returns the default 0.
        ''' </summary>
        Public Shared Function Nq_IS_2911_2010_FULL(ByRef h As MOD_Helical.Helical_Pile, ByRef phi As Double, ByRef Auto As Boolean, ByRef TableResults As FormulaFormatting.FractionBuilder) As Double

            Select Case h.GeneralType
                Case 1
                    Nq_IS_2911_2010_FULL = Nq_IS_2911_201(phi, Auto, 1, TableResults)
                Case 0
                    Nq_IS_2911_2010_FULL = Nq_IS_2911_201(phi, Auto, h.PileInstallMethod, TableResults)
                Case 2
                    Nq_IS_2911_2010_FULL = Nq_IS_2911_201(phi, 1, 1, TableResults)
            End Select
        End Function

        ''' <summary>
        ''' An installation effect of 2 uses the driven-pile curve, and any other value uses the
        ''' bored curve. A non-zero Auto first passes phi through GeometryHelpers.DEG, while 0 uses
        ''' phi as given.
        ''' </summary>
        Public Shared Function Nq_IS_2911_201(ByRef phi As Double, ByRef Auto As Double, ByRef InstallationEffect As Integer, ByRef TableResults As FormulaFormatting.FractionBuilder) As Double
            Dim Nq As Double = 0
            Dim phiDEG As Double = phi
            If Auto <> 0 Then phiDEG = GeometryHelpers.DEG(phiDEG)
            Select Case InstallationEffect

                Case 2 'drivene_IS2911_2010
                    Nq = IS2911_GetNqDrivenPilesPiecewise(phiDEG)
                    ' The table line is written only when a table is supplied, so Nothing is
                    ' accepted.
                    If TableResults Is Nothing = False Then Call TableResults.Add_SimpleEqual("Nq", "Nqnonsand", CStr(Math.Round(Nq, 3)), " BY IS 2911 (2010)")
                Case Else  ' BORED pile
                    Nq = IS2911_GetNqBoredPilesPiecewise(phiDEG)
                    If TableResults Is Nothing = False Then Call TableResults.Add_SimpleEqual("Nq", "Nqnonsand", CStr(Math.Round(Nq, 3)), " BY IS 2911 (2020)")
            End Select
            'IS 2911 (2010)
            Return Nq
        End Function

        ''' <summary>
        ''' Converts cu to the units of system 2 when needed. Below 35 it returns 0.5; from 35 up it
        ''' returns 0.55 + 1.8·exp(-0.0136·cu) rounded to three places, e.g. cu 100 gives 0.55 +
        ''' 1.8·0.2567, about 1.012.
        ''' </summary>
        Public Shared Function IS2911_GetAdhesionFactorCurve(ByVal cu As Double, ByRef cm As ProjectInfoHelper.ProjectInfo2) As Double
            Dim cu_kPa As Double = cu
            If cm.UnitSystem <> 2 Then
                cu_kPa *= UnitConversions.DetermineUnitConvertorCohesion(cm.UnitSystem, 2)
            End If
            ' Zero or negative strength returns 0.5 as well.
            If cu_kPa <= 0 Then
                Return 0.5
            ElseIf cu_kPa < 35 Then
                Return 0.5
            Else
                Dim i As Double = 0.55 + 1.8 * Math.Exp(-0.0136 * cu_kPa)
                If i < 0.55 Then
                    i = 0.55
                End If
                Return Math.Round(i, 3)
            End If
        End Function

        Public Shared Function IS2911_GetNqDrivenPiles(ByVal phi As Double) As Double
            If phi <= 0 Then
                Return 0
            End If
            Dim a1 As Double = 0.194605866676837
            Dim a2 As Double = 0.156554018991919
            Dim a3 As Double = -0.001188259682236
            ' The result is phi·exp(a1 + a2·phi + a3·phi²) rounded to two places, e.g. phi 30
            ' gives Y ≈ 3.822 and Nq ≈ 1370.6.
            Dim Y As Double = a1 + a2 * phi + a3 * phi * phi
            Return Math.Round(phi * Math.Exp(Y), 2)
        End Function

        Public Shared Function IS2911_GetNqBoredPiles(ByVal phi As Double) As Double
            ' Zero or negative phi returns 0 instead of evaluating the curve.
            If phi <= 0 Then
                Return 0
            End If
            Dim a1 As Double = 0.152809011244145
            Dim a2 As Double = 0.150000496224565
            Dim a3 As Double = -0.00175094527372
            Dim Y As Double = a1 + a2 * phi + a3 * phi * phi
            Return Math.Round(phi * Math.Exp(Y), 2)
        End Function

        Public Shared Function IS2911_GetNqDrivenPilesPiecewise(ByVal phi As Double) As Double
            ' The three branches split at 16 and 20, and each boundary value belongs to the lower
            ' branch. For example, phi 10 gives 10·0.01392·exp(0.166), about 0.164.
            If phi <= 0 Then Return 0
            If phi <= 16 Then
                Return phi * (0.00912 + 0.00048 * phi) * Math.Exp(0.0166 * phi)
            ElseIf phi <= 20 Then
                Return phi * (0.0047 + 0.001358 * phi) * Math.Exp(0.03732 * phi)
            Else
                Return phi * (0.00266 + 0.003682 * phi) * Math.Exp(0.016526 * phi)
            End If
        End Function

        Public Shared Function IS2911_GetNqBoredPilesPiecewise(ByVal phi As Double) As Double
            ' Same split at 16 and 20 as the driven curve; for example, phi 30 gives
            ' 30·0.25512·exp(0.29172), about 10.25.
            If phi <= 0 Then Return 0
            If phi <= 16 Then
                Return phi * (0.00584 + 0.000585 * phi) * Math.Exp(0.016676 * phi)
            ElseIf phi <= 20 Then
                Return phi * (0.00912 + 0.00369 * phi) * Math.Exp(0.05492 * phi)
            Else
                Return phi * (0.00822 + 0.00823 * phi) * Math.Exp(0.009724 * phi)
            End If
        End Function

        ''' <summary>
        ''' FUNCTION THAT CHECKS IF ANY LAYERS OTHER THAN THE LAST LAYER,  should be a non-helical element with area greater than 0 and a plug multiplier >1 (this indicates a blocked section)... should have a soil plug multiplier greater than 1 and be the first thing below the last (i.e., the last layer must be a soil plug layer)... 
        ''' </summary>
        ''' <returns></returns>
        Public Function PileCanBePlugged(ByRef HP As MOD_Helical.Helical_Pile) As Boolean
            ' Only the last section in Li decides the result, through its NonHelicalIndex.
            Dim RoughIndex As Integer = HP.Li.Item(HP.Li.Count - 1).NonHelicalIndex
            Dim PlugMultiplier As Double = CDbl(CountryLookup.NonHelicalSections(RoughIndex).GetPilePlugMultiplier(HP.PileTipIsPlugged()) * (CountryLookup.GeneralInfo.Span ^ 2))
            'make sure that if there is a second layer it is a plug layer
            If CountryLookup.NonHelicalSections(RoughIndex).CrossSectionalArea(True) * (CountryLookup.GeneralInfo.Span ^ 2) <= 0 Then
                Return False
            Else
                Dim Sec As SectionModule.ConcreteSection = CountryLookup.NonHelicalSections(RoughIndex).CrossSection
                ' Type SoilPlug needs at least one steel beam, and only the first beam's section
                ' type is tested against the three plug types; type Footing returns True with no
                ' further test.
                Select Case Sec.Type
                    Case ElementTypes.SoilPlug
                        If Sec.SteelBeams.Count = 0 Then
                            Return False
                        Else
                            Select Case Sec.SteelBeams(0).SteelSection.Type
                                Case SoilPlug.availablePlugTypes.mstation, SoilPlug.availablePlugTypes.TableInput, SoilPlug.availablePlugTypes.Tashan76
                                    Return True
                                Case Else
                                    Return False
                            End Select
                        End If
                    Case ElementTypes.Footing
                        Return True
                    Case Else
                        Return False
                End Select
            End If
        End Function


    End Class


    ' Concrete section types of the pile's bottom section that can plug: 9 (a steel member section)
    ' and 7 (the hollow circle), as the calculator twin PileCanBePlugged tests them.
    Public Enum ElementTypes
        ''' <summary>
        ''' PileCanBePlugged compares Sec.Type with these numbers, so changing them changes its
        ''' result.
        ''' </summary>
        SoilPlug = 9
        Footing = 7
    End Enum
    ' Steel member types of such a section that can plug: the pipe (1), the box (2) and type 9, as
    ' the calculator twin PileCanBePlugged tests them, under the names PileAnalyzer gives them.
    Public Class SoilPlug
        Public Enum availablePlugTypes
            ''' <summary>
            ''' These values are compared with the first steel beam's section type in
            ''' PileCanBePlugged.
            ''' </summary>
            mstation = 1
            TableInput = 2
            Tashan76 = 9
        End Enum
    End Class
End Module
