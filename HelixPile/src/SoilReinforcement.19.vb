' Turns a concrete section's interaction envelope into allowable axial loads, allowable moments
' and utilization ratios for a slab support. Results go to the Support arrays for one stage, to
' ByRef arguments for one load pair, or to arrays for a list of load points. Each routine first
' reads envelope-wide bounds with the axial load or moment held at dxError. When a load is
' present, it then narrows those bounds by asking the envelope for capacity at that load. The
' DoDesignOnly_STR_BH_SoilChecks flag swaps the separate axial and moment lookups for one lookup
' along the load vector. DetermineSlabSupportRatios reduces per-row ratio tables into the
' support's utilization and auxiliary values.
Partial Module SoilReinforcement
    Partial Public Class StrutChecker
        ' Value of a stage force, moment or limit that is not set or not computed: the stage
        ' arrays start at 0 and nothing stores another marker in them.
        Private Const dxError As Double = 0


        ''' <summary>
        ''' Fills the stage-i allowable values of Slab. The envelope-wide bounds are the fallback
        ''' whenever the stage is inactive or carries neither force nor moment. Otherwise capacities
        ''' are looked up at that stage's axial force and primary moment. Every pass of the loop
        ''' reads and writes entry i. The flexural result goes to four output arrays and the axial
        ''' result to four others.
        ''' </summary>
        Public Sub SlabAllowableMoments_STRChecksStage(ByRef Slab As Support, ByRef SlabMaterialEnvelope As SectionModule.ConcreteSection, ByRef i As Integer, ByRef DoDesignOnly_STR_BH_SoilChecks As Boolean)

            Dim MaxCompressiveLoad As Double, MinCompressiveLoad As Double, MaxFlex As Double, MinFlex As Double

            ' Each bound lookup is wrapped on its own, so a failure in one leaves its bounds at 0
            ' without stopping the other.
            Try
                '.........Determine the min axial laod and max axial (even though positive v. negative moments will not be the same moments).............................
                Call DetermineAllowableAxialLoadFromEnvelope(SlabMaterialEnvelope, MinCompressiveLoad, _
                                                                          MaxCompressiveLoad, dxError, 0)
            Catch ex As Exception

            End Try
            Try
                '.........Determine the min and max flexural capacity (both positive and negative) ...........................
                Call DetermineAllowableMomentsFromEnvelope(SlabMaterialEnvelope, MinFlex, MaxFlex, dxError, True)
            Catch ex As Exception

            End Try

            Dim MaxFlex_LoopVal As Double, MinFlex_LoopVal As Double, MaxComp_LoopVal As Double, MinComp_LoopVal As Double
            Dim Direction As Integer

            Try
                For Direction = 0 To Slab.IsActive.GetUpperBound(0)
                    MinFlex_LoopVal = MaxFlex
                    MaxFlex_LoopVal = MinFlex
                    MaxComp_LoopVal = MaxCompressiveLoad
                    MinComp_LoopVal = MinCompressiveLoad
                    If Slab.IsActive(i) = True Then
                        ' Both values at dxError means no load was computed for this stage, so the
                        ' envelope-wide bounds are kept.
                        If (Slab.AxialForces(i) <> dxError) Or (Slab.MomentsPrimary(i) <> dxError) Then
                            If DoDesignOnly_STR_BH_SoilChecks = False Then
                                Try
                                    ' Allowable moments at the stage's axial force. If the lookup
                                    ' throws, both flexural values become dxError rather than
                                    ' staying at the envelope bounds.
                                    Call DetermineAllowableMomentsFromEnvelope(SlabMaterialEnvelope, MaxFlex_LoopVal, MinFlex_LoopVal, Slab.AxialForces(i), True)
                                Catch ex As Exception
                                    MinFlex_LoopVal = dxError
                                    MaxFlex_LoopVal = dxError
                                End Try
                                Try
                                    ' Allowable axial loads at the stage's primary moment, with
                                    ' the same dxError fallback on failure.
                                    Call DetermineAllowableAxialLoadFromEnvelope(SlabMaterialEnvelope, MaxComp_LoopVal, MinComp_LoopVal, Slab.MomentsPrimary(i), True)
                                Catch ex As Exception
                                    MaxComp_LoopVal = dxError
                                    MinComp_LoopVal = dxError
                                End Try
                            Else
                                ' Design-only mode does one lookup along the direction of the
                                ' moment/axial load vector instead of two independent ones. It is
                                ' not wrapped, so a throw here skips to the outer handler and
                                ' nothing more is written.
                                Call DetermineAllowableAxialAndMomentsFromEnvelopeAndLoadVector(SlabMaterialEnvelope, MinComp_LoopVal, MaxFlex_LoopVal, MaxComp_LoopVal, MinFlex_LoopVal, _
                                                                                                Slab.MomentsPrimary(i), Slab.AxialForces(i), True)
                            End If
                        End If
                    End If

                    '.......................Set the value for output
                    Slab.LayerForces(i) = MaxFlex_LoopVal
                    Slab.Depths(i) = MaxFlex_LoopVal
                    Slab.OverloadValues(i) = MaxFlex_LoopVal
                    Slab.AxialForces2(i) = MaxFlex_LoopVal
                    ' All four axial outputs receive the same value.
                    Slab.Pall(i) = MinComp_LoopVal
                    Slab.PallSTR(i) = MinComp_LoopVal
                    Slab.Pult(i) = MinComp_LoopVal
                    Slab.PultSTR(i) = MinComp_LoopVal
                Next
            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Single-load form that returns results through ByRef arguments instead of a Support; P11
        ''' and M11 are the axial force and moment for the 11 direction. PresComp, PresTension,
        ''' PresMomentNeg and PresMomentPos are always assigned. PresAxialLoad and PresMoment are
        ''' assigned only in design-only mode, so otherwise they keep whatever the caller passed in.
        ''' </summary>
        Public Sub SlabAllowableMoments_STRChecksStage(ByRef SlabMaterialEnvelope As SectionModule.ConcreteSection, ByRef DoDesignOnly_STR_BH_SoilChecks As Boolean, ByRef P11 As Double, ByRef M11 As Double, ByRef PresComp As Double, ByRef PresTension As Double, ByRef PresMomentNeg As Double, ByRef PresMomentPos As Double, ByRef PresAxialLoad As Double, ByRef PresMoment As Double)

            Dim MaxPres As Double, MinPres As Double, PresFlexPos As Double, PresFlexNeg As Double

            Try
                '.........Determine the min axial laod and max axial (even though positive v. negative moments will not be the same moments).............................
                Call DetermineAllowableAxialLoadFromEnvelope(SlabMaterialEnvelope, MinPres, MaxPres, dxError, 0)
            Catch ex As Exception

            End Try
            Try
                '.........Determine the min and max flexural capacity (both positive and negative) ...........................
                Call DetermineAllowableMomentsFromEnvelope(SlabMaterialEnvelope, PresFlexNeg, PresFlexPos, dxError, 0)
            Catch ex As Exception

            End Try

            Dim PresFlexLoopVal_Pos As Double, PresFlexLoopVal_Neg As Double, PresCompLoopVal As Double, PresTenLoopVal As Double
            Dim PresFlexLoopVal_Pos_23 As Double, PresFlexLoopVal_Neg_23 As Double, PresCompLoopVal_23 As Double, PresTenLoopVal_23 As Double

            PresFlexLoopVal_Pos = PresFlexPos
            PresFlexLoopVal_Neg = PresFlexNeg
            PresCompLoopVal = MaxPres
            PresTenLoopVal = MinPres

            ' With both P11 and M11 at dxError, the envelope-wide bounds from the first two
            ' lookups are returned unchanged.
            If (P11 <> dxError) Or (M11 <> dxError) Then
                'Calculate the moment and compression for the 11 direction ..............................................................................................

                Try
                    Call DetermineAllowableMomentsFromEnvelope(SlabMaterialEnvelope, PresFlexLoopVal_Neg, PresFlexLoopVal_Pos, P11, 0)
                Catch ex As Exception
                    PresFlexLoopVal_Neg = dxError
                    PresFlexLoopVal_Pos = dxError
                End Try
                Try
                    Call DetermineAllowableAxialLoadFromEnvelope(SlabMaterialEnvelope, PresCompLoopVal, PresTenLoopVal, M11, 0)
                Catch ex As Exception
                    PresCompLoopVal = dxError
                    PresTenLoopVal = dxError
                End Try
            End If

            ' The _23 values start from the envelope-wide bounds and are refined only when P11 is
            ' nonzero. A zero P11 with a nonzero M11 leaves them at the bounds. A throw from the
            ' vector lookup is swallowed, keeping whatever values they held.
            If DoDesignOnly_STR_BH_SoilChecks = True Then
                PresFlexLoopVal_Neg_23 = PresFlexNeg
                PresTenLoopVal_23 = MinPres
                PresFlexLoopVal_Pos_23 = PresFlexPos
                PresCompLoopVal_23 = MaxPres
                If P11 <> dxError Then
                    Try
                        Call DetermineAllowableAxialAndMomentsFromEnvelopeAndLoadVector(SlabMaterialEnvelope, PresTenLoopVal_23, PresFlexLoopVal_Neg_23, PresCompLoopVal_23, PresFlexLoopVal_Pos_23, _
                                                                                        M11, P11, 0)
                    Catch ex As Exception

                    End Try
                End If
            End If
            'Set the value for output ..............................................................................................
            PresComp = PresCompLoopVal
            PresTension = PresTenLoopVal
            PresMomentNeg = PresFlexLoopVal_Neg
            PresMomentPos = PresFlexLoopVal_Pos

            If DoDesignOnly_STR_BH_SoilChecks = True Then
                PresAxialLoad = PresTenLoopVal_23
                PresMoment = PresFlexLoopVal_Neg_23
            End If

        End Sub

        ''' <summary>
        ''' For each load point, stores the governing moment and axial capacities and a unity ratio
        ''' in Viu. Mu, PresMoment, PresAxialLoad and Viu must all reach Pu's upper bound. A shorter
        ''' array throws inside the outer Try, which ends the loop silently and leaves the remaining
        ''' points unwritten.
        ''' </summary>
        Sub UltimateMoments_STRChecksStageMultiplePoints(ByRef SlabMaterialEnvelope As SectionModule.ConcreteSection, ByRef DoDesignOnly_STR_BH_SoilChecks As Boolean, ByRef Pu() As Double, ByRef Mu() As Double, ByRef PresMoment() As Double, ByRef PresAxialLoad() As Double, ByRef Viu() As Double)
            Dim MaxPres As Double, MinPres As Double, PresFlexPos As Double, PresFlexNeg As Double
            Dim PresFlexLoopVal_Pos As Double, PresFlexLoopVal_Neg As Double, PresCompLoopVal As Double, PresTenLoopVal As Double, MomentUnityVal As Double, AxialUnityVal As Double, LoadPointIndex As Integer
            Dim UTCmb As Double, n As Double, d As Double

            Try
                '.........Determine the min/max axial laod at this depth..............................
                Call DetermineAllowableAxialLoadFromEnvelope(SlabMaterialEnvelope, MinPres, MaxPres, dxError, 0)
            Catch ex As Exception

            End Try
            Try
                '.........Determine the max flexural capacity (both positive and negative) ...........................
                Call DetermineAllowableMomentsFromEnvelope(SlabMaterialEnvelope, PresFlexNeg, PresFlexPos, dxError, True)
            Catch ex As Exception

            End Try
            Try
                '........For each selected load point, find the lowest Unity value, and assign the corresponding axial load and moment............
                For LoadPointIndex = 0 To Pu.GetUpperBound(0)
                    PresFlexLoopVal_Pos = PresFlexPos
                    PresFlexLoopVal_Neg = PresFlexNeg
                    PresCompLoopVal = MaxPres
                    PresTenLoopVal = MinPres

                    ' A point with Pu and Mu both at dxError keeps these defaults: the envelope's
                    ' MinPres and negative moment capacity, with a ratio of 0.
                    AxialUnityVal = PresTenLoopVal
                    MomentUnityVal = PresFlexLoopVal_Neg
                    UTCmb = dxError
                    d = dxError
                    If (Pu(LoadPointIndex) <> dxError) Or (Mu(LoadPointIndex) <> dxError) Then
                        If DoDesignOnly_STR_BH_SoilChecks = False Then
                            Try
                                Call DetermineAllowableMomentsFromEnvelope(SlabMaterialEnvelope, PresFlexLoopVal_Neg, PresFlexLoopVal_Pos, Pu(LoadPointIndex), True)
                            Catch ex As Exception
                                PresFlexLoopVal_Pos = dxError
                                PresFlexLoopVal_Neg = dxError
                            End Try
                            Try
                                Call DetermineAllowableAxialLoadFromEnvelope(SlabMaterialEnvelope, PresCompLoopVal, PresTenLoopVal, Mu(LoadPointIndex), True)
                            Catch ex As Exception
                                PresCompLoopVal = dxError
                                PresTenLoopVal = dxError
                            End Try
                            ' The capacity on the side the load acts on is used. A zero or
                            ' positive moment is checked against the negative-moment value and a
                            ' negative moment against the positive one. Likewise, zero or positive
                            ' Pu uses the tension value and negative Pu the compression value,
                            ' both as magnitudes.
                            If Mu(LoadPointIndex) >= dxError Then
                                MomentUnityVal = PresFlexLoopVal_Neg
                            Else
                                MomentUnityVal = PresFlexLoopVal_Pos
                            End If
                            If Pu(LoadPointIndex) >= dxError Then
                                AxialUnityVal = Math.Abs(PresTenLoopVal)
                            Else
                                AxialUnityVal = Math.Abs(PresCompLoopVal)
                            End If
                            Try
                                ' The ratio is the larger of the axial and flexural
                                ' demand-to-capacity ratios. For example, Pu=100 against 400 gives
                                ' 0.25 and Mu=30 against 60 gives 0.5, so UTCmb=0.5. A zero
                                ' capacity gives Infinity or NaN here rather than an exception.
                                n = Math.Abs(Pu(LoadPointIndex) / AxialUnityVal)
                                d = Math.Abs(Mu(LoadPointIndex) / MomentUnityVal)
                                UTCmb = Math.Max(n, d)
                            Catch ex As Exception
                                UTCmb = BinaryResources.GetDouble(88)
                            End Try
                        Else
                            ' The vector lookup returns the capacity point along the load
                            ' direction. Unlike the separate branch it is unguarded, so a throw
                            ' ends the whole loop through the outer handler.
                            Call DetermineAllowableAxialAndMomentsFromEnvelopeAndLoadVector(SlabMaterialEnvelope, AxialUnityVal, MomentUnityVal, PresCompLoopVal, PresFlexLoopVal_Pos, _
                                                                                            Mu(LoadPointIndex), Pu(LoadPointIndex), True)
                            Try
                                ' Ratio of load-vector length to capacity-vector length. For
                                ' example, Mu=30 and Pu=40 give a length of 50, and capacities 80
                                ' and 60 give 100, so UTCmb=0.5.
                                UTCmb = Math.Sqrt((Math.Pow(Mu(LoadPointIndex), 2)) + (Math.Pow(Pu(LoadPointIndex), 2))) / Math.Sqrt((Math.Pow(AxialUnityVal, 2)) + (Math.Pow(MomentUnityVal, 2)))
                            Catch ex As Exception
                                UTCmb = BinaryResources.GetDouble(88)
                            End Try
                        End If
                    End If
                    '.......................Set the value for output
                    PresMoment(LoadPointIndex) = MomentUnityVal
                    PresAxialLoad(LoadPointIndex) = AxialUnityVal
                    Viu(LoadPointIndex) = UTCmb
                Next
            Catch ex As Exception

            End Try


        End Sub
        ''' <summary>
        ''' Reduces ratio tables for stage i into Slab's utilization and auxiliary values.
        ''' BypRatioARRAY and BypLoadRatioARRAY need rows 2 through 19 in column 0, and UxARRAY
        ''' needs indices 2 through 19. Rows 2 to 16 form the active-pressure group and rows 17 to
        ''' 19 the passive group. An inactive stage only sets UtilizationStr to dxError, leaving
        ''' AuxValue4, AuxValue9 and AuxValue10 untouched.
        ''' </summary>
        Public Sub DetermineSlabSupportRatios(ByRef Slab As Support, ByRef i As Integer, ByRef TotMxP As Double(), ByRef TotMyP As Double(), ByRef BypRatioARRAY(,) As Double, ByRef BypLoadRatioARRAY(,) As Double, ByRef UxARRAY() As Double, ByRef UyARRAY() As Double)
            Dim j As Integer, Ur As Double, MaxMxp As Double
            If Slab.IsActive(i) = True Then
                MaxMxp = dxError
                ' Ur starts at the Double default of 0, so the utilization never drops below 0
                ' even when every ratio is negative. TotMyP must be at least as long as TotMxP.
                For j = 0 To TotMxP.GetUpperBound(0)
                    MaxMxp = Math.Max(TotMxP(j), TotMyP(j))
                    Ur = Math.Max(MaxMxp, Ur)
                Next
                'Next find the max BypRatio:
                For j = 2 To 19
                    ' The same running maximum also takes in the ratios of rows 2 to 19, so
                    ' UtilizationStr is the largest of all moment and row ratios.
                    Ur = Math.Max(BypRatioARRAY(j, 0), Ur)
                Next
                'Now find the directional ratios for both active and passive pressure
                Dim MaxBypRatioARRAY_Active As Double, MaxBypLoadRatioARRAY_Active As Double, MinUxARRAY_Active As Double
                'First Active
                j = 2
                MaxBypRatioARRAY_Active = BypRatioARRAY(j, 0)
                MaxBypLoadRatioARRAY_Active = BypLoadRatioARRAY(j, 0)
                MinUxARRAY_Active = Math.Abs(UxARRAY(j))
                For j = 2 To 16
                    ' Strict comparison keeps the first row on ties, and the load ratio reported
                    ' comes from the row with the largest ratio, not the largest load ratio. For
                    ' example, ratios 0.4, 0.7, 0.7 with load ratios 0.9, 0.2, 0.5 report 0.2.
                    If BypRatioARRAY(j, 0) > MaxBypRatioARRAY_Active Then
                        MaxBypRatioARRAY_Active = BypRatioARRAY(j, 0)
                        MaxBypLoadRatioARRAY_Active = BypLoadRatioARRAY(j, 0)
                    End If
                    'Now find the min UxArray
                    MinUxARRAY_Active = Math.Min(MinUxARRAY_Active, Math.Abs(UxARRAY(j)))
                Next
                Slab.AuxValue9(i) = MaxBypLoadRatioARRAY_Active
                'Next for Passive
                j = 17
                ' The active-group variables are reused for the passive rows once AuxValue9 has
                ' been stored.
                MaxBypRatioARRAY_Active = BypRatioARRAY(j, 0)
                MaxBypLoadRatioARRAY_Active = BypLoadRatioARRAY(j, 0)
                Dim MinUxARRAY_Pass As Double
                MinUxARRAY_Pass = Math.Abs(UxARRAY(j))
                For j = 17 To 19
                    If BypRatioARRAY(j, 0) > MaxBypRatioARRAY_Active Then
                        MaxBypRatioARRAY_Active = BypRatioARRAY(j, 0)
                        MaxBypLoadRatioARRAY_Active = BypLoadRatioARRAY(j, 0)
                    End If
                    'Now find the min UxArray
                    MinUxARRAY_Pass = Math.Min(MinUxARRAY_Pass, Math.Abs(UxARRAY(j)))
                Next
                Slab.AuxValue10(i) = MaxBypLoadRatioARRAY_Active
                ' AuxValue4 holds the smallest absolute Ux across all rows 2 to 19, combining both
                ' groups.
                Slab.AuxValue4(i) = Math.Min(MinUxARRAY_Pass, MinUxARRAY_Active)
            Else
                Ur = dxError
            End If

            Slab.UtilizationStr(i) = Ur
        End Sub

    End Class

End Module
