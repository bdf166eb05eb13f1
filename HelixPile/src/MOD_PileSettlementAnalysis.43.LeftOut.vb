' Works out pile free and fixed lengths, soil-input checks, axial spring stiffnesses, wave and
' flow loads for each stage, stone-column geosynthetic checks, DCP-based shaft friction, IS 2911
' bearing and adhesion factors, and whether a pile tip can be plugged. The calculator methods
' write into the pile, footing and result objects they receive by reference rather than returning
' results, apart from the checks, springs and factors. Stage loops run from 0 to GetNumberOfStages
' inclusive, so per-stage collections get one entry more than the stage count. Several methods
' index per-stage or per-point arrays directly, so those arrays must already be sized before the
' call.
Imports System.Drawing.Drawing2D
Imports System.Math

Partial Module MOD_PileSettlementAnalysis


    Partial Public Class PileAnalysisCalculator

        ''' <summary>
        ''' For each pile, decides from its plan position whether it gets a soil-wedge fixed length
        ''' or a nearly fully fixed length. The results go into the pile's Lfix and Lfree. The first
        ''' loop builds two lists in the same order as FT.Piles, and the second loop indexes both
        ''' lists and PaxlSide by that same position.
        ''' </summary>
        Public Sub SetFreeLengthForInternalPilesAuto(ByRef MyN As Integer, ByRef FT As FootingModule.Footing, ByRef DS As SummaryTableBuilder.DesignSection,
                                                     ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef PaxlSide() As LoadAnalysis.LoadSeries, ByRef P3 As CountryLookup.ProjectModel)

            Dim isOutside As New List(Of Boolean)
            Dim pileOffset As New List(Of Double)
            Dim pileXsect As Helical_Pile

            Dim myCode As New SoilCodeDefaults.SoilCodeSet
            Reset_SoilCode(myCode)
            Dim k As Integer

            k = -1
            For Each footingPile As FootingModule.FootingPile In FT.Piles
                pileXsect = footingPile.Element.MyPile
                ' The scaled diameter is used both as the offset tested against the footing and as
                ' the base of the spacing cap below.
                Dim dd As Double = pileXsect.GetDiameterBasic(0, MOD_3D_Project.Project3D.GeneralInfo) * 2.95
                ' The flag stored is exactly what PointIsWithinOffset returns, and the second loop
                ' branches on it.
                isOutside.Add(FT.PointIsWithinOffset(footingPile.Element.X, footingPile.Element.Y, dd))
                k += 1
                ' k tracks the pile's position, so ClosestPileDistance(k) refers to the same pile
                ' being added.
                pileOffset.Add(Min(FT.ClosestPileDistance(k), 5.9 * dd))
            Next
            For k = 0 To isOutside.Count - 1

                If isOutside(k) Then
                    Dim sp As New EarthPressure.SoilLayer2
                    Dim ft1 As FootingModule.FootingPile = FT.Piles(k)
                    Dim elev As Double = ft1.GetPileTipElevation

                    sp = ModMain.SoilAt_XYZ(MyN, ft1.Element.X, elev, DS, P3.Borings(DS.BoringIndex), MySoils, myCode, True, DS.UseCustomLineMode, False, False, P3)
                    ' Length of a wedge with half the pile spacing as its base, using the angle
                    ' 45° minus phi/2 in radians. Example: spacing 2.0 and phi = PI/6 give
                    ' Tan(PI/6) = 0.577, so 2.0*0.5/0.577 = 1.73.
                    Dim Lfree1 As Double = pileOffset(k) * 0.5 / Tan(PI / 4 - sp.FrictionAngle / 2)
                    ' For helical piles the wedge length is raised to at least the anchor's
                    ' minimum fixed length.
                    If ft1.Element.MyPile.IsHelical Then Lfree1 = Max(Lfree1, ModMain.HelicalAnchors(ft1.Element.MyPile.Index).Return_MinFixedLength)
                    Dim pileLength As Double = ft1.Element.MyPile.GetLength
                    ' The clamp keeps Lfree from going negative.
                    Lfree1 = Min(Lfree1, pileLength)
                    ft1.Element.MyPile.Lfix = Lfree1
                    ft1.Element.MyPile.Lfree = pileLength - Lfree1
                    ' Only flagged piles get their Pred entry for this stage set; other piles keep
                    ' whatever value they already had.
                    PaxlSide(k).Pred(MyN) = 1
                Else
                    Dim ft1 As FootingModule.FootingPile = FT.Piles(k)
                    Dim pileLength As Double = ft1.Element.MyPile.GetLength
                    Dim minPileLength As Double
                    minPileLength = Min(minPileLength, pileLength)
                    ' Unflagged piles get almost their whole length as Lfix, leaving a fixed 0.1
                    ' as Lfree.
                    ft1.Element.MyPile.Lfix = pileLength - 0.1
                    ft1.Element.MyPile.Lfree = 0.1
                End If
            Next
        End Sub

        ''' <summary>
        ''' Returns one message per bad soil parameter, or an empty list when every checked layer
        ''' passes. The loop starts at index 1, so layer 0 is never checked.
        ''' </summary>
        Public Shared Function ConsistencyChecks(ByRef MySoils As List(Of EarthPressure.SoilLayer2)) As List(Of String)
            Dim myErrors As New List(Of String)
            For k As Integer = 1 To MySoils.Count - 1
                Select Case MySoils(k).SoilType
                    Case 1
                        ' Only an exact zero is reported here, while e50 below also rejects
                        ' negative values.
                        If MySoils(k).UndrainedShearStrength = 0 Then myErrors.Add("Soil type: " & MySoils(k).Name & ", has undrained shear strength zero. Value must be greater than zero.")
                        If MySoils(k).e50 <= 0 Then myErrors.Add("Soil type: " & MySoils(k).Name & ", has e50 strain= zero. Value must be greater than zero, typical values 0.02 to 0.005.")
                    Case 5
                        If MySoils(k).Krm <= 0 Then myErrors.Add("Rock type: " & MySoils(k).Name & ", has kRm= zero. Value must be greater than zero, typical value 0.0005.")
                    Case Else
                        ' Every soil type other than 1 and 5 is checked only on kReese.
                        If MySoils(k).kReese = 0 Then myErrors.Add("Soil type: " & MySoils(k).Name & ", has lateral analysis Ksub=0. Value must be greater than 0, typical values 20 to 120 pci.")
                End Select
            Next
            Return myErrors
        End Function

        ''' <summary>
        ''' Builds one axial spring per segment between consecutive stress points of stage MyN. The
        ''' returned array has uptoI entries, with index 0 for the segment from point 0 to point 1.
        ''' </summary>
        Public Function SetStructuralKsprings(ByRef HRES As HelicalPileResults, ByRef MyN As Integer,
                                              ByRef HP As Helical_Pile, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double()

            Const vectCap As Integer = 1
            Dim counter As Integer = -1

            Dim uptoI As Integer = HRES.StressPoints(MyN).Z.GetUpperBound(0)

            Dim i As Integer, Shp As Double
            ' Declaring with upper bound uptoI-1 gives exactly one slot per segment.
            Dim Ksprings(uptoI - 1) As Double

            For i = vectCap To uptoI
                ' The counter advances even when a segment is skipped, so a zero-length segment
                ' leaves 0 in its slot and later slots stay aligned with their segments.
                counter += 1
                ' Shp is the straight 3D length of the segment. For example, points at Z 0 and
                ' -0.5 with equal X and Y give 0.5.
                Shp = Sqrt((HRES.StressPoints(MyN).X(i) - HRES.StressPoints(MyN).X(i - 1)) ^ 2 +
                (HRES.StressPoints(MyN).Y(i) - HRES.StressPoints(MyN).Y(i - 1)) ^ 2 +
                (HRES.StressPoints(MyN).Z(i) - HRES.StressPoints(MyN).Z(i - 1)) ^ 2)
                If Shp > 0 Then

                    StressPointDistanceFromPileStart(HP, HRES.StressPoints(MyN), i - 1)
                    If HP.Li(HRES.StressPoints(MyN).Lid(i - 1)).IsTampered Then
                        ' For tapered segments, dratio is the section diameter at the point's
                        ' fractional position divided by the section's base diameter. This ratio
                        ' scales the stiffness.
                        Dim dratio As Single = ModMain.NonHelicalSections(HRES.StressPoints(MyN).NHsectionID(i - 1)).getD(HRES.StressPoints(MyN).percentageL(i - 1), HP.Li(HRES.StressPoints(MyN).Lid(i - 1)).PreviousSection, True) / ModMain.NonHelicalSections(HRES.StressPoints(MyN).NHsectionID(i - 1)).getD
                        Ksprings(counter) = Kaxial_NH(ModMain.NonHelicalSections(HRES.StressPoints(MyN).NHsectionID(i - 1)), Shp, MyI, vectCap, True, dratio)
                    Else
                        Ksprings(counter) = Kaxial_NH(ModMain.NonHelicalSections(HRES.StressPoints(MyN).NHsectionID(i - 1)), Shp, MyI, vectCap, False)
                    End If

                End If
            Next

            Return Ksprings

        End Function
        Public Sub CalculateWaveAndFlowPressuresForAllStagesSingleFooting(ByRef DS As SummaryTableBuilder.DesignSection, ByRef F As FootingModule.Footing, ByRef RES As PileCapResults, ByRef P3 As CountryLookup.ProjectModel, IgnorePiles As Boolean)
            ' Groups is rebuilt from scratch, and the loop adds exactly one record per stage,
            ' including inactive stages, which get an empty record.
            RES.Groups.Clear()
            ' SectionStations is resized to hold one entry per stage index 0..GetNumberOfStages.
            ReDim F.SectionStations(DS.GetNumberOfStages)
            For i As Integer = 0 To DS.GetNumberOfStages

                Dim waveResults As New DeformationPlotHelpers.PileRecord
                If F.IsActive(i) Then
                    ' The angle stays 0 unless the wave side is 2, in which case it becomes PI.
                    ' This same angle is passed to the flow calculation below.
                    Dim WaveAxialAngleRAD As Double = 0
                    'determine flow direction RAD
                    F.SectionStations(i) = WaveAnalysisModule.WaveAnalysisSettings.GetFlowDirection(DS.Stages(i))

                    ' Wave pressures are computed only when a design method is set. Flow pressures
                    ' further down are computed for every active stage either way.
                    If DS.Stages(i).WaveSettings.DesignMethod > 0 Then

                        Dim ZeroWaveDepthsInWater As Boolean = False
                        Dim MyCode As New SoilCodeDefaults.SoilCodeSet
                        DS.Return_TempUserCode(i, MyCode)
                        Dim GlobalUnitWeightFactor As Double = 1.0
                        Dim WaveActivelyBypassWallsReduction As Boolean = False
                        Select Case DS.Stages(i).WaveSettings.Side
                            Case 0
                            Case 2
                                WaveAxialAngleRAD = PI
                        End Select
                        'set wave results 
                        If Not DS.Stages(i).GeneralInfo.LateralAssume.IgnoreWaveLoads Then

                            ' RES is reset whenever MyXML is missing or empty, so that MyXML(i)
                            ' can be indexed on the next call.
                            If RES.MyXML Is Nothing Then
                                RES.Reset(DS.GetNumberOfStages)
                            ElseIf RES.MyXML.Count = 0 Then
                                RES.Reset(DS.GetNumberOfStages)
                            End If
                            DS.Stages(i).WaveSettings.CalculateWavePressures(i, DS, F, RES.MyXML(i), waveResults, ZeroWaveDepthsInWater, MyCode, WaveActivelyBypassWallsReduction, GlobalUnitWeightFactor)

                            ' Pile wave results are measured from the footing base elevation.
                            Dim zPileTopElev As Double = F.BaseElevation
                            If Not IgnorePiles Then
                                For Each pile In F.Piles
                                    ' Each pile's own result object receives the stage's wave
                                    ' record.
                                    PassWaveResultsToHelicalPileResultsStopAtVerticalStressGreaterThanZero(i, pile.Element.MyRes, waveResults, WaveAxialAngleRAD, True, zPileTopElev)
                                Next
                            End If

                            ' The footing side walls get their wave loads separately and with the
                            ' same code set, reduction flag and unit-weight factor.
                            SoilSpringSetup.MseCalculator.WaveCalculationsFootingSideWalls(i, F, DS, P3, MyCode, WaveActivelyBypassWallsReduction, GlobalUnitWeightFactor)

                        End If

                    End If

                    CalculateFlowPressuresPileCapAllPiles(i, DS, F, WaveAxialAngleRAD, IgnorePiles)
                End If

                RES.Groups.Add(waveResults)
            Next
        End Sub

        ''' <summary>
        ''' Copies the pile-cap slab envelopes of FEM pile group Indx into F.PileSprings. P is read
        ''' once, so every stage entry receives the same envelope values.
        ''' </summary>
        Public Shared Sub PassCapResultsFrom3DFEM(ByRef F As FootingModule.Footing, ByRef DS As SummaryTableBuilder.DesignSection, ByRef Indx As Integer)
            F.PileSprings.Clear()
            Dim P As FEpilegroup3D = DS.systematicFEMmodel.pilegroups(Indx)
            For i As Integer = 0 To DS.GetNumberOfStages
                Dim c As New DeformationPlotHelpers.DeformationPlot
                ' The m11, m22, q1 and q2 envelopes go into the Ao to As pairs, and the
                ' displacement envelopes go into Dx, Dy and Ag.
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


                ' The moment envelopes are also stored a second time under the X and Y moment
                ' fields, with the reaction envelope as stress.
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
        ''' Checks each stress point of one stage against its stone column's geosynthetic strength.
        ''' Per-point results are stored in PYpileRES, and the stage summary goes into RES only when
        ''' at least one point had a geotextile.
        ''' </summary>
        Public Sub SetStoneColumnChecks(ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef P3 As CountryLookup.ProjectModel, ByRef ST As StageListHelpers.StageSettings, ByRef MyN As Integer, ByRef RES As HelicalPileResults)
            Dim MyCheckOption As Integer = 0
            ' The large starting values act as sentinels for the running minima.
            Dim PallSTR As Double = 100000000
            Dim PultSTR As Double = 100000000
            Dim DoneSTR As Boolean = False
            Dim StressCheckMax As Double = 0
            Dim UpToI As Integer = STRP.Z.GetUpperBound(0)
            ' Point 0 is skipped, and so are points that have no radial load curve.
            For i As Integer = 1 To UpToI

                If Not STRP.FRADIAL(i).P Is Nothing Then

                    ' Fradial is read from the radial curve at the point's axial load.
                    STRP.PYpileRES(i).Fradial = ReturnYatP(STRP.FRADIAL(i), STRP.PYpileRES(i).Paxial)

                    With P3.StoneColumnSections(STRP.NHsectionID(i))
                        MyCheckOption = .GeosyntheticStrengthMode
                        Dim GeogridStructuralInput As Geotextile = Geotextile.ReturnFromTag(.GeosyntheticTag, P3.GeoTextiles)
                        If Not GeogridStructuralInput Is Nothing Then
                            Dim PultGrid As Double = GeogridStructuralInput.ReturnStrength(MyCheckOption)
                            DoneSTR = True
                            Dim F As Double = ST.SoilLayerData.ReturnRfactor
                            ' PultADIAL is the axial load at the unfactored grid strength, taken
                            ' before the strength is scaled.
                            Dim PultADIAL As Double = ReturnPatY(STRP.FRADIAL(i), PultGrid)
                            PultGrid *= F
                            ' Example: with Fradial 20, grid strength 100 and factor 0.5, the
                            ' factored strength is 50 and the check ratio is 0.4.
                            STRP.PYpileRES(i).StressCheckP = STRP.PYpileRES(i).Fradial / PultGrid
                            ' Pcap is the axial load that corresponds to the factored grid
                            ' strength.
                            Dim PaxialRes As Double = ReturnPatY(STRP.FRADIAL(i), PultGrid)
                            STRP.PYpileRES(i).Pcap = PaxialRes
                            PallSTR = Min(PallSTR, PaxialRes)
                            PultSTR = Min(PultSTR, PultADIAL)
                            StressCheckMax = Max(StressCheckMax, STRP.PYpileRES(i).StressCheckP)
                        End If
                    End With

                End If
            Next
            If DoneSTR Then
                RES.PallSTR(MyN) = PallSTR
                RES.PultSTR(MyN) = PultSTR
                RES.PallTension(MyN) = 0
                RES.PultGEOtension(MyN) = 0.1
                RES.StressCheckSTR(MyN) = StressCheckMax
                RES.StressCheckMax = Max(RES.StressCheckMax, StressCheckMax)
                ' A NaN stored maximum is replaced outright, because Max would carry the NaN
                ' forward.
                If Not Double.IsNaN(RES.StressCheckMaxSTR) Then
                    RES.StressCheckMaxSTR = Max(RES.StressCheckMaxSTR, StressCheckMax)
                Else
                    RES.StressCheckMaxSTR = StressCheckMax
                End If
            End If
        End Sub

        ''' <summary>
        ''' Runs the stone-column checks for each active stage, passing the stage index as MyN.
        ''' </summary>
        Public Sub CalculateStoneColumnStressChecks(ByRef SP As Helical_Pile, ByRef DS As SummaryTableBuilder.DesignSection, ByRef RES As HelicalPileResults)

            For i As Integer = 0 To DS.GetNumberOfStages
                If SP.IsActive(i) Then SetStoneColumnChecks(RES.StressPoints(i), MOD_3D_Project.Project3D, DS.Stages(i), i, RES)
            Next

        End Sub
        ''' <summary>
        ''' Replaces the shaft friction at stress points with values from the DCP N10 record. It
        ''' then zeroes friction and q along the pile's free length. The zeroing runs after the DCP
        ''' step, so free-length points end at zero even if they got a DCP value.
        ''' </summary>
        Public Sub SetStressPointDesignShearTRM_DIP(ByRef MyN As Integer, ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef DS As SummaryTableBuilder.DesignSection, ByRef HA As Helical_Analysis_Settings,
                                                    ByRef tempECHO As String, ByRef HS As Helical_Anchor, ByRef MyXL As FormulaFormatting.FractionBuilder,
                                                    ByRef HP As Helical_Pile, ByRef SPT As DCP_Record)

            ' The ground surface is taken at the pile's X for this stage. Depth below it drives
            ' the DCP lookup.
            Dim surfaceElev As Double = ModMain.Y_Surface(MyN, HP.X, DS.Stages(MyN))

            MyXL.Add_SimpleText("TRM methods used for shaft resistance in conjunction with DCP test record")
            MyXL.Add_SimpleText("These will override previous calculations where an DCP N10 value can be obtained.")

            ModMain.DetermineUnitConvertor(1, DS.ProjectInfo.UnitSystem)


            Dim UpToI As Integer = STRP.tf_shaft.GetUpperBound(0)

            Dim TRMdctileN10 As New DCP_TRM_DuctileN10
            Dim i As Integer
            For i = 0 To UpToI
                ' Only points with positive effective vertical stress are considered.
                If STRP.SVeff(i) > 0 Then
                    ' Depth below the surface. For example, a surface at 100 and a point at Z 97
                    ' give a depth of 3.
                    Dim ELValue As Double = surfaceElev - STRP.Z(i)
                    If ELValue > 0 Then

                        Dim sptN = SPT.GetN10atDepth(ELValue)
                        ' Where the record gives no positive N10, the earlier friction values are
                        ' left unchanged.
                        If sptN > 0 Then
                            STRP.tf_shaft(i) = TRMdctileN10.Returnfs(STRP.SL(i).SoilType, sptN, DS.ProjectInfo, HA.CPT_fs_PercentToUpper, ELValue, STRP.SVeff(i))
                            ' The same friction value is copied to the torque and cylinder arrays
                            ' so all three stay consistent.
                            STRP.tf_shaftForTorque(i) = STRP.tf_shaft(i)
                            STRP.tf_cylinder(i) = STRP.tf_shaft(i)
                        End If
                    End If
                End If
            Next
            For i = 0 To UpToI
                ' Points closer to the pile start than Lfree lie in the free length.
                Dim distIN As Double = StressPointDistanceFromPileStart(HP, STRP, i)
                If distIN < HP.Lfree Then

                    STRP.q(i) = 0
                    STRP.tf_shaft(i) = 0
                    STRP.tf_shaftForTorque(i) = 0
                    STRP.tf_cylinder(i) = 0
                    STRP.q(i) = 0

                End If
            Next
        End Sub

        ''' <summary>
        ''' Chooses the pile type for the Nq lookup from GeneralType. Type 0 uses the install
        ''' method, and types 1 and 2 force type 1, which takes the bored-pile branch. Any other
        ''' type returns the default value 0.
        ''' </summary>
        Shared Function Nq_IS_2911_2010_FULL(ByRef SP As Helical_Pile, ByRef FR As Double, ByRef IsRAD As Boolean, ByRef MyXL As FormulaFormatting.FractionBuilder) As Double


            Select Case SP.GeneralType
                Case 1 : Nq_IS_2911_2010_FULL = Nq_IS_2911_201(FR, IsRAD, 1, MyXL)
                Case 0 : Nq_IS_2911_2010_FULL = Nq_IS_2911_201(FR, IsRAD, SP.PileInstallMethod, MyXL)
                Case 2 : Nq_IS_2911_2010_FULL = Nq_IS_2911_201(FR, -1, 1, MyXL)
            End Select


        End Function


        ''' <summary>
        ''' A nonzero IsRAD means FR is in radians and is converted to degrees first. Pile type 2
        ''' uses the driven curve and every other value uses the bored curve, and the value is
        ''' echoed to MyXL when a builder is given.
        ''' </summary>
        Shared Function Nq_IS_2911_201(ByRef FR As Double, ByRef IsRAD As Double, ByRef MyPileType As Integer, ByRef MyXL As FormulaFormatting.FractionBuilder) As Double


            Dim FRdeg As Double = FR
            If IsRAD Then FRdeg = DEG(FRdeg)
            Nq_IS_2911_201 = 0.0
            Select Case MyPileType
                Case 2 ' driven
                    Nq_IS_2911_201 = IS2911_GetNqDrivenPilesPiecewise(FRdeg)


                    If Not MyXL Is Nothing Then MyXL.Add_SimpleEqual("N", "q", Math.Round(Nq_IS_2911_201, 3), " Fig. 1 Appendix C, IS 2911-1-1")
                Case Else
                    Nq_IS_2911_201 = IS2911_GetNqBoredPilesPiecewise(FRdeg)
                    If Not MyXL Is Nothing Then MyXL.Add_SimpleEqual("N", "q", Math.Round(Nq_IS_2911_201, 3), " Fig. 1 Appendix B, IS 2911-1-2")
            End Select

        End Function


        ''' <summary>
        ''' Cohesion is converted to unit system 2 before the thresholds apply. Values up to 40 give
        ''' alpha 1, and above that alpha decays toward 0.25. Example: c = 100 gives 0.25 +
        ''' 0.75*exp(-1.5) = 0.25 + 0.167, rounded to 0.417.
        ''' </summary>
        Shared Function IS2911_GetAdhesionFactorCurve(c As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double


            Dim CUConsistUnits As Double = c   'respect to Newton- meter - degree C
            If MyI.UnitSystem <> 2 Then CUConsistUnits = CUConsistUnits * ModMain.DetermineUnitConvertorCohesion(MyI.UnitSystem, 2)

            Dim out_alpha As Double
            If CUConsistUnits <= 0 Then 'actually clay has no support
                Return 1
            ElseIf CUConsistUnits < 40 Then
                Return 1.0
            Else
                out_alpha = 0.25 + 0.75 * Exp(-0.015 * (CUConsistUnits))
                If (out_alpha < 0.25) Then out_alpha = 0.25
                Return Math.Round(out_alpha, 3)
            End If

        End Function

        ''' <summary>
        ''' Single smooth fit with phi in degrees, rounded to 2 places. Example: phi 30 gives
        ''' exponent -1.45 + 2.85 + 0.108 = 1.508, and 30*exp(1.508) = 135.53.
        ''' </summary>
        Shared Function IS2911_GetNqDrivenPiles(ByVal phiDegrees As Double) As Double
            Dim phi As Double = phiDegrees
            If phi <= 0 Then Return 0.0

            'Returns the value of n_q based on soil internal friction angle phi 
            'for driven piles.

            ' Values between 0 and 60
            Dim a3 As Double = (-1.45)
            Dim a2 As Double = 0.095
            Dim a1 As Double = 0.00012
            Dim power1 As Double = (a3 + a2 * phi + a1 * phi * phi)


            Return Math.Round(phi * Exp(power1), 2)

        End Function

        ''' <summary>
        ''' Same form as the driven fit with different coefficients. Example: phi 30 gives exponent
        ''' -1.55 + 2.76 + 0.135 = 1.345, and 30*exp(1.345) = 115.15.
        ''' </summary>
        Shared Function IS2911_GetNqBoredPiles(ByVal phiDegrees As Double) As Double
            Dim phi As Double = phiDegrees
            If phi <= 0 Then Return 0.0
            'Returns the value of n_q based on soil internal friction angle phi 
            'for bored piles.

            ' Values between 0 and 60

            Dim a3 As Double = (-1.55)
            Dim a2 As Double = 0.092
            Dim a1 As Double = 0.00015
            Dim power1 As Double = (a3 + a2 * phi + a1 * phi * phi)

            Return Math.Round(phi * Exp(power1), 2)

        End Function

        Shared Function IS2911_GetNqDrivenPilesPiecewise(ByVal phiDegrees As Double) As Double
            'Returns the value of Nq based on soil internal friction angle phi 
            ' in Degrees
            Dim phi As Double = phiDegrees
            ' NOTE THERE ARE NO UNITS USED HERE THIS FUNCTION TAKES PHI IN DEGREES AND THEN USES IT WITHOUT CONVERSIONS IN THE EXP() FUNCTION

            If phi <= 0 Then Return 0.0

            ' The bounds 25 and 35 belong to the lower branch. Example: phi 30 uses the middle
            ' branch, 30*(0.025 + 0.06)*exp(2.25) = 2.55*9.488 = 24.19, and the result is not
            ' rounded.
            If phi <= 25 Then
                Return phi * (0.02 + 0.001 * phi) * Exp(0.08 * phi)
            ElseIf phi <= 35 Then
                Return phi * (0.025 + 0.002 * phi) * Exp(0.075 * phi)
            Else
                Return phi * (0.035 + 0.003 * phi) * Exp(0.07 * phi)
            End If

        End Function

        ''' <summary>
        ''' Piecewise bored-pile curve with the same breakpoints as the driven one. Example: phi 30
        ''' gives 30*(0.02 + 0.045)*exp(2.19) = 1.95*8.935 = 17.42.
        ''' </summary>
        Shared Function IS2911_GetNqBoredPilesPiecewise(ByVal phiDegrees As Double) As Double
            Dim phi As Double = phiDegrees
            If phi <= 0 Then Return 0.0
            If phi <= 25 Then
                Return phi * (0.016 + 0.0008 * phi) * Exp(0.078 * phi)
            ElseIf phi <= 35 Then
                Return phi * (0.02 + 0.0015 * phi) * Exp(0.073 * phi)
            Else
                Return phi * (0.028 + 0.0024 * phi) * Exp(0.068 * phi)
            End If


        End Function
        'made when spreadcalculator was made
        Public Function PileCanBePlugged(ByRef HP As Helical_Pile) As Boolean
            'Check to see if bottom pile is hollow, and then if concrete filled
            'only check here for steel BM or concrete materials
            Dim NHindx As Integer = HP.Li(HP.Li.Count - 1).NonHelicalIndex
            ' The tip section is the non-helical section of the pile's last segment. Areas are
            ' scaled by ConvDX squared.
            Dim tip_Ac_and_As As Double = ModMain.NonHelicalSections(NHindx).getAbearing(HP.PileTipIsPlugged) * MOD_3D_Project.GeneralInfo.ConvDX ^ 2
            Dim tip_As_pos As Double = ModMain.NonHelicalSections(NHindx).getAbearingSoil(True) * MOD_3D_Project.GeneralInfo.ConvDX ^ 2

            ' A tip with no positive soil bearing area cannot be plugged.
            If tip_As_pos <= 0 Then
                Return False
            Else
                Dim MyCS As ConcreteSection = ModMain.NonHelicalSections(NHindx).GetConcreteSection
                ' Section type 9 qualifies only through its first steel beam's section type, which
                ' must be 1, 2 or 9. Type 7 always qualifies.
                If MyCS.Type = 9 Then
                    If MyCS.SteelBeams.Count = 0 Then Return False
                    Select Case MyCS.SteelBeams(0).SteelSection.Type
                        Case 1 : Return True
                        Case 2 : Return True
                        Case 9 : Return True
                        Case Else : Return False
                    End Select
                ElseIf MyCS.Type = 7 Then
                    Return True
                Else
                    Return False
                End If
            End If

        End Function

    End Class
End Module
