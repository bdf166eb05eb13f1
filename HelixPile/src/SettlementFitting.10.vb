Partial Module SettlementFitting

    Partial Public Class SettlementFitness

        ''' <summary>
        ''' Scores one capping/plunging case and returns a FitnessResult. It builds weighted steps:
        ''' plateau steps if any, then a plunging step, then a toe step. Each step is scored by how
        ''' far the uls curve's value at the step's Minimum departs from its Maximum. It then folds
        ''' the weighted sum and a stiffness ratio into fit.Low and writes a running trace to the
        ''' console.
        ''' </summary>
        Private Shared Function CalculatePlungingFitnessWithPlateau(ByVal sls As List(Of GraphDrawing2.DataPoint), ByVal uls As List(Of GraphDrawing2.DataPoint), ByVal pile As PlateauResult, ByVal Quls As Double, ByVal Qsls As Double, ByVal plateauSteps As List(Of Double), Optional ByVal cappingAssumeRigidPercent As Double = 0.2, Optional ByVal cappingRigid As Boolean = True) As FitnessResult

            Dim fit As New FitnessResult()
            fit.IsCompleted = BinaryResources.GetInt(0) <> 0
            fit.Items = New List(Of PlateEntry)

            Console.WriteLine("")
            Console.WriteLine("> FEM Displacement")
            Console.WriteLine(String.Format("Capping Assume Rigid Percent {0}", cappingAssumeRigidPercent))
            Console.WriteLine(String.Format("Apply plunging at the rigid capping {0}", cappingRigid))
            Console.WriteLine(String.Format("Plunging loading {0}", Quls))
            Console.WriteLine(String.Format("Pile Resistance {0}", pile.Resistance))

            ' fff holds the steps in insertion order: plateau steps first, then plunging, then
            ' toe. The positional reads that fill Variance, Mean and High depend on this order, so
            ' inserting a step elsewhere changes which Spread lands in each field.
            Dim fff As New List(Of PlateEntry)

            Dim elementcount As Integer = BinaryResources.GetInt(0)

            ' When plateauSteps is Nothing or too short, no plateau entries are made and only the
            ' plunging and toe steps follow.
            If plateauSteps IsNot Nothing AndAlso plateauSteps.Count > BinaryResources.GetInt(1) Then
                Console.WriteLine("")
                Console.WriteLine("> Plateau Step (before yield)")
                For Each v As Double In plateauSteps
                    ' Only steps shallower than pile.Depth are considered; deeper ones are logged
                    ' and dropped.
                    If v < pile.Depth Then
                        Dim sd As Double = InterpolateLoadAtSettlement(sls, v)
                        ' The step's value read from the sls curve must pass this threshold, so
                        ' steps where that curve gives nothing usable never become entries.
                        If sd > BinaryResources.GetDouble(8) Then
                            fff.Add(New PlateEntry() With {.Minimum = v, .Maximum = sd, .Total = BinaryResources.GetDouble(9), .Description = String.Format("Plateau Step<{0}", v)})
                            Console.WriteLine(String.Format("Plateau Step[{0}] Qsls {1}", v, sd))

                            elementcount += BinaryResources.GetInt(0)
                        End If
                    Else

                        Console.WriteLine(String.Format("Plateau Step[{0}] > plunging load {1}", v, pile.Depth))

                    End If
                Next
            End If

            'Add Plunger
            fff.Add(New PlateEntry() With {.Minimum = pile.Depth, .Maximum = pile.Resistance, .Total = BinaryResources.GetDouble(11), .Description = "Plunging"})
            ' The plunging and toe entries are appended unconditionally, so fff always holds at
            ' least two entries and the toe step is always last.
            Console.WriteLine(String.Format("Plunging Step Pile Diameter {0} UlsToeQapreload {1}", pile.Depth, pile.Resistance))
            'Add Pile
            fff.Add(New PlateEntry() With {.Minimum = Quls, .Maximum = pile.Resistance, .Total = BinaryResources.GetDouble(101), .Description = "Toe Step"})
            Console.WriteLine(String.Format("Pile Step Pile Diameter {0} Reach Ultimate Resistance {1}", Quls, pile.Resistance))

            ' Dividing each Total by the sum turns the raw Totals into weights that add up to one.
            ' For example, Totals 2, 3 and 5 sum to 10 and become 0.2, 0.3 and 0.5. A zero sum
            ' gives NaN or infinite weights under Double division.
            Dim totalDisp As Double = fff.Sum(Function(item) item.Total)

            For Each entry As PlateEntry In fff
                entry.Total /= totalDisp
            Next

            Console.WriteLine("")
            Console.WriteLine(TextDecoder.Decode("", 60452))
            For Each entry As PlateEntry In fff
                Console.WriteLine(String.Format(TextDecoder.Decode("", 61974), entry.Description, entry.Minimum, entry.Total))
            Next

            Console.WriteLine("")
            Console.WriteLine(" > Plate Displacement")
            Dim NearlyFullDeflection As Double = BinaryResources.GetDouble(8)
            Dim maxSettlement As Double = BinaryResources.GetDouble(8)
            For Each eeString As PlateEntry In fff

                ' Average is filled for every entry, including those the next check skips, so
                ' every item in fit.Items carries it.
                eeString.Average = InterpolateLoadAtSettlement(uls, eeString.Minimum)
                If eeString.Maximum > BinaryResources.GetDouble(8) Then

                    Dim divisor As Double
                    ' With cappingRigid, every step's Spread is measured against the one common
                    ' pile.Resistance; otherwise each step is measured against its own Maximum.
                    ' For example, Average 120 and Maximum 100 give 20 / 200 = 0.1 when Resistance
                    ' is 200, but 20 / 100 = 0.2 when not rigid.
                    If cappingRigid Then
                        divisor = pile.Resistance
                    Else
                        divisor = eeString.Maximum
                    End If

                    eeString.Spread = (eeString.Average - eeString.Maximum) / divisor

                    ' NearlyFullDeflection is the weight-by-Spread sum over the entries that pass
                    ' the Maximum check. Skipped entries add nothing to it and nothing to
                    ' maxSettlement, which keeps the largest absolute Spread.
                    NearlyFullDeflection += eeString.Total * eeString.Spread

                    Console.WriteLine(String.Format("{0}", eeString.Description))
                    Console.WriteLine(String.Format("DeepFoundationEiE_ (m): {0}", eeString.Minimum))
                    Console.WriteLine(String.Format("Qsls(kN): {0}", eeString.Maximum))
                    Console.WriteLine(String.Format("Quls(kN): {0}", eeString.Average))
                    Console.WriteLine(String.Format("Quls - Qsls(kPa): {0}", divisor))
                    Console.WriteLine(String.Format("settlement({0}) x ssDfi_(kN) {1}", eeString.Spread, eeString.Total))
                    Console.WriteLine(String.Format("settlement (m): {0}", eeString.Total * eeString.Spread))
                    maxSettlement = Math.Max(maxSettlement, Math.Abs(eeString.Spread))
                End If

                ' Every entry is added to fit.Items, whether or not it was scored.
                fit.Items.Add(eeString)
            Next

            Console.WriteLine("")
            Console.WriteLine(String.Format("TotalDisp: {0}", NearlyFullDeflection))

            ' Variance, Mean and High each read Spread from a fixed position in fff behind a count
            ' guard, and fall back to a constant when the list is too short. Variance reads the
            ' last entry, which is the toe step.
            fit.Variance = If(fff.Count > BinaryResources.GetInt(1), fff.Last.Spread, BinaryResources.GetDouble(8))

            fit.Mean = If(fff.Count > BinaryResources.GetInt(0), fff(fff.Count - BinaryResources.GetInt(3)).Spread, BinaryResources.GetDouble(8))

            fit.High = If(fff.Count > BinaryResources.GetInt(3), fff(BinaryResources.GetInt(1)).Spread, BinaryResources.GetDouble(8))

            Dim PlateShrinkArea As Double = BinaryResources.GetDouble(8)
            ' rigidCapping starts from a constant and changes only inside the stiffness branch
            ' below.
            Dim rigidCapping As Boolean = BinaryResources.GetInt(1) <> 0

            ' The stiffness at Quls is compared with the stiffness at a load scaled from
            ' pile.Depth, and their ratio becomes fit.Median.
            Dim stiffnessAtPlunging As Double = CalculateLocalStiffness(uls, Quls)
            Dim stiffnessAtToe As Double = CalculateLocalStiffness(uls, pile.Depth * BinaryResources.GetDouble(17))

            Console.WriteLine("")
            Console.WriteLine(TextDecoder.Decode("", 59501))
            Console.WriteLine(String.Format(TextDecoder.Decode("", 60013), stiffnessAtToe))
            Console.WriteLine(String.Format(TextDecoder.Decode("", 57479), stiffnessAtPlunging))

            ' This guard avoids dividing by a near-zero toe stiffness. When it fails, Median takes
            ' the fallback value and PlateShrinkArea keeps its initial value.
            If Math.Abs(stiffnessAtToe) > BinaryResources.GetDouble(426) Then
                Dim ScaleX As Double = Math.Abs(stiffnessAtPlunging) / Math.Abs(stiffnessAtToe)
                fit.Median = ScaleX
                Console.WriteLine(String.Format(TextDecoder.Decode("", 58414), ScaleX))

                ' A ratio below the threshold marks the capping as not rigid. Otherwise
                ' PlateShrinkArea becomes the negated excess of ScaleX over that same threshold.
                If ScaleX < BinaryResources.GetDouble(82) Then
                    rigidCapping = BinaryResources.GetInt(0) <> 0
                    PlateShrinkArea = BinaryResources.GetDouble(8)
                    Console.WriteLine(String.Format("Shrink the Plate Area to {0} x Topped Area",
                                                    ScaleX * BinaryResources.GetDouble(88)))

                Else

                    rigidCapping = BinaryResources.GetInt(1) <> 0

                    PlateShrinkArea = -(ScaleX - BinaryResources.GetDouble(82))

                    Console.WriteLine(String.Format("Expand Plate Area to {0} x Topped Area",
                                                    ScaleX * BinaryResources.GetDouble(88)))
                    Console.WriteLine(String.Format("Scaled Contact Plate Area {0}", PlateShrinkArea))

                End If

            Else
                Console.WriteLine("No Soil Spring, or No Plate Contact")
                fit.Median = BinaryResources.GetDouble(8)

            End If

            ' fit.Low is a constant plus two terms. The first is NearlyFullDeflection weighted by
            ' the constant minus cappingAssumeRigidPercent. The second is PlateShrinkArea weighted
            ' by cappingAssumeRigidPercent. With the default 0.2 and a PlateShrinkArea of -0.5,
            ' the second term is 0.2 × -0.5 = -0.1.
            Dim QuAceilarea As Double = (BinaryResources.GetDouble(9) - cappingAssumeRigidPercent) * NearlyFullDeflection

            Dim PlateArea As Double = cappingAssumeRigidPercent * PlateShrinkArea

            fit.Low = BinaryResources.GetDouble(9) + QuAceilarea + PlateArea

            Console.WriteLine("")
            Console.WriteLine(TextDecoder.Decode("", 59774))
            Console.WriteLine("< Final Stiffness Evaluation>")
            Console.WriteLine(String.Format("Plate Settlement Area [{0} x {1}]={2}", NearlyFullDeflection, BinaryResources.GetDouble(9) - cappingAssumeRigidPercent, QuAceilarea))
            Console.WriteLine(String.Format("Plate Topped Area {0} x {1} = {2}", PlateShrinkArea, cappingAssumeRigidPercent, PlateArea))
            Console.WriteLine(String.Format("Total Area = {0} + {1} = {2}", QuAceilarea, PlateArea, fit.Low))
            Console.WriteLine("")
            ' The branches are tested in order and only the first match prints. The tolerance test
            ' therefore wins over the spring and plate messages, and the spring bounds win over
            ' the plate messages.
            If Math.Abs(fit.Low - BinaryResources.GetDouble(9)) < BinaryResources.GetDouble(456) Then
                Console.WriteLine("Satiefied: Accuracy <1KN/m D/f=1.0632")
            ElseIf fit.Low > BinaryResources.GetDouble(102) Then
                Console.WriteLine(String.Format("Increase Spring by {0}", (fit.Low - BinaryResources.GetDouble(9)) * BinaryResources.GetDouble(88)))
            ElseIf fit.Low < BinaryResources.GetDouble(247) Then
                Console.WriteLine(String.Format("Decrease Spring by {0}", (BinaryResources.GetDouble(9) - fit.Low) * BinaryResources.GetDouble(88)))
            ElseIf fit.Low > BinaryResources.GetDouble(9) Then
                Console.WriteLine(String.Format("Expand Plate by {0}", (fit.Low - BinaryResources.GetDouble(9)) * BinaryResources.GetDouble(88)))
            Else
                Console.WriteLine(String.Format("Shrink Plate by {0}", (BinaryResources.GetDouble(9) - fit.Low) * BinaryResources.GetDouble(88)))
            End If

            If Not rigidCapping Then
                Console.WriteLine("Not on rigid capping")
            End If
            ' IsValid2 depends only on the magnitude of Variance, which is the toe step's Spread
            ' when the count guard passed.
            fit.IsValid2 = Math.Abs(fit.Variance) < BinaryResources.GetDouble(1043)

            Console.WriteLine("")
            Console.WriteLine(String.Format("Plunging CheckParamterZero {0}", fit.Variance))
            Console.WriteLine(String.Format("Capping {0} ", If(fit.IsValid2, "No plunging is calculated", "Plunging Calculated")))

            Console.WriteLine(String.Format("Plunging Ratio  {0}", maxSettlement))
            Console.WriteLine(TextDecoder.Decode("", 59774))

            ' Label packs fit.Low, NearlyFullDeflection, the rigid flag and the entry count into
            ' semicolon-terminated name-value pairs, in that order.
            fit.Label = String.Format("QapreloadInvSq_(m) {0};", fit.Low) &
                        String.Format("CappingWeightInvSoilResp_(kN/m) {0};", NearlyFullDeflection) &
                        String.Format("CappingRigid {0};", If(rigidCapping, "Yes", "No")) &
                        String.Format("PairHardeningSoil_(KN) {0};", fff.Count)
            ' fit carries the per-step entries in Items alongside the summary fields, so callers
            ' get both the breakdown and the totals.
            Return fit
        End Function

    End Class

End Module
