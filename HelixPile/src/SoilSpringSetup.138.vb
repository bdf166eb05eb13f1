' Computes the stress at a point from strip surcharges by cutting each load into short slices and
' adding up what each slice contributes. SH_StripLoad and SH_StripLoad_ForceTreatAsSurfaceLoad
' step from one end of a surcharge toward the other. At each step they interpolate the load's
' staged values and pass the slice to DH_StripLoad. DH_StripLoad reduces the slice to resultant
' values and a position, then calls SH_LineLoad. Calculate_SH_StripLoads_AtPoint and
' Calculate_SZ_StripLoads_AtPoint loop over a surcharge list, filter by stage and flags, scale
' each result by the factor from SetSoilCaseLoadFactors and sum. The SZ version also accumulates
' permanent load types into ActiveStageLoad.
Imports System.Math

Partial Module SoilSpringSetup

    Partial Public Class MseCalculator

        ''' <summary>
        ''' Calculates the stress at a point due to a strip load.
        ''' </summary>
        ''' <param name="s">Strip load</param>
        ''' <param name="sCase">Stage to which the load belongs</param>
        ''' <param name="PT">Point coordinates</param>
        ''' <param name="gUnsat">Value passed on to the line load calculation</param>
        ''' <param name="CheckY">Check flag passed on to the line load calculation</param>
        ''' <param name="Stages">Stage settings</param>
        ''' <param name="SoilProfile">Wall solver</param>
        ''' <param name="Proj">Design section</param>
        ''' <param name="bIsExactlyAtBottom">Flag passed on to the line load calculation</param>
        ''' <param name="cutOffAbove">Cut-off flag of the load</param>
        ''' <param name="ProjSoilProfile">Project model</param>
        ''' <param name="cutoff">[Optional] Cut-off side, default 0</param>
        ''' <returns>
        ''' Returns the stress at point due to strip load
        ''' </returns>
        Public Shared Function SH_StripLoad(ByVal s As SurchargeCalculations.Surcharge, ByVal sCase As Integer, ByVal PT As GraphDrawing2.DataPoint,
                                            ByVal gUnsat As Double, ByVal CheckY As Boolean,
                                            ByRef Stages As StageListHelpers.StageSettings, ByRef SoilProfile As WallAnalysis.WallSolver,
                                            ByRef Proj As SummaryTableBuilder.DesignSection, ByRef bIsExactlyAtBottom As Boolean,
                                            ByRef cutOffAbove As Double, ByRef ProjSoilProfile As CountryLookup.ProjectModel,
                                            Optional ByVal cutoff As Integer = 0) As Double

            ' ZTops and ZBot hold the two geometric ends of the current slice. ZBots and ZTopAvg
            ' hold the staged values at the slice's start and end. They go to DH_StripLoad in the
            ' order ZBots, ZTopAvg, ZTops, ZBot, which maps onto its A, B, C and D.
            Dim ZTops, ZBot, ZBots, ZTopAvg As GraphDrawing2.DataPoint
            Dim xCurrent, dy, strip_nowall_height, strip_wall_height As Double
            Dim i As Integer
            Dim zCurrent, m_topx As Double
            ' N1 is the default slice count. It can be raised at the top of the method for long
            ' loads, and every step width below is the span divided by it.
            Dim N1 As Integer = BinaryResources.GetInt(54)
            Dim depthTotal, m_topz, m_slopeZ, zBotSoil As Double
            ' This starting value is the accumulator and is also what every early return and the
            ' exception handler hand back.
            Dim zReturn As Double = BinaryResources.GetDouble(8)
            Dim zchk As Double
            Dim zmax As Double
            Dim bIsExiting As Boolean

            ' dPx and dPz are signed differences between the two ends. Step widths keep that sign,
            ' so stepping from the GetInt(1) end always moves toward the GetInt(0) end, whichever
            ' end has the larger coordinate.
            Dim dPx As Double = s.GetX(BinaryResources.GetInt(0)) - s.GetX(BinaryResources.GetInt(1))
            Dim dPz As Double = s.GetZ(BinaryResources.GetInt(0), sCase) - s.GetZ(BinaryResources.GetInt(1), sCase)
            ' Extra slices are added only when the horizontal span exceeds the threshold. The
            ' count becomes the larger of the default and |dPx| / maxLength, so long loads get
            ' slices no wider than about maxLength.
            If Abs(dPx) > BinaryResources.GetDouble(8) Then
                Dim maxLength As Double = BinaryResources.GetDouble(17)
                ' maxLength depends on the project's unit system: a different resource value is
                ' used when UnitSystem is above GetInt(0).
                If Proj.ProjectInfo.UnitSystem > BinaryResources.GetInt(0) Then
                    maxLength = BinaryResources.GetDouble(1)
                End If
                ' CInt rounds rather than truncating. If |dPx| / maxLength is 12.6, N1 becomes 13
                ' (when that exceeds the default), and each slice is then slightly narrower than
                ' maxLength.
                N1 = CInt(Max(N1, Abs(dPx) / maxLength))
            End If

            Try
                ' Takes the surface elevation at the wall's X relative to SoilProfile.Top() -
                ' SoilProfile.Length(). If the lookup throws, the variable keeps the Double
                ' default of 0.
                strip_nowall_height = SurfaceCalculations.Y_SurfaceNoWalls(SoilProfile.XCoordinate(), Stages) - (SoilProfile.Top() - SoilProfile.Length())
            Catch ex As Exception
            End Try
            Try
                ' Does the same height lookup offset by RES.W from the wall's X. This gives the
                ' value used for loads lying past the wall position.
                strip_wall_height = SurfaceCalculations.Y_SurfaceNoWalls(SoilProfile.XCoordinate() + SoilProfile.RES.W, Stages) - (SoilProfile.Top() - SoilProfile.Length())
            Catch ex As Exception
            End Try
            ' Heights at or below the GetDouble(8) threshold, including a failed lookup left at 0,
            ' are replaced by the GetDouble(9) fallback before zchk picks one of them.
            If strip_nowall_height <= BinaryResources.GetDouble(8) Then strip_nowall_height = BinaryResources.GetDouble(9)
            If strip_wall_height <= BinaryResources.GetDouble(8) Then strip_wall_height = BinaryResources.GetDouble(9)

            Try
                ' A load whose two ends coincide in both X and Z has no extent to slice, so the
                ' starting value is returned at once.
                If s.GetX(BinaryResources.GetInt(1)) = s.GetX(BinaryResources.GetInt(0)) And s.GetZ(BinaryResources.GetInt(1), sCase) = s.GetZ(BinaryResources.GetInt(0), sCase) Then Return zReturn
                ' Loads flagged IsOnWall skip all slicing and return the starting value.
                If s.IsOnWall Then GoTo 61
                ' zchk takes the height on the side of the wall where the load's GetInt(0) end
                ' lies. It is passed on for the surface and vertical cases.
                If s.GetX(BinaryResources.GetInt(0)) <= SoilProfile.XCoordinate() Then
                    zchk = strip_nowall_height
                Else
                    zchk = strip_wall_height
                End If
                ' A nonzero cutoff selects a side. Below GetInt(1), loads lying wholly at smaller
                ' X than the point are dropped; otherwise loads lying wholly at larger X are
                ' dropped. In either case, a point strictly between the two end X values also gets
                ' the starting value.
                If cutoff <> 0 Then
                    If cutoff < BinaryResources.GetInt(1) Then
                        If Max(s.GetX(BinaryResources.GetInt(1)), s.GetX(BinaryResources.GetInt(0))) < PT.X Then
                            zReturn = BinaryResources.GetDouble(8) : GoTo 61
                        End If
                    Else
                        If Min(s.GetX(BinaryResources.GetInt(1)), s.GetX(BinaryResources.GetInt(0))) > PT.X Then
                            zReturn = BinaryResources.GetDouble(8) : GoTo 61
                        End If
                    End If
                    If PT.X > Min(s.GetX(BinaryResources.GetInt(1)), s.GetX(BinaryResources.GetInt(0))) And PT.X < Max(s.GetX(BinaryResources.GetInt(1)), s.GetX(BinaryResources.GetInt(0))) Then
                        zReturn = BinaryResources.GetDouble(8) : GoTo 61
                    End If
                End If

                'Calculate the strip load
                If s.IsSurface Then

                    ' depthTotal is the signed slice width along X, for example -2.5 when dPx is
                    ' -25 and N1 is 10.
                    depthTotal = dPx / N1
                    ' ZTops is set here but replaced at the top of every pass. ZBots must hold the
                    ' staged values at the start end before the first slice.
                    ZTops.X = s.GetX(BinaryResources.GetInt(1))
                    ZTops.Y = s.GetZ(BinaryResources.GetInt(1), sCase)
                    ZBots.X = s.GetStageX(BinaryResources.GetInt(1), sCase)
                    ZBots.Y = s.GetStageZ(BinaryResources.GetInt(1), sCase)

                    'now dumb down for large planar, but thick, loads
                    'assume equal distribution with depth
                    If dPx = BinaryResources.GetDouble(8) Then
                        ' Horizontal slicing needs a horizontal span, and the slopes below divide
                        ' by dPx.
                        zReturn = BinaryResources.GetDouble(8) : GoTo 61
                    End If

                    Try
                        ' m_topx is the change in the staged X value per unit of horizontal
                        ' distance along the load. The loop uses it to interpolate the staged
                        ' value at each slice end.
                        m_topx = (s.GetStageX(BinaryResources.GetInt(0), sCase) - s.GetStageX(BinaryResources.GetInt(1), sCase)) / dPx 'Delta Pressure per horizontal change (m)
                    Catch ex As Exception
                        m_topx = BinaryResources.GetDouble(8)
                    End Try
                    Try
                        m_topz = (s.GetStageZ(BinaryResources.GetInt(0), sCase) - s.GetStageZ(BinaryResources.GetInt(1), sCase)) / dPx 'Delta Pressure per horizontal change (m)
                    Catch ex As Exception
                        m_topz = BinaryResources.GetDouble(8)
                    End Try

                    ' dy goes into DH_StripLoad's gUnsat slot unchanged for every slice of a
                    ' surface load.
                    dy = BinaryResources.GetDouble(8)

                    ' xCurrent marks the far edge of the first slice, so each pass covers xCurrent
                    ' - depthTotal to xCurrent.
                    xCurrent = s.GetX(BinaryResources.GetInt(1)) + depthTotal

                    ' Each pass builds one slice and advances xCurrent by one signed step.
                    For i = BinaryResources.GetInt(0) To N1 Step BinaryResources.GetInt(0)

                        ZTops.X = xCurrent - depthTotal
                        ' Both slice ends take the stage's ground surface elevation rather than
                        ' the load's own Z. This makes a surface load follow the ground profile.
                        ZTops.Y = SurfaceCalculations.Y_SurfaceNoWalls(sCase, xCurrent - depthTotal, Stages)

                        ZBot.X = xCurrent
                        ZBot.Y = SurfaceCalculations.Y_SurfaceNoWalls(sCase, xCurrent, Stages)

                        ' Linear interpolation of the staged values from the start end. For
                        ' example, a staged start X of 10, m_topx of 0.5 and xCurrent 4 units past
                        ' the start give 12.
                        ZTopAvg.X = s.GetStageX(BinaryResources.GetInt(1), sCase) + m_topx * (xCurrent - s.GetX(BinaryResources.GetInt(1)))
                        ZTopAvg.Y = s.GetStageZ(BinaryResources.GetInt(1), sCase) + m_topz * (xCurrent - s.GetX(BinaryResources.GetInt(1)))

                        'Add this bit
                        zReturn += DH_StripLoad(ZBots, ZTopAvg, ZTops, ZBot, PT, gUnsat, CheckY, dy, bIsExactlyAtBottom, zchk, BinaryResources.GetInt(1), Proj.ProjectInfo)

                        ' The end values of this slice become the start values of the next, so the
                        ' staged profile stays continuous across slices.
                        ZBots = ZTopAvg
                        xCurrent += depthTotal
                    Next
                Else
                    ' A load with distinct end X values is sliced along X. A load with equal end X
                    ' values is vertical and is sliced along Z in the Else branch.
                    If s.GetX(BinaryResources.GetInt(1)) <> s.GetX(BinaryResources.GetInt(0)) Then 'Calculating a H-Strip load

                        depthTotal = dPx / N1

                        ZTops.X = s.GetX(BinaryResources.GetInt(1))
                        ZTops.Y = s.GetZ(BinaryResources.GetInt(1), sCase)
                        ZBots.X = s.GetStageX(BinaryResources.GetInt(1), sCase)
                        ZBots.Y = s.GetStageZ(BinaryResources.GetInt(1), sCase)

                        'now dumb down for large planar, but thick, loads
                        'assume equal distribution with depth
                        Try
                            ' m_slopeZ is the load line's rise per unit X. It places each slice
                            ' end on the line between the two ends.
                            m_slopeZ = (s.GetZ(BinaryResources.GetInt(0), sCase) - s.GetZ(BinaryResources.GetInt(1), sCase)) / dPx 'Delta Pressure per horizontal change (m)
                        Catch ex As Exception
                            m_slopeZ = BinaryResources.GetDouble(8)
                        End Try
                        Try
                            m_topx = (s.GetStageX(BinaryResources.GetInt(0), sCase) - s.GetStageX(BinaryResources.GetInt(1), sCase)) / dPx 'Delta Pressure per horizontal change (m)
                        Catch ex As Exception
                            m_topx = BinaryResources.GetDouble(8)
                        End Try
                        Try
                            m_topz = (s.GetStageZ(BinaryResources.GetInt(0), sCase) - s.GetStageZ(BinaryResources.GetInt(1), sCase)) / dPx 'Delta Pressure per horizontal change (m)
                        Catch ex As Exception
                            m_topz = BinaryResources.GetDouble(8)
                        End Try

                        ' dy is reset here and then recomputed for each slice from the general
                        ' surface at that slice's start.
                        dy = BinaryResources.GetDouble(8)

                        ' Returns before any slice is added when cutOffAbove equals the
                        ' GetDouble(3) value and the test of PT.Y against the lower end elevation
                        ' matches the CBool(GetInt(1)) flag.
                        If cutOffAbove = BinaryResources.GetDouble(3) And (Not (PT.Y >= Min(s.GetZ(BinaryResources.GetInt(1), sCase), s.GetZ(BinaryResources.GetInt(0), sCase)))) = CBool(BinaryResources.GetInt(1)) Then Return zReturn
                        xCurrent = s.GetX(BinaryResources.GetInt(1)) + depthTotal

                        For i = BinaryResources.GetInt(0) To N1 Step BinaryResources.GetInt(0)
                            ZBot.X = xCurrent
                            ' zBotSoil is the stage's ground elevation at the slice end. It
                            ' decides whether the slice end lies above, on or below the ground.
                            zBotSoil = SurfaceCalculations.Y_SurfaceNoWalls(sCase, xCurrent, Stages)
                            ZBot.Y = s.GetZ(BinaryResources.GetInt(1), sCase) + m_slopeZ * (xCurrent - s.GetX(BinaryResources.GetInt(1)))
                            ' Above ground, both staged components get the GetDouble(8) value
                            ' instead of interpolated ones. CheckY is left unchanged, so it keeps
                            ' whatever an earlier slice set.
                            If ZBot.Y > zBotSoil Then
                                ZTopAvg.X = BinaryResources.GetDouble(8)
                                ZTopAvg.Y = BinaryResources.GetDouble(8)
                            ElseIf ZBot.Y = zBotSoil Then
                                ZTopAvg.X = s.GetStageX(BinaryResources.GetInt(1), sCase) + m_topx * (xCurrent - s.GetX(BinaryResources.GetInt(1)))
                                ZTopAvg.Y = s.GetStageZ(BinaryResources.GetInt(1), sCase) + m_topz * (xCurrent - s.GetX(BinaryResources.GetInt(1)))
                                ' CheckY is a ByVal copy, so setting it here affects this slice
                                ' and every later slice in the loop, but not the caller.
                                CheckY = CBool(BinaryResources.GetInt(0))
                            Else
                                ZTopAvg.X = s.GetStageX(BinaryResources.GetInt(1), sCase) + m_topx * (xCurrent - s.GetX(BinaryResources.GetInt(1)))
                                ZTopAvg.Y = s.GetStageZ(BinaryResources.GetInt(1), sCase) + m_topz * (xCurrent - s.GetX(BinaryResources.GetInt(1)))
                                CheckY = CBool(BinaryResources.GetInt(1))
                            End If

                            If Not s.IsSurface Then
                                ' dy is the general surface elevation at the slice start, from the
                                ' Project3D model, minus the slice start's Y.
                                dy = SurfaceCalculations.Y_SurfaceGeneral(sCase, ZTops.X, Proj, CountryLookup.Project3D) - ZTops.Y
                            End If

                            ' Here the local dy fills DH_StripLoad's gUnsat slot and GetDouble(8)
                            ' fills its dy slot. A constant expression goes to the ByRef
                            ' bIsExactlyAtBottom, so any value written back is discarded.
                            zReturn += DH_StripLoad(ZBots, ZTopAvg, ZTops, ZBot, PT, gUnsat, CheckY, dy, CBool(BinaryResources.GetInt(1)), BinaryResources.GetDouble(8), BinaryResources.GetInt(1), Proj.ProjectInfo)

                            ' Both the geometry and the staged values roll forward, so the next
                            ' slice starts where this one ended.
                            ZTops = ZBot
                            ZBots = ZTopAvg
                            xCurrent += depthTotal
                        Next
                    Else 'Calculating a V-Strip load

                        ' Vertical loads are sliced by signed Z steps. The step sign follows which
                        ' end is higher.
                        depthTotal = dPz / N1
                        ZTops.X = s.GetX(BinaryResources.GetInt(1))
                        ZTops.Y = s.GetZ(BinaryResources.GetInt(1), sCase)
                        ZBots.X = s.GetStageX(BinaryResources.GetInt(1), sCase)
                        ZBots.Y = s.GetStageZ(BinaryResources.GetInt(1), sCase)

                        'now dumb down for large planar, but thick, loads
                        'assume equal distribution with depth
                        Try
                            ' Slopes are taken per unit of Z here, so interpolation follows the
                            ' distance in Z from the start end.
                            m_topx = (s.GetStageX(BinaryResources.GetInt(0), sCase) - s.GetStageX(BinaryResources.GetInt(1), sCase)) / dPz 'Delta Pressure per vertical change (m)
                        Catch ex As Exception
                            m_topx = BinaryResources.GetDouble(8)
                        End Try
                        Try
                            m_topz = (s.GetStageZ(BinaryResources.GetInt(0), sCase) - s.GetStageZ(BinaryResources.GetInt(1), sCase)) / dPz 'Delta Pressure per vertical change (m)
                        Catch ex As Exception
                            m_topz = BinaryResources.GetDouble(8)
                        End Try

                        ' For non-surface loads, dy becomes the ground elevation at the load's X.
                        ' Otherwise it keeps its declared default.
                        If s.IsSurface = False Then dy = SurfaceCalculations.Y_SurfaceNoWalls(sCase, ZTops.X, Stages)

                        ' zCurrent marks the far end of the first slice, one step past the start.
                        zCurrent = s.GetZ(BinaryResources.GetInt(1), sCase) + depthTotal

                        ' zmax lies half a step past the load's far end, so rounding in the
                        ' repeated additions cannot drop the last step.
                        zmax = s.GetZ(BinaryResources.GetInt(0), sCase) + depthTotal / 2
                        ' The loop direction follows the sign of the step, so loads listed
                        ' top-down and bottom-up both end at the far end.
                        bIsExiting = (Not (depthTotal >= BinaryResources.GetDouble(8))) = CBool(BinaryResources.GetInt(1))

                        Do While If(bIsExiting, (Not (zCurrent <= zmax)) = CBool(BinaryResources.GetInt(1)), (Not (zCurrent >= zmax)) = CBool(BinaryResources.GetInt(1)))
                            ZBot.X = ZTops.X
                            ZBot.Y = zCurrent
                            zBotSoil = SurfaceCalculations.Y_SurfaceNoWalls(sCase, ZBot.X, Stages)

                            ' The staged values are interpolated by the Z distance from the start
                            ' end.
                            ZTopAvg.X = s.GetStageX(BinaryResources.GetInt(1), sCase) + m_topx * (zCurrent - s.GetZ(BinaryResources.GetInt(1), sCase))
                            ZTopAvg.Y = s.GetStageZ(BinaryResources.GetInt(1), sCase) + m_topz * (zCurrent - s.GetZ(BinaryResources.GetInt(1), sCase))
                            ' Slices whose end lies above the ground at that X add nothing. They
                            ' still roll the start values forward so later slices stay continuous.
                            If Not (zBotSoil < ZBot.Y) Then
                                'Add this bit
                                zReturn += DH_StripLoad(ZBots, ZTopAvg, ZTops, ZBot, PT, gUnsat, CheckY, dy - ZBot.Y, CBool(BinaryResources.GetInt(1)), zchk, BinaryResources.GetInt(1), Proj.ProjectInfo)
                            End If

                            ZTops = ZBot
                            ZBots = ZTopAvg
                            zCurrent += depthTotal
                        Loop
                    End If

                End If

            Catch myException As Exception
                ' Any exception discards the partial sum and returns the starting value.
                zReturn = BinaryResources.GetDouble(8)
            End Try
61:         Return zReturn
        End Function

        ''' <summary>
        ''' Same as SH_StripLoad, but treated as surface load anyway
        ''' </summary>
        Public Shared Function SH_StripLoad_ForceTreatAsSurfaceLoad(s As SurchargeCalculations.Surcharge,
                                                                    sCase As Integer,
                                                                    PT As GraphDrawing2.DataPoint,
                                                                    Pz As Double,
                                                                    ByRef Proj As SummaryTableBuilder.DesignSection,
                                                                    ByRef dy As Double, ByRef zBotSoil As Double) As Double

            ' Z1 and Z2 are a slice's geometric ends and ZLoad and ZTopAvg its staged values at
            ' those ends, matching DH_StripLoad's C, D, A and B.
            Dim Z1, Z2, ZLoad, ZTopAvg As GraphDrawing2.DataPoint
            Dim i As Integer
            Dim topX, m_topx As Double
            ' The slice count follows the same rule as in SH_StripLoad, raised for long horizontal
            ' spans.
            Dim N1 As Integer = BinaryResources.GetInt(54)
            Dim DZ, m_topy As Double
            Dim zreturn As Double = BinaryResources.GetDouble(8)
            Dim topY As Double

            Dim dPx As Double = s.GetX(BinaryResources.GetInt(0)) - s.GetX(BinaryResources.GetInt(1))
            Dim dPz As Double = s.GetZ(BinaryResources.GetInt(0), sCase) - s.GetZ(BinaryResources.GetInt(1), sCase)

            If Abs(dPx) > BinaryResources.GetDouble(8) Then
                Dim maxLength As Double = BinaryResources.GetDouble(17)
                If Proj.ProjectInfo.UnitSystem > BinaryResources.GetInt(0) Then
                    maxLength = BinaryResources.GetDouble(1)
                End If
                N1 = CInt(Max(N1, Abs(dPx) / maxLength))
            End If

            Try
                'Calculate deltax and deltaY for a step
                DZ = dPx / N1
                Z1.X = s.GetX(BinaryResources.GetInt(1))
                Z1.Y = s.GetZ(BinaryResources.GetInt(1), sCase)
                ZLoad.X = s.GetStageX(BinaryResources.GetInt(1), sCase)
                ZLoad.Y = s.GetStageZ(BinaryResources.GetInt(1), sCase)

                ' The depth step above is computed before this check, but slicing and the slopes
                ' need a horizontal span, so a load with none returns the starting value.
                If dPx = BinaryResources.GetDouble(8) Then
                    zreturn = BinaryResources.GetDouble(8) : GoTo 61
                End If

                Try
                    ' The staged values are interpolated per unit of horizontal distance, as in
                    ' the surface branch of SH_StripLoad.
                    m_topx = (s.GetStageX(BinaryResources.GetInt(0), sCase) - s.GetStageX(BinaryResources.GetInt(1), sCase)) / dPx 'Delta Pressure per horizontal change (m)
                Catch ex As Exception
                    m_topx = BinaryResources.GetDouble(8)
                End Try
                Try
                    m_topy = (s.GetStageZ(BinaryResources.GetInt(0), sCase) - s.GetStageZ(BinaryResources.GetInt(1), sCase)) / dPx 'Delta Pressure per horizontal change (m)
                Catch ex As Exception
                    m_topy = BinaryResources.GetDouble(8)
                End Try

                ' topY fills DH_StripLoad's gUnsat slot and stays at this value for every slice.
                topY = BinaryResources.GetDouble(8)

                topX = s.GetX(BinaryResources.GetInt(1)) + DZ

                ' Each pass covers one slice from topX - DZ to topX.
                For i = BinaryResources.GetInt(0) To N1 Step BinaryResources.GetInt(0)
                    Z1.X = topX - DZ
                    ' Both ends sit at the caller's zBotSoil elevation, so every slice is
                    ' horizontal whatever the load's own Z values are. This is what makes the load
                    ' act as a surface load.
                    Z1.Y = zBotSoil
                    Z2.X = topX
                    Z2.Y = zBotSoil
                    ZTopAvg.X = s.GetStageX(BinaryResources.GetInt(1), sCase) + m_topx * (topX - s.GetX(BinaryResources.GetInt(1)))
                    ZTopAvg.Y = s.GetStageZ(BinaryResources.GetInt(1), sCase) + m_topy * (topX - s.GetX(BinaryResources.GetInt(1)))

                    ' Pz fills DH_StripLoad's GWL slot, and the caller's dy is passed on into its
                    ' dy slot.
                    zreturn += DH_StripLoad(ZLoad, ZTopAvg, Z1, Z2, PT, Pz, CBool(BinaryResources.GetInt(0)),
                                            topY, CBool(BinaryResources.GetInt(1)), dy,
                                            BinaryResources.GetInt(1), Proj.ProjectInfo)

                    ' The end staged values become the next slice's start values.
                    ZLoad = ZTopAvg
                    topX += DZ
                Next
            Catch ex As Exception
                ' Any exception discards the partial sum and returns the starting value.
                zreturn = BinaryResources.GetDouble(8)
            End Try
61:         Return zreturn
        End Function

        ''' <summary>
        ''' Combines the staged values A and B with the slice geometry C to D into resultant values
        ''' sx and sy and an offset position. It then calls SH_LineLoad with the point's distances
        ''' from that position, with a sign set by the side of the position the point lies on.
        ''' </summary>
        Public Shared Function DH_StripLoad(ByVal A As GraphDrawing2.DataPoint, ByVal B As GraphDrawing2.DataPoint, ByVal C As GraphDrawing2.DataPoint, ByVal D As GraphDrawing2.DataPoint, ByVal P As GraphDrawing2.DataPoint, ByVal GWL As Double, ByVal CheckY As Boolean,
                                            ByRef gUnsat As Double, ByRef bIsExactlyAtBottom As Boolean, ByRef dy As Double, ByRef StageNumber As Integer, ByRef Proj As ProjectInfoHelper.ProjectInfo2) As Double
            Dim vOut As Double = BinaryResources.GetDouble(8)
            Try
                Dim X_Param, Y_Param As Double
                Dim avg_xTop, avg_yTop As Double
                Dim xTotal As Double
                Dim yTotal As Double

                ' xTotal and yTotal are the signed extents of the slice from C to D.
                xTotal = D.X - C.X
                yTotal = D.Y - C.Y

                ' xHatchTrib is formed from xTotal and yTotal with exponents read from
                ' BinaryResources. It scales both the resultants and the offsets below.
                Dim xHatchTrib As Double = (xTotal ^ BinaryResources.GetDouble(11) + yTotal ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(17)

                ' sx and sy scale the sum of the two end values by xHatchTrib and divide by the
                ' GetDouble(11) constant. They are the first two arguments to SH_LineLoad.
                Dim sx As Double = (A.X + B.X) * xHatchTrib / BinaryResources.GetDouble(11)
                Dim sy As Double = (A.Y + B.Y) * xHatchTrib / BinaryResources.GetDouble(11)
                ' Guards the division by sx. When sx equals the GetDouble(8) value, the position
                ' comes from C and D alone.
                If sx <> BinaryResources.GetDouble(8) Then
                    avg_xTop = C.X + A.X * xTotal / sx * xHatchTrib / BinaryResources.GetDouble(11) + (B.X - A.X) * xTotal / sx * xHatchTrib / BinaryResources.GetDouble(43)
                Else
                    avg_xTop = (C.X + D.X) / BinaryResources.GetDouble(11)
                End If
                ' The vertical position follows the same rule with sy and the Y components, with
                ' its own guard against dividing by sy.
                If sy <> BinaryResources.GetDouble(8) Then
                    avg_yTop = C.Y + A.Y * yTotal / sy * xHatchTrib / BinaryResources.GetDouble(11) + (B.Y - A.Y) * yTotal / sy * xHatchTrib / BinaryResources.GetDouble(43)
                Else
                    avg_yTop = (C.Y + D.Y) / BinaryResources.GetDouble(11)
                End If
                ' Both distances are taken as absolute values. The side of the point is kept
                ' separately in d_theta_sign.
                Y_Param = Abs(avg_yTop - P.Y)
                X_Param = Abs(P.X - avg_xTop)

                Dim d_theta_sign As Double
                ' A point at or past the computed X position gets the GetDouble(9) sign, and a
                ' point before it gets the GetDouble(3) sign.
                If P.X >= avg_xTop Then
                    d_theta_sign = BinaryResources.GetDouble(9)
                Else
                    d_theta_sign = BinaryResources.GetDouble(3)
                End If

                ' A point exactly level in X with the computed position gets the GetDouble(426)
                ' offset substituted before SH_LineLoad is called.
                If X_Param = BinaryResources.GetDouble(8) Then X_Param = BinaryResources.GetDouble(426)

                ' SH_LineLoad receives sx, sy, GWL, the vertical distance, the horizontal
                ' distance, CheckY, gUnsat, dy, bIsExactlyAtBottom, StageNumber and Proj in that
                ' order.
                vOut = d_theta_sign * SH_LineLoad(sx, sy, GWL, Y_Param, X_Param, CheckY, gUnsat, dy, bIsExactlyAtBottom, StageNumber, Proj)

            Catch myException As Exception
                ' Any exception makes this slice contribute the starting value.
                vOut = BinaryResources.GetDouble(8)
            End Try
            Return vOut
        End Function

        ''' <summary>
        ''' Sums factored SH_StripLoad results over the surcharges that pass the stage and flag
        ''' filters.
        ''' </summary>
        Public Shared Function Calculate_SH_StripLoads_AtPoint(ByRef stage_number As Integer,
                                                               ByRef Loads As List(Of SurchargeCalculations.Surcharge),
                                                               ByRef x As Double, ByRef z_surface As Double,
                                                               ByRef y As Double, ByRef gammaUnsat As Double,
                                                               ByRef Stages As StageListHelpers.StageSettings,
                                                               ByRef SoilProfile As WallAnalysis.WallSolver,
                                                               ByRef Proj As SummaryTableBuilder.DesignSection,
                                                               ByRef bIsFr As Boolean,
                                                               ByRef dp_SoilCase As SoilCodeDefaults.SoilCodeCase,
                                                               ByRef ProjSoilProfile As CountryLookup.ProjectModel,
                                                               Optional cutoff As Integer = 0) As Double
            Dim vToReturns As Double


            ' An empty list returns the Double default of 0.
            If Loads.Count <> 0 Then
                Dim ptState As GraphDrawing2.DataPoint = Nothing
                Dim vY_Strip_Load As Double = 0

                ' ptState is the evaluation point built from x and y.
                ptState.X = x : ptState.Y = y

                Try

                    ' Iterates by index using the BinaryResources bounds. Each load's result is
                    ' added to a running total.
                    For i As Integer = BinaryResources.GetInt(1) To Loads.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        Dim fGammaF, fMu As Double
                        ' fGammaF is the load factor for this load type under dp_SoilCase.
                        SoilCodeDefaults.SetSoilCaseLoadFactors(Loads(i).Type, dp_SoilCase, fGammaF, fMu, CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)))

                        ' bIsSurface goes into SH_StripLoad's CheckY slot, bIsFr into
                        ' bIsExactlyAtBottom, and CutOffAboveElevation into cutOffAbove.
                        Dim bIsSurface As Boolean = Loads(i).IsSurface
                        Dim loadValue As Double

                        'Loading (A) is a strip load
                        If Proj.UseRightWall = False Then
                            ' Keeps loads that are active in this stage, whose IsOnWall equals
                            ' CBool(GetInt(1)) and that are not field surcharges. SH_StripLoad
                            ' also returns early for loads whose IsOnWall is True.
                            If Loads(i).IsActive(stage_number) And Loads(i).IsOnWall = CBool(BinaryResources.GetInt(1)) AndAlso
                                Not Loads(i).IsFieldSurcharge Then
                                ' Without a right wall, the caller's cutoff is passed through.
                                loadValue = SH_StripLoad(Loads(i), stage_number, ptState, gammaUnsat, bIsSurface, Stages,
                                                         SoilProfile, Proj, bIsFr, Loads(i).CutOffAboveElevation, ProjSoilProfile, cutoff)

                                vY_Strip_Load = vY_Strip_Load + (loadValue * fGammaF)

                            End If
                        Else
                            If Loads(i).IsActive(stage_number) And Loads(i).IsOnWall = CBool(BinaryResources.GetInt(1)) AndAlso
                                Not Loads(i).IsFieldSurcharge Then
                                ' Loads with WallIndex at or below GetInt(1) use the passed
                                ' Stages. Others use Proj.Stages(stage_number). In both cases the
                                ' cutoff is fixed at GetInt(1).
                                If Loads(i).WallIndex <= BinaryResources.GetInt(1) Then
                                    loadValue = SH_StripLoad(Loads(i), stage_number, ptState, gammaUnsat, bIsSurface, Stages,
                                                             SoilProfile, Proj, bIsFr, Loads(i).CutOffAboveElevation, ProjSoilProfile, BinaryResources.GetInt(1))
                                Else
                                    loadValue = SH_StripLoad(Loads(i), stage_number, ptState, gammaUnsat, bIsSurface, Proj.Stages(stage_number),
                                                             SoilProfile, Proj, bIsFr, Loads(i).CutOffAboveElevation, ProjSoilProfile, BinaryResources.GetInt(1))
                                End If
                                ' The result is factored and summed in the same way as in the
                                ' single-wall branch.
                                vY_Strip_Load = vY_Strip_Load + (loadValue * fGammaF)
                            End If
                        End If
                    Next
                Catch ex As Exception

                End Try

                ' If an exception stops the loop, the total of the loads already processed is
                ' returned.
                vToReturns = vY_Strip_Load
            End If
            Return vToReturns
        End Function

        ''' <summary>
        ''' Sums factored SZ_StripLoad results over the filtered surcharges. Permanent load types
        ''' are also added to the caller's ActiveStageLoad.
        ''' </summary>
        Public Shared Function Calculate_SZ_StripLoads_AtPoint(ByRef stage_number As Integer,
                                                               ByRef Loads As List(Of SurchargeCalculations.Surcharge),
                                                               ByRef x As Double, ByRef z_surface As Double,
                                                               ByRef y As Double, ByRef gammaUnsat As Double,
                                                               ByRef Stages As StageListHelpers.StageSettings, ByRef SoilProfile As WallAnalysis.WallSolver,
                                                               ByRef Proj As SummaryTableBuilder.DesignSection, ByRef ActiveStageLoad As Double,
                                                               ByRef bIncludeFieldPressure As Boolean,
                                                               ByRef dp_SoilCase As SoilCodeDefaults.SoilCodeCase,
                                                               ByRef ProjSoilProfile As CountryLookup.ProjectModel) As Double
            Dim vToReturns As Double
            ' An empty list returns the Double default of 0 and leaves ActiveStageLoad untouched.
            If Loads.Count <> 0 Then
                Dim ptState As GraphDrawing2.DataPoint = Nothing
                Dim vZ_Strip_Load As Double = 0

                ptState.X = x : ptState.Y = y

                Try

                    ' Runs the loop only when the upper index bound is at least the start index.
                    If (Loads.Count - BinaryResources.GetInt(0)) >= BinaryResources.GetInt(1) Then
                        For i As Integer = BinaryResources.GetInt(1) To Loads.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                            Dim fGammaF, fMu As Double
                            SoilCodeDefaults.SetSoilCaseLoadFactors(Loads(i).Type, dp_SoilCase, fGammaF, fMu, CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)))

                            ' Surface field surcharges are skipped unless bIncludeFieldPressure is
                            ' set. All other loads pass this test.
                            If bIncludeFieldPressure OrElse Not (Loads(i).IsSurface And Loads(i).IsFieldSurcharge) Then
                                Dim loadValue As Double
                                'Loading (A) is a strip load
                                If Proj.UseRightWall = False Then
                                    ' Without a right wall, keeps loads active in this stage whose
                                    ' IsOnWall equals CBool(GetInt(1)). Unlike the SH version,
                                    ' field surcharges are not excluded here.
                                    If Loads(i).IsActive(stage_number) And Loads(i).IsOnWall = CBool(BinaryResources.GetInt(1)) Then
                                        loadValue = SZ_StripLoad(Loads(i), stage_number, ptState, gammaUnsat,
                                                                 Loads(i).IsSurface, Stages, SoilProfile, ProjSoilProfile)
                                        vZ_Strip_Load = vZ_Strip_Load + loadValue * fGammaF

                                        ' ActiveStageLoad is ByRef and is only added to here,
                                        ' never reset. The caller must set its starting value, and
                                        ' repeated calls keep accumulating.
                                        If LoadTypeHelpers.LoadTypeCatalog.IsPermanent(Loads(i).Type) = True Then
                                            ActiveStageLoad = ActiveStageLoad + loadValue * fGammaF
                                        End If


                                    End If
                                Else
                                    If Loads(i).IsActive(stage_number) And Loads(i).IsOnWall = CBool(BinaryResources.GetInt(1)) Then
                                        ' The same WallIndex rule as in the SH version chooses
                                        ' between the passed Stages and Proj.Stages(stage_number).
                                        If Loads(i).WallIndex <= BinaryResources.GetInt(1) Then
                                            loadValue = SZ_StripLoad(Loads(i), stage_number, ptState, gammaUnsat, Loads(i).IsSurface, Stages, SoilProfile, ProjSoilProfile)
                                        Else
                                            loadValue = SZ_StripLoad(Loads(i), stage_number, ptState, gammaUnsat, Loads(i).IsSurface, Proj.Stages(stage_number), SoilProfile, ProjSoilProfile)
                                        End If

                                        ' The factored result joins the total. As in the
                                        ' single-wall branch, permanent load types also add to
                                        ' ActiveStageLoad.
                                        vZ_Strip_Load = vZ_Strip_Load + loadValue * fGammaF
                                        If LoadTypeHelpers.LoadTypeCatalog.IsPermanent(Loads(i).Type) = True Then
                                            ActiveStageLoad = ActiveStageLoad + loadValue * fGammaF
                                        End If


                                    End If
                                End If


                            End If
                        Next

                    End If

                Catch ex As Exception

                End Try
                vZ_Strip_Load = vZ_Strip_Load
                ' After an exception, the partial total is returned, and ActiveStageLoad keeps
                ' whatever was added before it.
                vToReturns = vZ_Strip_Load
            End If
            Return vToReturns
        End Function

    End Class
End Module
