' Builds one capacity curve for a given angle by running a series of strain sweeps over the
' section and storing, for each accepted strain state, the axial result, the capped moment, the
' strain, the axis position, the curvature and any rebar-crossing node in seven parallel member
' arrays. The slice results, centroids, areas, moment arms and extreme fibers are prepared first,
' because every sweep starts from those fibers and PlasticPoint. Four sweeps then run in a fixed
' order, with padding entries between groups. The first entry and the last entry both hold the
' maximum axial value, so both ends of the curve share that value.
Imports MathNet.Numerics
Imports System.Numerics
Imports System.Math

Partial Module SectionAnalysis
    Partial Class SectionState

#Region "CREATE: Region Definition"

#End Region

#Region "ANALYZE: Global Arrays and Variables: for entire section"

#End Region

#Region "ANALYZE: Global Arrays and Variables"

        ''' <summary>
        ''' Fills Strains, Capacities, Depths, Eccentricities, Nodes, IsActive and Curvatures from
        ''' scratch on each call. Each stored point comes from one LocateNeutralAxis call. The sweep
        ''' that produced a point decides which reference fiber, start fiber, strain and axis
        ''' position were used.
        ''' </summary>
        Public Sub IterateStrainsWithSteelSections(ByRef angle As Double, ByRef startStrain As Double, ByRef endStrain As Double, ByRef concrete As MaterialRoutines.Material, ByRef steel As MaterialRoutines.Material, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef rebarPassed As Boolean, ByRef section As SectionModule.ConcreteSection, ByRef confinedConcrete As MaterialRoutines.Material, ByRef info As ProjectInfoHelper.ProjectInfo2)
            Dim leftFibers As New sNodeCl                                                 'Left most strain fibers
            Dim rightFibers As New sNodeCl                                                'Right most strain fibers
            Dim bottomFibers As New sNodeCl                                               'Bottom            fibers
            Dim topFibers As New sNodeCl                                                  'Top most strain fibers
            Dim spareNode As New sNodeCl

            Dim rebarNode As sNodeCl                                        'Rebar left most strain fibers


            '**********************************************************************************************************************************************   
            'CALCULATE FIBER STRESS RESULTS FOR EACH SEGMENT *************************************************************************************** 
            '**********************************************************************************************************************************************
            ResetAllSliceResults()
            'FOR EACH ITERATION SHIFT STRAIN DIAGRAM TO GET 1 FIBER STRAIN DISTRIBUTION
            '***** CREAT STRESS PATTERNS *****

            CalculateSliceCentroidsAreas()

            ' Done once, before any sweep, for this angle and PlasticPoint. All later
            ' LocateNeutralAxis calls in this method run after it.
            PlaceMomentArmsToSlicesAndRebars(PlasticPoint, angle)                                  'Give the moment arms to all parts
            Dim fiberFlagA As Boolean, fiberFlagB As Boolean
            ' maxAxial is the first curve point and also the upper cap applied to every stored
            ' capacity below.
            Dim maxAxial As Double = PaxialMax(concrete, steel, code, section, info)
            ' Fills the four extreme-fiber nodes and the two flags. The nodes become the reference
            ' and start nodes of the sweeps, and all six values are passed on to the final
            ' adjustment routine.
            LocateExtremeFibers(angle, PlasticPoint, leftFibers, rightFibers, bottomFibers, topFibers, fiberFlagA, fiberFlagB)

            Dim neutralAxis As New sNodeCl                                            'Current neutral axis tried
            Dim moment As Double, axial As Double, curvature As Double
            ' The step is derived from startStrain, so it scales with the starting strain. The
            ' sweep count comes from resources, and ACI codes use a separate count.
            Dim stepStrain As Double = startStrain / BinaryResources.GetDouble(92)  'The iteration step
            Dim iterations As Integer = BinaryResources.GetInt(45) 'Up to X Iterations
            If code.IsACI() Then iterations = BinaryResources.GetInt(41)
            Dim axisPosition As Double
            Dim strain As Double
            Dim count As Integer, stepIndex As Integer

            '*********************************************CALCULATE THE NEUTRAL AXIS DEPTH*********************************************************
            Dim startNode As New sNodeCl
            Dim rebarCrossed As Boolean
            ' Clearing the arrays lets the ReDim Preserve calls below build new arrays, so points
            ' from an earlier call or angle are not kept.
            Capacities = Nothing : Strains = Nothing : Depths = Nothing : Eccentricities = Nothing : Nodes = Nothing : IsActive = Nothing : Curvatures = Nothing

            count = -1
            count = count + BinaryResources.GetInt(0)
            ' All seven arrays are resized to the same length on every added point, so they remain
            ' parallel and one index addresses one curve point.
            ReDim Preserve Strains(count + BinaryResources.GetInt(0) - 1)                     'calc strain state
            ReDim Preserve Capacities(count + BinaryResources.GetInt(0) - 1)                  'Keep moment for strain state in original solution
            ReDim Preserve Depths(count + BinaryResources.GetInt(0) - 1)                      'Keep neutral axis depth
            ReDim Preserve Eccentricities(count + BinaryResources.GetInt(0) - 1)              'Keep neutral axis location
            ReDim Preserve Nodes(count + BinaryResources.GetInt(0) - 1) 'was this neutral axis on the rebar location
            ReDim Preserve IsActive(count + BinaryResources.GetInt(0) - 1) 'was this neutral axis on the rebar location
            ReDim Preserve Curvatures(count + BinaryResources.GetInt(0) - 1)                  'Keep Curvature
            ' The first curve point holds only the maximum axial value. The other arrays keep
            ' their default values at this index.
            Capacities(count) = maxAxial

            If code.IsACI() = True Then

                Dim rebarStrength As Double = CountryLookup.RebarSteel(RebarMatIndex).BaseStrength
                Dim rebarSign As Double = rebarPassed < CBool(BinaryResources.GetInt(1))
                ' Under ACI the maximum compression is recomputed from the confined concrete
                ' strength, the base strength of the selected rebar steel and a numeric form of
                ' rebarPassed. rebarPassed is then rebuilt from that value, and the result
                ' replaces both maxAxial and the first curve point.
                Dim maxCompression As Double = ACI_ReturnMaxCompression(confinedConcrete.CompressiveStrength, rebarStrength, rebarSign, section)
                rebarPassed = (rebarSign = BinaryResources.GetDouble(8)) = CBool(BinaryResources.GetInt(1))

                maxAxial = maxCompression
                Capacities(count) = maxAxial
            End If

            For stepIndex = BinaryResources.GetInt(1) To iterations
                ' Walks the axis position from stepStrain to endStrain in equal fractions. For
                ' example, with stepStrain 0.1, endStrain 2.1 and 4 iterations, step 1 gives 0.1 +
                ' 2.0 * 1/4 = 0.6, and step 4 reaches 2.1 exactly.
                axisPosition = stepStrain + (endStrain - stepStrain) * stepIndex / iterations   'el progesivo de la distancia en Y que sube la linea neutral

                ' The sign region of the axis position picks the start fiber: the right fibers at
                ' or below the resource threshold, the top fibers above it. The left fibers stay
                ' the reference in this sweep.
                If axisPosition <= BinaryResources.GetDouble(8) Then
                    startNode = rightFibers.clone
                Else
                    startNode = topFibers.clone
                End If

                ' The outputs are reset before each call so that a value from the previous step
                ' cannot leak into this point.
                moment = BinaryResources.GetDouble(8) : axial = BinaryResources.GetDouble(8)
                rebarCrossed = BinaryResources.GetInt(1)
                ' moment, axial, rebarCrossed and curvature are read after this call as the
                ' results of this strain state. The strain is held at startStrain for the whole
                ' sweep.
                neutralAxis = LocateNeutralAxis(startStrain, axisPosition, leftFibers, startNode, concrete.StrainAtPeakStress, concrete.StrainAtYield, concrete.UltimateStrain, rebarNode, moment, axial, rebarCrossed, code, rebarPassed, curvature, section, confinedConcrete)

                ' Only states whose axial result is below the threshold are stored. Other states
                ' are skipped, but the sweep keeps going, unlike the later sweeps, which stop at
                ' the first rejected state.
                If axial < BinaryResources.GetDouble(8) Then

                    count = count + BinaryResources.GetInt(0)
                    ReDim Preserve Strains(count + BinaryResources.GetInt(0) - 1)                     'calc strain state
                    ReDim Preserve Capacities(count + BinaryResources.GetInt(0) - 1)                  'Keep moment for strain state in original solution
                    ReDim Preserve Depths(count + BinaryResources.GetInt(0) - 1)                      'Keep neutral axis depth
                    ReDim Preserve Eccentricities(count + BinaryResources.GetInt(0) - 1)              'Keep neutral axis location
                    ReDim Preserve Nodes(count + BinaryResources.GetInt(0) - 1) 'was this neutral axis on the rebar location
                    ReDim Preserve IsActive(count + BinaryResources.GetInt(0) - 1) 'was this neutral axis on the rebar location
                    ReDim Preserve Curvatures(count + BinaryResources.GetInt(0) - 1)                  'Keep Curvature

                    ' By what the code stores: Strains gets the axial result, Depths gets the
                    ' strain used and Eccentricities gets the axis position. Read the arrays by
                    ' these roles, not by their names.
                    Strains(count) = axial
                    ' The sign of the moment is flipped, and the value is capped so that no stored
                    ' capacity goes above maxAxial.
                    Capacities(count) = Min(-moment, maxAxial)
                    Depths(count) = startStrain
                    Eccentricities(count) = axisPosition
                    Curvatures(count) = curvature

                    ' Nodes and IsActive are set only when the call reports a rebar crossing.
                    ' Otherwise they keep the defaults created by ReDim.
                    If rebarCrossed = True Then
                        IsActive(count) = BinaryResources.GetInt(0)
                        Nodes(count) = neutralAxis.clone 'Was a rebar passed?
                    End If
                End If
            Next stepIndex
            '*********************************************************************************************************************************************
            '*********************************************************************************************************************************************
            Dim strainIncrement As Double = BinaryResources.GetDouble(1842)
            ' Gives the number of strain increments between the two strains, converted to an
            ' Integer by rounding. For example, (2.0 - 0.5) / 0.25 = 6. Abs makes the count usable
            ' whichever strain is larger.
            Dim stepCount As Integer = (startStrain - endStrain) / strainIncrement
            Dim stepCountAbs As Integer = Abs(stepCount)
            ' The second sweep fixes the axis at endStrain and changes the strain from startStrain
            ' by one increment per step. It keeps the left fibers as reference and starts from the
            ' top fibers.
            For stepIndex = BinaryResources.GetInt(0) To stepCountAbs
                axisPosition = endStrain
                strain = startStrain + strainIncrement * stepIndex
                startNode = topFibers.clone
                ' Unlike the other resets, curvature is also reset here, to a separate resource
                ' value.
                moment = BinaryResources.GetDouble(8) : axial = BinaryResources.GetDouble(8) : rebarCrossed = BinaryResources.GetInt(1) : curvature = BinaryResources.GetDouble(9)
                neutralAxis = LocateNeutralAxis(strain, axisPosition, leftFibers, startNode, concrete.StrainAtPeakStress, concrete.StrainAtYield, concrete.UltimateStrain, rebarNode, moment, axial, rebarCrossed, code, rebarPassed, curvature, section, confinedConcrete)

                If axial < BinaryResources.GetDouble(8) Then
                    count = count + BinaryResources.GetInt(0)
                    ReDim Preserve Strains(count + BinaryResources.GetInt(0) - 1)                     'calc strain state
                    ReDim Preserve Capacities(count + BinaryResources.GetInt(0) - 1)                  'Keep moment for strain state in original solution
                    ReDim Preserve Depths(count + BinaryResources.GetInt(0) - 1)                      'Keep neutral axis depth
                    ReDim Preserve Eccentricities(count + BinaryResources.GetInt(0) - 1)              'Keep neutral axis location
                    ReDim Preserve Nodes(count + BinaryResources.GetInt(0) - 1) 'was this neutral axis on the rebar location
                    ReDim Preserve IsActive(count + BinaryResources.GetInt(0) - 1) 'was this neutral axis on the rebar location
                    ReDim Preserve Curvatures(count + BinaryResources.GetInt(0) - 1)                  'Keep Curvature

                    Strains(count) = axial
                    Capacities(count) = Min(-moment, maxAxial)
                    Depths(count) = strain
                    Eccentricities(count) = axisPosition
                    Curvatures(count) = curvature

                    If rebarCrossed = True Then
                        IsActive(count) = BinaryResources.GetInt(0)
                        Nodes(count) = neutralAxis.clone 'Was a rebar passed?
                    End If

                ElseIf axial >= BinaryResources.GetDouble(8) Then
                    ' The sweep ends at the first state that fails the axial test, so only a
                    ' continuous run of states is stored.
                    Exit For
                End If
            Next stepIndex

            'ADD AFICTITIOUS 0 POINT AFTER LAS VALUE CHANGES SO PLOT CAN RETURN INTO OBJECT
            count = count + BinaryResources.GetInt(0) 'x + 1
            ReDim Preserve Strains(count + BinaryResources.GetInt(0) - 1)
            ReDim Preserve Capacities(count + BinaryResources.GetInt(0) - 1)
            ' The padding point copies the previous capacity, so the curve stays level across the
            ' gap. Its other array entries keep their default values.
            Capacities(count) = Capacities(count - BinaryResources.GetInt(0))
            ReDim Preserve Depths(count + BinaryResources.GetInt(0) - 1)
            ReDim Preserve Eccentricities(count + BinaryResources.GetInt(0) - 1)
            ReDim Preserve IsActive(count + BinaryResources.GetInt(0) - 1)
            ReDim Preserve Nodes(count + BinaryResources.GetInt(0) - 1)
            ReDim Preserve Curvatures(count + BinaryResources.GetInt(0) - 1)                  'Keep Curvature

            'STEEL MATERIAL STRAIN POSITIVE AND NEGATIVE DICTATES WHERE CONCRETE STRAIN STARTS (INFERED) ****************


            Dim firstAdded As Boolean
            Dim reversedStarted As Boolean
            ' The third sweep counts down from endStrain and uses the same number of steps as the
            ' second sweep.
            Dim lastStrain As Double = endStrain
            Dim reverseStepCount As Integer = Abs(stepCount)
            For stepIndex = BinaryResources.GetInt(0) To reverseStepCount
                'SET THE CONDITIONS THAT COMPARES THE STEEL STRAIN TO CONCRETE C FOR SIGN CHANGES

                axisPosition = endStrain
                ' Each step lowers the strain by one increment from lastStrain. Min then caps the
                ' result at the resource value, so the strain never rises above it.
                strain = lastStrain - BinaryResources.GetDouble(1842) * (stepIndex - BinaryResources.GetInt(0))
                strain = Min(strain, BinaryResources.GetDouble(8))

                ' When the strain and axis position equal the last stored point, the solve is
                ' skipped. This avoids a duplicate point once the capped strain stops changing.
                If reversedStarted = True AndAlso (strain = Depths(count) And axisPosition = Eccentricities(count)) Then
                Else
                    ' This sweep is the mirror of the earlier ones. The right fibers are the
                    ' reference, and the bottom fibers are the start node.
                    startNode = bottomFibers.clone
                    moment = BinaryResources.GetDouble(8) : axial = BinaryResources.GetDouble(8) : rebarCrossed = BinaryResources.GetInt(1)
                    neutralAxis = LocateNeutralAxis(strain, axisPosition, rightFibers, startNode, concrete.StrainAtPeakStress, concrete.StrainAtYield, concrete.UltimateStrain, rebarNode, moment, axial, rebarCrossed, code, rebarPassed, curvature, section, confinedConcrete)

                    ' Here a state is accepted when its axial result is above the threshold, which
                    ' is the opposite test to the first two sweeps. The first rejected state ends
                    ' the sweep.
                    If axial > BinaryResources.GetDouble(8) Then
                        ' Before the first accepted state of this sweep, one extra entry is added.
                        ' It holds only the uncapped flipped moment and the curvature, which links
                        ' the curve across the sign change.
                        If firstAdded = False Then
                            count = count + BinaryResources.GetInt(0)
                            ReDim Preserve Strains(count + BinaryResources.GetInt(0) - 1)
                            ReDim Preserve Capacities(count + BinaryResources.GetInt(0) - 1)
                            ReDim Preserve Depths(count + BinaryResources.GetInt(0) - 1)
                            ReDim Preserve Eccentricities(count + BinaryResources.GetInt(0) - 1)
                            ReDim Preserve Nodes(count + BinaryResources.GetInt(0) - 1)
                            ReDim Preserve IsActive(count + BinaryResources.GetInt(0) - 1)
                            ReDim Preserve Curvatures(count + BinaryResources.GetInt(0) - 1)
                            Capacities(count) = -moment
                            Curvatures(count) = curvature
                            firstAdded = BinaryResources.GetInt(0)
                        End If

                        count = count + BinaryResources.GetInt(0)
                        ReDim Preserve Strains(count + BinaryResources.GetInt(0) - 1)
                        ReDim Preserve Capacities(count + BinaryResources.GetInt(0) - 1)

                        ReDim Preserve Depths(count + BinaryResources.GetInt(0) - 1)
                        ReDim Preserve Eccentricities(count + BinaryResources.GetInt(0) - 1)
                        ReDim Preserve Nodes(count + BinaryResources.GetInt(0) - 1)
                        ReDim Preserve IsActive(count + BinaryResources.GetInt(0) - 1)
                        ReDim Preserve Curvatures(count + BinaryResources.GetInt(0) - 1)

                        If rebarCrossed = True Then
                            IsActive(count) = BinaryResources.GetInt(0)
                            Nodes(count) = neutralAxis.clone
                        End If
                        Strains(count) = axial
                        Capacities(count) = Min(-moment, maxAxial)
                        Depths(count) = strain
                        Eccentricities(count) = axisPosition
                        Curvatures(count) = curvature
                        ' Marks that this sweep has stored a point, which turns on the duplicate
                        ' check above.
                        reversedStarted = BinaryResources.GetInt(0)
                    Else
                        Exit For
                    End If
                End If
            Next stepIndex
            '*********************************************************************************************************************************************
            '*********************************************************************************************************************************************

            For stepIndex = BinaryResources.GetInt(1) To iterations
                ' Walks the axis position back from endStrain to stepStrain, mirroring the first
                ' sweep. With endStrain 2.1, stepStrain 0.1 and 4 iterations, step 1 gives 2.1 -
                ' 2.0 * 1/4 = 1.6, and step 4 gives 0.1.
                axisPosition = endStrain + ((-endStrain) + stepStrain) * stepIndex / iterations
                ' Below or at the threshold the left fibers are the start node, and above it the
                ' bottom fibers are. The right fibers are the reference, with the strain held at
                ' startStrain.
                If axisPosition <= BinaryResources.GetDouble(8) Then
                    startNode = leftFibers.clone
                Else
                    startNode = bottomFibers.clone
                End If

                'setting up new value in case values are the same
                moment = BinaryResources.GetDouble(8) : axial = BinaryResources.GetDouble(8) : rebarCrossed = BinaryResources.GetInt(1)
                neutralAxis = LocateNeutralAxis(startStrain, axisPosition, rightFibers, startNode, concrete.StrainAtPeakStress, concrete.StrainAtYield, concrete.UltimateStrain, rebarNode, moment, axial, rebarCrossed, code, rebarPassed, curvature, section, confinedConcrete)

                ' As in the third sweep, only states with axial above the threshold are kept, and
                ' the first rejected state stops the loop.
                If axial > BinaryResources.GetDouble(8) Then
                    count = count + BinaryResources.GetInt(0)
                    ReDim Preserve Strains(count + BinaryResources.GetInt(0) - 1)
                    ReDim Preserve Capacities(count + BinaryResources.GetInt(0) - 1)

                    ReDim Preserve Depths(count + BinaryResources.GetInt(0) - 1)
                    ReDim Preserve Eccentricities(count + BinaryResources.GetInt(0) - 1)
                    ReDim Preserve Nodes(count + BinaryResources.GetInt(0) - 1)
                    ReDim Preserve IsActive(count + BinaryResources.GetInt(0) - 1)
                    ReDim Preserve Curvatures(count + BinaryResources.GetInt(0) - 1)

                    If rebarCrossed = True Then
                        IsActive(count) = BinaryResources.GetInt(0)
                        Nodes(count) = neutralAxis.clone
                    End If
                    Strains(count) = axial
                    Capacities(count) = Min(-moment, maxAxial)
                    Depths(count) = startStrain
                    Eccentricities(count) = axisPosition
                    Curvatures(count) = curvature
                Else
                    Exit For
                End If
            Next stepIndex

            'ADD AFICTITIOUS 0 POINT AFTER LAS VALUE CHANGES SO PLOT CAN RETURN INTO OBJECT
            count = count + BinaryResources.GetInt(0) 'x + 1
            ReDim Preserve Strains(count + BinaryResources.GetInt(0) - 1)
            ReDim Preserve Capacities(count + BinaryResources.GetInt(0) - 1)
            ReDim Preserve Depths(count + BinaryResources.GetInt(0) - 1)
            ReDim Preserve Eccentricities(count + BinaryResources.GetInt(0) - 1)
            ReDim Preserve Nodes(count + BinaryResources.GetInt(0) - 1)
            ReDim Preserve IsActive(count + BinaryResources.GetInt(0) - 1)
            ReDim Preserve Curvatures(count + BinaryResources.GetInt(0) - 1)
            ' The closing point repeats maxAxial, so the curve ends at the same capacity it
            ' started with at index 0.
            Capacities(count) = maxAxial

            ' The adjustment runs only when the code's GeneralType matches this resource value. It
            ' runs after every point has been stored and receives the extreme fibers and flags
            ' found at the start.
            If code.GeneralType = BinaryResources.GetInt(2) Then
                AS3600_2018_AdjustForPHI(PlasticPoint, leftFibers, rightFibers, bottomFibers, topFibers, fiberFlagA, fiberFlagB, concrete, steel, code, section, info)
            End If
        End Sub

#End Region
    End Class 'SectionState
End Module
