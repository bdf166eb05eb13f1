' Builds load–settlement curves and a lateral stiffness for a footing base. The footing outline is
' tiled into rectangular point loads, and the soil column under a point is cut into thin elements.
' SetPQresponse first gets an ultimate bearing capacity, then steps the load up to it; at each
' step SettlementFromLoadList builds a fresh element list, applies the ultimate-load vertical
' stresses, and then sums each element's settlement under the current loads. Each element's stress
' increments are sums of elastic rectangle or Mindlin point-load solutions over all loads,
' followed by a p–q state, a failure point and either an elastic or a hyperbolic settlement.
' Elements are structures passed ByRef, so each stage writes into the same list entry in a fixed
' order.
Imports BoringHelpers
Imports EarthPressure
Imports ElasticLoadSolutions
Imports FootingModule
Imports FootingPileAnalysis
Imports GraphDrawing2
Imports PileResultCopier
Imports ProjectInfoHelper
Imports SoilCodeDefaults
Imports SummaryTableBuilder

''' <summary>
''' Holds the load and element structures, two per-element stress steps, and the calculator class
''' that drives them.
''' </summary>
Friend Module SoilStressUpdater
    ''' <summary>
    ''' One rectangular patch of footing pressure. When generated, Load is the tile area times the
    ''' base pressure, so rectangle solutions divide it back by Area, while Mindlin solutions treat
    ''' it as a concentrated force at (PosX, PosY, PosZ).
    ''' </summary>
    Public Structure PointLoad
        ''' <summary>
        ''' SpacingX and SpacingY are the patch width and length, and Area is their product, as
        ''' built in GenerateListOfFootingPointLoads.
        ''' </summary>
        Dim PosX, PosY, PosZ, Load, Area, SpacingX, SpacingY As Double
        Dim SourceIndex As Double
    End Structure
    ''' <summary>
    ''' One horizontal slice of the soil column under the analysed point. AddSoilColElementsToList
    ''' fills the geometry, in-situ stresses, modulus and strength. SetQultVerticalStressConditions
    ''' then adds StressZIncrement, and SetSoilElemIncrement adds the load increments, the p–q
    ''' state, the failure point and the settlement, in that order.
    ''' </summary>
    Public Structure SoilElement
        ''' <summary>
        ''' Vertical stress from SVE_BASE using resource-supplied stage and pore-pressure arguments
        ''' instead of the caller's code. Multiplied by the boring layer OCR, it gives
        ''' PreconsolidationStress, and ElementSettlement measures the recompression part from it.
        ''' </summary>
        Dim BaseStress As Double
        ''' <summary>
        ''' BaseStress times the boring OCR. ElementSettlement uses only the unload–reload stiffness
        ''' while the final effective stress stays at or below this value.
        ''' </summary>
        Dim PreconsolidationStress As Double
        ''' <summary>
        ''' The larger of PreconsolidationStress and EffectiveStress. It is the reference stress for
        ''' the hyperbolic branch and the numerator of the element OCR.
        ''' </summary>
        Dim MaxStress As Double
        Dim Pressure As Double
        ''' <summary>
        ''' Starts from a resource default and becomes MaxStress / EffectiveStress once the
        ''' effective stress passes its guard. For example, 150 / 100 gives 1.5.
        ''' </summary>
        Dim OCR As Double
        ''' <summary>
        ''' Soil type index taken from the boring layer's SoilTypeIndex, not the boring layer
        ''' number, so every ELs(LayerIndex) lookup reads the soil type's properties.
        ''' </summary>
        Dim LayerIndex As Integer
        ''' <summary>
        ''' Vertical stress from SVE_BASE using the element's own pore water pressure and the
        ''' caller's stage code.
        ''' </summary>
        Dim EffectiveStress As Double
        ''' <summary>
        ''' EffectiveStress times the layer Ko.
        ''' </summary>
        Dim LateralStress As Double
        Dim PoreWaterPressure As Double
        ''' <summary>
        ''' Set from the element's top and bottom elevations, so it is an elevation, not a depth
        ''' below the surface. The stress routines compare it with load PosZ and pass it to
        ''' LayerIndexAtEL.
        ''' </summary>
        Dim Depth As Double
        Dim TopElevation As Double
        Dim BottomElevation As Double
        ''' <summary>
        ''' Element height. Both DeltaElastic and the hyperbolic branch multiply strain by it to get
        ''' settlement.
        ''' </summary>
        Dim LayerThickness As Double
        Dim LateralOffset As Double
        Dim XCoordinate As Double
        ''' <summary>
        ''' Settlement result of ElementSettlement for the current load step, summed by
        ''' SettlementFromLoadList.
        ''' </summary>
        Dim Settlement As Double
        Dim AuxValue As Double
        ''' <summary>
        ''' Despite its name, holds the vertical stress increase from the current load step's point
        ''' loads, written by SetSoilElemIncrement and then used as the added stress in
        ''' ElementSettlement.
        ''' </summary>
        Dim OverburdenStress As Double
        ''' <summary>
        ''' StressX and StressY both end up holding the same value: the largest horizontal increment
        ''' magnitude found in either direction.
        ''' </summary>
        Dim StressX As Double
        Dim StressY As Double
        ''' <summary>
        ''' Set by SetSoilColE from the layer modulus, and made stress-dependent for any non-zero
        ''' model.
        ''' </summary>
        Dim ElasticModulus As Double
        Dim ShearXY As Double
        Dim ShearYZ As Double
        Dim ShearZX As Double
        ''' <summary>
        ''' ElasticModulus times the layer EurRatio. It is the unload–reload stiffness used below
        ''' the preconsolidation stress.
        ''' </summary>
        Dim ElasticStiffness As Double
        ''' <summary>
        ''' Centre of the in-situ Mohr circle built from vertical and lateral effective stress. It
        ''' is the start of the stress path in FindFailurePt.
        ''' </summary>
        Dim MeanStress As Double
        ''' <summary>
        ''' Radius of the in-situ Mohr circle. It is the starting deviator for the hyperbolic strain
        ''' when consolidation is not considered.
        ''' </summary>
        Dim ShearRadius As Double
        ''' <summary>
        ''' Centre of the loaded Mohr circle chosen by SetPQCurrentStress.
        ''' </summary>
        Dim PStress As Double
        ''' <summary>
        ''' Radius of the loaded Mohr circle. It is the final deviator in the hyperbolic branch
        ''' without consolidation.
        ''' </summary>
        Dim QStress As Double
        Dim ExtraParameterA As Double
        Dim ExtraParameterB As Double
        ''' <summary>
        ''' Intersection of the stress path with the failure line. Its Y value is the ultimate value
        ''' in every hyperbolic strain evaluation.
        ''' </summary>
        Dim FailurePoint As GraphDrawing2.DataPoint
        ''' <summary>
        ''' Passed straight into Math.Sin, so it must be stored in radians.
        ''' </summary>
        Dim FrictionAngle As Double
        ''' <summary>
        ''' Despite its name, holds the layer cohesion times ProjectInfo.Offset. FindFailurePt and
        ''' FailurePlaneStress use it as the cohesion term of the failure line.
        ''' </summary>
        Dim SaturatedUnitWeight As Double
        Dim PoissonRatio As Double
        ''' <summary>
        ''' Vertical stress increase under the ultimate-load patches, plus the surcharge term when
        ''' it applies. It must be set before SetSoilElemIncrement, which reads it for the failure
        ''' point and the consolidation split.
        ''' </summary>
        Dim StressZIncrement As Double
    End Structure
    ''' <summary>
    ''' Fills one element's response to the current load step. The order matters: the normal and
    ''' shear increments must exist before SetPQCurrentStress, the p–q state before FindFailurePt,
    ''' and the failure point before ElementSettlement, whose hyperbolic branch divides by
    ''' FailurePoint.Y.
    ''' </summary>
    Sub SetSoilElemIncrement(ByRef soilcol As SoilElement, ByRef x1 As Double, ByRef y1 As Double, ByRef SVE_col As BoringHelpers.Boring, ByRef Gamma_water As Double, ByRef ELs As List(Of EarthPressure.SoilLayer2), ByRef PointLoads As List(Of PointLoad), ByRef ELStress As Double, ByRef expr As SummaryTableBuilder.DesignSection, ByRef FEsubs As SettlementCalculator, ByRef ConsiderConsolidation As Boolean, ByRef fr0 As Boolean, ByRef PorePressureSetting_Return As Integer, UL As Integer, qULT As Double, ByRef GlobalSoils As List(Of EarthPressure.SoilLayer2))
        ' When fr0 is True, each Mindlin contribution is clamped from below inside
        ' StressSzIncreaseAtPoint before it is summed.
        soilcol.OverburdenStress = FEsubs.StressSzIncreaseAtPoint(x1, y1, soilcol.Depth, SVE_col, Gamma_water, ELs, PointLoads, ELStress, expr, fr0, PorePressureSetting_Return)
        ' The horizontal increment is evaluated for two offset directions, -1 and a resource
        ' value. Each selects a different subset of loads by the side of x1 they lie on.
        Dim mx1 As Double = FEsubs.StressSxIncreaseAtPoint(x1, y1, soilcol.Depth, SVE_col, Gamma_water, ELs, PointLoads, ELStress, expr, -1, PorePressureSetting_Return)
        Dim mx2 As Double = FEsubs.StressSxIncreaseAtPoint(x1, y1, soilcol.Depth, SVE_col, Gamma_water, ELs, PointLoads, ELStress, expr, BinaryResources.GetInt(0), PorePressureSetting_Return)
        ' Taking magnitudes makes the result independent of the sign convention of each direction.
        ' The larger side governs.
        soilcol.StressX = Math.Max(Math.Abs(mx1), Math.Abs(mx2))
        soilcol.StressY = Math.Max(Math.Abs(FEsubs.StressSyIncreaseAtPoint(x1, y1, soilcol.Depth, SVE_col, Gamma_water, ELs, PointLoads, ELStress, expr, -1, PorePressureSetting_Return)), Math.Abs(FEsubs.StressSyIncreaseAtPoint(x1, y1, soilcol.Depth, SVE_col, Gamma_water, ELs, PointLoads, ELStress, expr, BinaryResources.GetInt(0), PorePressureSetting_Return)))
        ' This makes the horizontal increment isotropic. For example, StressX 12 and StressY 9
        ' both become 12, so SetPQCurrentStress builds its two circles from the same horizontal
        ' stress.
        soilcol.StressX = Math.Max(soilcol.StressX, soilcol.StressY)
        soilcol.StressY = soilcol.StressX
        ' The shear increments use Mindlin solutions only, whatever the pore-pressure setting.
        soilcol.ShearXY = FEsubs.StressTxyIncreaseAtPoint(x1, y1, soilcol.Depth, SVE_col, Gamma_water, ELs, PointLoads, ELStress, expr)
        soilcol.ShearZX = FEsubs.StressTzxIncreaseAtPoint(x1, y1, soilcol.Depth, SVE_col, Gamma_water, ELs, PointLoads, ELStress, expr)
        soilcol.ShearYZ = FEsubs.StressTyzIncreaseAtPoint(x1, y1, soilcol.Depth, SVE_col, Gamma_water, ELs, PointLoads, ELStress, expr)
        ' Reads every increment set above together with the in-situ stresses, and writes PStress
        ' and QStress.
        FEsubs.SetPQCurrentStress(soilcol)
        ' Traces the path from (MeanStress, ShearRadius) to (PStress, QStress) out to the failure
        ' line.
        soilcol.FailurePoint = FEsubs.FindFailurePt(soilcol, CBool(BinaryResources.GetInt(0)))
        If ConsiderConsolidation Then
            ' With consolidation, the failure ordinate is replaced by the effective stress plus
            ' the ultimate-load increment. For example, 80 + 150 gives 230, and that value caps
            ' and scales the hyperbolic strain.
            soilcol.FailurePoint.Y = soilcol.EffectiveStress + soilcol.StressZIncrement
        End If
        ' ELs(LayerIndex) supplies the model type. The vertical increment in OverburdenStress is
        ' the added stress, and qULT reaches ElementSettlement as the factor for the FE
        ' correction.
        soilcol.Settlement = FEsubs.ElementSettlement(soilcol, soilcol.OverburdenStress, expr.ProjectInfo, ELs(soilcol.LayerIndex), ConsiderConsolidation, UL, qULT, GlobalSoils)
    End Sub

    ''' <summary>
    ''' Sets the element's vertical stress under the ultimate-load patches, optionally adding a
    ''' surcharge that grows linearly below ELLoading_EL. SettlementFromLoadList passes the base
    ''' elevation minus the smallest base dimension as that level, a multiple of the ultimate load
    ''' as Ksurcharge, and ultimate load over the smallest dimension as the gradient.
    ''' </summary>
    Sub SetQultVerticalStressConditions(ByRef soilcol As SoilElement, ByRef x1 As Double, ByRef y1 As Double, ByRef SVE_col As BoringHelpers.Boring, ByRef Gamma_water As Double, ByRef ELs As List(Of EarthPressure.SoilLayer2), ByRef PointLoads As List(Of PointLoad), ByRef ELStress As Double, ByRef expr As SummaryTableBuilder.DesignSection, ByRef FEsubs As SettlementCalculator, ByRef ConsiderConsolidation As Boolean, ByRef PorePressureSetting_Return As Integer, ByVal QultDirection As Double, ByRef ELLoading_EL As Double, ByRef Ksurcharge As Double, ByRef Gammasurcharge As Double)
        soilcol.StressZIncrement = FEsubs.StressSzIncreaseAtPoint(x1, y1, soilcol.Depth, SVE_col, Gamma_water, ELs, PointLoads, ELStress, expr, ConsiderConsolidation, PorePressureSetting_Return)
        ' The equality test is turned into 1 or 0 and compared with a resource integer, so
        ' QultDirection and that integer together decide whether any surcharge is added.
        If If(QultDirection = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Then
            ' Only elements whose Depth elevation lies below the loading level get the surcharge.
            If soilcol.Depth < ELLoading_EL Then
                ' The surcharge is linear in the distance below the level. For example, level 10,
                ' Depth 7, Ksurcharge 5 and gradient 2 add 5 + 2 × 3 = 11.
                soilcol.StressZIncrement += Ksurcharge + Gammasurcharge * (ELLoading_EL - soilcol.Depth)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Holds only the slice height; every other member works on the arguments it is given, so one
    ''' instance can serve many points and load steps.
    ''' </summary>
    Public Class SettlementCalculator
        ''' <summary>
        ''' Target element thickness. Each boring layer is cut into about (layer thickness /
        ''' ElementHeight) slices.
        ''' </summary>
        Public ElementHeight As Double
        Sub New(ByRef FEsz As Double)
            ElementHeight = FEsz
        End Sub

        ''' <summary>
        ''' Builds a load–settlement curve (P, y) for the footing at (x, y). It computes the
        ''' ultimate capacity, chooses a load increment and a point count, tiles the base into
        ''' patches, and then for each point rescales the patches and calls SettlementFromLoadList.
        ''' Return_Qult and GammaW are ByRef outputs. Dx, defaulting to 20, sets the smallest number
        ''' of increments up to the capacity.
        ''' </summary>
        Public Function SetPQresponse(ByRef base As FootingModule.Footing, ByRef UserCode As Integer, ByRef x As Double, ByRef y As Double, ByRef ELs As List(Of EarthPressure.SoilLayer2), ByRef Return_Qult As Double, ByRef GammaW As Double, ByRef expr As SummaryTableBuilder.DesignSection, ByRef ConsiderConsolidation As Boolean, ByRef PorePressureSetting_Return As Integer, ByVal UL As Integer, Optional ByRef Dx As Integer = 20) As MOD_HelicalPileResults.PYresponse
            Dim UserCodeSoil As New SoilCodeSet
            Dim soilIndex As Integer = expr.Return_UserCodeIndex
            ' The soil code set is reset to defaults before the user-code values are copied in, so
            ' the values used come only from this call.
            SoilCodeDefaults.Reset_SoilCode(UserCodeSoil)
            expr.Return_TempUserCode(UserCode, soilIndex, UserCodeSoil)
            Dim SoilCol As New BoringHelpers.Boring(CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)))
            SoilCol = expr.BoringAtX(x, UserCode, ELs)
            Dim tempSet As New MOD_HelicalPileResults.PYresponse
            Dim foundPointLoads_base As List(Of PointLoad) = New List(Of PointLoad)
            ' Patch size for the load grid, chosen by unit system: one resource value by default
            ' and another when UnitSystem exceeds a resource integer. It is used as both delx and
            ' dely.
            Dim tempsetloads As Double = BinaryResources.GetDouble(11)
            If expr.ProjectInfo.UnitSystem > BinaryResources.GetInt(0) Then tempsetloads = BinaryResources.GetDouble(9)
            ' Water level at the footing centre and pore pressure at the base elevation feed the
            ' base stress. That stress is the overburden input to the bearing-capacity
            ' calculation.
            Dim ELwater_EL As Double = FlowBoundaryHelpers.Water_EL(UserCode, base.CenterX, expr, -1)
            Dim Uwater_at_xyz As Double = FlowBoundaryHelpers.Water_UatXYZ(UserCode, expr, x, base.BaseElevation, y, expr.ProjectInfo)
            Dim baseStress As Double = SurfaceCalculations.SVE_BASE(UserCode, x, base.BaseElevation, ELwater_EL, Uwater_at_xyz, expr.Stages(UserCode), SoilCol, CBool(BinaryResources.GetInt(1)), expr.ProjectInfo.UnitSystem, ELs, expr, CBool(BinaryResources.GetInt(1)))
            Dim tempQult As Double
            ' Ultimate bearing capacity for the whole footing at its centre, using the patch size
            ' and base stress found above.
            tempQult = PileGroupLoadCalculator.CalculateUltimateBearingCapacity(BinaryResources.GetInt(1), base, base.CenterX, base.CenterY, BinaryResources.GetInt(1), SoilCol, UserCodeSoil, expr, tempsetloads, ELs, baseStress, CountryLookup.Project3D)
            Return_Qult = tempQult
            ' The load increment is at least Qult / Dx. For example, Qult 400 with Dx 20 and an
            ' incoming GammaW of 15 gives 20, and an incoming GammaW of 25 would stay 25.
            GammaW = Math.Max(Return_Qult / Dx, GammaW)
            ' The number of curve points is Qult / GammaW, held to a resource minimum. CInt rounds
            ' to the nearest integer, so 400 / 20 gives 20 unless the minimum is larger.
            Dim NELs3 As Integer = CInt(Math.Max(Return_Qult / GammaW, BinaryResources.GetDouble(60)))
            ' VB ReDim sets the upper bound, so P and y both hold indices 0 through NELs3.
            ReDim tempSet.P(NELs3)
            ReDim tempSet.y(NELs3)
            ' Tiles the base with patches loaded by a resource pressure. If the outline has no
            ' area, the list comes back empty.
            foundPointLoads_base = GenerateListOfFootingPointLoads(base, BinaryResources.GetDouble(9), tempsetloads, tempsetloads, BinaryResources.GetInt(16))
            If foundPointLoads_base.Count = 0 Then
                ' An empty patch list returns the sized but unfilled arrays, so callers get a
                ' curve of default values.
                Return tempSet
            End If
            ' Keeps each patch's original load. AdjustPointLoad overwrites Load rather than
            ' scaling it, so every step must rescale from these stored values, not from the
            ' previous step's loads.
            Dim tempPointLoadArray(foundPointLoads_base.Count - BinaryResources.GetInt(0)) As Double 'kPa (by footing width)
            For i = BinaryResources.GetInt(1) To foundPointLoads_base.Count - BinaryResources.GetInt(0)
                tempPointLoadArray(i) = foundPointLoads_base(i).Load
            Next
            Dim PointLoadList As New List(Of PointLoad)
            ' A second, identical patch grid is scaled to Qult. It drives StressZIncrement, so
            ' every step sees the same ultimate-load stress field.
            PointLoadList = GenerateListOfFootingPointLoads(base, BinaryResources.GetDouble(9), tempsetloads, tempsetloads, BinaryResources.GetInt(16))
            AdjustPointLoads(PointLoadList, tempPointLoadArray, Return_Qult)
            base.ReturnPlanArea(CBool(BinaryResources.GetInt(1)), CountryLookup.Project3D)
            Dim phicorrAngle As Double = BinaryResources.GetDouble(43)
            Dim phicorr As Boolean = CBool(BinaryResources.GetInt(1))
            Dim baseMinDim As Double = Math.Min(base.BaseWidthX, base.BaseWidthY)
            ' The step loads follow Qult × (i / N) ^ exponent, so the points are spaced unevenly
            ' unless the resource exponent gives a straight line. For example, with N = 20, step
            ' 10 gets Qult × 0.5 ^ exponent.
            For iDx = BinaryResources.GetInt(0) To NELs3 - BinaryResources.GetInt(0)
                tempSet.P(iDx) = Return_Qult * (iDx / NELs3) ^ phicorrAngle
                ' The same normalised load fraction reaches ElementSettlement as its qult
                ' argument, where it is the Uf of ExpSoilModelCorrectionFE.
                Dim phic As Double = (iDx / NELs3) ^ phicorrAngle
                ' Each patch load becomes this step's load times the patch's stored original
                ' value.
                AdjustPointLoads(foundPointLoads_base, tempPointLoadArray, tempSet.P(iDx))
                tempSet.y(iDx) = SettlementFromLoadList(UserCode, x, y, SoilCol, ELs, foundPointLoads_base, expr.ProjectInfo.Bottom, expr, UserCodeSoil, PointLoadList, ConsiderConsolidation, PorePressureSetting_Return, phicorr, base.BaseElevation, baseMinDim, tempQult, UL, phic)
            Next
            ' The final point's settlement is taken from the preceding entry times a resource
            ' factor, and its load is pinned to exactly Qult. This replaces whatever the loop
            ' wrote at NELs3.
            tempSet.y(NELs3) = tempSet.y(NELs3 - BinaryResources.GetInt(0)) * BinaryResources.GetDouble(88)
            tempSet.P(NELs3) = Return_Qult
            SetPQresponse = tempSet
        End Function

        ''' <summary>
        ''' Returns a stiffness from the elastic modulus and Poisson's ratio of the soil found at
        ''' (x, base elevation). The result is linear in E and a rational function of ν, so it
        ''' changes only with those two soil values.
        ''' </summary>
        Public Function SetLateralK(ByRef base As FootingModule.Footing, ByRef UserCode As Integer, ByRef x As Double, ByRef y As Double, ByRef ELs As List(Of EarthPressure.SoilLayer2), ByRef expr As SummaryTableBuilder.DesignSection) As Double
            Dim UserCodeSoil As New SoilCodeSet
            Dim soilIndex As Integer = expr.Return_UserCodeIndex()
            SoilCodeDefaults.Reset_SoilCode(UserCodeSoil)
            expr.Return_TempUserCode(UserCode, soilIndex, UserCodeSoil)
            Dim SoilCol As New BoringHelpers.Boring(CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)))
            SoilCol = expr.BoringAtX(x, UserCode, ELs)
            Dim tempSoil As EarthPressure.SoilLayer2 = UnitConversions.SoilAt_XYZ(UserCode, x, base.BaseElevation, expr, SoilCol, ELs, UserCodeSoil, CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)), CountryLookup.Project3D)
            ' Each factor in ν combines ν with resource constants. The value goes to infinity if ν
            ' makes either denominator factor vanish.
            SetLateralK = BinaryResources.GetDouble(487) * (BinaryResources.GetDouble(9) - tempSoil.PoissonRatio) * tempSoil.ElasticModulus / BinaryResources.GetDouble(11) / (BinaryResources.GetDouble(9) + tempSoil.PoissonRatio) / (BinaryResources.GetDouble(94) - BinaryResources.GetDouble(93) * tempSoil.PoissonRatio)
        End Function

        ''' <summary>
        ''' Tiles the footing outline into equal rectangular patches that each carry baseLoad times
        ''' the patch area, all at the base elevation. Columns step across the outline's x range,
        ''' and within each column the outline's y crossings give intervals that are filled with
        ''' patches.
        ''' </summary>
        Public Function GenerateListOfFootingPointLoads(ByRef base As FootingModule.Footing, ByRef baseLoad As Double, ByRef delx As Double, ByRef dely As Double, ByRef RoundSig As Integer) As List(Of PointLoad)
            Dim tempFP As New List(Of PointLoad)
            Dim baseCornersZatBase As Double()
            Dim baseCornersXtoY As Double()
            ' Fills the outline's x coordinates and y coordinates as two parallel arrays.
            base.GeneratePathPTS(baseCornersZatBase, baseCornersXtoY, CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(1)))
            Dim tempsetxtoy As Double()
            Dim RoundODE As Integer
            Dim baserect As Boolean = CBool(BinaryResources.GetInt(0))
            ' A degenerate outline whose area equals the resource value returns an empty list, and
            ' SetPQresponse then exits early.
            If Math.Abs(GeometryHelpers.Region_Area(baseCornersZatBase, baseCornersXtoY, baserect)) = BinaryResources.GetDouble(8) Then Return tempFP
            Dim xmax As Double
            Dim xmin As Double
            Call GeometryHelpers.FindMaxMinOfArray(baseCornersZatBase, xmax, xmin)
            Dim ymax As Double
            Dim ymin As Double
            Call GeometryHelpers.FindMaxMinOfArray(baseCornersXtoY, ymax, ymin)
            ' deltaX is a patch count and Dix a spacing. Dix equals delx unless there would be
            ' fewer than RoundSig patches; then the width is split into RoundSig patches. For
            ' example, width 3 with delx 0.5 gives 6 patches of 0.5, but with RoundSig 10 it gives
            ' 10 patches of 0.3.
            Dim deltaX As Double = (xmax - xmin) / delx
            Dim Dix As Double = (xmax - xmin) / deltaX
            If deltaX < RoundSig Then
                deltaX = RoundSig
                Dix = (xmax - xmin) / deltaX
            End If
            Dim deltay As Double = (ymax - ymin) / delx
            Dim Diy As Double = (ymax - ymin) / deltay
            If deltay < RoundSig Then
                deltay = RoundSig
                Diy = (ymax - ymin) / deltay
            End If
            ' Every patch carries the same load and area, so a non-rectangular outline differs
            ' only in how many patches it gets.
            Dim P As Double = Dix * Diy * baseLoad
            Dim A As Double = Dix * Diy
            ' X walks column centres across the bounding box, inset from both ends by a fraction
            ' of Dix. Columns outside the outline produce no crossings.
            For X As Double = xmin + Dix / BinaryResources.GetDouble(11) To xmax - Dix / BinaryResources.GetDouble(11) Step Dix
                Dim inVertArray As Boolean = True
                Try
                    ' Returns the y values where the outline crosses the vertical line at X in
                    ' tempsetxtoy. Any exception falls back to a resource flag.
                    inVertArray = GeometryHelpers.Inter_ClosedPath_MultiYatX(baseCornersZatBase, baseCornersXtoY, tempsetxtoy, X, CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)))
                Catch ex As Exception
                    inVertArray = CBool(BinaryResources.GetInt(1))
                End Try
                If inVertArray Then
                    Dim tempsetxtoyUB As Integer
                    Try
                        ' If tempsetxtoy was never filled, GetUpperBound throws. The catch turns
                        ' that into -1, so the column adds nothing.
                        tempsetxtoyUB = tempsetxtoy.GetUpperBound(BinaryResources.GetInt(1))
                    Catch ex As Exception
                        tempsetxtoyUB = -1
                    End Try
                    If tempsetxtoyUB >= BinaryResources.GetInt(0) Then
                        ' Crossings are taken in groups of the resource step, each pair bounding
                        ' one interval inside the outline.
                        For k = BinaryResources.GetInt(1) To tempsetxtoyUB Step BinaryResources.GetInt(3)
                            ' Patches start just beyond the upper crossing and step down by Diy
                            ' past the lower crossing. A VB For with a negative step runs while
                            ' SA2 is at least SA1, so an inverted interval adds nothing.
                            Dim SA3 As Double = tempsetxtoy(k) - Diy / BinaryResources.GetDouble(11)
                            Dim SA1 As Double = tempsetxtoy(k + BinaryResources.GetInt(0)) + Diy / BinaryResources.GetDouble(11)
                            Dim SA4 As Double = -Diy
                            For SA2 As Double = SA3 To SA1 Step SA4
                                RoundODE = RoundODE + BinaryResources.GetInt(0)
                                Dim f As New PointLoad
                                f.Load = P
                                f.PosX = X
                                f.PosY = SA2
                                ' Every patch sits at the base elevation, so the stress routines
                                ' load only elements whose elevation is below it.
                                f.PosZ = base.BaseElevation
                                f.Area = A
                                f.SpacingX = Dix
                                f.SpacingY = Diy
                                tempFP.Add(f)
                            Next
                        Next
                    End If
                End If
            Next
            Return tempFP
        End Function

        ''' <summary>
        ''' Settlement at (x1, y1) for one load step. It builds a fresh element column, makes one
        ''' pass setting each element's StressZIncrement from the ultimate-load patches, then a
        ''' second pass applying the current patches and computing each element's settlement, and
        ''' returns the sum. The second pass needs the first, since failure points and the
        ''' consolidation split read StressZIncrement.
        ''' </summary>
        Public Function SettlementFromLoadList(ByRef UserCode As Integer, ByRef x1 As Double, ByRef y1 As Double, ByRef SoilCol As BoringHelpers.Boring, ByRef ELs As List(Of EarthPressure.SoilLayer2), ByRef foundPointLoads_base As List(Of PointLoad), ByRef ELBottom As Double, ByRef expr As SummaryTableBuilder.DesignSection, ByRef NA As SoilCodeSet, ByRef qultPointLoads As List(Of PointLoad), ByRef ConsiderConsolidation As Boolean, ByRef PorePressureSetting_Return As Integer, ByVal MultiplyLoads As Boolean, ByRef baseEL As Double, ByRef baseMinDim As Double, ByRef qultLoad As Double, ByVal UL As Integer, ByRef MultiplyinDepthLoad As Double) As Double
            ' This resource flag, not the caller's ConsiderConsolidation, is passed as the
            ' consolidation flag of the first pass and as fr0 in the second.
            Dim ModReturnUndrained As Boolean = CBool(BinaryResources.GetInt(0))
            Dim YtopSurf As Double = SurfaceCalculations.Y_SurfaceGeneral(UserCode, x1, expr)
            Dim TEMPSOILZ As New List(Of SoilElement)
            ' The column is rebuilt on every call, so no element state carries over from one load
            ' step to the next.
            TEMPSOILZ = SetListOfSoilsColElements(UserCode, x1, y1, SoilCol, ELBottom, expr, ELs, NA)
            ' Surcharge inputs: level = base elevation − smallest base dimension, intercept =
            ' resource multiple of qultLoad, gradient = qultLoad / baseMinDim. For example, base
            ' 10, dimension 2 and qultLoad 300 give level 8 and a gradient of 150. baseMinDim must
            ' be non-zero.
            Dim ELdiff As Double = baseEL - baseMinDim
            Dim DltaELdiff As Double = BinaryResources.GetDouble(8) * qultLoad
            Dim LoadInterp_cycle As Double = qultLoad / baseMinDim
            For x = BinaryResources.GetInt(1) To TEMPSOILZ.Count - BinaryResources.GetInt(0)
                ' Passing a list item ByRef makes VB copy it out and write it back after the call,
                ' so StressZIncrement lands in the list.
                SetQultVerticalStressConditions(TEMPSOILZ(x), x1, y1, SoilCol, YtopSurf, ELs, qultPointLoads, ELBottom, expr, Me, ModReturnUndrained, PorePressureSetting_Return, CDbl(If(MultiplyLoads, 1UI, 0UI) > CUInt(BinaryResources.GetInt(1))), ELdiff, DltaELdiff, LoadInterp_cycle)
            Next
            ' Every element adds at least the resource floor value, so no element can pull the
            ' total below the sum of those floors.
            Dim tempLayersRemLoad As Double = BinaryResources.GetDouble(8)
            Dim TempInts(TEMPSOILZ.Count - BinaryResources.GetInt(0)) As Double
            For j = BinaryResources.GetInt(1) To TEMPSOILZ.Count - BinaryResources.GetInt(0)
                ' Uses the current step's patches and the load fraction MultiplyinDepthLoad. The
                ' ELs list is passed both as the layer list and as GlobalSoils.
                SetSoilElemIncrement(TEMPSOILZ(j), x1, y1, SoilCol, YtopSurf, ELs, foundPointLoads_base, ELBottom, expr, Me, ConsiderConsolidation, ModReturnUndrained, PorePressureSetting_Return, UL, MultiplyinDepthLoad, ELs)
                tempLayersRemLoad += Math.Max(TEMPSOILZ(j).Settlement, BinaryResources.GetDouble(8))
                TempInts(j) = TEMPSOILZ(j).Settlement
            Next
            Return tempLayersRemLoad
        End Function

        ''' <summary>
        ''' Exponential correction a × b ^ (c × Uf), with all three constants from the resource
        ''' table.
        ''' </summary>
        Public Function ExpSoilModelCorrection(ByRef Uf As Double) As Double
            Return BinaryResources.GetDouble(251) * BinaryResources.GetDouble(193) ^ (BinaryResources.GetDouble(1703) * Uf)
        End Function

        ''' <summary>
        ''' Correction factor for the hyperbolic branch, built from Poisson's ratio, the ratio
        ''' ElasticStiffness / ElasticModulus and the load fraction Uf. Because SetSoilColE sets
        ''' ElasticStiffness = ElasticModulus × EurRatio, that ratio is simply the layer's EurRatio.
        ''' For example, EurRatio 3 gives 3.
        ''' </summary>
        Public Function ExpSoilModelCorrectionFE(ByRef Uf As Double, ByRef soilColtemp As SoilElement, ByRef GlobalSoils As List(Of EarthPressure.SoilLayer2)) As Double
            Dim tempSet01 As Double = BinaryResources.GetDouble(9)
            Dim tempPRur As Double
            If soilColtemp.ElasticModulus > BinaryResources.GetDouble(8) Then
                tempPRur = soilColtemp.ElasticStiffness / soilColtemp.ElasticModulus
            Else
                ' When the modulus fails the guard, the stiffness ratio falls back to a resource
                ' default instead of dividing by it.
                tempPRur = BinaryResources.GetDouble(43)
            End If
            tempSet01 = ExpSoilModel_FEadjust(soilColtemp.PoissonRatio, tempPRur, Uf)
            ' An extra factor, linear in Uf, applies only when the friction angle equals a
            ' resource value, the cohesion-based field exceeds one, and the global soil type
            ' matches a resource integer. GlobalSoils must have an entry at LayerIndex.
            If soilColtemp.FrictionAngle = BinaryResources.GetDouble(8) And soilColtemp.SaturatedUnitWeight > BinaryResources.GetDouble(8) And GlobalSoils(soilColtemp.LayerIndex).SoilType = BinaryResources.GetInt(0) Then tempSet01 = tempSet01 * (Uf * BinaryResources.GetDouble(83) + BinaryResources.GetDouble(1704))
            Return tempSet01
        End Function
        ''' <summary>
        ''' Multiplies a logarithmic term in U, with coefficients a and b depending on the stiffness
        ''' ratio and ν, by the Frur3 factor. U is clamped before the logarithm, and the a·ln(U)
        ''' term is clamped from below before b is added.
        ''' </summary>
        Private Function ExpSoilModel_FEadjust(ByRef v As Double, ByRef Corr_E0_div_Eur As Double, ByRef U As Double) As Double
            ' Frur3 receives ν in its Eratio slot and U in its v slot, so its coefficients depend
            ' on ν and its quadratic runs in U.
            Dim FUeq4a As Double = ExpSoilModel_Frur3(v, U)
            Dim tempv4 As Double = ExpSoilModel_aFErur(Corr_E0_div_Eur, v)
            Dim tempv5 As Double = ExpSoilModel_bFErur(Corr_E0_div_Eur, v)
            Dim FUeq4 As Double = Math.Max(tempv4 * Math.Log(Math.Max(U, BinaryResources.GetDouble(134))), BinaryResources.GetDouble(1686)) + tempv5
            ExpSoilModel_FEadjust = FUeq4 * FUeq4a
        End Function
        ''' <summary>
        ''' Quadratic in v whose three coefficients are each quadratics in the stiffness ratio.
        ''' </summary>
        Private Function ExpSoilModel_aFErur(ByRef Eratio As Double, ByRef v As Double) As Double
            Dim ER2 As Double = BinaryResources.GetDouble(1705) * Eratio ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(1706) * Eratio - BinaryResources.GetDouble(1707)
            Dim ER1 As Double = BinaryResources.GetDouble(1708) * Eratio ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(1709) * Eratio + BinaryResources.GetDouble(1710)
            Dim ER0 As Double = BinaryResources.GetDouble(1711) * Eratio ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(1712) * Eratio - BinaryResources.GetDouble(1713)
            ExpSoilModel_aFErur = ER2 * v ^ BinaryResources.GetDouble(11) + ER1 * v + ER0
        End Function
        ''' <summary>
        ''' Quadratic in v whose coefficients are logarithmic or linear in the stiffness ratio.
        ''' Math.Log gives NaN for a negative ratio and negative infinity at zero.
        ''' </summary>
        Private Function ExpSoilModel_bFErur(ByRef Eratio As Double, ByRef v As Double) As Double
            Dim ER2 As Double = BinaryResources.GetDouble(1714) * Math.Log(Eratio) - BinaryResources.GetDouble(1715)
            Dim ER1 As Double = BinaryResources.GetDouble(1716) * Math.Log(Eratio) + BinaryResources.GetDouble(1717)
            Dim ER0 As Double = BinaryResources.GetDouble(1718) * Eratio + BinaryResources.GetDouble(1719)
            ExpSoilModel_bFErur = ER2 * v ^ BinaryResources.GetDouble(11) + ER1 * v + ER0
        End Function
        ''' <summary>
        ''' Evaluates A·v² + B·v + C, with coefficients from the first argument, and returns its
        ''' reciprocal. If the quadratic equals the guarded resource value, it is returned
        ''' uninverted to avoid dividing by it.
        ''' </summary>
        Private Function ExpSoilModel_Frur3(ByRef Eratio As Double, ByRef v As Double) As Double
            Dim FUrA3 As Double = ExpSoilModel_A3rur3(Eratio)
            Dim FUrB3 As Double = ExpSoilModel_B3rur3(Eratio)
            Dim FUrC3 As Double = ExpSoilModel_C3rur3(Eratio)
            ExpSoilModel_Frur3 = FUrA3 * v ^ BinaryResources.GetDouble(11) + FUrB3 * v + FUrC3
            If ExpSoilModel_Frur3 <> BinaryResources.GetDouble(8) Then
                ExpSoilModel_Frur3 = BinaryResources.GetDouble(9) / ExpSoilModel_Frur3
            End If
        End Function

        ''' <summary>
        ''' The A, B and C coefficient polynomials used by Frur3; all their constants come from the
        ''' resource table.
        ''' </summary>
        Private Function ExpSoilModel_A3rur3(ByRef Eratio As Double) As Double
            ExpSoilModel_A3rur3 = BinaryResources.GetDouble(1720) * Eratio ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(1721) * Eratio - BinaryResources.GetDouble(1722)
        End Function
        Private Function ExpSoilModel_B3rur3(ByRef Eratio As Double) As Double
            ExpSoilModel_B3rur3 = BinaryResources.GetDouble(1723) * Eratio + BinaryResources.GetDouble(1724)
        End Function
        Private Function ExpSoilModel_C3rur3(ByRef Eratio As Double) As Double
            ExpSoilModel_C3rur3 = BinaryResources.GetDouble(880) * Eratio ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(1725) * Eratio + BinaryResources.GetDouble(1726)
        End Function

        ''' <summary>
        ''' Builds the element column top-down. Each boring layer from EL(j) down to its next
        ''' boundary is sliced, then an extra zone below the deepest boundary is sliced using the
        ''' last layer's properties.
        ''' </summary>
        Public Function SetListOfSoilsColElements(ByRef UserCode As Integer, ByRef x1 As Double, ByRef y1 As Double, ByRef SoilCol As BoringHelpers.Boring, ByRef ELBottom As Double, ByRef expr As SummaryTableBuilder.DesignSection, ByRef ELs As List(Of EarthPressure.SoilLayer2), ByRef TempNA As SoilCodeSet) As List(Of SoilElement)
            Dim YzeroLn As Double
            Dim tempList As New List(Of SoilElement)
            Dim x As Integer = SoilCol.Nlayers
            Dim ELdiff As Double
            ELdiff = YzeroLn - ElementHeight
            For j = BinaryResources.GetInt(0) To x - BinaryResources.GetInt(0)
                AddSoilColElementsToList(UserCode, x1, y1, ELs, tempList, SoilCol.EL(j), SoilCol.EL(j + BinaryResources.GetInt(0)), j, SoilCol, expr, TempNA)
            Next
            Dim DeepCol As Integer = SoilCol.Nlayers
            ' The extra zone ends at the lower of two elevations: the deepest boundary minus a
            ' resource offset, or ELBottom.
            ELdiff = Math.Min(SoilCol.EL(DeepCol) - BinaryResources.GetDouble(9), ELBottom)
            AddSoilColElementsToList(UserCode, x1, y1, ELs, tempList, SoilCol.EL(DeepCol), ELdiff, DeepCol, SoilCol, expr, TempNA)
            Return tempList
        End Function

        ''' <summary>
        ''' Cuts the interval from ELTop down to ELbottom into equal slices and appends one fully
        ''' initialised SoilElement per slice. Intervals no thicker than the resource threshold add
        ''' nothing.
        ''' </summary>
        Private Sub AddSoilColElementsToList(ByRef UserCode As Integer, ByRef x1 As Double, ByRef y1 As Double, ByRef ELs As List(Of EarthPressure.SoilLayer2), ByRef tempList As List(Of SoilElement), ByRef ELTop As Double, ByRef ELbottom As Double, ByRef layerIdx As Integer, ByRef SoilCol As BoringHelpers.Boring, ByRef expr As SummaryTableBuilder.DesignSection, ByRef TempNA As SoilCodeSet)
            Dim ELdiff = ELTop - ELbottom
            If ELdiff > BinaryResources.GetDouble(8) Then
                Dim ELsteps As Integer
                ' CInt rounds to the nearest integer, with ties to even. For example, thickness 3
                ' with ElementHeight 0.5 gives 6 slices of 0.5, and 3.2 also gives 6 slices of
                ' about 0.533.
                ELsteps = CInt(ELdiff / ElementHeight)
                ' The slice count is held to a resource minimum so ELstep has a non-zero divisor.
                ELsteps = Math.Max(ELsteps, BinaryResources.GetInt(0))
                Dim ELstep As Double = ELdiff / ELsteps
                For x = BinaryResources.GetInt(0) To ELsteps
                    Dim TempCol As New SoilElement
                    TempCol.LayerIndex = SoilCol.Layers(layerIdx).SoilTypeIndex
                    ' Slices are stacked downward from ELTop by the loop index, so list order runs
                    ' from top to bottom.
                    TempCol.TopElevation = ELTop - (x - BinaryResources.GetInt(0)) * ELstep
                    TempCol.BottomElevation = TempCol.TopElevation - ELstep
                    TempCol.Depth = BinaryResources.GetDouble(17) * (TempCol.BottomElevation + TempCol.TopElevation)
                    TempCol.LayerThickness = ELstep
                    Dim ELw As Double = FlowBoundaryHelpers.Water_EL(UserCode, expr.Stages(UserCode).WaterData, x1)
                    Dim Uw As Double = FlowBoundaryHelpers.Water_UatXYZ(BinaryResources.GetInt(1), expr, x1, TempCol.Depth, y1, expr.ProjectInfo)
                    ' BaseStress uses resource values for the stage code and flags, unlike
                    ' EffectiveStress below, which uses UserCode and the element's pore pressure.
                    TempCol.BaseStress = SurfaceCalculations.SVE_BASE(BinaryResources.GetInt(1), x1, TempCol.Depth, ELw, Uw, expr.Stages(UserCode), SoilCol, CBool(BinaryResources.GetInt(0)), expr.ProjectInfo.UnitSystem, ELs, expr, CBool(BinaryResources.GetInt(0)))
                    TempCol.PreconsolidationStress = TempCol.BaseStress * SoilCol.OCR(layerIdx)
                    TempCol.PoreWaterPressure = FlowBoundaryHelpers.Water_UatXYZ(UserCode, expr, x1, TempCol.Depth, y1, expr.ProjectInfo)
                    TempCol.EffectiveStress = SurfaceCalculations.SVE_BASE(UserCode, x1, TempCol.Depth, ELw, TempCol.PoreWaterPressure, expr.Stages(UserCode), SoilCol, CBool(BinaryResources.GetInt(0)), expr.ProjectInfo.UnitSystem, ELs, expr, CBool(BinaryResources.GetInt(0)))
                    ' MaxStress must follow both stresses, and OCR on the next lines depends on
                    ' it.
                    TempCol.MaxStress = Math.Max(TempCol.PreconsolidationStress, TempCol.EffectiveStress)
                    TempCol.OCR = BinaryResources.GetDouble(9)
                    TempCol.LateralStress = TempCol.EffectiveStress * SoilCol.Layers(layerIdx).Ko
                    ' In-situ Mohr circle: the centre comes from the sum and the radius from the
                    ' absolute difference of vertical and lateral stress. For example, σv' 100
                    ' with Ko 0.5 gives σh' 50, so the sum is 150 and the difference 50.
                    TempCol.MeanStress = BinaryResources.GetDouble(17) * (TempCol.EffectiveStress + TempCol.LateralStress)
                    TempCol.ShearRadius = BinaryResources.GetDouble(17) * Math.Abs(TempCol.EffectiveStress - TempCol.LateralStress)
                    ' The modulus depends on the effective stress, so this call must come after
                    ' EffectiveStress is set.
                    SetSoilColE(TempCol, ELs(TempCol.LayerIndex), TempCol.EffectiveStress)
                    ' Without positive effective stress, the OCR keeps its resource default
                    ' instead of dividing by zero or a negative value.
                    If TempCol.EffectiveStress > BinaryResources.GetDouble(8) Then TempCol.OCR = TempCol.MaxStress / TempCol.EffectiveStress
                    Dim SoilatSoilCol As EarthPressure.SoilLayer2 = UnitConversions.SoilAt_Stage(expr.Stages(UserCode), SoilCol, TempNA, CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(1)), ELs(TempCol.LayerIndex))
                    TempCol.FrictionAngle = SoilatSoilCol.FrictionAngle
                    ' This field receives cohesion times ProjectInfo.Offset, not a unit weight. It
                    ' is the failure-line intercept used later.
                    TempCol.SaturatedUnitWeight = SoilatSoilCol.Cohesion * expr.ProjectInfo.Offset
                    TempCol.PoissonRatio = SoilatSoilCol.PoissonRatio
                    tempList.Add(TempCol)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Sums the vertical stress increase at (x1, y1, z1) from every load above z1. One
        ''' pore-pressure setting uses the rectangle solution, with pressure Load / Area and depth
        ''' PosZ − z1. The other uses the Mindlin point-load solution, with ν of the soil at z1. A
        ''' missing or empty list returns the resource default.
        ''' </summary>
        Public Function StressSzIncreaseAtPoint(ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double, ByRef SVE_col As BoringHelpers.Boring, ByRef Gamma_PW As Double, ByRef ELs As List(Of EarthPressure.SoilLayer2), ByRef PointLoads As List(Of PointLoad), ByRef ELStress As Double, ByRef expr As SummaryTableBuilder.DesignSection, ByVal fr0 As Boolean, ByVal PorePressureSetting_Return As Integer) As Double
            If PointLoads Is Nothing Then Return BinaryResources.GetDouble(8)
            If PointLoads.Count = 0 Then Return BinaryResources.GetDouble(8)
            Dim IncSd As Double
            IncSd = BinaryResources.GetDouble(8)
            Dim tempELstress As Double = BinaryResources.GetDouble(8)
            Select Case PorePressureSetting_Return
                Case 0
                    For Each f As PointLoad In PointLoads
                        If f.PosZ > z1 Then
                            ' Loads are skipped when z1 is outside the boring, because the layer
                            ' lookup then returns a negative index.
                            Dim layerIdx As Integer = SVE_col.LayerIndexAtEL(z1)
                            If layerIdx >= BinaryResources.GetInt(0) Then
                                Dim SoilCalced As Integer = SVE_col.Layers(layerIdx).SoilTypeIndex
                                Dim Eudeep As Double = ELs(SoilCalced).PoissonRatio
                                ' The rectangle solution expects a pressure, so the patch load is
                                ' divided back by its area.
                                Dim q As Double = f.Load / f.Area
                                Dim ZDeep As Double = f.PosZ - z1
                                tempELstress = StressSolutions.Rect_Load_Sz3D(q, ZDeep, f.SpacingX, f.SpacingY, f.PosX, f.PosY, x1, y1)
                                IncSd = IncSd + tempELstress
                            End If
                        End If
                    Next
                Case BinaryResources.GetInt(0)
                    For Each f As PointLoad In PointLoads
                        If f.PosZ > z1 Then
                            Dim layerIdx As Integer = SVE_col.LayerIndexAtEL(z1)
                            If layerIdx >= BinaryResources.GetInt(0) Then
                                Dim SoilCalced As Integer = SVE_col.Layers(layerIdx).SoilTypeIndex
                                Dim Eudeep As Double = ELs(SoilCalced).PoissonRatio
                                tempELstress = StressSolutions.Point_Load_Mindlin_Sz_3D(f.Load, Gamma_PW, f.PosX, f.PosY, f.PosZ, x1, y1, z1, Eudeep, BinaryResources.GetDouble(8))
                                ' fr0 clamps each Mindlin term from below before it is added to
                                ' the sum.
                                If fr0 Then
                                    tempELstress = Math.Max(tempELstress, BinaryResources.GetDouble(8))
                                End If
                                IncSd = IncSd + tempELstress
                            End If
                        End If
                    Next
            End Select
            Return IncSd
        End Function

        ''' <summary>
        ''' Sums the x-direction normal stress increase. Offsetdirection 0 takes every load; in the
        ''' rectangle branch that includes loads below z1, since there is no PosZ check. Other
        ''' values keep only loads on one side of x1, judged by the patch edge in the rectangle
        ''' branch and by the patch centre in the Mindlin branch.
        ''' </summary>
        Public Function StressSxIncreaseAtPoint(ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double, ByRef SVE_col As BoringHelpers.Boring, ByRef Gamma_PW As Double, ByRef ELs As List(Of EarthPressure.SoilLayer2), ByRef PointLoads As List(Of PointLoad), ByRef ELStress As Double, ByRef expr As SummaryTableBuilder.DesignSection, ByVal Offsetdirection As Integer, ByRef PorePressureSetting_Return As Integer) As Double
            If PointLoads Is Nothing Then Return BinaryResources.GetDouble(8)
            If PointLoads.Count = 0 Then Return BinaryResources.GetDouble(8)
            Dim IncSd As Double
            Dim tempELstress As Double
            Select Case PorePressureSetting_Return
                Case 0
                    If Offsetdirection = 0 Then
                        For Each f As PointLoad In PointLoads
                            Dim layerIdx As Integer = SVE_col.LayerIndexAtEL(z1)
                            If layerIdx >= BinaryResources.GetInt(0) Then
                                Dim SoilCalced As Integer = SVE_col.Layers(layerIdx).SoilTypeIndex
                                Dim Eudeep As Double = ELs(SoilCalced).PoissonRatio
                                tempELstress = StressSolutions.Rect_Load_Sx3D(f.Load, f.PosZ - z1, f.SpacingX, f.SpacingY, f.PosX, f.PosY, x1, y1, CBool(BinaryResources.GetInt(0)))
                                IncSd = IncSd + tempELstress
                            End If
                        Next
                    ElseIf Offsetdirection < BinaryResources.GetInt(1) Then
                        For Each f As PointLoad In PointLoads
                            ' The inline If turns the edge test into 0 or 1 and compares it with a
                            ' resource integer, so together they decide which side of x1 is kept.
                            If f.PosZ > z1 And If(f.PosX - BinaryResources.GetDouble(17) * f.SpacingX <= x1, 0, 1) = BinaryResources.GetInt(1) Then
                                Dim layerIdx As Integer = SVE_col.LayerIndexAtEL(z1)
                                If layerIdx >= BinaryResources.GetInt(0) Then
                                    Dim SoilCalced As Integer = SVE_col.Layers(layerIdx).SoilTypeIndex
                                    Dim Eudeep As Double = ELs(SoilCalced).PoissonRatio
                                    tempELstress = StressSolutions.Rect_Load_Sx3D(f.Load, f.PosZ - z1, f.SpacingX, f.SpacingY, f.PosX, f.PosY, x1, y1, CBool(BinaryResources.GetInt(0)))
                                    IncSd = IncSd + tempELstress
                                End If
                            End If
                        Next
                    ElseIf Offsetdirection > BinaryResources.GetInt(1) Then
                        For Each f As PointLoad In PointLoads
                            If f.PosZ > z1 And If(f.PosX + f.SpacingX * BinaryResources.GetDouble(17) >= x1, 0, 1) = BinaryResources.GetInt(1) Then
                                Dim layerIdx As Integer = SVE_col.LayerIndexAtEL(z1)
                                If layerIdx >= BinaryResources.GetInt(0) Then
                                    Dim SoilCalced As Integer = SVE_col.Layers(layerIdx).SoilTypeIndex
                                    Dim Eudeep As Double = ELs(SoilCalced).PoissonRatio
                                    tempELstress = StressSolutions.Rect_Load_Sx3D(f.Load, f.PosZ - z1, f.SpacingX, f.SpacingY, f.PosX, f.PosY, x1, y1, CBool(BinaryResources.GetInt(0)))
                                    IncSd = IncSd + tempELstress
                                End If
                            End If
                        Next
                    End If
                ' Mindlin branch: each load above z1 on the selected side adds the point-load x
                ' stress, using ν of the soil at z1.
                Case BinaryResources.GetInt(0)
                    If Offsetdirection = 0 Then
                        For Each f As PointLoad In PointLoads
                            If f.PosZ > z1 Then
                                Dim layerIdx As Integer = SVE_col.LayerIndexAtEL(z1)
                                If layerIdx >= BinaryResources.GetInt(0) Then
                                    Dim SoilCalced As Integer = SVE_col.Layers(layerIdx).SoilTypeIndex
                                    Dim Eudeep As Double = ELs(SoilCalced).PoissonRatio
                                    tempELstress = StressSolutions.Point_Load_Mindlin_Sx_3D(f.Load, Gamma_PW, f.PosX, f.PosY, f.PosZ, x1, y1, z1, Eudeep, BinaryResources.GetDouble(8))
                                    IncSd = IncSd + tempELstress
                                End If
                            End If
                        Next
                    ElseIf Offsetdirection < BinaryResources.GetInt(1) Then
                        For Each f As PointLoad In PointLoads
                            If f.PosZ > z1 And If(f.PosX <= x1, 0, 1) = BinaryResources.GetInt(1) Then
                                Dim layerIdx As Integer = SVE_col.LayerIndexAtEL(z1)
                                If layerIdx >= BinaryResources.GetInt(0) Then
                                    Dim SoilCalced As Integer = SVE_col.Layers(layerIdx).SoilTypeIndex
                                    Dim Eudeep As Double = ELs(SoilCalced).PoissonRatio
                                    tempELstress = StressSolutions.Point_Load_Mindlin_Sx_3D(f.Load, Gamma_PW, f.PosX, f.PosY, f.PosZ, x1, y1, z1, Eudeep, BinaryResources.GetDouble(8))
                                    IncSd = IncSd + tempELstress
                                End If
                            End If
                        Next
                    Else
                        For Each f As PointLoad In PointLoads
                            If f.PosZ > z1 And If(f.PosX >= x1, 0, 1) = BinaryResources.GetInt(1) Then
                                Dim layerIdx As Integer = SVE_col.LayerIndexAtEL(z1)
                                If layerIdx >= BinaryResources.GetInt(0) Then
                                    Dim SoilCalced As Integer = SVE_col.Layers(layerIdx).SoilTypeIndex
                                    Dim Eudeep As Double = ELs(SoilCalced).PoissonRatio
                                    tempELstress = StressSolutions.Point_Load_Mindlin_Sx_3D(f.Load, Gamma_PW, f.PosX, f.PosY, f.PosZ, x1, y1, z1, Eudeep, BinaryResources.GetDouble(8))
                                    IncSd = IncSd + tempELstress
                                End If
                            End If
                        Next
                    End If
            End Select
            Return IncSd
        End Function

        ''' <summary>
        ''' Mirrors StressSxIncreaseAtPoint for the y direction, filtering on PosY, SpacingY and y1.
        ''' </summary>
        Public Function StressSyIncreaseAtPoint(ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double, ByRef SVE_col As BoringHelpers.Boring, ByRef Gamma_PW As Double, ByRef ELs As List(Of EarthPressure.SoilLayer2), ByRef PointLoads As List(Of PointLoad), ByRef ELStress As Double, ByRef expr As SummaryTableBuilder.DesignSection, ByRef Offsetdirection As Integer, ByRef PorePressureSetting_Return As Integer) As Double
            If PointLoads Is Nothing Then Return BinaryResources.GetDouble(8)
            If PointLoads.Count = 0 Then Return BinaryResources.GetDouble(8)
            Dim IncSd As Double
            Dim tempELstress As Double
            Select Case PorePressureSetting_Return
                Case 0
                    If Offsetdirection = 0 Then
                        For Each f As PointLoad In PointLoads
                            Dim layerIdx As Integer = SVE_col.LayerIndexAtEL(z1)
                            If layerIdx >= BinaryResources.GetInt(0) Then
                                Dim SoilCalced As Integer = SVE_col.Layers(layerIdx).SoilTypeIndex
                                Dim Eudeep As Double = ELs(SoilCalced).PoissonRatio
                                tempELstress = StressSolutions.Rect_Load_Sy3D(f.Load, f.PosZ - z1, f.SpacingX, f.SpacingY, f.PosX, f.PosY, x1, y1, CBool(BinaryResources.GetInt(0)))
                                IncSd = IncSd + tempELstress
                            End If
                        Next
                    ElseIf Offsetdirection < BinaryResources.GetInt(1) Then
                        For Each f As PointLoad In PointLoads
                            If f.PosZ > z1 And If(f.PosY - BinaryResources.GetDouble(17) * f.SpacingY <= y1, 0, 1) = BinaryResources.GetInt(1) Then
                                Dim layerIdx As Integer = SVE_col.LayerIndexAtEL(z1)
                                If layerIdx >= BinaryResources.GetInt(0) Then
                                    Dim SoilCalced As Integer = SVE_col.Layers(layerIdx).SoilTypeIndex
                                    Dim Eudeep As Double = ELs(SoilCalced).PoissonRatio
                                    tempELstress = StressSolutions.Rect_Load_Sy3D(f.Load, f.PosZ - z1, f.SpacingX, f.SpacingY, f.PosX, f.PosY, x1, y1, CBool(BinaryResources.GetInt(0)))
                                    IncSd = IncSd + tempELstress
                                End If
                            End If
                        Next
                    ElseIf Offsetdirection > BinaryResources.GetInt(1) Then
                        For Each f As PointLoad In PointLoads
                            If f.PosZ > z1 And If(f.PosY + f.SpacingY * BinaryResources.GetDouble(17) >= y1, 0, 1) = BinaryResources.GetInt(1) Then
                                Dim layerIdx As Integer = SVE_col.LayerIndexAtEL(z1)
                                If layerIdx >= BinaryResources.GetInt(0) Then
                                    Dim SoilCalced As Integer = SVE_col.Layers(layerIdx).SoilTypeIndex
                                    Dim Eudeep As Double = ELs(SoilCalced).PoissonRatio
                                    tempELstress = StressSolutions.Rect_Load_Sy3D(f.Load, f.PosZ - z1, f.SpacingX, f.SpacingY, f.PosX, f.PosY, x1, y1, CBool(BinaryResources.GetInt(0)))
                                    IncSd = IncSd + tempELstress
                                End If
                            End If
                        Next
                    End If
                Case BinaryResources.GetInt(0)
                    If Offsetdirection = 0 Then
                        For Each f As PointLoad In PointLoads
                            If f.PosZ > z1 Then
                                Dim layerIdx As Integer = SVE_col.LayerIndexAtEL(z1)
                                If layerIdx >= BinaryResources.GetInt(0) Then
                                    Dim SoilCalced As Integer = SVE_col.Layers(layerIdx).SoilTypeIndex
                                    Dim Eudeep As Double = ELs(SoilCalced).PoissonRatio
                                    ' The y stress reuses the x-direction Mindlin solution with
                                    ' the x and y coordinates swapped for both the load and the
                                    ' point, so that function's x-direction formula gives the
                                    ' y-direction value.
                                    tempELstress = StressSolutions.Point_Load_Mindlin_Sx_3D(f.Load, Gamma_PW, f.PosY, f.PosX, f.PosZ, y1, x1, z1, Eudeep, BinaryResources.GetDouble(12))
                                    IncSd = IncSd + tempELstress
                                End If
                            End If
                        Next
                    ElseIf Offsetdirection < BinaryResources.GetInt(1) Then
                        For Each f As PointLoad In PointLoads
                            If f.PosZ > z1 And If(f.PosY <= y1, 0, 1) = BinaryResources.GetInt(1) Then
                                Dim layerIdx As Integer = SVE_col.LayerIndexAtEL(z1)
                                If layerIdx >= BinaryResources.GetInt(0) Then
                                    Dim SoilCalced As Integer = SVE_col.Layers(layerIdx).SoilTypeIndex
                                    Dim Eudeep As Double = ELs(SoilCalced).PoissonRatio
                                    tempELstress = StressSolutions.Point_Load_Mindlin_Sx_3D(f.Load, Gamma_PW, f.PosY, f.PosX, f.PosZ, y1, x1, z1, Eudeep, BinaryResources.GetDouble(12))
                                    IncSd = IncSd + tempELstress
                                End If
                            End If
                        Next
                    Else
                        For Each f As PointLoad In PointLoads
                            If f.PosZ > z1 And If(f.PosY >= y1, 0, 1) = BinaryResources.GetInt(1) Then
                                Dim layerIdx As Integer = SVE_col.LayerIndexAtEL(z1)
                                If layerIdx >= BinaryResources.GetInt(0) Then
                                    Dim SoilCalced As Integer = SVE_col.Layers(layerIdx).SoilTypeIndex
                                    Dim Eudeep As Double = ELs(SoilCalced).PoissonRatio
                                    tempELstress = StressSolutions.Point_Load_Mindlin_Sx_3D(f.Load, Gamma_PW, f.PosY, f.PosX, f.PosZ, y1, x1, z1, Eudeep, BinaryResources.GetDouble(12))
                                    IncSd = IncSd + tempELstress
                                End If
                            End If
                        Next
                    End If
            End Select
            Return IncSd
        End Function

        ''' <summary>
        ''' Sums the xy shear increase from every load above z1, using the Mindlin solution with ν
        ''' of the soil at z1. Unlike the normal stresses, there is no pore-pressure branch and no
        ''' side filter.
        ''' </summary>
        Public Function StressTxyIncreaseAtPoint(ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double, ByRef SVE_col As BoringHelpers.Boring, ByRef Gamma_PW As Double, ByRef ELs As List(Of EarthPressure.SoilLayer2), ByRef PointLoads As List(Of PointLoad), ByRef ELStress As Double, ByRef expr As SummaryTableBuilder.DesignSection) As Double
            If PointLoads Is Nothing Then Return BinaryResources.GetDouble(8)
            If PointLoads.Count = 0 Then Return BinaryResources.GetDouble(8)
            Dim IncSd As Double
            For Each f As PointLoad In PointLoads
                If f.PosZ > z1 Then
                    Dim layerIdx As Integer = SVE_col.LayerIndexAtEL(z1)
                    If layerIdx >= BinaryResources.GetInt(0) Then
                        Dim SoilCalced As Integer = SVE_col.Layers(layerIdx).SoilTypeIndex
                        Dim Eudeep As Double = ELs(SoilCalced).PoissonRatio
                        Dim tempELstress As Double = StressSolutions.Point_Load_Mindlin_Txy_3D(f.Load, Gamma_PW, f.PosX, f.PosY, f.PosZ, x1, y1, z1, Eudeep, BinaryResources.GetDouble(12))
                        IncSd = IncSd + tempELstress
                    End If
                End If
            Next
            Return IncSd
        End Function

        ''' <summary>
        ''' Same summation as StressTxyIncreaseAtPoint for the yz shear component.
        ''' </summary>
        Public Function StressTyzIncreaseAtPoint(ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double, ByRef SVE_col As BoringHelpers.Boring, ByRef Gamma_PW As Double, ByRef ELs As List(Of EarthPressure.SoilLayer2), ByRef PointLoads As List(Of PointLoad), ByRef ELStress As Double, ByRef expr As SummaryTableBuilder.DesignSection) As Double
            If PointLoads Is Nothing Then Return BinaryResources.GetDouble(8)
            If PointLoads.Count = 0 Then Return BinaryResources.GetDouble(8)
            Dim IncSd As Double
            For Each f As PointLoad In PointLoads
                If f.PosZ > z1 Then
                    Dim layerIdx As Integer = SVE_col.LayerIndexAtEL(z1)
                    If layerIdx >= BinaryResources.GetInt(0) Then
                        Dim SoilCalced As Integer = SVE_col.Layers(layerIdx).SoilTypeIndex
                        Dim Eudeep As Double = ELs(SoilCalced).PoissonRatio
                        Dim tempELstress As Double = StressSolutions.Point_Load_Mindlin_Tyz_3D(f.Load, Gamma_PW, f.PosX, f.PosY, f.PosZ, x1, y1, z1, Eudeep, BinaryResources.GetDouble(12))
                        IncSd = IncSd + tempELstress
                    End If
                End If
            Next
            Return IncSd
        End Function

        ''' <summary>
        ''' Same summation as StressTxyIncreaseAtPoint for the zx shear component.
        ''' </summary>
        Public Function StressTzxIncreaseAtPoint(ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double, ByRef SVE_col As BoringHelpers.Boring, ByRef Gamma_PW As Double, ByRef ELs As List(Of EarthPressure.SoilLayer2), ByRef PointLoads As List(Of PointLoad), ByRef ELStress As Double, ByRef expr As SummaryTableBuilder.DesignSection) As Double
            If PointLoads Is Nothing Then Return BinaryResources.GetDouble(8)
            If PointLoads.Count = 0 Then Return BinaryResources.GetDouble(8)
            Dim IncSd As Double
            For Each f As PointLoad In PointLoads
                If f.PosZ > z1 Then
                    Dim layerIdx As Integer = SVE_col.LayerIndexAtEL(z1)
                    If layerIdx >= BinaryResources.GetInt(0) Then
                        Dim SoilCalced As Integer = SVE_col.Layers(layerIdx).SoilTypeIndex
                        Dim Eudeep As Double = ELs(SoilCalced).PoissonRatio
                        Dim tempELstress As Double = StressSolutions.Point_Load_Mindlin_Tzx_3D(f.Load, Gamma_PW, f.PosX, f.PosY, f.PosZ, x1, y1, z1, Eudeep, BinaryResources.GetDouble(12))
                        IncSd = IncSd + tempELstress
                    End If
                End If
            Next
            Return IncSd
        End Function

        ''' <summary>
        ''' Settlement of one element under an added vertical stress. At or below the
        ''' preconsolidation stress, only the unload–reload stiffness acts. Above it, a
        ''' recompression part up to preconsolidation is added to a loading part, computed
        ''' elastically for model 0 and hyperbolically otherwise. Every elastic part is scaled by
        ''' the Poisson calibration polynomial.
        ''' </summary>
        Public Function ElementSettlement(ByRef soilcol As SoilElement, ByRef y_addtl As Double, ByRef expr As ProjectInfoHelper.ProjectInfo2, ByRef Soils As EarthPressure.SoilLayer2, ByRef ConsiderConsolidation As Boolean, ByRef UL As Integer, ByRef qult As Double, ByRef ELs As List(Of EarthPressure.SoilLayer2)) As Double
            Dim finalEffectiveStress As Double = soilcol.EffectiveStress + y_addtl
            ' A final effective stress below the resource threshold returns that value with no
            ' settlement calculation.
            If finalEffectiveStress < BinaryResources.GetDouble(8) Then Return BinaryResources.GetDouble(8)
            Dim temp_DeltaStern As Double
            Dim temp_DeltaElastic As Double
            If finalEffectiveStress <= soilcol.PreconsolidationStress Then
                ' Reload branch example: added stress 40, thickness 0.5, ElasticStiffness 20000
                ' and Scale 1 give 40 × 0.5 / 20000 = 0.001 before calibration.
                temp_DeltaStern = DeltaElastic(soilcol, soilcol.ElasticStiffness, y_addtl, expr)
                If ConsiderConsolidation Then
                    ' With consolidation, the part up to EffectiveStress + StressZIncrement uses
                    ' ElasticStiffness and the rest uses it times a resource factor. For example,
                    ' effective 100, increment 30 and added 40 split into 30 and 10.
                    If finalEffectiveStress > soilcol.EffectiveStress + soilcol.StressZIncrement Then
                        temp_DeltaElastic = DeltaElastic(soilcol, soilcol.ElasticStiffness, soilcol.EffectiveStress + soilcol.StressZIncrement - soilcol.EffectiveStress, expr)
                        temp_DeltaStern = temp_DeltaElastic
                        temp_DeltaElastic = DeltaElastic(soilcol, soilcol.ElasticStiffness * BinaryResources.GetDouble(241), y_addtl - soilcol.StressZIncrement, expr)
                        temp_DeltaStern += temp_DeltaElastic
                    End If
                End If
                temp_DeltaStern = temp_DeltaStern * ElasticMC_poissonCalibration(soilcol.PoissonRatio)
                Return temp_DeltaStern
            Else
                ' The recompression part runs from BaseStress, not the current effective stress,
                ' up to preconsolidation, and is held to a resource floor.
                Dim ELLayer As Double = Math.Max(soilcol.PreconsolidationStress - soilcol.BaseStress, BinaryResources.GetDouble(8))
                Dim ELElast As Double = finalEffectiveStress - soilcol.PreconsolidationStress
                Dim DeltaStern1 As Double = DeltaElastic(soilcol, soilcol.ElasticStiffness, ELLayer, expr) * ElasticMC_poissonCalibration(soilcol.PoissonRatio)
                Dim DeltaStern2 As Double
                ' Model 0: the stress beyond preconsolidation settles with ElasticModulus. The
                ' consolidation split works as in the reload branch, but is measured from
                ' PreconsolidationStress.
                If Soils.Model = 0 Then 'Elastic
                    DeltaStern2 = DeltaElastic(soilcol, soilcol.ElasticModulus, ELElast, expr)
                    If ConsiderConsolidation Then
                        If finalEffectiveStress > soilcol.EffectiveStress + soilcol.StressZIncrement Then
                            temp_DeltaElastic = DeltaElastic(soilcol, soilcol.ElasticModulus, soilcol.EffectiveStress + soilcol.StressZIncrement - soilcol.PreconsolidationStress, expr)
                            DeltaStern2 = temp_DeltaElastic
                            temp_DeltaElastic = DeltaElastic(soilcol, soilcol.ElasticModulus * BinaryResources.GetDouble(241), finalEffectiveStress - (soilcol.EffectiveStress + soilcol.StressZIncrement), expr)
                            DeltaStern2 += temp_DeltaElastic
                        End If
                    End If
                    DeltaStern2 = DeltaStern2 * ElasticMC_poissonCalibration(soilcol.PoissonRatio)
                Else
                    If ConsiderConsolidation Then
                        ' With consolidation, the final stress is effective plus the load-step
                        ' increment, and the starting point is MaxStress; strain × thickness ×
                        ' Scale gives settlement.
                        ELLayer = soilcol.EffectiveStress + soilcol.OverburdenStress
                        DeltaStern2 = HyperBolicStrain(ELLayer, soilcol, soilcol.MaxStress) * soilcol.LayerThickness * expr.Scale
                    Else
                        ' Without consolidation, the path runs from ShearRadius plus a fraction of
                        ' the excess of MaxStress over BaseStress up to the current QStress.
                        ELLayer = soilcol.ShearRadius + Math.Max(soilcol.MaxStress - soilcol.BaseStress, BinaryResources.GetDouble(8)) / BinaryResources.GetDouble(11)
                        DeltaStern2 = HyperBolicStrain(soilcol.QStress, soilcol, ELLayer) * soilcol.LayerThickness * expr.Scale
                    End If
                    ' For UL above a resource integer, the hyperbolic part is scaled by the FE
                    ' correction. Through the callers, its qult argument is the load fraction of
                    ' the current step.
                    If UL > BinaryResources.GetInt(1) Then
                        DeltaStern2 *= ExpSoilModelCorrectionFE(qult, soilcol, ELs)
                    End If
                End If
                Return DeltaStern1 + DeltaStern2
            End If
        End Function

        ''' <summary>
        ''' Settlement of one slice: stress change × thickness / modulus × Scale. For example, 50 ×
        ''' 0.5 / 10000 × 1000 gives 2.5. A modulus failing the guard returns the resource default
        ''' instead of dividing.
        ''' </summary>
        Public Function DeltaElastic(ByRef soilcol As SoilElement, ByRef E As Double, ByRef dSig As Double, ByRef expr As ProjectInfoHelper.ProjectInfo2) As Double
            If E > BinaryResources.GetDouble(8) Then
                DeltaElastic = dSig * soilcol.LayerThickness / E * expr.Scale
            Else
                Return BinaryResources.GetDouble(8)
            End If
        End Function

        ''' <summary>
        ''' Calibration factor as a polynomial in Poisson's ratio, with resource powers and
        ''' coefficients. It multiplies every elastic settlement part.
        ''' </summary>
        Public Function ElasticMC_poissonCalibration(ByRef poisson As Double) As Double
            Return BinaryResources.GetDouble(1727) * poisson ^ BinaryResources.GetDouble(15) + BinaryResources.GetDouble(1728) * poisson ^ BinaryResources.GetDouble(43) - BinaryResources.GetDouble(1729) * poisson ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(1730) * poisson + BinaryResources.GetDouble(1731)
        End Function

        ''' <summary>
        ''' Model 0 keeps the layer modulus constant. The other matched models scale it by (|stress|
        ''' / Pref) ^ ModulusExponent; for example, E 20000, stress 200, Pref 100 and exponent 0.5
        ''' give about 28284. ElasticStiffness is always recomputed from the resulting modulus.
        ''' </summary>
        Public Sub SetSoilColE(ByRef soilcol As SoilElement, ByRef loadEttl As EarthPressure.SoilLayer2, ByRef SigF As Double)
            Select Case loadEttl.Model
                Case 0
                    soilcol.ElasticModulus = loadEttl.ElasticModulus
                Case Is >= BinaryResources.GetInt(0)
                    soilcol.ElasticModulus = loadEttl.ElasticModulus * (Math.Abs(SigF) / loadEttl.Pref) ^ loadEttl.ModulusExponent
            End Select
            soilcol.ElasticStiffness = soilcol.ElasticModulus * loadEttl.EurRatio
        End Sub

        ''' <summary>
        ''' Rescales each list entry from tempArray. Indexing the List ByRef makes VB write each
        ''' changed structure back. tempArray must be at least as long as the list.
        ''' </summary>
        Public Sub AdjustPointLoads(ByRef PointLoads As List(Of PointLoad), ByRef tempArray As Double(), ByRef exprConvert As Double)
            For i = BinaryResources.GetInt(1) To PointLoads.Count - BinaryResources.GetInt(0)
                AdjustPointLoad(PointLoads(i), tempArray(i), exprConvert)
            Next
        End Sub
        ''' <summary>
        ''' Replaces Load outright with factor × stored value, so repeated calls do not compound.
        ''' </summary>
        Public Sub AdjustPointLoad(ByRef load As PointLoad, ByRef TempDimensionlessPointLoad As Double, ByRef exprConvert As Double)
            load.Load = exprConvert * TempDimensionlessPointLoad
        End Sub

        ''' <summary>
        ''' Returns the x position of the circle centre on the axis through two stress points, built
        ''' from powers of both points' coordinates divided by x1 − x2. Equal x values return x1
        ''' directly, which avoids that division.
        ''' </summary>
        Public Shared Function CircleAtYzeroXcenter(ByRef x1 As Double, ByRef z1 As Double, ByRef x2 As Double, ByRef z2 As Double) As Double
            If x1 = x2 Then Return x1
            Return BinaryResources.GetDouble(17) * (x1 ^ BinaryResources.GetDouble(11) + z1 ^ BinaryResources.GetDouble(11) - x2 ^ BinaryResources.GetDouble(11) - z2 ^ BinaryResources.GetDouble(11)) / (x1 - x2)
        End Function
        ''' <summary>
        ''' Builds two Mohr circles, one per horizontal direction. Each passes through a vertical
        ''' point (effective plus vertical increment, paired with the yz–zx shear resultant) and a
        ''' horizontal point (lateral plus that direction's increment, paired with a shear
        ''' resultant). The circle with the larger radius becomes PStress and QStress.
        ''' </summary>
        Public Sub SetPQCurrentStress(ByRef SoilCol As SoilElement)
            Dim tempr_txz As Double = (SoilCol.ShearXY ^ BinaryResources.GetDouble(11) + SoilCol.ShearZX ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(17)
            Dim tempr_tyz As Double = (SoilCol.ShearYZ ^ BinaryResources.GetDouble(11) + SoilCol.ShearXY ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(17)
            Dim temptxystressoverpyz As Double = (SoilCol.ShearYZ ^ BinaryResources.GetDouble(11) + SoilCol.ShearZX ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(17)
            Dim tempCenterPQ_p As Double
            Dim tempCenterPQ_q As Double
            Dim tempR_sig_p As Double
            Dim tempR_sig_q As Double
            tempCenterPQ_p = CircleAtYzeroXcenter(SoilCol.EffectiveStress + SoilCol.OverburdenStress, temptxystressoverpyz, SoilCol.LateralStress + Math.Abs(SoilCol.StressX), tempr_txz)
            tempCenterPQ_q = CircleAtYzeroXcenter(SoilCol.EffectiveStress + SoilCol.OverburdenStress, temptxystressoverpyz, SoilCol.LateralStress + Math.Abs(SoilCol.StressY), tempr_tyz)
            tempR_sig_p = Math.Sqrt(tempr_txz ^ BinaryResources.GetDouble(11) + Math.Abs(SoilCol.LateralStress + Math.Abs(SoilCol.StressX) - tempCenterPQ_p) ^ BinaryResources.GetDouble(11))
            tempR_sig_q = Math.Sqrt(tempr_tyz ^ BinaryResources.GetDouble(11) + Math.Abs(SoilCol.LateralStress + Math.Abs(SoilCol.StressY) - tempCenterPQ_q) ^ BinaryResources.GetDouble(11))
            ' On a tie, the x-direction circle wins.
            If tempR_sig_p >= tempR_sig_q Then
                SoilCol.PStress = tempCenterPQ_p
                SoilCol.QStress = tempR_sig_p
            Else
                SoilCol.PStress = tempCenterPQ_q
                SoilCol.QStress = tempR_sig_q
            End If
        End Sub

        ''' <summary>
        ''' Intersects the stress path, from the in-situ point (MeanStress, ShearRadius) to the
        ''' current point (PStress, QStress), with the failure line built from the friction angle
        ''' and the cohesion-based field. When the path has no usable slope, the failure value at
        ''' the current PStress is used instead.
        ''' </summary>
        Public Function FindFailurePt(ByRef SoilCol As SoilElement, ByRef UseAbsvalueofL As Boolean) As GraphDrawing2.DataPoint
            Dim tempPFR As GraphDrawing2.DataPoint
            Dim BasicPFR As Double
            ' If the path has no horizontal change, its slope is undefined, so the failure line is
            ' read at the current p.
            If SoilCol.PStress = SoilCol.MeanStress Then
                tempPFR.X = SoilCol.PStress
                tempPFR.Y = FailurePlaneStress(SoilCol.PStress, SoilCol.FrictionAngle, SoilCol.SaturatedUnitWeight)
            Else
                BasicPFR = (SoilCol.QStress - SoilCol.ShearRadius) / (SoilCol.PStress - SoilCol.MeanStress)
                If BasicPFR <> BinaryResources.GetDouble(8) Then
                    Dim sinfrict As Double
                    Dim c As Double
                    sinfrict = Math.Sin(SoilCol.FrictionAngle)
                    c = SoilCol.SaturatedUnitWeight * Math.Sqrt(BinaryResources.GetDouble(9) - sinfrict ^ BinaryResources.GetDouble(11))
                    ' The failure line with intercept c and slope sin φ is intersected with the
                    ' path line through the in-situ point at slope BasicPFR. The results go
                    ' straight into tempPFR.
                    Call GeometryHelpers.LinesInfiniteIntersect(BinaryResources.GetDouble(8), c, sinfrict, CBool(BinaryResources.GetInt(1)), SoilCol.MeanStress, SoilCol.ShearRadius, BasicPFR, tempPFR.X, tempPFR.Y)
                Else
                    tempPFR.X = SoilCol.PStress
                    tempPFR.Y = FailurePlaneStress(SoilCol.PStress, SoilCol.FrictionAngle, SoilCol.SaturatedUnitWeight)
                End If
            End If
            ' The caller's flag can force a non-negative failure ordinate, since that ordinate
            ' later divides the hyperbolic strain.
            If UseAbsvalueofL Then tempPFR.Y = Math.Abs(tempPFR.Y)
            Return tempPFR
        End Function

        ''' <summary>
        ''' Failure q at a given p: p·sin φ plus the cohesion-based term times a power of a function
        ''' of sin φ.
        ''' </summary>
        Public Function FailurePlaneStress(ByRef p As Double, ByRef returnFr As Double, ByRef OBW As Double)
            Dim sinFR As Double = Math.Sin(returnFr)
            Return p * sinFR + OBW * (BinaryResources.GetDouble(9) - sinFR ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(17)
        End Function
        ''' <summary>
        ''' Hyperbolic strain between ShearRadius and a stress capped at a resource multiple of
        ''' FailurePoint.Y. Subtracting the initial strain leaves only the increment.
        ''' </summary>
        Public Function HyperBolicStrain(ByRef ELLayer As Double, ByRef soilcolAB As SoilElement) As Double
            Dim sigLimited As Double = Math.Min(ELLayer, BinaryResources.GetDouble(428) * soilcolAB.FailurePoint.Y)
            Dim epsilin_R As Double = BinaryResources.GetDouble(11) * soilcolAB.ElasticModulus
            Dim strainInitial As Double = HyperbolickBasicStrainEq(soilcolAB.ShearRadius, epsilin_R, soilcolAB.FailurePoint.Y)
            Return CDbl(HyperbolickBasicStrainEq(sigLimited, epsilin_R, soilcolAB.FailurePoint.Y)) - strainInitial
        End Function
        ''' <summary>
        ''' Same as the two-argument form, but starting from ConsolLength and using a different
        ''' resource cap. ElementSettlement calls only this overload.
        ''' </summary>
        Public Function HyperBolicStrain(ByRef ELLayer As Double, ByRef soilcolAB As SoilElement, ByRef ConsolLength As Double) As Double
            Dim sigLimited As Double = Math.Min(ELLayer, BinaryResources.GetDouble(478) * soilcolAB.FailurePoint.Y)
            Dim epsilin_R As Double = BinaryResources.GetDouble(11) * soilcolAB.ElasticModulus
            Dim strainInitial As Double = HyperbolickBasicStrainEq(ConsolLength, epsilin_R, soilcolAB.FailurePoint.Y)
            Return CDbl(HyperbolickBasicStrainEq(sigLimited, epsilin_R, soilcolAB.FailurePoint.Y)) - strainInitial
        End Function
        ''' <summary>
        ''' Hyperbolic stress–strain relation sig / (EpsilinR × (k − sig / ult)). Strain grows
        ''' faster than linearly as sig approaches the ultimate value, and ult must be non-zero.
        ''' </summary>
        Public Function HyperbolickBasicStrainEq(ByRef sig_dp As Double, ByRef EpsilinR As Double, ByRef sig_dR_ult As Double)
            Return sig_dp / (EpsilinR * (BinaryResources.GetDouble(9) - sig_dp / sig_dR_ult))
        End Function
    End Class
End Module
