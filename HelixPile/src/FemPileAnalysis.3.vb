' Estimates a limiting borehole pressure at points along drilled alignments by evaluating
' closed-form pressure equations against layered soil, either at a boring or at a design section.
' CalculateForHYDfractureForAllLinesOnDS is the entry path: it builds one LineResult per alignment
' through SetResultPointsForLine and SetStageRes. It then runs the per-stage pressure pass, which
' calls CalculateHYDpressureDelftOnDesignSection for every point and writes results into that
' AlignmentPoint. Optional thrust and installation-stress passes follow. The class fields
' OverburdenMode, StrengthMode, FracEquation and StageIndex steer every pressure evaluation.
' Points must exist before pressures are computed, and SetMaxValues runs after each pass so that
' stage maxima include the newest values.
Partial Module FemPileAnalysis

    Partial Public Class CalculationInputs

        ''' <summary>
        ''' Returns the pressure limit at elevation X for a given boring. It works on a local copy
        ''' of the layer's soil, derives a reach zmax from ReturnRPmaxFactor, and then evaluates
        ''' PmaxFromEquation once, as a minimum over samples or as an average over samples,
        ''' according to StrengthMode. When SoilResults is supplied, it receives the soil and
        ''' stiffness values behind the result.
        ''' </summary>
        Public Function CalculateHYDpressureDelftOnBoring(ByRef cp As BoringHelpers.Boring, ByRef X As Double, ByRef ELbase As Double, ByRef ZCut As Double,
                                                          ByRef qs As Double,
                                                          ByRef W_GWT As Double, ByRef PP As ProjectInfoHelper.ProjectInfo2,
                                                          ByRef soilin As List(Of EarthPressure.SoilLayer2), ByRef Su_rate As Double,
                                                          ByVal UndraEx As Integer,
                                                          Optional SoilResults As AlignmentPoint = Nothing) As Double
            CalculateHYDpressureDelftOnBoring = 0

            'Basic Pmax by Delft's Eq at stage i-th RP
            Dim Pmax As Double = SurfaceCalculations.SVE_BASE_BORING(X, ELbase, ZCut, cp, BinaryResources.GetInt(0) <> 0, soilin, PP, Su_rate)
            ' The layer index at X decides everything below; indices under the resource threshold
            ' end the method at once with a fixed resource value.
            Dim il As Integer = cp.LayerIndexAtEL(X)
            If il < BinaryResources.GetInt(1) Then
                Return BinaryResources.GetDouble(3)
            Else
                ' A fresh SoilLayer2 is filled by CopyTo, so the in-place undrained adjustment
                ' further down targets this local object and not the entry read from soilin.
                Dim mySoil As New EarthPressure.SoilLayer2(BinaryResources.GetInt(1) <> 0)
                soilin(cp.Layers(il).SoilTypeIndex).CopyTo(mySoil, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                Dim vER As Integer = cp.Layers(il).SoilTypeIndex
                ' One soil type short-circuits to a fixed resource value, skipping reach,
                ' stiffness and equation work entirely.
                If mySoil.SoilType = BinaryResources.GetInt(2) Then Return BinaryResources.GetDouble(8)
                ' RP is the elevation of the layer at the resource index minus X; zmax scales it
                ' by the soil's factor. For example, with that layer at 10, X at 4 and a factor of
                ' 0.5, RP is 6, zmax is 3 and ZCUT2 is 7.
                Dim RP As Double = cp.Layers(BinaryResources.GetInt(0)).EL - X
                Dim zmax As Double = ReturnRPmaxFactor(mySoil) * RP
                Dim ZCUT2 As Double = X + zmax

                ' The same object is passed as source and destination, so the undrained adjustment
                ' chosen by UndraEx overwrites mySoil's own properties.
                UnitConversions.AdjustSoilForUndrainedState(UndraEx, mySoil, mySoil)

                'STAGE conditions
                Dim TF As Double = BinaryResources.GetDouble(11)
                If PP.UnitSystem > BinaryResources.GetInt(0) Then
                    TF = BinaryResources.GetDouble(17)
                End If

                'Overburden
                Dim qinf As Double = Pmax
                ' OverburdenMode 0 keeps Pmax, mode 2 caps it at Pmax*Ko, and mode 1 scales
                ' Pmax+Pmax*Ko by a resource factor. With Pmax 100 and Ko 0.5, mode 2 gives 50 and
                ' mode 1 gives the factor times 150. Any other mode leaves qinf at Pmax.
                Select Case OverburdenMode
                    Case 0
                        qinf = Pmax
                    Case 2
                        qinf = Math.Min(qinf, Pmax * cp.Layers(il).Ko)
                    Case 1
                        qinf = BinaryResources.GetDouble(17) * (Pmax + Pmax * cp.Layers(il).Ko)
                End Select

                ' DRAINED is fixed here for all equation calls. Inside DelftEquation it decides
                ' whether the friction angle is converted to radians and whether cohesion is
                ' scaled by Gw.Offset.
                Dim DRAINED As Boolean = BinaryResources.GetInt(0) <> 0
                ' E comes from the soil model at the stress Pmax. G is then formed from E and the
                ' soil's PoissonRatio and passed on as the equation's FlowZ argument.
                Dim E As Double = EarthPressure.SoilModel_ReturnE(mySoil, Pmax, BinaryResources.GetInt(1) <> 0)
                Dim G As Double = E / (BinaryResources.GetDouble(11) * (BinaryResources.GetDouble(9) + mySoil.PoissonRatio))

                ' SoilResults is filled with the state at X before any strength mode runs, so even
                ' the early exit on Pmax below leaves these fields set. Radius holds Pmax,
                ' Diameter holds Pmax*Ko and Utilization holds ZCut.
                If SoilResults IsNot Nothing Then
                    SoilResults.SoilIndex = vER
                    SoilResults.Elevation = zmax
                    SoilResults.FrictionRatio = mySoil.FrictionAngle
                    SoilResults.Shear = mySoil.Cohesion
                    SoilResults.Energy = E
                    SoilResults.Gravity = G
                    SoilResults.Radius = Pmax
                    SoilResults.Diameter = Pmax * cp.Layers(il).Ko
                    SoilResults.Utilization = ZCut
                    If Pmax = BinaryResources.GetDouble(8) Then Return BinaryResources.GetDouble(8)
                End If

                ' The same Pmax test repeats for calls made without SoilResults, so both kinds of
                ' call return the same value here.
                If Pmax = BinaryResources.GetDouble(8) Then Return BinaryResources.GetDouble(8)
                'Select case strength mode
                Select Case StrengthMode
                    Case 0
                        Dim PM As Double
                        ' W_GWT fills the const_sand_internal slot and ZCut fills the Zpmax slot
                        ' of PmaxFromEquation; zmax goes in as Rp.
                        PM = PmaxFromEquation(mySoil, qinf, PP, G, DRAINED, W_GWT, zmax, ZCut, FracEquation)
                        If SoilResults IsNot Nothing Then SoilResults.Pressure = PM
                        Return PM
                    Case 2
                        ' PMIN starts at a resource value and only decreases. SoilResults is
                        ' rewritten only when a sample lowers it, so the stored soil data describe
                        ' the governing sample.
                        Dim PMIN As Double = BinaryResources.GetDouble(308)

                        ' A floating-point For loop over elevations. If ZCUT2 lies on the side of
                        ' X opposite to the step direction, the body never runs and the starting
                        ' PMIN is returned.
                        For ZC As Double = X To ZCUT2 Step TF
                            'Define soil for sub stress analysis
                            il = cp.LayerIndexAtEL(ZC)
                            Dim adatta As New EarthPressure.SoilLayer2(BinaryResources.GetInt(1) <> 0)
                            soilin(cp.Layers(il).SoilTypeIndex).CopyTo(adatta, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            UnitConversions.AdjustSoilForUndrainedState(UndraEx, adatta, adatta)

                            'Define VERTICAL PRESSURE for stress analysis
                            Dim WC As Double = Math.Max((ELbase - ZC), BinaryResources.GetDouble(8)) * Su_rate * PP.Gap
                            Dim Y_BC As Double = SurfaceCalculations.SVE_BASE_BORING(ZC, ELbase, WC, cp, BinaryResources.GetInt(0) <> 0, soilin, PP, Su_rate)

                            ' E is recomputed at the sample's own vertical stress Y_BC, so
                            ' stiffness follows depth, while qinf, zmax and ZCut stay fixed from
                            ' the evaluation at X.
                            E = EarthPressure.SoilModel_ReturnE(adatta, Y_BC, BinaryResources.GetInt(1) <> 0)
                            G = E / (BinaryResources.GetDouble(11) * (BinaryResources.GetDouble(9) + mySoil.PoissonRatio))

                            Dim Pmax2 As Double
                            Pmax2 = PmaxFromEquation(adatta, qinf, PP, G, DRAINED, W_GWT, zmax, ZCut, FracEquation)

                            If Pmax2 < PMIN Then
                                If SoilResults IsNot Nothing Then
                                    SoilResults.SoilIndex = cp.Layers(il).SoilTypeIndex
                                    SoilResults.Elevation = zmax
                                    SoilResults.FrictionRatio = adatta.FrictionAngle
                                    SoilResults.Shear = adatta.Cohesion
                                    SoilResults.Energy = E
                                    SoilResults.Gravity = G
                                    SoilResults.Pressure = Pmax2
                                End If
                            End If
                            ' Min runs after the SoilResults update, so a tie with the current
                            ' minimum keeps the earlier sample's soil data.
                            PMIN = Math.Min(PMIN, Pmax2)
                        Next
                        Return PMIN
                    Case 1
                        ' Five parallel lists gather one entry per sample: pressure, friction
                        ' angle, E, G and cohesion. They are averaged after the loop.
                        Dim PMOLD As List(Of Double) = New List(Of Double)
                        Dim GM As List(Of Double) = New List(Of Double)
                        Dim EE As List(Of Double) = New List(Of Double)
                        Dim FP As List(Of Double) = New List(Of Double)
                        Dim CC As List(Of Double) = New List(Of Double)

                        For ZC As Double = X To ZCUT2 Step TF
                            'Define soil for sub stress analysis
                            il = cp.LayerIndexAtEL(ZC)
                            Dim adatta As New EarthPressure.SoilLayer2(BinaryResources.GetInt(1) <> 0)
                            soilin(cp.Layers(il).SoilTypeIndex).CopyTo(adatta, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            UnitConversions.AdjustSoilForUndrainedState(UndraEx, adatta, adatta)

                            'Define VERTICAL PRESSURE for stress analysis
                            Dim WC As Double = Math.Max((ELbase - ZC), BinaryResources.GetDouble(8)) * Su_rate * PP.Gap
                            Dim Y_BC As Double = SurfaceCalculations.SVE_BASE_BORING(ZC, ELbase, WC, cp, BinaryResources.GetInt(0) <> 0, soilin, PP, Su_rate)

                            E = EarthPressure.SoilModel_ReturnE(adatta, Y_BC, BinaryResources.GetInt(1) <> 0)
                            G = E / (BinaryResources.GetDouble(11) * (BinaryResources.GetDouble(9) + mySoil.PoissonRatio))
                            FP.Add(G)
                            EE.Add(E)
                            GM.Add(adatta.FrictionAngle)
                            CC.Add(adatta.Cohesion)

                            Dim Pmax2 As Double
                            Pmax2 = PmaxFromEquation(adatta, qinf, PP, G, DRAINED, W_GWT, zmax, ZCut, FracEquation)
                            PMOLD.Add(Pmax2)
                        Next
                        ' The returned value is the plain average of the sampled pressures.
                        ' SoilIndex and the base-state fields written earlier stay unchanged in
                        ' this mode.
                        Dim Pmax2m As Double = GeometryHelpers.List_FindAverage(PMOLD)
                        If SoilResults IsNot Nothing Then
                            SoilResults.Energy = GeometryHelpers.List_FindAverage(EE)
                            SoilResults.Gravity = GeometryHelpers.List_FindAverage(FP)
                            SoilResults.FrictionRatio = GeometryHelpers.List_FindAverage(GM)
                            SoilResults.Shear = GeometryHelpers.List_FindAverage(CC)
                            ' In this mode Elevation receives the averaged pressure, and Pressure
                            ' is not written.
                            SoilResults.Elevation = Pmax2m
                        End If
                        Return Pmax2m

                    Case Else
                        Return 0
                End Select

            End If

        End Function


        ''' <summary>
        ''' Design-section counterpart of the boring method. The boring is taken from geometry at X,
        ''' vertical stress comes from geometry.SVE_DS, and the layer, reach and sampling all start
        ''' at ELbase. The undrained setting comes from stage NA, and Su_Factor takes the equation
        ''' slot that W_GWT uses in the boring method. It also stores a quick three-dimensional
        ''' result in SoilResults.INST.Ratio.
        ''' </summary>
        Public Function CalculateHYDpressureDelftOnDesignSection(ByRef X As Double, ByRef ELbase As Double,
                                                                 ByRef geometry As SummaryTableBuilder.DesignSection,
                                                                 ByRef NA As Integer, ByRef Su_Factor As Double,
                                                                 ByRef PP As ProjectInfoHelper.ProjectInfo2,
                                                                 ByRef myClaysin As List(Of EarthPressure.SoilLayer2),
                                                                 ByRef MySlabs As CountryLookup.ProjectModel,
                                                                 ByRef MyOptionsCalc As SoilCodeDefaults.SoilCodeSet,
                                                                 Optional SoilResults As AlignmentPoint = Nothing) As Double

            CalculateHYDpressureDelftOnDesignSection = 0

            ' The boring is resolved from the design section at X for stage NA, using the
            ' project's borings.
            Dim cp As BoringHelpers.Boring = geometry.BoringAtX(X, NA, myClaysin, MySlabs.Borings, MySlabs, BinaryResources.GetInt(0) <> 0)
            'Basic Pmax by Delft's Eq at stage i-th RP

            Dim stressadd As Double = BinaryResources.GetDouble(8)
            ' stressadd starts at a resource value and goes to SVE_DS with the other inputs.
            ' Afterwards it serves as Utilization and as the Zpmax argument of every equation call
            ' in this method.
            Dim Pmax As Double = geometry.SVE_DS(NA, X, ELbase, cp, BinaryResources.GetInt(0) <> 0, myClaysin, geometry, BinaryResources.GetInt(1) <> 0, MyOptionsCalc, BinaryResources.GetInt(1) <> 0, MySlabs.Slabs, MySlabs, stressadd)
            ' Unlike the boring method, the layer is looked up at ELbase, not at X.
            Dim il As Integer = cp.LayerIndexAtEL(ELbase)
            If il < BinaryResources.GetInt(1) Then
                Return BinaryResources.GetDouble(3)
            Else
                Dim mySoil As New EarthPressure.SoilLayer2(BinaryResources.GetInt(1) <> 0)
                Dim vER As Integer = cp.Layers(il).SoilTypeIndex
                myClaysin(cp.Layers(il).SoilTypeIndex).CopyTo(mySoil, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                If mySoil.SoilType = BinaryResources.GetInt(2) Then Return BinaryResources.GetDouble(8)
                ' Reach is measured from ELbase, so ZCUT2 = ELbase + zmax bounds the sampling
                ' loops below.
                Dim RP As Double = cp.Layers(BinaryResources.GetInt(0)).EL - ELbase
                Dim zmax As Double = ReturnRPmaxFactor(mySoil) * RP
                Dim ZCUT2 As Double = ELbase + zmax

                ' The undrained setting is read per stage, from stage NA of the wall at the
                ' resource index, and is reused for every sampled soil.
                Dim UndraAnalysis As Integer = geometry.Walls(BinaryResources.GetInt(1)).Stages(NA).UndrainedAnalysis
                UnitConversions.AdjustSoilForUndrainedState(UndraAnalysis, mySoil, mySoil)

                'STAGE conditions
                Dim TF As Double = BinaryResources.GetDouble(11)
                If PP.UnitSystem > BinaryResources.GetInt(0) Then
                    TF = BinaryResources.GetDouble(17)
                End If

                'Overburden
                Dim qinf As Double = Pmax
                Select Case OverburdenMode
                    Case 0
                        qinf = Pmax
                    Case 2
                        qinf = Math.Min(qinf, Pmax * cp.Layers(il).Ko)
                    Case 1
                        qinf = BinaryResources.GetDouble(17) * (Pmax + Pmax * cp.Layers(il).Ko)
                End Select

                Dim DRAINED As Boolean = BinaryResources.GetInt(0) <> 0
                Dim E As Double = EarthPressure.SoilModel_ReturnE(mySoil, Pmax, BinaryResources.GetInt(1) <> 0)
                Dim G As Double = E / (BinaryResources.GetDouble(11) * (BinaryResources.GetDouble(9) + mySoil.PoissonRatio))

                If SoilResults IsNot Nothing Then
                    SoilResults.SoilIndex = vER
                    SoilResults.Elevation = zmax
                    SoilResults.FrictionRatio = mySoil.FrictionAngle
                    SoilResults.Shear = mySoil.Cohesion
                    SoilResults.Energy = E
                    SoilResults.Gravity = G
                    SoilResults.Radius = Pmax
                    SoilResults.Diameter = Pmax * cp.Layers(il).Ko
                    SoilResults.Utilization = stressadd

                    ' This exit uses <=, so a Pmax at or below the resource value stops the method
                    ' before the quick three-dimensional calculation.
                    If Pmax <= BinaryResources.GetDouble(8) Then Return BinaryResources.GetDouble(8)

                    ' quickFlag is a local handed to Calculate_SZ3D_AtPointQuick. Its result goes
                    ' only into SoilResults.INST.Ratio and does not affect the returned pressure.
                    Dim quickFlag As Double = BinaryResources.GetDouble(8)
                    SoilResults.INST.Ratio = SummaryTableBuilder.Calculate_SZ3D_AtPointQuick(NA, X, SoilResults.Position.Y, ELbase, MySlabs.Sleeves(vER).PoissonRatio,
                                                                                             geometry, MyOptionsCalc, quickFlag, BinaryResources.GetInt(1) <> 0, MySlabs)
                End If

                'Select case strength mode
                Select Case StrengthMode
                    ' Su_Factor occupies the const_sand_internal slot. When called from the stage
                    ' pass, that slot holds the point's Eccentricity.
                    Case 0
                        Dim PM As Double
                        PM = PmaxFromEquation(mySoil, qinf, PP, G, DRAINED, Su_Factor, zmax, stressadd, FracEquation)
                        If SoilResults IsNot Nothing Then SoilResults.Pressure = PM
                        Return PM
                    Case 2
                        Dim PMIN As Double = BinaryResources.GetDouble(308)

                        ' This mode fills the base-state fields first, so they stay meaningful
                        ' when no sample falls below the starting PMIN.
                        If SoilResults IsNot Nothing Then
                            SoilResults.SoilIndex = vER
                            SoilResults.Elevation = zmax
                            SoilResults.FrictionRatio = mySoil.FrictionAngle
                            SoilResults.Shear = mySoil.Cohesion
                            SoilResults.Energy = E
                            SoilResults.Gravity = G
                        End If


                        ' Samples run from ELbase to ZCUT2 in steps of TF, with the soil re-read
                        ' at each sample elevation.
                        For ZC As Double = ELbase To ZCUT2 Step TF
                            'Define soil for sub stress analysis
                            il = cp.LayerIndexAtEL(ZC)
                            Dim adatta As New EarthPressure.SoilLayer2(BinaryResources.GetInt(1) <> 0)
                            myClaysin(cp.Layers(il).SoilTypeIndex).CopyTo(adatta, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            UnitConversions.AdjustSoilForUndrainedState(UndraAnalysis, adatta, adatta)

                            'Define VERTICAL PRESSURE for stress analysis
                            Dim stressadd_inner As Double = BinaryResources.GetDouble(8)
                            ' Each sample gets its own stressadd_inner from SVE_DS. Only Y_BC
                            ' feeds E, while the equation below still receives the outer
                            ' stressadd.
                            Dim Y_BC As Double = geometry.SVE_DS(NA, X, ZC, cp, BinaryResources.GetInt(0) <> 0, myClaysin, geometry, BinaryResources.GetInt(1) <> 0, MyOptionsCalc, BinaryResources.GetInt(1) <> 0, MySlabs.Slabs, MySlabs, stressadd_inner)

                            E = EarthPressure.SoilModel_ReturnE(adatta, Y_BC, BinaryResources.GetInt(1) <> 0)
                            G = E / (BinaryResources.GetDouble(11) * (BinaryResources.GetDouble(9) + mySoil.PoissonRatio))

                            Dim Pmax2 As Double
                            Pmax2 = PmaxFromEquation(adatta, qinf, PP, G,
                                    DRAINED, Su_Factor, zmax,
                                    stressadd, FracEquation)

                            If Pmax2 < PMIN Then
                                If SoilResults IsNot Nothing Then
                                    SoilResults.SoilIndex = cp.Layers(il).SoilTypeIndex
                                    SoilResults.Elevation = zmax
                                    SoilResults.FrictionRatio = adatta.FrictionAngle
                                    SoilResults.Shear = adatta.Cohesion
                                    SoilResults.Energy = E
                                    SoilResults.Gravity = G
                                    SoilResults.Pressure = Pmax2
                                End If
                            End If
                            PMIN = Math.Min(PMIN, Pmax2)
                        Next
                        Return PMIN
                    Case 1
                        Dim PMOLD As List(Of Double) = New List(Of Double)
                        Dim GM As List(Of Double) = New List(Of Double)
                        Dim EE As List(Of Double) = New List(Of Double)
                        Dim FP As List(Of Double) = New List(Of Double)
                        Dim CC As List(Of Double) = New List(Of Double)

                        For ZC As Double = ELbase To ZCUT2 Step TF
                            'Define soil for sub stress analysis
                            il = cp.LayerIndexAtEL(ZC)
                            Dim adatta As New EarthPressure.SoilLayer2(BinaryResources.GetInt(1) <> 0)
                            myClaysin(cp.Layers(il).SoilTypeIndex).CopyTo(adatta, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            UnitConversions.AdjustSoilForUndrainedState(UndraAnalysis, adatta, adatta)

                            'Define VERTICAL PRESSURE for stress analysis
                            Dim stressadd_inner As Double = BinaryResources.GetDouble(8)
                            Dim Y_BC As Double = geometry.SVE_DS(NA, X, ZC, cp, BinaryResources.GetInt(0) <> 0, myClaysin, geometry, BinaryResources.GetInt(1) <> 0, MyOptionsCalc, BinaryResources.GetInt(1) <> 0, MySlabs.Slabs, MySlabs, stressadd_inner)

                            E = EarthPressure.SoilModel_ReturnE(adatta, Y_BC, BinaryResources.GetInt(1) <> 0)
                            ' E and G are appended before the pressure, so all five lists keep the
                            ' same length and order for averaging.
                            EE.Add(E)
                            G = E / (BinaryResources.GetDouble(11) * (BinaryResources.GetDouble(9) + mySoil.PoissonRatio))
                            FP.Add(G)
                            GM.Add(adatta.FrictionAngle)
                            CC.Add(adatta.Cohesion)

                            Dim Pmax2 As Double
                            Pmax2 = PmaxFromEquation(adatta, qinf, PP, G,
                                    DRAINED, Su_Factor, zmax,
                                    stressadd, FracEquation)
                            PMOLD.Add(Pmax2)
                        Next
                        ' The sampled pressures are averaged; the per-sample soil values are
                        ' averaged the same way into SoilResults.
                        Dim Pmax2m As Double = GeometryHelpers.List_FindAverage(PMOLD)
                        If SoilResults IsNot Nothing Then
                            SoilResults.Energy = GeometryHelpers.List_FindAverage(EE)
                            SoilResults.Gravity = GeometryHelpers.List_FindAverage(FP)
                            SoilResults.FrictionRatio = GeometryHelpers.List_FindAverage(GM)
                            SoilResults.Shear = GeometryHelpers.List_FindAverage(CC)
                            SoilResults.Elevation = Pmax2m
                        End If
                        Return Pmax2m

                    Case Else
                        Return 0
                End Select

            End If

        End Function

        ''' <summary>
        ''' Returns the factor that turns RP into the reach zmax. A factor of 0 makes ZCUT2 equal to
        ''' the start elevation, so each sampling loop runs exactly once.
        ''' </summary>
        Public Function ReturnRPmaxFactor(ByRef S As EarthPressure.SoilLayer2) As Double
            ' With StageIndex 0 the soil type picks the factor: types 0 and 3 share the sand
            ' value, 1 uses clays, 2 silts, 4 the intermediate value, 5 a resource constant, and
            ' others 0. Case 0 is tested first, so the resource-valued case applies only when its
            ' value differs from 0.
            Select Case StageIndex
                Case 0
                    Select Case S.SoilType
                        Case 0
                            Return RpFactorSands
                        Case 1
                            Return RpFactorClays
                        Case 2
                            Return RpFactorSilts
                        Case 3
                            Return RpFactorSands
                        Case 4
                            Return RpFactorIntermediateGEO
                        Case 5
                            Return BinaryResources.GetDouble(17)
                        Case Else
                            Return 0
                    End Select

                Case BinaryResources.GetInt(0)
                    Return AllowableFraction
                Case Else
                    Return BinaryResources.GetDouble(17)

            End Select

        End Function

        ''' <summary>
        ''' Dispatches on EquationNumber. The value 0 uses DelftEquation alone; the resource-valued
        ''' case takes the largest of DelftEquation, DelftEquationPmax2 and a linear bound. Any
        ''' other number returns 0. For example, with P1 120, P2 90 and P3 110 the result is 120.
        ''' </summary>
        Public Function PmaxFromEquation(ByRef S As EarthPressure.SoilLayer2, ByRef qh As Double,
                                         ByRef Gw As ProjectInfoHelper.ProjectInfo2,
                                         ByRef FlowZ As Double, ByRef Draine As Boolean, ByRef const_sand_internal As Double,
                                         ByRef Rp As Double, ByRef Zpmax As Double, ByRef EquationNumber As Integer) As Double
            PmaxFromEquation = 0

            Select Case EquationNumber
                Case 0
                    PmaxFromEquation = DelftEquation(S, qh, Gw, FlowZ, Draine, const_sand_internal, Rp, Zpmax)
                Case BinaryResources.GetInt(0)
                    Dim P1 As Double = DelftEquation(S, qh, Gw, FlowZ, Draine, const_sand_internal, Rp, Zpmax)
                    Dim P2 As Double = DelftEquationPmax2(S, qh, Gw, FlowZ, Draine, const_sand_internal, Rp, Zpmax)
                    ' P3 adds Zpmax, qh and cohesion scaled by Gw.Offset, a lower envelope
                    ' independent of stiffness and reach.
                    Dim P3 As Double = Zpmax + qh + S.Cohesion * Gw.Offset
                    PmaxFromEquation = Math.Max(P1, P2)
                    PmaxFromEquation = Math.Max(PmaxFromEquation, P3)
            End Select

        End Function

        ''' <summary>
        ''' Evaluates Zpmax + B1*B2 - Cy*cot(phi), floored at a resource value. B1 combines qh with
        ''' cohesion terms, and B2 raises a sum built from the const_sand_internal/Rp ratio and the
        ''' stress-to-FlowZ ratio to a negative power set by sin(phi). Callers pass G as FlowZ and
        ''' zmax as Rp.
        ''' </summary>
        Public Function DelftEquation(ByRef S As EarthPressure.SoilLayer2, ByRef qh As Double,
                                      ByRef Gw As ProjectInfoHelper.ProjectInfo2,
                                      ByRef FlowZ As Double, ByRef Draine As Boolean, ByRef const_sand_internal As Double,
                                      ByRef Rp As Double,
                                      ByRef Zpmax As Double) As Double
            Dim FIeff As Double = S.FrictionAngle
            Dim Cy As Double = S.Cohesion
            ' Only when Draine is set are the angle converted from degrees to radians and the
            ' cohesion scaled by Gw.Offset. Otherwise FrictionAngle goes to Sin and Cos unchanged.
            If Draine Then
                FIeff = GeometryHelpers.ToRadians(FIeff)
                Cy = Cy * Gw.Offset
            End If
            Dim B1 As Double = qh * (BinaryResources.GetDouble(9) + Math.Sin(FIeff)) + Cy * Math.Cos(FIeff) + Cy * GeometryHelpers.cot(FIeff) 'P
            Dim B2 As Double = (((const_sand_internal / Rp) ^ BinaryResources.GetDouble(11) + (qh * Math.Sin(FIeff) + Cy * Math.Cos(FIeff)) / FlowZ) ^ (-Math.Sin(FIeff) / (BinaryResources.GetDouble(9) + Math.Sin(FIeff))))

            Return Math.Max(Zpmax + B1 * B2 - Cy * GeometryHelpers.cot(FIeff), BinaryResources.GetDouble(8))
        End Function

        ''' <summary>
        ''' Same form as DelftEquation with every cohesion term removed. The angle is still
        ''' converted only when Draine is set, and the result has the same floor.
        ''' </summary>
        Public Function DelftEquationPmax2(ByRef S As EarthPressure.SoilLayer2, ByRef qh As Double,
                                           ByRef Gw As ProjectInfoHelper.ProjectInfo2,
                                           ByRef FlowZ As Double, ByRef Draine As Boolean, ByRef const_sand_internal As Double,
                                           ByRef Rp As Double,
                                           ByRef Zpmax As Double) As Double
            Dim FIeff As Double = S.FrictionAngle
            If Draine Then
                FIeff = GeometryHelpers.ToRadians(FIeff)
            End If
            Dim B1 As Double = qh * (BinaryResources.GetDouble(9) + Math.Sin(FIeff))  'P

            Dim B2 As Double = (((const_sand_internal / Rp) ^ BinaryResources.GetDouble(11) + (qh * Math.Sin(FIeff)) / FlowZ) ^ (-Math.Sin(FIeff) / (BinaryResources.GetDouble(9) + Math.Sin(FIeff))))

            Return Math.Max(Zpmax + B1 * B2, BinaryResources.GetDouble(8))
        End Function

        ''' <summary>
        ''' Builds a LineResult for one alignment. It refreshes stations, generates the point path,
        ''' and works out the influence values DECinfl and DECinfl_out from the pipe and drilling
        ''' diameters. Then it adds a StageResult either for the single stage named in HYDsettings
        ''' or for every active stage of the section.
        ''' </summary>
        Public Function SetResultPointsForLine(ByRef a1 As AlignmentModule.Alignment, ByRef MyCrossing As SummaryTableBuilder.DesignSection) As LineResult
            a1.SetStationXatPoints()
            SetResultPointsForLine = New LineResult

            Dim myPTS2 As List(Of SlabReinforcement.SlabPoint) = New List(Of SlabReinforcement.SlabPoint)
            ' The list created just above is replaced by the generated path. BoreholeFactor is
            ' passed through to the point generator.
            myPTS2 = a1.GenerateFullPathPointListWithElevations(BinaryResources.GetDouble(8), BoreholeFactor, BinaryResources.GetInt(0) <> 0)

            ' When a page entry matches the alignment's UtilitySectionTag, its section diameter
            ' overwrites a1.DiameterDX, which changes the alignment itself.
            Dim myTNL As PageCache.Entry = PageCache.Entry.ReturnFromTag(CountryLookup.Project3D.PageEntries, a1.UtilitySectionTag)
            If myTNL IsNot Nothing Then a1.DiameterDX = myTNL.Section.D
            Dim DECinfl As Double = a1.DiameterDX * BinaryResources.GetDouble(17) * MyCrossing.ProjectInfo.Span
            Dim DECinfl_out As Double = BinaryResources.GetDouble(3)
            If myTNL IsNot Nothing Then DECinfl = myTNL.Section.D * BinaryResources.GetDouble(17) * MyCrossing.ProjectInfo.Span
            ' A drilling diameter above the resource value shifts roles: DECinfl_out keeps the
            ' pipe-based value and DECinfl takes the drilling-based one. For example, with D 0.5
            ' and drilling 0.8, DECinfl_out comes from 0.5 and DECinfl from 0.8.
            If a1.DiameterDXdrilling > BinaryResources.GetDouble(8) Then
                DECinfl_out = DECinfl
                DECinfl = a1.DiameterDXdrilling * BinaryResources.GetDouble(17) * MyCrossing.ProjectInfo.Span
            End If

            ' A StageToPerform at or above the threshold restricts work to that one stage, and
            ' only if StageManager reports it active. Otherwise every stage up to
            ' GetNumberOfStages is tried.
            If a1.HYDsettings.StageToPerform >= BinaryResources.GetInt(1) Then
                Dim RESFWL As New StageResult
                Dim Nocalc As Integer = a1.HYDsettings.StageToPerform
                If a1.StageManager.IsActive(Nocalc) Then
                    RESFWL = SetStageRes(Nocalc, myPTS2, DECinfl, DECinfl_out)
                    SetResultPointsForLine.RES.Add(RESFWL)
                End If
            Else
                For kacc As Integer = BinaryResources.GetInt(1) To MyCrossing.GetNumberOfStages() Step BinaryResources.GetInt(0)
                    If a1.StageManager.IsActive(kacc) Then
                        Dim RESFWL As New StageResult
                        RESFWL = SetStageRes(kacc, myPTS2, DECinfl, DECinfl_out)
                        SetResultPointsForLine.RES.Add(RESFWL)
                    End If
                Next
            End If

        End Function
        ''' <summary>
        ''' Turns path points into a StageResult for stage kacc. Each AlignmentPoint gets a cloned
        ''' position, a cumulative plan distance as Depth, and the influence values. Each point's
        ''' INST.Yield gets an XZ angle to its neighbour before temperatures are set. An empty point
        ''' list returns Nothing.
        ''' </summary>
        Public Function SetStageRes(ByRef kacc As Integer,
                                ByRef myPTS As List(Of SlabReinforcement.SlabPoint),
                                Optional ByVal DECinfl As Double = -1, Optional ByVal DECinfl_out As Double = -1) As StageResult
            Dim RES2 As New StageResult
            Dim MyStationsX As List(Of Double) = New List(Of Double)

            Dim NumPtsOnLine As Integer = myPTS.Count
            If NumPtsOnLine = 0 Then
                Return Nothing
            Else
                ' Depth accumulates plan distance between consecutive points. Points at plan
                ' (0,0), (3,4) and (6,8) give the start value, then start+5, then start+10.
                MyStationsX.Add(BinaryResources.GetDouble(8))
                For i1 As Integer = BinaryResources.GetInt(0) To myPTS.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    MyStationsX.Add(MyStationsX(i1 - BinaryResources.GetInt(0)) + GeometryHelpers.Node_DistancePlan(myPTS(i1 - BinaryResources.GetInt(0)), myPTS(i1)))
                Next
            End If

            RES2.MyN = kacc
            Dim kk2 As Integer = -1
            For Each Pi As SlabReinforcement.SlabPoint In myPTS
                Dim PP As New AlignmentPoint
                PP.Position = Pi.Clone
                kk2 = kk2 + BinaryResources.GetInt(0)
                PP.Depth = MyStationsX(kk2)
                RES2.Points.Add(PP)
            Next

            ' Eccentricity and Mass first both take DECinfl. When DECinfl_out is also above the
            ' resource value, Mass is overwritten, so Eccentricity carries the drilling value and
            ' Mass the pipe value.
            If DECinfl > BinaryResources.GetDouble(8) Then
                For Each Pi As AlignmentPoint In RES2.Points
                    Pi.Eccentricity = DECinfl
                    Pi.Mass = DECinfl
                Next
            End If

            If DECinfl_out > BinaryResources.GetDouble(8) Then
                For Each Pi As AlignmentPoint In RES2.Points
                    Pi.Mass = DECinfl_out
                Next
            End If

            ' The first point's Yield comes from the first two positions; each later point takes
            ' the angle from its predecessor to itself.
            If myPTS.Count > BinaryResources.GetInt(0) Then
                RES2.Points(BinaryResources.GetInt(1)).INST.Yield = GeometryHelpers.FindAngleFromXZ(RES2.Points(BinaryResources.GetInt(1)).Position, RES2.Points(BinaryResources.GetInt(0)).Position)
                For j1 As Integer = BinaryResources.GetInt(0) To RES2.Points.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    RES2.Points(j1).INST.Yield = GeometryHelpers.FindAngleFromXZ(RES2.Points(j1 - BinaryResources.GetInt(0)).Position, RES2.Points(j1).Position)
                Next
            End If

            SetResTemperatures(RES2)
            Return RES2
        End Function
        ''' <summary>
        ''' Runs the pressure calculation for every point of one stage, writing results into each
        ''' AlignmentPoint, and then calls SetPallowFrac for the stage. The returned pressure is
        ''' discarded; outcomes live in the point fields.
        ''' </summary>
        Public Sub CalculateForHYDfractureStageResult(ByRef thisRES As StageResult, ByRef MyLine As AlignmentModule.Alignment, ByRef geometry As SummaryTableBuilder.DesignSection, ByRef MySlabs As CountryLookup.ProjectModel, ByRef Claysin As List(Of EarthPressure.SoilLayer2))

            Dim Claysin2 As List(Of EarthPressure.SoilLayer2) = New List(Of EarthPressure.SoilLayer2)
            ' Soils are copied once per stage by CopyArray, and the copy is what every point
            ' calculation receives.
            EarthPressure.SoilLayer2.CopyArray(Claysin, Claysin2, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(0) <> 0)
            ' MyN is raised to at least the resource minimum before it selects the code set and
            ' the stage.
            thisRES.MyN = Math.Max(thisRES.MyN, BinaryResources.GetInt(1))

            For Each hI As AlignmentPoint In thisRES.Points

                ' A fresh SoilCodeSet is filled for the stage at each point, so no point sees
                ' settings left over from another.
                Dim CSR As New SoilCodeDefaults.SoilCodeSet()
                geometry.Return_TempUserCode(thisRES.MyN, CSR)

                ' The point's Z is used as ELbase, and its Eccentricity becomes Su_Factor. That
                ' value was set from DECinfl in SetStageRes.
                CalculateHYDpressureDelftOnDesignSection(hI.Position.X, hI.Position.Z, geometry, thisRES.MyN, hI.Eccentricity, geometry.ProjectInfo, Claysin2, MySlabs, CSR,
                                                         hI)
            Next
            SetPallowFrac(thisRES)
        End Sub
        ''' <summary>
        ''' Processes each stage of one line in order: pressures, then drilling-fluid and
        ''' minimum-pressure routines for the first active stage, then settlement, then SetMaxValues
        ''' last, so the maxima cover every value written before.
        ''' </summary>
        Public Sub CalculateForHYDfractureStageResultHolder(ByRef thisRES2 As LineResult, ByRef MyLine As AlignmentModule.Alignment,
                                                            ByRef geometry As SummaryTableBuilder.DesignSection,
                                                            ByRef MySlabs As CountryLookup.ProjectModel, ByRef Claysin As List(Of EarthPressure.SoilLayer2))

            Dim FIRSTK As Integer = MyLine.ReturnFirstActiveStage(geometry.GetNumberOfStages())

            For Each resHOLDER2 As StageResult In thisRES2.RES

                CalculateForHYDfractureStageResult(resHOLDER2, MyLine, geometry, MySlabs, Claysin)

                ' Both drilling routines run only for the stage whose MyN equals FIRSTK, subject
                ' also to the comparison of FIRSTK with the resource threshold. Fluid pressure
                ' receives the first water height times ProjectInfo.Gap.
                If resHOLDER2.MyN = FIRSTK And If(FIRSTK < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) Then
                    CalculateDrillFluidPressure(resHOLDER2, MyLine, geometry.ProjectInfo, geometry.Water(BinaryResources.GetInt(1)).Height * geometry.ProjectInfo.Gap)
                    CalculateMinDrillingPressures(resHOLDER2, geometry.ProjectInfo, MyLine)
                End If

                PerformSettlement2D(resHOLDER2, geometry, Claysin, MySlabs, MyLine)

                resHOLDER2.SetMaxValues()
            Next
        End Sub
        ''' <summary>
        ''' Top-level driver for a design section. It rebuilds ViewSections from the alignments that
        ''' request the analysis, optionally adds FE results, and runs the per-stage pressure pass.
        ''' After that come the thrust and installation-stress passes gated by ThrustCalcMode and
        ''' InstallationStressCalculation, each ending with SetMaxValues.
        ''' </summary>
        Public Sub CalculateForHYDfractureForAllLinesOnDS(ByRef geometry As SummaryTableBuilder.DesignSection,
                                                          ByRef Claysin As List(Of EarthPressure.SoilLayer2),
                                                          ByRef MySlabs As CountryLookup.ProjectModel,
                                                          ByRef UndraEx As Integer)

            ' ViewSections is reset before the empty checks, so an early return still leaves an
            ' empty list rather than stale results.
            geometry.ViewSections = New List(Of LineResult)

            If geometry.ViewLayers Is Nothing Then Return
            If geometry.ViewLayers.Count = 0 Then Return

            For ji As Integer = BinaryResources.GetInt(1) To geometry.ViewLayers.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                Dim PP As AlignmentModule.Alignment = geometry.ViewLayers(ji)
                If PP.HYDsettings.PerformHYDanalysis Then
                    Dim mW As LineResult = SetResultPointsForLine(PP, geometry)
                    ' ResultIndex records the alignment's position in ViewLayers; the later passes
                    ' use it to find the alignment for each LineResult.
                    mW.ResultIndex = ji
                    mW.ItemName = geometry.ViewLayers(ji).Name
                    geometry.ViewSections.Add(mW)
                End If
            Next

            ' FE results are attached before the pressure pass, so that pass and the passes after
            ' it run on lines that already carry them.
            If geometry.UseFE() Then SetFEM2D_HDDresults(geometry.ViewSections, geometry, UndraEx)

            For Each res2 As LineResult In geometry.ViewSections
                CalculateForHYDfractureStageResultHolder(res2, geometry.ViewLayers(res2.ResultIndex), geometry, MySlabs, Claysin)
            Next

            ' The thrust pass shares one soil copy, one reset SoilCodeSet FDS and one thrustIndex
            ' across all lines and stages, passing them into CalculateThrustsForDS.
            If ThrustCalcMode > BinaryResources.GetInt(1) Then
                Dim Claysin2 As List(Of EarthPressure.SoilLayer2) = New List(Of EarthPressure.SoilLayer2)
                EarthPressure.SoilLayer2.CopyArray(Claysin, Claysin2, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(0) <> 0)
                Dim thrustIndex As Integer = BinaryResources.GetInt(1)
                Dim FDS As New SoilCodeDefaults.SoilCodeSet
                SoilCodeDefaults.Reset_SoilCode(FDS)

                For Each res2 As LineResult In geometry.ViewSections
                    Dim n2 As AlignmentModule.Alignment = geometry.ViewLayers(res2.ResultIndex)
                    Dim FIRSTK As Integer = n2.ReturnFirstActiveStage(geometry.GetNumberOfStages())
                    For Each cd As StageResult In res2.RES

                        CalculateThrustsForDS(geometry, cd.MyN, Claysin2, MySlabs, cd, FDS, thrustIndex, n2)

                        Dim MDministart As Boolean = (If(n2.HYDsettings.StartsFromMinX, 1, 0) = BinaryResources.GetInt(1))

                        If PipeWeightMethod > BinaryResources.GetInt(1) Then SetPipeWeightAndUpliftsEtc(cd, n2, MySlabs)
                        ' Push and pull thrust is computed only for the first active stage under
                        ' the same condition used for the drilling routines, with the start side
                        ' taken from StartsFromMinX.
                        If cd.MyN = FIRSTK And If(FIRSTK < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) Then CalculatePushPullThrust(cd, MySlabs.GeneralInfo, MDministart)

                        cd.SetMaxValues()
                    Next
                Next
            End If

            ' The installation-stress pass runs bending analysis, then FE bending when FE is in
            ' use, then combined stress, so combined stress sees both bending results.
            If InstallationStressCalculation > BinaryResources.GetInt(1) Then
                For Each res2 As LineResult In geometry.ViewSections
                    Dim n2 As AlignmentModule.Alignment = geometry.ViewLayers(res2.ResultIndex)
                    For Each cd As StageResult In res2.RES

                        PerformBendingAnalysis(cd, MySlabs.GeneralInfo, MySlabs, n2)

                        If geometry.UseFE() Then PerformBendingAnalysis_FEM2D(cd, geometry.ProjectInfo, MySlabs, n2)

                        PerformCombinedStressAnalysis(cd, MySlabs.GeneralInfo, n2, MySlabs, geometry.GetNumberOfStages(), BinaryResources.GetInt(1) <> 0)
                        cd.SetMaxValues()
                    Next
                Next
            End If

        End Sub

    End Class

End Module
