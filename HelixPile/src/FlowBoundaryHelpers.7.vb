#Region "Imports"

Imports System.Math
Imports BinaryResources

#End Region

Partial Module FlowBoundaryHelpers 'Water Module

#Region "Hydro - Slab Calculation (No wedging)"

    ''' <summary>
    ''' Builds the left (WaterPressureO) and right (WaterPressureP) water pressure profiles at the
    ''' wall nodes for one stage. For each soil layer, the wetted thickness between the wall bottom
    ''' and the lower of water and ground is divided by that layer's ShearStiffnessZ, and these
    ''' terms are summed. The head difference divided by that sum gives L. L then drives a running
    ''' head down each side. The pressure at a node is (head minus node elevation) times wa.Height
    ''' over Rho, and Water_DoNotAllowNeg clamps the result at the end.
    ''' </summary>
    Public Sub Water_SimpleFlow(ByVal stage As Integer,
                                ByRef SO As WallAnalysis.WallSolver,
                                ByRef WS As StageListHelpers.StageSettings,
                                ByRef wt As AnalysisOptions,
                                ByVal esLeft As BoringHelpers.Boring,
                                ByRef wg As List(Of EarthPressure.SoilLayer2),
                                ByRef pr As ProjectInfoHelper.ProjectInfo2,
                                ByRef wa As FlowSettings,
                                ByRef isy As FileUtilities.LogFile,
                                ByVal esRight As BoringHelpers.Boring)

        ' PLeft and PRight hold one wetted thickness per layer and are sized from each boring's
        ' layer list. The loops below index them up to Nlayers(), so the two counts must agree
        ' with the boring data.
        Dim NL As Integer = esLeft.Layers.Count + GetInt(0)
        Dim NR As Integer = esRight.Layers.Count + GetInt(0)
        Dim L As Double

        Dim PLeft(NL + GetInt(0) - 1) As Double
        Dim PRight(NR + GetInt(0) - 1) As Double

        Dim SUM As Double
        Dim tpa_l_upsl As Integer
        Dim tpa_r_upsl As Integer
        Dim rightLayerCount As Integer
        Dim t1 As Integer
        Dim i As Integer

        ' Rho is the divisor that turns head times wa.Height into a pressure. For UnitSystem at or
        ' above GetInt(3) it becomes GetDouble(9) divided by the project Gap, so changing Gap
        ' changes every pressure written here.
        Dim Rho = GetDouble(86)

        If pr.UnitSystem >= GetInt(3) Then
            Rho = GetDouble(9) / pr.Gap
        End If


        Dim RN_Error As String = TextDecoder.Decode("", 61630)


        'Elevations of Water Criteria Data

        Dim fl As Boolean = GetInt(1)

        ' wAInput starts as the left level (wt.Z) and wB as the right level (wt.PrimaryValue). The
        ' left ground elevation comes from the last left-surface point and the right ground from
        ' the right-surface point at index GetInt(1).
        Dim wAInput As Double = wt.Z
        tpa_l_upsl = WS.LeftSurface.GetUpperBound(GetInt(1))
        Dim tpa_l_utopEL As Double = WS.LeftSurface(tpa_l_upsl).Y
        Dim tpa_r_utopEL As Double = WS.RightSurface(GetInt(1)).Y
        Dim wB As Double = wt.PrimaryValue

        ' With a custom water line, both levels are resampled from it: the left at the wall X and
        ' the right at the first right-surface X. If sampling throws, the message is logged and
        ' the plain levels stay in force.
        Try
            If wt.UseWaterLine Then

                wAInput = wt.CustomSurface.Y_Surface(SO.RES.x)
                wB = wt.CustomSurface.Y_Surface(WS.RightSurface(GetInt(1)).X)

                If Not isy Is Nothing Then isy.WriteMSG(TextDecoder.Decode("", 59387))

            End If

        Catch ex As Exception

            If Not isy Is Nothing Then isy.WriteMSG(TextDecoder.Decode("", 62762))

        End Try

        Dim Lride As Integer

        ' With lining, once the water on either side rises above the lower ground, both levels are
        ' set to the higher of the two, so wsDif starts at zero. fl is changed, and Lride records
        ' the direction (GetInt(0) for right-to-left, -1 for left-to-right); the later blanking of
        ' pressures above the ground tests both.
        If wt.UseLining Then

            If tpa_l_utopEL > tpa_r_utopEL Then

                'Flowing Right to Left

                If Math.Max(wB, wAInput) > tpa_r_utopEL Then

                    'Flow is actually Right to Left

                    fl = GetInt(0)

                    Lride = GetInt(0)

                    wB = Math.Max(wB, wAInput)

                    wAInput = wB

                End If

            ElseIf tpa_l_utopEL < tpa_r_utopEL Then

                'Flowing left to right

                If Math.Max(wB, wAInput) > tpa_l_utopEL Then

                    'Flow is actually left to right
                    fl = GetInt(0)

                    Lride = -1

                    wB = Math.Max(wB, wAInput)

                    wAInput = wB

                End If

            Else

                ' With equal ground elevations the higher water level alone decides the direction.
                ' Equal water levels leave fl and Lride as they were.
                If wAInput > wB Then

                    'Flow is actually Right to Left
                    fl = GetInt(0)

                    Lride = GetInt(0)

                    wB = Math.Max(wB, wAInput)

                    wAInput = wB

                ElseIf wAInput < wB Then

                    'Flow is actually left to right
                    fl = GetInt(0)

                    Lride = -1

                    wB = Math.Max(wB, wAInput)

                    wAInput = wB
                End If

            End If

        End If


        If Not isy Is Nothing Then isy.WriteMSG(RN_Error + TextDecoder.Decode("", 62127) & wAInput)
        If Not isy Is Nothing Then isy.WriteMSG(RN_Error + TextDecoder.Decode("", 59727) & wB)
        ' wsDif is the head difference that drives the flow. It may be replaced below when one
        ' side has no water above the wall bottom.
        Dim wsDif As Double = wAInput - wB
        Dim wtzRight As Double = SO.RES.Top - SO.RES.L
        ' wtzRight, the active wall bottom, is the base elevation for every wetted thickness and
        ' the point where both flow paths meet.
        wtzRight = WS.WallBottomActive

        Dim oneSided As Boolean = False

        ' Layer analysis is skipped when both levels sit exactly at the bottom or when either
        ' level is at or below it. Both of these cases are then zeroed in the block after this
        ' one.
        If wAInput = wB And wtzRight = wAInput Then

            'Critical hydraulic Lever Arm. No water
            'effects.

        ElseIf Math.Min(wAInput, wB) <= wtzRight Then

            'No Water

        Else

            ' tpa_top becomes the left layer containing the wall bottom, and tpa_bot the layer
            ' containing the lower of left water and ground; both are only written to the log. The
            ' last layer has no lower neighbour, so it is tested separately after the loop.
            t1 = esLeft.Nlayers()
            Dim tpa_top As Integer
            Dim tpa_bot As Integer
            'find top and bottom of wA and wB

            For i = GetInt(0) To t1 - GetInt(0)

                If wtzRight <= esLeft.Layers(i).EL And wtzRight >= esLeft.Layers(i + GetInt(0)).EL Then

                    tpa_top = i

                End If

                If Math.Min(wAInput, tpa_l_utopEL) <= esLeft.Layers(i).EL And Math.Min(wAInput, tpa_l_utopEL) >= esLeft.Layers(i + GetInt(0)).EL Then
                    tpa_bot = i

                End If

            Next

            If wtzRight <= esLeft.Layers(t1).EL Then

                tpa_top = t1

            End If

            If Math.Min(wAInput, tpa_l_utopEL) < esLeft.Layers(t1).EL Then

                tpa_bot = t1

            End If

            'Find top and bottom of wB

            rightLayerCount = esRight.Nlayers()

            'find configuration

            For i = GetInt(0) To rightLayerCount - GetInt(0)

                ' tpa_r_upsl is the right layer holding the lower of right water and ground. It is
                ' found the same way and is also only logged.
                If Math.Min(wB, tpa_r_utopEL) <= esRight.Layers(i).EL And Math.Min(wB, tpa_r_utopEL) > esRight.Layers(i + GetInt(0)).EL Then
                    tpa_r_upsl = i

                End If

            Next

            i = rightLayerCount


            If Math.Min(wB, tpa_r_utopEL) <= esRight.Layers(i).EL Then

                tpa_r_upsl = i

            End If

            ' When t1 equals GetInt(0), the left column is taken directly as its water-or-ground
            ' height above the bottom. If either column is below the GetDouble(8) floor, the dry
            ' side is set to that floor and wsDif becomes the wet side's full height above the
            ' bottom.
            If t1 = GetInt(0) Then

                tpa_top = GetInt(1)
                tpa_bot = GetInt(1)

                PLeft(GetInt(0)) = Math.Min(wAInput, tpa_l_utopEL) - wtzRight

                'If no water on left side
                If PLeft(GetInt(0)) < GetDouble(8) Or PRight(GetInt(0)) < GetDouble(8) Then

                    If PLeft(GetInt(0)) >= GetDouble(8) Then

                        wsDif = wAInput - wtzRight

                        PRight(GetInt(0)) = GetDouble(8)
                    Else

                        wsDif = wB - wtzRight
                        PLeft(GetInt(0)) = GetDouble(8)

                    End If

                End If

            End If

            ' The same direct height is used on the right when rightLayerCount equals GetInt(0).
            ' If the right height is below the floor, wsDif switches to the left height.
            If rightLayerCount = GetInt(0) Then

                tpa_r_upsl = GetInt(1)

                PRight(GetInt(0)) = Math.Min(wB, tpa_r_utopEL) - wtzRight

                If PRight(GetInt(0)) < GetDouble(8) Then
                    If PLeft(GetInt(0)) >= GetDouble(8) Then

                        wsDif = wAInput - wtzRight
                        PRight(GetInt(0)) = GetDouble(8)

                    End If
                End If

            End If

            If Not isy Is Nothing Then isy.WriteMSG(RN_Error + TextDecoder.Decode("", 62427) & tpa_top)
            If Not isy Is Nothing Then isy.WriteMSG(RN_Error + TextDecoder.Decode("", 58672) & tpa_bot)

            If Not isy Is Nothing Then isy.WriteMSG(RN_Error + TextDecoder.Decode("", 57611) & tpa_r_upsl)


            'Determine layer by layer corrected pressures


            If t1 > GetInt(0) Then
                ' A left layer's wetted thickness is its overlap with the band from the wall
                ' bottom up to the water, or up to the ground when water stands above it. Later
                ' matching tests override earlier ones. Example: a layer from 10 down to 6, bottom
                ' 4, water 8 below ground 12 gives 8 minus the larger of 6 and 4, which is 2.
                For i = GetInt(0) To t1 - GetInt(0)

                    If wAInput <= tpa_l_utopEL Then

                        If wAInput >= wtzRight Then

                            If wAInput <= esLeft.Layers(i + GetInt(0)).EL Then
                                PLeft(i) = GetDouble(8)
                            End If
                            If wAInput <= esLeft.Layers(i).EL And wAInput >= esLeft.Layers(i + GetInt(0)).EL And wAInput >= wtzRight Then
                                PLeft(i) = wAInput - Math.Max(esLeft.Layers(i + GetInt(0)).EL, wtzRight)
                            End If
                            If (wAInput > esLeft.Layers(i).EL) And esLeft.Layers(i + GetInt(0)).EL >= wtzRight Then
                                PLeft(i) = esLeft.Layers(i).EL - esLeft.Layers(i + GetInt(0)).EL
                            End If

                            If (wAInput > esLeft.Layers(i).EL) And wtzRight >= esLeft.Layers(i + GetInt(0)).EL And wtzRight <= esLeft.Layers(i).EL Then
                                PLeft(i) = esLeft.Layers(i).EL - wtzRight
                            End If
                        End If

                    End If

                    ' When water stands above the left ground, the band is capped at the ground,
                    ' so free water above the surface adds no seepage thickness.
                    If wAInput > tpa_l_utopEL Then

                        'in TL Situation

                        If (esLeft.Layers(i + GetInt(0)).EL < tpa_l_utopEL) And esLeft.Layers(i).EL >= tpa_l_utopEL And (wtzRight < esLeft.Layers(i + GetInt(0)).EL) Then
                            PLeft(i) = tpa_l_utopEL - esLeft.Layers(i + GetInt(0)).EL
                        End If

                        If (esLeft.Layers(i + GetInt(0)).EL < tpa_l_utopEL) And (esLeft.Layers(i).EL < tpa_l_utopEL) And (wtzRight < esLeft.Layers(i + GetInt(0)).EL) Then
                            PLeft(i) = esLeft.Layers(i).EL - esLeft.Layers(i + GetInt(0)).EL
                        End If

                        If (esLeft.Layers(i + GetInt(0)).EL < wtzRight) And (esLeft.Layers(i).EL < tpa_l_utopEL) And (esLeft.Layers(i).EL > wtzRight) Then
                            PLeft(i) = esLeft.Layers(i).EL - wtzRight
                        End If

                        If wAInput <= esLeft.Layers(i).EL And (wAInput > esLeft.Layers(i + GetInt(0)).EL) And (wAInput > wtzRight) And (wtzRight > esLeft.Layers(i + GetInt(0)).EL) Then
                            PLeft(i) = wAInput - wtzRight
                        End If

                        If esLeft.Layers(i).EL >= tpa_l_utopEL And wtzRight >= esLeft.Layers(i + GetInt(0)).EL Then
                            PLeft(i) = tpa_l_utopEL - wtzRight
                        End If

                        ' Clamping to the GetDouble(8) floor stops layers lying outside the band
                        ' from reducing SUM.
                        PLeft(i) = Math.Max(PLeft(i), GetDouble(8))

                    End If


                Next



                ' The last left layer has no next layer, so its thickness is the lowest of its
                ' top, the water and the ground, minus the bottom.
                If wAInput >= wtzRight Then
                    If (wtzRight < esLeft.Layers(t1).EL) And (wAInput > wtzRight) Then
                        PLeft(t1) = Math.Min(esLeft.Layers(t1).EL, Math.Min(wAInput, tpa_l_utopEL)) - wtzRight
                    End If
                End If


                PLeft(GetInt(1)) = GetDouble(8)

            End If


            If rightLayerCount > GetInt(0) Then

                ' The right loop applies the left rules to wB and the right ground. The order of
                ' the tests matters, because each later matching test overwrites PRight(i).
                For i = GetInt(0) To rightLayerCount - GetInt(0)

                    If wB <= tpa_r_utopEL Then

                        If wB >= wtzRight Then


                            If wB <= esRight.Layers(i).EL And wB >= esRight.Layers(i + GetInt(0)).EL And (wB > wtzRight) Then
                                PRight(i) = wB - esRight.Layers(i + GetInt(0)).EL
                            End If
                            If wB <= esRight.Layers(i + GetInt(0)).EL Then
                                PRight(i) = GetDouble(8)
                            End If
                            If (wB > esRight.Layers(i).EL) And esRight.Layers(i + GetInt(0)).EL >= wtzRight Then
                                PRight(i) = esRight.Layers(i).EL - esRight.Layers(i + GetInt(0)).EL
                            End If
                            If wB <= esRight.Layers(i).EL And (wB > esRight.Layers(i + GetInt(0)).EL) And (wB > wtzRight) And (wtzRight > esRight.Layers(i + GetInt(0)).EL) Then
                                PRight(i) = wB - wtzRight
                            End If
                            If wB >= esRight.Layers(i).EL And esRight.Layers(i + GetInt(0)).EL <= wtzRight Then
                                PRight(i) = esRight.Layers(i).EL - wtzRight
                            End If

                        End If


                    End If

                    If wB > tpa_r_utopEL Then

                        'in TL Situation

                        If (esRight.Layers(i + GetInt(0)).EL < tpa_r_utopEL) And esRight.Layers(i).EL >= tpa_r_utopEL And (wtzRight < esRight.Layers(i + GetInt(0)).EL) Then
                            PRight(i) = tpa_r_utopEL - esRight.Layers(i + GetInt(0)).EL
                        End If
                        If (esRight.Layers(i + GetInt(0)).EL < tpa_r_utopEL) And (esRight.Layers(i).EL < tpa_r_utopEL) And (wtzRight < esRight.Layers(i + GetInt(0)).EL) Then
                            PRight(i) = esRight.Layers(i).EL - esRight.Layers(i + GetInt(0)).EL

                        End If

                        If (esRight.Layers(i + GetInt(0)).EL < wtzRight) And (esRight.Layers(i).EL < tpa_r_utopEL) And (esRight.Layers(i).EL > wtzRight) Then
                            PRight(i) = esRight.Layers(i).EL - wtzRight
                        End If

                        If wB <= esRight.Layers(i).EL And (wB > esRight.Layers(i + GetInt(0)).EL) And (wB > wtzRight) And (wtzRight > esRight.Layers(i + GetInt(0)).EL) Then
                            PRight(i) = wB - wtzRight

                        End If
                        If esRight.Layers(i).EL >= tpa_r_utopEL And wtzRight >= esRight.Layers(i + GetInt(0)).EL Then
                            PRight(i) = tpa_r_utopEL - wtzRight
                        End If

                    End If

                    PRight(i) = Math.Max(PRight(i), GetDouble(8))

                Next


                If wAInput >= wtzRight Then
                    If (wtzRight < esLeft.Layers(t1).EL) And wAInput > wtzRight Then
                        PLeft(t1) = Math.Min(esLeft.Layers(t1).EL, Math.Min(wAInput, tpa_l_utopEL)) - wtzRight
                    End If
                End If

                ' The last right layer is handled as on the left side.
                If wB >= wtzRight Then
                    If (wtzRight < esRight.Layers(rightLayerCount).EL) And wB > wtzRight Then
                        PRight(rightLayerCount) = Math.Min(esRight.Layers(rightLayerCount).EL, Math.Min(wB, tpa_r_utopEL)) - wtzRight
                    End If

                End If

            End If

            ' SUM is the series resistance of both flow paths: each wetted thickness divided by
            ' the ShearStiffnessZ of that layer's soil type in wg. Every layer's SoilTypeIndex
            ' must therefore be a valid index into wg.
            SUM = GetDouble(8)

            For i = GetInt(0) To t1
                SUM += PLeft(i) / wg(esLeft.Layers(i).SoilTypeIndex).ShearStiffnessZ
            Next

            For i = GetInt(0) To rightLayerCount
                SUM += PRight(i) / wg(esRight.Layers(i).SoilTypeIndex).ShearStiffnessZ
            Next

            L = GetDouble(8)


            Dim fsaqW As Double = wAInput


            ' With one water level below the bottom, no seepage is computed. The dry side is
            ' zeroed and the wet side gets plain hydrostatic pressure only at nodes from
            ' tpa_l_utopEL up to its water level.
            If wAInput < wtzRight Or wB < wtzRight Then

                oneSided = True

                'No flow on side1
                If wAInput >= wtzRight Then

                    wsDif = wAInput - wtzRight
                    fsaqW = wB

                    If Not isy Is Nothing Then isy.WriteMSG(TextDecoder.Decode("", 58642))

                    ' Nodes are visited from GetInt(1) to NodeCount. Nodes below the wall bottom
                    ' keep whatever pressure they already held on the wet side.
                    For i = GetInt(1) To SO.NodeCount()

                        SO.WaterPressureP(i, stage) = GetDouble(8)

                        If SO.RES.EL(i) >= wtzRight Then

                            If SO.RES.EL(i) >= tpa_l_utopEL And SO.RES.EL(i) <= wAInput Then
                                Dim L4 As Double = (wAInput - SO.RES.EL(i))
                                SO.WaterPressureO(i, stage) = L4 * wa.Height / Rho
                            Else

                                SO.WaterPressureO(i, stage) = GetDouble(8)
                            End If
                        End If
                    Next


                Else

                    'Otherwise, no flow on side 2
                    wsDif = wB - wtzRight
                    fsaqW = wAInput

                    If Not isy Is Nothing Then isy.WriteMSG(RN_Error + TextDecoder.Decode("", 62129))
                    For i = GetInt(1) To SO.NodeCount()

                        SO.WaterPressureO(i, stage) = GetDouble(8)
                        If SO.RES.EL(i) >= wtzRight Then

                            If SO.RES.EL(i) >= tpa_l_utopEL And SO.RES.EL(i) <= wB Then
                                Dim L4 As Double = (wB - SO.RES.EL(i))
                                SO.WaterPressureP(i, stage) = L4 * wa.Height / Rho
                            Else
                                SO.WaterPressureP(i, stage) = GetDouble(8)
                            End If
                        End If

                    Next

                End If

            End If

        End If

        If Not oneSided Then

            ' Reached when the layer analysis was skipped or a level sits exactly on the bottom;
            ' every node on both sides is then zeroed.
            If wAInput <= wtzRight Or wB <= wtzRight Then

                wsDif = GetDouble(8)
                SUM = GetDouble(9)

                If Not isy Is Nothing Then isy.WriteMSG(RN_Error + TextDecoder.Decode("", 59822))

                For i = GetInt(1) To SO.NodeCount()

                    SO.WaterPressureO(i, stage) = GetDouble(8)
                    SO.WaterPressureP(i, stage) = GetDouble(8)
                Next

            Else

                If SUM <> GetDouble(8) Then
                    ' L = wsDif/SUM is the loss that, when taken from the higher side over its
                    ' resistance and given to the lower side over its own, brings both heads to
                    ' one value at the wall bottom. A zero SUM gives L of zero, leaving both sides
                    ' hydrostatic. The sign of L is dropped here and supplied by k.
                    L = wsDif / SUM
                Else
                    L = GetDouble(8)
                End If

                L = Abs(L)


                If Not isy Is Nothing Then isy.WriteMSG(RN_Error + TextDecoder.Decode("", 58179) & Abs(L))

                If Not isy Is Nothing Then isy.WriteMSG(RN_Error + TextDecoder.Decode("", 58189))

                Dim runningsum_A As Double

                Dim k As Integer = GetInt(0)

                Dim layer As Integer

                Try

                    layer = GetInt(0)

                    runningsum_A = wAInput

                    ' k is -1 when the left level is at least the right one, so the left head
                    ' falls with depth; otherwise k takes the GetInt(0) value. Equal levels make
                    ' wsDif and L zero, so k then has no effect.
                    If wAInput >= wB Then
                        k = -1

                    Else

                        'Direction is the direction wB
                        'is with respect to wA
                        k = GetInt(0)


                    End If

                    ' Nodes are assumed to be ordered by falling elevation. The layer advances to
                    ' the next one when a node drops below that layer's top, and is capped at t1.
                    ' Each node adds k·L·(wetted interval)/stiffness to the head. Example: wA 10,
                    ' wB 6, a left layer 10 thick with stiffness 2 and a right layer 6 thick with
                    ' stiffness 3 give SUM 7 and L 4/7. The left head at the bottom is then 10 −
                    ' (4/7)(10)/2 ≈ 7.14.
                    For i = GetInt(0) To SO.NodeCount()

                        If ((layer + GetInt(0)) <= t1) Then

                            If SO.RES.EL(i) < esLeft.Layers(layer + GetInt(0)).EL Then

                                layer = layer + GetInt(0)

                            End If

                        End If

                        'Layer cannot exceed the last layer
                        If layer > t1 Then layer = t1

                        If wAInput <= SO.RES.EL(i) Then SO.WaterPressureO(i, stage) = GetDouble(8)


                        If SO.RES.EL(i) >= wtzRight Then

                            If SO.RES.EL(i) < tpa_l_utopEL Then

                                If wAInput > SO.RES.EL(i) Then

                                    runningsum_A = runningsum_A + (k * L * (Min(SO.RES.EL(i - GetInt(0)), wAInput) - SO.RES.EL(i)) / wg(esLeft.Layers(layer).SoilTypeIndex).ShearStiffnessZ)

                                    Dim L4 As Double = (runningsum_A - SO.RES.EL(i))

                                    SO.WaterPressureO(i, stage) = L4 * wa.Height / Rho


                                End If

                            Else

                                ' Above the left ground the running head has not changed yet, so
                                ' the pressure there is the free-water hydrostatic value.
                                If SO.RES.EL(i) <= wAInput Then

                                    Dim L4 As Double = (runningsum_A - SO.RES.EL(i))
                                    SO.WaterPressureO(i, stage) = L4 * wa.Height / Rho

                                End If

                            End If

                        Else

                            SO.WaterPressureO(i, stage) = GetDouble(8)

                        End If

                        ' When fl is set and Lride is -1, left pressures above the left ground are
                        ' removed.
                        If fl And Lride = -1 Then

                            'Flow right to left

                            If SO.RES.EL(i) > tpa_l_utopEL Then

                                SO.WaterPressureO(i, stage) = GetDouble(8)

                            End If

                        End If


                    Next


                    ' After the running-head pass, the GetInt(1) node is recomputed as plain
                    ' hydrostatic pressure from wAInput, and the same fl and Lride rule is applied
                    ' to it.
                    i = GetInt(1)
                    If SO.RES.EL(GetInt(1)) <= wAInput Then

                        SO.WaterPressureO(GetInt(1), stage) = ((wAInput - SO.RES.EL(GetInt(1))) * wa.Height / Rho)


                        If fl And Lride = -1 Then

                            If SO.RES.EL(i) > tpa_l_utopEL Then

                                SO.WaterPressureO(i, stage) = GetDouble(8)

                            End If

                        End If

                    End If

                Catch xe As System.Exception

                    ' A failure shows the exception in a message box and leaves the left side
                    ' partly filled; the right-side pass still runs.
                    MsgBox(xe.ToString, TextDecoder.Decode("", 59575))

                End Try

                'B

                Try

                    layer = GetInt(0)

                    ' The right pass mirrors the left one using wB, the right layers and the right
                    ' ground, with k = -1 when wB is at least wAInput. Above the right ground the
                    ' pressure comes straight from wB.
                    runningsum_A = wB
                    If wB >= wAInput Then k = -1 Else k = GetInt(0)


                    For i = GetInt(0) To SO.NodeCount()

                        If ((layer + GetInt(0)) <= rightLayerCount) Then

                            If SO.RES.EL(i) < esRight.Layers(layer + GetInt(0)).EL Then

                                layer = layer + GetInt(0)

                            End If

                        End If

                        'Layer cannot exceed the last layer
                        If layer > rightLayerCount Then layer = rightLayerCount

                        If wB <= SO.RES.EL(i) Then SO.WaterPressureP(i, stage) = GetDouble(8)


                        If SO.RES.EL(i) >= wtzRight Then

                            If SO.RES.EL(i) < tpa_r_utopEL Then

                                If wB > SO.RES.EL(i) Then

                                    runningsum_A = runningsum_A + k * L * (Min(SO.RES.EL(i - GetInt(0)), wB) - SO.RES.EL(i)) / wg(esRight.Layers(layer).SoilTypeIndex).ShearStiffnessZ

                                    Dim L4 As Double = (runningsum_A - SO.RES.EL(i))

                                    SO.WaterPressureP(i, stage) = L4 * wa.Height / Rho


                                End If

                            Else

                                If SO.RES.EL(i) <= wB Then

                                    Dim L4 As Double = (wB - SO.RES.EL(i))
                                    SO.WaterPressureP(i, stage) = L4 * wa.Height / Rho

                                End If


                            End If

                        Else

                            SO.WaterPressureP(i, stage) = GetDouble(8)


                        End If

                        ' When fl is set and Lride equals GetInt(0), right pressures above the
                        ' right ground are removed.
                        If fl And Lride = GetInt(0) Then
                            If SO.RES.EL(i) > tpa_r_utopEL Then
                                SO.WaterPressureP(i, stage) = GetDouble(8)
                            End If
                        End If


                    Next

                    i = GetInt(1)
                    If SO.RES.EL(GetInt(1)) <= wB Then
                        SO.WaterPressureP(GetInt(1), stage) = ((wB - SO.RES.EL(GetInt(1))) * wa.Height / Rho)

                        If fl And Lride = GetInt(0) Then
                            If SO.RES.EL(i) > tpa_r_utopEL Then
                                SO.WaterPressureP(i, stage) = GetDouble(8)
                            End If
                        End If

                    End If


                Catch xte As System.Exception

                    MsgBox(xte.ToString, TextDecoder.Decode("", 62245))

                End Try

            End If

        End If


        ' The method ends by clamping, so no pressure in the clamped node range is left below
        ' GetDouble(8).
        Water_DoNotAllowNeg(SO, stage)

    End Sub


    ''' <summary>
    ''' Raises each node's left and right water pressure for the stage to at least GetDouble(8),
    ''' over the node range given by the upper bound of RES.EL. Only the two pressure arrays are
    ''' read and written.
    ''' </summary>
    Public Sub Water_DoNotAllowNeg(ByRef SO As WallAnalysis.WallSolver, ByRef stage As Integer)

        For i As Integer = GetInt(1) To SO.RES.EL.GetUpperBound(GetInt(1))
            SO.WaterPressureO(i, stage) = Math.Max(SO.WaterPressureO(i, stage), GetDouble(8))
            SO.WaterPressureP(i, stage) = Math.Max(SO.WaterPressureP(i, stage), GetDouble(8))
        Next

    End Sub

#End Region

End Module
