Partial Module SlopeStability2
    Partial Public Class SlopeAnalysis
        ''' <summary>
        ''' Builds a pool of trial slip surfaces for one stage and analyzes each one. It can first
        ''' try a surface built from the stage's main line. It then either sweeps entry and exit
        ''' abscissas between the AUTO_ limits or pairs nodes from entry and exit lists. Next it
        ''' refines the best surface by moving its ends, runs the final analysis with nail
        ''' mobilization, and adds more candidates. Every exit except the initial-line one passes
        ''' through CopyResults, which stamps shared settings onto each candidate. The returned flag
        ''' depends on whether any candidate has a result.
        ''' </summary>
        Public Function AutoSearchSetInitial(ByRef candidates As List(Of NailAnalysisContext), ByRef Nslides As Int32,
                                             ByRef Index As Int32, ByRef DS As SummaryTableBuilder.DesignSection,
                                             ByRef Codes As SoilCodeDefaults.SoilCodeSet, ByRef Side As Int32,
                                             ByRef vGp As BoringHelpers.Boring, ByRef Layer As List(Of EarthPressure.SoilLayer2),
                                             ByRef SL As SlopeSearchSettings,
                                             ByRef Windex As Int32,
                                             ByRef Points As SlipPoint(,),
                                             ByRef id As SlopeAnalysis,
                                             ByRef xyText As TextBox,
                                             ByRef GroupNo As Int32, ByRef Co As Boolean,
                                             ByRef Strengths() As Double, ByRef Weights() As Double,
                                             ByRef UseFlag As Boolean, ByRef MinFactor As Double, ByRef MaxFactor As Double,
                                             ByRef Logger As FileUtilities.LogFile, ByRef Reverse_Curvature_Rule As Boolean,
                                             ByRef ProjectSettings As CountryLookup.ProjectModel, ByRef Main As HelixPile.FormMainNew,
                                             ByVal slidesLimit As Boolean) As Boolean

            ' ff is used only as the last argument to BaseSliceChecksAreProper in the refinement
            ' stage.
            Dim ff As Boolean = CBool(BinaryResources.GetInt(0))
            Dim statusText As String

            With Me

                Dim Slide As New SurfaceLineModule.SurfaceLine
                ' cnt counts status updates during refinement. When it passes Tol_cnt, the text
                ' box is cleared and counting restarts.
                Dim cnt As Int32 = CInt(BinaryResources.GetInt(1))
                Dim Tol_cnt As Int32 = CInt(BinaryResources.GetInt(21))
                Dim Final_Fs As Double = BinaryResources.GetDouble(320)
                Dim vdx As Double
                Dim dist As Double
                Dim A_act As Double = SL.A_act
                Dim A_pas As Double = SL.PassiveArea
                ' This instance's DR_Side takes Side here. Every fresh context created later
                ' (objx, jad, x4) copies this value into its LeftSlipData.
                DR_Side = Side
                Dim nX As Int32 = BinaryResources.GetInt(1)
                Dim nY As Int32 = BinaryResources.GetInt(1)
                ' The grid spans DeltaX and DeltaZ from the centre point. With CenterX 4, DeltaX
                ' 10 and XSteps 5, Xmax is 14 and DX is 2. Because these are Double divisions, an
                ' XSteps or YSteps of zero gives an infinite or NaN step rather than an exception.
                Dim Xmin As Double = SL.CenterX
                Dim Xmax As Double = Xmin + SL.DeltaX
                Dim Ymin As Double = SL.CenterY
                Dim Ymax As Double = Ymin + SL.DeltaZ
                Dim DX As Double = (Xmax - Xmin) / SL.XSteps
                Dim DY As Double = (Ymax - Ymin) / SL.YSteps
                nX = BinaryResources.GetInt(1)
                nY = BinaryResources.GetInt(1)

                Dim rowIdx As Int32
                Dim colIdx As Int32
                Dim jps As Int32
                Dim jadtol As Int32
                Dim ntotal As Int32
                Dim which As Int32
                Dim BreaktheLoop As Boolean
                Dim FoundSlide As Boolean
                Dim Result As Int32
                Dim pivotPoint As SlipPoint
                Dim lockFlag As Boolean
                Dim auxFlag As Boolean
                Dim pt1, pt2, ptoriginal As GraphDrawing2.DataPoint
                pt1 = New GraphDrawing2.DataPoint
                pt2 = New GraphDrawing2.DataPoint
                ptoriginal = New GraphDrawing2.DataPoint

                ' pt1 and pt2 are the block points ordered by X, so pt1 always has the smaller or
                ' equal X. A start of (12,3) and an end of (5,1) give pt1 (5,1) and pt2 (12,3).
                ' They feed only CallSoilNailMobilization.
                pt1.X = SL.BlockPointStart.X
                pt1.Y = SL.BlockPointStart.Y
                pt2.X = SL.BlockPointEnd.X
                pt2.Y = SL.BlockPointEnd.Y
                If SL.BlockPointEnd.X < SL.BlockPointStart.X Then
                    pt2.X = SL.BlockPointStart.X
                    pt2.Y = SL.BlockPointStart.Y
                    pt1.X = SL.BlockPointEnd.X
                    pt1.Y = SL.BlockPointEnd.Y
                End If

                ' VB array dimensions are upper bounds, hence the minus one. The new array
                ' replaces the caller's Points through ByRef and is later shared by every
                ' candidate.
                Points = New SlipPoint(nX + BinaryResources.GetInt(0) - 1, nY + BinaryResources.GetInt(0) - 1) {}

                Dim slope_angle As Double

                slope_angle = SL.Rotation * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)

                ' The stage's NailForcesCopied flag is set before the search. It is set again only
                ' after the final analysis has copied nail forces into DS.
                DS.Walls(BinaryResources.GetInt(1)).Stages(Index).NailForcesCopied = CBool(BinaryResources.GetInt(1))

                ' Math.Max raises a BL_Ndiv below the resource floor up to that floor.
                Dim nod As Int32 = Math.Max(SL.BL_Ndiv, BinaryResources.GetInt(1))
                Dim A2 As New GraphDrawing2.DataPoint
                Dim A3 As New GraphDrawing2.DataPoint

                ' rowIdx and colIdx are never assigned, so as Int32 locals they are zero. Only
                ' Points(0,0) is seeded with the search origin.
                Points(rowIdx, colIdx).X = Xmin
                Points(rowIdx, colIdx).Y = Ymin
                Points(rowIdx, colIdx).IsSelected = CBool(BinaryResources.GetInt(1))
                Final_Fs = BinaryResources.GetDouble(320)
                Dim FS As Double

                'INITIAL SLIDING SURFACE
                Dim ctx As New NailAnalysisContext
                ' ctx starts with a copy of this analysis in its LeftSlipData. Its three surfaces
                ' serve as the working trial (GroundSurface), the best so far (WaterSurface) and a
                ' backup of the best (SectionSurface).
                Copy(Me, ctx.LeftSlipData)

                Dim Tolerance As Double
                ' Tolerance scales ForceTolerance by a resource divisor and is clamped from below
                ' by Math.Max. It is used only for the base slice checks during refinement.
                Tolerance = SL.ForceTolerance / BinaryResources.GetDouble(88)
                Tolerance = Math.Max(Tolerance, BinaryResources.GetDouble(240))

                Dim n_sweeps As Int32 = BinaryResources.GetInt(16)
                Dim arsp As Double
                ' arsp holds the lowest accepted factor of safety. A trial replaces the best only
                ' when it comes in below arsp, so the resource start value caps the first
                ' acceptance.
                arsp = BinaryResources.GetDouble(86)

                Dim DXia As Double
                Dim DXid As Double
                Dim _XLi As Double
                Dim _XRi As Double
                ' DXia steps the left end up from AUTO_XLmin, and DXid steps the right end down
                ' from AUTO_XRmax. With AUTO_XLmin 2, AUTO_XLmax 6, AUTO_XRmin 20, AUTO_XRmax 30
                ' and four sweeps, DXia is 1 and DXid is -2.5, so sweep 4 reaches 6 and 20.
                DXia = (SL.AUTO_XLmax - SL.AUTO_XLmin) / n_sweeps
                DXid = (SL.AUTO_XRmin - SL.AUTO_XRmax) / n_sweeps
                Dim bolx As Boolean
                Dim X As Int32
                ' These starting values of _XLi and _XRi are replaced before any use in either
                ' search mode or in refinement.
                If Side <= BinaryResources.GetInt(1) Then
                    _XLi = ((SL.AUTO_XLmin + SL.AUTO_XLmax) * BinaryResources.GetDouble(17))
                    _XRi = ((SL.AUTO_XRmin + SL.AUTO_XRmax) * BinaryResources.GetDouble(17))
                Else
                    _XLi = ((SL.AUTO_XLmin + SL.AUTO_XLmax) * BinaryResources.GetDouble(17))
                    _XRi = ((SL.AUTO_XRmin + SL.AUTO_XRmax) * BinaryResources.GetDouble(17))
                End If

                ' This writes into SL itself, so the caller's search settings keep the replaced
                ' AUTO_DXi after the call.
                If SL.AUTO_DXi <= BinaryResources.GetDouble(8) Then SL.AUTO_DXi = BinaryResources.GetDouble(9)

                Dim sa As Boolean = CBool(BinaryResources.GetInt(1))

                ' sa selects the search mode. False sweeps entry and exit abscissas. True pairs
                ' nodes on the slope top and bottom, and also skips the end-extension refinement
                ' and the evenly spaced extra slides.
                sa = ShouldUseSurfaceFollowingMethod(Strengths, Weights, SL, BinaryResources.GetDouble(373))

                ' The initial-line path analyzes on this instance rather than on ctx. On success
                ' it returns at once without reaching CopyResults, so this path neither adds nor
                ' stamps any candidate.
                If DS.Walls(BinaryResources.GetInt(1)).Stages(Index).UseInitialSearch Then
                    'ADD AT LEAST 1 SLIDE FROM THE POLYLINE
                    ctx.GroundSurface = GenerateSlidingSurfaceFromInitialLine(DS.Walls(BinaryResources.GetInt(1)).Stages(Index).MainSurfaceLine, DS, Index, Side)
                    If ctx.GroundSurface IsNot Nothing Then
                        Result = AnalyzeSlopeStabilityCase(Index, DS, Codes, Side, vGp, Layer, SL, pivotPoint, dist, Windex, GroupNo, Strengths, Weights, Co, A2, A3, A_act, A_pas, ctx.GroundSurface, UseFlag, MinFactor, MaxFactor, BinaryResources.GetDouble(9), lockFlag, ptoriginal, auxFlag, CBool(BinaryResources.GetInt(0)), Logger, Reverse_Curvature_Rule, ProjectSettings.Walls, ProjectSettings)
                        If Result < BinaryResources.GetInt(1) Then Result = Result
                        If HasResult Then
                            arsp = FactorOfSafety
                            ' The chained copies put the initial surface into both the best-so-far
                            ' slot and the backup slot of ctx.
                            ctx.GroundSurface.Copy(ctx.GroundSurface, ctx.WaterSurface)
                            ctx.WaterSurface.Copy(ctx.WaterSurface, ctx.SectionSurface)
                            BreaktheLoop = CBool(BinaryResources.GetInt(0))
                            FS = FactorOfSafety
                            arsp = FS
                            ' The status message is also stored in UnitConversions.ProjectName
                            ' before the text box is updated, as in the failure branches further
                            ' down.
                            statusText = "  Fs: " & Math.Round(FS, BinaryResources.GetInt(2)) & "  "
                            UnitConversions.ProjectName = statusText
                            Dim lastFs As Double = FactorOfSafety
                            UnitConversions.Update_TXTbox(xyText, statusText)

                            AutoSearchSetInitial = CBool(BinaryResources.GetInt(1))
                            Exit Function
                        End If
                    End If
                End If

                'ADD ONE SLIDE
                Select Case sa
                    Case False

                        ' Each sweep X moves the left end toward AUTO_XLmax and the right end
                        ' toward AUTO_XRmin together. This tries n_sweeps surfaces along one
                        ' diagonal of the range rather than a full grid.
                        For X = BinaryResources.GetInt(1) To n_sweeps
                            _XLi = SL.AUTO_XLmin + DXia * X
                            _XRi = SL.AUTO_XRmax + DXid * X
                            bolx = GenerateReasonableCustomSurfaceNew(Index, DS, _XLi, _XRi, ctx.GroundSurface, SL.AUTO_nP, Side, Codes, vGp, Layer, SL, ProjectSettings)
                            ' A failed generation ends the whole search by jumping to CopyResults,
                            ' which stamps and checks whatever candidates exist. In this mode,
                            ' this call has not added any yet.
                            If bolx = False Then
                                statusText = "Failed to generate initial slides at run: " & Index & " due to existing surface "
                                UnitConversions.ProjectName = statusText
                                Final_Fs = vdx
                                UnitConversions.Update_TXTbox(xyText, statusText)
                                GoTo CopyResults
                            End If
                            If SlopeSurfaceMeetsAngleLimitCriteria(ctx.GroundSurface, Strengths, Weights, SL) Then
                                ' FinalSlide is the same object as ctx.LeftSlipData, so the
                                ' analysis results are read back through ctx below.
                                Dim FinalSlide As SlopeAnalysis = ctx.LeftSlipData

                                Result = FinalSlide.AnalyzeSlopeStabilityCase(Index, DS, Codes, Side, vGp, Layer, SL, pivotPoint, dist, Windex, GroupNo, Strengths, Weights, Co, A2, A3, A_act, A_pas, ctx.GroundSurface, UseFlag, MinFactor, MaxFactor, BinaryResources.GetDouble(9), lockFlag, ptoriginal, auxFlag, CBool(BinaryResources.GetInt(0)), Logger, Reverse_Curvature_Rule, ProjectSettings.Walls, ProjectSettings)

                                ' A low Result sets HasResult on this instance, not on
                                ' ctx.LeftSlipData. The acceptance test below still reads ctx's
                                ' own flag.
                                If Result < BinaryResources.GetInt(1) Then
                                    HasResult = CBool(BinaryResources.GetInt(1))
                                End If
                                ' Only a trial with a result and a factor below arsp replaces the
                                ' best. Its surface is copied into WaterSurface and BreaktheLoop
                                ' is set, which gates the refinement stage.
                                If ctx.LeftSlipData.HasResult AndAlso ctx.LeftSlipData.FactorOfSafety < arsp Then
                                    arsp = ctx.LeftSlipData.FactorOfSafety
                                    ctx.GroundSurface.Copy(ctx.GroundSurface, ctx.WaterSurface)
                                    BreaktheLoop = CBool(BinaryResources.GetInt(0))
                                End If
                            End If
                        Next
                    Case True 'TRY TO GENERATE slides that start (Entry) on the top (terrain) of the slope and end (exit) at the bottom of the slope
                        Dim j1 As New List(Of NodeTools.Node)
                        Dim j2 As New List(Of NodeTools.Node)
                        ' Node mode multiplies the sweep count before asking for entry nodes (j1)
                        ' and exit nodes (j2). Both lists are filled through the last two
                        ' arguments.
                        n_sweeps *= BinaryResources.GetInt(3)
                        Dim bv As Boolean = GenerateEntryExitPointsForSteepSurface(Index, DS, SL, Side, ProjectSettings, Strengths, Weights, n_sweeps, j1, j2)
                        If bv Then
                            ' The first pass walks j1 forward while exitIndex walks j2 backward
                            ' from its end, pairing early entries with late exits. Math.Max keeps
                            ' exitIndex at or above the resource floor, and ntotal is bounded by
                            ' the shorter list.
                            Dim exitIndex As Int32 = j2.Count - BinaryResources.GetInt(0)
                            ntotal = Math.Min(j1.Count - BinaryResources.GetInt(0), j2.Count - BinaryResources.GetInt(0))
                            'First diagonal ascending
                            For X = BinaryResources.GetInt(1) To ntotal Step BinaryResources.GetInt(0)
                                exitIndex = Math.Max(exitIndex, BinaryResources.GetInt(1))
                                Dim generated As Boolean = GenerateReasonableCustomSurfaceFromNodes(Index, DS, j1(X), j2(exitIndex), ctx.GroundSurface, SL.AUTO_nP, Side, Codes, vGp, Layer, SL, ProjectSettings, Strengths, Weights, CBool(BinaryResources.GetInt(0)))
                                exitIndex = exitIndex - BinaryResources.GetInt(0)
                                If generated Then
                                    If SlopeSurfaceMeetsAngleLimitCriteria(ctx.GroundSurface, Strengths, Weights, SL) Then
                                        Dim FinalSlide As SlopeAnalysis = ctx.LeftSlipData
                                        Result = FinalSlide.AnalyzeSlopeStabilityCase(Index, DS, Codes, Side, vGp, Layer, SL, pivotPoint, dist, Windex, GroupNo, Strengths, Weights, Co, A2, A3, A_act, A_pas, ctx.GroundSurface, UseFlag, MinFactor, MaxFactor, BinaryResources.GetDouble(9), lockFlag, ptoriginal, auxFlag, CBool(BinaryResources.GetInt(0)), Logger, Reverse_Curvature_Rule, ProjectSettings.Walls, ProjectSettings)
                                        ' In node mode, a Result below the threshold rejects the
                                        ' trial outright. Improvements are otherwise kept in ctx
                                        ' the same way as in sweep mode.
                                        If Result >= BinaryResources.GetInt(1) Then
                                            If ctx.LeftSlipData.HasResult Then
                                                If ctx.LeftSlipData.FactorOfSafety < arsp Then
                                                    arsp = ctx.LeftSlipData.FactorOfSafety
                                                    ctx.GroundSurface.Copy(ctx.GroundSurface, ctx.WaterSurface)
                                                    BreaktheLoop = CBool(BinaryResources.GetInt(0))
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                            ' The main pass runs until Nslides candidates are added or the
                            ' Antidiagonal sweeps are used up. Each sweep builds a fresh objx, so
                            ' every accepted trial is kept separately in candidates, not only the
                            ' improvements.
                            Dim number_of_slides_analyzed As Int32 = BinaryResources.GetInt(1)
                            Dim Antidiagonal As Int32 = (Nslides * BinaryResources.GetInt(2) - BinaryResources.GetInt(0))
                            For sweep As Int32 = BinaryResources.GetInt(1) To Antidiagonal Step BinaryResources.GetInt(0)
                                If number_of_slides_analyzed >= Nslides Then Exit For
                                ' which picks a pairing pattern from the sweep residue, and sweep
                                ' \ divisor acts as a round counter. Pattern 0 pairs the same
                                ' round index in both lists, 1 mirrors the exit index from the
                                ' end, 2 strides both indices by a multiplier, and 3 mirrors the
                                ' entry index. Any other residue leaves jps and jadtol at their
                                ' previous values. The Mod by the list counts keeps both indices
                                ' inside j1 and j2, which relies on both lists being non-empty.
                                which = sweep Mod BinaryResources.GetInt(15)
                                Select Case which
                                    Case 0
                                        jps = (sweep \ BinaryResources.GetInt(15)) Mod j1.Count
                                        jadtol = (sweep \ BinaryResources.GetInt(15)) Mod j2.Count
                                    Case 1
                                        jps = (sweep \ BinaryResources.GetInt(15)) Mod j1.Count
                                        jadtol = j2.Count - BinaryResources.GetInt(0) - (sweep \ BinaryResources.GetInt(15)) Mod j2.Count
                                    Case 2
                                        jps = ((sweep \ BinaryResources.GetInt(15)) * BinaryResources.GetInt(3)) Mod j1.Count
                                        jadtol = ((sweep \ BinaryResources.GetInt(15)) * BinaryResources.GetInt(3)) Mod j2.Count
                                    Case 3
                                        jps = j1.Count - BinaryResources.GetInt(0) - (sweep \ BinaryResources.GetInt(15)) Mod j1.Count
                                        jadtol = (sweep \ BinaryResources.GetInt(15)) Mod j2.Count
                                End Select
                                Dim objx As New NailAnalysisContext
                                objx.LeftSlipData.DR_Side = DR_Side
                                Dim generated As Boolean = GenerateReasonableCustomSurfaceFromNodes(Index, DS, j1(jps), j2(jadtol), objx.GroundSurface, SL.AUTO_nP, Side, Codes, vGp, Layer, SL, ProjectSettings, Strengths, Weights, CBool(BinaryResources.GetInt(0)))
                                If generated Then
                                    If SlopeSurfaceMeetsAngleLimitCriteria(objx.GroundSurface, Strengths, Weights, SL) Then
                                        Dim FinalSlide As SlopeAnalysis = objx.LeftSlipData
                                        Result = FinalSlide.AnalyzeSlopeStabilityCase(Index, DS, Codes, Side, vGp, Layer, SL, pivotPoint, dist, Windex, GroupNo, Strengths, Weights, Co, A2, A3, A_act, A_pas, objx.GroundSurface, UseFlag, MinFactor, MaxFactor, BinaryResources.GetDouble(9), lockFlag, ptoriginal, auxFlag, CBool(BinaryResources.GetInt(0)), Logger, Reverse_Curvature_Rule, ProjectSettings.Walls, ProjectSettings)
                                        If Result >= BinaryResources.GetInt(1) Then
                                            If objx.LeftSlipData.HasResult Then
                                                objx.GroundSurface.Copy(objx.GroundSurface, objx.WaterSurface)

                                                ' objx is added after its surface is copied to
                                                ' WaterSurface. The counter moves only on these
                                                ' additions, so failed or rejected trials do not
                                                ' count toward Nslides.
                                                candidates.Add(objx)
                                                number_of_slides_analyzed += BinaryResources.GetInt(0)
                                                ' Status updates sit in empty Try blocks so that a
                                                ' text box failure cannot stop the search.
                                                Try
                                                    statusText = "A: " & number_of_slides_analyzed & " out of " & Nslides & " slides " & "(" & jps & "," & jadtol & ")" & "  Fs: " & Math.Round(objx.LeftSlipData.FactorOfSafety, BinaryResources.GetInt(2)) & "  "
                                                    UnitConversions.Update_TXTbox(xyText, statusText)
                                                Catch ex As Exception
                                                End Try
                                            End If
                                        End If
                                    End If
                                End If
                            Next 'main loop

                            ' The best surface from the diagonal pass, held in ctx, is added only
                            ' if an improvement was found and the Nslides quota still has room.
                            If BreaktheLoop AndAlso number_of_slides_analyzed < Nslides Then
                                candidates.Add(ctx)
                                number_of_slides_analyzed += BinaryResources.GetInt(0)
                                Try : statusText = "B: Fs: " & Math.Round(ctx.LeftSlipData.FactorOfSafety, BinaryResources.GetInt(2)) & "  " : UnitConversions.Update_TXTbox(xyText, statusText) : Catch ex As Exception : End Try
                            End If
                            ' FoundSlide records whether the number added exceeds a resource
                            ' threshold. It later decides whether the final analysis and nail
                            ' mobilization run.
                            FoundSlide = number_of_slides_analyzed > BinaryResources.GetInt(1)
                            If number_of_slides_analyzed > BinaryResources.GetInt(1) Then
                                Try
                                    statusText = "Updated " & number_of_slides_analyzed & " slides  "
                                    UnitConversions.Update_TXTbox(xyText, statusText)
                                Catch ex As Exception
                                End Try
                            End If
                        Else
                            ' When no entry and exit nodes were produced, ctx is still added and
                            ' FoundSlide simply follows BreaktheLoop.
                            candidates.Add(ctx)
                            FoundSlide = BreaktheLoop
                        End If
                End Select 'sa -> ENTRY-EXIT

                Dim d_d, e_f As Double

                ' Refinement runs only after some trial improved on arsp. The best surface is
                ' backed up into SectionSurface and re-analyzed, so FS and arsp start from its own
                ' factor.
                If BreaktheLoop Then
                    ctx.WaterSurface.Copy(ctx.WaterSurface, ctx.SectionSurface)
                    ctx.LeftSlipData.AnalyzeSlopeStabilityCase(Index, DS, Codes, Side, vGp, Layer, SL, pivotPoint, dist, Windex, GroupNo, Strengths, Weights, Co, A2, A3, A_act, A_pas, ctx.WaterSurface, UseFlag, MinFactor, MaxFactor, BinaryResources.GetDouble(9), lockFlag, ptoriginal, auxFlag, CBool(BinaryResources.GetInt(0)), Logger, Reverse_Curvature_Rule, ProjectSettings.Walls, ProjectSettings)
                    FS = ctx.LeftSlipData.FactorOfSafety
                    arsp = FS

                    ' Step sizes for the end-extension grid divide each range by one of two
                    ' resource divisors. The divisors swap with Side, and Math.Max floors both
                    ' steps at a common minimum.
                    If Side <= BinaryResources.GetInt(1) Then
                        d_d = Math.Max(Math.Abs(SL.AUTO_XLmax - SL.AUTO_XLmin) / BinaryResources.GetDouble(60), BinaryResources.GetDouble(9))
                        e_f = Math.Max(Math.Abs(SL.AUTO_XRmax - SL.AUTO_XRmin) / BinaryResources.GetDouble(15), BinaryResources.GetDouble(9))
                    Else
                        d_d = Math.Max(Math.Abs(SL.AUTO_XLmax - SL.AUTO_XLmin) / BinaryResources.GetDouble(15), BinaryResources.GetDouble(9))
                        e_f = Math.Max(Math.Abs(SL.AUTO_XRmax - SL.AUTO_XRmin) / BinaryResources.GetDouble(60), BinaryResources.GetDouble(9))
                    End If

                    Select Case sa
                        Case False
                            'Try to extend the slide on left and right
                            For xl As Double = SL.AUTO_XLmax To SL.AUTO_XLmin Step -d_d
                                _XLi = xl
                                For xr As Double = SL.AUTO_XRmin To SL.AUTO_XRmax Step e_f
                                    _XRi = xr
                                    ' And evaluates both operands, the examination call first, so
                                    ' FS < arsp reads FS after the call. Only a strictly lower
                                    ' factor counts as an improvement.
                                    If ctx.LeftSlipData.ExamineSlidingSurfaceToExistingAuto(Index, FS, ctx.WaterSurface, _XLi, _XRi, DS, Codes, Side, vGp, Layer, SL, Windex, GroupNo, Co, Strengths, Weights, UseFlag, MinFactor, MaxFactor, pivotPoint, dist, A2, A3, A_act, A_pas, lockFlag, ptoriginal, auxFlag, Logger, Reverse_Curvature_Rule, ProjectSettings) And FS < arsp Then
                                        ' When a result's base slices fail the check with
                                        ' Tolerance and ff, its HasResult is replaced by a
                                        ' resource flag before the test below.
                                        If ctx.LeftSlipData.HasResult AndAlso Not ctx.LeftSlipData.BaseSliceChecksAreProper(ctx.LeftSlipData.Slices, Tolerance, DS.ProjectInfo, ff) Then ctx.LeftSlipData.HasResult = CBool(BinaryResources.GetInt(1))
                                        If ctx.LeftSlipData.HasResult Then
                                            arsp = FS
                                            FoundSlide = CBool(BinaryResources.GetInt(0))
                                            Try
                                                ' cnt counts accepted refinements. Once it exceeds
                                                ' Tol_cnt, the text box is emptied and cnt restarts,
                                                ' which keeps the display short.
                                                cnt += CInt(BinaryResources.GetInt(0))
                                                If cnt > Tol_cnt Then
                                                    If xyText IsNot Nothing Then xyText.Text = ""
                                                    cnt = CInt(BinaryResources.GetInt(1))
                                                End If
                                                statusText = " Fs: " & Math.Round(_XLi, BinaryResources.GetInt(2)) & " , " & Math.Round(_XRi, BinaryResources.GetInt(2)) & "  Fs:  " & Math.Round(FS, BinaryResources.GetInt(2)) & "  "
                                                UnitConversions.Update_TXTbox(xyText, statusText)
                                                ' The accepted surface, examined in WaterSurface, is
                                                ' copied into GroundSurface, which is the surface
                                                ' the final analysis below uses.
                                                ctx.GroundSurface.Copy(ctx.WaterSurface, ctx.GroundSurface)
                                            Catch ex As Exception
                                            End Try
                                        End If
                                    End If
                                Next
                            Next
                    End Select

                    ' If refinement found nothing better, GroundSurface is restored from the
                    ' SectionSurface backup of the best, and FoundSlide is set as for an accepted
                    ' refinement.
                    If Not FoundSlide And BreaktheLoop Then
                        ctx.SectionSurface.Copy(ctx.SectionSurface, ctx.GroundSurface)
                        FoundSlide = CBool(BinaryResources.GetInt(0))
                    End If

                    ' The final pass re-analyzes GroundSurface with lockFlag set from a resource
                    ' value. It then runs nail mobilization between pt1 and pt2 with Slide, which
                    ' this method never modifies.
                    If FoundSlide Then
                        lockFlag = CBool(BinaryResources.GetInt(1))
                        ctx.LeftSlipData.AnalyzeSlopeStabilityCase(Index, DS, Codes, Side, vGp, Layer, SL, pivotPoint, dist, Windex, GroupNo, Strengths, Weights, Co, A2, A3, A_act, A_pas, ctx.GroundSurface, UseFlag, MinFactor, MaxFactor, BinaryResources.GetDouble(9), lockFlag, ptoriginal, auxFlag, CBool(BinaryResources.GetInt(0)), Logger, Reverse_Curvature_Rule, ProjectSettings.Walls, ProjectSettings)

                        ctx.LeftSlipData.CallSoilNailMobilization(Index, DS, Codes, Side, vGp, Layer, SL, pivotPoint, dist, Windex, GroupNo, Strengths, Weights, Co, pt1, pt2, A_act, A_pas, Slide, UseFlag, MinFactor, MaxFactor, lockFlag, ptoriginal, auxFlag, Logger, Reverse_Curvature_Rule, ProjectSettings)

                        ' The final factor is stored on this instance. Copy, CopySlices and
                        ' CopySoilNailForceToSoilNails then pass the results on to id and to the
                        ' stage's nails in DS.
                        Final_Fs = ctx.LeftSlipData.FactorOfSafety
                        FactorOfSafety = Final_Fs

                        ctx.LeftSlipData.Copy(Me, id)
                        ctx.LeftSlipData.CopySlices(Me, id)

                        ctx.LeftSlipData.CopySoilNailForceToSoilNails(Index, Me, DS)

                        DS.Walls(BinaryResources.GetInt(1)).Stages(Index).NailForcesCopied = CBool(BinaryResources.GetInt(0))

                        ctx.GroundSurface.Copy(ctx.GroundSurface, ctx.WaterSurface)
                    End If

                    ctx.LeftSlipData.DR_Side = DR_Side

                    ' Sweep mode also adds Nslides evenly spaced slides, each in a fresh context.
                    ' With AUTO_XLmax 10, AUTO_XLmin 4 and Nslides 3, X of 1, 2 and 3 give left
                    ' ends of 8, 6 and 4, while the right end rises by a third of its range each
                    ' step.
                    If sa = False Then
                        For X = BinaryResources.GetInt(1) To Nslides

                            Dim jad As New NailAnalysisContext
                            jad.LeftSlipData.DR_Side = DR_Side

                            _XLi = SL.AUTO_XLmax - (SL.AUTO_XLmax - SL.AUTO_XLmin) * X / Nslides
                            _XRi = SL.AUTO_XRmin + (SL.AUTO_XRmax - SL.AUTO_XRmin) * X / Nslides

                            bolx = GenerateReasonableCustomSurfaceNew(Index, DS, _XLi, _XRi, jad.GroundSurface, SL.AUTO_nP, Side, Codes, vGp, Layer, SL, ProjectSettings)
                            If bolx = False Then
                                statusText = "Failed to generate initial slides at run: " & Index & " due to existing surface "
                                UnitConversions.ProjectName = statusText
                                Final_Fs = vdx
                                UnitConversions.Update_TXTbox(xyText, statusText)
                                GoTo CopyResults
                            End If
                            If SlopeSurfaceMeetsAngleLimitCriteria(jad.GroundSurface, Strengths, Weights, SL) Then
                                Result = jad.LeftSlipData.AnalyzeSlopeStabilityCase(Index, DS, Codes, Side, vGp, Layer, SL, pivotPoint, dist, Windex, GroupNo, Strengths, Weights, Co, A2, A3, A_act, A_pas, jad.GroundSurface, UseFlag, MinFactor, MaxFactor, BinaryResources.GetDouble(9), lockFlag, ptoriginal, auxFlag, CBool(BinaryResources.GetInt(0)), Logger, Reverse_Curvature_Rule, ProjectSettings.Walls, ProjectSettings)
                                ' Here too a low Result forces the context's HasResult to a
                                ' resource flag, and only contexts that still hold a result are
                                ' added.
                                If Result < BinaryResources.GetInt(1) Then jad.LeftSlipData.HasResult = CBool(BinaryResources.GetInt(1))
                                If jad.LeftSlipData.HasResult Then
                                    jad.GroundSurface.Copy(jad.GroundSurface, jad.WaterSurface)

                                    candidates.Add(jad)
                                End If
                            End If
                        Next X
                    End If

                    ' Soft-layer surfaces are explored only inside the refinement stage. Each one
                    ' that passes the angle criteria is analyzed in a fresh context and, if it has
                    ' a result, is copied into both GroundSurface and WaterSurface before being
                    ' added.
                    If SL.UseSoftLayerExploration Then
                        Try
                            statusText = " Exploring soil layer iso-curves..."
                            UnitConversions.Update_TXTbox(xyText, statusText)
                            Dim nsl As New List(Of SurfaceLineModule.SurfaceLine)
                            GenerateEnhancedSoftLayerExplorationSurfaces(SL, DS, Index, Side, Codes, vGp, Layer, ProjectSettings, SL.AUTO_nP, nsl, Strengths, Weights)
                            Dim soillayer As Int32 = BinaryResources.GetInt(1)
                            For Each _s As SurfaceLineModule.SurfaceLine In nsl
                                ' The inner Try lets one failing surface be skipped without ending
                                ' the loop. The outer Catch reports failures outside the
                                ' per-surface work, such as in generating the surfaces.
                                Try
                                    If SlopeSurfaceMeetsAngleLimitCriteria(_s, Strengths, Weights, SL) Then
                                        Dim x4 As New NailAnalysisContext
                                        x4.LeftSlipData.DR_Side = DR_Side

                                        x4.LeftSlipData.AnalyzeSlopeStabilityCase(Index, DS, Codes, Side, vGp, Layer, SL, pivotPoint, dist, Windex, GroupNo, Strengths, Weights, Co, A2, A3, A_act, A_pas, _s, UseFlag, MinFactor, MaxFactor, BinaryResources.GetDouble(9), lockFlag, ptoriginal, auxFlag, CBool(BinaryResources.GetInt(0)), Logger, Reverse_Curvature_Rule, ProjectSettings.Walls, ProjectSettings)
                                        If x4.LeftSlipData.HasResult Then
                                            _s.Copy(_s, x4.GroundSurface)
                                            _s.Copy(_s, x4.WaterSurface)
                                            candidates.Add(x4)
                                            soillayer += CInt(BinaryResources.GetInt(0))
                                            statusText = "Added soil layer slide Fs: " & Math.Round(x4.LeftSlipData.FactorOfSafety, BinaryResources.GetInt(15)) & "  "
                                            UnitConversions.Update_TXTbox(xyText, statusText)
                                        End If
                                    End If
                                Catch ex As Exception
                                End Try
                            Next '_s
                            If soillayer > BinaryResources.GetInt(1) Then
                                statusText = "Added " & soillayer & " soil layer slides "
                                UnitConversions.Update_TXTbox(xyText, statusText)
                            End If
                        Catch ex As Exception
                            statusText = "[Error] Exploring soil iso-curves ..."
                            UnitConversions.Update_TXTbox(xyText, statusText)
                        End Try
                    End If
                End If 'BreaktheLoop

            End With

' CopyResults stamps every candidate, including any the caller passed in, with this stage's
' settings. With slidesLimit each candidate gets its own DS.Clone; otherwise all share the
' caller's DS object. Either way, the new DesignSection created just before is replaced.
CopyResults:
            For Each cbz As NailAnalysisContext In candidates
                cbz.MyN = Index
                cbz.DesignSet = New SummaryTableBuilder.DesignSection
                If slidesLimit Then
                    cbz.DesignSet = DS.Clone(ProjectSettings)
                Else
                    cbz.DesignSet = DS
                End If
                cbz.ProjectOptions = Codes
                cbz.DR_Side = Side
                cbz.Geometry = vGp
                EarthPressure.SoilLayer2.CopyArray(Layer, cbz.Obstructions, CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)))
                CopySlopeSearch(SL, cbz.Options, CBool(BinaryResources.GetInt(0)))
                cbz.Windex = Windex
                ' All candidates share the same Points array, since arrays are assigned by
                ' reference. Layer, SL, Strengths and Weights instead go through helper copy
                ' routines.
                cbz.SlipPoints = Points
                cbz.GroupIndex = GroupNo
                GeometryHelpers.Array_Copy(Strengths, cbz.Strengths)
                GeometryHelpers.Array_Copy(Weights, cbz.Weights)
                cbz.UseFlag = UseFlag
                cbz.MinFactor = MinFactor
                cbz.MaxFactor = MaxFactor
                cbz.MainForm = Main
            Next

            ' The first candidate with a result decides the return at once. The no-result return
            ' below uses the same resource flag as the early return from the initial-line path.
            For Each item As NailAnalysisContext In candidates
                If item.LeftSlipData.HasResult Then
                    AutoSearchSetInitial = CBool(BinaryResources.GetInt(0))
                    Exit Function
                End If
            Next

            AutoSearchSetInitial = CBool(BinaryResources.GetInt(1))

        End Function
    End Class


End Module
