' Sums the force a strip load exerts at point zp by cutting the strip into straight segments and
' adding the result of DH_StripLoad for each segment. The strip's two endpoints and their staged
' values come from Wall. The ground line comes from SurfaceCalculations, and a boundary value
' comes from the left or right soil surface, picked by where the strip sits relative to
' GridLines.X. There are three paths: a strip that follows the ground surface, a sloped strip
' stepped along X, and a strip whose endpoints share one X, stepped along Z. Each path
' interpolates the staged values linearly between the endpoints, and an exception inside the main
' Try block returns the seed value instead of a partial sum.
Partial Module SoilSpringSetup

    Partial Public Class MseCalculator

        ''' <summary>
        ''' Returns the summed segment force for one strip and one evaluation point. Soils,
        ''' GridLines, designSection and LoadBuildupMethod are only read here or passed on.
        ''' vertOrHoriz is ByVal, so the changes the sloped path makes to it stay local. Those
        ''' changes carry over to later segments within the same call.
        ''' </summary>
        Public Shared Function SH_StripLoad(ByVal Wall As SurchargeCalculations.Surcharge, ByVal wsIndx As Integer, ByVal zp As GraphDrawing2.DataPoint, ByVal wLoad As Double, ByVal vertOrHoriz As Boolean, ByRef Soils As StageListHelpers.StageSettings, ByRef GridLines As WallAnalysis.RetainingWall, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef wsFlag As Boolean, ByRef BuildLoad As Double, ByRef LoadBuildupMethod As CountryLookup.ProjectModel, Optional ByVal starttype As Integer = 0) As Double

            Dim ZAve As GraphDrawing2.DataPoint
            Dim ZAveNext As GraphDrawing2.DataPoint
            Dim wDirInfluence As GraphDrawing2.DataPoint
            Dim wDirInfluenceNext As GraphDrawing2.DataPoint
            Dim projectType As Integer
            Dim totalDistance As Double
            Dim strpLen As Double
            ' Running sum that every path adds to. Early returns and the exception handler hand
            ' back this same GetDouble(8) seed value.
            Dim forceTotal As Double = BinaryResources.GetDouble(8)
            Dim Total_Strip_Length_X As Double
            Dim j As Integer
            Dim dz As Double
            Dim xDistance As Double
            Dim zPosition As Double
            Dim dxdh_At0 As Double
            Dim dxdh_AtLast As Double
            Dim dxdz_At0 As Double
            Dim EmbedDepth As Double
            Dim boundaryParameter As Double
            Dim gwEnd As Double
            Dim gwStart As Double

            ' Segment count. It starts from a base value and can be raised further down so that
            ' long strips get more, shorter segments.
            projectType = BinaryResources.GetInt(54)

            ' X span between the GetInt(0) and GetInt(1) endpoints. Its sign sets the stepping
            ' direction for the X-based paths.
            totalDistance = Wall.GetX(BinaryResources.GetInt(0)) - Wall.GetX(BinaryResources.GetInt(1))
            ' Despite its name, this holds the Z difference between the endpoints. Only the path
            ' for a strip with equal endpoint X uses it.
            Total_Strip_Length_X = Wall.GetZ(BinaryResources.GetInt(0), wsIndx) - Wall.GetZ(BinaryResources.GetInt(1), wsIndx)

            If Math.Abs(totalDistance) > BinaryResources.GetDouble(8) Then

                strpLen = BinaryResources.GetDouble(17)

                ' When the project's unit system is above GetInt(0), a different target segment
                ' length is used.
                If designSection.ProjectInfo.UnitSystem > BinaryResources.GetInt(0) Then

                    strpLen = BinaryResources.GetDouble(1)

                End If

                ' Raises the count to at least the span divided by the target length. For example,
                ' a span of 10 with a target length of 0.5 gives at least 20 segments. CInt rounds
                ' the quotient to the nearest whole number.
                projectType = CInt(Math.Max(projectType, Math.Abs(totalDistance) / strpLen))

            End If

            Try

                ' Boundary value at the end of the left surface, taken from its last point's Y
                ' relative to GridLines.Top minus GridLines.L. If the lookup throws, gwEnd keeps
                ' the Double default.
                gwEnd = Soils.LeftSurface(Soils.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y - (GridLines.Top - GridLines.L)

            Catch ex As Exception

            End Try

            Try

                ' Matching value from the right surface's GetInt(1) point, with the same swallowed
                ' failure.
                gwStart = Soils.RightSurface(BinaryResources.GetInt(1)).Y - (GridLines.Top - GridLines.L)

            Catch ex As Exception

            End Try

            ' Values at or below the GetDouble(8) threshold are replaced by GetDouble(9). This
            ' covers a failed lookup as well.
            If gwEnd <= BinaryResources.GetDouble(8) Then

                gwEnd = BinaryResources.GetDouble(9)

            End If

            If gwStart <= BinaryResources.GetDouble(8) Then

                gwStart = BinaryResources.GetDouble(9)

            End If

            Try

                ' A strip whose two endpoints match in both X and Z has no length, so it adds
                ' nothing.
                If Wall.GetX(BinaryResources.GetInt(1)) = Wall.GetX(BinaryResources.GetInt(0)) And Wall.GetZ(BinaryResources.GetInt(1), wsIndx) = Wall.GetZ(BinaryResources.GetInt(0), wsIndx) Then

                    Return BinaryResources.GetDouble(8)

                End If

                ' Only loads not flagged as on the wall are summed. For a wall load, forceTotal
                ' stays at its seed.
                If Wall.IsOnWall = False Then

                    ' Picks the left-surface value when the GetInt(0) endpoint lies at or before
                    ' GridLines.X, otherwise the right-surface value.
                    If Wall.GetX(BinaryResources.GetInt(0)) <= GridLines.X Then

                        boundaryParameter = gwEnd

                    Else

                        boundaryParameter = gwStart

                    End If

                    ' A non-zero starttype restricts which side of zp.X the strip may lie on.
                    ' Below GetInt(1), a strip entirely before zp.X is dropped. Otherwise, a strip
                    ' entirely after zp.X is dropped.
                    If Not starttype = 0 Then

                        If starttype < BinaryResources.GetInt(1) Then

                            If Math.Max(Wall.GetX(BinaryResources.GetInt(1)), Wall.GetX(BinaryResources.GetInt(0))) < zp.X Then

                                Return BinaryResources.GetDouble(8)

                            End If

                        Else

                            If Math.Min(Wall.GetX(BinaryResources.GetInt(1)), Wall.GetX(BinaryResources.GetInt(0))) > zp.X Then

                                Return BinaryResources.GetDouble(8)

                            End If

                        End If

                        ' For either starttype, a point strictly inside the strip's X span gets no
                        ' contribution. With endpoints at X 2 and 6, a zp.X of 4 returns here,
                        ' while a zp.X of 2 goes on.
                        If zp.X > Math.Min(Wall.GetX(BinaryResources.GetInt(1)), Wall.GetX(BinaryResources.GetInt(0))) And zp.X < Math.Max(Wall.GetX(BinaryResources.GetInt(1)), Wall.GetX(BinaryResources.GetInt(0))) Then

                            Return BinaryResources.GetDouble(8)

                        End If

                    End If

                    ' Surface path: segment ends follow the actual ground line from Y_Surface
                    ' instead of a straight line between the endpoints.
                    If Wall.IsSurface = True Then

                        ' Step length along X. A span of 6 over 3 segments gives a dz of 2.
                        dz = totalDistance / projectType
                        ZAve.X = Wall.GetX(BinaryResources.GetInt(1))
                        ZAve.Y = Wall.GetZ(BinaryResources.GetInt(1), wsIndx)

                        wDirInfluence.X = Wall.GetStageX(BinaryResources.GetInt(1), wsIndx) 'x
                        wDirInfluence.Y = Wall.GetStageZ(BinaryResources.GetInt(1), wsIndx) 'z

                        ' A zero-width surface strip skips all the stepping and jumps straight to
                        ' the return.
                        If totalDistance = BinaryResources.GetDouble(8) Then

                            forceTotal = BinaryResources.GetDouble(8)
                            GoTo RoutineEnd

                        End If

                        Try

                            ' Rates of change of the staged X and Z values per unit of X. These
                            ' let each segment end get linearly interpolated staged values.
                            dxdh_At0 = (Wall.GetStageX(BinaryResources.GetInt(0), wsIndx) - Wall.GetStageX(BinaryResources.GetInt(1), wsIndx)) / totalDistance

                        Catch ex As Exception

                            dxdh_At0 = BinaryResources.GetDouble(8)

                        End Try

                        Try

                            dxdh_AtLast = (Wall.GetStageZ(BinaryResources.GetInt(0), wsIndx) - Wall.GetStageZ(BinaryResources.GetInt(1), wsIndx)) / totalDistance

                        Catch ex As Exception

                            dxdh_AtLast = BinaryResources.GetDouble(8)

                        End Try

                        EmbedDepth = BinaryResources.GetDouble(8)

                        xDistance = Wall.GetX(BinaryResources.GetInt(1)) + dz

                        ' Each pass builds one segment from xDistance - dz to xDistance. ZAve is
                        ' recomputed from the ground here rather than carried over from the
                        ' previous pass.
                        For j = BinaryResources.GetInt(0) To projectType

                            ZAve.X = xDistance - dz
                            ZAve.Y = SurfaceCalculations.Y_Surface(wsIndx, xDistance - dz, Soils, GridLines, LoadBuildupMethod, CBool(BinaryResources.GetInt(1)))

                            ZAveNext.X = xDistance
                            ZAveNext.Y = SurfaceCalculations.Y_Surface(wsIndx, xDistance, Soils, GridLines, LoadBuildupMethod, CBool(BinaryResources.GetInt(1)))

                            wDirInfluenceNext.X = Wall.GetStageX(BinaryResources.GetInt(1), wsIndx) + dxdh_At0 * (xDistance - Wall.GetX(BinaryResources.GetInt(1))) 'x
                            wDirInfluenceNext.Y = Wall.GetStageZ(BinaryResources.GetInt(1), wsIndx) + dxdh_AtLast * (xDistance - Wall.GetX(BinaryResources.GetInt(1))) 'z

                            ' The surface path passes the caller's wsFlag and the chosen boundary
                            ' value on to DH_StripLoad.
                            forceTotal = forceTotal + DH_StripLoad(wDirInfluence, wDirInfluenceNext, ZAve, ZAveNext, zp, wLoad, vertOrHoriz, EmbedDepth, wsFlag, boundaryParameter, BinaryResources.GetInt(1), designSection.ProjectInfo)

                            wDirInfluence = wDirInfluenceNext
                            xDistance += dz

                        Next

                    Else

                        ' Sloped path, used when the endpoint X values differ. Segment ends lie on
                        ' the straight line between the endpoints, not on the ground.
                        If Not (Wall.GetX(BinaryResources.GetInt(1)) = Wall.GetX(BinaryResources.GetInt(0))) Then

                            dz = totalDistance / projectType
                            ZAve.X = Wall.GetX(BinaryResources.GetInt(1))
                            ZAve.Y = Wall.GetZ(BinaryResources.GetInt(1), wsIndx)

                            wDirInfluence.X = Wall.GetStageX(BinaryResources.GetInt(1), wsIndx)
                            wDirInfluence.Y = Wall.GetStageZ(BinaryResources.GetInt(1), wsIndx)

                            Try

                                ' Slope of Z per unit of X along the strip. It places each segment
                                ' end on the straight line between the endpoints.
                                dxdz_At0 = (Wall.GetZ(BinaryResources.GetInt(0), wsIndx) - Wall.GetZ(BinaryResources.GetInt(1), wsIndx)) / totalDistance

                            Catch ex As Exception

                                dxdz_At0 = BinaryResources.GetDouble(8)

                            End Try

                            Try

                                dxdh_At0 = (Wall.GetStageX(BinaryResources.GetInt(0), wsIndx) - Wall.GetStageX(BinaryResources.GetInt(1), wsIndx)) / totalDistance

                            Catch ex As Exception

                                dxdh_At0 = BinaryResources.GetDouble(8)

                            End Try

                            Try

                                dxdh_AtLast = (Wall.GetStageZ(BinaryResources.GetInt(0), wsIndx) - Wall.GetStageZ(BinaryResources.GetInt(1), wsIndx)) / totalDistance

                            Catch ex As Exception

                                dxdh_AtLast = BinaryResources.GetDouble(8)

                            End Try

                            EmbedDepth = BinaryResources.GetDouble(8)

                            ' The whole sloped strip is skipped when BuildLoad equals GetDouble(3)
                            ' and zp lies at or above the strip's lower endpoint Z.
                            If Not (BuildLoad = BinaryResources.GetDouble(3) And zp.Y >= Math.Min(Wall.GetZ(BinaryResources.GetInt(1), wsIndx), Wall.GetZ(BinaryResources.GetInt(0), wsIndx))) Then

                                Dim depthDistance As Double

                                depthDistance = Wall.GetX(BinaryResources.GetInt(1)) + dz

                                For j = BinaryResources.GetInt(0) To projectType

                                    ZAveNext.X = depthDistance

                                    Dim YValue As Double
                                    YValue = SurfaceCalculations.Y_Surface(wsIndx, depthDistance, Soils, GridLines, LoadBuildupMethod, CBool(BinaryResources.GetInt(1)))

                                    ZAveNext.Y = Wall.GetZ(BinaryResources.GetInt(1), wsIndx) + dxdz_At0 * (depthDistance - Wall.GetX(BinaryResources.GetInt(1)))

                                    ' A segment end above the ground gets both staged components
                                    ' set to GetDouble(8). An end exactly on the ground flips
                                    ' vertOrHoriz to CBool(GetInt(0)), and an end below the ground
                                    ' flips it to CBool(GetInt(1)).
                                    If ZAveNext.Y > YValue Then

                                        wDirInfluenceNext.X = BinaryResources.GetDouble(8)
                                        wDirInfluenceNext.Y = BinaryResources.GetDouble(8)

                                    Else

                                        If ZAveNext.Y = YValue Then

                                            wDirInfluenceNext.X = Wall.GetStageX(BinaryResources.GetInt(1), wsIndx) + dxdh_At0 * (depthDistance - Wall.GetX(BinaryResources.GetInt(1)))
                                            wDirInfluenceNext.Y = Wall.GetStageZ(BinaryResources.GetInt(1), wsIndx) + dxdh_AtLast * (depthDistance - Wall.GetX(BinaryResources.GetInt(1)))
                                            vertOrHoriz = CBool(BinaryResources.GetInt(0))

                                        Else

                                            wDirInfluenceNext.X = Wall.GetStageX(BinaryResources.GetInt(1), wsIndx) + dxdh_At0 * (depthDistance - Wall.GetX(BinaryResources.GetInt(1)))
                                            wDirInfluenceNext.Y = Wall.GetStageZ(BinaryResources.GetInt(1), wsIndx) + dxdh_AtLast * (depthDistance - Wall.GetX(BinaryResources.GetInt(1)))
                                            vertOrHoriz = CBool(BinaryResources.GetInt(1))

                                        End If

                                    End If

                                    ' Inside the non-surface branch this test always passes, so
                                    ' the depth of ZAve below the ground is recomputed on every
                                    ' pass.
                                    If Not Wall.IsSurface = True Then

                                        EmbedDepth = SurfaceCalculations.Y_SurfaceGeneral(wsIndx, ZAve.X, designSection, LoadBuildupMethod) - ZAve.Y

                                    End If

                                    ' Unlike the surface path, this call passes fixed values for
                                    ' the flag and the boundary instead of wsFlag and
                                    ' boundaryParameter.
                                    forceTotal = forceTotal + DH_StripLoad(wDirInfluence, wDirInfluenceNext, ZAve, ZAveNext, zp, wLoad, vertOrHoriz, EmbedDepth, CBool(BinaryResources.GetInt(1)), BinaryResources.GetDouble(8), BinaryResources.GetInt(1), designSection.ProjectInfo)

                                    ZAve = ZAveNext
                                    wDirInfluence = wDirInfluenceNext
                                    depthDistance += dz

                                Next

                            End If

                        Else

                            ' Path for a strip with equal endpoint X. It steps along Z by the Z
                            ' difference divided by the segment count.
                            dz = Total_Strip_Length_X / projectType
                            ZAve.X = Wall.GetX(BinaryResources.GetInt(1))
                            ZAve.Y = Wall.GetZ(BinaryResources.GetInt(1), wsIndx)

                            wDirInfluence.X = Wall.GetStageX(BinaryResources.GetInt(1), wsIndx) 'x
                            wDirInfluence.Y = Wall.GetStageZ(BinaryResources.GetInt(1), wsIndx) 'z

                            Try

                                ' Staged rates here are per unit of Z rather than per unit of X.
                                dxdh_At0 = (Wall.GetStageX(BinaryResources.GetInt(0), wsIndx) - Wall.GetStageX(BinaryResources.GetInt(1), wsIndx)) / Total_Strip_Length_X

                            Catch ex As Exception

                                dxdh_At0 = BinaryResources.GetDouble(8)

                            End Try

                            Try

                                dxdh_AtLast = (Wall.GetStageZ(BinaryResources.GetInt(0), wsIndx) - Wall.GetStageZ(BinaryResources.GetInt(1), wsIndx)) / Total_Strip_Length_X

                            Catch ex As Exception

                                dxdh_AtLast = BinaryResources.GetDouble(8)

                            End Try

                            If Not Wall.IsSurface = True Then

                                ' Ground level at the strip's X, evaluated once. Each segment
                                ' later subtracts its own end Z to get a depth.
                                EmbedDepth = SurfaceCalculations.Y_SurfaceGeneral(wsIndx, ZAve.X, designSection, LoadBuildupMethod)

                            End If

                            ' The half-step beyond the last endpoint keeps the final node despite
                            ' rounding. From Z 0 to 3 with a dz of 1, zPosition takes the values
                            ' 1, 2 and 3. From 0 to -3 with a dz of -1, it takes -1, -2 and -3.
                            For zPosition = Wall.GetZ(BinaryResources.GetInt(1), wsIndx) + dz To Wall.GetZ(BinaryResources.GetInt(0), wsIndx) + dz / 2 Step dz

                                ZAveNext.X = ZAve.X
                                ZAveNext.Y = zPosition

                                Dim YValue As Double
                                YValue = SurfaceCalculations.Y_Surface(wsIndx, ZAveNext.X, Soils, GridLines, LoadBuildupMethod, CBool(BinaryResources.GetInt(1)))

                                ' Only steps whose end is at or below the ground surface add
                                ' force. ZAve and the load value still advance past skipped steps.
                                wDirInfluenceNext.X = Wall.GetStageX(BinaryResources.GetInt(1), wsIndx) + dxdh_At0 * (zPosition - Wall.GetZ(BinaryResources.GetInt(1), wsIndx)) 'x
                                wDirInfluenceNext.Y = Wall.GetStageZ(BinaryResources.GetInt(1), wsIndx) + dxdh_AtLast * (zPosition - Wall.GetZ(BinaryResources.GetInt(1), wsIndx)) 'z
                                If YValue >= ZAveNext.Y Then

                                    ' Passes the depth of the segment end below the ground level
                                    ' computed once for the strip.
                                    forceTotal = forceTotal + DH_StripLoad(wDirInfluence, wDirInfluenceNext, ZAve, ZAveNext, zp, wLoad, vertOrHoriz, EmbedDepth - ZAveNext.Y, CBool(BinaryResources.GetInt(1)), boundaryParameter, BinaryResources.GetInt(1), designSection.ProjectInfo)

                                End If

                                ZAve = ZAveNext
                                wDirInfluence = wDirInfluenceNext

                            Next

                        End If

                    End If

                End If

            Catch ex As Exception

                ' Any exception in the main block discards the partial sum and resets it to the
                ' seed value.
                forceTotal = BinaryResources.GetDouble(8)

            End Try

' Target of the early exit for a zero-width surface strip.
RoutineEnd:

            Return forceTotal

        End Function

    End Class

End Module
