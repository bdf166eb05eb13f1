' Builds the per-node soil pressures that load a wall's spring model, and handles result
' amplification and driving-side selection after analysis. Apparent pressures are first filled
' into qp1_dic/qp2_dic in one of two ways. Drive_SetApparentPressures scales input pressures
' against support depths, and Drive_AdaptivePass_SoilPressFromM takes wet or dry layer pressures.
' PassArrayPressuresToSide then copies those arrays into the active or passive spring loads for
' one load case. The adaptive tools compute normalised contribution factors, which
' Drive_Adaptive_SetMaxVals scales by a peak value. Thresholds and factors come from
' BinaryResources by index, and the method switches and amplification read and write shared
' UnitConversions state.
Imports CBIOS4NET
Imports Clipper2Lib
Imports System.IO
Imports System.Math

Partial Friend Module SoilSpringSetup


    ''' <summary>
    ''' Fills qp1_dic at every node from StartIndex to EndPoint, and qp2_dic at every node but the
    ''' last, each through Drive_SetApparentPressure with isLeft False. qp2_dic(EndPoint) is not
    ''' written here, which matches the isMPA path of PassArrayPressuresToSide. The node elevation
    ''' goes into the callee's pEL parameter, while this method's pEL goes into the callee's EL
    ''' parameter.
    ''' </summary>
    Public Sub Drive_SetApparentPressures(ByRef qp1_dic() As Double, ByRef qp2_dic() As Double, ByRef qp1() As Double, ByRef qp2() As Double, ByRef pProj As WallAnalysis.WallSolver, ByRef StartIndex As Integer, ByRef EndPoint As Integer, ByRef RHC_Depth As Double, ByRef pEL As Double, ByRef qp1_base As Double, ByRef qp2_base As Double, ByRef qp1_0 As Double, ByRef qp2_0 As Double)

        Dim i As Integer

        For i = StartIndex To EndPoint

            qp1_dic(i) = Drive_SetApparentPressure(qp1(i), pProj.RES.EL(i), False, RHC_Depth, pEL, qp1_base, qp2_base, qp1_0, qp2_0)
            If i < EndPoint Then qp2_dic(i) = Drive_SetApparentPressure(qp2(i), pProj.RES.EL(i), False, RHC_Depth, pEL, qp1_base, qp2_base, qp1_0, qp2_0)

        Next i

        ' The two end nodes are recomputed with isLeft True, overwriting the loop's values. This
        ' changes the result only where the node elevation equals qp1_0 or qp2_0, since the other
        ' branches ignore isLeft.
        i = StartIndex
        qp1_dic(i) = Drive_SetApparentPressure(qp1(i), pProj.RES.EL(i), True, RHC_Depth, pEL, qp1_base, qp2_base, qp1_0, qp2_0)

        i = EndPoint
        qp1_dic(i) = Drive_SetApparentPressure(qp1(i), pProj.RES.EL(i), True, RHC_Depth, pEL, qp1_base, qp2_base, qp1_0, qp2_0)


    End Sub
    ''' <summary>
    ''' Drive_SetApparentPressure
    ''' </summary>
    Public Function Drive_SetApparentPressure(ByRef qp1_in As Double, ByRef pEL As Double, ByRef isLeft As Boolean, ByRef RHC_Depth As Double, ByRef EL As Double, ByRef qp1_base As Double, ByRef qp2_base As Double, ByRef qp1_0 As Double, ByRef qp2_0 As Double) As Double

        ' Nothing for a Double is 0. A node outside the band from qp2_0 to qp1_0, or an end case
        ' whose conditions fail, therefore returns 0.
        Drive_SetApparentPressure = Nothing

        ' The band is inclusive at both ends. The end branches below use exact equality, so a node
        ' must sit exactly on qp1_0 or qp2_0 to take them.
        If pEL <= qp1_0 AndAlso pEL >= qp2_0 Then

            ' At qp1_0 the full input is kept only for a non-left call whose RHC_Depth equals the
            ' index-8 constant; otherwise the result stays 0.
            If pEL = qp1_0 Then

                'This is at top of cantilever/below a support
                If Not isLeft _
                AndAlso RHC_Depth = BinaryResources.GetDouble(8) Then

                    Drive_SetApparentPressure = qp1_in

                End If

            ElseIf pEL = qp2_0 Then

                'This is at top of cantilever/below a support
                If isLeft _
                AndAlso EL = BinaryResources.GetDouble(8) Then

                    ' Mirrors the qp1_0 case, but needs isLeft True and tests the EL argument
                    ' instead of RHC_Depth.
                    Drive_SetApparentPressure = qp1_in

                End If


            ElseIf pEL < qp1_0 And pEL > qp1_base Then
                'LEFT
                'Between Support (Anchor) above and Bottom App Press
                Dim Scale As Double = Max(Min((qp1_0 - pEL) / RHC_Depth, BinaryResources.GetDouble(9)), BinaryResources.GetDouble(8))
                ' Scale grows linearly with depth below qp1_0 relative to RHC_Depth. It is capped
                ' at the index-9 constant and floored at the index-8 constant. For example, qp1_0
                ' = 10, a node at 7 and RHC_Depth = 6 give (10 − 7) / 6 = 0.5 before clamping.
                Drive_SetApparentPressure = qp1_in * Scale


            ElseIf pEL < qp2_base And pEL > qp2_0 Then
                'RIGHT
                'Between Support (Anchor) above and Bottom App Press
                Dim Scale As Double = Max(Min((pEL - qp2_0) / EL, BinaryResources.GetDouble(9)), BinaryResources.GetDouble(8))
                ' Right-side counterpart: the height above qp2_0 is divided by the EL argument and
                ' clamped the same way. Both sides scale qp1_in, the only pressure input.
                Drive_SetApparentPressure = qp1_in * Scale


            Else
                'This is above the depth of the support (can't happen for single support and face issue)
                Drive_SetApparentPressure = qp1_in

            End If

        End If

    End Function


    ''' <summary>
    ''' Passes a set of apparent pressures to either side of a wall incase left and right hand side not directionally correct (i.e. not Coyle's)
    ''' </summary>
    Public Sub PassArrayPressuresToSide(ByRef qp_sidein As Integer, ByRef qp1_dic() As Double, ByRef qp2_dic() As Double, ByRef StartIndex As Integer, ByRef EndPoint As Integer, ByRef pProj As WallAnalysis.WallSolver, ByRef LCase_pProj As Integer, Optional ByVal isMPA As Boolean = False)

        ' A qp_sidein at or below 0 routes the values into the active springs, and any positive
        ' value into the passive springs. In both cases qp1_dic feeds the A springs and qp2_dic
        ' the B springs, for load case LCase_pProj only.
        Dim i As Integer

        If Not isMPA Then

            If qp_sidein <= 0 Then

                For i = StartIndex To EndPoint
                    pProj.ActiveSpringsA(i).R(LCase_pProj) = qp1_dic(i)
                    pProj.ActiveSpringsB(i).R(LCase_pProj) = qp2_dic(i)
                Next i

            Else

                For i = StartIndex To EndPoint
                    pProj.PassiveSpringsA(i).R(LCase_pProj) = qp1_dic(i)
                    pProj.PassiveSpringsB(i).R(LCase_pProj) = qp2_dic(i)
                Next i

            End If

        Else

            ' In the isMPA path the last node receives only its A value, so the B spring at
            ' EndPoint keeps its previous load. This fits Drive_SetApparentPressures, which leaves
            ' qp2_dic(EndPoint) unset.
            If qp_sidein <= 0 Then

                For i = StartIndex To EndPoint - 1
                    pProj.ActiveSpringsA(i).R(LCase_pProj) = qp1_dic(i)
                    pProj.ActiveSpringsB(i).R(LCase_pProj) = qp2_dic(i)
                Next i

                i = EndPoint
                pProj.ActiveSpringsA(i).R(LCase_pProj) = qp1_dic(i)


            Else

                For i = StartIndex To EndPoint - 1
                    pProj.PassiveSpringsA(i).R(LCase_pProj) = qp1_dic(i)
                    pProj.PassiveSpringsB(i).R(LCase_pProj) = qp2_dic(i)
                Next i

                i = EndPoint
                pProj.PassiveSpringsA(i).R(LCase_pProj) = qp1_dic(i)

            End If

        End If

    End Sub
    ''' <summary>
    ''' Sets apparent pressures directly from each spring's soil layer, choosing wet or dry pressure
    ''' by the water elevation at stage EP and multiplying by SLAR. Unlike
    ''' Drive_SetApparentPressures, it also writes qp2_dic at EndPoint.
    ''' </summary>
    Public Sub Drive_AdaptivePass_SoilPressFromM(ByRef pProj As WallAnalysis.WallSolver, ByRef qp_sidein As Integer, ByRef qpsoil As StageListHelpers.StageSettings, ByRef EP As Integer, ByRef StartIndex As Integer, ByRef EndPoint As Integer, ByRef pGlobal As SummaryTableBuilder.DesignSection, ByRef qp1_dic() As Double, ByRef qp2_dic() As Double, ByRef SLAR As Double, ByRef sl As System.Collections.Generic.List(Of EarthPressure.SoilLayer2))

        Dim SoilBottom As Integer = pProj.RES.EL.GetUpperBound(0)
        Dim pWater As Double

        Dim i As Integer

        Dim wl1 As Integer

        'Set Water Tables
        With pGlobal.Walls(0).GroundWater

            Dim cProj = pGlobal.ProjectInfo

            ' The water elevation is looked up at the wall's own x for the active side, and at the
            ' first point of the right surface for the passive side.
            If qp_sidein <= 0 Then
                pWater = FlowBoundaryHelpers.Water_EL(EP, pProj.RES.x, pGlobal, wl1, pGlobal.Walls(0).Stages(EP))
            Else
                pWater = FlowBoundaryHelpers.Water_EL(EP, qpsoil.RightSurface(0).X, pGlobal, wl1, pGlobal.Walls(0).Stages(EP))
            End If

        End With

        'Set Soil Pressures from M
        If qp_sidein <= 0 Then
            For i = StartIndex To EndPoint

                ' A node exactly at the water elevation counts as submerged. The layer index comes
                ' from each spring for stage EP, so the A and B springs at one node may read
                ' different layers.
                If pProj.RES.EL(i) <= pWater Then
                    qp1_dic(i) = (sl(pProj.ActiveSpringsA(i).SoilIndex(EP))).pPRES_WET * SLAR
                    qp2_dic(i) = (sl(pProj.ActiveSpringsB(i).SoilIndex(EP))).pPRES_WET * SLAR
                Else
                    qp1_dic(i) = (sl(pProj.ActiveSpringsA(i).SoilIndex(EP))).pPRES_DRY * SLAR
                    qp2_dic(i) = (sl(pProj.ActiveSpringsB(i).SoilIndex(EP))).pPRES_DRY * SLAR
                End If
            Next i
        Else
            For i = StartIndex To EndPoint
                If pProj.RES.EL(i) <= pWater Then
                    qp1_dic(i) = (sl(pProj.PassiveSpringsA(i).SoilIndex(EP))).pPRES_WET * SLAR
                    qp2_dic(i) = (sl(pProj.PassiveSpringsB(i).SoilIndex(EP))).pPRES_WET * SLAR
                Else
                    qp1_dic(i) = (sl(pProj.PassiveSpringsA(i).SoilIndex(EP))).pPRES_DRY * SLAR
                    qp2_dic(i) = (sl(pProj.PassiveSpringsB(i).SoilIndex(EP))).pPRES_DRY * SLAR
                End If
            Next i
        End If

    End Sub
#Region "Adaptive Tools"
    ''' <summary>
    ''' Computes a raw factor T for the A and B spring at each node and integrates these over the
    ''' wall span. Each T is then divided by that integral, so cF1 and cF2 become normalised
    ''' weights.
    ''' </summary>
    Public Sub Drive_AdaptiveApparent_SetContributionFactors(ByRef pProj As WallAnalysis.WallSolver, ByRef qP_in As Integer, ByRef qpsoil As StageListHelpers.StageSettings, ByRef EP As Integer, ByRef StartIndex As Integer, ByRef EndPoint As Integer, ByRef pGlobal As SummaryTableBuilder.DesignSection, ByRef cF1() As Double, ByRef cF2() As Double, ByRef SLAR As Double, ByRef Loading_m As Double, ByRef CantCorrectFac As Double, ByRef sl As List(Of EarthPressure.SoilLayer2))
        'Contribution Factors

        Dim SoilBottom As Integer = pProj.RES.EL.GetUpperBound(0)
        Dim pWater As Double

        ' CSLAR is the wall's groundwater height times the project groundwater level. It goes
        ' unchanged into every node's factor calculation.
        Dim CSLAR As Double = pGlobal.Walls(0).GroundWater.Height * pGlobal.ProjectInfo.GroundwaterLevel

        ' ReDim replaces the caller's ByRef arrays with new zero-filled arrays covering all nodes.
        ' Entries outside StartIndex..EndPoint therefore end as 0.
        ReDim cF1(SoilBottom)
        ReDim cF2(SoilBottom)

        Dim i As Integer

        Dim T1(SoilBottom) As Double
        Dim T2(SoilBottom) As Double

        Dim TOverN1(SoilBottom) As Double
        Dim TOverN2(SoilBottom) As Double

        Dim TSum As Double

        Dim wl1 As Integer
        Dim wl1_choice As Boolean = True

        'Set Water Tables

        If qP_in <= 0 Then
            pWater = FlowBoundaryHelpers.Water_EL(EP, pProj.RES.x, pGlobal, wl1, pGlobal.Walls(0).Stages(EP))
        Else
            pWater = FlowBoundaryHelpers.Water_EL(EP, qpsoil.RightSurface(0).X, pGlobal, wl1, pGlobal.Walls(0).Stages(EP))
        End If

        ' wl1_choice stays True only in water mode 1. It is forced back to True when the water
        ' elevation, rounded to GetInt(2) decimals, is at or below the EndPoint node. It selects
        ' the branch the factor helper uses.
        If qpsoil.WaterData.Mode <> 1 Then
            wl1_choice = False
        End If

        If Round(pWater, BinaryResources.GetInt(2)) <= Round(pProj.RES.EL(EndPoint), BinaryResources.GetInt(2)) Then
            wl1_choice = True
        End If

        'Set Initial Contribution Factor

        If qP_in <= 0 Then
            ' Active springs use AtRestT and WaterPressureO, passive springs AtRestU and
            ' WaterPressureP. The helper also writes its intermediate ratio into TOverN1 or
            ' TOverN2 through a ByRef argument.
            For i = StartIndex To EndPoint

                T1(i) = Drive_Adaptive_ReturnInitialContributionFactor_Tin(pProj.ActiveSpringsA(i), Loading_m, EP, CSLAR, pWater, pProj.RES.EL(i), TOverN1(i), wl1_choice, pProj.AtRestT(i, EP), pProj.WaterPressureO(i, EP), sl)
                T2(i) = Drive_Adaptive_ReturnInitialContributionFactor_Tin(pProj.ActiveSpringsB(i), Loading_m, EP, CSLAR, pWater, pProj.RES.EL(i), TOverN2(i), wl1_choice, pProj.AtRestT(i, EP), pProj.WaterPressureO(i, EP), sl)

            Next i
        Else
            For i = StartIndex To EndPoint

                T1(i) = Drive_Adaptive_ReturnInitialContributionFactor_Tin(pProj.PassiveSpringsA(i), Loading_m, EP, CSLAR, pWater, pProj.RES.EL(i), TOverN1(i), wl1_choice, pProj.AtRestU(i, EP), pProj.WaterPressureP(i, EP), sl)
                T2(i) = Drive_Adaptive_ReturnInitialContributionFactor_Tin(pProj.PassiveSpringsB(i), Loading_m, EP, CSLAR, pWater, pProj.RES.EL(i), TOverN2(i), wl1_choice, pProj.AtRestU(i, EP), pProj.WaterPressureP(i, EP), sl)

            Next i
        End If

        ' Each segment pairs the B value of the upper node with the A value of the node below.
        ' That sum is multiplied by the elevation difference and divided by the index-11 constant.
        ' If elevations fall as the index rises, every term uses a positive length.
        For i = StartIndex To EndPoint - 1
            TSum += (T2(i) + T1(i + 1)) * (pProj.RES.EL(i) - pProj.RES.EL(i + 1)) / BinaryResources.GetDouble(11)

        Next i
        ' Dividing the total by CantCorrectFac multiplies every factor below by CantCorrectFac. A
        ' zero TSum makes the divisions yield Infinity or NaN rather than raise an error.
        TSum /= CantCorrectFac


        For i = StartIndex To EndPoint

            cF1(i) = T1(i) / TSum
            cF2(i) = T2(i) / TSum

        Next i


    End Sub
    ''' <summary>
    ''' Returns the index-9 constant divided by Tin_Over_Pk, or 0 when Tin_Over_Pk is not above the
    ''' index-8 constant. Tin_Over_Pk itself goes back to the caller through its ByRef argument.
    ''' </summary>
    Public Function Drive_Adaptive_ReturnInitialContributionFactor_Tin(ByRef qp_in As SoilMath.SoilData2, ByRef Loading_m As Double,
                                                                      ByRef EP As Integer, ByRef CSLAR As Double,
                                                                      ByRef pWater As Double, ByRef pEL As Double,
                                                                      ByRef Tin_Over_Pk As Double, ByRef usePWater As Boolean,
                                                                      ByRef t As Double, ByRef o As Double,
                                                                      ByRef sl As List(Of EarthPressure.SoilLayer2)) As Double

        Dim T_in As Double = qp_in.UnitWeight(EP)
        Dim CRATIO As Double = BinaryResources.GetDouble(9)
        Drive_Adaptive_ReturnInitialContributionFactor_Tin = Nothing

        ' Strictly below the water elevation, T_in switches from the unit weight to the friction
        ' angle minus CSLAR. A node exactly at the water level keeps the unit weight, whereas
        ' Drive_AdaptivePass_SoilPressFromM uses <= for its wet test.
        If pEL < pWater Then
            T_in = qp_in.FrictionAngle(EP) - CSLAR
        End If

        Dim Kaf As Double = BinaryResources.GetDouble(9)

        ' Kaf changes to the index-17 constant only for a soil type 1 layer whose void ratio
        ' equals the index-8 constant.
        If sl(qp_in.SoilIndex(EP)).SoilType = 1 Then
            If qp_in.VoidRatio(EP) = BinaryResources.GetDouble(8) Then
                Kaf = BinaryResources.GetDouble(17)
            End If
        End If

        ' The final factor is CRATIO × CSLAR / T_in when usePWater is set or t − o is not above
        ' the index-8 constant. Otherwise it is t / (t − o), built from the at-rest and water
        ' pressure values passed in.
        If usePWater Or t - o <= BinaryResources.GetDouble(8) Then
            Tin_Over_Pk = ((Kaf * qp_in.Cohesion(EP)) + (Tan(qp_in.VoidRatio(EP)) * BinaryResources.GetDouble(17) * Loading_m * Sin(BinaryResources.GetDouble(231) - qp_in.VoidRatio(EP) / BinaryResources.GetDouble(11)) * CRATIO * CSLAR / T_in))
        Else
            Tin_Over_Pk = ((Kaf * qp_in.Cohesion(EP)) + (Tan(qp_in.VoidRatio(EP)) * BinaryResources.GetDouble(17) * Loading_m * Sin(BinaryResources.GetDouble(231) - qp_in.VoidRatio(EP) / BinaryResources.GetDouble(11)) * (t / (t - o))))
        End If

        If Tin_Over_Pk > BinaryResources.GetDouble(8) Then Drive_Adaptive_ReturnInitialContributionFactor_Tin = BinaryResources.GetDouble(9) / Tin_Over_Pk


    End Function
    ''' <summary>
    ''' Multiplies the normalised factor arrays by MaxVal into the design arrays over
    ''' StartIndex..EndPoint; entries outside that range keep their values.
    ''' </summary>
    Public Sub Drive_Adaptive_SetMaxVals(ByRef MaxVal As Double, ByRef qpD1() As Double, ByRef qpD2() As Double, ByRef StartIndex As Integer, ByRef EndPoint As Integer, ByRef qpAD1() As Double, ByRef qpAD2() As Double)

        For i = StartIndex To EndPoint
            qpD1(i) = MaxVal * qpAD1(i)
            qpD2(i) = MaxVal * qpAD2(i)
        Next i

    End Sub
    ''' <summary>
    ''' Considers supports that are active at sup_app, attached at either end to wall_in, and
    ''' strictly between top_El and bottom_El. It returns the highest such elevation in
    ''' RHC_Depth_top, the lowest in RHC_Depth_bottom, and the match count minus one in sups.
    ''' </summary>
    Public Sub GetTopBottomSupportElevations(ByRef EL_Sup As List(Of SoilReinforcement.Support), ByRef sup_app As Integer, ByRef wall_in As Integer,
                                             ByRef RHC_Depth_top As Double, ByRef RHC_Depth_bottom As Double,
                                             ByRef top_El As Double, ByRef bottom_El As Double, ByRef sups As Integer)
        'Active Supports
        If EL_Sup.Count = 0 Then Exit Sub

        ' With an empty list the outputs are not touched at all. Otherwise they start from top_El,
        ' bottom_El and sups = −1, which remain if nothing matches.
        RHC_Depth_top = top_El
        RHC_Depth_bottom = bottom_El
        sups = -1

        ' Any exception is swallowed, leaving the outputs at whatever the scan had reached.
        Try
            For i = 0 To EL_Sup.Count - 1
                If EL_Sup(i).IsActive(sup_app) Then
                    If (EL_Sup(i).WallIndex = wall_in Or EL_Sup(i).WallIndexEnd = wall_in) Then
                        ' The test needs an elevation above top_El and below bottom_El, so it can
                        ' only match when bottom_El is numerically greater than top_El.
                        If EL_Sup(i).Elevation < bottom_El And EL_Sup(i).Elevation > top_El Then
                            sups += 1

                            ' The first match seeds both outputs, so the Max/Min that follow
                            ' compare support elevations only, never the initial bounds.
                            If sups = 0 Then
                                RHC_Depth_top = EL_Sup(i).Elevation
                                RHC_Depth_bottom = EL_Sup(i).Elevation
                            Else
                                RHC_Depth_top = Max(RHC_Depth_top, EL_Sup(i).Elevation)
                                RHC_Depth_bottom = Min(RHC_Depth_bottom, EL_Sup(i).Elevation)
                            End If

                        End If
                    End If
                End If

            Next i
        Catch ex As Exception

        End Try

    End Sub

#End Region
#Region "Adaptive Setup for pressures"

    ''' <summary>
    ''' Derives levels from the last left-surface point and the first right-surface point. For
    ''' example, left at 10 and right at 6 give onsite_excav 6, firstcutEL 10, firstcutHeight 4 and
    ''' DriveType −1. Equal heights leave DriveType unchanged.
    ''' </summary>
    Public Sub SetExcavationLevelsAndIndexes(ByRef qp1_geo As StageListHelpers.StageSettings, ByRef proj As WallAnalysis.WallSolver, ByRef onsite_excav As Double, ByRef firstcutEL As Double, ByRef firstcutHeight As Double,
                                             ByRef DriveType As Integer, ByRef monolith_index As Integer, ByRef monolith_el As Integer)

        Dim i As Integer

        Dim L_ep As Integer = qp1_geo.LeftSurface.GetUpperBound(0)

        onsite_excav = Min(qp1_geo.LeftSurface(L_ep).Y, qp1_geo.RightSurface(0).Y)
        firstcutEL = Max(qp1_geo.LeftSurface(L_ep).Y, qp1_geo.RightSurface(0).Y)
        firstcutHeight = firstcutEL - onsite_excav

        If qp1_geo.LeftSurface(L_ep).Y > qp1_geo.RightSurface(0).Y Then
            DriveType = -1
        ElseIf qp1_geo.LeftSurface(L_ep).Y < qp1_geo.RightSurface(0).Y Then
            DriveType = 1
        End If


        'monoits
        For i = 0 To proj.NodeCount()
            ' monolith_el becomes the first node, scanning from 0, at or below the lower ground
            ' level. The scan runs to NodeCount() inclusive, and if no node qualifies the output
            ' keeps its incoming value.
            If proj.RES.EL(i) <= onsite_excav Then
                monolith_el = i
                Exit For
            End If
        Next i


        ' monolith_index is the first node up to monolith_el at or below the higher ground level,
        ' so a value set here never lies past monolith_el.
        For i = 0 To monolith_el
            If proj.RES.EL(i) <= firstcutEL Then
                monolith_index = i
                Exit For
            End If
        Next i

    End Sub
#End Region

    ''' <summary>
    ''' Copies the source with Clone(False) when it exists; if the source is Nothing, the current
    ''' DesignCodeNode is left as it was.
    ''' </summary>
    Public Sub SetDesignCodeNode()
        If UnitConversions.DesignCodeNodeSource IsNot Nothing Then
            UnitConversions.DesignCodeNode = UnitConversions.DesignCodeNodeSource.Clone(False)
        End If
    End Sub

    Public Sub SetDesignCodeAdvancedParameters()

        ' Each branch sets exactly one of the three method flags True. It is the alternative
        ' method when advanced parameters are set, otherwise tertiary or secondary depending on
        ' IsAdvancedFlagActive.
        If UnitConversions.IsAdvancedParametersSet Then
            UnitConversions.UseAlternativeMethod = True
            UnitConversions.UseSecondaryMethod = False
            UnitConversions.UseTertiaryMethod = False
        Else
            ' The same clearing assignment is repeated in the Catch, so a throw from the first
            ' attempt is retried instead of propagating.
            Try
                UnitConversions.IsAdvancedFlagActive = False
            Catch ex As Exception
                UnitConversions.IsAdvancedFlagActive = False
            End Try

            If UnitConversions.IsAdvancedFlagActive Then
                UnitConversions.UseAlternativeMethod = False
                UnitConversions.UseSecondaryMethod = False
                UnitConversions.UseTertiaryMethod = True
            Else
                UnitConversions.UseSecondaryMethod = True
                UnitConversions.UseAlternativeMethod = False
                UnitConversions.UseTertiaryMethod = False
            End If
        End If

        ' With the pad option on and neither advanced setting active, the secondary method is
        ' forced on; the other two flags are left as set above.
        If UnitConversions.IsPadEnabled AndAlso (UnitConversions.IsAdvancedParametersSet = False And UnitConversions.IsAdvancedFlagActive = False) Then
            UnitConversions.UseSecondaryMethod = True
        End If

    End Sub

    ''' <summary>
    ''' When the pad option is on, multiplies each wall's moment and both shear arrays by the
    ''' index-86 constant. This is skipped only when a design code node exists whose X equals the
    ''' index-449 constant; a missing node counts as amplify.
    ''' </summary>
    Public Sub AmplifyResults(ByRef pGlobal As SummaryTableBuilder.DesignSection)

        If UnitConversions.IsPadEnabled Then

            If UnitConversions.DesignCodeNode IsNot Nothing Then

                If UnitConversions.DesignCodeNode.X <> BinaryResources.GetDouble(449) Then
                    ' The wall loop runs to GetNumberOfWalls() inclusive, treating that value as
                    ' the last wall index.
                    For w As Integer = 0 To pGlobal.GetNumberOfWalls()
                        GeometryHelpers.ArrayDouble_Multiply(pGlobal.Walls(w).Settings.RES.Moment, BinaryResources.GetDouble(86))
                        GeometryHelpers.ArrayDouble_Multiply(pGlobal.Walls(w).Settings.RES.ShearI, BinaryResources.GetDouble(86))
                        GeometryHelpers.ArrayDouble_Multiply(pGlobal.Walls(w).Settings.RES.ShearJ, BinaryResources.GetDouble(86))
                    Next w
                End If

            Else

                For w As Integer = 0 To pGlobal.GetNumberOfWalls()
                    GeometryHelpers.ArrayDouble_Multiply(pGlobal.Walls(w).Settings.RES.Moment, BinaryResources.GetDouble(86))
                    GeometryHelpers.ArrayDouble_Multiply(pGlobal.Walls(w).Settings.RES.ShearI, BinaryResources.GetDouble(86))
                    GeometryHelpers.ArrayDouble_Multiply(pGlobal.Walls(w).Settings.RES.ShearJ, BinaryResources.GetDouble(86))
                Next w

            End If

        End If

    End Sub

    ''' <summary>
    ''' Uses the same pad and design-node test as AmplifyResults. It applies the index-450 constant
    ''' through each anchor's and footing pile's own AmplifyResults, for every stage from 0 to
    ''' GetNumberOfStages() inclusive.
    ''' </summary>
    Public Sub AmplifyPileResults(ByRef pGlobal As SummaryTableBuilder.DesignSection)

        If UnitConversions.IsPadEnabled Then

            If UnitConversions.DesignCodeNode IsNot Nothing Then

                If UnitConversions.DesignCodeNode.X <> BinaryResources.GetDouble(449) Then

                    For p As Integer = 0 To pGlobal.Anchors3.Count - 1
                        ' The Try sits inside the anchor loop, so a failure skips only that
                        ' anchor's remaining stages and the next anchor is still processed.
                        Try
                            For stage As Integer = 0 To pGlobal.GetNumberOfStages()
                                pGlobal.Anchors3(p).MyRes.AmplifyResults(stage, BinaryResources.GetDouble(450))
                            Next stage
                        Catch ex As Exception

                        End Try
                    Next p

                    ' A single Try wraps all stages, footings and piles, so the first failure
                    ' stops every remaining footing pile amplification.
                    Try
                        If pGlobal.Footings IsNot Nothing Then
                            For stage As Integer = 0 To pGlobal.GetNumberOfStages()
                                For Each footing As FootingModule.Footing In pGlobal.Footings
                                    For Each pile As FootingModule.FootingPile In footing.Piles
                                        pile.Element.MyRes.AmplifyResults(stage, BinaryResources.GetDouble(450))
                                    Next pile
                                Next footing
                            Next stage
                        End If
                    Catch ex As Exception

                    End Try

                End If

            Else

                For p As Integer = 0 To pGlobal.Anchors3.Count - 1
                    Try
                        For stage As Integer = 0 To pGlobal.GetNumberOfStages()
                            pGlobal.Anchors3(p).MyRes.AmplifyResults(stage, BinaryResources.GetDouble(450))
                        Next stage
                    Catch ex As Exception

                    End Try
                Next p

                Try
                    If pGlobal.Footings IsNot Nothing Then
                        For stage As Integer = 0 To pGlobal.GetNumberOfStages()
                            For Each footing As FootingModule.Footing In pGlobal.Footings
                                For Each pile As FootingModule.FootingPile In footing.Piles
                                    pile.Element.MyRes.AmplifyResults(stage, BinaryResources.GetDouble(450))
                                Next pile
                            Next footing
                        Next stage
                    End If
                Catch ex As Exception

                End Try

            End If

        End If

    End Sub

    ''' <summary>
    ''' Returns defaultSide unless the user chose the driving side. In that case sideIndex 0 or 1
    ''' maps through ProblemType to −1 or 1. Problem types 0 and 1 give the two indices opposite
    ''' signs, types 2 and 3 the same sign. Any other sideIndex or problem type keeps defaultSide.
    ''' </summary>
    Public Function PARATIE_DrivingSide(ByRef sideIndex As Integer, ByRef pGlobal As SummaryTableBuilder.DesignSection, ByVal defaultSide As Integer) As Integer

        Dim side As Integer = defaultSide

        If pGlobal.UserDrivingSide Then

            Select Case sideIndex
                Case 0
                    Select Case pGlobal.ProblemType
                        Case 0
                            side = -1
                        Case 1
                            side = 1
                        Case 2
                            side = 1
                        Case 3
                            side = -1
                    End Select
                Case 1
                    Select Case pGlobal.ProblemType
                        Case 0
                            side = 1
                        Case 1
                            side = -1
                        Case 2
                            side = 1
                        Case 3
                            side = -1
                    End Select
            End Select

        End If

        Return side

    End Function


End Module
