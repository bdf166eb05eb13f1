Partial Module SoilSpringSetup
    Partial Public Class MseCalculator

        ''' <summary>
        ''' Αποτίμηση Μεγίστων Διαγραμμάτων Μετακινήσεων, Διατμητικών Δυνάμεων και Ροπών Κάμψης
        ''' </summary>
        ''' <param name="MyStageAnalysis"></param>
        ''' <param name="myResults"></param>
        ''' <param name="XMLSave"></param>
        ''' <param name="CalcStressCheck"></param>
        ''' <param name="MyListDisplacements"></param>
        ''' <param name="RT_Wall"></param>
        ''' <param name="MSGUpdate"></param>
        ''' <param name="WallNo"></param>
        ''' <param name="StageComment"></param>
        Public Shared Sub Calculate_Menvelope(ByRef MyStageAnalysis As WallAnalysis.WallSolver, ByRef myResults As SummaryTableBuilder.DesignSection, ByRef XMLSave As Boolean, CalcStressCheck As Boolean, ByRef MyListDisplacements As List(Of StageListHelpers.StageSettings), ByRef RT_Wall As WallDesign.Wall, ByRef MSGUpdate As FileUtilities.LogFile, ByRef WallNo As Integer, ByRef StageComment As CountryLookup.ProjectModel)

            ' Decides only whether caught exceptions are shown in a message box; any nonzero value
            ' from GetInt(0) converts to True.
            Dim ThereIsMoment As Boolean = CBool(BinaryResources.GetInt(0))

            ' Numeric locals set to Nothing start at 0. The ratio maxima below therefore move only
            ' when a ratio above 0 appears; otherwise the recorded node and stage indices stay 0.
            Dim DW As Integer = Nothing
            Dim DP As Integer = Nothing
            Dim MaxRatio As Double = Nothing
            Dim MaxM_At_MaxRatio As Double = Nothing
            Dim MinRatio As Double = Nothing
            Dim MinM_At_MinRatio As Double = Nothing
            Dim WALLMd As Double = Nothing
            Dim WALLMc As Double = Nothing

            Dim DV As Integer = Nothing
            Dim DU As Integer = Nothing
            Dim NodeMaxV As Integer = Nothing
            Dim NodeMinV As Integer = Nothing
            Dim StageMaxV As Integer = Nothing
            Dim StageMinV As Integer = Nothing
            Dim MaxRatioV As Double = Nothing
            Dim MaxV_At_MaxRatioV As Double = Nothing
            Dim MinRatioV As Double = Nothing
            Dim MinV_At_MinRatioV As Double = Nothing
            Dim WALLVId As Double = Nothing
            Dim WALLVJd As Double = Nothing
            Dim RtioV As Double = Nothing
            Dim RtioVj As Double = Nothing

            MyStageAnalysis.NodeCount()

            ' Stage indices run up to Last_Stage inclusive in every loop below.
            Dim Last_Stage As Integer = myResults.GetNumberOfStages()

            ' Every summary field on RES and on the solver is reset from BinaryResources constants
            ' before the stage loop. This keeps an earlier call's peaks out of this one, and the
            ' running comparisons below start from these values.
            MyStageAnalysis.RES.MaxMomentRow = BinaryResources.GetInt(1)
            MyStageAnalysis.RES.MinMomentRow = BinaryResources.GetInt(1)

            MyStageAnalysis.RES.MaxNegativeMoment = BinaryResources.GetDouble(8)
            MyStageAnalysis.RES.MaxPositiveMoment = BinaryResources.GetDouble(8)

            MyStageAnalysis.RES.MaxMomentColumn = BinaryResources.GetInt(1)
            MyStageAnalysis.RES.MinMomentColumn = BinaryResources.GetInt(1)

            MyStageAnalysis.RES.PeakCapacityPositive = BinaryResources.GetDouble(8)
            MyStageAnalysis.RES.PeakCapacityNegative = BinaryResources.GetDouble(8)
            MyStageAnalysis.RES.PeakReserveRatioPositive = BinaryResources.GetDouble(8)
            MyStageAnalysis.RES.PeakReserveRatioNegative = BinaryResources.GetDouble(8)

            MyStageAnalysis.RES.MinShearEnvelope = BinaryResources.GetDouble(8)
            MyStageAnalysis.RES.MaxShearEnvelope = BinaryResources.GetDouble(8)

            MyStageAnalysis.RES.PeakStressCheck = BinaryResources.GetDouble(8)
            MyStageAnalysis.RES.PeakShearAll = BinaryResources.GetDouble(8)
            MyStageAnalysis.RES.PeakReserveAll = BinaryResources.GetDouble(8)

            MyStageAnalysis.RES.StressPeakLevel = BinaryResources.GetInt(1)
            MyStageAnalysis.RES.MaxShearColumn = BinaryResources.GetInt(1)
            MyStageAnalysis.RES.MaxReserveColumn = BinaryResources.GetInt(1)
            MyStageAnalysis.RES.STAGECRITICAL = BinaryResources.GetInt(1)
            MyStageAnalysis.RES.ShearPeakRow = BinaryResources.GetInt(1)
            MyStageAnalysis.RES.ReservePeakRow = BinaryResources.GetInt(1)

            ' ForceAg and ForceAh are the running largest and smallest DisplacementDx. StageAi and
            ' StageAj hold the stages where they occur.
            MyStageAnalysis.ForceAg = BinaryResources.GetDouble(8)
            MyStageAnalysis.ForceAh = BinaryResources.GetDouble(8)
            MyStageAnalysis.StageAi = BinaryResources.GetInt(1)
            MyStageAnalysis.StageAj = BinaryResources.GetInt(1)

            MyStageAnalysis.RES.PeakMoment = BinaryResources.GetDouble(8)
            MyStageAnalysis.RES.Pmax = BinaryResources.GetDouble(8)

            MyStageAnalysis.RES.MaxSecondaryMomentAll = BinaryResources.GetDouble(8)
            MyStageAnalysis.RES.MaxSecondaryShearAll = BinaryResources.GetDouble(8)

            ' ms is the upper bound of Moment in the dimension chosen by GetInt(1). Each
            ' node-indexed array gets ms + 1 entries, matching the node range of Moment.
            Dim ms As Integer = MyStageAnalysis.RES.Moment.GetUpperBound(BinaryResources.GetInt(1))

            ' Arrays created with New start at 0, so every envelope includes 0. For example, a
            ' node whose moments are all positive keeps a negative envelope of 0.
            MyStageAnalysis.RES.PositiveEnvelope = New Double(ms) {}
            MyStageAnalysis.RES.NegativeEnvelope = New Double(ms) {}

            MyStageAnalysis.RES.MaxShearI = New Double(ms) {}
            MyStageAnalysis.RES.MaxShearJ = New Double(ms) {}

            MyStageAnalysis.RES.MinShearI = New Double(ms) {}
            MyStageAnalysis.RES.MinShearJ = New Double(ms) {}

            MyStageAnalysis.SurchargeTerms = New Double(ms) {}
            MyStageAnalysis.AtRestTerms = New Double(ms) {}

            ' Per-stage arrays hold Last_Stage + 1 entries, one for each stage index the loops
            ' reach.
            MyStageAnalysis.RES.MaxNegativeMomentPerLevel = New Double(Last_Stage) {}
            MyStageAnalysis.RES.MaxPositiveMomentPerLevel = New Double(Last_Stage) {}

            MyStageAnalysis.RES.MaxShearPerLevel = New Double(Last_Stage) {}
            MyStageAnalysis.RES.MinShearPerLevel = New Double(Last_Stage) {}

            MyStageAnalysis.RES.MaxPressure = New Double(Last_Stage) {}
            MyStageAnalysis.RES.MaxMoment = New Double(Last_Stage) {}

            MyStageAnalysis.RES.LowerShear = New Double(Last_Stage) {}
            MyStageAnalysis.RES.UpperShear = New Double(Last_Stage) {}

            MyStageAnalysis.RES.BMS = New Double(Last_Stage) {}
            MyStageAnalysis.RES.BVS = New Double(Last_Stage) {}

            MyStageAnalysis.RES.MaxSecondaryMoment = New Double(Last_Stage) {}
            MyStageAnalysis.RES.MaxSecondaryShear = New Double(Last_Stage) {}

            MyStageAnalysis.RES.MaxStressCheckPerLevel = New Double(Last_Stage) {}
            MyStageAnalysis.RES.MaxStressMPerLevel = New Double(Last_Stage) {}
            MyStageAnalysis.RES.MaxReservePerLevel = New Double(Last_Stage) {}

            MyStageAnalysis.RES.UpperShear = New Double(Last_Stage) {}
            MyStageAnalysis.RES.LowerShear = New Double(Last_Stage) {}

            MyStageAnalysis.RES.MaxDisplacementPerLevel = New Double(Last_Stage) {}
            MyStageAnalysis.RES.MinDisplacementPerLevel = New Double(Last_Stage) {}
            MyStageAnalysis.RES.MaxShearDisplayPerLevel = New Double(Last_Stage) {}
            MyStageAnalysis.RES.MinShearDisplayPerLevel = New Double(Last_Stage) {}

            ' First pass over stages and nodes. It builds the moment, shear and displacement
            ' envelopes and the per-stage extremes used by the log lines and checks below.
            For i = BinaryResources.GetInt(1) To Last_Stage

                'Stage Use True
                Dim SkipNodes As Boolean = False
                ' A stage is skipped only when STAT_Use and UseSprings are both set and the stage
                ' on the wall at index GetInt(1) is flagged IsWaterRise. Its per-stage values then
                ' stay 0, but they still take part in the overall maxima after the node loop.
                If myResults.STAT_Use Then

                    'Do not calculate  after failure stage.
                    If myResults.UseSprings And myResults.Walls(BinaryResources.GetInt(1)).Stages(i).IsWaterRise Then
                        SkipNodes = True
                    End If

                End If

                If Not SkipNodes Then
                    ' The node range is the smaller of the Moment bound and the envelope bound, so
                    ' both arrays can be indexed with k.
                    For k = BinaryResources.GetInt(1) To Math.Min(MyStageAnalysis.RES.Moment.GetUpperBound(BinaryResources.GetInt(1)), MyStageAnalysis.RES.PositiveEnvelope.GetUpperBound(BinaryResources.GetInt(1)))

                        'M and V are not defined for the current phase if M=EMPTY and V=EMPTY...
                        If MyStageAnalysis.RES.Excluded(k, i) = False Then

                            Try
                                ' Example for one node over three stages with moments -3, 5 and 2:
                                ' the positive envelope becomes 5 and the negative envelope -3.
                                MyStageAnalysis.RES.PositiveEnvelope(k) = Math.Max(MyStageAnalysis.RES.PositiveEnvelope(k), MyStageAnalysis.RES.Moment(k, i))
                                ' The running peak is stored with its sign flipped, so the test
                                ' compares against its absolute value. The row and column record
                                ' where the peak was last raised.
                                If MyStageAnalysis.RES.PositiveEnvelope(k) > Math.Abs(MyStageAnalysis.RES.MaxPositiveMoment) Then
                                    MyStageAnalysis.RES.MaxMomentRow = k
                                    MyStageAnalysis.RES.MaxPositiveMoment = -MyStageAnalysis.RES.PositiveEnvelope(k)
                                    MyStageAnalysis.RES.MaxMomentColumn = i
                                End If

                                MyStageAnalysis.RES.NegativeEnvelope(k) = Math.Min(MyStageAnalysis.RES.NegativeEnvelope(k), MyStageAnalysis.RES.Moment(k, i))
                                ' MaxNegativeMoment is kept as a positive magnitude. For example,
                                ' an envelope of -8 against a stored 5 passes -8 < -5, and 8 is
                                ' stored.
                                If MyStageAnalysis.RES.NegativeEnvelope(k) < -MyStageAnalysis.RES.MaxNegativeMoment Then
                                    MyStageAnalysis.RES.MaxNegativeMoment = -MyStageAnalysis.RES.NegativeEnvelope(k)
                                    MyStageAnalysis.RES.MinMomentRow = k
                                    MyStageAnalysis.RES.MinMomentColumn = i
                                End If


                                ' These two arrays hold, per node, the largest and smallest
                                ' DisplacementDx over all non-excluded stages, both starting from
                                ' 0.
                                MyStageAnalysis.SurchargeTerms(k) = Math.Max(MyStageAnalysis.SurchargeTerms(k), MyStageAnalysis.DisplacementDx(k, i))
                                MyStageAnalysis.AtRestTerms(k) = Math.Min(MyStageAnalysis.AtRestTerms(k), MyStageAnalysis.DisplacementDx(k, i))

                                'RESULTS NEW CODE
                                If MyStageAnalysis.RES.MaxNegativeMomentPerLevel(i) < -MyStageAnalysis.RES.Moment(k, i) Then
                                    MyStageAnalysis.RES.MaxNegativeMomentPerLevel(i) = -MyStageAnalysis.RES.Moment(k, i)
                                End If

                                If MyStageAnalysis.RES.MaxPositiveMomentPerLevel(i) > -MyStageAnalysis.RES.Moment(k, i) Then
                                    MyStageAnalysis.RES.MaxPositiveMomentPerLevel(i) = -MyStageAnalysis.RES.Moment(k, i)
                                End If


                                MyStageAnalysis.RES.MaxShearI(k) = Math.Max(MyStageAnalysis.RES.MaxShearI(k), MyStageAnalysis.RES.ShearI(k, i))
                                MyStageAnalysis.RES.MaxShearJ(k) = Math.Max(MyStageAnalysis.RES.MaxShearJ(k), MyStageAnalysis.RES.ShearJ(k, i))

                                ' The overall shear envelope is raised only when either end at
                                ' this node exceeds it, and then takes the larger of both ends.
                                If MyStageAnalysis.RES.MaxShearEnvelope < MyStageAnalysis.RES.MaxShearI(k) Or MyStageAnalysis.RES.MaxShearEnvelope < MyStageAnalysis.RES.MaxShearJ(k) Then
                                    MyStageAnalysis.RES.MaxShearEnvelope = Math.Max(MyStageAnalysis.RES.MaxShearEnvelope, MyStageAnalysis.RES.MaxShearJ(k))
                                    MyStageAnalysis.RES.MaxShearEnvelope = Math.Max(MyStageAnalysis.RES.MaxShearEnvelope, MyStageAnalysis.RES.MaxShearI(k))
                                End If
                                MyStageAnalysis.RES.MinShearI(k) = Math.Min(MyStageAnalysis.RES.MinShearI(k), MyStageAnalysis.RES.ShearI(k, i))
                                MyStageAnalysis.RES.MinShearJ(k) = Math.Min(MyStageAnalysis.RES.MinShearJ(k), MyStageAnalysis.RES.ShearJ(k, i))

                                If MyStageAnalysis.RES.MinShearEnvelope > MyStageAnalysis.RES.MinShearI(k) Or MyStageAnalysis.RES.MinShearEnvelope > MyStageAnalysis.RES.MinShearJ(k) Then
                                    MyStageAnalysis.RES.MinShearEnvelope = Math.Min(MyStageAnalysis.RES.MinShearEnvelope, MyStageAnalysis.RES.MinShearJ(k))
                                    MyStageAnalysis.RES.MinShearEnvelope = Math.Min(MyStageAnalysis.RES.MinShearEnvelope, MyStageAnalysis.RES.MinShearI(k))
                                End If

                                ' Per-stage shear extremes take both element ends into account,
                                ' starting from 0.
                                MyStageAnalysis.RES.MaxShearPerLevel(i) = Math.Max(MyStageAnalysis.RES.ShearI(k, i), MyStageAnalysis.RES.MaxShearPerLevel(i))
                                MyStageAnalysis.RES.MaxShearPerLevel(i) = Math.Max(MyStageAnalysis.RES.ShearJ(k, i), MyStageAnalysis.RES.MaxShearPerLevel(i))

                                MyStageAnalysis.RES.MinShearPerLevel(i) = Math.Min(MyStageAnalysis.RES.ShearI(k, i), MyStageAnalysis.RES.MinShearPerLevel(i))
                                MyStageAnalysis.RES.MinShearPerLevel(i) = Math.Min(MyStageAnalysis.RES.ShearJ(k, i), MyStageAnalysis.RES.MinShearPerLevel(i))
                            Catch ex As Exception
                                ' Errors at a node are shown only when IsEnabled is False and
                                ' ThereIsMoment is set. Otherwise they are ignored, and the block
                                ' after this Try still runs for the node.
                                If Not MseCalculator.IsEnabled Then
                                    If ThereIsMoment Then
                                        MsgBox(ex.ToString(), CType(BinaryResources.GetInt(1), MsgBoxStyle), ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(921)))
                                    End If
                                End If
                            End Try
                        End If
                        'RESULTS NEW CODE
                        Try
                            ' This block runs for excluded nodes too, because it sits outside the
                            ' Excluded test. With >= and <=, a later stage with an equal
                            ' displacement takes over StageAi or StageAj.
                            If MyStageAnalysis.DisplacementDx(k, i) >= MyStageAnalysis.ForceAg Then
                                MyStageAnalysis.ForceAg = MyStageAnalysis.DisplacementDx(k, i)
                                MyStageAnalysis.StageAi = i
                            End If
                            If MyStageAnalysis.DisplacementDx(k, i) <= MyStageAnalysis.ForceAh Then
                                MyStageAnalysis.ForceAh = MyStageAnalysis.DisplacementDx(k, i)
                                MyStageAnalysis.StageAj = i
                            End If
                            'ΤΑΣΕΙΣ ΘΛΙΨΗΣ
                            MyStageAnalysis.RES.MaxPressure(i) = Math.Max(MyStageAnalysis.RES.Pressure(k, i), MyStageAnalysis.RES.MaxPressure(i))
                            MyStageAnalysis.RES.MaxMoment(i) = Math.Max(MyStageAnalysis.RES.Pressure(k, i), MyStageAnalysis.RES.MaxMoment(i))
                            ' UpperShear keeps the largest and LowerShear the smallest of
                            ' UpperShearI and UpperShearJ for the stage.
                            MyStageAnalysis.RES.UpperShear(i) = Math.Max(MyStageAnalysis.RES.UpperShearI(k, i), MyStageAnalysis.RES.UpperShear(i))
                            MyStageAnalysis.RES.LowerShear(i) = Math.Min(MyStageAnalysis.RES.UpperShearI(k, i), MyStageAnalysis.RES.LowerShear(i))
                            MyStageAnalysis.RES.UpperShear(i) = Math.Max(MyStageAnalysis.RES.UpperShearJ(k, i), MyStageAnalysis.RES.UpperShear(i))
                            MyStageAnalysis.RES.LowerShear(i) = Math.Min(MyStageAnalysis.RES.UpperShearJ(k, i), MyStageAnalysis.RES.LowerShear(i))

                            ' ROLL-BACK
                            If MyStageAnalysis.RES.IncludeSecondary And MyListDisplacements(i).IsWaterAffected Then


                                MyStageAnalysis.RES.MaxSecondaryMoment(i) = Math.Max(MyStageAnalysis.RES.MaxSecondaryMoment(i), MyStageAnalysis.RES.SecondaryMoment(k, i))
                                MyStageAnalysis.RES.MaxSecondaryShear(i) = Math.Max(MyStageAnalysis.RES.MaxSecondaryShear(i), MyStageAnalysis.RES.SecondaryShear(k, i))

                            End If
                            '===================END OF SECTION========================

                        Catch ex As Exception
                            If Not MseCalculator.IsEnabled Then
                                If ThereIsMoment Then
                                    MsgBox(ex.ToString(), CType(BinaryResources.GetInt(1), MsgBoxStyle), ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(921)))
                                End If
                            End If
                        End Try
                    Next
                End If
                '===================END OF SECTION========================

                MyStageAnalysis.RES.Pmax = Math.Max(MyStageAnalysis.RES.Pmax, MyStageAnalysis.RES.MaxPressure(i))
                MyStageAnalysis.RES.PeakMoment = Math.Max(MyStageAnalysis.RES.PeakMoment, MyStageAnalysis.RES.MaxMoment(i))

                MSGUpdate?.WriteMSG("Stage No. " & i & ": MAX EFFORT ACCEPTABLE AT WALL= " & MyStageAnalysis.RES.Pmax)
                MSGUpdate?.WriteMSG("Stage No. " & i & ": MAX EFFORT ACCEPTABLE AT BED= " & MyStageAnalysis.RES.PeakMoment)

                If MyStageAnalysis.RES.IncludeSecondary And MyListDisplacements(i).IsWaterAffected Then


                    ' The overall secondary maxima are likewise running values over the
                    ' water-affected stages seen so far.
                    MyStageAnalysis.RES.MaxSecondaryMomentAll = Math.Max(MyStageAnalysis.RES.MaxSecondaryMoment(i), MyStageAnalysis.RES.MaxSecondaryMomentAll)
                    MyStageAnalysis.RES.MaxSecondaryShearAll = Math.Max(MyStageAnalysis.RES.MaxSecondaryShear(i), MyStageAnalysis.RES.MaxSecondaryShearAll)

                End If

                MSGUpdate?.WriteMSG("Stage No. " & i & ": MAX INSIDE WALL LEFT= " & MyStageAnalysis.RES.MaxNegativeMomentPerLevel(i))
                MSGUpdate?.WriteMSG("Stage No. " & i & ": MAX INSIDE WALL RIGHT= " & MyStageAnalysis.RES.MaxPositiveMomentPerLevel(i))

                MSGUpdate?.WriteMSG("Stage No. " & i & ": MAX INSIDE WALL LEFT BENDING MOMENT= " & MyStageAnalysis.RES.MaxShearPerLevel(i))
                MSGUpdate?.WriteMSG("Stage No. " & i & ": MAX INSIDE WALL LEFT SHEAR FORCE= " & MyStageAnalysis.RES.MinShearPerLevel(i) & TextDecoder.Decode("", 61655))

            Next

            ' Second pass, checking bending demand against capacity on water-affected stages. It
            ' is skipped only for an RT wall whose tie rods are of the GetInt(25) type and have no
            ' linked wall.
            If Not myResults.MyWall(WallNo).UseRT_Wall OrElse myResults.Walls(WallNo).TieRods.Type <> BinaryResources.GetInt(25) OrElse myResults.Walls(WallNo).TieRods.LinkedWall IsNot Nothing Then
                For i = BinaryResources.GetInt(1) To Last_Stage
                    'REPORT VALUES FOR EVERY STAGE THAT THE WATER HAS RAISED.
                    If MyListDisplacements(i).IsWaterAffected Then
                        For k = BinaryResources.GetInt(1) To MyStageAnalysis.RES.Moment.GetUpperBound(BinaryResources.GetInt(1))

                            If Not MyStageAnalysis.RES.Excluded(k, i) Then
                                ' Demand for each sign is clamped below by the GetDouble(8)
                                ' constant, which the tests below also treat as no demand.
                                Dim WALLMpl As Double = Math.Max(MyStageAnalysis.RES.Moment(k, i), BinaryResources.GetDouble(8))

                                Dim maxNegMoment As Double = Math.Max(-MyStageAnalysis.RES.Moment(k, i), BinaryResources.GetDouble(8))

                                ' WALLMd and WALLMc are declared outside the loops, so after the
                                ' loops they hold the last visited node's capacities.
                                WALLMd = MyStageAnalysis.RES.CapacityPositive(k, i)
                                WALLMc = MyStageAnalysis.RES.CapacityNegative(k, i)

                                Dim RtioM1 As Double = BinaryResources.GetDouble(8)
                                ' The ratio is demand over capacity; for example, 30 over 60 gives
                                ' 0.5. A capacity not above the constant gives the GetDouble(88)
                                ' value instead.
                                If WALLMpl <> BinaryResources.GetDouble(8) Then
                                    If WALLMd > BinaryResources.GetDouble(8) Then
                                        RtioM1 = WALLMpl / WALLMd

                                        If XMLSave Then
                                            MyStageAnalysis.RES.MyXML(k, i).Add_TwoParameterFraction("MOMENT CHECK", "Max Positive Moment", CStr(Math.Round(WALLMpl, BinaryResources.GetInt(2))) & myResults.ProjectInfo.r_formula, "", CStr(Math.Round(WALLMd, BinaryResources.GetInt(2))) & StageComment.GeneralInfo.r_formula, "", CStr(Math.Round(RtioM1, BinaryResources.GetInt(2))), "<=1.00")
                                        End If

                                    Else
                                        RtioM1 = BinaryResources.GetDouble(88) 'Θα τον θεωρήσουμε ως απείρως μεγάλο ωστε να μπορέσει να βρει όντως το σημείο (δλδ το σημείο που έχει ως αποτέλεσμα άπειρη αντοχή)
                                        'σε συνδυασμό και με την επόμενη Αν
                                    End If
                                End If

                                ' The strict comparison keeps the first node and stage that reach
                                ' the largest positive-moment ratio. DW and DV hold its node and
                                ' stage, and MaxM_At_MaxRatio its capacity.
                                If RtioM1 > MaxRatio Then
                                    MaxM_At_MaxRatio = WALLMd
                                    MaxRatio = RtioM1
                                    DW = k
                                    DV = i
                                End If

                                Dim RtioM2 As Double = BinaryResources.GetDouble(8)
                                If maxNegMoment <> BinaryResources.GetDouble(8) Then
                                    If WALLMc > BinaryResources.GetDouble(8) Then
                                        RtioM2 = maxNegMoment / WALLMc

                                        If XMLSave Then
                                            MyStageAnalysis.RES.MyXML(k, i).Add_TwoParameterFraction("MOMENT CHECK", "Max Negative Moment", CStr(Math.Round(maxNegMoment, BinaryResources.GetInt(2))) & myResults.ProjectInfo.r_formula, "", CStr(Math.Round(WALLMc, BinaryResources.GetInt(2))) & StageComment.GeneralInfo.r_formula, "", CStr(Math.Round(RtioM2, BinaryResources.GetInt(2))), "<=1.00")
                                        End If
                                    Else
                                        RtioM2 = BinaryResources.GetDouble(88)
                                    End If
                                End If

                                ' MinRatio holds the largest negative-moment ratio, with DP and DU
                                ' as its node and stage.
                                If RtioM2 > MinRatio Then
                                    MinM_At_MinRatio = WALLMc
                                    MinRatio = RtioM2
                                    DP = k
                                    DU = i
                                End If

                                'REPORT ULTIMATE VALUES SUCH EQ. (1.9.32)
                                Try
                                    ' StressCheckM is the larger absolute ratio of the two signs.
                                    ' It replaces StressCheck only when CalcStressCheck is set and
                                    ' it is larger, and only then does the XML note record the old
                                    ' and new values. The empty Catch blocks let a missing entry
                                    ' skip just that step.
                                    MyStageAnalysis.RES.StressCheckM(k, i) = Math.Max(Math.Abs(RtioM1), Math.Abs(RtioM2))
                                    If CalcStressCheck AndAlso MyStageAnalysis.RES.StressCheckM(k, i) > MyStageAnalysis.RES.StressCheck(k, i) Then
                                        If XMLSave Then
                                            MyStageAnalysis.RES.MyXML(k, i).Add_SimpleEqual("COMPRESSION CHECK", "Max Combined Ulimate Stress", CStr(Math.Round(MyStageAnalysis.RES.StressCheck(k, i), BinaryResources.GetInt(2))), " < ")

                                            MyStageAnalysis.RES.MyXML(k, i).Add_SimpleEqual(" = ", "Max Combined Ulimate Stress", CStr(Math.Round(MyStageAnalysis.RES.StressCheckM(k, i), BinaryResources.GetInt(2))), "<=1.00")

                                        End If
                                        MyStageAnalysis.RES.StressCheck(k, i) = MyStageAnalysis.RES.StressCheckM(k, i)


                                    End If
                                Catch ex As Exception


                                End Try

                                Try
                                    ' Per-stage maxima of the bending ratio and of the combined
                                    ' check.
                                    MyStageAnalysis.RES.MaxStressMPerLevel(i) = Math.Max(MyStageAnalysis.RES.MaxStressMPerLevel(i), MyStageAnalysis.RES.StressCheckM(k, i))
                                Catch ex As Exception

                                End Try


                                Try
                                    MyStageAnalysis.RES.MaxStressCheckPerLevel(i) = Math.Max(MyStageAnalysis.RES.MaxStressCheckPerLevel(i), MyStageAnalysis.RES.StressCheck(k, i))
                                Catch ex As Exception

                                End Try

                                Try
                                    ' The overall peak keeps the stage at which it was first
                                    ' reached.
                                    If MyStageAnalysis.RES.StressCheck(k, i) > MyStageAnalysis.RES.PeakStressCheck Then
                                        MyStageAnalysis.RES.PeakStressCheck = Math.Max(MyStageAnalysis.RES.StressCheck(k, i), MyStageAnalysis.RES.PeakStressCheck)
                                        MyStageAnalysis.RES.StressPeakLevel = i
                                    End If
                                Catch ex As Exception

                                End Try


                            End If
                        Next
                    End If
                Next

            End If


            ' PeakShearAll takes the larger of the two bending ratios. With MinRatio 0.8 and
            ' MaxRatio 1.2 it becomes 1.2, and the location comes from DV and DW. A tie selects
            ' the negative-moment location.
            MyStageAnalysis.RES.PeakShearAll = Math.Max(Math.Abs(MinRatio), Math.Abs(MaxRatio))


            If Math.Abs(MinRatio) < Math.Abs(MaxRatio) Then
                MyStageAnalysis.RES.MaxShearColumn = DV
                MyStageAnalysis.RES.ShearPeakRow = DW
            Else
                MyStageAnalysis.RES.MaxShearColumn = DU
                MyStageAnalysis.RES.ShearPeakRow = DP
            End If


            ' If no ratio ever exceeded the constant, the reported capacity is the one from the
            ' last node visited.
            If MinRatio = BinaryResources.GetDouble(8) Then
                MinM_At_MinRatio = WALLMc
            End If


            If MaxRatio = BinaryResources.GetDouble(8) Then
                MaxM_At_MaxRatio = WALLMd
            End If
            MyStageAnalysis.RES.PeakCapacityPositive = MaxM_At_MaxRatio
            MyStageAnalysis.RES.PeakCapacityNegative = MinM_At_MinRatio

            MSGUpdate?.WriteMSG(TextDecoder.Decode("", 62830) & MyStageAnalysis.RES.PeakCapacityPositive)
            MSGUpdate?.WriteMSG(TextDecoder.Decode("", 57620) & MyStageAnalysis.RES.PeakCapacityNegative)
            '========================END OF SECTION ================================
            'ΕΛΕΓΧΟΣ ΤΟΥ ΤΟΙΧΟΥ ΓΙΑ ΤΗΝ ΔΙΑΤΜΗΤΙΚΗ ΤΟΥ ΑΝΤΟΧΗ ΚΑΙ ΤΗΝ ΔΙΑΤΜΗΤΙΚΗ ΤΟΥ ΚΑΘΙΕΡΩΣΗ
            If Not myResults.MyWall(WallNo).UseRT_Wall OrElse myResults.Walls(WallNo).TieRods.Type <> BinaryResources.GetInt(25) Then
                For i = BinaryResources.GetInt(1) To Last_Stage

                    'REPORT VALUES FOR EVERY STAGE THAT THE WATER HAS RAISED.
                    If MyListDisplacements(i).IsWaterAffected Then
                        For k = BinaryResources.GetInt(1) To MyStageAnalysis.RES.Moment.GetUpperBound(BinaryResources.GetInt(1))

                            If Not MyStageAnalysis.RES.Excluded(k, i) Then

                                ' WALLVImin is the smaller end shear capped above by the constant,
                                ' and WALLVJmax the larger end shear capped below by it. Math.Min
                                ' and Math.Max return NaN when an input is NaN, so those cases are
                                ' replaced by the constant.
                                Dim WALLVImin As Double = Math.Min(MyStageAnalysis.RES.ShearI(k, i), MyStageAnalysis.RES.ShearJ(k, i))
                                Dim WALLVJmax As Double = Math.Max(MyStageAnalysis.RES.ShearI(k, i), MyStageAnalysis.RES.ShearJ(k, i))
                                WALLVImin = Math.Min(BinaryResources.GetDouble(8), WALLVImin)
                                WALLVJmax = Math.Max(BinaryResources.GetDouble(8), WALLVJmax)

                                If Double.IsNaN(WALLVImin) Then
                                    WALLVImin = BinaryResources.GetDouble(8)
                                    MyStageAnalysis.RES.ShearI(k, i) = BinaryResources.GetDouble(8)
                                End If
                                If Double.IsNaN(WALLVJmax) Then
                                    WALLVJmax = BinaryResources.GetDouble(8)
                                    MyStageAnalysis.RES.ShearI(k, i) = BinaryResources.GetDouble(8)
                                End If

                                WALLVId = MyStageAnalysis.RES.ReserveRatioPositive(k, i)
                                WALLVJd = MyStageAnalysis.RES.ReserveRatioNegative(k, i)

                                ' RtioV is recomputed only when WALLVImin differs from the
                                ' constant; otherwise it keeps its last value, being declared
                                ' outside the loops. For example, a shear of -40 over a reserve of
                                ' 80 gives 0.5. A reserve equal to the constant gives the
                                ' GetDouble(88) value.
                                If WALLVImin <> BinaryResources.GetDouble(8) Then
                                    If WALLVId = BinaryResources.GetDouble(8) Then
                                        RtioV = BinaryResources.GetDouble(88)
                                    Else
                                        RtioV = Math.Abs(WALLVImin / WALLVId)
                                    End If
                                End If

                                ' The first node and stage reaching the largest ratio for this end
                                ' are recorded, together with its reserve value.
                                If RtioV > MaxRatioV Then
                                    MaxV_At_MaxRatioV = WALLVId
                                    MaxRatioV = RtioV
                                    NodeMaxV = k
                                    StageMaxV = i
                                End If

                                If WALLVJmax <> BinaryResources.GetDouble(8) Then
                                    If WALLVJd = BinaryResources.GetDouble(8) Then
                                        RtioVj = BinaryResources.GetDouble(88)
                                    Else
                                        RtioVj = Math.Abs(WALLVJmax / WALLVJd)
                                    End If
                                End If
                                ' Same search for the other end. MinRatioV holds its largest
                                ' ratio, not a minimum.
                                If RtioVj > MinRatioV Then
                                    MinV_At_MinRatioV = WALLVJd
                                    MinRatioV = RtioVj
                                    NodeMinV = k
                                    StageMinV = i
                                End If

                                '===============================
                                'REPORT ULTIMATE VALUES SUCH EQ. (1.9.32)
                                Try

                                    ' The combined shear ratio per node is the larger of the two
                                    ' ends. A failure stores the GetDouble(88) value.
                                    MyStageAnalysis.RES.StressCheckV(k, i) = Math.Max(RtioV, RtioVj)
                                Catch ex As Exception
                                    MyStageAnalysis.RES.StressCheckV(k, i) = BinaryResources.GetDouble(88)
                                End Try

                                'Report for each coupled analysis the max shear ratio
                                Try
                                    ' Per-stage maximum of the combined shear ratio.
                                    MyStageAnalysis.RES.MaxReservePerLevel(i) = Math.Max(MyStageAnalysis.RES.MaxReservePerLevel(i), MyStageAnalysis.RES.StressCheckV(k, i))

                                Catch ex As Exception

                                End Try

                            End If
                        Next
                    End If
                Next
            End If

            ' For an RT wall whose tie rods are of the GetInt(25) type, every ratio computed above
            ' is overwritten with the constant. This covers each node, each stage, the overall
            ' peaks and the wall's Settings copy of PeakReserveAll.
            If myResults.Walls(WallNo).MyWall.UseRT_Wall Then

                If myResults.Walls(WallNo).TieRods.Type = BinaryResources.GetInt(25) Then
                    For i = BinaryResources.GetInt(1) To Last_Stage


                        For k = BinaryResources.GetInt(1) To MyStageAnalysis.RES.EL.GetUpperBound(BinaryResources.GetInt(1))
                            MyStageAnalysis.RES.StressCheck(k, i) = BinaryResources.GetDouble(8)
                            MyStageAnalysis.RES.StressCheckM(k, i) = BinaryResources.GetDouble(8)
                            MyStageAnalysis.RES.StressCheckV(k, i) = BinaryResources.GetDouble(8)
                        Next
                        MyStageAnalysis.RES.MaxReservePerLevel(i) = BinaryResources.GetDouble(8)

                        MyStageAnalysis.RES.MaxStressMPerLevel(i) = BinaryResources.GetDouble(8)
                        MyStageAnalysis.RES.MaxStressCheckPerLevel(i) = BinaryResources.GetDouble(8)


                    Next i
                    MyStageAnalysis.RES.PeakStressCheck = BinaryResources.GetDouble(8)
                    MyStageAnalysis.RES.PeakShearAll = BinaryResources.GetDouble(8)
                    MyStageAnalysis.RES.PeakReserveAll = BinaryResources.GetDouble(8)

                    myResults.Walls(WallNo).Settings.RES.PeakReserveAll = BinaryResources.GetDouble(8)
                End If
            Else

                ' A WallType of GetInt(3) runs the secant-pile arching check only without
                ' reinforcement, GetInt(16) always runs the SPTC check, and other types run
                ' neither.
                Select Case RT_Wall.WallType
                    Case BinaryResources.GetInt(3)
                        If Not RT_Wall.UseReinforcement Then
                            WallDesign.SecantPile_Wall_CheckArching(RT_Wall, myResults, MyStageAnalysis, MSGUpdate, StageComment, WallNo)
                        End If

                    Case BinaryResources.GetInt(16)
                        WallDesign.SPTC_Wall_CheckArching(RT_Wall, myResults, MyStageAnalysis, MSGUpdate, StageComment, WallNo)
                End Select

            End If


            'X-Z ΔΙΑΣΤΑΣΕΙΣ ΦΟΡΤΙΑ ΤΟΥ ΤΟΙΧΟΥ
            If MyStageAnalysis.RES.Is3D Then
                For i = BinaryResources.GetInt(1) To Last_Stage
                    For k = BinaryResources.GetInt(1) To MyStageAnalysis.RES.Nd()

                        If MyStageAnalysis.RES.MaxDisplacementPerLevel(i) < MyStageAnalysis.RES.Displacement(k, i) Then MyStageAnalysis.RES.MaxDisplacementPerLevel(i) = MyStageAnalysis.RES.Displacement(k, i)

                        If MyStageAnalysis.RES.MinDisplacementPerLevel(i) > MyStageAnalysis.RES.Displacement(k, i) Then MyStageAnalysis.RES.MinDisplacementPerLevel(i) = MyStageAnalysis.RES.Displacement(k, i)

                        MyStageAnalysis.RES.MaxShearDisplayPerLevel(i) = Math.Max(MyStageAnalysis.RES.ShearI(k, i), MyStageAnalysis.RES.MaxShearDisplayPerLevel(i))


                        MyStageAnalysis.RES.MaxShearDisplayPerLevel(i) = Math.Max(MyStageAnalysis.RES.ShearJ(k, i), MyStageAnalysis.RES.MaxShearDisplayPerLevel(i))


                        MyStageAnalysis.RES.MinShearDisplayPerLevel(i) = Math.Min(MyStageAnalysis.RES.ShearI(k, i), MyStageAnalysis.RES.MinShearDisplayPerLevel(i))

                        MyStageAnalysis.RES.MinShearDisplayPerLevel(i) = Math.Min(MyStageAnalysis.RES.ShearJ(k, i), MyStageAnalysis.RES.MinShearDisplayPerLevel(i))
                    Next
                Next
            End If


            ' Overall shear ratio peak and its location. A tie selects the StageMinV and NodeMinV
            ' location.
            MyStageAnalysis.RES.PeakReserveAll = Math.Max(Math.Abs(MaxRatioV), Math.Abs(MinRatioV))

            If Math.Abs(MinRatioV) < Math.Abs(MaxRatioV) Then
                MyStageAnalysis.RES.MaxReserveColumn = StageMaxV
                MyStageAnalysis.RES.ReservePeakRow = NodeMaxV
            Else
                MyStageAnalysis.RES.MaxReserveColumn = StageMinV
                MyStageAnalysis.RES.ReservePeakRow = NodeMinV
            End If

            ' These tests read the last computed RtioVj and RtioV rather than the maxima. When
            ' they match the constant, the reserve from the last node visited is reported.
            If RtioVj = BinaryResources.GetDouble(8) Then
                MinV_At_MinRatioV = WALLVJd

            End If
            If RtioV = BinaryResources.GetDouble(8) Then
                MaxV_At_MaxRatioV = WALLVId

            End If
            MyStageAnalysis.RES.PeakReserveRatioPositive = MaxV_At_MaxRatioV
            MyStageAnalysis.RES.PeakReserveRatioNegative = MinV_At_MinRatioV

            MSGUpdate?.WriteMSG(TextDecoder.Decode("", 58646) & MyStageAnalysis.RES.PeakReserveRatioPositive)
            MSGUpdate?.WriteMSG(TextDecoder.Decode("", 59500) & MyStageAnalysis.RES.PeakReserveRatioNegative)
            '=================================================
            myResults.MaxDemand = Math.Max(myResults.MaxDemand, MyStageAnalysis.RES.PeakShearAll)
            MSGUpdate?.WriteMSG(TextDecoder.Decode("", 60974) & myResults.MaxDemand & TextDecoder.Decode("", 61655))
            '=================================================

        End Sub

    End Class

End Module
