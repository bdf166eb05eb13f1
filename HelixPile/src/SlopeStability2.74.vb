Partial Module SlopeStability2

    Partial Public Class NailFacing

        ''' <summary>
        ''' For one excitation index, this picks the structural factor of safety for the facing. It
        ''' then works through each critical nail location to get the facing force, the pressure and
        ''' the moment terms, all scaled by that factor. Running extremes across locations are kept
        ''' on Me, per-nail results are written back into wpi.SoilNails, and DetermineStressRatios
        ''' runs last. When msg is Nothing, all logging is skipped and the results are unchanged.
        ''' </summary>
        Public Sub CalculateBendingMomentsEtc(ByRef excitationIndex As Integer, ByRef wpi As SummaryTableBuilder.DesignSection, ByRef seismicCase As Integer,
                                              ByRef slopeCodes As SoilCodeDefaults.SoilCodeSet, ByRef UseSlopeStability As Boolean, ByRef analysis As SlopeAnalysis,
                                              ByRef searchSettings As SlopeSearchSettings, ByRef programType As Integer, ByRef CalculateCriticalOnly As Boolean,
                                              ByRef msg As FileUtilities.LogFile, ByRef project As CountryLookup.ProjectModel)

            ' DetermineCriticalSpacings is called with the same excitation index and seismic case
            ' before anything below reads IsCritical or CriticalSpacings for this index.
            Call DetermineCriticalSpacings(excitationIndex, wpi, seismicCase)

            ''default to zero, not undefined
            Me.EndSections(excitationIndex).MomentX = 0
            Me.EndSections(excitationIndex).MomentY = 0
            Me.NegativeMomentCapacities(excitationIndex).MomentX = 0
            Me.NegativeMomentCapacities(excitationIndex).MomentY = 0
            Me.LeftSections(excitationIndex).StressCheckM = 0
            Me.NegativeStressChecks(excitationIndex).StressCheckM = 0

            Dim i As Integer
            Dim upperBound As Integer

            ' These work arrays are local, with one slot per row of IsCritical. Only rows for
            ' critical locations are filled; the others stay zero. Only the values copied into Me
            ' and wpi outlive the call.
            Dim e1sv(), e3sh(), e4sv(), e4sh(), MxFacingItem(), e2sh(), e2sv() As Double
            Dim R As Double
            Dim tmpMomentSr As Double
            Dim manageForSlope As Boolean = False
            Dim AnchorForce As Double
            Dim VarName As String

            Dim newStressCode As SoilCodeDefaults.SoilCodeSet
            Dim FoS_STR_Wall As Double
            Dim addToOutput As String

            ' When IsCritical is Nothing, the whole calculation is skipped. Only the zeroed
            ' results and the final DetermineStressRatios call remain.
            If Not Me.IsCritical Is Nothing Then

                ' IsCritical is indexed as (location, excitationIndex), so its first dimension
                ' counts locations. The loop also indexes wpi.SoilNails(i), so SoilNails needs at
                ' least upperBound + 1 entries.
                upperBound = Me.IsCritical.GetUpperBound(0)
                ReDim e1sv(upperBound)
                ReDim e3sh(upperBound)
                ReDim e4sv(upperBound)
                ReDim e4sh(upperBound)
                ReDim MxFacingItem(upperBound)
                ReDim e2sh(upperBound)
                ReDim e2sv(upperBound)

                Dim indent As String = vbTab

                ' This stage value from the first wall is the default. It is replaced only when
                ' the active code case has UseFS_STR_SoinNailFacing set.
                FoS_STR_Wall = wpi.Walls(0).Stages(excitationIndex).FS_STR_Wall

                ' With slope stability on, a new one-case code set is filled from
                ' ReturnSlopeCodeCase. Otherwise the first case of slopeCodes is read directly.
                ' Both paths choose the permanent or temporary factor from IsPermanent.
                If UseSlopeStability = True Then

                    ''calculate FoSes for this slope stability
                    newStressCode = New SoilCodeDefaults.SoilCodeSet(0)
                    newStressCode.Cases(0) = ReturnSlopeCodeCase(excitationIndex, slopeCodes, programType, wpi, searchSettings, manageForSlope)

                    If newStressCode.Cases(0).UseFS_STR_SoinNailFacing Then
                        If IsPermanent Then
                            FoS_STR_Wall = newStressCode.Cases(0).FS_STR_SoilNailFacingPermanent
                            addToOutput = "FS<soil nail facing, permanent> = " & System.Math.Round(FoS_STR_Wall, 3)
                        Else
                            FoS_STR_Wall = newStressCode.Cases(0).FS_STR_SoilNailFacing
                            addToOutput = "FS<soil nail facing, temporary> = " & System.Math.Round(FoS_STR_Wall, 3)
                        End If
                    End If

                Else
                    If slopeCodes.Cases(0).UseFS_STR_SoinNailFacing Then
                        If IsPermanent Then
                            FoS_STR_Wall = slopeCodes.Cases(0).FS_STR_SoilNailFacingPermanent
                            addToOutput = "FS<soil nail facing, permanent> = " & System.Math.Round(FoS_STR_Wall, 3)
                        Else
                            FoS_STR_Wall = slopeCodes.Cases(0).FS_STR_SoilNailFacing
                            addToOutput = "FS<soil nail facing, temporary> = " & System.Math.Round(FoS_STR_Wall, 3)
                        End If
                    End If
                End If

                ' The factor is floored at 1 so it can only increase the demands. For example, 0.8
                ' becomes 1, while 1.35 is kept.
                FoS_STR_Wall = System.Math.Max(FoS_STR_Wall, 1)

                If Not msg Is Nothing Then msg.WriteMSG(indent & addToOutput)

                Me.FacingThicknesses(excitationIndex) = FoS_STR_Wall

                For i = 0 To upperBound

                    ' Only critical locations add to the grids and extremes. Grid entries for the
                    ' other locations are left as they were.
                    If Me.IsCritical(i, excitationIndex) = True Then

                        VarName = indent & "Wall section " & i & " soil nails line angle = " & System.Math.Round(wpi.SoilNails(i).AnchorZ, 3) & project.GeneralInfo.LengthUnit & "" & excitationIndex
                        If Not msg Is Nothing Then msg.WriteMSG(VarName)

                        ' R is the fraction of the nail force taken by the facing, worked out from
                        ' this location's nail width, its critical spacing and the seismic case.
                        R = ReturnNailFacingRatio(Me.NailWidths(i, excitationIndex), Me.CriticalSpacings(i, excitationIndex), seismicCase)

                        ''determine the force carried by the facing
                        AnchorForce = wpi.SoilNails(i).AxialForce(excitationIndex)

                        VarName = indent & "Soil Nail Facing Fraction = " & System.Math.Round(R, 3)

                        ' In critical-only mode, the first entry of BendingMatrix for this index
                        ' replaces the axial force and is applied in full (R = 1). The fraction
                        ' text is also dropped from the log line.
                        If CalculateCriticalOnly Then
                            AnchorForce = wpi.SoilNails(i).BendingMatrix(0, excitationIndex)
                            R = 1
                            VarName = indent & ""
                        End If

                        VarName = VarName & indent & "Anchor Force = " & System.Math.Round(AnchorForce, wpi.ProjectInfo.ForceDecimals) & wpi.ProjectInfo.ForceUnit
                        If Not msg Is Nothing Then msg.WriteMSG(VarName)

                        ' MomentGrid holds the tributary facing force. For example, a force of 100
                        ' with R = 0.7 gives 70. This value drives the normal force, NailDepths
                        ' and the plate bending call below.
                        Me.MomentGrid(i, excitationIndex) = AnchorForce * R

                        VarName = indent & "Soil Nail Facing Tributary Force = " & System.Math.Round(AnchorForce, 3) & "" & System.Math.Round(R, 3) & " RRi = " & System.Math.Round(Me.MomentGrid(i, excitationIndex), 3) & project.GeneralInfo.ForceUnit
                        If Not msg Is Nothing Then msg.WriteMSG(VarName)

                        VarName = indent & "" & System.Math.Round(Me.NailWidths(i, excitationIndex), 3) & project.GeneralInfo.LengthUnit & "" & System.Math.Round(Me.CriticalSpacings(i, excitationIndex), 3) & project.GeneralInfo.LengthUnit
                        If Not msg Is Nothing Then msg.WriteMSG(VarName)

                        ''calculate  the facing sectional properties
                        Me.NailNormalForces(i, excitationIndex) = Me.MomentGrid(i, excitationIndex) * System.Math.Abs(System.Math.Cos(wpi.SoilNails(i).Angle * System.Math.PI / 180 - Me.Angles(i, excitationIndex)))
                        ' The normal force is spread over the tributary area, spacing times width.
                        ' For example, 67.6 / (1.5 × 1.5) ≈ 30.0. A zero spacing or width gives
                        ' Infinity or NaN in Double arithmetic rather than an exception.
                        Me.NailStresses(i, excitationIndex) = Me.NailNormalForces(i, excitationIndex) / (Me.CriticalSpacings(i, excitationIndex) * Me.NailWidths(i, excitationIndex))

                        VarName = indent & "Wall Facing module = "
                        VarName = VarName & indent & indent & "RFw * Fvf / cos(theta - tau f * (pi/180)) = " & System.Math.Round(wpi.SoilNails(i).Angle, 3) & " * " & System.Math.Round(Me.Angles(i, excitationIndex) * 180 / System.Math.PI) & " degrees"
                        VarName = VarName & indent & indent & " = " & System.Math.Round(Me.NailNormalForces(i, excitationIndex), 3) & project.GeneralInfo.ForceUnit & ""
                        VarName = VarName & indent & indent & "beam mod. of facing per lin. m of wall = Mw/sfc = " & System.Math.Round(Me.NailStresses(i, excitationIndex), 3) & project.GeneralInfo.ModulusUnit & ""

                        If Not msg Is Nothing Then msg.WriteMSG(VarName)

                        ' The coefficient comes from the slab selected by this nail's FacingIndex.
                        ' It divides the e1sv and e3sh terms below, so a larger coefficient gives
                        ' smaller moments.
                        Me.CompressionGrid(i, excitationIndex) = FHWA_ReturnCF(project.Slabs(wpi.SoilNails(i).FacingIndex), wpi.ProjectInfo)

                        VarName = indent & "FHWA coeff. = 1/(1.6*(3*bv - 1)) = " & System.Math.Round(Me.CompressionGrid(i, excitationIndex), 3)
                        If Not msg Is Nothing Then msg.WriteMSG(VarName)

                        ' The divisor is twice the smaller of spacing and width, over a stored
                        ' constant. It is shared by all four moment values computed below.
                        MxFacingItem(i) = 2 * System.Math.Min(Me.CriticalSpacings(i, excitationIndex), Me.NailWidths(i, excitationIndex)) / BinaryResources.GetDouble(15)

                        ' These are clear spans: spacing and width each minus the bearing plate
                        ' width converted by LengthFactor. For example, 1.5 − 0.2 = 1.3. If the
                        ' plate is wider than the span, the result is negative. Squaring removes
                        ' that sign in e1sv and e3sh, but e4sv and e4sh keep it.
                        e2sv(i) = Me.CriticalSpacings(i, excitationIndex) - project.BearingPlates(wpi.SoilNails(i).PlateIndex).Width * wpi.ProjectInfo.LengthFactor
                        e2sh(i) = Me.NailWidths(i, excitationIndex) - project.BearingPlates(wpi.SoilNails(i).PlateIndex).Width * wpi.ProjectInfo.LengthFactor

                        ' Each term is pressure times the span in the other direction times the
                        ' clear span squared, divided by a stored constant and by the compression
                        ' coefficient.
                        e1sv(i) = Me.NailStresses(i, excitationIndex) * Me.NailWidths(i, excitationIndex) * e2sv(i) ^ 2 / BinaryResources.GetDouble(93) / Me.CompressionGrid(i, excitationIndex)
                        e3sh(i) = Me.NailStresses(i, excitationIndex) * Me.CriticalSpacings(i, excitationIndex) * e2sh(i) ^ 2 / BinaryResources.GetDouble(93) / Me.CompressionGrid(i, excitationIndex)
                        ' Each term is pressure times half the clear span. For example, 30 × 1.3 /
                        ' 2 = 19.5.
                        e4sv(i) = Me.NailStresses(i, excitationIndex) * e2sv(i) / 2
                        e4sh(i) = Me.NailStresses(i, excitationIndex) * e2sh(i) / 2

                        Me.BendingStressX(i, excitationIndex) = e4sv(i)
                        Me.BendingStressY(i, excitationIndex) = e4sh(i)
                        ' AxialForces and PeakVerticalStresses are not reset in this method. Each
                        ' keeps the larger of its previous value and this location's value.
                        Me.AxialForces(excitationIndex) = System.Math.Max(e4sv(i), Me.AxialForces(excitationIndex))
                        Me.PeakVerticalStresses(excitationIndex) = System.Math.Max(e4sh(i), Me.PeakVerticalStresses(excitationIndex))

                        ' Two stored constants are each applied to the vertical term (e1sv) and
                        ' the horizontal term (e3sh). Each result is divided by MxFacingItem and
                        ' scaled by the factor. Note the pairing: MaxMomentsX uses the vertical
                        ' term, and ReducedMomentsX uses the horizontal term.
                        Me.MaxMomentsX(i, excitationIndex) = BinaryResources.GetDouble(673) * e1sv(i) / MxFacingItem(i) * FoS_STR_Wall
                        Me.DisplacementGrid(i, excitationIndex) = BinaryResources.GetDouble(909) * e1sv(i) / MxFacingItem(i) * FoS_STR_Wall
                        Me.ReducedMomentsX(i, excitationIndex) = BinaryResources.GetDouble(673) * e3sh(i) / MxFacingItem(i) * FoS_STR_Wall
                        Me.PressureGrid(i, excitationIndex) = BinaryResources.GetDouble(909) * e3sh(i) / MxFacingItem(i) * FoS_STR_Wall

                        ' Both checks set VerticalControllingSpans to this location's spacing.
                        ' When both trigger, the second assignment leaves the same value.
                        If Me.ReducedMomentsX(i, excitationIndex) < Me.NegativeMomentCapacities(excitationIndex).MomentX Then ''this puts limits on the length of the top-hat shaped distributions to the wall, such that the capacity of the facing is not exceeded.
                            Me.NegativeMomentCapacities(excitationIndex).MomentX = System.Math.Min(Me.ReducedMomentsX(i, excitationIndex), Me.NegativeMomentCapacities(excitationIndex).MomentX)
                            Me.VerticalControllingSpans(excitationIndex) = Me.CriticalSpacings(i, excitationIndex)
                        End If
                        If Me.MaxMomentsX(i, excitationIndex) < Me.NegativeMomentCapacities(excitationIndex).MomentY Then
                            Me.NegativeMomentCapacities(excitationIndex).MomentY = System.Math.Min(Me.MaxMomentsX(i, excitationIndex), Me.NegativeMomentCapacities(excitationIndex).MomentY)
                            Me.VerticalControllingSpans(excitationIndex) = Me.CriticalSpacings(i, excitationIndex)
                        End If

                        ' The strict comparison means a tie keeps the earlier location's width in
                        ' HorizontalControllingSpans. Either of the two checks can move it to this
                        ' location.
                        If Me.PressureGrid(i, excitationIndex) > Me.EndSections(excitationIndex).MomentX Then
                            Me.EndSections(excitationIndex).MomentX = System.Math.Max(Me.PressureGrid(i, excitationIndex), Me.EndSections(excitationIndex).MomentX)
                            Me.HorizontalControllingSpans(excitationIndex) = Me.NailWidths(i, excitationIndex)
                        End If

                        If Me.DisplacementGrid(i, excitationIndex) > Me.EndSections(excitationIndex).MomentY Then
                            Me.EndSections(excitationIndex).MomentY = System.Math.Max(Me.DisplacementGrid(i, excitationIndex), Me.EndSections(excitationIndex).MomentY)
                            Me.HorizontalControllingSpans(excitationIndex) = Me.NailWidths(i, excitationIndex)
                        End If

                        ' NailDepths receives the tributary facing force for this index.
                        wpi.SoilNails(i).NailDepths(excitationIndex) = Me.MomentGrid(i, excitationIndex)

                        If Not msg Is Nothing Then msg.WriteMSG("Bending Moment = " & i)

                        ''calculate the sectional moment
                        wpi.SoilNails(i).Buckling(excitationIndex) = project.BearingPlates(wpi.SoilNails(i).PlateIndex).PlateBendingFromR(Me.MomentGrid(i, excitationIndex), wpi.ProjectInfo, VarName) * FoS_STR_Wall

                        If Not msg Is Nothing Then msg.WriteMSG(VarName)

                        ' ConnectionLoads is the ratio of demand to capacity. For example, 12 / 20
                        ' = 0.6. A zero capacity takes a stored constant instead of dividing.
                        If wpi.SoilNails(i).Capacities(excitationIndex) <> 0 Then
                            wpi.SoilNails(i).ConnectionLoads(excitationIndex) = wpi.SoilNails(i).Buckling(excitationIndex) / wpi.SoilNails(i).Capacities(excitationIndex)
                        Else
                            wpi.SoilNails(i).ConnectionLoads(excitationIndex) = BinaryResources.GetDouble(88)
                        End If

                        If wpi.SoilNails(i).FacingAnchors(excitationIndex) <> 0 Then
                            ' This uses the unreduced AnchorForce, not AnchorForce × R.
                            ' BendingResults is scaled by LengthFactor squared before the
                            ' compression and pressure reduction is subtracted.
                            tmpMomentSr = AnchorForce * FoS_STR_Wall - Me.CompressionGrid(i, excitationIndex) * Me.NailStresses(i, excitationIndex) * wpi.SoilNails(i).BendingResults(excitationIndex) * wpi.ProjectInfo.LengthFactor ^ 2

                            VarName = indent & "Moment capacity = Moment demand - reduction due to longitudinal anchor forces = " & FoS_STR_Wall & ""
                            VarName = VarName & indent & indent & "" & System.Math.Round(wpi.SoilNails(i).BendingResults(excitationIndex), wpi.ProjectInfo.StressDecimals) & wpi.ProjectInfo.StressUnit & ""
                            VarName = VarName & indent & indent & "" & System.Math.Round(tmpMomentSr, wpi.ProjectInfo.ForceDecimals) & wpi.ProjectInfo.ForceUnit
                            If Not msg Is Nothing Then msg.WriteMSG(VarName)

                            ' Only reached with a nonzero FacingAnchors value, so this division
                            ' cannot be by zero.
                            wpi.SoilNails(i).PlateLengths(excitationIndex) = tmpMomentSr / wpi.SoilNails(i).FacingAnchors(excitationIndex)

                            VarName = indent & "Connection Avail. Mo-ments = " & System.Math.Round(tmpMomentSr, 3) & " Demand = " & System.Math.Round(wpi.SoilNails(i).FacingAnchors(excitationIndex), 3) & " RRi = " & System.Math.Round(wpi.SoilNails(i).PlateLengths(excitationIndex), 3) & ""
                            If Not msg Is Nothing Then msg.WriteMSG(VarName)
                        End If

                    End If
                Next
            End If

            ' This runs whether or not IsCritical exists, after every per-location value for this
            ' index has been set.
            DetermineStressRatios(excitationIndex)

        End Sub

    End Class
End Module
