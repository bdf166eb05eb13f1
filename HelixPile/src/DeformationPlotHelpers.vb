' Builds the result envelopes for a pile cap from the results already stored on each pile's
' element. CalculatePileCapSummary walks every stage index of the footing and every pile, folding
' peak values into a per-stage record in Stages and an overall record in Summary, then copies
' per-stage spring values from footing.PileSprings. It ends by calling the axial routine, which
' fills per-stage angle-weighted sums through the three-argument overload and then combines the
' active stages into footing.RES.Axial. Reset sizes RES and refills Groups and MyXML with one
' fresh entry per stage index.
Imports Microsoft.Office.Interop
Imports DeepEx

Partial Module DeformationPlotHelpers

    Partial Public Class PileCapResults

        Public RES() As MOD_HelicalPileResults.LateralPileStagePYresults
        Public Summary As PileResultCopier.PileMaxValues
        ''' <summary>
        ''' One record per stage index, indexed like footing.IsActive; CalculatePileCapSummary
        ''' replaces this array on each run.
        ''' </summary>
        Public Stages() As PileResultCopier.PileMaxValues
        Public Axial As New AxialCapacityTotals
        Public Groups As New List(Of PileRecord)
        Public MyXML As New List(Of FormulaFormatting.FractionBuilder)
        Public Loads As New List(Of LinearLoadModule.LinearLoad)
        Public WaveUpliftRunTime As New List(Of LinearLoadModule.LinearLoad)

        ''' <summary>
        ''' ReDim RES(stageCount) gives indices 0 through stageCount, and the loop adds the same
        ''' number of entries to Groups and MyXML so all three line up by stage index; for
        ''' stageCount = 2 each holds three entries. Loads is emptied but not refilled here.
        ''' </summary>
        Public Sub Reset(ByRef stageCount As Integer)
            ReDim RES(stageCount)
            Groups.Clear()
            Loads.Clear()
            MyXML.Clear()
            For i = 0 To stageCount
                Groups.Add(New PileRecord)
                MyXML.Add(New FormulaFormatting.FractionBuilder)
            Next
        End Sub

        Sub CalculatePileCapSummary(ByRef footing As FootingModule.Footing)

            ' These fields are zeroed first so the Math.Max folds in the loop start from zero for
            ' this run.
            Summary.MaxValue1 = 0.0#
            Summary.MaxValue2 = 0.0#
            Summary.MaxValue3 = 0.0#
            Summary.MaxValue4 = 0.0#

            Summary.Mmax = 0.0#
            Summary.Dxmax = 0.0#
            Summary.Dymax = 0.0#
            Summary.g = 0.0#
            Summary.h = 0.0#
            Summary.Vmax = 0.0#
            Summary.Mmax = 0.0#
            Summary.Dmax = 0.0#
            Summary.Pmax = 0.0#
            Summary.i = 0.0#

            ' The stage count comes from the upper bound of footing.IsActive, and ReDim without
            ' Preserve gives Stages a fresh array of LC + 1 entries, dropping the previous run's
            ' values.
            Dim LC As Integer = footing.IsActive.GetUpperBound(0)
            ReDim Me.Stages(LC)

            For i = 0 To LC
                ' For stage i every pile is folded in, so Stages(i) holds the envelope over the
                ' piles for that stage while Summary holds the envelope over all piles and all
                ' stages.
                For Each H In footing.Piles

                    Dim Val1, Val2 As Double
                    Dim Mom1, Mom2 As Double
                    Dim MomComb As Double
                    Dim Shear1, Shear2 As Double
                    Dim P1, P2 As Double
                    ' The two values this call leaves in Val1 and Val2 are folded by absolute
                    ' value, so with Val1 = -3.2 and Val2 = 1.5 a running Dxmax of 2.0 becomes
                    ' 3.2.
                    H.Element.ReturnMaxMinDX(i, Val1, Val2, H.Element.MyRes.StressPoints(i))
                    Summary.Dxmax = Math.Max(Summary.Dxmax, Math.Abs(Val1))
                    Summary.Dxmax = Math.Max(Summary.Dxmax, Math.Abs(Val2))
                    Me.Stages(i).Dxmax = Math.Max(Me.Stages(i).Dxmax, Math.Abs(Val1))
                    Me.Stages(i).Dxmax = Math.Max(Me.Stages(i).Dxmax, Math.Abs(Val2))
                    H.Element.ReturnMaxMinDy(i, Val1, Val2, H.Element.MyRes.StressPoints(i))
                    Summary.Dymax = Math.Max(Summary.Dymax, Math.Abs(Val1))
                    Summary.Dymax = Math.Max(Summary.Dymax, Math.Abs(Val2))
                    Me.Stages(i).Dymax = Math.Max(Me.Stages(i).Dymax, Math.Abs(Val1))
                    Me.Stages(i).Dymax = Math.Max(Me.Stages(i).Dymax, Math.Abs(Val2))
                    ' Moment calls with False feed MaxValue3 and MaxValue4, and the same calls
                    ' with True feed MaxValue5 and MaxValue6; the two groups are combined
                    ' separately after the loop into Mmax and MmaxCAP.
                    H.Element.ReturnMaxMinMomentXXbase(i, Mom1, Mom2, H.Element.MyRes.StressPoints(i), False)
                    Summary.MaxValue3 = Math.Max(Summary.MaxValue3, Math.Abs(Mom1))
                    Summary.MaxValue3 = Math.Max(Summary.MaxValue3, Math.Abs(Mom2))
                    Me.Stages(i).MaxValue3 = Math.Max(Me.Stages(i).MaxValue3, Math.Abs(Mom1))
                    Me.Stages(i).MaxValue3 = Math.Max(Me.Stages(i).MaxValue3, Math.Abs(Mom2))
                    ' MomComb is folded as given, without Math.Abs, so a negative combined value
                    ' never lifts Mmax above its zero start.
                    H.Element.ReturnMaxMomentXXComb(i, MomComb, H.Element.MyRes.StressPoints(i))
                    Summary.Mmax = Math.Max(Summary.Mmax, MomComb)
                    Me.Stages(i).Mmax = Math.Max(Me.Stages(i).Mmax, MomComb)
                    H.Element.ReturnMaxMinMomentYY(i, Mom1, Mom2, H.Element.MyRes.StressPoints(i), False)
                    Summary.MaxValue4 = Math.Max(Summary.MaxValue4, Math.Abs(Mom1))
                    Summary.MaxValue4 = Math.Max(Summary.MaxValue4, Math.Abs(Mom2))
                    Me.Stages(i).MaxValue4 = Math.Max(Me.Stages(i).MaxValue4, Math.Abs(Mom1))
                    Me.Stages(i).MaxValue4 = Math.Max(Me.Stages(i).MaxValue4, Math.Abs(Mom2))
                    H.Element.ReturnMaxMinMomentXXbase(i, Mom1, Mom2, H.Element.MyRes.StressPoints(i), True)
                    Summary.MaxValue5 = Math.Max(Summary.MaxValue5, Math.Abs(Mom1))
                    Summary.MaxValue5 = Math.Max(Summary.MaxValue5, Math.Abs(Mom2))
                    Me.Stages(i).MaxValue5 = Math.Max(Me.Stages(i).MaxValue5, Math.Abs(Mom1))
                    Me.Stages(i).MaxValue5 = Math.Max(Me.Stages(i).MaxValue5, Math.Abs(Mom2))
                    H.Element.ReturnMaxMinMomentYY(i, Mom1, Mom2, H.Element.MyRes.StressPoints(i), True)
                    Summary.MaxValue6 = Math.Max(Summary.MaxValue6, Math.Abs(Mom1))
                    Summary.MaxValue6 = Math.Max(Summary.MaxValue6, Math.Abs(Mom2))
                    Me.Stages(i).MaxValue6 = Math.Max(Me.Stages(i).MaxValue6, Math.Abs(Mom1))
                    Me.Stages(i).MaxValue6 = Math.Max(Me.Stages(i).MaxValue6, Math.Abs(Mom2))

                    ' The two shear envelopes are kept apart here and merged into Vmax only after
                    ' all stages are done.
                    H.Element.ReturnMaxMinShear(i, Shear1, Shear2, H.Element.MyRes.StressPoints(i), False)
                    Summary.MaxValue1 = Math.Max(Summary.MaxValue1, Math.Abs(Shear1))
                    Summary.MaxValue1 = Math.Max(Summary.MaxValue1, Math.Abs(Shear2))
                    Me.Stages(i).MaxValue1 = Math.Max(Me.Stages(i).MaxValue1, Math.Abs(Shear1))
                    Me.Stages(i).MaxValue1 = Math.Max(Me.Stages(i).MaxValue1, Math.Abs(Shear2))
                    H.Element.ReturnMaxMinShearYY(i, Shear1, Shear2, H.Element.MyRes.StressPoints(i))
                    Summary.MaxValue2 = Math.Max(Summary.MaxValue2, Math.Abs(Shear1))
                    Summary.MaxValue2 = Math.Max(Summary.MaxValue2, Math.Abs(Shear2))
                    Me.Stages(i).MaxValue2 = Math.Max(Me.Stages(i).MaxValue2, Math.Abs(Shear1))
                    Me.Stages(i).MaxValue2 = Math.Max(Me.Stages(i).MaxValue2, Math.Abs(Shear2))

                    ' Summary.Pmax takes the larger magnitude of P1 and P2, while the stage record
                    ' keeps signed values: with P1 = -40 and P2 = 25 the stage's Pmax gets 25 and
                    ' its i gets -40, and Summary.Pmax rises to 40 if it was lower.
                    H.Element.ReturnMaxMinP(i, P1, P2, H.Element.MyRes.StressPoints(i), False)
                    Summary.Pmax = Math.Max(Summary.Pmax, Math.Abs(P1))
                    Summary.Pmax = Math.Max(Summary.Pmax, Math.Abs(P2))
                    Me.Stages(i).Pmax = Math.Max(Me.Stages(i).Pmax, P2)
                    Me.Stages(i).i = Math.Min(Me.Stages(i).i, P1)
                    ' h and g keep the smallest and largest DZ of the first PYpileRES entry across
                    ' the stage's piles; Summary then takes the largest stage value of each seen
                    ' so far.
                    Me.Stages(i).h = Math.Min(Me.Stages(i).h, H.Element.MyRes.StressPoints(i).PYpileRES(0).DZ)
                    Me.Stages(i).g = Math.Max(Me.Stages(i).g, H.Element.MyRes.StressPoints(i).PYpileRES(0).DZ)
                    Summary.g = Math.Max(Summary.g, Me.Stages(i).g)
                    Summary.h = Math.Max(Summary.h, Me.Stages(i).h)

                Next

                ' Field names differ between the two records (AgMax goes to j, AgMin goes to l, and so
                ' on). Keep each pairing when editing either side.
                Me.Stages(i).j = footing.PileSprings(i).AgMax
                Me.Stages(i).l = footing.PileSprings(i).AgMin
                Me.Stages(i).k = footing.PileSprings(i).AkMax
                Me.Stages(i).m = footing.PileSprings(i).AkMin
                Me.Stages(i).p = footing.PileSprings(i).AiMax
                Me.Stages(i).MaxValue14 = footing.PileSprings(i).AiMin
                Me.Stages(i).q = footing.PileSprings(i).AjMax
                Me.Stages(i).MaxValue15 = footing.PileSprings(i).AjMin

                ' Like the values above, these are copied unchanged from footing.PileSprings(i),
                ' so PileSprings needs an entry for every index of IsActive.
                Me.Stages(i).MaxValue24 = footing.PileSprings(i).Dmax
                Me.Stages(i).MaxValue18 = footing.PileSprings(i).Dxmax
                Me.Stages(i).MaxValue19 = footing.PileSprings(i).DxMin
                Me.Stages(i).MaxValue20 = footing.PileSprings(i).Dymax
                Me.Stages(i).MaxValue21 = footing.PileSprings(i).DyMin

                Summary.Dmax = Math.Max(Summary.Dmax, Me.Stages(i).Dmax)

            Next

            ' After all stages the per-direction envelopes collapse into single values: Vmax from
            ' the two shears, Mmax from the combined and both axis moments, MmaxCAP from the
            ' True-flag moments, and Dmax from the two displacements.
            Summary.Vmax = Math.Max(Summary.MaxValue1, Summary.MaxValue2)
            Summary.Mmax = Math.Max(Summary.Mmax, Math.Max(Summary.MaxValue3, Summary.MaxValue4))
            Summary.MmaxCAP = Math.Max(Summary.MaxValue5, Summary.MaxValue6)
            Summary.Dmax = Math.Max(Summary.Dxmax, Summary.Dymax)
            Summary.Pmax = Math.Max(Summary.Pmax, 0.0#)

            ' The axial routine reads and writes footing.RES rather than Me, so it works on the
            ' Stages array sized above only when this instance is footing.RES.
            SetPileCapOverallAxialCapacity(footing)

        End Sub

        ''' <summary>
        ''' Clears the footing's axial totals, fills each stage's sums with the per-stage overload,
        ''' and then folds only the stages flagged in IsActive into footing.RES.Axial.
        ''' </summary>
        Public Sub SetPileCapOverallAxialCapacity(ByRef footing As FootingModule.Footing)

            footing.RES.Axial.MaxSlabStress = 0.0#
            footing.RES.Axial.MinSlabStress = 0.0#
            footing.RES.Axial.MaxDisplacementRatio = 0.0#
            footing.RES.Axial.MaxSlabLoad = 0.0#
            footing.RES.Axial.MinDisplacementRatio = 0.0#
            footing.RES.Axial.MinSlabLoad = 0.0#
            footing.RES.Axial.MaxHeight = 0.0#
            footing.RES.Axial.MinHeight = 0.0#
            footing.RES.Axial.MaxCapacity = 0.0#
            footing.RES.Axial.MinCapacity = 0.0#
            ' FirstRun starts False, so the first active stage seeds the totals; if no stage is
            ' active every total stays at zero.
            Dim FirstRun As Boolean

            For i = 0 To footing.IsActive.GetUpperBound(0)

                ' The per-stage sums are filled before the IsActive test, so inactive stages get
                ' their sums too even though they are left out of the totals.
                SetPileCapOverallAxialCapacity(footing, i, footing.RES)

                If footing.IsActive(i) = True Then

                    If FirstRun = False Then
                        FirstRun = True
                        footing.RES.Axial.MaxSlabStress = footing.RES.Stages(i).ac
                        footing.RES.Axial.MinSlabStress = footing.RES.Stages(i).ad
                        footing.RES.Axial.MaxDisplacementRatio = footing.RES.Stages(i).y
                        footing.RES.Axial.MaxSlabLoad = footing.RES.Stages(i).aa
                        footing.RES.Axial.MinDisplacementRatio = footing.RES.Stages(i).z
                        footing.RES.Axial.MinSlabLoad = footing.RES.Stages(i).ab
                        footing.RES.Axial.MaxHeight = footing.RES.Stages(i).ae
                        footing.RES.Axial.MinHeight = footing.RES.Stages(i).af
                        ' The capacity pair is seeded against zero, so a first ag of 5 gives
                        ' MaxCapacity 5 and MinCapacity 0, and a later active ag of -2 lowers
                        ' MinCapacity to -2 while MaxCapacity stays 5.
                        footing.RES.Axial.MaxCapacity = Math.Max(footing.RES.Stages(i).ag, 0.0#)
                        footing.RES.Axial.MinCapacity = Math.Min(footing.RES.Stages(i).ag, 0.0#)
                    End If

                    ' These totals fold with Math.Min, so each ends as the smallest per-stage sum
                    ' over the active stages; on the seeding stage each value is compared with
                    ' itself and stays unchanged.
                    footing.RES.Axial.MaxSlabStress = Math.Min(footing.RES.Axial.MaxSlabStress, footing.RES.Stages(i).ac)
                    footing.RES.Axial.MinSlabStress = Math.Min(footing.RES.Axial.MinSlabStress, footing.RES.Stages(i).ad)
                    footing.RES.Axial.MaxDisplacementRatio = Math.Min(footing.RES.Axial.MaxDisplacementRatio, footing.RES.Stages(i).y)
                    footing.RES.Axial.MaxSlabLoad = Math.Min(footing.RES.Axial.MaxSlabLoad, footing.RES.Stages(i).aa)
                    footing.RES.Axial.MinDisplacementRatio = Math.Min(footing.RES.Axial.MinDisplacementRatio, footing.RES.Stages(i).z)
                    footing.RES.Axial.MinSlabLoad = Math.Min(footing.RES.Axial.MinSlabLoad, footing.RES.Stages(i).ab)
                    footing.RES.Axial.MaxHeight = Math.Min(footing.RES.Axial.MaxHeight, footing.RES.Stages(i).ae)
                    footing.RES.Axial.MinHeight = Math.Min(footing.RES.Axial.MinHeight, footing.RES.Stages(i).af)
                    footing.RES.Axial.MaxCapacity = Math.Max(footing.RES.Axial.MaxCapacity, footing.RES.Stages(i).ag)
                    footing.RES.Axial.MinCapacity = Math.Min(footing.RES.Axial.MinCapacity, footing.RES.Stages(i).ag)

                End If

            Next

        End Sub

        ''' <summary>
        ''' Sums, for one stage, the axial values of every pile's element results, each weighted by
        ''' the sine of that pile's angle, into nine fields of results.Stages(stage).
        ''' </summary>
        Public Sub SetPileCapOverallAxialCapacity(ByRef footing As FootingModule.Footing, ByRef stage As Integer, ByRef results As PileCapResults)

            ' The fields are zeroed before the += loop so repeated calls for the same stage
            ' replace the sums instead of adding to them.
            results.Stages(stage).ac = 0.0#
            results.Stages(stage).ad = 0.0#
            results.Stages(stage).y = 0.0#
            results.Stages(stage).aa = 0.0#
            results.Stages(stage).z = 0.0#
            results.Stages(stage).ab = 0.0#
            results.Stages(stage).ae = 0.0#
            results.Stages(stage).af = 0.0#
            results.Stages(stage).ag = 0.0#

            For Each pile In footing.Piles

                Dim pAngle As Double = pile.Element.Angle()

                ' The angle is converted with ToRadians before Math.Sin; a pile at 90 contributes
                ' its full value and one at 30 contributes half, so a Pall of 100 adds 50 to ac.
                Dim xSin As Double = Math.Sin(GeometryHelpers.ToRadians(pAngle))

                results.Stages(stage).ac += pile.Element.MyRes.Pall(stage) * xSin
                results.Stages(stage).ad += pile.Element.MyRes.PallTension(stage) * xSin
                results.Stages(stage).y += pile.Element.MyRes.PallGEO(stage) * xSin
                results.Stages(stage).aa += pile.Element.MyRes.PallGEOtension(stage) * xSin
                results.Stages(stage).z += pile.Element.MyRes.PultGEO(stage) * xSin
                results.Stages(stage).ab += pile.Element.MyRes.PultGEOtension(stage) * xSin
                results.Stages(stage).ae += pile.Element.MyRes.Pult(stage) * xSin
                results.Stages(stage).af += pile.Element.MyRes.PultTension(stage) * xSin
                results.Stages(stage).ag += pile.Element.MyRes.Fx(stage) * xSin

            Next

        End Sub

    End Class

End Module
