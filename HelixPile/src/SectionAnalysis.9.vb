' Builds an ordered list of axial capacity points for a concrete section by sweeping strain
' profiles and recording the force each profile produces, plus the helpers that sum the section's
' axial limits. IterateStrainsProgressive clears slice results, recomputes slice areas, places
' moment arms and finds the extreme fibers. For prestressed sections it then sets tendon tensions
' and initial strains. It runs four sweeps through LocateNeutralAxis, each appending to the shared
' arrays Strains, Capacities, Depths, Eccentricities, Nodes, IsActive and Curvatures. The list
' opens and closes with the compression cap from PaxialMax, or from the ACI routine for ACI codes.
Partial Friend Module SectionAnalysis
    Partial Public Class SectionState

        'Iterate Neutral Axis distances to find the Strain or Neutral Axis that gives a cross sectional force = 0
        Public Sub IterateStrainsProgressive(ByRef BottomStrain As Double, ByRef Depth As Double, ByRef TopStrain As Double, ByRef fc As MaterialRoutines.Material, ByRef Fb As MaterialRoutines.Material, ByRef LF As ConcreteCodeDefaults.ConcreteCode, ByRef isVertical As Boolean, ByRef v As SectionModule.ConcreteSection, ByRef Fc5dash As MaterialRoutines.Material(), ByRef fc_prestress_Table As MaterialRoutines.Material(), ByRef o As ProjectInfoHelper.ProjectInfo2)

            Debug.WriteLine("IterateStrainsProgressive")

            ' Without prestress the secondary bars are dropped. PaxialMax then sees Nothing and
            ' skips their area and compression terms.
            If v.Prestress.PrestressType = 0 Then SecondaryRebars = Nothing

            ' The flag is True for PrestressType 1 or the type returned by GetInt(3), and it gates
            ' the tendon tension and initial strain block below.
            Dim iPt2100_0 As Boolean = False
            If v.Prestress.PrestressType = 1 Then iPt2100_0 = True
            If v.Prestress.PrestressType = BinaryResources.GetInt(3) Then iPt2100_0 = True

            ' These nodes go to LocateExtremeFibers. The sweeps below clone TopNode, BottomNode,
            ' PN or PT as the end node passed to LocateNeutralAxis.
            Dim BottomNode As New sNodeCl
            Dim TopNode As New sNodeCl
            Dim PN As New sNodeCl
            Dim PT As New sNodeCl
            Dim EndNode As New sNodeCl

            'Zero all slices' results
            ResetAllSliceResults()

            'Calculate Centroid Of Slices
            CalculateSliceCentroidsAreas()

            'Place Moment arms to all slices
            PlaceMomentArmsToSlicesAndRebars(PlasticPoint, BottomStrain)

            ' Both values are passed on only to AS3600_2018_AdjustForPHI at the end of the method.
            Dim AreaCompression As Boolean
            Dim extremeLimmit As Boolean
            Call LocateExtremeFibers(BottomStrain, PlasticPoint, BottomNode, TopNode, PN, PT, AreaCompression, extremeLimmit)

            Dim PmaxCompOFCS As Double
            Dim IntersectionNode As sNodeCl = Nothing
            Dim ecs As Double
            Dim ConcStrainA As Double
            Dim ConcStrainB As Double
            Dim FirstTensionAdded As Boolean = False
            Dim TensionPointAdded As Boolean = False

            If iPt2100_0 Then
                ' At the stress limit, tension is jackPercentage times Weight divided by a
                ' constant. Otherwise it is a fixed factor times Weight.
                If v.Prestress.jackAtStressLimit Then
                    For i = 0 To SecondaryRebars.GetUpperBound(0)
                        SecondaryRebars(i).Tension = v.Prestress.jackPercentage * SecondaryRebars(i).Weight / BinaryResources.GetDouble(88)
                    Next
                Else
                    For i = 0 To SecondaryRebars.GetUpperBound(0)
                        ' PrestressMatType 0 is tested first, so its factor wins whatever the
                        ' PrestressType. If no branch matches, Tension keeps its previous value.
                        If v.Prestress.PrestressMatType = 0 Then
                            SecondaryRebars(i).Tension = BinaryResources.GetDouble(234) * SecondaryRebars(i).Weight
                        ElseIf v.Prestress.PrestressType = 1 Then
                            SecondaryRebars(i).Tension = BinaryResources.GetDouble(58) * SecondaryRebars(i).Weight
                        ElseIf v.Prestress.PrestressType = BinaryResources.GetInt(3) Then
                            SecondaryRebars(i).Tension = BinaryResources.GetDouble(2) * SecondaryRebars(i).Weight
                        End If
                    Next
                End If

                ' Losses are computed before the concrete strain call. ConcStrainA and ConcStrainB
                ' start at zero and are passed to that call and then to ReturnStrainAtRebar.
                calculateLosesLFRD(fc, TopNode, BottomNode, v)
                prestress_strain_Concrete_calc(fc, Fb, ConcStrainA, ConcStrainB, TopNode, DistanceBetweenNodes(TopNode, BottomNode), BottomStrain)

                ' Each tendon's Area field is overwritten with its Curvature value minus the
                ' strain found at its position, using BottomStrain shifted by a constant.
                For i = 0 To SecondaryRebars.GetUpperBound(0)
                    Dim strainAtRebar As Double = ReturnStrainAtRebar(SecondaryRebars(i), BottomNode, BottomStrain + BinaryResources.GetDouble(12), TopNode, ConcStrainA, ConcStrainB)
                    SecondaryRebars(i).Area = SecondaryRebars(i).Curvature - strainAtRebar
                Next
            End If

            ' For ACI codes the PaxialMax result is replaced by the ACI maximum compression, using
            ' the concrete and prestress table entries at ConcMatIndex and RebarMatIndex.
            PmaxCompOFCS = PaxialMax(fc, Fb, LF, v, o)
            If LF.IsACI() Then
                PmaxCompOFCS = ACI_ReturnMaxCompression(Fc5dash(ConcMatIndex).CompressiveStrength, fc_prestress_Table(RebarMatIndex).BaseStrength, isVertical, v)
            End If

            Dim ByRefLine As sNodeCl = New sNodeCl
            ' Approx is one end of both cosine sweeps. A sweep runs k from 0 to MaxPts, so it
            ' makes MaxPts + 1 calls.
            Dim Approx As Double = Depth / BinaryResources.GetDouble(92)
            Dim MaxPts As Integer = BinaryResources.GetInt(45)

            If LF.IsACI() Then
                MaxPts = BinaryResources.GetInt(41)
            End If

            EndNode = New sNodeCl

            ' Clearing these makes each call rebuild the results from index 0 instead of appending
            ' to the previous run.
            Capacities = Nothing : Strains = Nothing : Depths = Nothing : Eccentricities = Nothing : Nodes = Nothing : IsActive = Nothing : Curvatures = Nothing

            ' strainCount is the index of the last filled entry, so -1 means empty. It is raised
            ' before each ReDim Preserve, which keeps all seven arrays the same length.
            Dim strainCount As Integer = -1

            ' Cosine spacing bunches points near both ends. With totalDivisions 4 the factors for
            ' index 0 to 4 are 0, 0.1464, 0.5, 0.8536 and 1. Index 0 returns startStrain and index
            ' totalDivisions returns endStrain.
            Dim localFx As Func(Of Integer, Integer, Double, Double, Double) = Function(index As Integer, totalDivisions As Integer, startStrain As Double, endStrain As Double) As Double
                                                                                   Dim normalizedIndex As Double = index / totalDivisions
                                                                                   Dim cosFactor As Double = 0.5 * (1 - Math.Cos(normalizedIndex * Math.PI))
                                                                                   Return startStrain + (endStrain - startStrain) * cosFactor
                                                                               End Function

            ' Entry 0 is the pure compression point. Its strain, depth and eccentricity stay zero,
            ' IsActive stays False and Nodes stays Nothing.
            strainCount += 1
            ReDim Preserve Strains(strainCount)
            ReDim Preserve Capacities(strainCount)
            ReDim Preserve Depths(strainCount)
            ReDim Preserve Eccentricities(strainCount)
            ReDim Preserve Nodes(strainCount)
            ReDim Preserve IsActive(strainCount)
            ReDim Preserve Curvatures(strainCount)
            Capacities(strainCount) = PmaxCompOFCS
            ' Only prestressed sections under ACI scale the opening cap by the phi factor. The
            ' closing entry applies it for every ACI section.
            If v.Prestress.PrestressType <> 0 AndAlso LF.IsACI() Then
                Capacities(strainCount) = PmaxCompOFCS * LRFD_ReturnPHIprestress([Type], BinaryResources.GetDouble(680), BinaryResources.GetDouble(680), BinaryResources.GetDouble(249))
            End If

            'Calculate the iterative Axial Force taking into account the X when Moment of Area = 0 based on Wsi3dash
            For k = 0 To MaxPts
                ' The first sweep moves the strain from Approx toward TopStrain at a fixed Depth.
                ' When ex <= 0 it measures to TopNode, otherwise to PT.
                Dim ex As Double = localFx(k, MaxPts, Approx, TopStrain)
                If ex <= 0 Then
                    EndNode = TopNode.Clone
                Else
                    EndNode = PT.Clone
                End If
                'Calculate position of Rebar intersection with the Neutral Axis IMPORTANT!
                Dim BottomCompressionLimit As Double = 0
                Dim TopCompressionLimit As Double = 0
                Dim ByRefLineExists As Boolean = False

                ' LocateNeutralAxis reports its results through BottomCompressionLimit,
                ' TopCompressionLimit, ByRefLineExists and ecs. The limits are reset to 0 before
                ' every call, so a call that sets nothing adds no entry.
                ByRefLine = LocateNeutralAxis(Depth, ex, BottomNode, EndNode, fc.StrainAtPeakStress, fc.StrainAtYield, fc.UltimateStrain, IntersectionNode, BottomCompressionLimit, TopCompressionLimit, ByRefLineExists, LF, isVertical, ecs, v, Fc5dash(ConcMatIndex))

                'Determine Axial Force for the above Applied Strain
                'in order to find Moment due to that axial force for certain Neutral Axis Depth
                If TopCompressionLimit < 0 Then
                    ' The first two sweeps keep only profiles with a negative TopCompressionLimit.
                    ' Capacity is the negated bottom limit, capped at PmaxCompOFCS. Nodes and
                    ' IsActive are filled only when a line was found.
                    strainCount += 1
                    ReDim Preserve Strains(strainCount)
                    ReDim Preserve Capacities(strainCount)
                    ReDim Preserve Depths(strainCount)
                    ReDim Preserve Eccentricities(strainCount)
                    ReDim Preserve Nodes(strainCount)
                    ReDim Preserve IsActive(strainCount)
                    ReDim Preserve Curvatures(strainCount)
                    Strains(strainCount) = TopCompressionLimit
                    Capacities(strainCount) = Math.Min(-BottomCompressionLimit, PmaxCompOFCS)
                    Depths(strainCount) = Depth
                    Eccentricities(strainCount) = ex
                    Curvatures(strainCount) = ecs
                    If ByRefLineExists Then
                        IsActive(strainCount) = True
                        Nodes(strainCount) = ByRefLine.Clone
                    End If
                End If
            Next k

            Dim n As Double = BinaryResources.GetDouble(1842)
            ' CInt rounds half to even, so a ratio of 16.5 gives 16 steps. Math.Abs below makes
            ' the step count independent of the ratio's sign.
            Dim yStart As Integer = CInt((Depth - TopStrain) / n)

            For k = 1 To Math.Abs(yStart)

                Dim ex As Double = TopStrain
                ' The second sweep fixes ex at TopStrain and moves the depth up by n each step,
                ' measuring to PT.
                Dim ey As Double = Depth + (n * k)

                EndNode = PT.Clone
                Dim BottomCompressionLimit As Double = 0
                Dim TopCompressionLimit As Double = 0
                Dim ByRefLineExists As Boolean = False
                ' ecs is reset to 1 only in this sweep. In the other sweeps it carries over from
                ' the previous call.
                ecs = 1

                ByRefLine = LocateNeutralAxis(ey, ex, BottomNode, EndNode, fc.StrainAtPeakStress, fc.StrainAtYield, fc.UltimateStrain, IntersectionNode, BottomCompressionLimit, TopCompressionLimit, ByRefLineExists, LF, isVertical, ecs, v, Fc5dash(ConcMatIndex))

                If TopCompressionLimit < 0 Then
                    strainCount += 1
                    ' Past a minimum step count, a result identical to the previous entry ends the
                    ' sweep. strainCount has already been raised but the arrays have not grown,
                    ' which is why strainCount is rebuilt from Strains afterwards. The
                    ' non-short-circuit And still indexes strainCount - 1, which exists.
                    If k > BinaryResources.GetInt(21) And TopCompressionLimit = Strains(strainCount - 1) And Capacities(strainCount - 1) = -BottomCompressionLimit Then
                        Exit For
                    End If
                    ReDim Preserve Strains(strainCount)
                    ReDim Preserve Capacities(strainCount)
                    ReDim Preserve Depths(strainCount)
                    ReDim Preserve Eccentricities(strainCount)
                    ReDim Preserve Nodes(strainCount)
                    ReDim Preserve IsActive(strainCount)
                    ReDim Preserve Curvatures(strainCount)
                    Strains(strainCount) = TopCompressionLimit
                    Capacities(strainCount) = Math.Min(-BottomCompressionLimit, PmaxCompOFCS)
                    Depths(strainCount) = ey
                    Eccentricities(strainCount) = ex
                    Curvatures(strainCount) = ecs
                    If ByRefLineExists Then
                        IsActive(strainCount) = True
                        Nodes(strainCount) = ByRefLine.Clone
                    End If
                ElseIf TopCompressionLimit >= 0 Then
                    ' The first profile with a non-negative top limit ends this sweep.
                    Exit For
                End If

            Next k

            ' This step needs at least two entries. If the second-to-last capacity is zero, the
            ' arrays shrink by one. For example, with upper bound 4 and Capacities(3) = 0, the
            ' arrays become 0..3 and Capacities(3) takes Capacities(2). Otherwise one entry is
            ' added that copies the last capacity, with its other fields left at defaults.
            strainCount = Strains.GetUpperBound(0)
            If Capacities(strainCount - 1) = 0 Then
                strainCount = strainCount - 1
            Else
                strainCount = strainCount + 1
            End If
            ReDim Preserve Strains(strainCount)
            ReDim Preserve Capacities(strainCount)
            Capacities(strainCount) = Capacities(strainCount - 1)
            ReDim Preserve Depths(strainCount)
            ReDim Preserve Eccentricities(strainCount)
            ReDim Preserve IsActive(strainCount)
            ReDim Preserve Nodes(strainCount)
            ReDim Preserve Curvatures(strainCount)

            Dim Bottomtstrain As Double

            ' The third sweep starts at depth 0 when TopStrain is positive, otherwise at
            ' TopStrain.
            If TopStrain > 0 Then
                Bottomtstrain = 0.0
            Else
                Bottomtstrain = TopStrain
            End If

            For k = 1 To Math.Abs(yStart)

                Dim ex As Double = TopStrain
                Dim ey As Double

                ' Depth falls by the same step as n on each pass and is capped at 0. The k - 1
                ' makes the first pass use the start depth itself.
                ey = Bottomtstrain - BinaryResources.GetDouble(1842) * (k - 1)
                ey = Math.Min(ey, 0.0)

                ' TensionPointAdded starts False, so the first pass always runs. Later passes are
                ' skipped only when ey and ex equal the last stored depth and eccentricity.
                If Not TensionPointAdded OrElse Not (ey = Depths(strainCount) And ex = Eccentricities(strainCount)) Then
                    If ey < Depth Then
                        ey = Depth
                        Exit For
                    End If

                    ' This sweep measures from TopNode toward PN, the reverse of the first two
                    ' sweeps, and keeps positive TopCompressionLimit results.
                    EndNode = PN.Clone

                    Dim BottomCompressionLimit As Double = 0
                    Dim TopCompressionLimit As Double = 0
                    Dim ByRefLineExists As Boolean = False

                    ByRefLine = LocateNeutralAxis(ey, ex, TopNode, EndNode, fc.StrainAtPeakStress, fc.StrainAtYield, fc.UltimateStrain, IntersectionNode, BottomCompressionLimit, TopCompressionLimit, ByRefLineExists, LF, isVertical, ecs, v, Fc5dash(ConcMatIndex))

                    If TopCompressionLimit > 0 Then
                        ' The first positive result adds an extra entry holding only its capacity,
                        ' uncapped, and its curvature. Its strain and depth stay zero.
                        If Not FirstTensionAdded Then
                            strainCount += 1
                            ReDim Preserve Strains(strainCount)
                            ReDim Preserve Capacities(strainCount)
                            ReDim Preserve Depths(strainCount)
                            ReDim Preserve Eccentricities(strainCount)
                            ReDim Preserve Nodes(strainCount)
                            ReDim Preserve IsActive(strainCount)
                            ReDim Preserve Curvatures(strainCount)
                            Capacities(strainCount) = -BottomCompressionLimit
                            Curvatures(strainCount) = ecs
                            FirstTensionAdded = True
                        End If

                        strainCount += 1
                        ReDim Preserve Strains(strainCount)
                        ReDim Preserve Capacities(strainCount)
                        ReDim Preserve Depths(strainCount)
                        ReDim Preserve Eccentricities(strainCount)
                        ReDim Preserve Nodes(strainCount)
                        ReDim Preserve IsActive(strainCount)
                        ReDim Preserve Curvatures(strainCount)
                        If ByRefLineExists Then
                            IsActive(strainCount) = True
                            Nodes(strainCount) = ByRefLine.Clone
                        End If
                        Strains(strainCount) = TopCompressionLimit
                        Capacities(strainCount) = Math.Min(-BottomCompressionLimit, PmaxCompOFCS)
                        Depths(strainCount) = ey
                        Eccentricities(strainCount) = ex
                        Curvatures(strainCount) = ecs
                        TensionPointAdded = True
                    End If
                End If
            Next k

            ' The fourth sweep runs the cosine spacing back from TopStrain to Approx at the fixed
            ' Depth. It measures from TopNode to BottomNode when ex <= 0, otherwise to PN.
            For k = 0 To MaxPts
                Dim ex As Double = localFx(k, MaxPts, TopStrain, Approx)

                If ex <= 0 Then
                    EndNode = BottomNode.Clone
                Else
                    EndNode = PN.Clone
                End If

                Dim BottomCompressionLimit As Double = 0
                Dim TopCompressionLimit As Double = 0
                Dim ByRefLineExists As Boolean = False

                ByRefLine = LocateNeutralAxis(Depth, ex, TopNode, EndNode, fc.StrainAtPeakStress, fc.StrainAtYield, fc.UltimateStrain, IntersectionNode, BottomCompressionLimit, TopCompressionLimit, ByRefLineExists, LF, isVertical, ecs, v, Fc5dash(ConcMatIndex))

                If TopCompressionLimit > 0 Then
                    strainCount += 1
                    ReDim Preserve Strains(strainCount)
                    ReDim Preserve Capacities(strainCount)
                    ReDim Preserve Depths(strainCount)
                    ReDim Preserve Eccentricities(strainCount)
                    ReDim Preserve Nodes(strainCount)
                    ReDim Preserve IsActive(strainCount)
                    ReDim Preserve Curvatures(strainCount)
                    If ByRefLineExists Then
                        IsActive(strainCount) = True
                        Nodes(strainCount) = ByRefLine.Clone
                    End If
                    Strains(strainCount) = TopCompressionLimit
                    Capacities(strainCount) = Math.Min(-BottomCompressionLimit, PmaxCompOFCS)
                    Depths(strainCount) = Depth
                    Eccentricities(strainCount) = ex
                    Curvatures(strainCount) = ecs
                End If
            Next

            ' The closing entry repeats the compression cap, so the list starts and ends at
            ' maximum compression.
            strainCount += 1
            ReDim Preserve Strains(strainCount)
            ReDim Preserve Capacities(strainCount)
            ReDim Preserve Depths(strainCount)
            ReDim Preserve Eccentricities(strainCount)
            ReDim Preserve Nodes(strainCount)
            ReDim Preserve IsActive(strainCount)
            ReDim Preserve Curvatures(strainCount)

            Capacities(strainCount) = PmaxCompOFCS
            If LF.IsACI() Then
                Capacities(strainCount) = PmaxCompOFCS * LRFD_ReturnPHIprestress([Type], BinaryResources.GetDouble(680), BinaryResources.GetDouble(680), BinaryResources.GetDouble(249))
            End If

            ' Only the code general type matched by GetInt(2) adjusts the finished arrays for phi.
            Select Case LF.GeneralType
                Case BinaryResources.GetInt(2)
                    AS3600_2018_AdjustForPHI(PlasticPoint, BottomNode, TopNode, PN, PT, AreaCompression, extremeLimmit, fc, Fb, LF, v, o)
            End Select

        End Sub

        ''' <summary>
        ''' Contours are reset from index 1 in Me.Slice and then in every entry of Me.Slices, so
        ''' index 0 of each contour list is never reset.
        ''' </summary>
        Public Sub ResetAllSliceResults()
            For i = 1 To Me.Slice.SlicedContours.Count - 1
                ResetSliceResults(Me.Slice.SlicedContours(i).Style)
            Next

            If Me.Slices.Count <= 0 Then Exit Sub
            For i = 0 To Me.Slices.Count - 1
                For j = 1 To Me.Slices(i).SlicedContours.Count - 1
                    ResetSliceResults(Me.Slices(i).SlicedContours(j).Style)
                Next
            Next
        End Sub

        ''' <summary>
        ''' Only Force, Strain and Stress are cleared. Other fields of the result keep their values.
        ''' </summary>
        Public Sub ResetSliceResults(ByRef tStep As SliceResult)
            tStep.Force = 0
            tStep.Strain = 0
            tStep.Stress = 0
        End Sub

        'Calculate each slice area
        Private Sub CalculateSliceCentroidsAreas()

            ' Areas are recomputed with calcArea from index 1 in Me.Slice and then in each slice
            ' of Me.Slices, matching the reset loop.
            For i = 1 To Me.Slice.SlicedContours.Count - 1
                Me.Slice.SlicedContours(i).area = Me.Slice.SlicedContours(i).calcArea()
                If Me.Slice.SlicedContours(i).area > 0 Then
                    Me.Slice.SlicedContours(i).Centroid = Me.Slice.SlicedContours(i).Centroid
                End If
            Next

            If Me.Slices.Count <= 0 Then Exit Sub
            For i = 0 To Me.Slices.Count - 1
                For j = 1 To Me.Slices(i).SlicedContours.Count - 1
                    Me.Slices(i).SlicedContours(j).area = Me.Slices(i).SlicedContours(j).calcArea()
                    If Me.Slices(i).SlicedContours(j).area > 0 Then
                        Me.Slices(i).SlicedContours(j).Centroid = Me.Slices(i).SlicedContours(j).Centroid
                    End If
                Next
            Next

        End Sub

        ''' <summary>
        ''' The formula is (concrete area minus all bar areas) times factored concrete strength,
        ''' plus primary bar area times factored steel strength, all times Ratio. Steel beam
        ''' capacity is added and tendon compression times Ratio is subtracted. With tAc 100, tAsB
        ''' 4, tAsD 1, tgc 20, tgs 400, Ratio 1, no beams and tfs 10, the result is 95*20 + 4*400 -
        ''' 10 = 3490.
        ''' </summary>
        Function PaxialMax(ByRef fc As MaterialRoutines.Material, ByRef material As MaterialRoutines.Material, ByRef LF As ConcreteCodeDefaults.ConcreteCode, ByRef v As SectionModule.ConcreteSection, ByRef o As ProjectInfoHelper.ProjectInfo2) As Double

            ' The gross area comes from contour index 1 of the main slice.
            Dim tAc As Double = Me.Slice.Contours(1).area 'total area
            Dim tAsB As Double = 0
            Dim tAsD As Double = 0

            ' Both strengths are divided by the code's partial factors gConc and gSteel.
            Dim tgc As Double = fc.CompressiveStrength / LF.gConc
            Dim tgs As Double = material.BaseStrength / LF.gSteel
            Dim tfs As Double = 0

            If Not (Me.Rebars Is Nothing) Then
                For countB = 0 To Me.Rebars.GetUpperBound(0)
                    tAsB = tAsB + Me.Rebars(countB).NodeMaterial.SteelArea
                Next
            End If

            ' Secondary bar area is removed from the concrete but not added back as steel. Their
            ' Compression values are summed for subtraction.
            If Not (Me.SecondaryRebars Is Nothing) Then
                For countD = 0 To Me.SecondaryRebars.GetUpperBound(0)
                    tAsD = tAsD + Me.SecondaryRebars(countD).NodeMaterial.SteelArea
                    tfs = tfs + Me.SecondaryRebars(countD).Compression
                Next
            End If

            Dim ste As Double = 0
            ' Steel beams add A * Fy * Ratio only when HasSteelBeams is True and the list exists
            ' and is not empty.
            If v.HasSteelBeams = True Then
                If Not v.SteelBeams Is Nothing Then
                    If v.SteelBeams.Count > 0 Then
                        For i = 0 To v.SteelBeams.Count - 1
                            ste = ste + v.SteelBeams(i).SteelSection.A * v.SteelBeams(i).SteelSection.Fy * o.Ratio
                        Next
                    End If
                End If
            End If

            PaxialMax = ((tAc - tAsB - tAsD) * tgc + tAsB * tgs) * o.Ratio + ste - tfs * o.Ratio
        End Function

        ''' <summary>
        ''' This follows the same structure as PaxialMax but uses Fb.BaseStrength without a partial
        ''' factor. The tendon compression total is subtracted without Ratio.
        ''' </summary>
        Function PTensionMax(ByRef fc As MaterialRoutines.Material, ByRef Fb As MaterialRoutines.Material, ByRef LF As ConcreteCodeDefaults.ConcreteCode, ByRef v As SectionModule.ConcreteSection, ByRef o As ProjectInfoHelper.ProjectInfo2) As Double

            Dim tAc As Double 'total area
            Dim tAsB As Double = 0
            Dim tAsD As Double = 0

            Dim tgc As Double
            Dim tgs As Double = Fb.BaseStrength
            Dim tfs As Double = 0

            If Not (Me.Rebars Is Nothing) Then
                For countB = 0 To Me.Rebars.GetUpperBound(0)
                    tAsB = tAsB + Me.Rebars(countB).NodeMaterial.SteelArea
                Next
            End If

            If Not (Me.SecondaryRebars Is Nothing) Then
                For countD = 0 To Me.SecondaryRebars.GetUpperBound(0)
                    tAsD = tAsD + Me.SecondaryRebars(countD).NodeMaterial.SteelArea
                    tfs = tfs + Me.SecondaryRebars(countD).Compression
                Next
            End If

            Dim ste As Double = 0
            If v.HasSteelBeams = True Then
                If Not v.SteelBeams Is Nothing Then
                    If v.SteelBeams.Count > 0 Then
                        For i = 0 To v.SteelBeams.Count - 1
                            ste = ste + v.SteelBeams(i).SteelSection.A * v.SteelBeams(i).SteelSection.Fy * o.Ratio
                        Next
                    End If
                End If
            End If

            PTensionMax = ((tAc - tAsB - tAsD) * tgc + tAsB * tgs) * o.Ratio + ste - tfs
        End Function

    End Class
End Module
