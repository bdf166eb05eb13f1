' Condenses the many per-run results stored for each construction stage into single
' confidence-level figures. CALC_ConfidenceLevels walks the stage list and hands each stage to
' CALC_StageConfidenceLevels. For each analysis mode that TEF enables (conventional, springs, and
' finite elements when auto-save is on), that routine does the same steps one quantity at a time:
' it copies the values out of st.StrutArray into the scratch array ValuesAll, passes them with
' NITER and Level to StatisticsHelper.Calculate_ConfidenceLevels, and writes Value or Slope into
' the matching field of st.StrutData. Later modes assign the same fields as earlier ones, so when
' several modes are enabled the last one run decides each field it writes. Support reactions are
' reduced per support, and only for supports active in the stage.
Partial Module SoilSpringSetup
    ''' <summary>
    ''' Fills st.StrutData for one stage. Maximum-type results (Mmax, Vmax, Dmax, JanbuFS, Rmax)
    ''' take the Value output of each statistics call. Mmin, the other factors of safety and Rmin
    ''' take Slope, so keep that pairing when adding a quantity. Exceptions inside the
    ''' support-reaction sections are caught and dropped, so a failure there leaves the remaining
    ''' Rmax and Rmin entries as they were.
    ''' </summary>
    Public Sub CALC_StageConfidenceLevels(ByVal StageIndex As Integer,
                                          ByRef st As StageListHelpers.StageSettings,
                                          ByRef Solver As WallAnalysis.WallSolver,
                                          ByRef md As List(Of SoilReinforcement.Support),
                                          ByVal Level As Double,
                                          ByRef TEF As SummaryTableBuilder.DesignSection)

        Dim j As Integer
        Dim k As Integer
        ' Single scratch buffer shared by every quantity and every mode; each gathering loop
        ' refills it before the statistics call reads it.
        Dim ValuesAll() As Double
        ' NITER is passed to every statistics call. In the conventional block it keeps this
        ' starting value, while the springs and finite-element blocks reset it to this value and
        ' then raise it once per failed run.
        Dim NITER As Integer = BinaryResources.GetInt(1)

        ' N is the upper bound StrutArray reports for the dimension numbered by GetInt(1); every
        ' gathering loop below runs k from GetInt(1) through N, so N must be a valid index into
        ' StrutArray.
        Dim N = st.StrutArray.GetUpperBound(BinaryResources.GetInt(1))
        Dim Value As Double
        ' Value and Slope hold the two results read after each statistics call; which one is
        ' stored depends on the quantity. As locals they start at zero when the first call is
        ' made.
        Dim Slope As Double
        ' indexV serves both as the support count in the reaction sections and as the last filled
        ' sample index in the springs and finite-element gathering loops.
        Dim indexV As Integer

        Try
            ' Sizes the per-support result arrays from the support list before any mode fills
            ' them. If md is Nothing, Count throws, the exception is caught, and the arrays are
            ' not allocated; the reaction sections later throw in turn and are caught by their own
            ' Try blocks.
            k = md.Count - BinaryResources.GetInt(0)
            ' When the count is below this threshold the arrays are left as they were, which may
            ' be Nothing or a size set by an earlier call.
            If k >= BinaryResources.GetInt(1) Then
                st.StrutData.Rmax = New Double(k + BinaryResources.GetInt(0) - 1) {}
                st.StrutData.Rmin = New Double(k + BinaryResources.GetInt(0) - 1) {}
            End If
        Catch ex As Exception

        End Try

        ' Conventional mode keeps every run, failed or not: each run k is written to the same slot
        ' k for every quantity, so each gathering loop fully overwrites the slots the previous
        ' quantity used.
        If TEF.UseConventional Then
            ValuesAll = New Double(N + BinaryResources.GetInt(0) - 1) {}

            '--Moment 
            For k = BinaryResources.GetInt(1) To N
                ValuesAll(k) = st.StrutArray(k).Mmax
            Next

            ' Only the Mmax call decides the stage's Failed flag. It becomes GetInt(0) <> 0 when
            ' the call returns False and GetInt(1) <> 0 when it returns True; the return values of
            ' all later calls in this block are ignored.
            If Not StatisticsHelper.Calculate_ConfidenceLevels(ValuesAll, NITER, Level, Value, Slope) Then st.StrutData.Failed = BinaryResources.GetInt(0) <> 0 Else st.StrutData.Failed = BinaryResources.GetInt(1) <> 0
            st.StrutData.Mmax = Value

            For k = BinaryResources.GetInt(1) To N
                ValuesAll(k) = st.StrutArray(k).Mmin
            Next

            ' The return value is discarded here; only the outputs are used.
            StatisticsHelper.Calculate_ConfidenceLevels(ValuesAll, NITER, Level, Value, Slope)
            ' Mmin takes Slope from a call made the same way as the Mmax call, which stored Value.
            st.StrutData.Mmin = Slope

            For k = BinaryResources.GetInt(1) To N
                ValuesAll(k) = st.StrutArray(k).Vmax
            Next

            StatisticsHelper.Calculate_ConfidenceLevels(ValuesAll, NITER, Level, Value, Slope)
            st.StrutData.Vmax = Value


            For k = BinaryResources.GetInt(1) To N
                ValuesAll(k) = st.StrutArray(k).Dmax
            Next

            StatisticsHelper.Calculate_ConfidenceLevels(ValuesAll, NITER, Level, Value, Slope)
            st.StrutData.Dmax = Value

            '--Bishop FS
            For k = BinaryResources.GetInt(1) To N
                ValuesAll(k) = st.StrutArray(k).BishopFS
            Next

            StatisticsHelper.Calculate_ConfidenceLevels(ValuesAll, NITER, Level, Value, Slope)
            ' Bishop's factor of safety is always reduced in this block, unlike the optional
            ' factors that follow.
            st.StrutData.BishopFS = Slope

            ' Resets both outputs once before the optional factor-of-safety sections. Unlike the
            ' springs and finite-element blocks, the calls after this point are not each preceded
            ' by their own reset.
            Slope = BinaryResources.GetDouble(8)
            Value = BinaryResources.GetDouble(8)

            '--Janbu FS
            If st.CalculateStability And st.UseJanbu Then
                ' Janbu is gathered only when stability is calculated and the Janbu method is
                ' selected; otherwise StrutData.JanbuFS keeps whatever it held.
                For k = BinaryResources.GetInt(1) To N
                    ValuesAll(k) = st.StrutArray(k).JanbuFS
                Next

                StatisticsHelper.Calculate_ConfidenceLevels(ValuesAll, NITER, Level, Value, Slope)
                st.StrutData.JanbuFS = Value
            End If

            '--FS Embed
            If st.Use_FS_Embed Then
                ' Embedment, rotation and passive factors follow the same gather-and-reduce
                ' pattern, each gated by its own stage flag, and each stores Slope.
                For k = BinaryResources.GetInt(1) To N
                    ValuesAll(k) = st.StrutArray(k).EmbedFS
                Next

                StatisticsHelper.Calculate_ConfidenceLevels(ValuesAll, NITER, Level, Value, Slope)
                st.StrutData.EmbedFS = Slope
            End If

            '--FS Rot
            If st.Use_FS_ROT Then
                For k = BinaryResources.GetInt(1) To N
                    ValuesAll(k) = st.StrutArray(k).RotationFS
                Next

                StatisticsHelper.Calculate_ConfidenceLevels(ValuesAll, NITER, Level, Value, Slope)
                st.StrutData.RotationFS = Slope
            End If

            '--FS PAS
            If st.Use_FS_PAS Then
                For k = BinaryResources.GetInt(1) To N
                    ValuesAll(k) = st.StrutArray(k).PassiveFS
                Next

                StatisticsHelper.Calculate_ConfidenceLevels(ValuesAll, NITER, Level, Value, Slope)
                st.StrutData.PassiveFS = Slope
            End If

            '----Basal Now
            If st.Calculate_BasalFS And st.HasBasalLayer Then
                ' Basal and heave factors are reduced only in this conventional block; the springs
                ' and finite-element blocks have no matching sections.
                For k = BinaryResources.GetInt(1) To N
                    ValuesAll(k) = st.StrutArray(k).BasalFS
                Next

                StatisticsHelper.Calculate_ConfidenceLevels(ValuesAll, NITER, Level, Value, Slope)
                st.StrutData.BasalFS = Slope
            End If

            '----Heelzer now
            If st.CalculateHeave And st.HasHeaveLayer Then
                For k = BinaryResources.GetInt(1) To N
                    ValuesAll(k) = st.StrutArray(k).HeaveFS
                Next

                StatisticsHelper.Calculate_ConfidenceLevels(ValuesAll, NITER, Level, Value, Slope)
                st.StrutData.HeaveFS = Slope
            End If


            Try
                ' The support count comes from TEF.Supports2, while the support objects and
                ' reaction arrays come from md and StrutArray. If TEF lists more supports than
                ' those hold, the index runs past an end, the exception is caught, and the
                ' remaining supports are left unreduced for this mode.
                indexV = TEF.Supports2.Count - BinaryResources.GetInt(0)
                If indexV >= BinaryResources.GetInt(1) Then
                    For j = BinaryResources.GetInt(1) To indexV
                        ' Supports not active in this stage are skipped, so their Rmax and Rmin
                        ' entries keep their freshly allocated or earlier values.
                        If md.Item(j).IsActive(StageIndex) Then
                            For k = BinaryResources.GetInt(1) To N
                                ' Every run must carry a reaction entry for support j.
                                ValuesAll(k) = st.StrutArray(k).Rmax(j)
                            Next

                            StatisticsHelper.Calculate_ConfidenceLevels(ValuesAll, NITER, Level, Value, Slope)
                            ' Rmax stores Value while Rmin below stores Slope, matching the
                            ' max/min pairing used for the moments.
                            st.StrutData.Rmax(j) = Value

                            For k = BinaryResources.GetInt(1) To N
                                ValuesAll(k) = st.StrutArray(k).Rmin(j)
                            Next

                            StatisticsHelper.Calculate_ConfidenceLevels(ValuesAll, NITER, Level, Value, Slope)
                            st.StrutData.Rmin(j) = Slope

                        End If
                    Next
                End If
            Catch ex As Exception

            End Try

        End If

        ' Springs mode drops runs flagged Failed. ValuesAll is rebuilt from index 0 for each
        ' quantity, growing one slot per kept run, while each dropped run raises NITER instead.
        ' The statistics routine therefore receives only the kept samples, together with a count
        ' that reflects the failures.
        If TEF.UseSprings Then
            ValuesAll = New Double(N + BinaryResources.GetInt(0) - 1) {}

            '--Moment 
            indexV = -1
            ' NITER is reset before every quantity so the failure count from one quantity does not
            ' add onto the next.
            NITER = BinaryResources.GetInt(1)
            For k = BinaryResources.GetInt(1) To N
                If Not st.StrutArray(k).Failed Then
                    indexV += BinaryResources.GetInt(0)
                    ' ReDim Preserve resizes the array to end at indexV and keeps the earlier
                    ' entries. Because indexV restarts for each quantity, the first resize of a
                    ' loop can cut the array back and later ones regrow it. For example, with four
                    ' runs of which the third failed, three samples are kept in run order and
                    ' NITER is raised once. If every run failed, no resize happens and ValuesAll
                    ' still holds the previous quantity's samples.
                    ReDim Preserve ValuesAll(0 To indexV)
                    ValuesAll(indexV) = st.StrutArray(k).Mmax
                Else
                    NITER += BinaryResources.GetInt(0)
                End If
            Next

            ' As in the conventional block, only the Mmax call sets the stage's Failed flag. Value
            ' and Slope are not reset before this call, so they enter it holding whatever earlier
            ' calls in this method left.
            If Not StatisticsHelper.Calculate_ConfidenceLevels(ValuesAll, NITER, Level, Value, Slope) Then st.StrutData.Failed = BinaryResources.GetInt(0) <> 0 Else st.StrutData.Failed = BinaryResources.GetInt(1) <> 0
            st.StrutData.Mmax = Value

            indexV = -1
            NITER = BinaryResources.GetInt(1)
            For k = BinaryResources.GetInt(1) To N
                If Not st.StrutArray(k).Failed Then
                    indexV += BinaryResources.GetInt(0)
                    ReDim Preserve ValuesAll(0 To indexV)
                    ValuesAll(indexV) = st.StrutArray(k).Mmin
                Else
                    NITER += BinaryResources.GetInt(0)
                End If
            Next

            ' From here on both outputs are reset before each call. A stored figure therefore
            ' cannot be taken over from the previous quantity even if a call leaves an output
            ' unset.
            Value = BinaryResources.GetDouble(8)
            Slope = BinaryResources.GetDouble(8)
            StatisticsHelper.Calculate_ConfidenceLevels(ValuesAll, NITER, Level, Value, Slope)
            st.StrutData.Mmin = Slope

            indexV = -1
            NITER = BinaryResources.GetInt(1)
            For k = BinaryResources.GetInt(1) To N
                If Not st.StrutArray(k).Failed Then
                    indexV += BinaryResources.GetInt(0)
                    ReDim Preserve ValuesAll(0 To indexV)
                    ValuesAll(indexV) = st.StrutArray(k).Vmax
                Else
                    NITER += BinaryResources.GetInt(0)
                End If
            Next

            Value = BinaryResources.GetDouble(8)
            Slope = BinaryResources.GetDouble(8)
            StatisticsHelper.Calculate_ConfidenceLevels(ValuesAll, NITER, Level, Value, Slope)
            st.StrutData.Vmax = Value

            indexV = -1
            NITER = BinaryResources.GetInt(1)
            For k = BinaryResources.GetInt(1) To N
                If Not st.StrutArray(k).Failed Then
                    indexV += BinaryResources.GetInt(0)
                    ReDim Preserve ValuesAll(0 To indexV)
                    ValuesAll(indexV) = st.StrutArray(k).Dmax
                Else
                    NITER += BinaryResources.GetInt(0)
                End If
            Next

            Value = BinaryResources.GetDouble(8)
            Slope = BinaryResources.GetDouble(8)
            StatisticsHelper.Calculate_ConfidenceLevels(ValuesAll, NITER, Level, Value, Slope)
            st.StrutData.Dmax = Value

            '--Bishop FS
            indexV = -1
            NITER = BinaryResources.GetInt(1)
            For k = BinaryResources.GetInt(1) To N
                If Not st.StrutArray(k).Failed Then
                    indexV += BinaryResources.GetInt(0)
                    ReDim Preserve ValuesAll(0 To indexV)
                    ValuesAll(indexV) = st.StrutArray(k).BishopFS
                Else
                    NITER += BinaryResources.GetInt(0)
                End If
            Next

            Value = BinaryResources.GetDouble(8)
            Slope = BinaryResources.GetDouble(8)
            StatisticsHelper.Calculate_ConfidenceLevels(ValuesAll, NITER, Level, Value, Slope)
            st.StrutData.BishopFS = Slope

            '--Janbu FS
            indexV = -1
            NITER = BinaryResources.GetInt(1)
            For k = BinaryResources.GetInt(1) To N
                If Not st.StrutArray(k).Failed Then
                    ' When Janbu is not enabled, this loop only counts failed runs. The result of
                    ' the following call is then not stored, because the assignment is guarded by
                    ' the same condition.
                    If st.UseJanbu And st.CalculateStability Then
                        indexV += BinaryResources.GetInt(0)
                        ReDim Preserve ValuesAll(0 To indexV)
                        ValuesAll(indexV) = st.StrutArray(k).JanbuFS
                    End If
                Else
                    NITER += BinaryResources.GetInt(0)
                End If
            Next


            Value = BinaryResources.GetDouble(8)
            Slope = BinaryResources.GetDouble(8)
            StatisticsHelper.Calculate_ConfidenceLevels(ValuesAll, NITER, Level, Value, Slope)
            If st.UseJanbu And st.CalculateStability Then st.StrutData.JanbuFS = Value

            '--FS Embed
            If st.Use_FS_Embed Then
                indexV = -1
                NITER = BinaryResources.GetInt(1)
                For k = BinaryResources.GetInt(1) To N
                    If Not st.StrutArray(k).Failed Then
                        indexV += BinaryResources.GetInt(0)
                        ReDim Preserve ValuesAll(0 To indexV)
                        ValuesAll(indexV) = st.StrutArray(k).EmbedFS
                    Else
                        NITER += BinaryResources.GetInt(0)
                    End If
                Next


                Value = BinaryResources.GetDouble(8)
                Slope = BinaryResources.GetDouble(8)
                StatisticsHelper.Calculate_ConfidenceLevels(ValuesAll, NITER, Level, Value, Slope)
                ' Same Slope pairing as the conventional block's embedment factor.
                st.StrutData.EmbedFS = Slope
            End If

            '--FS Rot
            If st.Use_FS_ROT Then
                indexV = -1
                NITER = BinaryResources.GetInt(1)
                For k = BinaryResources.GetInt(1) To N
                    If Not st.StrutArray(k).Failed Then
                        indexV += BinaryResources.GetInt(0)
                        ReDim Preserve ValuesAll(0 To indexV)
                        ValuesAll(indexV) = st.StrutArray(k).RotationFS
                    Else
                        NITER += BinaryResources.GetInt(0)
                    End If
                Next


                Value = BinaryResources.GetDouble(8)
                Slope = BinaryResources.GetDouble(8)
                StatisticsHelper.Calculate_ConfidenceLevels(ValuesAll, NITER, Level, Value, Slope)
                st.StrutData.RotationFS = Slope
            End If

            '--FS PAS
            If st.Use_FS_PAS Then
                indexV = -1
                NITER = BinaryResources.GetInt(1)
                For k = BinaryResources.GetInt(1) To N
                    If Not st.StrutArray(k).Failed Then
                        indexV += BinaryResources.GetInt(0)
                        ReDim Preserve ValuesAll(0 To indexV)
                        ValuesAll(indexV) = st.StrutArray(k).PassiveFS
                    Else
                        NITER += BinaryResources.GetInt(0)
                    End If
                Next


                Value = BinaryResources.GetDouble(8)
                Slope = BinaryResources.GetDouble(8)
                StatisticsHelper.Calculate_ConfidenceLevels(ValuesAll, NITER, Level, Value, Slope)
                st.StrutData.PassiveFS = Slope
            End If


            Try
                ' indexV is the loop bound here and is then reused as the sample index inside the
                ' loop. This works because Visual Basic evaluates a For loop's end value once,
                ' before the first pass, so setting indexV to -1 does not shorten the loop over
                ' supports.
                indexV = TEF.Supports2.Count - BinaryResources.GetInt(0)
                For j = BinaryResources.GetInt(1) To indexV
                    If md.Item(j).IsActive(StageIndex) Then
                        indexV = -1
                        NITER = BinaryResources.GetInt(1)
                        For k = BinaryResources.GetInt(1) To N
                            If Not st.StrutArray(k).Failed Then
                                indexV += BinaryResources.GetInt(0)
                                ReDim Preserve ValuesAll(0 To indexV)
                                ValuesAll(indexV) = st.StrutArray(k).Rmax(j)
                            Else
                                NITER += BinaryResources.GetInt(0)
                            End If
                        Next

                        Value = BinaryResources.GetDouble(8)
                        Slope = BinaryResources.GetDouble(8)
                        StatisticsHelper.Calculate_ConfidenceLevels(ValuesAll, NITER, Level, Value, Slope)
                        ' Each active support's Rmax and Rmin are reduced over the non-failed runs
                        ' only, with NITER counting that support's failed runs.
                        st.StrutData.Rmax(j) = Value

                        indexV = -1
                        NITER = BinaryResources.GetInt(1)
                        For k = BinaryResources.GetInt(1) To N
                            If Not st.StrutArray(k).Failed Then
                                indexV += BinaryResources.GetInt(0)
                                ReDim Preserve ValuesAll(0 To indexV)
                                ValuesAll(indexV) = st.StrutArray(k).Rmin(j)
                            Else
                                NITER += BinaryResources.GetInt(0)
                            End If
                        Next

                        Value = BinaryResources.GetDouble(8)
                        Slope = BinaryResources.GetDouble(8)
                        StatisticsHelper.Calculate_ConfidenceLevels(ValuesAll, NITER, Level, Value, Slope)
                        st.StrutData.Rmin(j) = Slope

                    End If
                Next
            Catch ex As Exception

            End Try

        End If

        ' Repeats the springs block and runs only when TEF.UseFE() is true and
        ' UnitConversions.AutoSave is set. It writes the same StrutData fields, so it replaces any
        ' figures the springs block produced for this stage.
        If TEF.UseFE() And UnitConversions.AutoSave Then 'Finite Elements
            ' Reallocated at full size first; the ReDim Preserve calls below then trim or regrow
            ' it to the number of kept runs.
            ValuesAll = New Double(N + BinaryResources.GetInt(0) - 1) {}

            '--Moment 
            indexV = -1
            NITER = BinaryResources.GetInt(1)
            For k = BinaryResources.GetInt(1) To N
                If Not st.StrutArray(k).Failed Then
                    indexV += BinaryResources.GetInt(0)
                    ReDim Preserve ValuesAll(0 To indexV)
                    ValuesAll(indexV) = st.StrutArray(k).Mmax
                Else
                    NITER += BinaryResources.GetInt(0)
                End If
            Next

            ' This call sets the stage's Failed flag again, overwriting the value from any earlier
            ' block.
            If Not StatisticsHelper.Calculate_ConfidenceLevels(ValuesAll, NITER, Level, Value, Slope) Then st.StrutData.Failed = BinaryResources.GetInt(0) <> 0 Else st.StrutData.Failed = BinaryResources.GetInt(1) <> 0
            st.StrutData.Mmax = Value

            indexV = -1
            NITER = BinaryResources.GetInt(1)
            For k = BinaryResources.GetInt(1) To N
                If Not st.StrutArray(k).Failed Then
                    indexV += BinaryResources.GetInt(0)
                    ReDim Preserve ValuesAll(0 To indexV)
                    ValuesAll(indexV) = st.StrutArray(k).Mmin
                Else
                    NITER += BinaryResources.GetInt(0)
                End If
            Next

            Value = BinaryResources.GetDouble(8)
            Slope = BinaryResources.GetDouble(8)
            StatisticsHelper.Calculate_ConfidenceLevels(ValuesAll, NITER, Level, Value, Slope)
            st.StrutData.Mmin = Slope

            indexV = -1
            NITER = BinaryResources.GetInt(1)
            For k = BinaryResources.GetInt(1) To N
                If Not st.StrutArray(k).Failed Then
                    indexV += BinaryResources.GetInt(0)
                    ReDim Preserve ValuesAll(0 To indexV)
                    ValuesAll(indexV) = st.StrutArray(k).Vmax
                Else
                    NITER += BinaryResources.GetInt(0)
                End If
            Next

            Value = BinaryResources.GetDouble(8)
            Slope = BinaryResources.GetDouble(8)
            StatisticsHelper.Calculate_ConfidenceLevels(ValuesAll, NITER, Level, Value, Slope)
            st.StrutData.Vmax = Value

            indexV = -1
            NITER = BinaryResources.GetInt(1)
            For k = BinaryResources.GetInt(1) To N
                If Not st.StrutArray(k).Failed Then
                    indexV += BinaryResources.GetInt(0)
                    ReDim Preserve ValuesAll(0 To indexV)
                    ValuesAll(indexV) = st.StrutArray(k).Dmax
                Else
                    NITER += BinaryResources.GetInt(0)
                End If
            Next

            Value = BinaryResources.GetDouble(8)
            Slope = BinaryResources.GetDouble(8)
            StatisticsHelper.Calculate_ConfidenceLevels(ValuesAll, NITER, Level, Value, Slope)
            st.StrutData.Dmax = Value

            '--Bishop FS
            indexV = -1
            NITER = BinaryResources.GetInt(1)
            For k = BinaryResources.GetInt(1) To N
                If Not st.StrutArray(k).Failed Then
                    indexV += BinaryResources.GetInt(0)
                    ReDim Preserve ValuesAll(0 To indexV)
                    ValuesAll(indexV) = st.StrutArray(k).BishopFS
                Else
                    NITER += BinaryResources.GetInt(0)
                End If
            Next

            Value = BinaryResources.GetDouble(8)
            Slope = BinaryResources.GetDouble(8)
            StatisticsHelper.Calculate_ConfidenceLevels(ValuesAll, NITER, Level, Value, Slope)
            st.StrutData.BishopFS = Slope

            '--Janbu FS
            indexV = -1
            NITER = BinaryResources.GetInt(1)
            For k = BinaryResources.GetInt(1) To N
                If Not st.StrutArray(k).Failed Then
                    If st.UseJanbu And st.CalculateStability Then
                        indexV += BinaryResources.GetInt(0)
                        ReDim Preserve ValuesAll(0 To indexV)
                        ValuesAll(indexV) = st.StrutArray(k).JanbuFS
                    End If
                Else
                    NITER += BinaryResources.GetInt(0)
                End If
            Next


            Value = BinaryResources.GetDouble(8)
            Slope = BinaryResources.GetDouble(8)
            StatisticsHelper.Calculate_ConfidenceLevels(ValuesAll, NITER, Level, Value, Slope)
            ' Guarded the same way as in the springs block: nothing is stored unless both
            ' stability and Janbu are enabled.
            If st.UseJanbu And st.CalculateStability Then st.StrutData.JanbuFS = Value

            '--FS Embed
            If st.Use_FS_Embed Then
                indexV = -1
                NITER = BinaryResources.GetInt(1)
                For k = BinaryResources.GetInt(1) To N
                    If Not st.StrutArray(k).Failed Then
                        indexV += BinaryResources.GetInt(0)
                        ReDim Preserve ValuesAll(0 To indexV)
                        ValuesAll(indexV) = st.StrutArray(k).EmbedFS
                    Else
                        NITER += BinaryResources.GetInt(0)
                    End If
                Next


                Value = BinaryResources.GetDouble(8)
                Slope = BinaryResources.GetDouble(8)
                StatisticsHelper.Calculate_ConfidenceLevels(ValuesAll, NITER, Level, Value, Slope)
                st.StrutData.EmbedFS = Slope
            End If

            '--FS Rot
            If st.Use_FS_ROT Then
                indexV = -1
                NITER = BinaryResources.GetInt(1)
                For k = BinaryResources.GetInt(1) To N
                    If Not st.StrutArray(k).Failed Then
                        indexV += BinaryResources.GetInt(0)
                        ReDim Preserve ValuesAll(0 To indexV)
                        ValuesAll(indexV) = st.StrutArray(k).RotationFS
                    Else
                        NITER += BinaryResources.GetInt(0)
                    End If
                Next


                Value = BinaryResources.GetDouble(8)
                Slope = BinaryResources.GetDouble(8)
                StatisticsHelper.Calculate_ConfidenceLevels(ValuesAll, NITER, Level, Value, Slope)
                st.StrutData.RotationFS = Slope
            End If

            '--FS PAS
            If st.Use_FS_PAS Then
                indexV = -1
                NITER = BinaryResources.GetInt(1)
                For k = BinaryResources.GetInt(1) To N
                    If Not st.StrutArray(k).Failed Then
                        indexV += BinaryResources.GetInt(0)
                        ReDim Preserve ValuesAll(0 To indexV)
                        ValuesAll(indexV) = st.StrutArray(k).PassiveFS
                    Else
                        NITER += BinaryResources.GetInt(0)
                    End If
                Next


                Value = BinaryResources.GetDouble(8)
                Slope = BinaryResources.GetDouble(8)
                StatisticsHelper.Calculate_ConfidenceLevels(ValuesAll, NITER, Level, Value, Slope)
                st.StrutData.PassiveFS = Slope
            End If


            Try
                ' Same reuse of indexV as bound and then as sample index; the For end value was
                ' fixed before the inner reset.
                indexV = TEF.Supports2.Count - BinaryResources.GetInt(0)
                For j = BinaryResources.GetInt(1) To indexV
                    If md.Item(j).IsActive(StageIndex) Then
                        indexV = -1
                        NITER = BinaryResources.GetInt(1)
                        For k = BinaryResources.GetInt(1) To N
                            If Not st.StrutArray(k).Failed Then
                                indexV += BinaryResources.GetInt(0)
                                ReDim Preserve ValuesAll(0 To indexV)
                                ValuesAll(indexV) = st.StrutArray(k).Rmax(j)
                            Else
                                NITER += BinaryResources.GetInt(0)
                            End If
                        Next

                        Value = BinaryResources.GetDouble(8)
                        Slope = BinaryResources.GetDouble(8)
                        StatisticsHelper.Calculate_ConfidenceLevels(ValuesAll, NITER, Level, Value, Slope)
                        st.StrutData.Rmax(j) = Value

                        indexV = -1
                        NITER = BinaryResources.GetInt(1)
                        For k = BinaryResources.GetInt(1) To N
                            If Not st.StrutArray(k).Failed Then
                                indexV += BinaryResources.GetInt(0)
                                ReDim Preserve ValuesAll(0 To indexV)
                                ValuesAll(indexV) = st.StrutArray(k).Rmin(j)
                            Else
                                NITER += BinaryResources.GetInt(0)
                            End If
                        Next

                        Value = BinaryResources.GetDouble(8)
                        Slope = BinaryResources.GetDouble(8)
                        StatisticsHelper.Calculate_ConfidenceLevels(ValuesAll, NITER, Level, Value, Slope)
                        ' Ends the last mode; whichever enabled block ran last has left its
                        ' figures in StrutData.
                        st.StrutData.Rmin(j) = Slope

                    End If
                Next
            Catch ex As Exception

            End Try

        End If
    End Sub

    ''' <summary>
    ''' Runs the per-stage reduction for every stage in list order, passing the same supports,
    ''' probability level and design section to each. ProbLevel arrives in the stage routine as
    ''' Level.
    ''' </summary>
    Public Sub CALC_ConfidenceLevels(ByRef Stages As List(Of StageListHelpers.StageSettings), ByRef Solver As WallAnalysis.WallSolver, ByRef md As List(Of SoilReinforcement.Support), ByVal ProbLevel As Double, ByRef TEF As SummaryTableBuilder.DesignSection)
        ' Stages(i) is a list indexer passed to a ByRef parameter. Visual Basic therefore passes a
        ' copy and writes it back into the list after the call, which is how the stage's updated
        ' StrutData reaches the list if StageSettings is a structure.
        For i = BinaryResources.GetInt(1) To Stages.Count - BinaryResources.GetInt(0)
            CALC_StageConfidenceLevels(i, Stages(i), Solver, md, ProbLevel, TEF)
        Next
    End Sub
End Module
