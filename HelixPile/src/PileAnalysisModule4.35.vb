Partial Friend Module PileAnalysisModule4
    Partial Public Class PileAnalyzer

        ''' <summary>
        ''' Builds the load-settlement curve for a bearing plate with a creep model. Points whose
        ''' stress level is at or below the live-load level each get their own strain, equivalent
        ''' modulus and circular-footing settlement. Points above that level are interpolated
        ''' linearly up to the full-load settlement. Finally one extra point is appended at load dc.
        ''' The caller must have filled PY.P(1..p), and PY.y must be at least as long as PY.P.
        ''' </summary>
        Private Sub SetPYresponse_ExponentialCreep_Plate(ByRef PY As MOD_HelicalPileResults.PYresponse, ByRef dc As Double, ByRef Ec As Double, ByRef CreepEcMultiplier As Double, ByRef Ep As Double, ByRef Rp As Double, ByRef AEp As Double, ByRef Bearingdiameter As Double, ByRef BearingArea As Double, ByRef Ymax_Plates As Double, ByRef AreaEffect As Double, ByVal LivePlus50psf As Double, ByRef IncludeMaxBearingForYatUlt As Boolean)
            Dim Strain As Double
            ' ConstLimit is Ymax_Plates capped by resource 478 and then raised to at least
            ' resource 16. The Max is applied last, so the lower bound wins if the two bounds
            ' cross.
            Dim ConstLimit As Double = Math.Max(Math.Min(BinaryResources.GetDouble(478), Ymax_Plates), BinaryResources.GetDouble(16))
            ' UltLoad_LL is the stress level at the full load dc, offset by Ep. For example, dc =
            ' 100, AEp = 4 and Ep = 5 give 30. It is the top end of the interpolation in the loop.
            Dim UltLoad_LL As Double = dc / AEp + Ep
            Dim LoadStress As Double
            Dim E_creep_Fraction As Double = BinaryResources.GetDouble(9)
            Dim E_equiv As Double
            ' p is taken from P. PY.y is written at the same indices, so both arrays must share
            ' this upper bound.
            Dim p As Integer = PY.P.GetUpperBound(0)
            ' The first point is pinned to resource 8 for both load and settlement, and the loop
            ' starts at index 1.
            PY.P(0) = BinaryResources.GetDouble(8)
            PY.y(0) = BinaryResources.GetDouble(8)
            Dim Uly_i, StrainLL, UlPBearingPlate_From50PSF, UlPBearingPlate_FullLoad As Double
            ' This is the stress level at the live-load fraction. With the numbers above and
            ' LivePlus50psf = 0.5, it is 5 + 25 * 0.5 = 17.5, which lies below UltLoad_LL (30).
            Dim Uly_LL As Double = Ep + dc / AEp * LivePlus50psf
            Uly_i = Uly_LL
            ' The strain is evaluated with Uly_i equal to Uly_LL, so it is the strain exactly at
            ' the live-load level. It sets the modulus used for the live-load reference
            ' settlement.
            StrainLL = ExponentialModel_Strain(Ec, ConstLimit, Uly_i, Ep, Uly_LL, E_creep_Fraction)
            E_equiv = ExponentialModel_EquivalentE(Uly_i, Ep, BinaryResources.GetDouble(8), StrainLL)
            ' This is the same stress as Uly_LL but without the Ep offset, because the footing
            ' settlement takes a plain stress.
            LoadStress = dc / AEp * LivePlus50psf
            ' This is the settlement at the live-load stress. It is the lower anchor of the linear
            ' branch.
            UlPBearingPlate_From50PSF = CDbl(CircularFooting_Settlement(LoadStress, E_equiv, Bearingdiameter, BearingArea))
            ' The full-load settlement is the live-load settlement times AreaEffect. The linear
            ' branch ends at this value when Uly_i reaches UltLoad_LL.
            UlPBearingPlate_FullLoad = UlPBearingPlate_From50PSF * AreaEffect
            '----- Complete PY response to ULtimate Load
            For i As Integer = 1 To p
                ' Each load becomes a stress. Adding Ep puts it on the same scale as Uly_LL and
                ' UltLoad_LL for the branch test.
                LoadStress = PY.P(i) / AEp
                Uly_i = LoadStress + Ep
                ' Points at or below the live-load stress level use the per-point creep strain.
                ' The boundary point itself takes this branch.
                If Uly_i <= Uly_LL Then
                    '-------Locate Strain for current creep segment
                    Strain = ExponentialModel_Strain(Ec, ConstLimit, Uly_i, Ep, Uly_LL, E_creep_Fraction)
                    ' The equivalent modulus is recomputed for each point from its own strain, so
                    ' settlement grows nonlinearly with load up to the live-load level.
                    E_equiv = ExponentialModel_EquivalentE(Uly_i, Ep, BinaryResources.GetDouble(8), Strain)
                    PY.y(i) = CDbl(CircularFooting_Settlement(LoadStress, E_equiv, Bearingdiameter, BearingArea))
                Else
                    ' Linear interpolation between the two anchor settlements. For example, with
                    ' Uly_LL = 17.5, UltLoad_LL = 30 and Uly_i = 23.75, the fraction is 0.5, so y
                    ' lies halfway between the live-load and full-load settlements.
                    PY.y(i) = UlPBearingPlate_From50PSF + (UlPBearingPlate_FullLoad - UlPBearingPlate_From50PSF) * (Uly_i - Uly_LL) / (UltLoad_LL - Uly_LL)
                End If
            Next
            ' The curve grows by one point. ReDim Preserve keeps every computed point, and the new
            ' last point is filled in below.
            p += 1
            ReDim Preserve PY.y(p), PY.P(p)
            ' The final settlement is the previous settlement scaled by CreepEcMultiplier. Its
            ' load is set to dc below.
            PY.y(p) = PY.y(p - 1) * CreepEcMultiplier
            If IncludeMaxBearingForYatUlt Then
                ' When requested, the final settlement is floored at the bearing diameter times
                ' resource 15, so it can only grow here.
                PY.y(p) = Math.Max(PY.y(p), Bearingdiameter * BinaryResources.GetDouble(15))
            End If
            PY.P(p) = dc
        End Sub

        ''' <summary>
        ''' Builds an elastic plate curve with a fixed modulus Ep. The load at index p-1 is forced
        ''' to dc, every point from 0 to p-1 gets footing settlement from P/AEp, and the last point
        ''' repeats load dc with settlement scaled by AreaEffect. Rp is ByRef, so when it equals
        ''' resource 8 the caller's variable also receives resource 103.
        ''' </summary>
        Private Sub SetPYresponse_Linear_Plate(ByRef PY As MOD_HelicalPileResults.PYresponse, ByRef dc As Double, ByRef AreaEffect As Double, ByRef Ep As Double, ByRef AEp As Double, ByRef Bearingdiameter As Double, ByRef Rp As Double, ByRef IncludeMaxBearingForYatUlt As Boolean)
            Dim i As Integer
            Dim p As Integer = PY.P.GetUpperBound(0)
            ' The second-to-last point carries the full load, so the elastic part of the curve
            ' reaches dc before the final AreaEffect step.
            PY.P(p - 1) = dc
            Dim Uly_LL As Double
            If Rp = BinaryResources.GetDouble(8) Then
                Rp = BinaryResources.GetDouble(103)
            End If
            '----- Complete PY response to ULtimate Load
            For i = 0 To p - 1
                ' Unlike the creep method, no Ep offset is added here. The plain stress goes into
                ' the footing settlement along with Ep as the modulus.
                Uly_LL = PY.P(i) / AEp
                PY.y(i) = CDbl(CircularFooting_Settlement(Uly_LL, Ep, Bearingdiameter, Rp))
            Next
            ' The last two points share load dc (set below), so the final segment rises in
            ' settlement only. For example, y(p-1) = 0.4 and AreaEffect = 1.5 give 0.6.
            PY.y(p) = PY.y(p - 1) * AreaEffect
            If IncludeMaxBearingForYatUlt Then
                PY.y(p) = Math.Max(PY.y(p), Bearingdiameter * BinaryResources.GetDouble(15))
            End If
            PY.P(p) = dc
        End Sub

        ''' <summary>
        ''' Re-anchors an existing curve so that its settlement at AdjustedP equals the footing
        ''' settlement computed with AdjustedE. Points below the anchor are replaced by a straight
        ''' line from zero load. Points above are shifted by the same amount, so their increments
        ''' are kept. Nothing changes when AdjustedP is not above resource 8 or when the load cannot
        ''' be located on the curve.
        ''' </summary>
        Public Sub AdjustPYresponseForOCR(ByRef PY As MOD_HelicalPileResults.PYresponse, ByRef AdjustedP As Double, ByRef AdjustedE As Double, ByRef BearingArea As Double, ByRef Bearingdiameter As Double, ByRef r As Double)
            If AdjustedP <= BinaryResources.GetDouble(8) Then Return
            ' The stress is AdjustedP over BearingArea. Together with AdjustedE and r, it gives
            ' the target settlement at the anchor.
            Dim Uly_LL As Double = AdjustedP / BearingArea
            Dim yBearingPlate_at_Load As Double = CDbl(CircularFooting_Settlement(Uly_LL, AdjustedE, Bearingdiameter, r))
            Dim i, p, a1 As Integer
            p = PY.P.GetUpperBound(0)
            ' a1 is the start index of the segment holding AdjustedP, as Find_StartPointInX
            ' reports it. A negative value skips the whole adjustment.
            a1 = GeometryHelpers.Find_StartPointInX(PY.P, AdjustedP)
            If a1 >= 0 Then
                If a1 < p Then
                    ' If the next point's load equals AdjustedP exactly, the anchor moves to that
                    ' point. For example, with P = {0, 50, 100}, AdjustedP = 100 and a1 = 1, a1
                    ' becomes 2, so the point at load 100 is the one replaced.
                    If PY.P(a1 + 1) = AdjustedP Then
                        a1 += 1
                    End If
                End If
                Dim yStart, yDelta As Double
                yStart = PY.y(a1)
                ' yDelta is how far the anchor settlement drops (or rises, if negative) when it is
                ' replaced by the target value.
                yDelta = PY.y(a1) - yBearingPlate_at_Load
                For i = 0 To a1 - 1
                    ' Points below the anchor scale with load. For example, P(i) = 50, AdjustedP =
                    ' 100 and a target of 0.4 give y = 0.2.
                    PY.y(i) = yBearingPlate_at_Load * PY.P(i) / AdjustedP
                Next
                PY.y(a1) = yBearingPlate_at_Load
                For i = a1 + 1 To p
                    ' Later points shift by yDelta. For example, an old anchor y of 0.6 and a
                    ' target of 0.4 give yDelta = 0.2, so an old y of 0.9 becomes 0.7.
                    PY.y(i) -= yDelta
                Next
            End If
        End Sub

        ''' <summary>
        ''' Applies the same factor adjustment to every compression curve and every tension curve at
        ''' one stress point. A Nothing spring array is skipped rather than treated as empty.
        ''' </summary>
        Public Sub AdjustStressPointAxialPY(ByRef SP As MOD_HelicalPileResults.StressPoint, ByRef AdjustFactor_SI As Double, ByRef AdjustFactor_DF As Double, ByVal AdjustSet As Integer)
            Dim j As Integer
            If SP.AxialSpring IsNot Nothing Then
                For j = 0 To SP.AxialSpring.GetUpperBound(0)
                    AdjustPYresponseByFactors(SP.AxialSpring(j), AdjustFactor_SI, AdjustFactor_DF, AdjustSet)
                Next
            End If
            If SP.AxialSpringTension IsNot Nothing Then
                For j = 0 To SP.AxialSpringTension.GetUpperBound(0)
                    AdjustPYresponseByFactors(SP.AxialSpringTension(j), AdjustFactor_SI, AdjustFactor_DF, AdjustSet)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Dispatches on AdjustSet. Only set 0 (the linear scaling) is handled, so any other value
        ''' leaves the curve unchanged.
        ''' </summary>
        Public Sub AdjustPYresponseByFactors(ByRef PY As MOD_HelicalPileResults.PYresponse, ByRef AdjustFactor_SI As Double, ByRef AdjustFactor_DF As Double, Optional ByRef AdjustSet As Integer = 0)
            Select Case AdjustSet
                Case 0 'Adjust the PY values linearly
                    AdjustPYresponseForLinearFactor(PY, AdjustFactor_SI, AdjustFactor_DF)
            End Select
        End Sub

        ''' <summary>
        ''' Scales the curve in place, loads by AdjustFactor_SI and settlements by AdjustFactor_DF.
        ''' It returns early when P is Nothing, or when both factors equal resource 9. PY.y must be
        ''' at least as long as PY.P.
        ''' </summary>
        Public Sub AdjustPYresponseForLinearFactor(ByRef PY As MOD_HelicalPileResults.PYresponse, ByRef AdjustFactor_SI As Double, ByRef AdjustFactor_DF As Double)
            If PY.P Is Nothing Then Return
            If AdjustFactor_SI = BinaryResources.GetDouble(9) And AdjustFactor_DF = BinaryResources.GetDouble(9) Then Return
            Dim i, p As Integer
            p = PY.P.GetUpperBound(0)
            For i = 0 To p
                PY.P(i) *= AdjustFactor_SI
                PY.y(i) *= AdjustFactor_DF
            Next
        End Sub

        ''' <summary>
        ''' Returns an axial stiffness term for the shaft at a helix. An effective area is chosen by
        ''' section case, and that area is then multiplied by E and Ratio and divided by
        ''' HelixDiameter times Scale. A helix diameter not above resource 8 returns resource 8
        ''' directly, skipping the final scaling. The branches are tested in order (external pipe,
        ''' external RC, then section types), and the first match wins. CheckAEffect multiplies the
        ''' area by Settlement_Aeffect over resource 88, but never by less than resource 240.
        ''' </summary>
        Public Shared Function Kaxial_Shaft(ByRef PileAxialIndex As Integer, ByRef SectionProp As MOD_Helical.Helical_Anchor, ByRef HelixDiameter As Double, ByRef ProjectDesignCases As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef GeneralProperty As ProjectInfoHelper.ProjectInfo2, ByRef DL As Boolean, ByRef CheckAEffect As Boolean, ByRef HelixLeadDepth As Double, ByRef HSGeometry As MOD_Helical.Helical_Pile, ByRef LoadLifeResults As MOD_HelicalPileResults.HelicalPileResults) As Double
            Dim s As Double = SectionProp.A
            Dim TDi, TT As Double
            Dim Aeffect As Double = SectionProp.A
            If HelixDiameter <= BinaryResources.GetDouble(8) Then
                Aeffect = BinaryResources.GetDouble(8)
            Else
                ' The external pipe counts only while the helix lead depth is within Lexternal.
                ' Otherwise control falls through to the RC and plain-section cases.
                If SectionProp.HasExternalPipe AndAlso HelixLeadDepth <= HSGeometry.Lexternal Then
                    'Fully External Pipe
                    Aeffect = SectionProp.ExternalPipe.A + SectionProp.A
                    ' The infill term is resource 231 times (Dp - Tp) of the external pipe raised
                    ' to resource 11, minus the shaft's own area. It is then converted by Ec/E so
                    ' it adds to an area expressed against the section's E.
                    Dim ARebarAdj As Double = BinaryResources.GetDouble(231) * (SectionProp.ExternalPipe.Dp - SectionProp.ExternalPipe.Tp) ^ BinaryResources.GetDouble(11) - SectionProp.A
                    ARebarAdj *= SectionProp.Ec / SectionProp.E
                    Aeffect += ARebarAdj
                    If CheckAEffect Then
                        ' The CheckAEffect scale is applied after the infill is added, so it
                        ' covers the pipe, shaft and infill together.
                        Aeffect *= Math.Max(ProjectDesignCases.Settlement_Aeffect / BinaryResources.GetDouble(88), BinaryResources.GetDouble(240))
                    End If
                ElseIf SectionProp.HasExternalRC AndAlso HelixLeadDepth <= HSGeometry.Lexternal Then
                    Dim ConcArea As Double = SectionProp.RC.Area
                    Dim RebarAreaTotal As Double = SectionProp.RC.ReturnTotalLongBarArea
                    ' Rebar area is removed from the gross concrete area. Only this net concrete
                    ' area is added to Aeffect, without a modulus conversion.
                    ConcArea -= RebarAreaTotal
                    Dim AEq As Double = ConcArea * CountryLookup.Concrete(SectionProp.RC.ConcMatIndex).E + RebarAreaTotal & CountryLookup.RebarSteel(SectionProp.RC.RebarMatIndex).E
                    Dim ConcEFactor As Double = BinaryResources.GetDouble(9) / SectionProp.E
                    Aeffect += ConcArea
                    If CheckAEffect Then
                        Aeffect *= Math.Max(ProjectDesignCases.Settlement_Aeffect / BinaryResources.GetDouble(88), BinaryResources.GetDouble(240))
                    End If
                ElseIf SectionProp.SectionType = 0 Then
                    ' Dp and Tp are copied so that design-life steel loss can reduce them without
                    ' touching SectionProp.
                    TDi = SectionProp.Dp : TT = SectionProp.Tp
                    If ProjectDesignCases.ExamineDesignLife And DL Then
                        ' The loss cuts the wall thickness by TlossSteel and the diameter by
                        ' TlossSteel times resource 17. This is applied only when design life is
                        ' examined and DL is set.
                        TDi -= LoadLifeResults.TlossSteel(PileAxialIndex) * BinaryResources.GetDouble(17)
                        TT -= LoadLifeResults.TlossSteel(PileAxialIndex)
                        ' A wall consumed down to resource 8 or below leaves resource 8 as the
                        ' area. Otherwise the nominal A is scaled by the ratio of reduced to
                        ' original PipeA. For example, a ratio of 0.8 turns A = 10 into 8.
                        If TT <= BinaryResources.GetDouble(8) Then
                            Aeffect = BinaryResources.GetDouble(8)
                        Else
                            Dim Awasted As Double = StrutFunctions.PipeA(TDi, TT, BinaryResources.GetInt(17))
                            Dim AEffectOriginal As Double = StrutFunctions.PipeA(SectionProp.Dp, SectionProp.Tp, BinaryResources.GetInt(17))
                            Aeffect = SectionProp.A * Awasted / AEffectOriginal
                        End If
                    End If
                    ' The CheckAEffect scale is applied before any grout is added, so grout area
                    ' is not scaled by it.
                    If CheckAEffect Then
                        Aeffect *= Math.Max(ProjectDesignCases.Settlement_Aeffect / BinaryResources.GetDouble(88), BinaryResources.GetDouble(240))
                    End If
                    If HSGeometry.ShaftIsGrouted Then
                        'Grouted Shaft
                        Dim AGrout As Double = BinaryResources.GetDouble(231) * (SectionProp.Dp - SectionProp.Tp) ^ BinaryResources.GetDouble(11)
                        ' Grout area uses the nominal Dp and Tp rather than the corroded ones, and
                        ' it is converted by Ec/E like the external-pipe infill.
                        AGrout *= SectionProp.Ec / SectionProp.E
                        Aeffect += AGrout
                    End If
                ElseIf SectionProp.SectionType = 1 Then
                    If ProjectDesignCases.ExamineDesignLife And DL Then
                        'For open Ended pipes: A = pi/4 * (D^2 - (DI)^2) = pi/4 * (2*D*T - T^2)
                        'where: D = outside diameter; T = wall thickness; DI = inside diameter  = (D-2*T) = D - 2*K*KCsteel
                        TDi = SectionProp.Dp - BinaryResources.GetDouble(11) * LoadLifeResults.TlossSteel(PileAxialIndex)
                        ' The reduced outer dimension is clamped at resource 8, so the area ratio
                        ' below cannot go negative.
                        TDi = Math.Max(TDi, BinaryResources.GetDouble(8))
                        Dim Ahelix As Double = TDi ^ BinaryResources.GetDouble(11)
                        Dim AEffectOriginal As Double = SectionProp.Dp ^ BinaryResources.GetDouble(11)
                        Aeffect = SectionProp.A * Ahelix / AEffectOriginal
                    End If
                    If CheckAEffect Then
                        Aeffect *= Math.Max(ProjectDesignCases.Settlement_Aeffect / BinaryResources.GetDouble(88), BinaryResources.GetDouble(240))
                    End If
                ElseIf SectionProp.SectionType = BinaryResources.GetInt(3) Then
                    If ProjectDesignCases.ExamineDesignLife And DL Then
                        ' For this type, the loss reduces the outer dimension once and enlarges
                        ' the inner term by the same loss. The ratio is floored at resource 8, so
                        ' a fully consumed section gives resource 8 times A.
                        TDi = SectionProp.Dp - LoadLifeResults.TlossSteel(PileAxialIndex)
                        TDi = Math.Max(TDi, BinaryResources.GetDouble(8))
                        Dim Ahelix As Double = TDi ^ BinaryResources.GetDouble(11) - (SectionProp.Dp - SectionProp.Tp + LoadLifeResults.TlossSteel(PileAxialIndex)) ^ BinaryResources.GetDouble(11)
                        Dim AEffectOriginal As Double = SectionProp.Dp ^ BinaryResources.GetDouble(11) - (SectionProp.Dp - SectionProp.Tp) ^ BinaryResources.GetDouble(11)
                        Aeffect = SectionProp.A * Math.Max(Ahelix / AEffectOriginal, BinaryResources.GetDouble(8))
                    End If
                    If CheckAEffect Then
                        Aeffect *= Math.Max(ProjectDesignCases.Settlement_Aeffect / BinaryResources.GetDouble(88), BinaryResources.GetDouble(240))
                    End If
                End If
                ' Final conversion. For example, an area of 2, E = 100, Ratio = 1, HelixDiameter =
                ' 10 and Scale = 1 give 20.
                Aeffect = Aeffect * SectionProp.E * GeneralProperty.Ratio / (HelixDiameter * GeneralProperty.Scale)
            End If
            Kaxial_Shaft = Aeffect
        End Function

        ''' <summary>
        ''' The non-helical counterpart of Kaxial_Shaft. It takes A_Effect(False) and Ec from the
        ''' section table entry and applies the same diameter and scale conversion. Only
        ''' HelixDiameter, SectionKey and GeneralProps affect the result.
        ''' </summary>
        Public Function Kaxial_ShaftNH(ByRef PileAxialIndex As Integer, ByRef HelixDiameter As Double, ByVal SectionKey As Integer, ByRef ProjectDesignCases As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef GeneralProps As ProjectInfoHelper.ProjectInfo2, ByRef DL As Boolean, ByRef CheckAEffect As Boolean, ByRef HelixLeadDepth As Double) As Double
            Dim AEffect As Double = CountryLookup.NonHelicalSections(SectionKey).A_Effect(False)
            If HelixDiameter <= BinaryResources.GetDouble(8) Then
                AEffect = BinaryResources.GetDouble(8)
            Else
                AEffect = AEffect * CountryLookup.NonHelicalSections(SectionKey).Ec * GeneralProps.Ratio / (HelixDiameter * GeneralProps.Scale)
            End If
            Return AEffect
        End Function

        ''' <summary>
        ''' Divides the effective area by the helix diameter. When the diameter is not above
        ''' resource 8, it returns resource 8 to avoid dividing by it.
        ''' </summary>
        Public Function DX_Spring(ByRef A_Effect As Double, ByRef HelixDiameter As Double) As Double
            If HelixDiameter > BinaryResources.GetDouble(8) Then
                DX_Spring = A_Effect / HelixDiameter
            Else
                DX_Spring = BinaryResources.GetDouble(8)
            End If
        End Function

        ''' <summary>
        ''' Cuts a curve at settlement ymax. Find_VALatX gives the load yNew at ymax and the segment
        ''' index p. Points 0 to p are kept, and point p+1 becomes (ymax, yNew). If p is already the
        ''' last index, or the value is not found, the curve is left unchanged. ProjectInfo is not
        ''' read.
        ''' </summary>
        Public Shared Sub SettlementPYtrim(ByRef PY As MOD_HelicalPileResults.PYresponse, ByRef ProjectInfo As ProjectInfoHelper.ProjectInfo2, ByRef ymax As Double)
            Dim yNew As Double
            Dim p As Integer
            If GeometryHelpers.Find_VALatX(PY.y, PY.P, ymax, yNew, p) Then
                If p < (PY.y.GetUpperBound(0)) Then
                    ' ReDim Preserve to upper bound p+1 drops every point beyond p+1 before the
                    ' new endpoint is written.
                    ReDim Preserve PY.y(p + 1), PY.P(p + 1)
                    PY.y(p + 1) = ymax
                    PY.P(p + 1) = yNew
                End If
            End If
        End Sub

        ''' <summary>
        ''' Same trimming as SettlementPYtrim, kept as a separate entry point for tension curves. It
        ''' cuts at settlement ymax and keeps points up to the crossing segment.
        ''' </summary>
        Public Shared Sub SettlementPYtrimTension(ByRef PY As MOD_HelicalPileResults.PYresponse, ByRef ProjectInfo As ProjectInfoHelper.ProjectInfo2, ByRef ymax As Double)
            Dim yNew As Double
            Dim p As Integer
            If GeometryHelpers.Find_VALatX(PY.y, PY.P, ymax, yNew, p) Then
                If p < (PY.y.GetUpperBound(0)) Then
                    ReDim Preserve PY.y(p + 1), PY.P(p + 1)
                    PY.y(p + 1) = ymax
                    PY.P(p + 1) = yNew
                End If
            End If
        End Sub

        ''' <summary>
        ''' For one stage, runs each acceptance criterion against the pile curve. Each criterion
        ''' builds its own curve into PYcriteria(StagesIndex).PY(j). For ultimate criteria, the
        ''' intersection with the pile curve gives Pult and yUlt. The bearing factor of safety then
        ''' gives Pall = Pult / FS, and yAll is read from the pile curve at Pall. The PY array is
        ''' reallocated on every call, so earlier criterion curves for this stage are discarded.
        ''' </summary>
        Private Sub PerformAcceptanceTests(ByRef StagesIndex As Integer, ByRef Ymax_Helical As Double, ByRef HelixSection As MOD_Helical.Helical_Anchor, ByRef ProjectInfo As ProjectInfoHelper.ProjectInfo2, ByRef Criteria() As FailureCriteria.CriterionSettings, ByRef ProjectDesignCases As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef LoadResults As MOD_HelicalPileResults.HelicalPileResults, ByRef HelixGeo As MOD_Helical.Helical_Pile, ByVal MultiplePYmethods As Boolean)
            Dim CriteriaCount As Integer = Criteria.GetUpperBound(0)
            LoadResults.PYcriteria(StagesIndex).PY = New MOD_HelicalPileResults.PYresponse(CriteriaCount) {}
            Dim FSj As Double
            If Not MultiplePYmethods Then
                For j As Integer = 0 To CriteriaCount
                    ' The criterion curve must exist before UltimateLoadFromAcceptanceCriteria
                    ' runs, because that function reads its first two points.
                    Criteria(j).SetPYgraphPYresponse(LoadResults.PYcriteria(StagesIndex).PY(j), Ymax_Helical, ProjectInfo, HelixGeo, HelixSection, ProjectDesignCases, StagesIndex, LoadResults)
                    If Criteria(j).IsUltimateCriterion Then
                        LoadResults.PYcriteria(StagesIndex).HasPult(j) = UltimateLoadFromAcceptanceCriteria(LoadResults.PYresponse(StagesIndex), Criteria(j), LoadResults.PYcriteria(StagesIndex).PY(j), LoadResults.PYcriteria(StagesIndex).yUlt(j), LoadResults.PYcriteria(StagesIndex).Pult(j))
                        If LoadResults.PYcriteria(StagesIndex).HasPult(j) Then
                            designSection.Return_FS_ShaftHelical(StagesIndex, designSection, HelixGeo.ShaftIsGrouted, ProjectDesignCases)
                            FSj = designSection.Return_FS_BearingHelical(StagesIndex, designSection, ProjectDesignCases)
                            ' For example, Pult = 120 and FS = 2 give Pall = 60. yAll is then
                            ' looked up on the pile curve, not on the criterion curve.
                            LoadResults.PYcriteria(StagesIndex).Pall(j) = LoadResults.PYcriteria(StagesIndex).Pult(j) / FSj
                            LoadResults.PYcriteria(StagesIndex).yAll(j) = ReturnYatP(LoadResults.PYresponse(StagesIndex), LoadResults.PYcriteria(StagesIndex).Pall(j))
                        End If
                    End If
                Next
            Else
                For j As Integer = 0 To CriteriaCount
                    Criteria(j).SetPYgraphPYresponse(LoadResults.PYcriteria(StagesIndex).PY(j), Ymax_Helical, ProjectInfo, HelixGeo, HelixSection, ProjectDesignCases, StagesIndex, LoadResults)
                    ' With multiple PY methods, the criterion settlements are scaled by resource 3
                    ' before the intersection. This is the only difference from the other branch.
                    GeometryHelpers.Array_Multiply(LoadResults.PYcriteria(StagesIndex).PY(j).y, BinaryResources.GetDouble(3))
                    If Criteria(j).IsUltimateCriterion Then
                        LoadResults.PYcriteria(StagesIndex).HasPult(j) = UltimateLoadFromAcceptanceCriteria(LoadResults.PYresponse(StagesIndex), Criteria(j), LoadResults.PYcriteria(StagesIndex).PY(j), LoadResults.PYcriteria(StagesIndex).yUlt(j), LoadResults.PYcriteria(StagesIndex).Pult(j))
                        If LoadResults.PYcriteria(StagesIndex).HasPult(j) Then
                            designSection.Return_FS_ShaftHelical(StagesIndex, designSection, HelixGeo.ShaftIsGrouted, ProjectDesignCases)
                            FSj = designSection.Return_FS_BearingHelical(StagesIndex, designSection, ProjectDesignCases)
                            LoadResults.PYcriteria(StagesIndex).Pall(j) = LoadResults.PYcriteria(StagesIndex).Pult(j) / FSj
                            LoadResults.PYcriteria(StagesIndex).yAll(j) = ReturnYatP(LoadResults.PYresponse(StagesIndex), LoadResults.PYcriteria(StagesIndex).Pall(j))
                        End If
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' The non-helical version of the acceptance tests. The criterion builder is told the load
        ''' direction through Reverse, and the resource-3 scaling is applied only for multiple
        ''' methods. When a soil code or multiple codes are in use, the factor of safety can be
        ''' replaced by the stage's geotechnical PultGEO/PallGEO ratio. It returns at once when
        ''' Criteria is Nothing.
        ''' </summary>
        Private Sub PerformAcceptanceTestsNH(ByRef StagesIndex As Integer, ByRef PileProject As CountryLookup.ProjectModel, ByRef Ymax_Helical As Double, ByRef ProjectInfo As ProjectInfoHelper.ProjectInfo2, ByRef Criteria() As FailureCriteria.CriterionSettings, ByRef ProjectDesignCases As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef HelixGeo As MOD_Helical.Helical_Pile, ByRef LoadResults As MOD_HelicalPileResults.HelicalPileResults, Optional ByVal MultiplePYmethods As Boolean = False)
            If Criteria Is Nothing Then Return
            Dim CriteriaCount As Integer = Criteria.GetUpperBound(0)
            LoadResults.PYcriteria(StagesIndex).PY = New MOD_HelicalPileResults.PYresponse(CriteriaCount) {}
            Dim FSj As Double
            For j As Integer = 0 To CriteriaCount
                Dim Reverse As Integer = 1
                ' A stage load Fx below resource 8 is treated as reversed, and Reverse = -1 is
                ' passed to the criterion builder.
                If LoadResults.Fx(StagesIndex) < BinaryResources.GetDouble(8) Then Reverse = -1
                '-----------------------------  IMPORTANT  ------------------------------------------
                '           Must have: Ymax_Helical as y_totalCorroded  (y_original' - y TotalAxialWear)
                '           I.e. this input NEEDS to be the corroded ymax!!!
                '------------------------------------------------------------------------------------
                Criteria(j).SetPYgraphPYresponseNH(LoadResults.PYcriteria(StagesIndex).PY(j), Ymax_Helical, ProjectInfo, HelixGeo, ProjectDesignCases, StagesIndex, Reverse, LoadResults, PileProject)
                If MultiplePYmethods Then
                    GeometryHelpers.Array_Multiply(LoadResults.PYcriteria(StagesIndex).PY(j).y, BinaryResources.GetDouble(3))
                End If
                If Criteria(j).IsUltimateCriterion Then
                    LoadResults.PYcriteria(StagesIndex).HasPult(j) = UltimateLoadFromAcceptanceCriteria(LoadResults.PYresponse(StagesIndex), Criteria(j), LoadResults.PYcriteria(StagesIndex).PY(j), LoadResults.PYcriteria(StagesIndex).yUlt(j), LoadResults.PYcriteria(StagesIndex).Pult(j))
                    If LoadResults.PYcriteria(StagesIndex).HasPult(j) Then
                        designSection.Return_FS_ShaftHelical(StagesIndex, designSection, HelixGeo.ShaftIsGrouted, ProjectDesignCases)
                        FSj = designSection.Return_FS_BearingHelical(StagesIndex, designSection, ProjectDesignCases)
                        If designSection.Stages(StagesIndex).SoilCode_Use Or designSection.Stages(StagesIndex).UseMultipleCodes Then
                            If LoadResults.Fx(StagesIndex) >= BinaryResources.GetDouble(8) Then
                                If LoadResults.PallGEO(StagesIndex) > BinaryResources.GetDouble(8) Then
                                    ' The bearing factor is kept unless the allowable value is
                                    ' above resource 8. For example, PultGEO = 200 and PallGEO =
                                    ' 80 give FS = 2.5.
                                    FSj = LoadResults.PultGEO(StagesIndex) / LoadResults.PallGEO(StagesIndex)
                                End If
                            Else
                                'Reversed Loads
                                If Math.Abs(LoadResults.PallGEOtension(StagesIndex)) > BinaryResources.GetDouble(8) Then
                                    ' The absolute value keeps the tension factor positive even
                                    ' though both tension values carry the reversed sign.
                                    FSj = Math.Abs(LoadResults.PultGEOtension(StagesIndex) / LoadResults.PallGEOtension(StagesIndex))
                                End If
                            End If
                        End If
                        LoadResults.PYcriteria(StagesIndex).Pall(j) = LoadResults.PYcriteria(StagesIndex).Pult(j) / FSj
                        LoadResults.PYcriteria(StagesIndex).yAll(j) = ReturnYatP(LoadResults.PYresponse(StagesIndex), LoadResults.PYcriteria(StagesIndex).Pall(j))
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Finds where an acceptance criterion meets the pile curve and writes the ultimate load
        ''' and settlement through the ByRef outputs. KF is the slope of the criterion's first
        ''' segment, so CriteriaPY needs at least two points with different settlements. Without
        ''' DefineFromSlope, the line through the first criterion point is intersected with the pile
        ''' curve. With DefineFromSlope, a point of given slope on the pile curve is intersected
        ''' with lines from the origin.
        ''' </summary>
        Private Function UltimateLoadFromAcceptanceCriteria(ByRef PY As MOD_HelicalPileResults.PYresponse, ByRef CriteriaGraph As FailureCriteria.CriterionSettings, ByRef CriteriaPY As MOD_HelicalPileResults.PYresponse, ByRef ReportYult As Double, ByRef ReportPult As Double) As Boolean
            Dim KF As Double = (CriteriaPY.P(1) - CriteriaPY.P(0)) / (CriteriaPY.y(1) - CriteriaPY.y(0))
            Dim yi, Pi As Double
            Dim PointFound As Boolean
            Dim SlopeLatY, SlopeLatP As Double
            If CriteriaGraph.DefineFromSlope = False Then
                ' The result is True only when an intersection is found. Otherwise the report
                ' values are left as they were.
                PointFound = StageArrayUtils.Find_Line_SurfaceIntersection(CriteriaPY.y(0), CriteriaPY.P(0), KF, yi, Pi, PY.y, PY.P, True)
                If PointFound Then
                    UltimateLoadFromAcceptanceCriteria = True
                    ReportPult = Pi
                    ReportYult = yi
                End If
            Else
                Dim KF_Ymax As Double = BinaryResources.GetDouble(9)
                If KF >= BinaryResources.GetDouble(8) Then
                    ' Finds the point on the pile curve whose slope is mSlope times KF_Ymax, which
                    ' is resource 9. That point anchors a line of slope mSlope.
                    CriteriaGraph.FindPYatSlope(PY, CriteriaGraph.mSlope * KF_Ymax, SlopeLatY, SlopeLatP)
                    '------------ inputs are for Lower AC Bound Response ---------------------
                    GeometryHelpers.LinesInfiniteIntersect(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetDouble(9) / KF, False, SlopeLatP, SlopeLatY, CriteriaGraph.mSlope, yi, Pi)
                    ' When the first intersection lies at or beyond the slope point, KF is rebuilt
                    ' from the pile curve's first segment, the intersection is redone, and the
                    ' criterion's second point is moved to it.
                    If yi >= SlopeLatP Then
                        KF = (PY.P(1) - PY.P(0)) / (PY.y(1) - PY.y(0))
                        GeometryHelpers.LinesInfiniteIntersect(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetDouble(9) / KF, False, SlopeLatP, SlopeLatY, CriteriaGraph.mSlope, yi, Pi)
                        CriteriaPY.P(1) = yi
                        CriteriaPY.y(1) = Pi
                    End If
                    ReportPult = yi
                    ReportYult = Pi
                    ' The criterion arrays are resized to GetInt(15) points. The entries at
                    ' GetInt(3) and GetInt(2) are overwritten with the reported values and the
                    ' slope point, so they appear on the criterion curve.
                    ReDim Preserve CriteriaPY.P(BinaryResources.GetInt(15) - 1), CriteriaPY.y(BinaryResources.GetInt(15) - 1)
                    CriteriaPY.P(BinaryResources.GetInt(3)) = ReportPult
                    CriteriaPY.y(BinaryResources.GetInt(3)) = ReportYult
                    CriteriaPY.P(BinaryResources.GetInt(2)) = SlopeLatP
                    CriteriaPY.y(BinaryResources.GetInt(2)) = SlopeLatY
                    UltimateLoadFromAcceptanceCriteria = True
                Else
                    'find point on CPI graph assuming anticipated PY response occurs, and that the unfactored P = PYresponse latP
                    KF *= BinaryResources.GetDouble(3)
                    Dim PY_2xE As New MOD_HelicalPileResults.PYresponse
                    PileResultCopier.CopyPYresponse(PY, PY_2xE)
                    GeometryHelpers.Array_Multiply(PY_2xE.y, BinaryResources.GetDouble(3))
                    CriteriaGraph.FindPYatSlope(PY_2xE, CriteriaGraph.mSlope * KF_Ymax, SlopeLatY, SlopeLatP)
                    '------------ inputs are for Upper AC Bound Response ---------------------
                    GeometryHelpers.LinesInfiniteIntersect(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetDouble(9) / KF, False, SlopeLatP, SlopeLatY, CriteriaGraph.mSlope, yi, Pi)
                    If yi >= SlopeLatP Then
                        KF = (PY_2xE.P(1) - PY.P(0)) / (PY_2xE.y(1) - PY_2xE.y(0))
                        GeometryHelpers.LinesInfiniteIntersect(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetDouble(9) / KF, False, SlopeLatP, SlopeLatY, CriteriaGraph.mSlope, yi, Pi)
                        CriteriaPY.P(1) = yi
                        CriteriaPY.y(1) = Pi
                    End If
                    ReportPult = yi
                    ReportYult = -Pi
                    ' The criterion points are written as on the other branch, but the function
                    ' result stays at its default False here. Callers therefore skip the
                    ' allowable-load step for this criterion.
                    ReDim Preserve CriteriaPY.P(BinaryResources.GetInt(15) - 1), CriteriaPY.y(BinaryResources.GetInt(15) - 1)
                    CriteriaPY.P(BinaryResources.GetInt(3)) = ReportPult
                    CriteriaPY.y(BinaryResources.GetInt(3)) = ReportYult
                    CriteriaPY.P(BinaryResources.GetInt(2)) = SlopeLatP
                    CriteriaPY.y(BinaryResources.GetInt(2)) = SlopeLatY
                End If
            End If
        End Function

        ''' <summary>
        ''' Picks the governing design values for a stage. Among active ultimate criteria that found
        ''' a Pult, the one with the smallest Pall wins, and its Pall, Pult, yAll and yUlt become
        ''' the GEO values. On a tie the earlier criterion is kept. With no qualifying criterion,
        ''' the loads stay at resource 3 and the settlements at resource 8.
        ''' </summary>
        Private Sub SetDesignLoads_PYresponseList(ByRef StagesIndex As Integer, ByRef Criteria() As FailureCriteria.CriterionSettings, ByRef LoadResults As MOD_HelicalPileResults.HelicalPileResults)
            LoadResults.PYcriteria(StagesIndex).PallGEO = BinaryResources.GetDouble(3)
            LoadResults.PYcriteria(StagesIndex).PultGEO = BinaryResources.GetDouble(3)
            LoadResults.PYcriteria(StagesIndex).yALLGEO = BinaryResources.GetDouble(8)
            LoadResults.PYcriteria(StagesIndex).yUltGEO = BinaryResources.GetDouble(8)
            Dim FoundCriterion As Boolean
            For j As Integer = 0 To Criteria.GetUpperBound(0)
                If Criteria(j).IsUltimateCriterion Then
                    If LoadResults.PYcriteria(StagesIndex).HasPult(j) And Criteria(j).IsActive And Criteria(j).IsUltimateCriterion Then
                        If Not FoundCriterion Then
                            LoadResults.PYcriteria(StagesIndex).PallGEO = LoadResults.PYcriteria(StagesIndex).Pall(j)
                            LoadResults.PYcriteria(StagesIndex).PultGEO = LoadResults.PYcriteria(StagesIndex).Pult(j)
                            LoadResults.PYcriteria(StagesIndex).yALLGEO = LoadResults.PYcriteria(StagesIndex).yAll(j)
                            LoadResults.PYcriteria(StagesIndex).yUltGEO = LoadResults.PYcriteria(StagesIndex).yUlt(j)
                            FoundCriterion = True
                        Else
                            ' A strict less-than is used, so a later criterion must lower Pall to
                            ' replace the current choice.
                            If LoadResults.PYcriteria(StagesIndex).Pall(j) < LoadResults.PYcriteria(StagesIndex).PallGEO Then
                                LoadResults.PYcriteria(StagesIndex).PallGEO = LoadResults.PYcriteria(StagesIndex).Pall(j)
                                LoadResults.PYcriteria(StagesIndex).PultGEO = LoadResults.PYcriteria(StagesIndex).Pult(j)
                                LoadResults.PYcriteria(StagesIndex).yALLGEO = LoadResults.PYcriteria(StagesIndex).yAll(j)
                                LoadResults.PYcriteria(StagesIndex).yUltGEO = LoadResults.PYcriteria(StagesIndex).yUlt(j)
                            End If
                        End If
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Raises the stage stress checks with the settlement-based ratio. Stages whose PallGEO is
        ''' not above resource 8 are skipped. Negative primary loads are lifted to resource 8 before
        ''' dividing. Each check array only grows, since Max keeps any higher ratio already stored.
        ''' designSection is not read.
        ''' </summary>
        Public Sub SetStressRatios_PYresponseList(ByRef designSection As SummaryTableBuilder.DesignSection, ByRef LoadResults As MOD_HelicalPileResults.HelicalPileResults, ByRef LoadCase As Loads.LoadGroup)
            If LoadResults.PYcriteria IsNot Nothing Then
                Dim StressRatio As Double
                Dim StagesCount As Integer = LoadResults.PYcriteria.GetUpperBound(0)
                For k As Integer = 0 To StagesCount
                    If LoadResults.PYcriteria(k).PallGEO > BinaryResources.GetDouble(8) Then
                        ' For example, a primary load of 50 with PallGEO = 100 gives 0.5, which
                        ' replaces a stored check only if that check is lower.
                        StressRatio = Math.Max(LoadCase.AxialPrimary(k), BinaryResources.GetDouble(8)) / LoadResults.PYcriteria(k).PallGEO
                        LoadResults.StressCheckGEOcomp(k) = Math.Max(LoadResults.StressCheckGEOcomp(k), StressRatio)
                        LoadResults.StressCheckGEO(k) = Math.Max(LoadResults.StressCheckGEO(k), StressRatio)
                        LoadResults.StressCheck(k) = Math.Max(LoadResults.StressCheck(k), StressRatio)
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Returns True when any stage's load-to-PallGEO ratio exceeds SettlementRatioCritical,
        ''' which keeps the Double default of zero because it is never assigned. MinPultGEO starts
        ''' at resource 252 and ends as the smallest PallGEO among those stages, despite its name.
        ''' When PYcriteria is Nothing, MinPultGEO is not touched and the result is False.
        ''' </summary>
        Public Function PYresponseList_CriticalPallGEO(ByRef designSection As SummaryTableBuilder.DesignSection, ByRef MinPultGEO As Double, ByRef LoadResults As MOD_HelicalPileResults.HelicalPileResults, ByRef LoadCase As Loads.LoadGroup) As Boolean
            Dim SettlementRatioCritical As Double
            If LoadResults.PYcriteria IsNot Nothing Then
                Dim StressRatio As Double
                MinPultGEO = BinaryResources.GetDouble(252)
                Dim StagesCount As Integer = LoadResults.PYcriteria.GetUpperBound(0)
                For k As Integer = 0 To StagesCount
                    If LoadResults.PYcriteria(k).PallGEO > BinaryResources.GetDouble(8) Then
                        StressRatio = Math.Max(LoadCase.AxialPrimary(k), BinaryResources.GetDouble(8)) / LoadResults.PYcriteria(k).PallGEO
                        If StressRatio > SettlementRatioCritical Then
                            MinPultGEO = Math.Min(MinPultGEO, LoadResults.PYcriteria(k).PallGEO)
                            PYresponseList_CriticalPallGEO = True
                        End If
                    End If
                Next
            End If
        End Function

        ''' <summary>
        ''' Runs the stone-column settlement path for one stage, and the order of steps matters. The
        ''' nonlinear analysis fills the stage's pile curve, and trimming at Settlement_Ymax then
        ''' sets its last point. The bounded Fy_Used is then passed as the Ymax_Helical input of the
        ''' non-helical acceptance tests using the settlement criteria table. Design loads follow
        ''' only when capacity is defined from settlement.
        ''' </summary>
        Public Sub PerformSettlementAnalysisStoneColumn(ByRef StagesIndex As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef cCase As SoilCodeDefaults.SoilCodeSet,
                                                  ByRef BoringData As BoringHelpers.Boring, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByVal ShaftIsGrouted As Boolean, ByRef LoadResults As MOD_HelicalPileResults.HelicalPileResults,
                                                  ByRef ProjectDesignCases As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef HelixGeo As MOD_Helical.Helical_Pile, ByRef PileProject As CountryLookup.ProjectModel)
            Dim Fy_Used As Double
            If ShaftIsGrouted Then
                ' The grouted yield value is used only when the shaft is grouted, and the plain
                ' stage value otherwise.
                Fy_Used = LoadResults.Fy_Grouted(StagesIndex)
            Else
                Fy_Used = LoadResults.Fy(StagesIndex)
            End If
            PerformSettlementAnalysis_NonLinearPileSection(StagesIndex, designSection, cCase, BoringData, soilLayers, ShaftIsGrouted, HelixGeo, ProjectDesignCases, LoadResults)
            SettlementPYtrim(LoadResults.PYresponse(StagesIndex), designSection.ProjectInfo, ProjectDesignCases.Settlement_Ymax)
            ' This reads the last load of the curve after trimming, so trimming must come first.
            ' Fy_Used is capped at resource 50 times that load.
            Fy_Used = Math.Min(Fy_Used, BinaryResources.GetDouble(50) * LoadResults.PYresponse(StagesIndex).P(LoadResults.PYresponse(StagesIndex).P.GetUpperBound(0)))
            PerformAcceptanceTestsNH(StagesIndex, PileProject, Fy_Used, designSection.ProjectInfo, CodeTables.PileSettlementCriteria, ProjectDesignCases, designSection, HelixGeo, LoadResults)
            ' Without DefineCapFromSettlement, the criterion results are stored but the GEO design
            ' values stay as set elsewhere.
            If ProjectDesignCases.DefineCapFromSettlement Then SetDesignLoads_PYresponseList(StagesIndex, CodeTables.PileSettlementCriteria, LoadResults)
        End Sub

        ''' <summary>
        ''' Sums non-helical pile weight at the stage's stress points. One weight is computed per Li
        ''' segment, in Li order, from its concrete section, and the list is passed to
        ''' CalculatePileWeightOnStressPoints together with the project's material tables.
        ''' </summary>
        Public Shared Function PileWeight_NH(ByRef StagesIndex As Integer, ByRef UI_Opt As Integer, ByRef ProjectInfo As ProjectInfoHelper.ProjectInfo2, ByRef HelixGeo As MOD_Helical.Helical_Pile, ByRef LoadResults As MOD_HelicalPileResults.HelicalPileResults, ByRef project As CountryLookup.ProjectModel) As Double
            Dim NHSectionWeights As New List(Of Double)
            For i As Integer = 1 To HelixGeo.Li.Count
                ' The loop is 1-based, so Li(i - 1) is the current segment. The section is read
                ' from the non-helical table through a late-bound CallByName property get and cast
                ' to ConcreteSection.
                Dim NHSection As SectionModule.ConcreteSection = CType(CallByName(CountryLookup.NonHelicalSections(HelixGeo.Li(i - 1).NonHelicalIndex), TextDecoder.Decode("", 59228), CallType.Get), SectionModule.ConcreteSection)
                ' Negative material indices are raised to 0, so GetWeight always receives an index
                ' of at least 0 into the material tables.
                NHSection.ConcMatIndex = Math.Max(NHSection.ConcMatIndex, 0)
                NHSection.RebarMatIndex = Math.Max(NHSection.RebarMatIndex, 0)
                NHSectionWeights.Add(NHSection.GetWeight(ProjectInfo, project.Concrete, project.StructuralMaterials, project.Steel, project.RebarSteel))
            Next
            ' Nothing is passed in place of a section argument, and only the per-segment weights
            ' and stress points of StagesIndex feed the sum.
            Return CalculatePileWeightOnStressPoints(LoadResults.StressPoints(StagesIndex), NHSectionWeights, UI_Opt, ProjectInfo, Nothing, project.Concrete, project.Steel, project.StructuralMaterials, HelixGeo, project)
        End Function
    End Class
End Module
