' Builds the axial-capacity point set for one section at a given axis angle. It calls
' LocateNeutralAxis over a sweep of strain pairs and stores each accepted result in seven parallel
' arrays (Strains, Capacities, Depths, Eccentricities, Nodes, IsActive, Curvatures), which are
' always resized together. Before the sweep it resets slice results, computes slice geometry and
' moment arms about PlasticPoint, and finds the extreme fibre nodes; for prestressed sections it
' also sets each secondary rebar's tension and strain. The sweep runs in four phases between two
' endpoints whose capacity is the section's maximum compression, and an AS3600 adjustment runs
' last for the matching code type.
Imports System.Math

Partial Friend Module SectionAnalysis
    Partial Public Class SectionState

        ''' <summary>
        ''' lowerLimit and upperLimit bound every value passed to LocateNeutralAxis in the sweeps
        ''' below, and axisAngle orients the moment arms; the method overwrites all seven result
        ''' arrays, so earlier results for this SectionState are lost.
        ''' </summary>
        Public Sub IterateStrains(ByRef axisAngle As Double, ByRef lowerLimit As Double, ByRef upperLimit As Double, ByRef concrete As MaterialRoutines.Material, ByRef prestressSteel As MaterialRoutines.Material, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef applyLimit As Boolean, ByRef section As SectionModule.ConcreteSection, ByRef concreteMaterials As MaterialRoutines.Material(), ByRef rebarMaterials As MaterialRoutines.Material(), ByRef info As ProjectInfoHelper.ProjectInfo2)

            ' A non-prestressed section drops its secondary rebars, so none of the prestress code
            ' below ever sees a stale set.
            If section.Prestress.PrestressType = 0 Then
                Me.SecondaryRebars = Nothing
            End If

            ' The section counts as prestressed for type 1 or for the type returned by GetInt(3);
            ' any other non-zero type skips the rebar setup but still changes the first capacity
            ' point below.
            Dim bIsPrestress As Boolean
            If section.Prestress.PrestressType = 1 Then bIsPrestress = True
            ' The comparison is made against the value read from BinaryResources, not against a
            ' literal, so both checks must stay in step with that table.
            If section.Prestress.PrestressType = BinaryResources.GetInt(3) Then bIsPrestress = True


            ' These four nodes are filled by LocateExtremeFibers and then act as pivot and end
            ' nodes for every LocateNeutralAxis call; PLTOP and PLBOT are also used for prestress
            ' losses.
            Dim PLTOP As New sNodeCl
            Dim PLBOT As New sNodeCl
            Dim PT2 As New sNodeCl
            Dim PT3 As New sNodeCl

            Dim NeutralAxis As New sNodeCl 'defined in the inelastic routine
            Me.ResetAllSliceResults() 'needed for calculating anchor forces and prestress loads

            Me.CalculateSliceCentroidsAreas() 'fills the areas and centroid of the slice
            ' Moment arms must be placed after the slice centroids exist, because each arm is
            ' measured from a centroid to the plastic point along axisAngle.
            Me.PlaceMomentArmsToSlicesAndRebars(Me.PlasticPoint, axisAngle)


            Dim IsDI As Boolean
            Dim IsNegativeMoment As Boolean
            'this  routine finds the location of the
            'max tension node, max compressive strain node,
            'and any strain rolls in between.
            'Note the plastic point is stored in Section geometry, but all
            'strains must be refferenced to the neutral axis 
            '(required for prestress strains/ anchor force calculations
            Me.LocateExtremeFibers(axisAngle, Me.PlasticPoint, PLTOP, PLBOT, PT2, PT3, IsDI, IsNegativeMoment)


            Dim r As Double
            Dim StrainStep As Double
            Dim StepCount As Integer
            Dim LastNode As sNodeCl
            Dim SectionFailureNode As sNodeCl

            Dim Index As Integer
            Dim i1 As Integer

            Dim PnTension As Double
            Dim PhiPns As Double ' Steel axial tensile yield Phi*Pns (Tension pos)
            Dim PMIN As Double

            ' LocateNeutralAxis sets this flag; only when it is True does a stored point also get
            ' IsActive set and a copy of the neutral-axis node.
            Dim bFoundNoCommittedSectionNodes As Boolean 'was any committed load yielded?

            Dim EultTotal As Double
            Dim InitialJackingStrain As Double
            Dim FinalConcreteStrain As Double
            Dim TotalConcreteStrainAchived As Double
            Dim LocalStrain As Double

            If bIsPrestress Then
                ' With jacking at the stress limit, each bar's initial tension scales with
                ' jackPercentage and the bar's Weight, divided by the GetDouble(88) value;
                ' otherwise a fixed factor per material and prestress type multiplies Weight.
                If section.Prestress.jackAtStressLimit = True Then
                    For IX1 As Integer = 0 To Me.SecondaryRebars.GetUpperBound(0)
                        Me.SecondaryRebars(IX1).Tension = section.Prestress.jackPercentage * Me.SecondaryRebars(IX1).Weight / BinaryResources.GetDouble(88)
                    Next IX1
                Else
                    'pick the smalles stress for either prestressed bars, or unconfined bars
                    For IX1 As Integer = 0 To Me.SecondaryRebars.GetUpperBound(0)
                        If section.Prestress.PrestressMatType = 0 Then
                            Me.SecondaryRebars(IX1).Tension = BinaryResources.GetDouble(234) * Me.SecondaryRebars(IX1).Weight
                        Else
                            ' Only the two prestressed type values set a tension here, so a bar
                            ' keeps its previous Tension if neither branch matches.
                            If section.Prestress.PrestressType = 1 Then
                                Me.SecondaryRebars(IX1).Tension = BinaryResources.GetDouble(58) * Me.SecondaryRebars(IX1).Weight
                            ElseIf section.Prestress.PrestressType = BinaryResources.GetInt(3) Then
                                Me.SecondaryRebars(IX1).Tension = BinaryResources.GetDouble(2) * Me.SecondaryRebars(IX1).Weight
                            End If
                        End If
                    Next IX1
                End If

                'Full Prestress losses for the Concrete
                Me.calculateLosesLFRD(concrete, PLBOT, PLTOP, section)

                ' The jacking strain and final concrete strain come back through ByRef arguments
                ' and feed the per-bar strain call below; the PLBOT to PLTOP distance sets the
                ' depth used.
                Me.prestress_strain_Concrete_calc(concrete, prestressSteel, InitialJackingStrain, FinalConcreteStrain, PLBOT, Me.DistanceBetweenNodes(PLBOT, PLTOP), axisAngle)
                For IX1 As Integer = 0 To Me.SecondaryRebars.GetUpperBound(0)
                    TotalConcreteStrainAchived = axisAngle + BinaryResources.GetDouble(12)

                    ' Each bar's strain is interpolated between PLTOP and PLBOT from the jacking
                    ' and final concrete strains and then subtracted from the bar's Curvature
                    ' value to give its stored Area.
                    LocalStrain = ReturnStrainAtRebar(Me.SecondaryRebars(IX1), PLTOP, TotalConcreteStrainAchived, PLBOT, InitialJackingStrain, FinalConcreteStrain)
                    'strain location is measured from the neutral axis (0.0)
                    Me.SecondaryRebars(IX1).Area = Me.SecondaryRebars(IX1).Curvature - LocalStrain
                Next IX1
            End If

            ' EultTotal caps every capacity stored below through Min(-PMIN, EultTotal) and sets
            ' both endpoints; under ACI the code-specific maximum compression replaces it.
            EultTotal = Me.PaxialMax(concrete, prestressSteel, code, section, info)

            'Adjust the maximum compression for the ACI code
            If code.IsACI Then
                EultTotal = ACI_ReturnMaxCompression(concreteMaterials(ConcMatIndex).CompressiveStrength, rebarMaterials(RebarMatIndex).BaseStrength, applyLimit, section)
            End If

            NeutralAxis = New sNodeCl
            ' StrainStep is the starting value for the first sweep and the end value for the last,
            ' so the two sweeps cover the same range in opposite order.
            StrainStep = lowerLimit / BinaryResources.GetDouble(92)
            StepCount = BinaryResources.GetInt(45)
            If code.IsACI = True Then
                StepCount = BinaryResources.GetInt(41)
            End If

            LastNode = New sNodeCl
            Me.Capacities = Nothing
            Me.Strains = Nothing
            Me.Depths = Nothing
            Me.Eccentricities = Nothing
            Me.Nodes = Nothing
            Me.IsActive = Nothing
            Me.Curvatures = Nothing
            ' The arrays are cleared and then grown to one element, so index 0 always holds the
            ' leading endpoint at full compression.
            Index = -1
            Index += 1
            ReDim Preserve Me.Strains(Index)
            ReDim Preserve Me.Capacities(Index)
            ReDim Preserve Me.Depths(Index)
            ReDim Preserve Me.Eccentricities(Index)
            ReDim Preserve Me.Nodes(Index)
            ReDim Preserve Me.IsActive(Index)
            ReDim Preserve Me.Curvatures(Index)
            Me.Capacities(Index) = EultTotal 'higher compressive load possible with strain compatibility
            ' Here any non-zero prestress type under ACI scales the endpoint by the prestress phi
            ' factor, a wider test than bIsPrestress above.
            If section.Prestress.PrestressType <> 0 AndAlso code.IsACI Then
                Me.Capacities(Index) = EultTotal * LRFD_ReturnPHIprestress(Me.Type, BinaryResources.GetDouble(680), BinaryResources.GetDouble(680), BinaryResources.GetDouble(249))
            End If

            For i1 = 0 To StepCount
                ' r moves linearly from StrainStep to upperLimit; for instance with StepCount 4,
                ' StrainStep -0.001 and upperLimit 0.003, i1 = 0, 2, 4 gives r = -0.001, 0.001,
                ' 0.003.
                r = StrainStep + (upperLimit - StrainStep) * i1 / StepCount
                ' The sign of r against the GetDouble(8) threshold picks the far node: PLBOT when
                ' r is at or below it, PT3 above it.
                If r <= BinaryResources.GetDouble(8) Then
                    LastNode = PLBOT.clone
                Else
                    LastNode = PT3.clone
                End If

                PMIN = BinaryResources.GetDouble(8)
                PnTension = BinaryResources.GetDouble(8)
                bFoundNoCommittedSectionNodes = False
                NeutralAxis = LocateNeutralAxis(lowerLimit, r, PLTOP, LastNode, concrete.StrainAtPeakStress, concrete.StrainAtYield, concrete.UltimateStrain, SectionFailureNode, PMIN, PnTension, bFoundNoCommittedSectionNodes, code, applyLimit, PhiPns, section, concreteMaterials(ConcMatIndex))

                ' This phase keeps only results whose tension is below the threshold; results at
                ' or above it are collected by the later sweeps that pivot on PLBOT.
                If PnTension < BinaryResources.GetDouble(8) Then

                    Index += 1
                    ReDim Preserve Me.Strains(Index)
                    ReDim Preserve Me.Capacities(Index)
                    ReDim Preserve Me.Depths(Index)
                    ReDim Preserve Me.Eccentricities(Index)
                    ReDim Preserve Me.Nodes(Index)
                    ReDim Preserve Me.IsActive(Index)
                    ReDim Preserve Me.Curvatures(Index)


                    Me.Strains(Index) = PnTension
                    ' PMIN is negated so that compression is stored with the sign of EultTotal,
                    ' and Min keeps no point above the maximum compression.
                    Me.Capacities(Index) = Min(-PMIN, EultTotal)
                    Me.Depths(Index) = lowerLimit
                    Me.Eccentricities(Index) = r
                    Me.Curvatures(Index) = PhiPns
                    If bFoundNoCommittedSectionNodes Then
                        Me.IsActive(Index) = True
                        Me.Nodes(Index) = NeutralAxis.clone
                    End If

                End If

            Next

            Dim InitialKappa As Double
            Dim Kappa As Double
            Dim MaxStrains As Integer
            InitialKappa = BinaryResources.GetDouble(1842)

            ' The step count for the Kappa sweeps comes from the span between the limits; e.g.
            ' lowerLimit -0.003, upperLimit 0.002 and a step of 0.0005 give -10, and Abs turns
            ' that into 10 passes.
            MaxStrains = CInt((lowerLimit - upperLimit) / InitialKappa)


            For i1 = 1 To Abs(MaxStrains)
                r = upperLimit
                ' Here r stays at upperLimit while Kappa rises from lowerLimit by one step per
                ' pass, so the sweep walks the other strain end instead.
                Kappa = lowerLimit + InitialKappa * i1
                LastNode = PT3.clone
                PMIN = BinaryResources.GetDouble(8)
                PnTension = BinaryResources.GetDouble(8)
                bFoundNoCommittedSectionNodes = False
                PhiPns = BinaryResources.GetDouble(9)

                NeutralAxis = LocateNeutralAxis(Kappa, r, PLTOP, LastNode, concrete.StrainAtPeakStress, concrete.StrainAtYield, concrete.UltimateStrain, SectionFailureNode, PMIN, PnTension, bFoundNoCommittedSectionNodes, code, applyLimit, PhiPns, section, concreteMaterials(ConcMatIndex))


                If PnTension < BinaryResources.GetDouble(8) Then

                    Index += 1
                    ' After GetInt(21) passes, a result identical to the previous stored point in
                    ' tension and capacity ends the sweep early; Index has already been advanced,
                    ' but it is reset from the array bound after the loop, so the unused slot is
                    ' never allocated.
                    If i1 > BinaryResources.GetInt(21) And PnTension = Me.Strains(Index - 1) And Me.Capacities(Index - 1) = (-PMIN) Then Exit For

                    'try to capture the average yield = 0 point...
                    ReDim Preserve Me.Strains(Index)
                    ReDim Preserve Me.Capacities(Index)
                    ReDim Preserve Me.Depths(Index)
                    ReDim Preserve Me.Eccentricities(Index)
                    ReDim Preserve Me.Nodes(Index)
                    ReDim Preserve Me.IsActive(Index)
                    ReDim Preserve Me.Curvatures(Index)
                    Me.Strains(Index) = PnTension
                    Me.Capacities(Index) = Min(-PMIN, EultTotal)
                    Me.Depths(Index) = Kappa
                    Me.Eccentricities(Index) = r
                    Me.Curvatures(Index) = PhiPns
                    If bFoundNoCommittedSectionNodes Then
                        Me.IsActive(Index) = True
                        Me.Nodes(Index) = NeutralAxis.clone
                    End If

                ElseIf PnTension >= BinaryResources.GetDouble(8) Then
                    Exit For
                End If

            Next


            'found the maximum strain...................................
            Index = Me.Strains.GetUpperBound(0)
            If Me.Capacities(Index - 1) = BinaryResources.GetDouble(8) Then
                Index = Index - 1
            Else
                Index += 1
            End If

            ReDim Preserve Me.Strains(Index)
            ReDim Preserve Me.Capacities(Index)
            Me.Capacities(Index) = Me.Capacities(Index - 1)
            ReDim Preserve Me.Depths(Index)
            ReDim Preserve Me.Eccentricities(Index)
            ReDim Preserve Me.IsActive(Index)

            ReDim Preserve Me.Nodes(Index)
            ReDim Preserve Me.Curvatures(Index)
            Dim MaxKappa As Double
            ' MaxKappa starts at upperLimit but never exceeds the threshold, so this sweep
            ' descends from the threshold or below toward lowerLimit.
            MaxKappa = upperLimit
            If MaxKappa > BinaryResources.GetDouble(8) Then MaxKappa = BinaryResources.GetDouble(8)

            Dim MakeTheOddOnePoint As Boolean
            Dim hMakeTheOddOnePoint As Boolean

            For i1 = 1 To Abs(MaxStrains)
                r = upperLimit

                Kappa = MaxKappa - BinaryResources.GetDouble(1842) * (i1 - 1)
                Kappa = Min(Kappa, BinaryResources.GetDouble(8))
                ' After the first tension point is stored, a pass whose Kappa and r equal the last
                ' stored Depths and Eccentricities is skipped so the same point is not added
                ' twice.
                If Not hMakeTheOddOnePoint OrElse Not (Kappa = Me.Depths(Index) And r = Me.Eccentricities(Index)) Then
                    ' In this single-line If, both the clamp and Exit For run only when Kappa has
                    ' gone below lowerLimit, so the sweep ends there.
                    If Kappa < lowerLimit Then Kappa = lowerLimit : Exit For
                    LastNode = PT2.clone
                    PMIN = BinaryResources.GetDouble(8)
                    PnTension = BinaryResources.GetDouble(8)
                    bFoundNoCommittedSectionNodes = False
                    NeutralAxis = LocateNeutralAxis(Kappa, r, PLBOT, LastNode, concrete.StrainAtPeakStress, concrete.StrainAtYield, concrete.UltimateStrain, SectionFailureNode, PMIN, PnTension, bFoundNoCommittedSectionNodes, code, applyLimit, PhiPns, section, concreteMaterials(ConcMatIndex))

                    If PnTension > BinaryResources.GetDouble(8) Then
                        ' The first tension result adds an extra point that holds only capacity
                        ' and PhiPns, ahead of the full point stored next; MakeTheOddOnePoint
                        ' keeps this to one extra point per call.
                        If MakeTheOddOnePoint = False Then
                            Index += 1
                            ReDim Preserve Me.Strains(Index)
                            ReDim Preserve Me.Capacities(Index)
                            ReDim Preserve Me.Depths(Index)
                            ReDim Preserve Me.Eccentricities(Index)
                            ReDim Preserve Me.Nodes(Index)
                            ReDim Preserve Me.IsActive(Index)
                            ReDim Preserve Me.Curvatures(Index)
                            Me.Capacities(Index) = (-PMIN)
                            Me.Curvatures(Index) = PhiPns
                            'odd point added...
                            MakeTheOddOnePoint = True
                        End If
                        Index += 1
                        ReDim Preserve Me.Strains(Index)
                        ReDim Preserve Me.Capacities(Index)
                        ReDim Preserve Me.Depths(Index)
                        ReDim Preserve Me.Eccentricities(Index)
                        ReDim Preserve Me.Nodes(Index)
                        ReDim Preserve Me.IsActive(Index)
                        ReDim Preserve Me.Curvatures(Index)
                        If bFoundNoCommittedSectionNodes Then
                            Me.IsActive(Index) = True
                            Me.Nodes(Index) = NeutralAxis.clone
                        End If
                        Me.Strains(Index) = PnTension
                        Me.Capacities(Index) = Min(-PMIN, EultTotal)
                        Me.Depths(Index) = Kappa
                        Me.Eccentricities(Index) = r
                        Me.Curvatures(Index) = PhiPns
                        hMakeTheOddOnePoint = True

                    End If
                End If
            Next

            'start locating values for limits between the crushing point and the bottom rebar...
            For i1 = 0 To StepCount

                ' This reverses the first sweep: with the same example numbers, i1 = 0, 2, 4 gives
                ' r = 0.003, 0.001, -0.001, now pivoting on PLBOT and keeping only tension
                ' results.
                r = upperLimit + (-upperLimit + StrainStep) * i1 / StepCount
                If r <= BinaryResources.GetDouble(8) Then
                    LastNode = PLTOP.clone
                Else
                    LastNode = PT2.clone
                End If

                PMIN = BinaryResources.GetDouble(8)
                PnTension = BinaryResources.GetDouble(8)
                bFoundNoCommittedSectionNodes = False
                NeutralAxis = LocateNeutralAxis(lowerLimit, r, PLBOT, LastNode, concrete.StrainAtPeakStress, concrete.StrainAtYield, concrete.UltimateStrain, SectionFailureNode, PMIN, PnTension, bFoundNoCommittedSectionNodes, code, applyLimit, PhiPns, section, concreteMaterials(ConcMatIndex))

                If PnTension > BinaryResources.GetDouble(8) Then

                    Index += 1
                    ReDim Preserve Me.Strains(Index)
                    ReDim Preserve Me.Capacities(Index)
                    ReDim Preserve Me.Depths(Index)
                    ReDim Preserve Me.Eccentricities(Index)
                    ReDim Preserve Me.Nodes(Index)
                    ReDim Preserve Me.IsActive(Index)
                    ReDim Preserve Me.Curvatures(Index)
                    Me.Strains(Index) = PnTension
                    Me.Capacities(Index) = Min(-PMIN, EultTotal)
                    Me.Depths(Index) = lowerLimit
                    Me.Eccentricities(Index) = r
                    Me.Curvatures(Index) = PhiPns
                    If bFoundNoCommittedSectionNodes Then
                        Me.IsActive(Index) = True
                        Me.Nodes(Index) = NeutralAxis.clone
                    End If
                End If
            Next i1

            'create the last endpoint
            Index += 1
            ReDim Preserve Me.Strains(Index)
            ReDim Preserve Me.Capacities(Index)
            Me.Capacities(Index) = EultTotal
            ReDim Preserve Me.Depths(Index)
            ReDim Preserve Me.Eccentricities(Index)
            ReDim Preserve Me.IsActive(Index)

            ReDim Preserve Me.Nodes(Index)
            ReDim Preserve Me.Curvatures(Index)
            ' Unlike the leading endpoint, this phi scaling applies under ACI whatever the
            ' prestress type.
            If code.IsACI Then
                Me.Capacities(Index) = EultTotal * LRFD_ReturnPHIprestress(Me.Type, BinaryResources.GetDouble(680), BinaryResources.GetDouble(680), BinaryResources.GetDouble(249))
            End If

            ' Only the general code type returned by GetInt(2) gets the AS3600 phi adjustment,
            ' which receives the same extreme fibre nodes and flags found at the start.
            Select Case code.GeneralType
                Case BinaryResources.GetInt(2)
                    AS3600_2018_AdjustForPHI(Me.PlasticPoint, PLTOP, PLBOT, PT2, PT3, IsDI, IsNegativeMoment, concrete, prestressSteel, code, section, info)

            End Select

        End Sub

    End Class

End Module
