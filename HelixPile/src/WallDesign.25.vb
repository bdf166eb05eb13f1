' Computes bending and combined axial-moment checks for the wall elements at one station i, and
' writes the ratios and the capacities into the solution section sol. Each design routine first
' builds concrete sections from the wall's Diaphragm list. For each section it runs a SectionState
' to get an M-P envelope, copies the envelope's strains and capacities into the section, and reads
' the allowable top and bottom moments at zero axial load. It then loops over the elements that
' are not excluded. SlabIndex picks each element's section, and WALL_STR_CHECK ratios, together
' with an axial-moment ratio when the axial load is nonzero, are merged into StressCheck, while
' StressCheckM keeps the moment part. For GFRP walls when bUsePn is False, cracking moments Fr add
' a further ratio that can raise StressCheck. The last routine fills a section's user rebar layers
' from its top and bottom rebar rows.
Partial Module WallDesign

    ''' <summary>
    ''' Checks station i of a pile wall about two axes: sec and Mallow_top/bot go with sol.Moment,
    ''' and sec2 and Mallow_top2/bot2 go with sol.Displacement. Each element j must have an entry in
    ''' axialLoads, and its sol.SlabIndex(j) must lie within the Diaphragm bounds. Demands are
    ''' multiplied by Wt in the ratios, and capacities are divided by Wt when they are stored.
    ''' </summary>
    Public Sub Concrete_Pile_Mcapacity3D(ByVal i As Integer, ByRef sol As WallAnalysis3.WallSection, ByVal axialLoads() As Double,
                                         ByRef Mallow() As MaterialRoutines.Material, ByRef ep() As MaterialRoutines.Material, ByRef design As SummaryTableBuilder.DesignSection, ByRef code As ConcreteCodeDefaults.ConcreteCode,
                                         ByRef Wt As Double, ByRef wall As Wall, ByRef Pu As Double,
                                         ByRef bUsePn As Boolean, ByRef projInfo As ProjectInfoHelper.ProjectInfo2)


        Dim j As Integer


        Dim shear As New ShearDesign.ShearCalculator

        ' n is passed on three ways: it goes into shear.BarCount3, it drives the section building,
        ' and it selects SlabDesign.MaterialCodes(n) for each envelope.
        Dim n = design.ConcCodeIndex 'section lookup code for non-stirrup tie pile

        Dim codeId As Integer

        ' The code family sets codeId. Both the EC2 branch and the empty CSA branch leave it at 0.
        If code.IsACI Then
            codeId = BinaryResources.GetInt(3)
        ElseIf code.IsEC2 Then
            codeId = 0
        ElseIf code.IsCSA Then
        End If

        ' These values are set on the shear calculator before it is handed to
        ' Set_Dummy_ConcreteSectionsFromWall below.
        shear.LastStatus = codeId
        shear.BarCount3 = n

        ' All the per-section arrays hold it+1 entries, one for each Diaphragm entry. If Diaphragm
        ' has no entries, the upper bound is -1, so the arrays are empty and the section loop does
        ' not run.
        Dim it As Integer = wall.Diaphragm.GetUpperBound(0)
        Dim sec(it) As SectionModule.ConcreteSection
        Dim sec2(it) As SectionModule.ConcreteSection
        Dim state(it) As SectionAnalysis.SectionState
        Dim state2(it) As SectionAnalysis.SectionState
        Dim Mallow_top(it) As Double
        Dim Mallow_bot(it) As Double
        Dim Mallow_top2(it) As Double
        Dim Mallow_bot2(it) As Double

        ' sectionMode is passed to the section builder. One wall type class forces it to 0.
        Dim sectionMode As Integer = BinaryResources.GetInt(15)
        If wall.WallTypeClassIndex = BinaryResources.GetInt(37) Then
            sectionMode = 0
        End If

        ' These are output variables of the axial-and-moment lookup. They are shared by all
        ' elements, so each element overwrites the values left by the one before.
        Dim Pn, Pallow_Padjusted, Mallow_top_adjusted, Mallow_bot_adjusted As Double
        Dim Pn2, Pallow_Padjusted2, Mallow_top_adjusted2, Mallow_bot_adjusted2 As Double
        Dim Pz_Pn As Double

        ' Two arrays are built with the same arguments so that the first-axis and second-axis
        ' sections can be analysed independently of each other.
        Set_Dummy_ConcreteSectionsFromWall(shear, wall, sec, n, False, sectionMode, False, projInfo)
        Set_Dummy_ConcreteSectionsFromWall(shear, wall, sec2, n, False, sectionMode, False, projInfo)

        For j = 0 To it

            ' The order matters: set up the state, generate the envelope, copy the state's arrays
            ' into the section, and only then do the lookup, which receives only sec(j).
            state(j) = New SectionAnalysis.SectionState
            With state(j)
                .SetFromConcreteSection(sec(j), 0, True, True, True, 0, True, 1, Mallow, ep, projInfo) 'obtain sectional forces, M, V
            End With
            state(j).GenerateEnvelope(ep, Mallow, sec(j), SlabDesign.MaterialCodes(n), Pu, projInfo, False, False, 0) 'envelope of M,P diagram
            GeometryHelpers.Array_Copy(state(j).Strains, sec(j).AxialLoads, BinaryResources.GetDouble(3))
            GeometryHelpers.Array_Copy(state(j).Capacities, sec(j).BarDiametersY, BinaryResources.GetDouble(3))
            ' An axial load of 0 gives the pure-bending top and bottom capacities. Elements with
            ' zero axial load keep these values.
            SectionModule.DetermineAllowableMomentsFromEnvelope(sec(j), Mallow_top(j), Mallow_bot(j), 0, True) 'ultimate moments

            state2(j) = New SectionAnalysis.SectionState
            With state2(j)
                ' The only difference from the first state is the second argument, which comes
                ' from resource 12.
                .SetFromConcreteSection(sec2(j), BinaryResources.GetDouble(12), True, True, True, 0, True, 1, Mallow, ep, projInfo)
            End With
            state2(j).GenerateEnvelope(ep, Mallow, sec2(j), SlabDesign.MaterialCodes(n), Pu, projInfo, False, False, 0) 'envelope of M,P diagram
            GeometryHelpers.Array_Copy(state2(j).Strains, sec2(j).AxialLoads, BinaryResources.GetDouble(3))
            GeometryHelpers.Array_Copy(state2(j).Capacities, sec2(j).BarDiametersY, BinaryResources.GetDouble(3))
            ' These second-axis capacities at zero axial load feed the per-element blend below.
            SectionModule.DetermineAllowableMomentsFromEnvelope(sec2(j), Mallow_top2(j), Mallow_bot2(j), 0, True) 'ultimate moments


        Next

        'Design AntiCracking
        'Cracking Moments
        Dim Fr(it) As Double
        ' The flag selects the anti-cracking branch. It is True only for GFRP walls when bUsePn is
        ' False. Otherwise Fr stays all zeros and is never read.
        Dim AntiCrackingDesignSatisfied = False
        If wall.UseGFRP And bUsePn = False Then
            For j = 0 To it
                Fr(j) = CDbl(CodeSettings.CodeSetting.AASHTO_MinFactoredMoment_FromConcCracking(Mallow, sec(j), design.ProjectInfo, 0))
            Next
            AntiCrackingDesignSatisfied = True
        End If

        If Not AntiCrackingDesignSatisfied Then
            ' j runs over the element rows and i is the station column of every sol array. A
            ' Nothing Excluded array means no element is skipped.
            For j = 0 To sol.GetElementUpperBound()
                If sol.Excluded Is Nothing OrElse sol.Excluded(j, i) = False Then

                    ' Capacities come from the section that the element's SlabIndex selects, not
                    ' from index j.
                    Dim fc_bar_top As Double = Mallow_top(sol.SlabIndex(j))
                    Dim fc_bar_bot As Double = Mallow_bot(sol.SlabIndex(j))
                    'Determine Stress Check Ratio
                    sol.StressCheckM(j, i) = WALL_STR_CHECK(sol.Moment(j, i), fc_bar_top, fc_bar_bot, Wt)
                    ' This first value holds only the first-axis bending check. Later steps raise
                    ' it with Math.Max, but the axial branch below replaces it.
                    sol.StressCheck(j, i) = sol.StressCheckM(j, i) 'initialize W/ flexural check only

                    Dim fc_bar_top_B As Double = fc_bar_top
                    Dim fc_bar_bot_B As Double = fc_bar_bot
                    Dim fc_bar_top2 As Double = Mallow_top2(sol.SlabIndex(j))
                    Dim fc_bar_bot2 As Double = Mallow_bot2(sol.SlabIndex(j))

                    ' Displacement is treated as the moment about the second axis and checked
                    ' against that axis's capacities. The larger of the two axis ratios is kept.
                    sol.StressCheckM(j, i) = Math.Max(WALL_STR_CHECK(sol.Displacement(j, i), fc_bar_top2, fc_bar_bot2, Wt), sol.StressCheckM(j, i))

                    'Max StressCheckM
                    sol.StressCheck(j, i) = Math.Max(sol.StressCheckM(j, i), sol.StressCheck(j, i))

                    'Combine Stresses
                    Dim Mc As Double = System.Math.Sqrt(Math.Pow(sol.Moment(j, i), 2) + Math.Pow(sol.Displacement(j, i), 2))
                    ' Alpha stays 0 when there is no resultant moment, so the blended capacities
                    ' keep their first-axis values.
                    Dim Alpha As Double = 0

                    ' Mc is the resultant of the two axis moments. For example, 30 and 40 give 50.
                    ' When Mc is 0 no angle is taken and no combined check is made.
                    If Mc <> 0 Then

                        ' Alpha is the angle of the vector (Moment, Displacement) measured from
                        ' the x axis about the origin.
                        Alpha = GeometryHelpers.FindAnglefromX(sol.Moment(j, i), sol.Displacement(j, i), 0, 0)

                        'Combine Bar Stresses
                        fc_bar_top_B = Math.Sqrt(Math.Pow(fc_bar_top, 2) * Math.Pow(Math.Abs(Math.Cos(Alpha)), 2) + Math.Pow(fc_bar_top2, 2) * Math.Pow(Math.Abs(Math.Sin(Alpha)), 2))
                        ' Squaring the cosine and sine makes the Abs used in the top formula make
                        ' no difference, so both lines blend in the same way.
                        fc_bar_bot_B = Math.Sqrt(Math.Pow(fc_bar_bot, 2) * Math.Pow(Math.Cos(Alpha), 2) + Math.Pow(fc_bar_bot2, 2) * Math.Pow(Math.Sin(Alpha), 2))

                        'Combine Stresses
                        sol.StressCheckM(j, i) = Math.Max(WALL_STR_CHECK(Mc, fc_bar_top_B, fc_bar_bot_B, Wt), sol.StressCheckM(j, i))

                        'Max StressCheckM
                        sol.StressCheck(j, i) = Math.Max(sol.StressCheckM(j, i), sol.StressCheck(j, i))

                    End If

                    'axial-moment stress ratio
                    If axialLoads(j) <> 0 Then
                        'Flexural Design
                        SectionModule.DetermineAllowableMomentsFromEnvelope(sec(sol.SlabIndex(j)), fc_bar_top, fc_bar_bot, axialLoads(j), True)
                        ' With a nonzero axial load, both sections are looked up again at that
                        ' load. This overwrites the zero-axial capacities, and the overwritten
                        ' values are the ones stored as capacities at the end of the loop.
                        SectionModule.DetermineAllowableMomentsFromEnvelope(sec2(sol.SlabIndex(j)), fc_bar_top2, fc_bar_bot2, axialLoads(j), True)

                        ' The combined moment check and the interaction ratio need a resultant
                        ' moment. The branch without a resultant uses only the first section.
                        If Mc <> 0 Then

                            'Combine Stresses
                            fc_bar_top_B = Math.Sqrt(Math.Pow(fc_bar_top, 2) * Math.Pow(Math.Abs(Math.Cos(Alpha)), 2) + Math.Pow(fc_bar_top2, 2) * Math.Pow(Math.Abs(Math.Sin(Alpha)), 2))
                            fc_bar_bot_B = Math.Sqrt(Math.Pow(fc_bar_bot, 2) * Math.Pow(Math.Cos(Alpha), 2) + Math.Pow(fc_bar_bot2, 2) * Math.Pow(Math.Sin(Alpha), 2))

                            ' This replaces the bending ratio, rather than taking a Math.Max with
                            ' it, so the result reflects capacities at the element's axial load.
                            Dim M_StressCheck = WALL_STR_CHECK(Mc, fc_bar_top_B, fc_bar_bot_B, Wt)
                            sol.StressCheckM(j, i) = M_StressCheck

                            sec(it).DetermineAllowableAxialAndMomentsFromEnvelopeAndLoadVector(sec(sol.SlabIndex(j)), Pn, Pallow_Padjusted, Mallow_top_adjusted, Mallow_bot_adjusted, sol.Moment(j, i), axialLoads(j), False)
                            ' This call does for the second axis what the call before it does for
                            ' the first, using Displacement as the moment demand. Its outputs go
                            ' into the variables ending in 2.
                            sec2(it).DetermineAllowableAxialAndMomentsFromEnvelopeAndLoadVector(sec2(sol.SlabIndex(j)), Pn2, Pallow_Padjusted2, Mallow_top_adjusted2, Mallow_bot_adjusted2, sol.Displacement(j, i), axialLoads(j), False)

                            ' The adjusted values from both axes are blended by the angle. At
                            ' Alpha 0 the result is the first-axis value, and at 90 degrees it is
                            ' the second-axis value.
                            Dim Mn_B As Double = Math.Abs(Pallow_Padjusted * Math.Cos(Alpha)) + Math.Abs(Pallow_Padjusted2 * Math.Sin(Alpha))

                            Try
                                ' The ratio compares the length of the demand vector (Mc, P) with
                                ' the length of the capacity vector (Pn, Mn_B). For example, with
                                ' Wt 1, a demand of (30, 40) and a capacity of (60, 80), the
                                ' result is 50 / 100 = 0.5.
                                Pz_Pn = Wt * Math.Sqrt(Math.Pow(Mc, 2) + Math.Pow(axialLoads(j), 2)) / Math.Sqrt(Math.Pow(Pn, 2) + Math.Pow(Mn_B, 2))
                            Catch ex As System.Exception
                                ' The fallback from resource 88 is used only if an exception is
                                ' raised while the ratio is being computed.
                                Pz_Pn = BinaryResources.GetDouble(88)
                            End Try

                        Else
                            ' With no resultant moment, only the axial ratio counts toward
                            ' StressCheck.
                            sol.StressCheckM(j, i) = 0

                            sec(it).DetermineAllowableAxialAndMomentsFromEnvelopeAndLoadVector(sec(sol.SlabIndex(j)), Pn, Pallow_Padjusted, Mallow_top_adjusted, Mallow_bot_adjusted, sol.Moment(j, i), axialLoads(j), False)

                            ' For example, with Wt 1, an axial load of 50 and Pn 200, the result
                            ' is 0.25.
                            Pz_Pn = Wt * Math.Abs(axialLoads(j) / Pn)
                        End If

                        'Generate Worst Case Stress Check Ratio
                        sol.StressCheck(j, i) = Math.Max(sol.StressCheckM(j, i), Pz_Pn) 'trying to take into account combined stress

                        'Note that if axial load is compression, we need to use Mpos to find actual moment acting on member and confirm it's less than corresponding capacities
                        'Note that if axial load is tension, we need to use Mneg to find actual moment acting on member and confirm it's less than corresponding capacities

                    End If

                    ' With user rebars the two faces keep separate capacities. Otherwise both
                    ' stored capacities come from the top value. For example, a top capacity of
                    ' 120 with Wt 2 stores 60.
                    If sec(sol.SlabIndex(j)).UseUserRebars = True Then
                        sol.CapacityNegative(j, i) = fc_bar_top / Wt
                        sol.CapacityPositive(j, i) = fc_bar_bot / Wt

                    Else
                        sol.CapacityNegative(j, i) = fc_bar_top / Wt
                        sol.CapacityPositive(j, i) = fc_bar_top / Wt
                    End If

                End If
            Next
        Else 'ANTI CRACKING DESIGN 

            ' The anti-cracking branch checks only the first axis. The sec2 results and
            ' sol.Displacement are not used here.
            For j = 0 To sol.GetElementUpperBound()
                Dim tw_cp = Wt
                If sol.Excluded Is Nothing OrElse sol.Excluded(j, i) = False Then


                    Dim fc_bar_top As Double = Mallow_top(sol.SlabIndex(j))
                    Dim fc_bar_bot As Double = Mallow_bot(sol.SlabIndex(j))

                    'Determine Stress Check Ratio
                    If sec(sol.SlabIndex(j)).UseUserRebars = True Then
                        ' Without user rebars, the top capacity is used for both faces in the
                        ' check.
                        sol.StressCheckM(j, i) = WALL_STR_CHECK(sol.Moment(j, i), fc_bar_top, fc_bar_bot, tw_cp)
                    Else
                        sol.StressCheckM(j, i) = WALL_STR_CHECK(sol.Moment(j, i), fc_bar_top, fc_bar_top, tw_cp)
                    End If

                    sol.StressCheck(j, i) = sol.StressCheckM(j, i)

                    If axialLoads(j) <> 0 Then
                        'Flexural Design


                        SectionModule.DetermineAllowableMomentsFromEnvelope(sec(sol.SlabIndex(j)), fc_bar_top, fc_bar_bot, axialLoads(j), True)
                        ' The same face rule is applied again after the capacities are looked up
                        ' at the element's axial load.
                        Dim t = WALL_STR_CHECK(sol.Moment(j, i), fc_bar_top, If(sec(sol.SlabIndex(j)).UseUserRebars, fc_bar_bot, fc_bar_top), tw_cp)
                        sol.StressCheckM(j, i) = t

                        sec(it).DetermineAllowableAxialAndMomentsFromEnvelopeAndLoadVector(sec(sol.SlabIndex(j)), Pn, Pallow_Padjusted, Mallow_top_adjusted, Mallow_bot_adjusted, sol.Moment(j, i), axialLoads(j), False)

                        Try
                            ' Each ratio is normalised by its own capacity and the results are
                            ' combined as a root sum of squares. For example, with Wt 1, M/Mallow
                            ' = 30/60 and P/Pn = 40/100 give sqrt(0.25 + 0.16), which is 0.64.
                            Pz_Pn = Wt * Math.Sqrt(Math.Pow(sol.Moment(j, i) / Pallow_Padjusted, 2) + Math.Pow(axialLoads(j) / Pn, 2))
                        Catch ex As System.Exception
                            Pz_Pn = BinaryResources.GetDouble(88)
                        End Try

                        'Generate Worst Case Stress Check Ratio
                        sol.StressCheck(j, i) = Math.Max(sol.StressCheckM(j, i), Pz_Pn)

                    End If


                    'CHECK ANTI CRACKING CONDITION
                    If Math.Abs(sol.Moment(j, i)) > Math.Min(Fr(sol.SlabIndex(j)), If(sec(sol.SlabIndex(j)).UseUserRebars, fc_bar_bot, fc_bar_top) / Wt) Then
                        ' The limit uses the positive capacity found above for this element, which
                        ' is the value stored at the end of this iteration. The
                        ' ratio is |M| over the smaller of Fr and that value. For example, |M| 90,
                        ' Fr 60 and capacity/Wt 80 give 90 / 60 = 1.5.
                        Dim AR_Der = Math.Abs(sol.Moment(j, i)) / Math.Min(Fr(sol.SlabIndex(j)), If(sec(sol.SlabIndex(j)).UseUserRebars, fc_bar_bot, fc_bar_top) / Wt)

                        ' A NaN ratio is replaced before it reaches Math.Max, because Math.Max
                        ' would otherwise pass the NaN on.
                        If Double.IsNaN(AR_Der) Then
                            AR_Der = BinaryResources.GetDouble(88)
                        End If

                        sol.StressCheck(j, i) = Math.Max(sol.StressCheck(j, i), AR_Der)
                        sol.StressCheckM(j, i) = AR_Der
                    End If

                    ' The second check always uses the top capacity. Without user rebars it
                    ' repeats the first check. If both checks trigger, StressCheckM keeps this
                    ' later ratio.
                    If Math.Abs(sol.Moment(j, i)) > Math.Min(Fr(sol.SlabIndex(j)), fc_bar_top / Wt) Then
                        Dim AR_Der = Math.Abs(sol.Moment(j, i)) / Math.Min(Fr(sol.SlabIndex(j)), fc_bar_top / Wt)

                        If Double.IsNaN(AR_Der) Then
                            AR_Der = BinaryResources.GetDouble(88)
                        End If

                        sol.StressCheck(j, i) = Math.Max(sol.StressCheck(j, i), AR_Der)
                        sol.StressCheckM(j, i) = AR_Der
                    End If

                    ' These are the same capacities as in the strength branch, divided by tw_cp,
                    ' which holds the same value as Wt.
                    If sec(sol.SlabIndex(j)).UseUserRebars = True Then
                        sol.CapacityNegative(j, i) = fc_bar_top / tw_cp
                        sol.CapacityPositive(j, i) = fc_bar_bot / tw_cp
                    Else
                        sol.CapacityNegative(j, i) = fc_bar_top / tw_cp
                        sol.CapacityPositive(j, i) = fc_bar_top / tw_cp
                    End If

                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' Designs a diaphragm wall's Mcapacity.
    ''' </summary>
    ''' <param name="i">station index.</param>
    ''' <param name="wall">input wall (by ref)</param>
    ''' <param name="axialLoads">axial load of each element.</param>
    ''' <param name="Mallow">first material set passed to the section routines.</param>
    ''' <param name="ep">second material set passed to the section routines.</param>
    ''' <param name="design">design section holding the code index and project info.</param>
    ''' <param name="code">concrete design code.</param>
    ''' <param name="Wt">width used in the stress ratios.</param>
    ''' <param name="sol">solution from earth pressure analysis.</param>
    ''' <param name="Pu">axial load passed to the envelope generation.</param>
    ''' <param name="bUsePn">use pn (axial for strength)?</param>
    ''' <remarks></remarks>
    Public Sub DiaphragmWall_Mcapacity(ByVal i As Integer, ByRef wall As Wall, ByVal axialLoads() As Double, ByRef Mallow() As MaterialRoutines.Material, ByRef ep() As MaterialRoutines.Material, ByRef design As SummaryTableBuilder.DesignSection, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef Wt As Double, ByRef sol As WallAnalysis3.WallSection, ByRef Pu As Double, ByRef bUsePn As Boolean)

        ' The same flow as the pile routine, but for a single bending axis, with sections built
        ' according to the wall type class.
        Dim shear As New ShearDesign.ShearCalculator

        Dim j As Integer
        Dim codeId As Integer

        ' n goes into the shear calculator, the section builder and the material code lookup, as
        ' in the pile routine.
        Dim n = design.ConcCodeIndex 'section lookup code for DWSG

        ' codeId stays 0 for any code that is neither ACI nor EC2.
        If code.IsACI Then
            codeId = BinaryResources.GetInt(3)
        ElseIf code.IsEC2 Then
            codeId = 0
        End If

        shear.LastStatus = codeId
        shear.BarCount3 = n

        ' There is one section, state and capacity pair for each Diaphragm entry. An empty
        ' Diaphragm gives empty arrays.
        Dim it As Integer = wall.Diaphragm.GetUpperBound(0)
        Dim sec(it) As SectionModule.ConcreteSection
        Dim state(it) As SectionAnalysis.SectionState
        Dim Mallow_top(it) As Double
        Dim Mallow_bot(it) As Double

        Dim Pn, Pallow_Padjusted, Mallow_top_adjusted, Mallow_bot_adjusted As Double
        Dim Pz_Pn As Double

        ' Three wall type classes select section modes 0, 1 and the resource value. Each passes
        ' True for the two flags, whereas the pile routine passes False.
        Select Case wall.WallTypeClassIndex
            Case BinaryResources.GetInt(42)
                Set_Dummy_ConcreteSectionsFromWall(shear, wall, sec, n, True, 0, True, design.ProjectInfo)
            Case BinaryResources.GetInt(75)
                Set_Dummy_ConcreteSectionsFromWall(shear, wall, sec, n, True, 1, True, design.ProjectInfo)
            Case BinaryResources.GetInt(76)
                Set_Dummy_ConcreteSectionsFromWall(shear, wall, sec, n, True, BinaryResources.GetInt(3), True, design.ProjectInfo)
        End Select

        For j = 0 To it

            state(j) = New SectionAnalysis.SectionState
            With state(j)
                ' The fifth flag here is False, whereas the pile routine passes True.
                .SetFromConcreteSection(sec(j), 0, True, True, False, 0, True, 1, Mallow, ep, design.ProjectInfo) 'obtain sectional forces, M, V
            End With


            state(j).GenerateEnvelope(ep, Mallow, sec(j), SlabDesign.MaterialCodes(n), Pu, design.ProjectInfo, False, False, 0) 'envelope of M,P diagram
            GeometryHelpers.Array_Copy(state(j).Strains, sec(j).AxialLoads, BinaryResources.GetDouble(3))
            GeometryHelpers.Array_Copy(state(j).Capacities, sec(j).BarDiametersY, BinaryResources.GetDouble(3))
            ' The outputs are read in the order (bottom, top), the reverse of the pile routine.
            ' The axial lookups below use the same order.
            SectionModule.DetermineAllowableMomentsFromEnvelope(sec(j), Mallow_bot(j), Mallow_top(j), 0, True) 'ultimate moments
        Next


        'Design AntiCracking
        'Cracking Moments
        Dim Fr(it) As Double
        ' As in the pile routine, this flag selects the anti-cracking branch, and Fr is filled
        ' only in that case.
        Dim AntiCrackingDesignSatisfied = False

        If wall.UseGFRP And bUsePn = False Then
            For j = 0 To it
                Fr(j) = CDbl(CodeSettings.CodeSetting.AASHTO_MinFactoredMoment_FromConcCracking(Mallow, sec(j), design.ProjectInfo, 0))
            Next
            AntiCrackingDesignSatisfied = True
        End If

        If AntiCrackingDesignSatisfied = False Then

            For j = 0 To sol.GetElementUpperBound()
                ' Here Excluded is indexed directly, so sol.Excluded must be allocated before this
                ' routine runs.
                If sol.Excluded(j, i) = False Then

                    ' Abs makes the zero-axial capacities positive whatever sign the envelope
                    ' lookup returns.
                    Dim fc_bar_top = Math.Abs(Mallow_top(sol.SlabIndex(j)))
                    Dim fc_bar_bot = Math.Abs(Mallow_bot(sol.SlabIndex(j)))

                    'Determine Stress Check Ratio
                    sol.StressCheckM(j, i) = WALL_STR_CHECK(sol.Moment(j, i), fc_bar_top, fc_bar_bot, Wt)
                    sol.StressCheck(j, i) = sol.StressCheckM(j, i) 'initialize W/ flexural check only

                    If axialLoads(j) <> 0 Then
                        'Flexural Design
                        SectionModule.DetermineAllowableMomentsFromEnvelope(sec(sol.SlabIndex(j)), fc_bar_bot, fc_bar_top, axialLoads(j), True)
                        'Determine Stress Check Ratio
                        Dim t = WALL_STR_CHECK(sol.Moment(j, i), fc_bar_top, fc_bar_bot, Wt)
                        ' The bending ratio is recomputed with the capacities at the element's
                        ' axial load, and it replaces the zero-axial ratio.
                        sol.StressCheckM(j, i) = t

                        'Will need to consider tension-moment interaction
                        sec(it).DetermineAllowableAxialAndMomentsFromEnvelopeAndLoadVector(sec(sol.SlabIndex(j)), Pn, Pallow_Padjusted, Mallow_top_adjusted, Mallow_bot_adjusted, sol.Moment(j, i), axialLoads(j), False)

                        Try
                            ' Demand and capacity are compared as vector lengths. For example,
                            ' with Wt 1, a demand of (30, 40) and a capacity of (Pn 60,
                            ' Pallow_Padjusted 80), the result is 50 / 100 = 0.5.
                            Pz_Pn = Wt * Math.Sqrt(Math.Pow(sol.Moment(j, i), 2) + Math.Pow(axialLoads(j), 2)) / Math.Sqrt(Math.Pow(Pn, 2) + Math.Pow(Pallow_Padjusted, 2))
                        Catch ex As System.Exception
                            Pz_Pn = BinaryResources.GetDouble(88)
                        End Try

                        'Generate Worst Case Stress Check Ratio
                        sol.StressCheck(j, i) = Math.Max(sol.StressCheckM(j, i), Pz_Pn)
                    End If

                    ' In this routine the positive capacity comes from the top value and the
                    ' negative capacity from the bottom value.
                    sol.CapacityPositive(j, i) = fc_bar_top / Wt

                    sol.CapacityNegative(j, i) = fc_bar_bot / Wt

                End If
            Next
        Else
            ' This branch repeats the strength checks of the other branch, then adds two cracking
            ' checks, one for each face.
            For j = 0 To sol.GetElementUpperBound()
                If sol.Excluded(j, i) = False Then

                    Dim fc_bar_top = Math.Abs(Mallow_top(sol.SlabIndex(j)))
                    Dim fc_bar_bot = Math.Abs(Mallow_bot(sol.SlabIndex(j)))

                    'Determine Stress Check Ratio
                    sol.StressCheckM(j, i) = WALL_STR_CHECK(sol.Moment(j, i), fc_bar_top, fc_bar_bot, Wt)
                    sol.StressCheck(j, i) = sol.StressCheckM(j, i) 'initialize W/ flexural check only

                    If axialLoads(j) <> 0 Then
                        'Flexural Design
                        SectionModule.DetermineAllowableMomentsFromEnvelope(sec(sol.SlabIndex(j)), fc_bar_bot, fc_bar_top, axialLoads(j), True)
                        'Determine Stress Check Ratio
                        Dim t = WALL_STR_CHECK(sol.Moment(j, i), fc_bar_top, fc_bar_bot, Wt)
                        sol.StressCheckM(j, i) = t

                        'Will need to consider tension-moment interaction
                        sec(it).DetermineAllowableAxialAndMomentsFromEnvelopeAndLoadVector(sec(sol.SlabIndex(j)), Pn, Pallow_Padjusted, Mallow_top_adjusted, Mallow_bot_adjusted, sol.Moment(j, i), axialLoads(j), False)

                        Try
                            Pz_Pn = Wt * Math.Sqrt(Math.Pow(sol.Moment(j, i), 2) + Math.Pow(axialLoads(j), 2)) / Math.Sqrt(Math.Pow(Pn, 2) + Math.Pow(Pallow_Padjusted, 2))
                        Catch ex As System.Exception
                            Pz_Pn = BinaryResources.GetDouble(88)
                        End Try

                        'Generate Worst Case Stress Check Ratio
                        sol.StressCheck(j, i) = Math.Max(sol.StressCheckM(j, i), Pz_Pn)
                    End If

                    'CHECK ANTI CRACKING CONDITION
                    Dim AR_Der As Double
                    ' As in the pile routine, the limits use the capacities found above for this
                    ' element, the same values stored at the end of this iteration.
                    If Math.Abs(sol.Moment(j, i)) > Math.Min(Fr(sol.SlabIndex(j)), fc_bar_top / Wt) Then
                        ' The cracking ratio divides |M| by the smaller of Fr and the top capacity
                        ' per unit Wt. For example, |M| 90, Fr 60 and a capacity of 80 give 1.5.
                        AR_Der = Math.Abs(sol.Moment(j, i)) / Math.Min(Fr(sol.SlabIndex(j)), fc_bar_top / Wt)

                        If Double.IsNaN(AR_Der) Then
                            AR_Der = BinaryResources.GetDouble(88)
                        End If

                        sol.StressCheck(j, i) = Math.Max(sol.StressCheck(j, i), AR_Der)
                        sol.StressCheckM(j, i) = AR_Der

                    End If

                    ' This is the same check against the bottom capacity. If both checks trigger,
                    ' StressCheckM keeps the bottom ratio and StressCheck keeps the larger of the
                    ' two.
                    If Math.Abs(sol.Moment(j, i)) > Math.Min(Fr(sol.SlabIndex(j)), fc_bar_bot / Wt) Then
                        AR_Der = Math.Abs(sol.Moment(j, i)) / Math.Min(Fr(sol.SlabIndex(j)), fc_bar_bot / Wt)

                        If Double.IsNaN(AR_Der) Then
                            AR_Der = BinaryResources.GetDouble(88)
                        End If

                        sol.StressCheck(j, i) = Math.Max(sol.StressCheck(j, i), AR_Der)
                        sol.StressCheckM(j, i) = AR_Der

                    End If

                    ' These are stored per unit Wt with the same face mapping as the strength
                    ' branch.
                    sol.CapacityPositive(j, i) = fc_bar_top / Wt

                    sol.CapacityNegative(j, i) = fc_bar_bot / Wt


                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Generates user rebars in ReinforcementLayers for a provided concrete wall.
    ''' </summary>
    ''' <param name="wall">input section (by ref)</param>
    ''' <remarks>for a concrete rectangular section</remarks>
    Public Sub ConcreteRect_DetermineUserBarsFromWall(ByRef wall As SectionModule.ConcreteSection)

        'Rebar Rows: Tension and Compression Reinforcing
        Dim ite = wall.RStop.GetUpperBound(0)
        ' ite and itc are the upper bounds of the top and bottom rebar rows. An empty row array
        ' gives -1 and adds no layers.
        Dim itc = wall.RSbot.GetUpperBound(0)

        'add rebar rows to user defined rebar cage array
        wall.UserRebars.Clear()
        ' The list is cleared first, so layer i sits at list position i. The bottom rows then
        ' follow from index ite + 1 onward.
        For i = 0 To ite
            wall.UserRebars.Add(New SectionModule.ReinforcementLayer)
            wall.UserRebars(i).Cover = wall.RStop(i).CentreCoord
            ' CInt rounds Position2 to the nearest whole number, sending halves to the even
            ' number.
            wall.UserRebars(i).nBars = CInt(wall.RStop(i).Position2)
            wall.UserRebars(i).Bar = wall.RStop(i).Bar
            ' Y is measured from mid-height with top layers above zero. For example, Height 600
            ' and CentreCoord 75 give Y1 225. Y2 equals Y1, so each layer is horizontal.
            wall.UserRebars(i).Y1 = wall.Height / 2 - wall.RStop(i).CentreCoord
            wall.UserRebars(i).Y2 = wall.UserRebars(i).Y1

            ' The layer spans the flange width, set in from each edge by the same resource value.
            wall.UserRebars(i).X1 = -wall.FlangeWidth / 2 + BinaryResources.GetDouble(9)
            wall.UserRebars(i).X2 = wall.FlangeWidth / 2 - BinaryResources.GetDouble(9)
        Next

        ' jj walks RSbot from 0 while i continues the list index after the top layers.
        Dim jj = -1
        For i = ite + 1 To ite + itc + 1
            jj = jj + 1
            wall.UserRebars.Add(New SectionModule.ReinforcementLayer)
            wall.UserRebars(i).Cover = wall.RSbot(jj).CentreCoord
            wall.UserRebars(i).nBars = CInt(wall.RSbot(jj).Position2)
            wall.UserRebars(i).Bar = wall.RSbot(jj).Bar
            ' Bottom layers sit below mid-height. For example, Height 600 and CentreCoord 75 give
            ' Y1 -225.
            wall.UserRebars(i).Y1 = -wall.Height / 2 + wall.RSbot(jj).CentreCoord
            wall.UserRebars(i).Y2 = wall.UserRebars(i).Y1

            wall.UserRebars(i).X1 = -wall.FlangeWidth / 2 + BinaryResources.GetDouble(9)
            wall.UserRebars(i).X2 = wall.FlangeWidth / 2 - BinaryResources.GetDouble(9)
        Next

    End Sub

End Module
