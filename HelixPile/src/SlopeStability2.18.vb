Partial Module SlopeStability2
    Partial Public Class SlopeAnalysis

        ''' <summary>
        ''' Runs the slope analysis once for each surface in the stage's SurfaceLineList and keeps
        ''' two running minima of the factor of safety. The first minimum updates the status label
        ''' and the grid cell. The second copies this object's slices and forces into Slc3 and the
        ''' project. A final grid pass then stores the chosen point in the stage's WallSpacing.
        ''' Results are read back from this object's HasResult, FactorOfSafety and Slices after each
        ''' AnalyzeSlopeStabilityCase call.
        ''' </summary>
        Public Sub AnalyzeSlopeStabilityUserSurfaceIteration(ByRef CS As Integer, ByRef PJ As SummaryTableBuilder.DesignSection, ByRef SurfaceLineClass1 As SoilCodeDefaults.SoilCodeSet, ByRef IP As Integer, ByRef PRV As BoringHelpers.Boring, ByRef CLC As List(Of EarthPressure.SoilLayer2), ByRef DTP As SlopeSearchSettings, ByRef H As Integer, ByRef Gamma As SlipPoint(,), ByRef Slc3 As SlopeAnalysis, ByRef STBx1 As TextBox, ByRef CB As Integer, ByRef GTRan As Boolean, ByRef ZV As Double(), ByRef ZV2 As Double(), ByRef OptimimizationCase As Boolean, ByRef QY As Double, ByRef QQ As Double, ByRef Shotcrete As FileUtilities.LogFile, ByRef PrintOnlineOutputs As Boolean, ByRef Log As CountryLookup.ProjectModel)
            StatusText = TextDecoder.Decode("", 62287)

            Dim i, j As Integer
            Dim GammaLine1, GammaLine2 As Integer
            Dim LoadCase As String
            Dim Aangle, dA, dB, B_top, SlC, SlD As Double
            Dim SurfaceLineClass2 As SurfaceLineModule.SurfaceLine = New SurfaceLineModule.SurfaceLine
            ' FSM and FSMMinNonConv are separate running minima that start from the same resource
            ' value. They are reset again before the loop, so only surfaces scoring below that
            ' start value are recorded.
            Dim FSM As Double = BinaryResources.GetDouble(320)
            Dim FSMMinNonConv As Double = BinaryResources.GetDouble(320)
            Dim S_aIs, S_aIs1, ia, ib, prBottom, DXB, DZB As Double
            Dim RotationFactor As Double
            Dim hadResult = False
            Dim SA_act, SA_pass As Double
            Dim InterconnectionLine As Boolean
            Dim PT1, PT2 As GraphDrawing2.DataPoint
            Dim Converge As Boolean
            Dim NumOfIntermediateSlopes, ThrughSlopesNumber As Integer
            Dim SlopeReturnUseExactCoordValue As Boolean = BinaryResources.GetInt(0) <> 0
            ' The returned flag picks how the search grid is laid out: relative to the wall when
            ' False, or around an explicit centre when True.
            Dim PerformedWithUpdatePhi = SlopeReturnUseExactCoord(DTP.CenterSearchMethod, SlopeReturnUseExactCoordValue)
            SA_act = DTP.A_act
            SA_pass = DTP.PassiveArea
            ' DR_Side records the side index for this object; the same IP is copied to Slc3 when a
            ' new minimum is snapshotted.
            DR_Side = IP
            GammaLine1 = BinaryResources.GetInt(1)
            GammaLine2 = BinaryResources.GetInt(1)

            If PerformedWithUpdatePhi = False Then
                ' The grid corners are offsets from the wall's X and Top. The angle between the
                ' corners is adjusted by the scaled DTP.Rotation, and SlD is the corner-to-corner
                ' distance. Its sine and cosine projections are split into XSteps and YSteps to
                ' give the step sizes.
                Aangle = PJ.Walls(H).MyWall.X + DTP.LeftX
                dA = PJ.Walls(H).MyWall.X + DTP.RightX
                dB = PJ.Walls(H).MyWall.Top + DTP.TopY
                B_top = PJ.Walls(H).MyWall.Top + DTP.BottomY

                SlC = GeometryHelpers.FindAnglefromX(dA, B_top, Aangle, dB)
                SlC = SlC - BinaryResources.GetDouble(14) + DTP.Rotation * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                SlD = Math.Sqrt((dA - Aangle) ^ BinaryResources.GetDouble(11) + (B_top - dB) ^ BinaryResources.GetDouble(11))
                DXB = SlD * Math.Sin(SlC)
                Dim ToeZ As Double = -SlD * Math.Cos(SlC)
                DXB /= DTP.XSteps
                DZB = ToeZ / DTP.YSteps
            Else
                ' Centre-based layout: the step sizes divide the deltas evenly. For example,
                ' CenterX 10, DeltaX 6 and XSteps 3 give dA 16 and DXB 2.
                Aangle = DTP.CenterX
                dA = Aangle + DTP.DeltaX
                dB = DTP.CenterY
                B_top = dB + DTP.DeltaZ
                DXB = (dA - Aangle) / DTP.XSteps
                DZB = (B_top - dB) / DTP.YSteps
            End If
            GammaLine1 = BinaryResources.GetInt(1)
            GammaLine2 = BinaryResources.GetInt(1)

            ' PT1 and PT2 are ordered so that PT1 always has the smaller X. For example, start X 8
            ' and end X 3 give PT1 at X 3 and PT2 at X 8. The ordered pair is what
            ' CallSoilNailMobilization receives.
            PT1.X = DTP.BlockPointStart.X
            PT1.Y = DTP.BlockPointStart.Y
            PT2.X = DTP.BlockPointEnd.X
            PT2.Y = DTP.BlockPointEnd.Y
            If DTP.BlockPointEnd.X < DTP.BlockPointStart.X Then
                PT2.X = DTP.BlockPointStart.X
                PT2.Y = DTP.BlockPointStart.Y
                PT1.X = DTP.BlockPointEnd.X
                PT1.Y = DTP.BlockPointEnd.Y
            End If

            ' Gamma is rebuilt from the resource-derived line counts, so any grid passed in by the
            ' caller is discarded.
            ReDim Gamma(GammaLine1 + BinaryResources.GetInt(0) - 1, GammaLine2 + BinaryResources.GetInt(0) - 1)
            Dim tmpRect_pt2c_Myview_Z0Class As New SlipPoint()
            RotationFactor = DTP.Rotation * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)

            ' The co flag is set from one resource value here and from another after each surface
            ' that yields a result. The final grid pass runs only if it ends up True.
            PJ.Walls(BinaryResources.GetInt(1)).Stages(CS).co = BinaryResources.GetInt(1) <> 0

            FSM = BinaryResources.GetDouble(320)
            Math.Max(DTP.BL_Ndiv, BinaryResources.GetInt(1))
            Dim dPT1 As GraphDrawing2.DataPoint = New GraphDrawing2.DataPoint
            Dim dPT2 As GraphDrawing2.DataPoint = New GraphDrawing2.DataPoint
            Dim dPTB As GraphDrawing2.DataPoint = New GraphDrawing2.DataPoint
            ' i and j have not been assigned yet and are still zero, so only that single grid cell
            ' is seeded with the grid origin (Aangle, dB). Every per-surface result is written to
            ' that same cell.
            Gamma(i, j).X = Aangle
            Gamma(i, j).Y = dB
            Gamma(i, j).IsSelected = BinaryResources.GetInt(1) <> 0

            ' When intermediate slopes are kept, SurfaceLines is resized to match SurfaceLineList.
            ' When they are not, NumOfIntermediateSlopes stays at zero and bounds the loop below.
            If PJ.Walls(BinaryResources.GetInt(1)).Stages(CS).OptionStoreIntermediateSlopes = True Then
                NumOfIntermediateSlopes = PJ.Walls(BinaryResources.GetInt(1)).Stages(CS).SurfaceLineList.Count - BinaryResources.GetInt(0)
                ReDim PJ.Walls(BinaryResources.GetInt(1)).Stages(CS).SurfaceLines(NumOfIntermediateSlopes + BinaryResources.GetInt(0) - 1)
            End If

            ThrughSlopesNumber = -1
            FSMMinNonConv = BinaryResources.GetDouble(320)

            For ThrughSlopesNumber = BinaryResources.GetInt(1) To NumOfIntermediateSlopes Step BinaryResources.GetInt(0)
                ' Any exception from one surface is caught, so a failing surface is skipped and
                ' the remaining surfaces are still analysed.
                Try
                    hadResult = HasResult
                    tmpRect_pt2c_Myview_Z0Class = Gamma(i, j)

                    If PJ.Walls(BinaryResources.GetInt(1)).Stages(CS).OptionStoreIntermediateSlopes = True Then
                        ' Each analysed surface gets its own stored SurfaceLine named
                        ' "CriticalSurface" plus its index, so later surfaces never overwrite
                        ' earlier ones.
                        PJ.Walls(BinaryResources.GetInt(1)).Stages(CS).SurfaceLines(ThrughSlopesNumber) = New SurfaceLineModule.SurfaceLine
                        PJ.Walls(BinaryResources.GetInt(1)).Stages(CS).SurfaceLines(ThrughSlopesNumber).ResetPropertyNamesIndexST(BinaryResources.GetInt(1))

                        PJ.Walls(BinaryResources.GetInt(1)).Stages(CS).SurfaceLines(ThrughSlopesNumber).Property1(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(3)
                        PJ.Walls(BinaryResources.GetInt(1)).Stages(CS).SurfaceLines(ThrughSlopesNumber).Property2(BinaryResources.GetInt(1)) = ia
                        PJ.Walls(BinaryResources.GetInt(1)).Stages(CS).SurfaceLines(ThrughSlopesNumber).Property3(BinaryResources.GetInt(1)) = ib
                        PJ.Walls(BinaryResources.GetInt(1)).Stages(CS).SurfaceLines(ThrughSlopesNumber).MyName = "CriticalSurface" & ThrughSlopesNumber
                    End If

                    InterconnectionLine = BinaryResources.GetInt(1) <> 0

                    ' The surface at the current index of SurfaceLineList is analysed with the
                    ' cell point and the block points dPT1, dPT2 and dPTB. HasResult,
                    ' FactorOfSafety and Slices then describe this surface until the next call.
                    AnalyzeSlopeStabilityCase(CS, PJ, SurfaceLineClass1, IP, PRV, CLC, DTP, tmpRect_pt2c_Myview_Z0Class, prBottom, H, CB, ZV, ZV2, GTRan, dPT1, dPT2, SA_act, SA_pass, PJ.Walls(BinaryResources.GetInt(1)).Stages(CS).SurfaceLineList(ThrughSlopesNumber), OptimimizationCase, QY, QQ, BinaryResources.GetDouble(9), InterconnectionLine, dPTB, Converge, BinaryResources.GetInt(1) <> 0, Shotcrete, PrintOnlineOutputs, Log.Walls, Log)

                    ' If the point lies left of the first slice, its X is replaced by a
                    ' resource-scaled sum of the outer slice edges (first LeftX plus last RightX).
                    If tmpRect_pt2c_Myview_Z0Class.X < Slices(BinaryResources.GetInt(1)).LeftX Then tmpRect_pt2c_Myview_Z0Class.X = BinaryResources.GetDouble(17) * (Slices(BinaryResources.GetInt(1)).LeftX + Slices(Slices.GetUpperBound(BinaryResources.GetInt(1))).RightX)
                    If HasResult Then

                        S_aIs1 = FactorOfSafety
                        PJ.Walls(BinaryResources.GetInt(1)).Stages(CS).co = BinaryResources.GetInt(0) <> 0
                        ' The slices and this surface's factor of safety are copied into the
                        ' stored intermediate surface only when that option is on.
                        If PJ.Walls(BinaryResources.GetInt(1)).Stages(CS).OptionStoreIntermediateSlopes = True Then PassSlicesToTemporarySurface(Me, PJ.Walls(BinaryResources.GetInt(1)).Stages(CS).SurfaceLines(ThrughSlopesNumber), S_aIs1)

                        CallSoilNailMobilization(CS, PJ, SurfaceLineClass1, IP, PRV, CLC, DTP, tmpRect_pt2c_Myview_Z0Class, prBottom, H, CB, ZV, ZV2, GTRan, PT1, PT2, SA_act, SA_pass, SurfaceLineClass2, OptimimizationCase, QY, QQ, InterconnectionLine, dPTB, Converge, Shotcrete, PrintOnlineOutputs, Log)

                        ' A new lowest value becomes the reported case. The label is built from
                        ' the rounded coordinates of the first slice's left edge and the last
                        ' slice's right edge, plus the rounded factor. It is written to
                        ' ProjectName and the text box, and the cell is marked selected with the
                        ' factor as its Offset.
                        If S_aIs1 < FSMMinNonConv Then
                            LoadCase = "S_a_" & CStr(CS) & "_"
                            Dim LastValueM As Integer = Slices.GetUpperBound(BinaryResources.GetInt(1))
                            ' The parts are filled at resource-given indices and joined in index
                            ' order. Any slot left unset is Nothing, which String.Concat treats as
                            ' empty.
                            Dim LoadCaseParts(BinaryResources.GetInt(19) - 1) As String
                            LoadCaseParts(BinaryResources.GetInt(1)) = "S="
                            LoadCaseParts(BinaryResources.GetInt(0)) = CStr(Math.Round(Slices(BinaryResources.GetInt(1)).LeftX, BinaryResources.GetInt(2)))
                            LoadCaseParts(BinaryResources.GetInt(3)) = " to F="
                            LoadCaseParts(BinaryResources.GetInt(2)) = CStr(Math.Round(Slices(BinaryResources.GetInt(1)).LeftHead, BinaryResources.GetInt(2)))
                            LoadCaseParts(BinaryResources.GetInt(15)) = " to midpt="
                            LoadCaseParts(BinaryResources.GetInt(16)) = CStr(Math.Round(Slices(LastValueM).RightX, BinaryResources.GetInt(2)))
                            LoadCaseParts(BinaryResources.GetInt(17)) = TextDecoder.Decode("", 61975)
                            LoadCaseParts(BinaryResources.GetInt(18)) = CStr(Math.Round(Slices(LastValueM).RightHead, BinaryResources.GetInt(2)))
                            LoadCase = String.Concat(LoadCaseParts)

                            LoadCase = LoadCase & " S=" & CStr(Math.Round(S_aIs1, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 62961)
                            UnitConversions.ProjectName = LoadCase
                            Gamma(i, j).Offset = S_aIs1
                            FSMMinNonConv = S_aIs1
                            Gamma(i, j).IsSelected = BinaryResources.GetInt(0) <> 0
                            UnitConversions.Update_TXTbox(STBx1, LoadCase)

                            If tmpRect_pt2c_Myview_Z0Class.X < Slices(BinaryResources.GetInt(1)).LeftX Then tmpRect_pt2c_Myview_Z0Class.X = BinaryResources.GetDouble(17) * (Slices(BinaryResources.GetInt(1)).LeftX + Slices(Slices.GetUpperBound(BinaryResources.GetInt(1))).RightX)
                        End If

                        ' A separate minimum drives the full snapshot. The whole analysis state
                        ' and slices go into Slc3, and the nail and reinforcement forces of stage
                        ' CS are written into the project.
                        If S_aIs1 < FSM Then

                            FSM = S_aIs1
                            Copy(Me, Slc3)
                            CopySlices(Me, Slc3)
                            CopySoilNailForceToSoilNails(CS, Me, PJ)
                            CopySoilReinfForceToSoilReinfs(CS, Me, PJ)
                            Slc3.DR_Side = IP

                        End If
                    Else
                        hadResult = hadResult

                    End If

                Catch ex As Exception
                    hadResult = hadResult
                End Try
            Next

            ' S_aIs restarts from its own resource value so that the grid pass finds the lowest
            ' Offset among the selected cells.
            S_aIs = BinaryResources.GetDouble(252)

            If PJ.Walls(BinaryResources.GetInt(1)).Stages(CS).co = True Then
                ' Each selected cell takes the X of the last analysed point and has its Y capped
                ' at the project top. For example, Y 12 with Top 10 becomes 10. The cell with the
                ' smallest Offset is stored as the stage's WallSpacing.
                For i = BinaryResources.GetInt(1) To GammaLine1 Step BinaryResources.GetInt(0)
                    For j = BinaryResources.GetInt(1) To GammaLine2 Step BinaryResources.GetInt(0)
                        If Gamma(i, j).IsSelected = True Then
                            Gamma(i, j).X = tmpRect_pt2c_Myview_Z0Class.X
                            Gamma(i, j).Y = Math.Min(Gamma(i, j).Y, PJ.ProjectInfo.Top)
                            If Gamma(i, j).Offset < S_aIs Then
                                PJ.Walls(BinaryResources.GetInt(1)).Stages(CS).WallSpacing = Gamma(i, j)
                                S_aIs = Gamma(i, j).Offset
                            End If
                        End If
                    Next
                Next
            End If
        End Sub

    End Class
End Module
