' Post-processes the soil spring pressures stored in a WallAnalysis.WallSolver for one wall slope
' index, editing its spring arrays in place. xSoilSpringN picks the spring family: -1 for the
' active springs, a second code for the passive ones, and elsewhere 0 for both. Each node has an A
' and a B spring whose R value is the pressure, and writes to R are mirrored into n or q as a flag
' decides. Some routines scale or linearly redistribute a segment, or match the two sides of a
' node. AdjustPressuresOnWallEnhanced runs a smoothing chain that removes oscillations per soil
' layer, raises values below a floor, reduces inverse thrust near soft layers, and finally
' rescales so the integrated thrust returns to its value before smoothing.
Imports System.Math

Partial Module WallAnalysis2
    Partial Public Class AnalysisSettings

        ''' <summary>
        ''' Εφαρμόζει πολλαπλασιαστικό συντελεστή στις πιέσεις ενός τμήματος
        ''' </summary>
        Public Sub MultiplyPressuresByFactor(ByRef xWallSlope As Integer, ByRef xFac As Double, ByRef xSegTop As Integer, ByRef xSegBottom As Integer, ByRef RES As WallAnalysis.WallSolver, ByRef xSoilSpringN As Integer, ByRef xAfterWaterTable As Boolean)
            ' Scales in place, so calling it twice on a segment compounds the factor; a factor of
            ' 1.5 applied twice turns an R of 20 into 45.
            Dim n As Integer

            ' Whenever xSoilSpringN matches a case, R is scaled. After the water table the n array
            ' is scaled with it, above it the q array, the same split DistributeForcesOnSeg uses.
            If xAfterWaterTable = True Then
                ' -1 selects the active springs and the second case the passive springs; any other
                ' code leaves RES untouched.
                Select Case xSoilSpringN
                    Case -1
                        ' The B loop stops one resource offset before xSegBottom and the A loop
                        ' starts the same offset after xSegTop. B springs are therefore scaled
                        ' from the upper end of the range and A springs toward the lower end.
                        For n = xSegTop To xSegBottom - BinaryResources.GetInt(0)
                            RES.ActiveSpringsB(n).R(xWallSlope) = RES.ActiveSpringsB(n).R(xWallSlope) * xFac
                            RES.ActiveSpringsB(n).n(xWallSlope) = RES.ActiveSpringsB(n).n(xWallSlope) * xFac
                        Next

                        For n = xSegTop + BinaryResources.GetInt(0) To xSegBottom
                            RES.ActiveSpringsA(n).R(xWallSlope) = RES.ActiveSpringsA(n).R(xWallSlope) * xFac
                            RES.ActiveSpringsA(n).n(xWallSlope) = RES.ActiveSpringsA(n).n(xWallSlope) * xFac
                        Next
                    Case BinaryResources.GetInt(0)
                        For n = xSegTop To xSegBottom - BinaryResources.GetInt(0)
                            RES.PassiveSpringsB(n).R(xWallSlope) = RES.PassiveSpringsB(n).R(xWallSlope) * xFac
                            RES.PassiveSpringsB(n).n(xWallSlope) = RES.PassiveSpringsB(n).n(xWallSlope) * xFac
                        Next

                        For n = xSegTop + BinaryResources.GetInt(0) To xSegBottom
                            RES.PassiveSpringsA(n).R(xWallSlope) = RES.PassiveSpringsA(n).R(xWallSlope) * xFac
                            RES.PassiveSpringsA(n).n(xWallSlope) = RES.PassiveSpringsA(n).n(xWallSlope) * xFac
                        Next
                End Select
            Else
                ' Same loops as above, but q rather than n follows R.
                Select Case xSoilSpringN
                    Case -1
                        For n = xSegTop To xSegBottom - BinaryResources.GetInt(0)
                            RES.ActiveSpringsB(n).R(xWallSlope) = RES.ActiveSpringsB(n).R(xWallSlope) * xFac
                            RES.ActiveSpringsB(n).q(xWallSlope) = RES.ActiveSpringsB(n).q(xWallSlope) * xFac
                        Next

                        For n = xSegTop + BinaryResources.GetInt(0) To xSegBottom
                            RES.ActiveSpringsA(n).R(xWallSlope) = RES.ActiveSpringsA(n).R(xWallSlope) * xFac
                            RES.ActiveSpringsA(n).q(xWallSlope) = RES.ActiveSpringsA(n).q(xWallSlope) * xFac
                        Next
                    Case BinaryResources.GetInt(0)
                        For n = xSegTop To xSegBottom - BinaryResources.GetInt(0)
                            RES.PassiveSpringsB(n).R(xWallSlope) = RES.PassiveSpringsB(n).R(xWallSlope) * xFac
                            RES.PassiveSpringsB(n).q(xWallSlope) = RES.PassiveSpringsB(n).q(xWallSlope) * xFac
                        Next

                        For n = xSegTop + BinaryResources.GetInt(0) To xSegBottom
                            RES.PassiveSpringsA(n).R(xWallSlope) = RES.PassiveSpringsA(n).R(xWallSlope) * xFac
                            RES.PassiveSpringsA(n).q(xWallSlope) = RES.PassiveSpringsA(n).q(xWallSlope) * xFac
                        Next
                End Select
            End If
        End Sub

        ''' <summary>
        ''' Κατανέμει νέα δύναμη σε ένα τμήμα αναλογικά με τις τάσεις στα άκρα του
        ''' </summary>
        Private Sub AdjustPressuresOnSegmentBySVE(ByRef xWallSlope As Integer, ByRef xFSnew As Double, ByRef xSegTop As Integer, ByRef xSegBottom As Integer, ByRef RES As WallAnalysis.WallSolver, ByRef xSoilSpringN As Integer, ByRef xAfterWaterTable As Boolean)
            ' Spreads a target force xFSnew over the segment in proportion to the stresses at its
            ' two ends, then passes the two end values to DistributeForcesOnSeg for linear
            ' interpolation.
            Dim sigmah1, sigmah2 As Double
            Dim ForceP1, ForceP2, HH, SS As Double

            ' Active springs take their end stresses from the at-rest column and passive springs
            ' from ResultsRa. An unmatched code leaves both stresses zero, SS becomes zero and the
            ' end forces are not finite.
            Select Case xSoilSpringN
                Case -1
                    sigmah1 = RES.AtRestV(xSegTop, xWallSlope)
                    sigmah2 = RES.AtRestV(xSegBottom, xWallSlope)
                Case BinaryResources.GetInt(0)
                    sigmah1 = RES.ResultsRa(xSegTop, xWallSlope)
                    sigmah2 = RES.ResultsRa(xSegBottom, xWallSlope)
            End Select

            ' HH must be nonzero and is positive when EL(xSegTop) is above EL(xSegBottom); equal
            ' elevations make EE infinite under Double division.
            HH = RES.RES.EL(xSegTop) - RES.RES.EL(xSegBottom)
            Dim EE As Double = xFSnew / HH
            SS = (sigmah1 + sigmah2) / BinaryResources.GetDouble(11)
            ' ForceP1 divided by ForceP2 equals sigmah1 divided by sigmah2, so the stress shape is
            ' kept while xFSnew sets the level; end stresses of 10 and 30 give an end force three
            ' times the start force.
            ForceP1 = EE * sigmah1 / SS
            ForceP2 = EE * sigmah2 / SS
            DistributeForcesOnSeg(xWallSlope, ForceP1, ForceP2, xSegTop, xSegBottom, RES, xSoilSpringN, xAfterWaterTable)
        End Sub

        ''' <summary>
        ''' Κατανέμει γραμμικά δυνάμεις σε ένα τμήμα
        ''' </summary>
        Private Sub DistributeForcesOnSeg(ByRef xWallSlope As Integer, ByRef xBeginForce As Double, ByRef xEndForce As Double, ByRef xSegTop As Integer, ByRef xSegBottom As Integer, ByRef RES As WallAnalysis.WallSolver, ByRef xSoilSpringN As Integer, ByRef xAfterWaterTable As Boolean)
            ' Overwrites rather than scales. Each node gets the straight-line value between
            ' xBeginForce at EL(xSegTop) and xEndForce at EL(xSegBottom), interpolated by
            ' elevation rather than by index, so unevenly spaced nodes land at their true position
            ' on the line.
            Dim HH, Θ As Double
            Dim n As Integer
            HH = RES.RES.EL(xSegTop) - RES.RES.EL(xSegBottom)
            Θ = (xEndForce - xBeginForce) / HH
            ' For example, a begin force of 10, an end force of 20 and an HH of 4 give Θ = 2.5 per
            ' unit of elevation, so a node 2 below the top gets R 15. The water-table flag decides
            ' whether n or q is then set equal to that R.
            If xAfterWaterTable = True Then
                Select Case xSoilSpringN
                    Case -1
                        For n = xSegTop To xSegBottom - BinaryResources.GetInt(0)
                            ' EL(xSegTop) - EL(n) is the depth of node n below the segment top:
                            ' zero at the top, HH at the bottom.
                            RES.ActiveSpringsB(n).R(xWallSlope) = xBeginForce + (RES.RES.EL(xSegTop) - RES.RES.EL(n)) * Θ
                            RES.ActiveSpringsB(n).n(xWallSlope) = RES.ActiveSpringsB(n).R(xWallSlope)
                        Next

                        For n = xSegTop + BinaryResources.GetInt(0) To xSegBottom
                            RES.ActiveSpringsA(n).R(xWallSlope) = xBeginForce + (RES.RES.EL(xSegTop) - RES.RES.EL(n)) * Θ
                            RES.ActiveSpringsA(n).n(xWallSlope) = RES.ActiveSpringsA(n).R(xWallSlope)
                        Next
                    Case BinaryResources.GetInt(0)
                        For n = xSegTop To xSegBottom - BinaryResources.GetInt(0)
                            RES.PassiveSpringsB(n).R(xWallSlope) = xBeginForce + (RES.RES.EL(xSegTop) - RES.RES.EL(n)) * Θ
                            RES.PassiveSpringsB(n).n(xWallSlope) = RES.PassiveSpringsB(n).R(xWallSlope)
                        Next

                        For n = xSegTop + BinaryResources.GetInt(0) To xSegBottom
                            RES.PassiveSpringsA(n).R(xWallSlope) = xBeginForce + (RES.RES.EL(xSegTop) - RES.RES.EL(n)) * Θ
                            RES.PassiveSpringsA(n).n(xWallSlope) = RES.PassiveSpringsA(n).R(xWallSlope)
                        Next
                End Select
            Else
                ' Same interpolation, with q mirroring R instead of n.
                Select Case xSoilSpringN
                    Case -1
                        For n = xSegTop To xSegBottom - BinaryResources.GetInt(0)
                            RES.ActiveSpringsB(n).R(xWallSlope) = xBeginForce + (RES.RES.EL(xSegTop) - RES.RES.EL(n)) * Θ
                            RES.ActiveSpringsB(n).q(xWallSlope) = RES.ActiveSpringsB(n).R(xWallSlope)
                        Next

                        For n = xSegTop + BinaryResources.GetInt(0) To xSegBottom
                            RES.ActiveSpringsA(n).R(xWallSlope) = xBeginForce + (RES.RES.EL(xSegTop) - RES.RES.EL(n)) * Θ
                            RES.ActiveSpringsA(n).q(xWallSlope) = RES.ActiveSpringsA(n).R(xWallSlope)
                        Next
                    Case BinaryResources.GetInt(0)
                        For n = xSegTop To xSegBottom - BinaryResources.GetInt(0)
                            RES.PassiveSpringsB(n).R(xWallSlope) = xBeginForce + (RES.RES.EL(xSegTop) - RES.RES.EL(n)) * Θ
                            RES.PassiveSpringsB(n).q(xWallSlope) = RES.PassiveSpringsB(n).R(xWallSlope)
                        Next

                        For n = xSegTop + BinaryResources.GetInt(0) To xSegBottom
                            RES.PassiveSpringsA(n).R(xWallSlope) = xBeginForce + (RES.RES.EL(xSegTop) - RES.RES.EL(n)) * Θ
                            RES.PassiveSpringsA(n).q(xWallSlope) = RES.PassiveSpringsA(n).R(xWallSlope)
                        Next
                End Select
            End If
        End Sub

        ''' <summary>
        ''' Διασφαλίζει ίσες πιέσεις στα άκρα του κόμβου
        ''' </summary>
        Private Sub AdjustNodePointPressures(ByRef xWallSlope As Integer, ByRef RES As WallAnalysis.WallSolver, ByRef xSoilSpringN As Integer, ByRef xSegTop As Integer)
            ' At a node shared by two segments, if the springs on both sides belong to the same
            ' soil index, both take the larger R so the diagram has no step there. A change of
            ' soil index keeps the jump. Only R changes; n and q keep their old values.
            Select Case xSoilSpringN
                Case -1
                    If RES.ActiveSpringsA(xSegTop).SoilIndex(xWallSlope) = RES.ActiveSpringsB(xSegTop).SoilIndex(xWallSlope) Then
                        RES.ActiveSpringsB(xSegTop).R(xWallSlope) = Max(RES.ActiveSpringsB(xSegTop).R(xWallSlope), RES.ActiveSpringsA(xSegTop).R(xWallSlope))
                        RES.ActiveSpringsA(xSegTop).R(xWallSlope) = RES.ActiveSpringsB(xSegTop).R(xWallSlope)
                    End If
                Case BinaryResources.GetInt(0)
                    If RES.PassiveSpringsA(xSegTop).SoilIndex(xWallSlope) = RES.PassiveSpringsB(xSegTop).SoilIndex(xWallSlope) Then
                        RES.PassiveSpringsB(xSegTop).R(xWallSlope) = Max(RES.PassiveSpringsB(xSegTop).R(xWallSlope), RES.PassiveSpringsA(xSegTop).R(xWallSlope))
                        RES.PassiveSpringsA(xSegTop).R(xWallSlope) = RES.PassiveSpringsB(xSegTop).R(xWallSlope)
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' Ανακατανέμει τις πιέσεις ενός τμήματος ξεκινώντας από την πίεση στην κορυφή του
        ''' </summary>
        Private Function AdjustPressuresOnSegFromPrevious(ByRef xWallSlope As Integer, ByRef RES As WallAnalysis.WallSolver, ByRef xSoilSpringN As Integer, ByRef xSegTop As Integer,
                                                      ByRef xSegBottom As Integer, ByRef xFSnew As Double, ByRef xAfterWaterTable As Boolean) As Boolean
            ' xDV starts False and is returned unchanged when the soil check fails, with the
            ' segment left as it was.
            Dim xDV As Boolean
            Dim HH, size, ForceP1 As Double

            Select Case xSoilSpringN
                Case -1
                    ' Requires one soil index across the top node's B and A springs and the bottom
                    ' node's A spring, so the profile is only continued inside a single layer.
                    If RES.ActiveSpringsB(xSegTop).SoilIndex(xWallSlope) = RES.ActiveSpringsA(xSegTop).SoilIndex(xWallSlope) AndAlso RES.ActiveSpringsA(xSegBottom).SoilIndex(xWallSlope) = RES.ActiveSpringsB(xSegTop).SoilIndex(xWallSlope) Then
                        HH = RES.RES.EL(xSegTop) - RES.RES.EL(xSegBottom)
                        ' The start force is the A-spring R already at the top node, so the new
                        ' profile continues from the pressure the segment above left there. The
                        ' end force is derived from xFSnew, the segment height and that start
                        ' value.
                        size = RES.ActiveSpringsA(xSegTop).R(xWallSlope)
                        ForceP1 = BinaryResources.GetDouble(11) * xFSnew / HH - size
                        DistributeForcesOnSeg(xWallSlope, size, ForceP1, xSegTop, xSegBottom, RES, xSoilSpringN, xAfterWaterTable)
                    Else
                        Return xDV
                    End If
                Case BinaryResources.GetInt(0)
                    If RES.PassiveSpringsB(xSegTop).SoilIndex(xWallSlope) = RES.PassiveSpringsA(xSegTop).SoilIndex(xWallSlope) AndAlso RES.PassiveSpringsA(xSegBottom).SoilIndex(xWallSlope) = RES.PassiveSpringsB(xSegTop).SoilIndex(xWallSlope) Then
                        HH = RES.RES.EL(xSegTop) - RES.RES.EL(xSegBottom)
                        size = RES.PassiveSpringsA(xSegTop).R(xWallSlope)
                        ForceP1 = BinaryResources.GetDouble(11) * xFSnew / HH - size
                        DistributeForcesOnSeg(xWallSlope, size, ForceP1, xSegTop, xSegBottom, RES, xSoilSpringN, xAfterWaterTable)
                    Else
                        Return xDV
                    End If
            End Select

            ' Reached after a redistribution, and also when xSoilSpringN matches neither case. In
            ' both situations the result comes from the resource flag rather than the initial
            ' False.
            xDV = BinaryResources.GetInt(0) <> 0
            AdjustPressuresOnSegFromPrevious = xDV
        End Function

        ''' <summary>
        ''' Εξομαλύνει ανωμαλίες στο διάγραμμα πίεσης του τοίχου
        ''' </summary>
        Private Sub AdjustPressuresOnWallEnhanced(ByRef xWallSlope As Integer, ByRef RES As WallAnalysis.WallSolver, ByRef xNodeStart As Integer, ByRef xSoilSpringN As Integer,
                                                         ByRef xAfterWaterTable As Boolean, ByRef GRID As CountryLookup.ProjectModel, ByRef NUM As SummaryTableBuilder.DesignSection, ByRef xPhase As Integer)
            Dim n As Integer
            Dim xNodeTop, xNodeBottom As Integer
            Dim xSoils() As Integer

            ' n is the last index of the elevation array and becomes the bottom of the range.
            ' Walls with fewer nodes than the resource count are not smoothed at all.
            n = RES.RES.EL.GetUpperBound(BinaryResources.GetInt(1))

            If n >= BinaryResources.GetInt(3) Then
                xNodeBottom = n
                ' xNodeStart is clamped from below by a resource index before use as the top of
                ' the range.
                xNodeTop = Max(BinaryResources.GetInt(1), xNodeStart)

                ' Code 0 expands into two entries, -1 and the passive code, so each spring family
                ' is smoothed in its own pass. Any other code is smoothed alone.
                Select Case xSoilSpringN
                    Case 0
                        xSoils = New Integer(BinaryResources.GetInt(3) - 1) {}
                        xSoils(BinaryResources.GetInt(1)) = -1
                        xSoils(BinaryResources.GetInt(0)) = BinaryResources.GetInt(0)
                    Case Else
                        xSoils = New Integer(BinaryResources.GetInt(0) - 1) {}
                        xSoils(BinaryResources.GetInt(1)) = xSoilSpringN
                End Select

                ' Smoothing of the excavation wall diagram in cases of anomalies (inverse thrust) in the pressures of the support soils
                For Each xSoil As Integer In xSoils
                    ' Both passes use the same xNodeTop and xNodeBottom range and the same GRID,
                    ' NUM and phase data.
                    ApplyOscillationFocusedSmoothing(xWallSlope, RES, xSoil, xNodeTop, xNodeBottom, xAfterWaterTable, GRID, NUM, xPhase)
                Next
            End If

        End Sub

        ''' <summary>
        ''' Εφαρμόζει εξομάλυνση με επίγνωση των στρώσεων εδάφους και επαναφέρει τη συνολική ώθηση
        ''' </summary>
        Private Sub ApplyOscillationFocusedSmoothing(ByRef xWallSlope As Integer, ByRef RES As WallAnalysis.WallSolver, ByRef xSoilSpringN As Integer, ByRef xNodeTop As Integer, ByRef xNodeBottom As Integer, ByRef xAfterWaterTable As Boolean, ByRef GRID As CountryLookup.ProjectModel, ByRef NUM As SummaryTableBuilder.DesignSection, ByRef xPhase As Integer)
            ' Save original thrust for comparison
            Dim xOriginalThrust As Double = CalculateWallThrustUpward(xWallSlope, RES, xSoilSpringN, xNodeTop, xNodeBottom)

            ' Elevations of the critical nodes
            Dim xCriticalElevations As Double() = GetAllMyCFSCriticalElevations()

            ' Εξομάλυνση ανωμαλιών ανά στρώση εδάφους
            RemoveOscillationsWithLayerAwareness(xWallSlope, RES, xSoilSpringN, xNodeTop, xNodeBottom, xCriticalElevations)

            ' Εξάλειψη μόνο αρνητικών τιμών
            EliminateNegativePressuresOnly(xWallSlope, RES, xSoilSpringN, xNodeTop, xNodeBottom, BinaryResources.GetInt(1) <> 0)

            ' Monotonicity check within the soil zones
            ApplyTargetedMonotonicEnforcement(xWallSlope, RES, xSoilSpringN, xNodeTop, xNodeBottom, xCriticalElevations, GRID, NUM, xPhase)

            ' Έλεγχος ισοστάθμισης ώθησης και επαναφορά αν είναι αναγκαίο
            Dim xThrustAfter As Double = CalculateWallThrustUpward(xWallSlope, RES, xSoilSpringN, xNodeTop, xNodeBottom)

            ' Relative change against the thrust before smoothing. xOriginalThrust must be
            ' nonzero, since zero makes the ratio infinite or NaN. For example, 100 before and 90
            ' after is a 10 per cent change, and if that exceeds the resource tolerance everything
            ' is rescaled back to 100.
            If Math.Abs(xThrustAfter - xOriginalThrust) / xOriginalThrust > BinaryResources.GetDouble(456) Then
                ' The flag matches the one given to EliminateNegativePressuresOnly above, so the
                ' same companion array (n or q) is rescaled along with R.
                RestoreThrustBalance(xWallSlope, RES, xSoilSpringN, xNodeTop, xNodeBottom, xOriginalThrust, BinaryResources.GetInt(1) <> 0)
            End If
        End Sub

        ''' <summary>
        ''' Εξομαλύνει ανωμαλίες με επίγνωση των στρώσεων εδάφους
        ''' </summary>
        Private Sub RemoveOscillationsWithLayerAwareness(ByRef xWallSlope As Integer, ByRef RES As WallAnalysis.WallSolver, ByRef xSoilSpringN As Integer, ByRef xNodeTop As Integer, ByRef xNodeBottom As Integer, ByRef pCriticalElevations() As Double)
            ' Ομαδοποίηση των κόμβων με τον ίδιο δείκτη εδάφους
            Dim xSoilIndexZones As New List(Of Integer())
            ' Fills xSoilIndexZones with node-index ranges over which the soil index stays
            ' constant. Each entry is read below as a pair of node indices, and the slot used as
            ' the second argument holds the larger index.
            IdentifySoilIndexRanges(xWallSlope, RES, xSoilSpringN, xNodeTop, xNodeBottom, xSoilIndexZones)

            ' Όρια υψομέτρων ελέγχου
            Dim xElMax As Double = If(pCriticalElevations.Length > BinaryResources.GetInt(1), pCriticalElevations(pCriticalElevations.Length - BinaryResources.GetInt(0)) + BinaryResources.GetDouble(9), BinaryResources.GetDouble(202))
            ' The critical elevations are treated as ascending: the last entry plus a resource
            ' margin bounds the window from above and the first entry minus the same margin from
            ' below. With too few entries, fixed resource limits are used instead. The window
            ' decides which zones get light rather than moderate smoothing.
            Dim xElMin As Double = If(pCriticalElevations.Length > BinaryResources.GetInt(1), pCriticalElevations(BinaryResources.GetInt(1)) - BinaryResources.GetDouble(9), BinaryResources.GetDouble(683))

            ' Για κάθε ζώνη εδάφους επαρκούς μεγέθους
            For Each xZoneRange As Integer() In xSoilIndexZones
                ' Only zones whose index span reaches a resource minimum are smoothed; shorter
                ' zones keep their values untouched.
                If xZoneRange(BinaryResources.GetInt(0)) - xZoneRange(BinaryResources.GetInt(1)) >= BinaryResources.GetInt(3) Then
                    ApplyLayerSpecificOscillationRemoval(xWallSlope, RES, xSoilSpringN, xZoneRange(BinaryResources.GetInt(1)), xZoneRange(BinaryResources.GetInt(0)), xElMax, xElMin)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Εξομαλύνει ανωμαλίες σε μία συγκεκριμένη στρώση εδάφους
        ''' </summary>
        Private Sub ApplyLayerSpecificOscillationRemoval(ByRef xWallSlope As Integer, ByRef RES As WallAnalysis.WallSolver, ByRef xSoilSpringN As Integer, ByRef xBottomNode As Integer, ByRef xTopNode As Integer, ByRef xElMax As Double, ByRef xElMin As Double)
            ' Αποθήκευση των αρχικών τιμών πίεσης για αυτή τη ζώνη
            Dim xSize As Integer = xTopNode - xBottomNode + BinaryResources.GetInt(0)
            ' xBottomNode is the smaller node index and starts every loop. The three arrays are
            ' zero-based offsets from it, with xSize entries covering the zone inclusively.
            Dim xThrust(xSize - BinaryResources.GetInt(0)) As Double
            Dim xElevations(xSize - BinaryResources.GetInt(0)) As Double
            Dim xSmoothedThrust(xSize - BinaryResources.GetInt(0)) As Double
            Dim xMidElevation As Double

            ' Συλλογή αρχικών τιμών και υψομέτρων
            For n As Integer = xBottomNode To xTopNode
                Dim xIndex As Integer = n - xBottomNode
                xElevations(xIndex) = RES.RES.EL(n)

                Select Case xSoilSpringN
                    Case -1
                        ' The first node of the zone reads only its B spring and the last only its
                        ' A spring. Interior nodes combine their A and B values, divided by a
                        ' resource constant, into one working value.
                        If n = xBottomNode Then
                            xThrust(xIndex) = RES.ActiveSpringsB(n).R(xWallSlope)
                        ElseIf n = xTopNode Then
                            xThrust(xIndex) = RES.ActiveSpringsA(n).R(xWallSlope)
                        Else
                            xThrust(xIndex) = (RES.ActiveSpringsA(n).R(xWallSlope) + RES.ActiveSpringsB(n).R(xWallSlope)) / BinaryResources.GetDouble(11)
                        End If
                    Case BinaryResources.GetInt(0)
                        If n = xBottomNode Then
                            xThrust(xIndex) = RES.PassiveSpringsB(n).R(xWallSlope)
                        ElseIf n = xTopNode Then
                            xThrust(xIndex) = RES.PassiveSpringsA(n).R(xWallSlope)
                        Else
                            xThrust(xIndex) = (RES.PassiveSpringsA(n).R(xWallSlope) + RES.PassiveSpringsB(n).R(xWallSlope)) / BinaryResources.GetDouble(11)
                        End If
                End Select
            Next

            ' The smoothed array starts as a full copy, so any node the smoothing loops leave
            ' untouched keeps its collected value when written back.
            Array.Copy(xThrust, xSmoothedThrust, xSize)

            ' Μέσο υψόμετρο της ζώνης
            xMidElevation = (xElevations(BinaryResources.GetInt(1)) + xElevations(xSize - BinaryResources.GetInt(0))) / BinaryResources.GetDouble(11)
            Dim xSmoothingFactor As Double

            ' Both comparisons are mapped to 0 or 1 and tested against the same resource integer.
            ' Zones whose midpoint passes both tests get light smoothing with one factor; the rest
            ' get moderate smoothing with another.
            If If(xMidElevation <= xElMax, 0, 1) = BinaryResources.GetInt(1) And If(xMidElevation >= xElMin, 0, 1) = BinaryResources.GetInt(1) Then
                xSmoothingFactor = BinaryResources.GetDouble(286)
                ApplyLightOscillationSmoothing(xThrust, xSmoothedThrust, xSmoothingFactor)
            Else
                xSmoothingFactor = BinaryResources.GetDouble(103)
                ApplyModerateOscillationSmoothing(xThrust, xSmoothedThrust, xSmoothingFactor)
            End If

            ' Εφαρμογή των εξομαλυμένων τιμών στους κόμβους
            For n As Integer = xBottomNode To xTopNode
                ' The same smoothed value goes to both A and B springs and to q, whatever the
                ' water-table state, so after this step the two sides of each zone node are equal.
                Dim xValue As Double = xSmoothedThrust(n - xBottomNode)
                Select Case xSoilSpringN
                    Case -1
                        RES.ActiveSpringsA(n).R(xWallSlope) = xValue
                        RES.ActiveSpringsB(n).R(xWallSlope) = xValue
                        RES.ActiveSpringsA(n).q(xWallSlope) = xValue
                        RES.ActiveSpringsB(n).q(xWallSlope) = xValue
                    Case BinaryResources.GetInt(0)
                        RES.PassiveSpringsA(n).R(xWallSlope) = xValue
                        RES.PassiveSpringsB(n).R(xWallSlope) = xValue
                        RES.PassiveSpringsA(n).q(xWallSlope) = xValue
                        RES.PassiveSpringsB(n).q(xWallSlope) = xValue
                End Select
            Next

        End Sub

        ''' <summary>
        ''' Ήπια εξομάλυνση μόνο των τοπικών κορυφών και κοιλάδων
        ''' </summary>
        Private Sub ApplyLightOscillationSmoothing(ByRef xThrust() As Double, ByRef xSmoothedThrust() As Double, ByRef xSmoothingFactor As Double)
            ' Detection reads only the original xThrust and writes to xSmoothedThrust. Correcting
            ' one extremum therefore never changes whether its neighbour is detected.
            For n As Integer = BinaryResources.GetInt(0) To xThrust.Length - BinaryResources.GetInt(3)
                Dim bIsPeak As Boolean
                Dim bIsTrough As Boolean

                ' A peak or trough needs strict inequality on both sides, so plateaus and steadily
                ' rising or falling runs are left alone.
                bIsPeak = xThrust(n) > xThrust(n - BinaryResources.GetInt(0)) And xThrust(n) > xThrust(n + BinaryResources.GetInt(0))
                bIsTrough = xThrust(n) < xThrust(n - BinaryResources.GetInt(0)) And xThrust(n) < xThrust(n + BinaryResources.GetInt(0))

                If bIsPeak Or bIsTrough Then
                    ' The deviation is measured against the combined neighbour value, with the
                    ' denominator floored by the same resource value used as the threshold, so
                    ' near-zero neighbours cannot inflate the ratio.
                    Dim xAverageAdjacent As Double = (xThrust(n - BinaryResources.GetInt(0)) + xThrust(n + BinaryResources.GetInt(0))) / BinaryResources.GetDouble(11)

                    ' Εφαρμόζεται μόνο εάν η απόκλιση είναι σημαντική
                    If Math.Abs(xThrust(n) - xAverageAdjacent) / Math.Max(xAverageAdjacent, BinaryResources.GetDouble(16)) > BinaryResources.GetDouble(16) Then
                        ' Blends the node with its neighbour value using weights set by
                        ' xSmoothingFactor; a larger factor moves the node further toward its
                        ' neighbours.
                        xSmoothedThrust(n) = (BinaryResources.GetDouble(9) - xSmoothingFactor) * xThrust(n) + xSmoothingFactor * xAverageAdjacent
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Μέτρια εξομάλυνση της ώθησης
        ''' </summary>
        Private Sub ApplyModerateOscillationSmoothing(ByRef xThrust() As Double, ByRef xSmoothedThrust() As Double, ByRef xSmoothingFactor As Double)
            ' Two passes. The first filters every node in the loop range from the untouched
            ' xThrust; the second flattens any peak or trough still left in the filtered result.
            Dim xThrustCount As Integer = xThrust.Length

            For n As Integer = BinaryResources.GetInt(0) To xThrustCount - BinaryResources.GetInt(3)
                xSmoothedThrust(n) = (BinaryResources.GetDouble(9) - xSmoothingFactor) * xThrust(n) + xSmoothingFactor * BinaryResources.GetDouble(17) * (xThrust(n - BinaryResources.GetInt(0)) + xThrust(n + BinaryResources.GetInt(0)))
            Next

            ' Unlike the first pass, this one works in place. A node replaced here is already
            ' updated when the next node uses it as its earlier neighbour, so running the loop in
            ' the other direction would give different values.
            For n As Integer = BinaryResources.GetInt(0) To xThrustCount - BinaryResources.GetInt(3)
                Dim bIsPeak As Boolean, bIsTrough As Boolean
                bIsPeak = xSmoothedThrust(n) > xSmoothedThrust(n - BinaryResources.GetInt(0)) And xSmoothedThrust(n) > xSmoothedThrust(n + BinaryResources.GetInt(0))
                bIsTrough = xSmoothedThrust(n) < xSmoothedThrust(n - BinaryResources.GetInt(0)) And xSmoothedThrust(n) < xSmoothedThrust(n + BinaryResources.GetInt(0))
                If bIsPeak Or bIsTrough Then
                    xSmoothedThrust(n) = (xSmoothedThrust(n - BinaryResources.GetInt(0)) + xSmoothedThrust(n + BinaryResources.GetInt(0))) / BinaryResources.GetDouble(11)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Εξαλείφει μόνο τις αρνητικές τιμές πίεσης
        ''' </summary>
        Private Sub EliminateNegativePressuresOnly(ByRef xWallSlope As Integer, ByRef RES As WallAnalysis.WallSolver, ByRef xSoilSpringN As Integer,
                                                     ByRef xNodeTop As Integer, ByRef xNodeBottom As Integer, Optional xPreserveActive As Boolean = False)
            ' Raises any R below a resource floor up to it, on both A and B springs, at every node
            ' from xNodeTop to xNodeBottom. It then copies R into q (flag False) or n (flag True)
            ' at every node, clamped or not. If xNodeTop exceeds xNodeBottom nothing happens.
            If Not xPreserveActive Then
                For n As Integer = xNodeTop To xNodeBottom
                    Select Case xSoilSpringN
                        Case -1
                            If RES.ActiveSpringsA(n).R(xWallSlope) < BinaryResources.GetDouble(8) Then RES.ActiveSpringsA(n).R(xWallSlope) = BinaryResources.GetDouble(8)
                            If RES.ActiveSpringsB(n).R(xWallSlope) < BinaryResources.GetDouble(8) Then RES.ActiveSpringsB(n).R(xWallSlope) = BinaryResources.GetDouble(8)
                            RES.ActiveSpringsA(n).q(xWallSlope) = RES.ActiveSpringsA(n).R(xWallSlope)
                            RES.ActiveSpringsB(n).q(xWallSlope) = RES.ActiveSpringsB(n).R(xWallSlope)
                        Case BinaryResources.GetInt(0)
                            If RES.PassiveSpringsA(n).R(xWallSlope) < BinaryResources.GetDouble(8) Then RES.PassiveSpringsA(n).R(xWallSlope) = BinaryResources.GetDouble(8)
                            If RES.PassiveSpringsB(n).R(xWallSlope) < BinaryResources.GetDouble(8) Then RES.PassiveSpringsB(n).R(xWallSlope) = BinaryResources.GetDouble(8)
                            RES.PassiveSpringsA(n).q(xWallSlope) = RES.PassiveSpringsA(n).R(xWallSlope)
                            RES.PassiveSpringsB(n).q(xWallSlope) = RES.PassiveSpringsB(n).R(xWallSlope)
                    End Select
                Next
            Else
                For n As Integer = xNodeTop To xNodeBottom
                    Select Case xSoilSpringN
                        Case -1
                            If RES.ActiveSpringsA(n).R(xWallSlope) < BinaryResources.GetDouble(8) Then RES.ActiveSpringsA(n).R(xWallSlope) = BinaryResources.GetDouble(8)
                            If RES.ActiveSpringsB(n).R(xWallSlope) < BinaryResources.GetDouble(8) Then RES.ActiveSpringsB(n).R(xWallSlope) = BinaryResources.GetDouble(8)
                            RES.ActiveSpringsA(n).n(xWallSlope) = RES.ActiveSpringsA(n).R(xWallSlope)
                            RES.ActiveSpringsB(n).n(xWallSlope) = RES.ActiveSpringsB(n).R(xWallSlope)
                        Case BinaryResources.GetInt(0)
                            If RES.PassiveSpringsA(n).R(xWallSlope) < BinaryResources.GetDouble(8) Then RES.PassiveSpringsA(n).R(xWallSlope) = BinaryResources.GetDouble(8)
                            If RES.PassiveSpringsB(n).R(xWallSlope) < BinaryResources.GetDouble(8) Then RES.PassiveSpringsB(n).R(xWallSlope) = BinaryResources.GetDouble(8)
                            RES.PassiveSpringsA(n).n(xWallSlope) = RES.PassiveSpringsA(n).R(xWallSlope)
                            RES.PassiveSpringsB(n).n(xWallSlope) = RES.PassiveSpringsB(n).R(xWallSlope)
                    End Select
                Next
            End If
        End Sub

        ''' <summary>
        ''' Επιβάλλει μονοτονική πίεση στις ζώνες εδάφους, λαμβάνοντας υπόψη την ύπαρξη μαλακών στρώσεων
        ''' </summary>
        Private Sub ApplyTargetedMonotonicEnforcement(ByRef xWallSlope As Integer, ByRef RES As WallAnalysis.WallSolver, ByRef xSoilSpringN As Integer,
                                                           ByRef xNodeTop As Integer, ByRef xNodeBottom As Integer, ByRef xCriticalElevations() As Double,
                                                           ByRef GRID As CountryLookup.ProjectModel, ByRef NUM As SummaryTableBuilder.DesignSection, ByRef xPhase As Integer)
            ' Starts as a resource flag. It is replaced by the boring-based check, or, if that
            ' throws, by the sampled estimate from DetectSoftLayersSimplified.
            Dim xClayPresent As Boolean = BinaryResources.GetInt(1) <> 0
            Dim xSoilIndexZones As List(Of Integer())
            Dim xElMax, xElMin, xBoringX As Double
            Dim xBoring As BoringHelpers.Boring

            ' Detection of soft layers at the boring beside the wall
            Try
                ' The boring is sought a fixed resource offset to one side of the wall. For codes
                ' up to a resource index it lies below RES.RES.x in x; otherwise it lies beyond
                ' the first point of the stage's right surface.
                If xSoilSpringN <= BinaryResources.GetInt(1) Then
                    xBoringX = RES.RES.x - BinaryResources.GetDouble(241)
                Else
                    xBoringX = NUM.Walls(xPhase).Stages(xWallSlope).RightSurface(BinaryResources.GetInt(1)).X + BinaryResources.GetDouble(241)
                End If
                xBoring = NUM.BoringAtX(xBoringX, xWallSlope, GRID.Sleeves, GRID.Borings, GRID, BinaryResources.GetInt(0) <> 0)
                xClayPresent = SlopeStability2.SlopeAnalysis.HasSoftLayersAtBoring(xBoring, RES, xNodeTop, xNodeBottom, NUM, GRID)
            Catch ex As Exception
                ' Any exception while locating or checking the boring, such as an index outside
                ' the Walls, Stages or RightSurface collections, falls back to the simplified
                ' check.
                xClayPresent = DetectSoftLayersSimplified(xWallSlope, RES, xNodeTop, xNodeBottom, GRID)
            End Try

            xSoilIndexZones = New List(Of Integer())
            IdentifySoilIndexRanges(xWallSlope, RES, xSoilSpringN, xNodeTop, xNodeBottom, xSoilIndexZones)

            ' Built like the window in RemoveOscillationsWithLayerAwareness but with a different
            ' resource margin, so the monotonic pass can act over a different elevation band.
            xElMax = If(xCriticalElevations.Length > BinaryResources.GetInt(1), xCriticalElevations(xCriticalElevations.Length - BinaryResources.GetInt(0)) + BinaryResources.GetDouble(11), BinaryResources.GetDouble(202))
            xElMin = If(xCriticalElevations.Length > BinaryResources.GetInt(1), xCriticalElevations(BinaryResources.GetInt(1)) - BinaryResources.GetDouble(11), BinaryResources.GetDouble(683))

            For Each xZoneRange As Integer() In xSoilIndexZones
                ' A separate resource minimum on zone length applies here, distinct from the one
                ' used for oscillation removal.
                If xZoneRange(BinaryResources.GetInt(0)) - xZoneRange(BinaryResources.GetInt(1)) >= BinaryResources.GetInt(15) Then
                    ApplyMonotonicToSafeZone(xWallSlope, RES, xSoilSpringN, xZoneRange(BinaryResources.GetInt(1)), xZoneRange(BinaryResources.GetInt(0)), xElMax, xElMin, xClayPresent, GRID)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Περιορίζει τις αντίστροφες ωθήσεις σε μια ζώνη εδάφους, μακριά από τα όριά της
        ''' </summary>
        Private Sub ApplyMonotonicToSafeZone(ByRef xWallSlope As Integer, ByRef RES As WallAnalysis.WallSolver, ByRef xSoilSpringN As Integer,
                                                          ByRef xSegTop As Integer, ByRef xSegBottom As Integer, ByRef xElMax As Double, ByRef xElMin As Double,
                                                          ByRef xClayPresentInZone As Boolean, ByRef GRID As CountryLookup.ProjectModel)
            ' Only the A-spring R is sampled. When the zone is written back, the B springs and q
            ' are replaced by these values.
            Dim xSegCount As Integer = xSegBottom - xSegTop + BinaryResources.GetInt(0)
            Dim xThrust(xSegCount - BinaryResources.GetInt(0)) As Double
            Dim xElevations(xSegCount - BinaryResources.GetInt(0)) As Double
            Dim xSoilStrengths(xSegCount - BinaryResources.GetInt(0)) As Double
            Dim xTotalHeight, xSafetyFactorThreshold As Double
            Dim xHasSignificantSoil As Boolean

            ' Συλλογή αρχικών τιμών, υψομέτρων και αντοχής εδάφους
            For n As Integer = xSegTop To xSegBottom
                Dim idx As Integer = n - xSegTop
                xElevations(idx) = RES.RES.EL(n)
                Select Case xSoilSpringN
                    Case -1
                        xThrust(idx) = RES.ActiveSpringsA(n).R(xWallSlope)
                    Case BinaryResources.GetInt(0)
                        xThrust(idx) = RES.PassiveSpringsA(n).R(xWallSlope)
                End Select
                ' EstimateSoilStrengthAtNode catches its own exceptions and returns a fallback
                ' value, so this loop always fills every slot.
                xSoilStrengths(idx) = EstimateSoilStrengthAtNode(xWallSlope, RES, n, xSoilSpringN, GRID)
            Next

            ' xTotalHeight is the elevation drop across the zone. The threshold chosen by whether
            ' soft layers were found serves both as the minimum zone height here and as the edge
            ' distance below.
            xTotalHeight = xElevations(BinaryResources.GetInt(1)) - xElevations(xSegCount - BinaryResources.GetInt(0))
            xSafetyFactorThreshold = If(xClayPresentInZone, BinaryResources.GetDouble(93), BinaryResources.GetDouble(60))
            ' Zones with low mean strength or too little height are left unchanged, and the
            ' working arrays are simply discarded.
            xHasSignificantSoil = xSoilStrengths.Average() > BinaryResources.GetDouble(288)

            If xHasSignificantSoil AndAlso xTotalHeight >= xSafetyFactorThreshold Then
                ' Από κάτω προς τα πάνω
                For i As Integer = xSegCount - BinaryResources.GetInt(3) To BinaryResources.GetInt(0) Step -1
                    Dim xNodeIndex As Integer = xSegTop + i
                    Dim xElevation As Double = xElevations(i)
                    Dim xDistTop As Double = Math.Abs(xElevation - xElevations(BinaryResources.GetInt(1)))
                    Dim xDistBottom As Double = Math.Abs(xElevation - xElevations(xSegCount - BinaryResources.GetInt(0)))
                    ' Elevation distance to the nearer end of the zone; together with the window
                    ' test it decides whether the node lies far enough inside the zone to be
                    ' adjusted.
                    Dim xDistEdge As Double = Math.Min(xDistTop, xDistBottom)
                    Dim xInRange As Boolean = If(xElevation <= xElMax, 0, 1) = BinaryResources.GetInt(1) And If(xElevation >= xElMin, 0, 1) = BinaryResources.GetInt(1)

                    ' Acts where a node's pressure exceeds that of the node below it, subject to
                    ' the mapped edge-distance and window tests. For example, with 60 here and 40
                    ' below, the new value lies between 60 and a target reduced from 40, placed by
                    ' a resource blend weight.
                    If If(xDistEdge >= xSafetyFactorThreshold, 0, 1) = BinaryResources.GetInt(1) And If(xInRange, 1, 0) = BinaryResources.GetInt(1) And xHasSignificantSoil AndAlso xThrust(i) > xThrust(i + BinaryResources.GetInt(0)) Then
                        Dim xReduction As Double = BinaryResources.GetDouble(684)
                        Dim xTarget As Double = xThrust(i + BinaryResources.GetInt(0)) * xReduction
                        Dim xBlend As Double = BinaryResources.GetDouble(5)
                        xThrust(i) = xBlend * xTarget + (BinaryResources.GetDouble(9) - xBlend) * xThrust(i)
                    End If
                Next

                ' Εφαρμογή των νέων τιμών στους κόμβους
                For n As Integer = xSegTop To xSegBottom
                    ' Every zone node gets its value written to both springs and to q, including
                    ' nodes that were not adjusted, so B springs take on the A values.
                    Dim xValue As Double = xThrust(n - xSegTop)
                    Select Case xSoilSpringN
                        Case -1
                            RES.ActiveSpringsA(n).R(xWallSlope) = xValue
                            RES.ActiveSpringsB(n).R(xWallSlope) = xValue
                            RES.ActiveSpringsA(n).q(xWallSlope) = xValue
                            RES.ActiveSpringsB(n).q(xWallSlope) = xValue
                        Case BinaryResources.GetInt(0)
                            RES.PassiveSpringsA(n).R(xWallSlope) = xValue
                            RES.PassiveSpringsB(n).R(xWallSlope) = xValue
                            RES.PassiveSpringsA(n).q(xWallSlope) = xValue
                            RES.PassiveSpringsB(n).q(xWallSlope) = xValue
                    End Select
                Next
            End If
        End Sub

        ''' <summary>
        ''' Εκτιμά την αντοχή του εδάφους σε έναν κόμβο
        ''' </summary>
        Private Function EstimateSoilStrengthAtNode(ByRef xWallSlope As Integer, ByRef RES As WallAnalysis.WallSolver, ByRef xNodeIndex As Integer, ByRef xSoilSpringN As Integer, ByRef GRID As CountryLookup.ProjectModel) As Double
            ' Returns an angle-like measure in degrees. Usually this is the spring's friction
            ' angle; for low-friction soils of the type tested below, it is an equivalent angle
            ' derived from cohesion.
            Dim xSoilIndex As Integer
            Dim xEffectiveStress, xSoilFriction, xCohesion As Double
            Dim xSoilType As Integer

            Try
                ' Ιδιότητες εδάφους για τον κόμβο
                Select Case xSoilSpringN
                    Case -1
                        xSoilIndex = RES.ActiveSpringsA(xNodeIndex).SoilIndex(xWallSlope)
                        ' Effective stress comes from the at-rest column for active springs and
                        ' from ResultsRa for passive ones, the same columns
                        ' AdjustPressuresOnSegmentBySVE uses.
                        xEffectiveStress = RES.AtRestV(xNodeIndex, xWallSlope)
                        xSoilFriction = RES.ActiveSpringsA(xNodeIndex).e(xWallSlope)
                        xCohesion = RES.ActiveSpringsA(xNodeIndex).c(xWallSlope)
                        xSoilType = RES.ActiveSpringsA(xNodeIndex).SoilType(xWallSlope)

                    Case BinaryResources.GetInt(0)
                        xSoilIndex = RES.PassiveSpringsA(xNodeIndex).SoilIndex(xWallSlope)
                        xEffectiveStress = RES.ResultsRa(xNodeIndex, xWallSlope)
                        xSoilFriction = RES.PassiveSpringsA(xNodeIndex).e(xWallSlope)
                        xCohesion = RES.PassiveSpringsA(xNodeIndex).c(xWallSlope)
                        xSoilType = RES.PassiveSpringsA(xNodeIndex).SoilType(xWallSlope)

                End Select

                ' The index must lie within GRID.Sleeves. An out-of-range index, a Nothing layer
                ' and any exception all return the same resource fallback.
                If xSoilIndex >= BinaryResources.GetInt(1) AndAlso xSoilIndex < GRID.Sleeves.Count Then
                    Dim tSoil As EarthPressure.SoilLayer2 = GRID.Sleeves(xSoilIndex)
                    If tSoil IsNot Nothing Then
                        ' Convert from radians to degrees for calculation
                        Dim xSoilFrictionDegrees As Double = GeometryHelpers.DEG(xSoilFriction)

                        ' The type test reads the layer from GRID.Sleeves, while the friction
                        ' angle comes from the spring.
                        If xSoilFrictionDegrees < BinaryResources.GetDouble(60) AndAlso tSoil.SoilType = BinaryResources.GetInt(0) Then
                            ' Cohesion is divided by effective stress, with the stress floored by
                            ' a resource value so that zero or negative stress cannot blow up the
                            ' ratio. Atan turns the ratio into an angle, which is then rescaled
                            ' and capped by Min.
                            Return Min(Atan(xCohesion / Max(xEffectiveStress, BinaryResources.GetDouble(9))) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetDouble(316))
                        Else
                            Return xSoilFrictionDegrees
                        End If
                    End If
                End If

                Return BinaryResources.GetDouble(195)

            Catch ex As Exception
                Return BinaryResources.GetDouble(195)
            End Try
        End Function

        ''' <summary>
        ''' Απλοποιημένος εντοπισμός μαλακών στρώσεων κατά μήκος ενός τμήματος
        ''' </summary>
        Private Function DetectSoftLayersSimplified(ByRef xWallSlope As Integer, ByRef RES As WallAnalysis.WallSolver, ByRef xSegTop As Integer, ByRef xSegBottom As Integer,
                                                        ByRef GRID As CountryLookup.ProjectModel) As Boolean
            ' Any exception returns a fixed resource flag instead of propagating.
            Try
                ' Both counters start from the same resource value, and that start value is part
                ' of the final ratio.
                Dim xLowStrengthCount As Integer = BinaryResources.GetInt(1)
                Dim xTotalCount As Integer = BinaryResources.GetInt(1)
                For n As Integer = xSegTop To xSegBottom

                    ' Samples only node indices divisible by a resource step, keyed to the
                    ' absolute index n rather than the offset from xSegTop, so which nodes are
                    ' sampled depends on where the segment starts.
                    If n Mod BinaryResources.GetInt(16) = 0 Then
                        Dim xSoilStrength1, xSoilStrength2 As Double
                        xSoilStrength1 = EstimateSoilStrengthAtNode(xWallSlope, RES, n, -1, GRID)
                        ' Estimates for the active and passive springs at the same node are
                        ' combined into one strength value.
                        xSoilStrength2 = EstimateSoilStrengthAtNode(xWallSlope, RES, n, BinaryResources.GetInt(0), GRID)
                        Dim xSoilStrength As Double = (xSoilStrength1 + xSoilStrength2) / BinaryResources.GetDouble(11)

                        If xSoilStrength < BinaryResources.GetDouble(97) Then
                            xLowStrengthCount += 1
                        End If

                        xTotalCount += 1
                    End If
                Next

                ' If the total has not moved past its start value, no node was sampled and a fixed
                ' flag is returned. Otherwise soft layers are reported when the share of
                ' low-strength samples exceeds a resource fraction.
                If xTotalCount <= BinaryResources.GetInt(1) Then Return BinaryResources.GetInt(1) <> 0
                Return xLowStrengthCount / xTotalCount > BinaryResources.GetDouble(82)

            Catch ex As Exception
                Return BinaryResources.GetInt(0) <> 0
            End Try
        End Function

        ''' <summary>
        ''' Υπολογίζει τη συνολική ώθηση στον τοίχο από κάτω προς τα πάνω
        ''' </summary>
        Private Function CalculateWallThrustUpward(ByRef xWallSlope As Integer, ByRef RES As WallAnalysis.WallSolver, ByRef xSoilSpringN As Integer, ByRef xNodeTop As Integer, ByRef xNodeBottom As Integer) As Double
            ' Trapezoidal integral of A-spring R over elevation, summed from the bottom interval
            ' upward. Each term is a resource factor times the sum of the two node values times
            ' their elevation gap; values 10 and 20 over a gap of 0.5 contribute the factor times
            ' 15.
            Dim xThrust As Double = BinaryResources.GetDouble(8)
            Dim xForce1, xForce2 As Double
            Dim HH As Double

            For n As Integer = xNodeBottom - BinaryResources.GetInt(0) To xNodeTop Step -1
                ' HH is positive when elevation falls as the index rises, so positive pressures
                ' give a positive total. B springs are never read, so a jump between A and B at a
                ' node does not affect the result.
                HH = RES.RES.EL(n) - RES.RES.EL(n + BinaryResources.GetInt(0))
                ' An unmatched spring code leaves both forces at zero, and the total stays at its
                ' starting value.
                Select Case xSoilSpringN
                    Case -1
                        xForce1 = RES.ActiveSpringsA(n).R(xWallSlope)
                        xForce2 = RES.ActiveSpringsA(n + BinaryResources.GetInt(0)).R(xWallSlope)
                    Case BinaryResources.GetInt(0)
                        xForce1 = RES.PassiveSpringsA(n).R(xWallSlope)
                        xForce2 = RES.PassiveSpringsA(n + BinaryResources.GetInt(0)).R(xWallSlope)
                End Select
                xThrust += BinaryResources.GetDouble(17) * (xForce1 + xForce2) * HH
            Next

            Return xThrust
        End Function

        ''' <summary>
        ''' Επαναφέρει τη συνολική ώθηση στην τιμή στόχο με ομοιόμορφη κλιμάκωση
        ''' </summary>
        Private Sub RestoreThrustBalance(ByRef xWallSlope As Integer, ByRef RES As WallAnalysis.WallSolver, ByRef xSoilSpringN As Integer, ByRef xNodeTop As Integer, ByRef xNodeBottom As Integer, ByRef xTargetThrust As Double, Optional ByVal xPreserveActive As Boolean = False)
            ' Calculate current thrust
            Dim xCurrentThrust As Double = CalculateWallThrustUpward(xWallSlope, RES, xSoilSpringN, xNodeTop, xNodeBottom)

            ' Skipped when the current thrust is not above a resource floor, which avoids dividing
            ' by zero or flipping signs.
            If xCurrentThrust > BinaryResources.GetDouble(8) Then
                ' Uniform scaling: a target of 120 against a current 100 gives 1.2, so every value
                ' rises by 20 per cent. The thrust is linear in R and every A value in the range
                ' is scaled, so recomputing it afterwards gives the target.
                Dim xAdjustmentFactor As Double = xTargetThrust / xCurrentThrust

                ' The flag picks q or n as the companion array to scale with R, as in
                ' EliminateNegativePressuresOnly.
                If Not xPreserveActive Then
                    For n As Integer = xNodeTop To xNodeBottom
                        Select Case xSoilSpringN
                            Case -1
                                RES.ActiveSpringsA(n).R(xWallSlope) *= xAdjustmentFactor
                                RES.ActiveSpringsB(n).R(xWallSlope) *= xAdjustmentFactor
                                RES.ActiveSpringsA(n).q(xWallSlope) *= xAdjustmentFactor
                                RES.ActiveSpringsB(n).q(xWallSlope) *= xAdjustmentFactor
                            Case BinaryResources.GetInt(0)
                                RES.PassiveSpringsA(n).R(xWallSlope) *= xAdjustmentFactor
                                RES.PassiveSpringsB(n).R(xWallSlope) *= xAdjustmentFactor
                                RES.PassiveSpringsA(n).q(xWallSlope) *= xAdjustmentFactor
                                RES.PassiveSpringsB(n).q(xWallSlope) *= xAdjustmentFactor
                        End Select
                    Next
                Else
                    For n As Integer = xNodeTop To xNodeBottom
                        Select Case xSoilSpringN
                            Case -1
                                RES.ActiveSpringsA(n).R(xWallSlope) *= xAdjustmentFactor
                                RES.ActiveSpringsB(n).R(xWallSlope) *= xAdjustmentFactor
                                RES.ActiveSpringsA(n).n(xWallSlope) *= xAdjustmentFactor
                                RES.ActiveSpringsB(n).n(xWallSlope) *= xAdjustmentFactor
                            Case BinaryResources.GetInt(0)
                                RES.PassiveSpringsA(n).R(xWallSlope) *= xAdjustmentFactor
                                RES.PassiveSpringsB(n).R(xWallSlope) *= xAdjustmentFactor
                                RES.PassiveSpringsA(n).n(xWallSlope) *= xAdjustmentFactor
                                RES.PassiveSpringsB(n).n(xWallSlope) *= xAdjustmentFactor
                        End Select
                    Next
                End If
            End If
        End Sub

    End Class

End Module
