' Computes a net pressure at each wall node on two faces, A and B, for one stage. It weights
' spring reactions, surcharge, earthquake, water, wave and seismic arrays held by a WallSolver
' with widths chosen from each node's elevation against the excavation level. The three
' Place_TotalPres routines share that width selection and the soil formula and differ in how they
' treat water. The base form also repairs NaN active reactions inside the solver, the total-stress
' form drops water where a spring has SoilType 1 and is active, and the third zeroes one water
' array over the first IgnoredNodes nodes. Results go into caller-owned arrays indexed 1 to
' NodeCount, while the section-level routines walk walls and stages, either zeroing one
' excavation-level spring per stage or delegating per stage.
Partial Module SoilSpringSetup


    ''' <summary>
    ''' Fills PressA and PressB at indices 1 through NodeCount, so both arrays need an upper bound
    ''' of at least NodeCount, and index 0 is left untouched. Side picks both the width pattern at
    ''' and below ExcLevel and which factor of each A/B pair applies. With SignedFactors False each
    ''' loading pair uses fixed factors; with True the net of each pair is scaled by a factor chosen
    ''' from its sign. The ByRef factor arguments are only read.
    ''' </summary>
    Public Sub Place_TotalPres_Base(ByVal Stage As Integer, ByRef Solver As WallAnalysis.WallSolver, ByRef PressA() As Double, ByRef PressB() As Double, ByVal ExcLevel As Double, ByVal Side As Integer, ByVal WaterFactorA As Double, ByVal WaterFactorB As Double, ByVal SignedFactors As Boolean, ByRef WaveFactorA As Double, ByRef WaveFactorB As Double, ByRef SeismicFactorA As Double, ByRef SeismicFactorB As Double)
        Dim Slope_Act As Double
        Dim Slope_Pass As Double
        Dim Slope_Wat As Double
        Dim Place_Wat As Double
        Dim Place_Act As Double
        Dim Place_Pass As Double
        Dim i As Integer

        Dim Slope As Double
        Dim Start As Double
        Dim Kh As Double
        Dim Kv As Double
        Dim Cc As Double
        Dim Phi As Double

        ' Side 1 or less gives the A factor to the first array of each pair and the B factor to
        ' the second; other sides swap them. Example with WaterFactorA 1.2 and WaterFactorB 0.8:
        ' Side 1 gives Slope 1.2 and Start 0.8, Side 2 gives 0.8 and 1.2. These six values are
        ' used only when SignedFactors is False.
        If Side <= 1 Then
            Slope = WaterFactorA
            Start = WaterFactorB
            Kh = WaveFactorA
            Kv = WaveFactorB
            Cc = SeismicFactorA
            Phi = SeismicFactorB
        Else
            Slope = WaterFactorB
            Start = WaterFactorA
            Kh = WaveFactorB
            Kv = WaveFactorA
            Cc = SeismicFactorB
            Phi = SeismicFactorA
        End If

        Dim wh As Double
        Dim ph As Double
        Dim pv As Double
        Dim SlopeAct As Object
        Dim SlopePass As Object

        ' Each node picks its multipliers from its elevation against ExcLevel. Above it all eight
        ' take Spacing. Below it the active, passive and water terms take Sact, Spass and Swater,
        ' with active and passive swapped when Side is over 1. At exactly ExcLevel face A keeps
        ' Spacing while face B takes the below-level values. SlopePass is Sact at and below the
        ' level on both sides.
        For i = 1 To Solver.NodeCount()

            If Side <= 1 Then
                ' The comparison is exact, so the middle branch runs only for a node whose
                ' elevation equals ExcLevel exactly. If none of the three comparisons holds, as
                ' with a NaN elevation, the multipliers keep the previous node's values.
                If Solver.RES.EL(i) > ExcLevel Then
                    Slope_Act = Solver.Spacing
                    Place_Act = Solver.Spacing
                    Slope_Pass = Solver.Spacing
                    Place_Pass = Solver.Spacing
                    Slope_Wat = Solver.Spacing
                    Place_Wat = Solver.Spacing
                    SlopeAct = Solver.Spacing
                    SlopePass = Solver.Spacing
                ElseIf Solver.RES.EL(i) = ExcLevel Then
                    Slope_Act = Solver.Spacing
                    Place_Act = Solver.Sact
                    Slope_Pass = Solver.Spacing
                    Place_Pass = Solver.Spass
                    Slope_Wat = Solver.Spacing
                    Place_Wat = Solver.Swater
                    SlopeAct = Solver.Spacing
                    SlopePass = Solver.Sact

                ElseIf Solver.RES.EL(i) < ExcLevel Then
                    Slope_Act = Solver.Sact
                    Place_Act = Solver.Sact
                    Slope_Pass = Solver.Spass
                    Place_Pass = Solver.Spass
                    Slope_Wat = Solver.Swater
                    Place_Wat = Solver.Swater
                    SlopeAct = Solver.Sact
                    SlopePass = Solver.Sact

                End If
            Else
                ' Mirror of the branch above: Place_Act and Place_Pass at the level, and Slope_Act
                ' and Slope_Pass below it, trade Sact for Spass, while the water widths and
                ' SlopeAct and SlopePass are the same as for Side 1 or less.
                If Solver.RES.EL(i) > ExcLevel Then
                    Slope_Act = Solver.Spacing
                    Place_Act = Solver.Spacing
                    Slope_Pass = Solver.Spacing
                    Place_Pass = Solver.Spacing
                    Slope_Wat = Solver.Spacing
                    Place_Wat = Solver.Spacing
                    SlopeAct = Solver.Spacing
                    SlopePass = Solver.Spacing
                ElseIf Solver.RES.EL(i) = ExcLevel Then
                    Slope_Act = Solver.Spacing
                    Place_Act = Solver.Spass
                    Slope_Pass = Solver.Spacing
                    Place_Pass = Solver.Sact
                    Slope_Wat = Solver.Spacing
                    Place_Wat = Solver.Swater
                    SlopeAct = Solver.Spacing
                    SlopePass = Solver.Sact

                ElseIf Solver.RES.EL(i) < ExcLevel Then
                    Slope_Act = Solver.Spass
                    Place_Act = Solver.Spass
                    Slope_Pass = Solver.Sact
                    Place_Pass = Solver.Sact
                    Slope_Wat = Solver.Swater
                    Place_Wat = Solver.Swater
                    SlopeAct = Solver.Sact
                    SlopePass = Solver.Sact

                End If


            End If

            ' Face A adds its active reaction times Slope_Act and surcharge K and earthquake Ac
            ' times SlopeAct, then subtracts the passive reaction times Slope_Pass. Face B does
            ' the same with the B springs, surcharge L, earthquake Ad and the Place and SlopePass
            ' multipliers. Example: active R 10, passive R 4, surcharge 2, earthquake 0 and all
            ' multipliers 1 give 10 + 2 - 4 + 0 = 8.
            PressA(i) = Slope_Act * Solver.ActiveSpringsA(i).R(Stage) + SlopeAct * Solver.SurchargeK(i, Stage) - Solver.PassiveSpringsA(i).R(Stage) * Slope_Pass + SlopeAct * Solver.EarthquakeAc(i, Stage)
            PressB(i) = Place_Act * Solver.ActiveSpringsB(i).R(Stage) + SlopePass * Solver.SurchargeL(i, Stage) - Solver.PassiveSpringsB(i).R(Stage) * Place_Pass + SlopePass * Solver.EarthquakeAd(i, Stage)
            ' Only a NaN on face A starts the repair, and only interior nodes are repaired,
            ' because the end nodes lack a neighbour on one side. A NaN active reaction on either
            ' face becomes the mean of its neighbours, so 4 and 6 give 5. That value is written
            ' back into the solver's spring, so later readers of that stage see it. Both faces are
            ' then recomputed, and a NaN from another term or from a NaN neighbour stays.
            If Double.IsNaN(PressA(i)) Then
                If i > 1 And i < Solver.NodeCount() Then
                    If Double.IsNaN(Solver.ActiveSpringsA(i).R(Stage)) Then Solver.ActiveSpringsA(i).R(Stage) = 0.5 * (Solver.ActiveSpringsA(i - 1).R(Stage) + Solver.ActiveSpringsA(i + 1).R(Stage))
                    If Double.IsNaN(Solver.ActiveSpringsB(i).R(Stage)) Then Solver.ActiveSpringsB(i).R(Stage) = 0.5 * (Solver.ActiveSpringsB(i - 1).R(Stage) + Solver.ActiveSpringsB(i + 1).R(Stage))
                    PressA(i) = Slope_Act * Solver.ActiveSpringsA(i).R(Stage) + SlopeAct * Solver.SurchargeK(i, Stage) - Solver.PassiveSpringsA(i).R(Stage) * Slope_Pass + SlopeAct * Solver.EarthquakeAc(i, Stage)
                    PressB(i) = Place_Act * Solver.ActiveSpringsB(i).R(Stage) + SlopePass * Solver.SurchargeL(i, Stage) - Solver.PassiveSpringsB(i).R(Stage) * Place_Pass + SlopePass * Solver.EarthquakeAd(i, Stage)

                End If
            End If

            ' Unsigned mode: each of the three pairs adds its first array times one factor minus
            ' its second array times the other. The same bracket goes to both faces, weighted by
            ' Slope_Wat on A and Place_Wat on B. Example for water with Slope 1.2, Start 0.8, O 30
            ' and P 10: 1.2*30 - 0.8*10 = 28, before the width.
            If Not SignedFactors Then

                PressA(i) += Slope_Wat * (Slope * Solver.WaterPressureO(i, Stage) - Start * Solver.WaterPressureP(i, Stage))
                PressB(i) += Place_Wat * (Slope * Solver.WaterPressureO(i, Stage) - Start * Solver.WaterPressureP(i, Stage))
                PressA(i) += Slope_Wat * (Kh * Solver.WaveLoad(i, Stage) - Kv * Solver.LoadZ(i, Stage))
                PressB(i) += Place_Wat * (Kh * Solver.WaveLoad(i, Stage) - Kv * Solver.LoadZ(i, Stage))
                PressA(i) += Slope_Wat * (Cc * Solver.WaveAa(i, Stage) - Phi * Solver.SeismicAb(i, Stage))
                PressB(i) += Place_Wat * (Cc * Solver.WaveAa(i, Stage) - Phi * Solver.SeismicAb(i, Stage))
            Else
                ' Signed mode: each pair is first netted, then scaled by a factor picked from the
                ' sign of the net. For Side 1 or less a positive net takes the A factor and a
                ' negative net the B factor, and other sides reverse this. Example with O 30, P
                ' 10, WaterFactorA 1.2 and WaterFactorB 0.8: the net of 20 becomes 24 for Side 1
                ' and 16 for Side 2. A net of exactly zero stays zero.
                wh = Solver.WaterPressureO(i, Stage) - Solver.WaterPressureP(i, Stage)
                pv = Solver.WaveLoad(i, Stage) - Solver.LoadZ(i, Stage)
                ph = Solver.WaveAa(i, Stage) - Solver.SeismicAb(i, Stage)
                If Side <= 1 Then
                    If wh > 0.0# Then
                        wh = wh * WaterFactorA
                    ElseIf wh < 0.0# Then
                        wh = wh * WaterFactorB
                    End If
                    If ph > 0.0# Then
                        ph = ph * SeismicFactorA
                    ElseIf ph < 0.0# Then
                        ph = ph * SeismicFactorB
                    End If
                    If pv > 0.0# Then
                        pv = pv * WaveFactorA
                    ElseIf pv < 0.0# Then
                        pv = pv * WaveFactorB
                    End If
                Else
                    If wh < 0.0# Then
                        wh = wh * WaterFactorA
                    ElseIf wh > 0.0# Then
                        wh = wh * WaterFactorB
                    End If
                    If pv < 0.0# Then
                        pv = pv * WaveFactorA
                    ElseIf pv > 0.0# Then
                        pv = pv * WaveFactorB
                    End If
                    If ph < 0.0# Then
                        ph = ph * SeismicFactorA
                    ElseIf ph > 0.0# Then
                        ph = ph * SeismicFactorB
                    End If
                End If
                ' Signed results are weighted by SlopeAct on face A and SlopePass on face B, not
                ' by the Slope_Wat and Place_Wat used in unsigned mode, so below the excavation
                ' level they take Sact rather than Swater.
                PressA(i) += SlopeAct * wh
                PressB(i) += SlopePass * wh
                PressA(i) += SlopeAct * pv
                PressB(i) += SlopePass * pv
                PressA(i) += SlopeAct * ph
                PressB(i) += SlopePass * ph

            End If


        Next
    End Sub


    ''' <summary>
    ''' Uses the same node loop, width selection and soil terms as Place_TotalPres_Base but has no
    ''' NaN repair. Each water array is dropped from a face wherever the spring paired with it is
    ''' active and has SoilType 1 at this stage. Wave and seismic terms are never gated.
    ''' </summary>
    Public Sub Place_TotalPres_TotalStress(ByVal Stage As Integer, ByRef Solver As WallAnalysis.WallSolver, ByRef PressA() As Double, ByRef PressB() As Double, ByVal ExcLevel As Double, ByVal Side As Integer, ByVal WaterFactorA As Double, ByVal WaterFactorB As Double, ByVal SignedFactors As Boolean, ByRef WaveFactorA As Double, ByRef WaveFactorB As Double, ByRef SeismicFactorA As Double, ByRef SeismicFactorB As Double)
        Dim Slope_Act As Double
        Dim Slope_Pass As Double
        Dim Slope_Wat As Double
        Dim Place_Wat As Double
        Dim Place_Act As Double
        Dim Place_Pass As Double
        Dim Place_Aria As Double
        Dim i As Integer


        Dim Slope As Double
        Dim Start As Double
        Dim ChosenKh As Double
        Dim ChosenKv As Double
        Dim ChosenCc As Double
        Dim ChosenPhi As Double


        If Side <= 1 Then
            Slope = WaterFactorA
            Start = WaterFactorB
            ChosenKh = WaveFactorA
            ChosenKv = WaveFactorB
            ChosenCc = SeismicFactorA
            ChosenPhi = SeismicFactorB
        Else
            Slope = WaterFactorB
            Start = WaterFactorA
            ChosenKh = WaveFactorB
            ChosenKv = WaveFactorA
            ChosenCc = SeismicFactorB
            ChosenPhi = SeismicFactorA
        End If

        Dim wh As Double
        Dim pv As Double
        Dim SlopeAct As Object
        Dim SlopePass As Object
        Dim Akh As Double
        Dim Akp As Double
        Dim Ahh As Double
        Dim Ahp As Double

        For i = 1 To Solver.NodeCount()

            ' The four gates are reset to 1 at each node, so a zero from one node never carries
            ' over to the next.
            Akh = 1.0# : Akp = 1.0# : Ahh = 1.0# : Ahp = 1.0#

            If Side <= 1 Then
                If Solver.RES.EL(i) > ExcLevel Then
                    Slope_Act = Solver.Spacing
                    Place_Act = Solver.Spacing
                    Slope_Pass = Solver.Spacing
                    Place_Pass = Solver.Spacing
                    Slope_Wat = Solver.Spacing
                    Place_Wat = Solver.Spacing
                    SlopeAct = Solver.Spacing
                    SlopePass = Solver.Spacing
                ElseIf Solver.RES.EL(i) = ExcLevel Then
                    Slope_Act = Solver.Spacing
                    Place_Act = Solver.Sact
                    Slope_Pass = Solver.Spacing
                    Place_Pass = Solver.Spass
                    Slope_Wat = Solver.Spacing
                    Place_Wat = Solver.Swater
                    SlopeAct = Solver.Spacing
                    SlopePass = Solver.Sact

                ElseIf Solver.RES.EL(i) < ExcLevel Then
                    Slope_Act = Solver.Sact
                    Place_Act = Solver.Sact
                    Slope_Pass = Solver.Spass
                    Place_Pass = Solver.Spass
                    Slope_Wat = Solver.Swater
                    Place_Wat = Solver.Swater
                    SlopeAct = Solver.Sact
                    SlopePass = Solver.Sact

                End If
            Else
                If Solver.RES.EL(i) > ExcLevel Then
                    Slope_Act = Solver.Spacing
                    Place_Act = Solver.Spacing
                    Slope_Pass = Solver.Spacing
                    Place_Pass = Solver.Spacing
                    Slope_Wat = Solver.Spacing
                    Place_Wat = Solver.Spacing
                    SlopeAct = Solver.Spacing
                    SlopePass = Solver.Spacing
                ElseIf Solver.RES.EL(i) = ExcLevel Then
                    Slope_Act = Solver.Spacing
                    Place_Act = Solver.Spass
                    Slope_Pass = Solver.Spacing
                    Place_Pass = Solver.Sact
                    Slope_Wat = Solver.Spacing
                    Place_Wat = Solver.Swater
                    SlopeAct = Solver.Spacing
                    SlopePass = Solver.Sact

                ElseIf Solver.RES.EL(i) < ExcLevel Then
                    Slope_Act = Solver.Spass
                    Place_Act = Solver.Spass
                    Slope_Pass = Solver.Sact
                    Place_Pass = Solver.Sact
                    Slope_Wat = Solver.Swater
                    Place_Wat = Solver.Swater
                    SlopeAct = Solver.Sact
                    SlopePass = Solver.Sact

                End If


            End If

            ' A gate goes to zero only when its spring both has SoilType 1 and is active at this
            ' stage. ActiveSpringsA gates WaterPressureO on face A, PassiveSpringsA gates
            ' WaterPressureP on face A, and the B springs do the same on face B. Example: if only
            ' ActiveSpringsA qualifies, face A's unsigned water bracket becomes -Start*P while
            ' face B keeps Slope*O - Start*P.
            If Solver.ActiveSpringsA(i).SoilType(Stage) = 1 And Solver.ActiveSpringsA(i).IsActive(Stage) Then Akh = 0.0#
            If Solver.ActiveSpringsB(i).SoilType(Stage) = 1 And Solver.ActiveSpringsB(i).IsActive(Stage) Then Akp = 0.0#
            If Solver.PassiveSpringsA(i).SoilType(Stage) = 1 And Solver.PassiveSpringsA(i).IsActive(Stage) Then Ahh = 0.0#
            If Solver.PassiveSpringsB(i).SoilType(Stage) = 1 And Solver.PassiveSpringsB(i).IsActive(Stage) Then Ahp = 0.0#

            PressA(i) = Slope_Act * Solver.ActiveSpringsA(i).R(Stage) + SlopeAct * Solver.SurchargeK(i, Stage) - Solver.PassiveSpringsA(i).R(Stage) * Slope_Pass + SlopeAct * Solver.EarthquakeAc(i, Stage)
            PressB(i) = Place_Act * Solver.ActiveSpringsB(i).R(Stage) + SlopePass * Solver.SurchargeL(i, Stage) - Solver.PassiveSpringsB(i).R(Stage) * Place_Pass + SlopePass * Solver.EarthquakeAd(i, Stage)
            ' Unlike the base routine, the unsigned water brackets can differ between the faces,
            ' because each face has its own gates.
            If Not SignedFactors Then
                PressA(i) += Slope_Wat * (Slope * Akh * Solver.WaterPressureO(i, Stage) - Start * Ahh * Solver.WaterPressureP(i, Stage))
                PressB(i) += Place_Wat * (Slope * Akp * Solver.WaterPressureO(i, Stage) - Start * Ahp * Solver.WaterPressureP(i, Stage))
                PressA(i) += Slope_Wat * (ChosenKh * Solver.WaveLoad(i, Stage) - ChosenKv * Solver.LoadZ(i, Stage))
                PressB(i) += Place_Wat * (ChosenKh * Solver.WaveLoad(i, Stage) - ChosenKv * Solver.LoadZ(i, Stage))
                PressA(i) += Slope_Wat * (ChosenCc * Solver.WaveAa(i, Stage) - ChosenPhi * Solver.SeismicAb(i, Stage))
                PressB(i) += Place_Wat * (ChosenCc * Solver.WaveAa(i, Stage) - ChosenPhi * Solver.SeismicAb(i, Stage))
            Else
                ' Signed mode nets and sign-scales face A's gated water here, and the wave and
                ' seismic nets are computed once and reused for face B. In this routine pv holds
                ' the WaveAa/SeismicAb pair with seismic factors and wh the WaveLoad/LoadZ pair
                ' with wave factors, the reverse of how the other two routines use those names.
                Place_Aria = Akh * Solver.WaterPressureO(i, Stage) - Ahh * Solver.WaterPressureP(i, Stage)
                pv = Solver.WaveAa(i, Stage) - Solver.SeismicAb(i, Stage)
                wh = Solver.WaveLoad(i, Stage) - Solver.LoadZ(i, Stage)
                If Side <= 1 Then
                    If Place_Aria > 0.0# Then
                        Place_Aria = Place_Aria * WaterFactorA
                    ElseIf Place_Aria < 0.0# Then
                        Place_Aria = Place_Aria * WaterFactorB
                    End If
                    If pv > 0.0# Then
                        pv = pv * SeismicFactorA
                    ElseIf pv < 0.0# Then
                        pv = pv * SeismicFactorB
                    End If
                    If wh > 0.0# Then
                        wh = wh * WaveFactorA
                    ElseIf wh < 0.0# Then
                        wh = wh * WaveFactorB
                    End If
                Else
                    If Place_Aria < 0.0# Then
                        Place_Aria = Place_Aria * WaterFactorA
                    ElseIf Place_Aria > 0.0# Then
                        Place_Aria = Place_Aria * WaterFactorB
                    End If
                    If wh < 0.0# Then
                        wh = wh * WaveFactorA
                    ElseIf wh > 0.0# Then
                        wh = wh * WaveFactorB
                    End If
                    If pv < 0.0# Then
                        pv = pv * SeismicFactorA
                    ElseIf pv > 0.0# Then
                        pv = pv * SeismicFactorB
                    End If
                End If
                ' Face A receives the three scaled nets together, weighted by SlopeAct.
                PressA(i) += SlopeAct * (Place_Aria + pv + wh)


                ' Face B's water net is rebuilt from its own gates and scaled by the same sign
                ' rule. It is then added with the already scaled pv and wh, weighted by SlopePass.
                Place_Aria = Akp * Solver.WaterPressureO(i, Stage) - Ahp * Solver.WaterPressureP(i, Stage)
                If Side <= 1 Then
                    If Place_Aria > 0.0# Then
                        Place_Aria = Place_Aria * WaterFactorA
                    ElseIf Place_Aria < 0.0# Then
                        Place_Aria = Place_Aria * WaterFactorB
                    End If

                Else
                    If Place_Aria < 0.0# Then
                        Place_Aria = Place_Aria * WaterFactorA
                    ElseIf Place_Aria > 0.0# Then
                        Place_Aria = Place_Aria * WaterFactorB
                    End If

                End If

                PressB(i) += SlopePass * (Place_Aria + pv + wh)
            End If

        Next
    End Sub

    ''' <summary>
    ''' Same calculation as Place_TotalPres_Base, including the NaN repair, except that water comes
    ''' from local copies in which the first IgnoredNodes entries of one array are zeroed. The
    ''' solver's own water arrays are not changed.
    ''' </summary>
    Public Sub Place_TotalPres_BaseIgnoreWaterAboveI(ByVal Stage As Integer, ByRef Solver As WallAnalysis.WallSolver, ByRef PressA() As Double, ByRef PressB() As Double, ByVal ExcLevel As Double, ByVal Side As Integer, ByVal WaterFactorA As Double, ByVal WaterFactorB As Double, ByVal SignedFactors As Boolean, ByRef WaveFactorA As Double, ByRef WaveFactorB As Double, ByRef SeismicFactorA As Double, ByRef SeismicFactorB As Double, ByRef IgnoredNodes As Integer)
        Dim Points As Integer = Solver.NodeCount()
        Dim Slope_Act As Double
        Dim Slope_Pass As Double
        Dim Slope_Wat As Double
        Dim Place_Wat As Double
        Dim Place_Act As Double
        Dim Place_Pass As Double
        Dim i As Integer


        Dim Slope As Double
        Dim Start As Double
        Dim ChosenKh As Double
        Dim ChosenKv As Double
        Dim ChosenCc As Double
        Dim ChosenPhi As Double

        Dim wh As Double
        Dim ph As Double
        Dim pv As Double
        Dim SlopeAct As Object
        Dim SlopePass As Object

        ' Upper bounds of Points give indices 0 to Points, matching the 1-based node loop, and
        ' index 0 is unused.
        Dim MyNewO(Points + 0) As Double
        Dim MyNewP(Points + 0) As Double

        For i = 1 To Points
            MyNewO(i) = Solver.WaterPressureO(i, Stage)
            MyNewP(i) = Solver.WaterPressureP(i, Stage)
        Next

        ' Side 1 or less clears WaterPressureO at nodes 1 to IgnoredNodes, and other sides clear
        ' WaterPressureP. IgnoredNodes of 0 or less clears nothing, while a value above NodeCount
        ' indexes past the copies and throws.
        If Side <= 1 Then
            Slope = WaterFactorA
            Start = WaterFactorB
            ChosenKh = WaveFactorA
            ChosenKv = WaveFactorB
            ChosenCc = SeismicFactorA
            ChosenPhi = SeismicFactorB
            For i = 1 To IgnoredNodes
                MyNewO(i) = 0.0#
            Next
        Else
            Slope = WaterFactorB
            Start = WaterFactorA
            ChosenKh = WaveFactorB
            ChosenKv = WaveFactorA
            ChosenCc = SeismicFactorB
            ChosenPhi = SeismicFactorA

            For i = 1 To IgnoredNodes
                MyNewP(i) = 0.0#
            Next
        End If


        For i = 1 To Solver.NodeCount()

            If Side <= 1 Then
                If Solver.RES.EL(i) > ExcLevel Then
                    Slope_Act = Solver.Spacing
                    Place_Act = Solver.Spacing
                    Slope_Pass = Solver.Spacing
                    Place_Pass = Solver.Spacing
                    Slope_Wat = Solver.Spacing
                    Place_Wat = Solver.Spacing
                    SlopeAct = Solver.Spacing
                    SlopePass = Solver.Spacing
                ElseIf Solver.RES.EL(i) = ExcLevel Then
                    Slope_Act = Solver.Spacing
                    Place_Act = Solver.Sact
                    Slope_Pass = Solver.Spacing
                    Place_Pass = Solver.Spass
                    Slope_Wat = Solver.Spacing
                    Place_Wat = Solver.Swater
                    SlopeAct = Solver.Spacing
                    SlopePass = Solver.Sact

                ElseIf Solver.RES.EL(i) < ExcLevel Then
                    Slope_Act = Solver.Sact
                    Place_Act = Solver.Sact
                    Slope_Pass = Solver.Spass
                    Place_Pass = Solver.Spass
                    Slope_Wat = Solver.Swater
                    Place_Wat = Solver.Swater
                    SlopeAct = Solver.Sact
                    SlopePass = Solver.Sact

                End If
            Else
                If Solver.RES.EL(i) > ExcLevel Then
                    Slope_Act = Solver.Spacing
                    Place_Act = Solver.Spacing
                    Slope_Pass = Solver.Spacing
                    Place_Pass = Solver.Spacing
                    Slope_Wat = Solver.Spacing
                    Place_Wat = Solver.Spacing
                    SlopeAct = Solver.Spacing
                    SlopePass = Solver.Spacing
                ElseIf Solver.RES.EL(i) = ExcLevel Then
                    Slope_Act = Solver.Spacing
                    Place_Act = Solver.Spass
                    Slope_Pass = Solver.Spacing
                    Place_Pass = Solver.Sact
                    Slope_Wat = Solver.Spacing
                    Place_Wat = Solver.Swater
                    SlopeAct = Solver.Spacing
                    SlopePass = Solver.Sact

                ElseIf Solver.RES.EL(i) < ExcLevel Then
                    Slope_Act = Solver.Spass
                    Place_Act = Solver.Spass
                    Slope_Pass = Solver.Sact
                    Place_Pass = Solver.Sact
                    Slope_Wat = Solver.Swater
                    Place_Wat = Solver.Swater
                    SlopeAct = Solver.Sact
                    SlopePass = Solver.Sact

                End If


            End If

            PressA(i) = Slope_Act * Solver.ActiveSpringsA(i).R(Stage) + SlopeAct * Solver.SurchargeK(i, Stage) - Solver.PassiveSpringsA(i).R(Stage) * Slope_Pass + SlopeAct * Solver.EarthquakeAc(i, Stage)
            PressB(i) = Place_Act * Solver.ActiveSpringsB(i).R(Stage) + SlopePass * Solver.SurchargeL(i, Stage) - Solver.PassiveSpringsB(i).R(Stage) * Place_Pass + SlopePass * Solver.EarthquakeAd(i, Stage)
            If Double.IsNaN(PressA(i)) Then
                If i > 1 And i < Solver.NodeCount() Then
                    If Double.IsNaN(Solver.ActiveSpringsA(i).R(Stage)) Then Solver.ActiveSpringsA(i).R(Stage) = 0.5 * (Solver.ActiveSpringsA(i - 1).R(Stage) + Solver.ActiveSpringsA(i + 1).R(Stage))
                    If Double.IsNaN(Solver.ActiveSpringsB(i).R(Stage)) Then Solver.ActiveSpringsB(i).R(Stage) = 0.5 * (Solver.ActiveSpringsB(i - 1).R(Stage) + Solver.ActiveSpringsB(i + 1).R(Stage))
                    PressA(i) = Slope_Act * Solver.ActiveSpringsA(i).R(Stage) + SlopeAct * Solver.SurchargeK(i, Stage) - Solver.PassiveSpringsA(i).R(Stage) * Slope_Pass + SlopeAct * Solver.EarthquakeAc(i, Stage)
                    PressB(i) = Place_Act * Solver.ActiveSpringsB(i).R(Stage) + SlopePass * Solver.SurchargeL(i, Stage) - Solver.PassiveSpringsB(i).R(Stage) * Place_Pass + SlopePass * Solver.EarthquakeAd(i, Stage)

                End If
            End If

            If Not SignedFactors Then

                ' Zeroed entries drop out here, so at an ignored node only the other water array
                ' remains in the bracket. Example with Side 1, Start 0.8 and P 10 at an ignored
                ' node: 0 - 0.8*10 = -8.
                PressA(i) += Slope_Wat * (Slope * MyNewO(i) - Start * MyNewP(i))
                PressB(i) += Place_Wat * (Slope * MyNewO(i) - Start * MyNewP(i))
                PressA(i) += Slope_Wat * (ChosenKh * Solver.WaveLoad(i, Stage) - ChosenKv * Solver.LoadZ(i, Stage))
                PressB(i) += Place_Wat * (ChosenKh * Solver.WaveLoad(i, Stage) - ChosenKv * Solver.LoadZ(i, Stage))
                PressA(i) += Slope_Wat * (ChosenCc * Solver.WaveAa(i, Stage) - ChosenPhi * Solver.SeismicAb(i, Stage))
                PressB(i) += Place_Wat * (ChosenCc * Solver.WaveAa(i, Stage) - ChosenPhi * Solver.SeismicAb(i, Stage))
            Else
                ' The signed net uses the same copies, so at an ignored node it is just the
                ' remaining array, with its sign, before sign scaling.
                wh = MyNewO(i) - MyNewP(i)
                pv = Solver.WaveLoad(i, Stage) - Solver.LoadZ(i, Stage)
                ph = Solver.WaveAa(i, Stage) - Solver.SeismicAb(i, Stage)
                If Side <= 1 Then
                    If wh > 0.0# Then
                        wh = wh * WaterFactorA
                    ElseIf wh < 0.0# Then
                        wh = wh * WaterFactorB
                    End If
                    If ph > 0.0# Then
                        ph = ph * SeismicFactorA
                    ElseIf ph < 0.0# Then
                        ph = ph * SeismicFactorB
                    End If
                    If pv > 0.0# Then
                        pv = pv * WaveFactorA
                    ElseIf pv < 0.0# Then
                        pv = pv * WaveFactorB
                    End If
                Else
                    If wh < 0.0# Then
                        wh = wh * WaterFactorA
                    ElseIf wh > 0.0# Then
                        wh = wh * WaterFactorB
                    End If
                    If pv < 0.0# Then
                        pv = pv * WaveFactorA
                    ElseIf pv > 0.0# Then
                        pv = pv * WaveFactorB
                    End If
                    If ph < 0.0# Then
                        ph = ph * SeismicFactorA
                    ElseIf ph > 0.0# Then
                        ph = ph * SeismicFactorB
                    End If
                End If
                PressA(i) += SlopeAct * wh
                PressB(i) += SlopePass * wh
                PressA(i) += SlopeAct * pv
                PressB(i) += SlopePass * pv
                PressA(i) += SlopeAct * ph
                PressB(i) += SlopePass * ph

            End If


        Next
    End Sub

    ''' <summary>
    ''' Runs the stage-list overload for each wall from 1 to GetNumberOfWalls, passing that wall's
    ''' Stages and Settings. Any exception is caught and dropped, so a failure stops the loop at
    ''' that wall and the caller receives no error.
    ''' </summary>
    Public Sub SetExcavationSpringsToZero(ByRef Section As SummaryTableBuilder.DesignSection)
        Try
            Dim i As Integer
            For i = 1 To Section.GetNumberOfWalls
                SetExcavationSpringsToZero(Section.Walls(i).Stages, Section.Walls(i).Settings)
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Loops over list indices 1 to Count - 1, so the stage at index 0 is never processed and a
    ''' list of one or no stages does nothing. The list index doubles as the stage index into the
    ''' spring arrays.
    ''' </summary>
    Public Sub SetExcavationSpringsToZero(ByRef Stages As List(Of StageListHelpers.StageSettings), ByRef Solver As WallAnalysis.WallSolver)
        Dim i As Integer
        For i = 1 To Stages.Count - 1
            SetExcavationSpringToZero(Stages(i), Solver, i)
        Next
    End Sub


    ''' <summary>
    ''' Find_iExc supplies the node index for this stage, and a result below 1 leaves every spring
    ''' unchanged. Only face A springs are touched, and only their entry for StageIndex.
    ''' </summary>
    Public Sub SetExcavationSpringToZero(ByRef StageData As StageListHelpers.StageSettings, ByRef Solver As WallAnalysis.WallSolver, ByRef StageIndex As Integer)
        Dim iExc As Integer
        iExc = WallDesign.Find_iExc(Solver, StageData)

        If iExc >= 1 Then
            ' Side 0 or less clears the passive spring on face A, and other sides clear the active
            ' spring on face A. The spring is flagged active and its reaction set to zero for this
            ' stage only.
            If StageData.DR_Side <= 0 Then
                Solver.PassiveSpringsA(iExc).IsActive(StageIndex) = True
                Solver.PassiveSpringsA(iExc).R(StageIndex) = 0.0

            Else
                Solver.ActiveSpringsA(iExc).IsActive(StageIndex) = True
                Solver.ActiveSpringsA(iExc).R(StageIndex) = 0.0
            End If
        End If
    End Sub
    ''' <summary>
    ''' Calls the three-argument overload for every wall and for every stage number from 1 to the
    ''' section's GetNumberOfStages. It passes the wall's Settings, the entry at that index in the
    ''' wall's Stages list, and the index itself. The same stage count is used for every wall.
    ''' </summary>
    Public Sub Place_TotalSoilHorPress(ByRef Section As SummaryTableBuilder.DesignSection)
        Dim i As Integer
        Dim j As Integer
        For i = 1 To Section.GetNumberOfWalls
            For j = 1 To Section.GetNumberOfStages
                Place_TotalSoilHorPress(Section.Walls(i).Settings, Section.Walls(i).Stages(j), j)
            Next
        Next
    End Sub


End Module
