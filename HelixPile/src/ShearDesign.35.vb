Partial Module ShearDesign
    Partial Public Class ShearCalculator
        ''' <summary>
        ''' Works out, for the joint at jointIndex, the largest omega over all load combinations for
        ''' the columns that start there (maxTopMoment) and for those that end there
        ''' (maxBottomMoment), and returns both through ByRef. It runs three passes. Beams whose
        ''' Grade matches a Number in the joint's PrimaryBars give rounded resisting moments and
        ''' plan angles. Columns whose Grade matches a Number in SecondaryBars give end actions and
        ''' design strengths. Calc_MSDy_for_each_column then combines these, and a last pass over
        ''' the same columns calls Calculate_omega_for_top_and_bot_all_combinations and keeps the
        ''' maxima.
        ''' </summary>
        Public Sub Capacity_design_EC8_for_each_joint(ByRef jointIndex As Integer, ByRef maxTopMoment As Double, ByRef maxBottomMoment As Double, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef framesFound As Boolean, ByRef beamsFound As Boolean, ByRef concreteCode As ConcreteCodeDefaults.ConcreteCode, ByRef omegaOption As Boolean, ByRef resistanceOption As Boolean, ByRef report As FormulaFormatting.FractionBuilder)
            Dim beamIdx, lastBeam, comboIdx, nodeBeamIdx, lastNodeBeam, frameIdx, lastFrame, nodeFrameIdx, lastNodeFrame As Integer
            Dim omegaTop(), omegaBot() As Double
            Dim fcdTop, fyTop, fcTop, fydTop, fcdBot, fyBot, fcBot, fydBot, nEnd, nStart As Double
            Dim mrdTop(), mrdBot(), beamAngles(), mxxStart(), mxxEnd(), myyStart(), myyEnd() As Double
            ' The value -1 means no beam has been stored yet. Each matched beam advances it, and
            ' mrdTop, mrdBot and beamAngles are regrown together, so entry k of all three belongs
            ' to the same beam.
            Dim lastStored As Integer = -1
            ' Both flags are set before any check. They are cleared below when the joint has no
            ' beam list (beamsFound) or no column list (framesFound), and the caller reads them
            ' back through ByRef.
            framesFound = BinaryResources.GetInt(1)
            beamsFound = BinaryResources.GetInt(1)
            ' Report lines inside IsActive blocks are optional detail; the per-column summary
            ' lines further down are written whatever IsActive holds.
            If ShearDesign.IsActive Then
                report.Formulas.Add(TextDecoder.Decode("", 59002))
                report.Formulas.Add(TextDecoder.Decode("", 61830) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2950)) & jointIndex & TextDecoder.Decode("", 58488))
                report.Formulas.Add(TextDecoder.Decode("", 59002))
            End If
            ' lastBeam bounds the outer loop over every beam in SectionModule.BarSizes, while the
            ' inner loop walks only the joint's own list.
            lastBeam = SectionModule.BarSizes.GetUpperBound(BinaryResources.GetInt(1))
            ' Without a beam list nothing else runs: no column is read, and maxTopMoment and
            ' maxBottomMoment keep whatever the caller passed in. In Calculate_Frame_EC8 that is
            ' the same seed it later uses as its threshold.
            If SectionModule.ConcreteGrades(jointIndex).PrimaryBars Is Nothing Then
                If ShearDesign.IsActive Then
                    report.Formulas.Add(TextDecoder.Decode("", 61830) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2951)) & TextDecoder.Decode("", 58488))
                End If
                beamsFound = BinaryResources.GetInt(0)
            Else
                lastNodeBeam = SectionModule.ConcreteGrades(jointIndex).PrimaryBars.GetUpperBound(BinaryResources.GetInt(1))
                lastFrame = SectionModule.BarSizesMetric.GetUpperBound(BinaryResources.GetInt(1))
                ' A joint with beams but no column list leaves before any beam moment is computed,
                ' so the two maxima again come back unchanged.
                If SectionModule.ConcreteGrades(jointIndex).SecondaryBars Is Nothing Then
                    If ShearDesign.IsActive Then
                        report.Formulas.Add(TextDecoder.Decode("", 61830) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2886)) & TextDecoder.Decode("", 58488))
                    End If
                    framesFound = BinaryResources.GetInt(0)
                    Exit Sub
                Else
                    lastNodeFrame = SectionModule.ConcreteGrades(jointIndex).SecondaryBars.GetUpperBound(BinaryResources.GetInt(1))
                End If
                ' Every beam is compared with every Number in the joint's list, so a beam matched
                ' by two list entries is stored twice and both copies reach
                ' Calc_MSDy_for_each_column.
                For beamIdx = BinaryResources.GetInt(1) To lastBeam
                    For nodeBeamIdx = BinaryResources.GetInt(1) To lastNodeBeam
                        If SectionModule.ConcreteGrades(jointIndex).PrimaryBars(nodeBeamIdx).Number = SectionModule.BarSizes(beamIdx).Grade Then
                            ' The slot index is advanced first and the arrays are then resized
                            ' around it with ReDim Preserve, which keeps the values of earlier
                            ' beams.
                            lastStored += BinaryResources.GetInt(0)
                            'store the angles of each top or bot beam
                            ReDim Preserve mrdBot(lastStored + BinaryResources.GetInt(0) - 1)
                            ReDim Preserve mrdTop(lastStored + BinaryResources.GetInt(0) - 1)
                            ReDim Preserve beamAngles(lastStored + BinaryResources.GetInt(0) - 1)
                            ' The beam, the joint and resistanceOption go to
                            ' Calc_MRDtop_MRDbot_for_each_beam together with this beam's two
                            ' slots, and the values left in those slots are then rounded before
                            ' they are reported and used.
                            Calc_MRDtop_MRDbot_for_each_beam(SectionModule.BarSizes(beamIdx), jointIndex, mrdTop(lastStored), mrdBot(lastStored), resistanceOption)
                            mrdTop(lastStored) = Math.Round(mrdTop(lastStored), BinaryResources.GetInt(2))
                            mrdBot(lastStored) = Math.Round(mrdBot(lastStored), BinaryResources.GetInt(2))
                            ' The plan angle from the beam's start node to its end node uses X and
                            ' Y only. It is kept at the same index as the beam's moments, so the
                            ' later per-column calls can pair each moment with its direction.
                            beamAngles(lastStored) = GeometryHelpers.FindAnglefromX(SectionModule.BarSizes(beamIdx).StartNode.X, SectionModule.BarSizes(beamIdx).StartNode.Y, SectionModule.BarSizes(beamIdx).EndNode.X, SectionModule.BarSizes(beamIdx).EndNode.Y)
                            If ShearDesign.IsActive Then
                                report.Formulas.Add(TextDecoder.Decode("", 61830) & SectionModule.BarSizes(beamIdx).Label & " (Up/Down beam")
                                report.Formulas.Add("MRdtop= " & mrdTop(lastStored) & " MDtop (Nm)=  " & projectInfo.Packaging & TextDecoder.Decode("", 58488))
                                report.Formulas.Add("MRdbot= " & mrdBot(lastStored) & " MDtop (Nm)=  " & projectInfo.Packaging & TextDecoder.Decode("", 58488))
                            End If
                        End If
                    Next
                Next
                ' ReDim without Preserve gives zero-filled arrays, so any slot the column pass
                ' leaves unwritten reaches Calc_MSDy_for_each_column as zero.
                ReDim mxxStart(BinaryResources.GetInt(IndexSixteen) - 1)
                ReDim mxxEnd(BinaryResources.GetInt(IndexSixteen) - 1)
                ReDim myyStart(BinaryResources.GetInt(IndexSixteen) - 1)
                ReDim myyEnd(BinaryResources.GetInt(IndexSixteen) - 1)
                ' Columns are picked the same way as beams, by matching Grade against the joint's
                ' SecondaryBars Numbers. A column whose Node_index1 is this joint supplies the
                ' start-side actions and top strengths, and one whose Node_index2 is this joint
                ' supplies the end-side ones. A column with neither node here is ignored.
                For frameIdx = BinaryResources.GetInt(1) To lastFrame
                    For nodeFrameIdx = BinaryResources.GetInt(1) To lastNodeFrame
                        If SectionModule.ConcreteGrades(jointIndex).SecondaryBars(nodeFrameIdx).Number = SectionModule.BarSizesMetric(frameIdx).Grade Then
                            ' Only one slot of each action array is written here. When two listed
                            ' columns start at this joint, or two end at it, the later one in
                            ' BarSizesMetric order overwrites the earlier.
                            If SectionModule.BarSizesMetric(frameIdx).Node_index1 = jointIndex Then
                                nStart = SectionModule.BarSizesMetric(frameIdx).TopLoads(BinaryResources.GetInt(1)).N
                                'find action for each combination on top joint and store it in the proper order
                                mxxStart(BinaryResources.GetInt(1)) = SectionModule.BarSizesMetric(frameIdx).TopLoads(BinaryResources.GetInt(1)).Mxx
                                myyStart(BinaryResources.GetInt(1)) = SectionModule.BarSizesMetric(frameIdx).TopLoads(BinaryResources.GetInt(1)).Myy
                                ' The design yield strength comes from Return_Fyd with the code's
                                ' steel factor gSteel, and the design concrete strength from
                                ' Return_Fcd with gConc, TensionStrength and ShearLimit. The
                                ' characteristic fc and fy are kept alongside because the omega
                                ' routine takes all four.
                                fydTop = Return_Fyd(concreteCode, SectionModule.BarSizesMetric(frameIdx).ConcreteSections(BinaryResources.GetInt(1)), concreteCode.gSteel, projectInfo)
                                fcTop = SectionModule.BarSizesMetric(frameIdx).ConcreteSections(BinaryResources.GetInt(1)).ConcreteStrength
                                fyTop = SectionModule.BarSizesMetric(frameIdx).ConcreteSections(BinaryResources.GetInt(1)).SteelYieldStrength
                                fcdTop = Return_Fcd(SectionModule.BarSizesMetric(frameIdx).ConcreteSections(BinaryResources.GetInt(1)), concreteCode.gConc, concreteCode.TensionStrength, concreteCode.ShearLimit)
                            ElseIf SectionModule.BarSizesMetric(frameIdx).Node_index2 = jointIndex Then
                                nEnd = SectionModule.BarSizesMetric(frameIdx).TopLoads(BinaryResources.GetInt(0)).N
                                mxxEnd(BinaryResources.GetInt(1)) = SectionModule.BarSizesMetric(frameIdx).TopLoads(BinaryResources.GetInt(0)).Mxx
                                myyEnd(BinaryResources.GetInt(1)) = SectionModule.BarSizesMetric(frameIdx).TopLoads(BinaryResources.GetInt(0)).Myy
                                fydBot = Return_Fyd(concreteCode, SectionModule.BarSizesMetric(frameIdx).ConcreteSections(BinaryResources.GetInt(1)), concreteCode.gSteel, projectInfo)
                                fcBot = SectionModule.BarSizesMetric(frameIdx).ConcreteSections(BinaryResources.GetInt(1)).ConcreteStrength
                                fyBot = SectionModule.BarSizesMetric(frameIdx).ConcreteSections(BinaryResources.GetInt(1)).SteelYieldStrength
                                fcdBot = Return_Fcd(SectionModule.BarSizesMetric(frameIdx).ConcreteSections(BinaryResources.GetInt(1)), concreteCode.gConc, concreteCode.TensionStrength, concreteCode.ShearLimit)
                            End If
                        End If
                    Next
                Next
                ' These calls come only after both passes, so nStart, nEnd and every action slot
                ' passed in are final. Each call pairs one start/end slot with either the top or
                ' the bottom resisting moments of all stored beams plus their angles, and its last
                ' argument takes one of two BinaryResources.GetInt values.
                Calc_MSDy_for_each_column(nEnd, nStart, mxxStart(BinaryResources.GetInt(0)), mxxEnd(BinaryResources.GetInt(0)), mrdTop, beamAngles, BinaryResources.GetInt(0))
                Calc_MSDy_for_each_column(nEnd, nStart, myyStart(BinaryResources.GetInt(0)), myyEnd(BinaryResources.GetInt(0)), mrdTop, beamAngles, BinaryResources.GetInt(1))
                Calc_MSDy_for_each_column(nEnd, nStart, mxxStart(BinaryResources.GetInt(3)), mxxEnd(BinaryResources.GetInt(3)), mrdBot, beamAngles, BinaryResources.GetInt(0))
                Calc_MSDy_for_each_column(nEnd, nStart, myyStart(BinaryResources.GetInt(3)), myyEnd(BinaryResources.GetInt(3)), mrdBot, beamAngles, BinaryResources.GetInt(1))
                Calc_MSDy_for_each_column(nEnd, nStart, myyStart(BinaryResources.GetInt(2)), myyEnd(BinaryResources.GetInt(2)), mrdTop, beamAngles, BinaryResources.GetInt(0))
                Calc_MSDy_for_each_column(nEnd, nStart, mxxStart(BinaryResources.GetInt(2)), mxxEnd(BinaryResources.GetInt(2)), mrdBot, beamAngles, BinaryResources.GetInt(1))
                Calc_MSDy_for_each_column(nEnd, nStart, myyStart(BinaryResources.GetInt(IndexFifteen)), myyEnd(BinaryResources.GetInt(IndexFifteen)), mrdBot, beamAngles, BinaryResources.GetInt(0))
                Calc_MSDy_for_each_column(nEnd, nStart, mxxStart(BinaryResources.GetInt(IndexFifteen)), mxxEnd(BinaryResources.GetInt(IndexFifteen)), mrdBot, beamAngles, BinaryResources.GetInt(1))
                'Calculate MXdtop and MXdbot from each frame only for "real" tops and bots

                ReDim omegaBot(BinaryResources.GetInt(IndexSixteen) - 1) : ReDim omegaTop(BinaryResources.GetInt(IndexSixteen) - 1)
                ' Both maxima start from the same seed, and Math.Max only ever raises them. A
                ' result still equal to the seed therefore tells the caller that no combination
                ' exceeded it, and Calculate_Frame_EC8 tests exactly that before designing the top
                ' column.
                maxTopMoment = BinaryResources.GetDouble(3) : maxBottomMoment = BinaryResources.GetDouble(3)
                ' This third pass goes over the same matched columns. The column starting here
                ' fills omegaTop from the start-side actions, and the one ending here fills
                ' omegaBot from the end-side actions.
                For frameIdx = BinaryResources.GetInt(1) To lastFrame
                    For nodeFrameIdx = BinaryResources.GetInt(1) To lastNodeFrame
                        If SectionModule.ConcreteGrades(jointIndex).SecondaryBars(nodeFrameIdx).Number = SectionModule.BarSizesMetric(frameIdx).Grade Then
                            If SectionModule.BarSizesMetric(frameIdx).Node_index1 = jointIndex Then
                                ' The number of combinations comes from the upper bound of
                                ' omegaTop, which the ReDim above fixes, not from what
                                ' Calculate_omega_for_top_and_bot_all_combinations writes into it.
                                Dim lastTopCombo As Integer = omegaTop.GetUpperBound(BinaryResources.GetInt(1))
                                If ShearDesign.IsActive Then
                                    report.Formulas.Add(TextDecoder.Decode("", 59002))
                                    report.Formulas.Add(TextDecoder.Decode("", 61830) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2952)) & SectionModule.BarSizesMetric(frameIdx).Label & TextDecoder.Decode("", 58488))
                                    report.Formulas.Add(TextDecoder.Decode("", 59002))
                                End If
                                'Subroutine for Up beams starting from here
                                Calculate_omega_for_top_and_bot_all_combinations(SectionModule.BarSizesMetric(frameIdx).ConcreteSections(BinaryResources.GetInt(1)), omegaTop, mxxStart, myyStart, nEnd, omegaOption, fydTop, fcTop, fyTop, fcdTop, report, SectionModule.BarSizesMetric(frameIdx).LayoutType, projectInfo)
                                ' Each combination in omegaTop is reported when IsActive holds and
                                ' is folded into maxTopMoment. The maximum is not reset per
                                ' column, so with several columns starting at this joint it covers
                                ' all of them.
                                For comboIdx = BinaryResources.GetInt(1) To lastTopCombo
                                    'Use next for correcting..debugging
                                    If ShearDesign.IsActive Then
                                        ' Only combination indices 0 to 4 get a heading line;
                                        ' higher indices still get the value line below.
                                        Select Case comboIdx
                                            Case 0 : report.Formulas.Add(TextDecoder.Decode("", 61830) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2953)) & TextDecoder.Decode("", 58488))
                                            Case 1 : report.Formulas.Add(TextDecoder.Decode("", 61830) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2954)) & TextDecoder.Decode("", 61231))
                                            Case 2 : report.Formulas.Add(TextDecoder.Decode("", 61830) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2954)) & TextDecoder.Decode("", 60872))
                                            Case 3 : report.Formulas.Add(TextDecoder.Decode("", 61830) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2955)) & TextDecoder.Decode("", 61231))
                                            Case 4 : report.Formulas.Add(TextDecoder.Decode("", 61830) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2955)) & TextDecoder.Decode("", 60872))
                                        End Select
                                        ' Rounding here affects only the printed text; the maximum
                                        ' on the next line uses the unrounded omega.
                                        report.Formulas.Add(TextDecoder.Decode("", 57676) & myyStart(comboIdx) & TextDecoder.Decode("", 63691) & mxxStart(comboIdx) & TextDecoder.Decode("", 63077) & nEnd & TextDecoder.Decode("", 60535) & Math.Round(omegaTop(comboIdx), BinaryResources.GetInt(IndexFifteen)) & TextDecoder.Decode("", 58488))
                                    End If
                                    maxTopMoment = Math.Max(maxTopMoment, omegaTop(comboIdx))
                                Next
                                ' The running maximum is printed unrounded, and this line is added
                                ' even when IsActive is false.
                                report.Formulas.Add(TextDecoder.Decode("", 61830) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2956)) & maxTopMoment & TextDecoder.Decode("", 58488))
                                report.Formulas.Add(TextDecoder.Decode("", 59002))
                            ElseIf SectionModule.BarSizesMetric(frameIdx).Node_index2 = jointIndex Then
                                'Subroutine for Up beams eending here
                                Dim lastBotCombo As Integer = omegaBot.GetUpperBound(BinaryResources.GetInt(1))
                                If ShearDesign.IsActive Then
                                    report.Formulas.Add(TextDecoder.Decode("", 61830) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2952)) & SectionModule.BarSizesMetric(frameIdx).Label & TextDecoder.Decode("", 58488))
                                End If
                                'Subroutine for bot beams starting here
                                Calculate_omega_for_top_and_bot_all_combinations(SectionModule.BarSizesMetric(frameIdx).ConcreteSections(BinaryResources.GetInt(0)), omegaBot, mxxEnd, myyEnd, nStart, omegaOption, fydBot, fcBot, fyBot, fcdBot, report, BinaryResources.GetInt(0), projectInfo)
                                ' This mirrors the top loop: each combination is reported when
                                ' IsActive holds, and the largest omega across all columns ending
                                ' here is kept in maxBottomMoment.
                                For comboIdx = BinaryResources.GetInt(1) To lastBotCombo
                                    If ShearDesign.IsActive Then
                                        Select Case comboIdx
                                            Case 0 : report.Formulas.Add(TextDecoder.Decode("", 61830) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2953)) & TextDecoder.Decode("", 58488))
                                            Case 1 : report.Formulas.Add(TextDecoder.Decode("", 61830) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2954)) & TextDecoder.Decode("", 61231))
                                            Case 2 : report.Formulas.Add(TextDecoder.Decode("", 61830) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2954)) & TextDecoder.Decode("", 60872))
                                            Case 3 : report.Formulas.Add(TextDecoder.Decode("", 61830) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2955)) & TextDecoder.Decode("", 61231))
                                            Case 4 : report.Formulas.Add(TextDecoder.Decode("", 61830) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2955)) & TextDecoder.Decode("", 60872))
                                        End Select
                                        report.Formulas.Add(TextDecoder.Decode("", 57676) & myyEnd(comboIdx) & TextDecoder.Decode("", 63691) & mxxEnd(comboIdx) & TextDecoder.Decode("", 63077) & nEnd & TextDecoder.Decode("", 60535) & Math.Round(omegaBot(comboIdx), BinaryResources.GetInt(IndexFifteen)) & TextDecoder.Decode("", 58488))
                                    End If
                                    maxBottomMoment = Math.Max(maxBottomMoment, omegaBot(comboIdx))
                                Next
                                ' Unlike the top summary, the bottom summary prints the maximum
                                ' rounded. Like the top summary, it is written regardless of
                                ' IsActive.
                                report.Formulas.Add(TextDecoder.Decode("", 61830) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2956)) & Math.Round(maxBottomMoment, BinaryResources.GetInt(IndexFifteen)) & TextDecoder.Decode("", 58488))
                                report.Formulas.Add(TextDecoder.Decode("", 59002))
                                'Subroutine for bot beams ending here
                            End If
                        End If
                    Next
                Next
            End If
        End Sub
    End Class
End Module
