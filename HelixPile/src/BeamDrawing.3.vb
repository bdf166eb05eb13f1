Imports System.Runtime.CompilerServices

Partial Module BeamDrawing
    Partial Public Class WallElement

#Region "Report Results Functions"
        ''' <summary>
        ''' Builds the per-node and per-stage envelopes for one element from its 2D result arrays,
        ''' which are indexed as (node, stage). It then computes moment and shear demand/capacity
        ''' ratios and records where each peak occurs. Nstages is used as an inclusive upper index,
        ''' so the stage arrays get Nstages + 1 slots. Every envelope starts from zero, so max
        ''' envelopes are never below 0 and min envelopes never above 0.
        ''' </summary>
        Public Sub Calculate_ResultEnvelope(ByRef StageResults As WallElement, ByRef E As SummaryTableBuilder.DesignSection, ByRef IgnoreNaNs As Boolean, ByRef UseMinMaxEnvelope As Boolean)
            ' CBool(1) is True, so every exception caught below is shown in a message box rather
            ' than skipped silently.
            Dim newResults As Boolean = CBool(1)
            Dim M1max As Integer = StageResults.Elevations.GetUpperBound(0)
            Dim Nstages As Integer = E.GetNumberOfStages()

            'INITIALIZE RESULTS
            StageResults.MaxMomentIndex = (0)
            ' All scalar summaries restart at zero so that repeated calls on the same element do
            ' not carry peaks from an earlier run.
            StageResults.StageCount = (0)
            StageResults.Depth2 = (0)
            StageResults.Span = (0)
            StageResults.MaxMomentStage = (0)
            StageResults.MinMomentStage = (0)
            StageResults.CriticalModulusTop = (0)
            StageResults.CriticalModulusBottom = (0)
            StageResults.CriticalShearAreaI = (0)
            StageResults.CriticalShearAreaJ = (0)
            StageResults.Area = (0)
            StageResults.Inertia = (0)
            StageResults.Density = (0)
            StageResults.Allowance = (0)
            StageResults.MaxStressCheckRatio = (0)
            StageResults.OpeningCount = (0)
            StageResults.StageIndex = (0)
            StageResults.MaxStressStageV = (0)
            StageResults.ChannelCount = (0)
            StageResults.ElementCount = (0)
            StageResults.LastIndex = (0)
            StageResults.MaxAxial = (0)
            StageResults.Pmax = (0)
            StageResults.GlobalSpringMomentI = (0)
            StageResults.GlobalSpringMomentJ = (0)

            StageResults.GlobalMaxStress = (0)
            StageResults.Depth = (0)

            ' ReDim without Preserve clears the node envelopes to zero. Node envelopes are sized
            ' by Elevations, while stage summaries are sized by Nstages.
            Dim MaxM1 As Integer = StageResults.Elevations.GetUpperBound(0)
            ReDim StageResults.EnvelopeMaxMoment(MaxM1 + 0)
            ReDim StageResults.EnvelopeMinMoment(MaxM1 + 0)
            ReDim StageResults.Curvatures(MaxM1 + 0)
            ReDim StageResults.EnvelopeMaxShearJ(MaxM1 + 0)
            ReDim StageResults.EnvelopeMinShearI(MaxM1 + 0)
            ReDim StageResults.EnvelopeMinShearJ(MaxM1 + 0)

            ' The original labels on these ReDims (MI max, Vmax, StressCheck max and so on) give
            ' the quantity each stage slot later holds.
            ReDim StageResults.CoefficientsA(Nstages + 0) 'MI max array
            ReDim StageResults.CoefficientsB(Nstages + 0) 'MI min array
            ReDim StageResults.Buckling(Nstages + 0) 'Vmax array
            ReDim StageResults.ShearRatioNegative(Nstages + 0) 'Vmin array
            ReDim StageResults.AxialForceMax(Nstages + 0) 'Pmax array
            ReDim StageResults.AxialForceMin(Nstages + 0) 'Pmin array
            ReDim StageResults.ElementLoads(Nstages + 0)
            ReDim StageResults.NodalLimitsL(Nstages + 0)
            ReDim StageResults.Frequencies(Nstages + 0) 'StressCheck max array
            ReDim StageResults.Masses(Nstages + 0) 'StressCheckM max array
            ReDim StageResults.NodalCoefB(Nstages + 0)
            ReDim StageResults.Areas(Nstages + 0)
            ReDim StageResults.CircumferentialForces(Nstages + 0)
            ReDim StageResults.Buckled(Nstages + 0)
            ReDim StageResults.BucklingStresses(Nstages + 0)

            Dim i As Integer, N As Integer

            ' Pass 1 folds every stage's moments, shears and axial results into node envelopes,
            ' per-stage extremes and whole-element peaks.
            For i = 0 To Nstages

                ' When STAT_Use and UseSprings are both set, stages flagged bk on the first wall
                ' skip the node loop. They still reach cont_i_loop, but their per-stage arrays are
                ' still zero.
                If E.STAT_Use Then
                    If E.UseSprings And E.Walls(0).Stages(i).bk Then
                        GoTo cont_i_loop
                    End If
                End If

                ' The node range is capped at the shorter of the MomentI rows and the
                ' Elevations-sized envelopes, so a result matrix longer than the geometry is never
                ' written past the envelope bounds.
                For N = 0 To Math.Min(StageResults.MomentI.GetUpperBound(0), StageResults.EnvelopeMaxMoment.GetUpperBound(0)) Step 1
                    'bending moment
                    Try
                        ' The I-end and J-end moments are both merged into the same node envelope.
                        ' For example, MomentI = 5 and MomentJ = -3 give a max of 5 and a min of
                        ' -3 at that node.
                        StageResults.EnvelopeMaxMoment(N) = Math.Max(StageResults.EnvelopeMaxMoment(N), StageResults.MomentI(N, i))
                        If StageResults.EnvelopeMaxMoment(N) > Math.Abs(StageResults.Span) Then
                            StageResults.MaxMomentIndex = N
                            ' Span is stored negated. The test against Math.Abs(Span) therefore
                            ' compares against the largest max-moment found so far, and Span ends
                            ' as minus that peak, with its node in MaxMomentIndex and its stage in
                            ' MaxMomentStage.
                            StageResults.Span = -StageResults.EnvelopeMaxMoment(N)
                            StageResults.MaxMomentStage = i
                        End If
                        ' Depth2 holds the magnitude of the most negative moment. Its node goes to
                        ' StageCount and its stage to MinMomentStage.
                        StageResults.EnvelopeMinMoment(N) = Math.Min(StageResults.EnvelopeMinMoment(N), StageResults.MomentI(N, i))
                        If StageResults.EnvelopeMinMoment(N) < -StageResults.Depth2 Then
                            StageResults.Depth2 = -StageResults.EnvelopeMinMoment(N)
                            StageResults.StageCount = N
                            StageResults.MinMomentStage = i
                        End If

                        ' The per-stage moment extremes are kept with the sign flipped.
                        ' CoefficientsA(i) ends as the largest -M and CoefficientsB(i) as the
                        ' smallest -M, and the zero start clamps them to at least 0 and at most 0
                        ' respectively.
                        If StageResults.CoefficientsA(i) < -StageResults.MomentI(N, i) Then
                            StageResults.CoefficientsA(i) = -StageResults.MomentI(N, i)
                        End If
                        If StageResults.CoefficientsB(i) > -StageResults.MomentI(N, i) Then
                            StageResults.CoefficientsB(i) = -StageResults.MomentI(N, i)
                        End If

                        StageResults.EnvelopeMaxMoment(N) = Math.Max(StageResults.EnvelopeMaxMoment(N), StageResults.MomentJ(N, i))
                        If StageResults.EnvelopeMaxMoment(N) > Math.Abs(StageResults.Span) Then
                            StageResults.MaxMomentIndex = N
                            StageResults.Span = -StageResults.EnvelopeMaxMoment(N)
                            StageResults.MaxMomentStage = i
                        End If
                        StageResults.EnvelopeMinMoment(N) = Math.Min(StageResults.EnvelopeMinMoment(N), StageResults.MomentJ(N, i))
                        If StageResults.EnvelopeMinMoment(N) < -StageResults.Depth2 Then
                            StageResults.Depth2 = -StageResults.EnvelopeMinMoment(N)
                            StageResults.StageCount = N
                            StageResults.MinMomentStage = i
                        End If

                        If StageResults.CoefficientsA(i) < -StageResults.MomentJ(N, i) Then
                            StageResults.CoefficientsA(i) = -StageResults.MomentJ(N, i)
                        End If
                        If StageResults.CoefficientsB(i) > -StageResults.MomentJ(N, i) Then
                            StageResults.CoefficientsB(i) = -StageResults.MomentJ(N, i)
                        End If

                        'shear force
                        StageResults.Curvatures(N) = Math.Max(StageResults.Curvatures(N), StageResults.ShearI(N, i))
                        StageResults.EnvelopeMaxShearJ(N) = Math.Max(StageResults.EnvelopeMaxShearJ(N), StageResults.ShearJ(N, i))
                        ' Inertia becomes the largest positive shear found at either end of any
                        ' node, across all stages processed.
                        If StageResults.Inertia < StageResults.Curvatures(N) Or StageResults.Inertia < StageResults.EnvelopeMaxShearJ(N) Then
                            StageResults.Inertia = Math.Max(StageResults.Inertia, StageResults.EnvelopeMaxShearJ(N))
                            StageResults.Inertia = Math.Max(StageResults.Inertia, StageResults.Curvatures(N))
                        End If
                        StageResults.EnvelopeMinShearI(N) = Math.Min(StageResults.EnvelopeMinShearI(N), StageResults.ShearI(N, i))
                        StageResults.EnvelopeMinShearJ(N) = Math.Min(StageResults.EnvelopeMinShearJ(N), StageResults.ShearJ(N, i))
                        ' Area mirrors Inertia for the most negative shear, so it ends at 0 or
                        ' below.
                        If StageResults.Area > StageResults.EnvelopeMinShearI(N) Or StageResults.Area > StageResults.EnvelopeMinShearJ(N) Then
                            StageResults.Area = Math.Min(StageResults.Area, StageResults.EnvelopeMinShearJ(N))
                            StageResults.Area = Math.Min(StageResults.Area, StageResults.EnvelopeMinShearI(N))
                        End If

                        ' Buckling(i) and ShearRatioNegative(i) are per-stage shear extremes,
                        ' taken over both ends of every node in that stage.
                        StageResults.Buckling(i) = Math.Max(StageResults.ShearI(N, i), StageResults.Buckling(i))
                        StageResults.Buckling(i) = Math.Max(StageResults.ShearJ(N, i), StageResults.Buckling(i))
                        StageResults.ShearRatioNegative(i) = Math.Min(StageResults.ShearI(N, i), StageResults.ShearRatioNegative(i))
                        StageResults.ShearRatioNegative(i) = Math.Min(StageResults.ShearJ(N, i), StageResults.ShearRatioNegative(i))
                    Catch ex As Exception
                        ' Each Try block only guards its own group of results, so one missing
                        ' array does not stop the others from being enveloped for this node.
                        If newResults Then
                            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "")
                        End If
                    End Try

                    Try
                        'Axial Force
                        StageResults.AxialForceMax(i) = Math.Max(StageResults.AxialForce(N, i), StageResults.AxialForceMax(i))
                        ' The axial extremes are kept per stage here and reduced to element-wide
                        ' peaks after the node loop.
                        StageResults.AxialForceMin(i) = Math.Min(StageResults.AxialForce(N, i), StageResults.AxialForceMin(i))

                        ' Only active stages contribute to ElementLoads and NodalLimitsL, so
                        ' inactive stages leave those slots at zero.
                        If StageResults.ActiveFlags(i) Then
                            StageResults.ElementLoads(i) = Math.Max(StageResults.ElementLoads(i), StageResults.ResultMatrixH(N, i))
                            StageResults.NodalLimitsL(i) = Math.Max(StageResults.NodalLimitsL(i), StageResults.ResultMatrixI(N, i))
                        Else
                        End If

                    Catch ex As Exception
                        If newResults Then
                            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "")
                        End If
                    End Try

                    'UNMODIFIED STRESS CHECKS    
                    Try
                        ' Each stage keeps the largest and smallest of AxialGrid and AxialLoadJ
                        ' over all its nodes. These are reduced to element-wide values at the
                        ' start of pass 2.
                        StageResults.Areas(i) = Math.Max(StageResults.Areas(i), Math.Max(StageResults.AxialGrid(N, i), StageResults.AxialLoadJ(N, i)))
                        StageResults.CircumferentialForces(i) = Math.Min(StageResults.CircumferentialForces(i), Math.Min(StageResults.AxialGrid(N, i), StageResults.AxialLoadJ(N, i)))
                    Catch ex As Exception
                        If newResults Then
                            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "")
                        End If
                    End Try
                Next
' Skipped stages jump here, so their zeroed slots still take part in the reductions below without
' changing a peak that has already started from zero.
cont_i_loop:
                ' Pmax is the largest stage axial maximum (at least 0), and MaxAxial is the
                ' smallest stage axial minimum (at most 0).
                StageResults.Pmax = Math.Max(StageResults.Pmax, StageResults.AxialForceMax(i))
                StageResults.MaxAxial = Math.Min(StageResults.MaxAxial, StageResults.AxialForceMin(i))
                ' The spring results are reduced only over active stages, which matches how the
                ' per-stage slots were filled above.
                If StageResults.ActiveFlags(i) Then
                    StageResults.GlobalSpringMomentI = Math.Max(StageResults.ElementLoads(i), StageResults.GlobalSpringMomentI)
                    StageResults.GlobalSpringMomentJ = Math.Max(StageResults.NodalLimitsL(i), StageResults.GlobalSpringMomentJ)
                Else
                End If

            Next
            Dim MiMax As Double
            Dim MiMin As Double
            Dim VjMax As Double
            Dim VjMin As Double
            Dim iMaxM As Double
            Dim iMinM As Double
            Dim iMaxV As Double
            Dim iMinV As Double
            Dim MjMax As Double
            Dim MjMin As Double
            Dim ViMax As Double
            Dim ViMin As Double
            Dim ModificaitonFactorI As Double
            Dim ModificaitonFactorJ As Double
            Dim iMaxN As Integer
            Dim iMaxI As Integer
            Dim jMaxN As Integer
            Dim jMaxI As Integer
            Dim ShearCapMax As Double
            Dim ShearCapMin As Double
            Dim ShearFactorI As Double
            Dim ShearFactorJ As Double
            Dim VcMax As Double
            Dim VcMin As Double
            Dim iMaxVN As Integer
            Dim iMaxVI As Integer
            Dim jMaxVN As Integer
            Dim jMaxVI As Integer
            For i = 0 To Nstages
                Try
                    ' This reduces the per-stage axial-grid extremes from pass 1 into
                    ' GlobalMaxStress and Depth. Errors here are ignored.
                    StageResults.GlobalMaxStress = Math.Max(StageResults.GlobalMaxStress, StageResults.Areas(i))
                    StageResults.Depth = Math.Min(StageResults.Depth, StageResults.CircumferentialForces(i))
                Catch ex As Exception
                End Try
                'STRESS CHECK MODIFIED    'CAPTURE INITIAL ENVELOPE 
                For N = 0 To StageResults.MomentI.GetUpperBound(0)
                    MiMax = Math.Max(StageResults.MomentI(N, i), .0F)
                    MiMin = Math.Max(-StageResults.MomentI(N, i), .0F)
                    MiMax = Math.Max(StageResults.MomentJ(N, i), MiMax)
                    MiMin = Math.Max(-StageResults.MomentJ(N, i), MiMin)
                    ' The capacities are ModulusTop for positive moment and StiffnessMatrix for
                    ' negative moment, read at the same node and stage.
                    MjMax = StageResults.ModulusTop(N, i)
                    MjMin = StageResults.StiffnessMatrix(N, i)
                    ' The ratio is demand over capacity. It is 99 when there is demand but the
                    ' capacity is zero or negative, and 0 when there is no demand. With capacities
                    ' 30 and 8 in the example above, the ratios are 0.4 and 0.5.
                    If MiMax <> 0 Then
                        If MjMax > 0 Then
                            ModificaitonFactorI = MiMax / MjMax
                        Else
                            ModificaitonFactorI = 99
                        End If
                    Else
                        ModificaitonFactorI = .0F
                    End If
                    ' iMaxM starts at 0, so only a strictly larger positive ratio moves the
                    ' recorded peak. The capacity and (node, stage) of the first peak are kept on
                    ' ties.
                    If ModificaitonFactorI > iMaxM Then
                        ViMax = MjMax
                        iMaxM = ModificaitonFactorI
                        iMaxN = N
                        iMaxI = i
                    Else
                    End If
                    If MiMin <> 0 Then
                        If MjMin > 0 Then
                            ModificaitonFactorJ = MiMin / MjMin
                        Else
                            ModificaitonFactorJ = 99
                        End If
                    Else
                        ModificaitonFactorJ = .0F
                    End If
                    If ModificaitonFactorJ > iMinM Then
                        ViMin = MjMin
                        iMinM = ModificaitonFactorJ
                        jMaxN = N
                        jMaxI = i
                    Else
                    End If
                    Try
                        ' StressCheckM holds the governing ratio of the two moment directions, 0.5
                        ' in the example above.
                        StageResults.StressCheckM(N, i) = Math.Max(Math.Abs(ModificaitonFactorI), Math.Abs(ModificaitonFactorJ))
                        ' Only when the min/max envelope option is on is StressCheck raised to the
                        ' moment ratio. SetEnvelopes passes False, so there StressCheck keeps
                        ' whatever values it already holds.
                        If UseMinMaxEnvelope AndAlso StageResults.StressCheckM(N, i) > StageResults.StressCheck(N, i) Then
                            StageResults.StressCheck(N, i) = StageResults.StressCheckM(N, i)
                        End If
                    Catch ex As Exception
                    End Try
                    ' Masses(i) is the worst moment ratio of stage i and Frequencies(i) the worst
                    ' StressCheck of stage i, while Density is the worst StressCheck across all
                    ' stages.
                    Try : StageResults.Masses(i) = Math.Max(StageResults.Masses(i), StageResults.StressCheckM(N, i)) : Catch ex As Exception : End Try
                    Try : StageResults.Frequencies(i) = Math.Max(StageResults.Frequencies(i), StageResults.StressCheck(N, i)) : Catch ex As Exception : End Try
                    Try : StageResults.Density = Math.Max(StageResults.StressCheck(N, i), StageResults.Density) : Catch ex As Exception : End Try
                Next 'N
            Next
            ' Allowance is the governing moment ratio over the whole element. On a tie between
            ' directions, the location is taken from the negative-moment side.
            StageResults.Allowance = Math.Max(Math.Abs(iMinM), Math.Abs(iMaxM))

            If Math.Abs(iMinM) < Math.Abs(iMaxM) Then
                StageResults.StageIndex = iMaxI
                StageResults.ElementCount = iMaxN
            Else
                StageResults.StageIndex = jMaxI
                StageResults.ElementCount = jMaxN
            End If
            ' When no positive ratio was found in a direction, the reported capacity falls back to
            ' MjMax or MjMin as left by the final node and stage visited.
            If iMinM = 0 Then ViMin = MjMin
            If iMaxM = 0 Then ViMax = MjMax
            StageResults.CriticalModulusTop = ViMax
            StageResults.CriticalModulusBottom = ViMin

            For i = 0 To Nstages
                For N = 0 To StageResults.MomentI.GetUpperBound(0)
                    ' The ends' most negative shear is clamped to at most 0 in VjMax, and the most
                    ' positive to at least 0 in VjMin. For example, ShearI = -6 and ShearJ = 9
                    ' give VjMax = -6 and VjMin = 9.
                    VjMax = Math.Min(StageResults.ShearI(N, i), StageResults.ShearJ(N, i))
                    VjMin = Math.Max(StageResults.ShearI(N, i), StageResults.ShearJ(N, i))
                    VjMax = Math.Min(.0F, VjMax)
                    VjMin = Math.Max(.0F, VjMin)
                    ' A NaN at either end propagates through Math.Min and Math.Max. The demand is
                    ' then treated as zero and ShearI at that node and stage is overwritten with
                    ' 0.
                    If Double.IsNaN(VjMax) Then
                        VjMax = .0F : StageResults.ShearI(N, i) = .0F
                    End If
                    If Double.IsNaN(VjMin) Then
                        VjMin = .0F : StageResults.ShearI(N, i) = .0F
                    End If

                    ' ElasticModulusMajor is the capacity for negative shear and Compliance for
                    ' positive shear. With capacities 20 and 30, the example above gives ratios of
                    ' 0.3 and 0.3.
                    ShearCapMax = StageResults.ElasticModulusMajor(N, i)
                    ShearCapMin = StageResults.Compliance(N, i)
                    ShearFactorI = 0.0R
                    ShearFactorJ = 0.0R

                    ' Unlike the moment check, only a capacity of exactly zero gives 99, and
                    ' Math.Abs keeps the ratio positive even when the capacity is negative.
                    If VjMax <> 0 Then

                        If ShearCapMax <> 0 Then
                            ShearFactorI = Math.Abs(VjMax / ShearCapMax)
                        Else
                            ShearFactorI = 99
                        End If
                    End If
                    ' Peak tracking here works as in the moment pass: the peak must be strictly
                    ' larger than the one held, and the first location is kept on ties.
                    If ShearFactorI > iMaxV Then
                        VcMax = ShearCapMax
                        iMaxV = ShearFactorI
                        iMaxVN = N
                        iMaxVI = i
                    End If

                    If VjMin <> 0 Then
                        If ShearCapMin <> 0 Then
                            ShearFactorJ = Math.Abs(VjMin / ShearCapMin)
                        Else
                            ShearFactorJ = 99
                        End If
                    End If
                    If ShearFactorJ > iMinV Then
                        VcMin = ShearCapMin
                        iMinV = ShearFactorJ
                        jMaxVN = N
                        jMaxVI = i
                    End If

                    ' StressCheckV gets the governing shear ratio, or 99 if the arrays cannot be
                    ' written. NodalCoefB(i) then keeps the worst value for each stage.
                    Try : StageResults.StressCheckV(N, i) = Math.Max(ShearFactorI, ShearFactorJ)
                    Catch ex As Exception : StageResults.StressCheckV(N, i) = 99
                    End Try
                    Try : StageResults.NodalCoefB(i) = Math.Max(StageResults.NodalCoefB(i), StageResults.StressCheckV(N, i))
                    Catch ex As Exception
                    End Try
                Next
            Next

            ' MaxStressCheckRatio is the governing shear ratio. Its stage and node go to
            ' MaxStressStageV and LastIndex, with ties resolved to the positive-shear side.
            StageResults.MaxStressCheckRatio = Math.Max(Math.Abs(iMaxV), Math.Abs(iMinV))
            If Math.Abs(iMinV) < Math.Abs(iMaxV) Then
                StageResults.MaxStressStageV = iMaxVI
                StageResults.LastIndex = iMaxVN
            Else
                StageResults.MaxStressStageV = jMaxVI
                StageResults.LastIndex = jMaxVN
            End If

            ' These fallbacks test the ShearFactorI and ShearFactorJ left by the final node and
            ' stage. When either is zero, the matching reported capacity is replaced by that final
            ' node's capacity.
            If ShearFactorJ = 0 Then VcMin = ShearCapMin
            If ShearFactorI = 0 Then VcMax = ShearCapMax
            StageResults.CriticalShearAreaI = VcMax
            StageResults.CriticalShearAreaJ = VcMin

            ' E is shared across calls and MaxDemand is never reset here, so it accumulates the
            ' largest Allowance over every element processed with this section.
            E.MaxDemand = Math.Max(E.MaxDemand, StageResults.Allowance)

        End Sub

        ''' <summary>
        ''' Runs the envelope calculation on each element in list order against the same design
        ''' section. The results are written into each element, not into the instance this method is
        ''' called on.
        ''' </summary>
        Public Sub SetEnvelopes(ByRef Elements As List(Of WallElement), ByRef Section As SummaryTableBuilder.DesignSection)
            If Elements.Count = 0 Then
            Else
                Dim i As Integer
                Dim N As Integer = Elements.Count - 1
                For i = 0 To N Step 1
                    ' Called with the min/max envelope option off, so StressCheck is read but
                    ' never raised by the moment ratios.
                    Calculate_ResultEnvelope(Elements(i), Section, CBool(True), CBool(False))
                Next
            End If
        End Sub
        ''' <summary>
        ''' Merges each source element into the target at the same list index. A Sources list
        ''' shorter than Targets throws inside the loop, and the catch silently leaves the remaining
        ''' targets unmerged.
        ''' </summary>
        Public Sub SetGlobalEnvelope(ByRef Targets As List(Of WallElement), ByRef Sources As List(Of WallElement))
            If Targets.Count = 0 Then Exit Sub
            Try
                Dim i As Integer
                Dim N As Integer = Targets.Count - 1
                For i = 0 To N Step 1
                    ' Each target merges into itself through the single-element overload, so the
                    ' instance used for the call does not matter.
                    Targets.Item(i).SetGlobalEnvelope(Targets.Item(i), Sources.Item(i))
                Next
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Widens the target's global envelopes with one source's stage envelopes, which lets
        ''' results from several runs accumulate. The target must already hold starting values,
        ''' normally from SetInitialGlobalEnvelope.
        ''' </summary>
        Public Sub SetGlobalEnvelope(ByRef Target As WallElement, ByRef Source As WallElement)
            Dim imax1, imax2, i As Integer
            Try
                imax1 = Target.Elevations.GetUpperBound(0)
                imax2 = Source.Elevations.GetUpperBound(0)
                ' Only nodes present in both elements are merged, so a longer target keeps its
                ' existing values past the source's length.
                For i = 0 To Math.Min(imax1, imax2) Step 1
                    Target.Eccentricities(i) = Math.Max(Target.Eccentricities(i), Source.EnvelopeMaxMoment(i))
                    Target.GlobalMinMoment(i) = Math.Min(Target.GlobalMinMoment(i), Source.EnvelopeMinMoment(i))
                    Target.EnvelopeMaxPrimary(i) = Math.Max(Target.EnvelopeMaxPrimary(i), Source.Curvatures(i))
                    Target.EnvelopeMaxSecondary(i) = Math.Min(Target.EnvelopeMaxSecondary(i), Source.EnvelopeMinShearI(i))
                    Target.Costs(i) = Math.Max(Target.Costs(i), Source.EnvelopeMaxShearJ(i))
                    Target.EnvelopeMinSecondary(i) = Math.Min(Target.EnvelopeMinSecondary(i), Source.EnvelopeMinShearJ(i))
                Next
                ' Span is a negated peak, so taking the Min keeps the larger peak magnitude in
                ' AxialEnvelope. For example, spans of -8 and -11 give -11.
                Target.AxialEnvelope = Math.Min(Target.AxialEnvelope, Source.Span)
                Target.Angle = Math.Max(Target.Angle, Source.Depth2)
                Target.Friction = Math.Max(Target.Friction, Source.Inertia)
                Target.GlobalMinShearLimit = Math.Min(Target.GlobalMinShearLimit, Source.Area)
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Seeds the global envelopes of every element from its own stage envelopes. If one element
        ''' throws, the catch stops the loop and the elements after it are left unseeded.
        ''' </summary>
        Public Sub SetInitialGlobalEnvelope(ByRef Elements As List(Of WallElement))
            If Elements.Count = 0 Then Exit Sub
            Try
                Dim i As Integer
                Dim N As Integer = Elements.Count - 1
                For i = 0 To N Step 1
                    Elements.Item(i).SetInitialGlobalEnvelope(Elements.Item(i))
                Next
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Copies the stage envelopes into the global envelope arrays as the starting point for
        ''' later SetGlobalEnvelope merges. The global arrays must already be at least as long as
        ''' Elevations.
        ''' </summary>
        Public Sub SetInitialGlobalEnvelope(ByRef Element As WallElement)
            Dim i As Integer, imax1 As Integer
            imax1 = Element.Elevations.GetUpperBound(0)
            For i = 0 To imax1 Step 1 'set the initial global envelope
                Element.Eccentricities(i) = Element.EnvelopeMaxMoment(i)
                Element.GlobalMinMoment(i) = Element.EnvelopeMinMoment(i)
                Element.EnvelopeMaxPrimary(i) = Element.Curvatures(i)
                Element.EnvelopeMaxSecondary(i) = Element.EnvelopeMinShearI(i)
                Element.Costs(i) = Element.EnvelopeMaxShearJ(i)
                Element.EnvelopeMinSecondary(i) = Element.EnvelopeMinShearJ(i)
            Next
            ' The scalar peaks are copied as they stand, including the negated Span, so later
            ' Min/Max merges compare like with like.
            Element.AxialEnvelope = Element.Span
            Element.Angle = Element.Depth2
            Element.Friction = Element.Inertia
            Element.GlobalMinShearLimit = Element.Area
        End Sub
#End Region

        ''' <summary>
        ''' Converts the five length fields by the factor U.L. Each call multiplies again, so
        ''' calling it twice applies the conversion twice.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            'Defines Wall Length in the current units
            XPosition *= U.L
            Top *= U.L
            Bottom *= U.L
            Left *= U.L
            Xoff *= U.L
            ' With rounding on, the lengths are rounded to U.h decimal places after scaling.
            If DoRound Then
                XPosition = Math.Round(XPosition, U.h)
                Top = Math.Round(Top, U.h)
                Bottom = Math.Round(Bottom, U.h)
                Left = Math.Round(Left, U.h)
                Xoff = Math.Round(Xoff, U.h)
            Else
            End If
        End Sub

#Region "Wall Collection"
        ''' <summary>
        ''' Appends one stage slot to IsActive and WallProperty so both arrays keep the same length.
        ''' The arrays must already hold at least one stage, because the new slot is filled from the
        ''' previous one.
        ''' </summary>
        Public Sub AddStage()
            Dim k As Integer = IsActive.GetUpperBound(0)
            k = k + 1
            ReDim Preserve IsActive(k)
            ReDim Preserve WallProperty(k)
            ' The new stage starts with the same active flag and property value as the last
            ' existing stage.
            IsActive(k) = IsActive(k - 1)
            WallProperty(k) = WallProperty(k - 1)
        End Sub
        ''' <summary>
        ''' Removes the stage at Index from both per-stage arrays. Any error, such as an
        ''' out-of-range index, is swallowed and leaves the arrays as GeometryHelpers left them.
        ''' </summary>
        Public Sub DeleteStage(ByRef Index As Integer)
            ' Deletion only happens when more than one stage exists, so the last remaining stage
            ' can never be removed.
            If IsActive.GetUpperBound(0) > 0 Then
                Try
                    GeometryHelpers.Array_RemoveItem(IsActive, Index)
                    GeometryHelpers.Array_RemoveItem(WallProperty, Index)
                Catch ex As Exception
                End Try
            Else
            End If
        End Sub
        ''' <summary>
        ''' Inserts a new stage at Index in both arrays, seeded with the current entry at Index.
        ''' Index is an Object, so the array accesses are late-bound, and any failure is swallowed.
        ''' </summary>
        Public Sub InsertStage(ByRef Index As Object)
            Try
                GeometryHelpers.Array_InsertPoint(IsActive, IsActive(Index), Index)
                GeometryHelpers.Array_InsertPoint(WallProperty, WallProperty(Index), Index)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Adds a stage to every element so all elements keep matching stage counts.
        ''' </summary>
        Public Sub AddStage(ByRef Elements As List(Of WallElement))
            Dim i As Integer, N As Integer
            If Elements.Count <> 0 Then
                N = Elements.Count - 1
                For i = 0 To N Step 1
                    Elements.Item(i).AddStage()
                Next
            End If
        End Sub
        ''' <summary>
        ''' Deletes the same stage index from every element. Each element still keeps at least one
        ''' stage.
        ''' </summary>
        Public Sub DeleteStage(ByRef Index As Integer, ByRef Elements As List(Of WallElement))
            Dim i As Integer, N As Integer
            If Elements.Count <> 0 Then
                N = Elements.Count - 1
                For i = 0 To N Step 1
                    Elements.Item(i).DeleteStage(Index)
                Next
            Else : End If
        End Sub
        ''' <summary>
        ''' Inserts a stage at the same index in every element, keeping stage positions aligned
        ''' across the list.
        ''' </summary>
        Public Sub InsertStage(ByRef Index As Integer, ByRef Elements As List(Of WallElement))
            Dim i As Integer, N As Integer
            If Elements.Count <> 0 Then
                N = Elements.Count - 1
                For i = 0 To N Step 1
                    Elements.Item(i).InsertStage(Index)
                Next
            End If
        End Sub
#End Region

    End Class
End Module
