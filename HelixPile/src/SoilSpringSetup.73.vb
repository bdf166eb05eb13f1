' Computes a cantilever wall solution for one stage. It first runs Cantilever_FreeEarth on the
' same solver. It then searches for a cut node below the extreme moment, where the moment about
' that node and the net force over the span fall inside bands scaled from the extreme moment and a
' reference shear. Moments, shears and pressures below the cut are then truncated. The solver's
' spring arrays are shared, mutable state: they are snapshotted before and after the pressures are
' placed again, and restored from those snapshots around the search. Line loads come from
' Place_LineLoadQ, and full pressures come from Place_TotalPres, which picks one of three pressure
' routines. Final moments, shears and the slope and deflection outputs are written back into the
' solver's result arrays.
Partial Module SoilSpringSetup

    ''' <summary>
    ''' Parameter a serves as the column index into the solver's per-stage result and spring arrays,
    ''' and g picks one of two mirrored branches, -1 or 1. Any other g makes every Select Case here
    ''' do nothing, so no snapshot or restore happens and the search can never accept a node.
    ''' i1_Moment and i2_Moment start at zero and stay zero unless the search finds a cut.
    ''' </summary>
    Public Sub Cantilever_FixedEarth(ByVal a As Integer, ByRef b As WallAnalysis.WallSolver, ByRef c As StageListHelpers.StageSettings, ByRef d As StageListHelpers.StageSettings, ByRef e As FlowBoundaryHelpers.AnalysisOptions, ByRef f As BoringHelpers.Boring, ByVal _
                                         g As Integer, ByVal h As Integer, ByRef i As Integer, ByVal j As Integer, ByRef k As List(Of EarthPressure.SoilLayer2), ByRef l As SoilCodeDefaults.SoilCodeSet, ByRef m As SummaryTableBuilder.DesignSection, ByRef _
                                         n As Integer, ByRef o As Boolean, ByRef p As Double, ByRef q As String, ByRef r As TextBox, ByRef s As Boolean,
                                 ByRef t As String, ByRef u As Boolean, ByRef v As FormulaFormatting.FractionBuilder, ByRef w As HelixPile.FormMainNew, ByRef x As Boolean, ByRef y As WallAnalysis.RetainingWall, ByRef z As FileUtilities.LogFile, ByRef aa As CountryLookup.ProjectModel)

        Dim strGCase As String
        Dim i1_Moment As Integer, i2_Moment As Integer
        Dim MmaxExact As Double
        Dim UndrainedStrengthIncrease As Boolean
        ' Node arrays are declared with upper bound nNodes, giving entries 0..nNodes to match the
        ' loops that run To NodeCount().
        Dim nNodes As Integer = b.NodeCount()

        Dim ShearTotI(nNodes) As Double, ShearTotD(nNodes) As Double
        Dim PresTotI(nNodes) As Double, PresTotD(nNodes) As Double
        Dim LLonly(nNodes) As Double, MoTotI(nNodes) As Double
        Dim ELPass As Double
        Dim iLoop As Integer, i0 As Integer, Loop_Moment As Integer
        Dim MoTotD(nNodes) As Double
        Dim DefTot(nNodes) As Double, Dz(nNodes) As Double, rot(nNodes) As Double

        c.cf = 0

        Dim ActivePress As Double, Rwater As Double
        Dim Vtot As Double, MomentI As Double
        Dim ip As Boolean
        Dim MplusDist As Double

        ' rot and MoTotI are seeded before any placement call. MoTotI is later passed to
        ' Total_F_i1toi2 and Place_Shear, and rot is passed to Place_CantDeflections.
        For iLoop = 0 To nNodes
            rot(iLoop) = BinaryResources.GetDouble(8)
            MoTotI(iLoop) = BinaryResources.GetDouble(8)
        Next

        ' Cantilever_FreeEarth runs first on the same solver and stage. Everything below reads
        ' b.RES and the spring arrays after it returns, and is skipped entirely when c.bk is True.
        Call Cantilever_FreeEarth(a, b, c, e, f, g, h, i, j, m, l, n, o, p, q, t, False, v, y, aa)
        If c.bk = False Then

            'Total Presssure
            ActivePress = l.Cases(n).F_WaterDR

            Rwater = l.Cases(n).F_WaterRES

            i0 = c.LeftSurface.GetUpperBound(0)
            ' ELPass is the lower of the last left-surface point and the first right-surface
            ' point, optionally lowered by y.ELpass. For example, a left end at 5.0 and a right
            ' start at 3.5 give 3.5, and a y.ELpass of 2.0 then gives 2.0.
            ELPass = Math.Min(c.LeftSurface(i0).Y, c.RightSurface(0).Y)
            If y.UseElPass Then ELPass = Math.Min(ELPass, y.ELpass)

            ' UseGWL2 is computed once from case 0 of the code set, not case n, and reused for
            ' every pressure call below.
            Dim UseGWL2 As Boolean = StageArrayUtils.UseNetWaterMethod(c, l.Cases(0))

            'Add line loads below ELPass
            Call Place_LineLoadQ(a, LLonly, b, c, e, f, ELPass, g, j, m, l, n, o, p, q, t)

            ' The line-load column is copied onto the solver for column a. LLonly itself is also
            ' passed on to the moment, force, shear and deflection routines.
            Call GeometryHelpers.Array_TransferSingleRowToDoubleArray(LLonly, b.ShearLoadQl, a)
            Dim ShearTotD_New(b.NodeCount()) As Double
            Dim MoTotD_New(b.NodeCount()) As Double
            Dim ShearTotA_New(b.NodeCount()) As Double
            Dim MoTotA_New(b.NodeCount()) As Double
            Dim ShearTotR_New(b.NodeCount()) As Double
            Dim MoTotR_New(b.NodeCount()) As Double
            Dim ShearTotR_Out(b.NodeCount()) As Double
            Dim MoTotR_Out(b.NodeCount()) As Double

            ' First spring snapshot, taken before the pressures are placed again. For g = -1 it
            ' fills the D/Out arrays and for g = 1 the A/R_New arrays. The restore loops further
            ' down read these same arrays, so the branches must stay paired.
            Select Case g
                Case -1
                    For iLoop = 0 To b.NodeCount()
                        ShearTotD_New(iLoop) = b.ActiveSpringsA(iLoop).R(a)
                        MoTotD_New(iLoop) = b.ActiveSpringsB(iLoop).R(a)
                        ShearTotR_Out(iLoop) = b.PassiveSpringsA(iLoop).R(a)
                        MoTotR_Out(iLoop) = b.PassiveSpringsB(iLoop).R(a)
                    Next
                Case 1
                    For iLoop = 0 To b.NodeCount()
                        ShearTotA_New(iLoop) = b.ActiveSpringsA(iLoop).R(a)
                        MoTotA_New(iLoop) = b.ActiveSpringsB(iLoop).R(a)
                        ShearTotR_New(iLoop) = b.PassiveSpringsA(iLoop).R(a)
                        MoTotR_New(iLoop) = b.PassiveSpringsB(iLoop).R(a)
                    Next
            End Select

            Dim cols As New FormulaFormatting.FractionBuilder

            ' Acting pressures are placed with side flag -g and resisting pressures with g. The
            ' springs are then read a second time.
            Select Case g
                Case -1
                    Call Place_ActingPressures1(a, b, c, d, e, f, i, 1, k, l, m, False, r, s, cols, w, False, j, x, y, z, aa)
                    Call Place_ResistingPressures1(j, a, b, c, d, e, f, -1, i, k, l, m, s, t, strGCase, False, v, r, w, False, y, aa)
                Case 1
                    Call Place_ActingPressures1(a, b, c, d, e, f, i, -1, k, l, m, False, r, s, cols, w, False, j, x, y, z, aa)
                    Call Place_ResistingPressures1(j, a, b, c, d, e, f, 1, i, k, l, m, s, t, strGCase, False, v, r, w, False, y, aa)
            End Select

            '1. Precut
            Select Case g
                ' The second snapshot fills the arrays the first one left unused for this g. Each
                ' g therefore ends up holding a before set and an after set of spring values.
                Case -1
                    For iLoop = 0 To b.NodeCount()
                        ShearTotA_New(iLoop) = b.ActiveSpringsA(iLoop).R(a)
                        MoTotA_New(iLoop) = b.ActiveSpringsB(iLoop).R(a)
                        ShearTotR_New(iLoop) = b.PassiveSpringsA(iLoop).R(a)
                        MoTotR_New(iLoop) = b.PassiveSpringsB(iLoop).R(a)
                    Next
                Case 1
                    For iLoop = 0 To b.NodeCount()
                        ShearTotD_New(iLoop) = b.ActiveSpringsA(iLoop).R(a)
                        MoTotD_New(iLoop) = b.ActiveSpringsB(iLoop).R(a)
                        ShearTotR_Out(iLoop) = b.PassiveSpringsA(iLoop).R(a)
                        MoTotR_Out(iLoop) = b.PassiveSpringsB(iLoop).R(a)
                    Next
            End Select

            ' Finds the extreme moment below node b.RES.bb(a), starting from the moment at node 0:
            ' g = -1 keeps the largest value and g = 1 the smallest. If no lower node beats node
            ' 0, iMax stays at bb(a) and MmaxExact keeps its default of zero. Both moment bands in
            ' the search then collapse to exactly zero.
            Dim VV As Double = b.RES.Moment(0, a)
            Dim iMax As Integer = b.RES.bb(a)

            ' Vtot, the shear at node bb(a), is the reference that each candidate span's net force
            ' is compared against.
            Vtot = b.RES.ShearI(b.RES.bb(a), a)

            Select Case g
                Case -1
                    For iLoop = b.RES.bb(a) + 1 To b.NodeCount()
                        If VV < b.RES.Moment(iLoop, a) Then
                            VV = b.RES.Moment(iLoop, a)
                            MmaxExact = b.RES.Moment(iLoop, a)
                            iMax = iLoop
                        End If
                    Next
                Case 1
                    For iLoop = b.RES.bb(a) + 1 To b.NodeCount()
                        If VV > b.RES.Moment(iLoop, a) Then
                            VV = b.RES.Moment(iLoop, a)
                            MmaxExact = b.RES.Moment(iLoop, a)
                            iMax = iLoop
                        End If
                    Next
            End Select

            ' In both branches, nodes 0..iMax get their first-snapshot spring values back, from
            ' before the pressures were placed again.
            Select Case g
                Case -1
                    For iLoop = 0 To iMax
                        b.ActiveSpringsA(iLoop).R(a) = ShearTotD_New(iLoop)
                        b.ActiveSpringsB(iLoop).R(a) = MoTotD_New(iLoop)
                        b.PassiveSpringsA(iLoop).R(a) = ShearTotR_Out(iLoop)
                        b.PassiveSpringsB(iLoop).R(a) = MoTotR_Out(iLoop)
                    Next
                Case 1
                    For iLoop = 0 To iMax
                        b.ActiveSpringsA(iLoop).R(a) = ShearTotA_New(iLoop)
                        b.ActiveSpringsB(iLoop).R(a) = MoTotA_New(iLoop)
                        b.PassiveSpringsA(iLoop).R(a) = ShearTotR_New(iLoop)
                        b.PassiveSpringsB(iLoop).R(a) = MoTotR_New(iLoop)
                    Next
            End Select

            ' Cut search: each start node i0, from iMax down to an offset above the last node set
            ' by BinaryResources.GetInt(3), is first reset to its first-snapshot springs. Every
            ' deeper node Loop_Moment is then tried as the end of the span.
            For i0 = iMax To b.NodeCount() - BinaryResources.GetInt(3)
                Select Case g
                    Case -1
                        b.ActiveSpringsA(i0).R(a) = ShearTotD_New(i0)
                        b.ActiveSpringsB(i0).R(a) = MoTotD_New(i0)
                        b.PassiveSpringsA(i0).R(a) = ShearTotR_Out(i0)
                        b.PassiveSpringsB(i0).R(a) = MoTotR_Out(i0)
                    Case 1
                        b.ActiveSpringsA(i0).R(a) = ShearTotA_New(i0)
                        b.ActiveSpringsB(i0).R(a) = MoTotA_New(i0)
                        b.PassiveSpringsA(i0).R(a) = ShearTotR_New(i0)
                        b.PassiveSpringsB(i0).R(a) = MoTotR_New(i0)
                End Select

                ip = False
                MplusDist = BinaryResources.GetDouble(8)
                For Loop_Moment = i0 + 1 To b.NodeCount()
                    ' Place_FixedCantR receives both snapshots plus i0 and Loop_Moment. Total
                    ' pressures are then rebuilt from iMax to Loop_Moment into PresTotI and
                    ' PresTotD. The moment about iMax and the span's net force are evaluated from
                    ' those arrays, so these calls must stay in this order.
                    Call Place_FixedCantR(a, g, b, i0, Loop_Moment, ShearTotD_New, MoTotD_New, ShearTotA_New, MoTotA_New, ShearTotR_New, MoTotR_New, ShearTotR_Out, MoTotR_Out, y)
                    Call Place_TotalPresI1toI2(a, b, iMax, Loop_Moment, PresTotI, PresTotD, b.RES.bb(a), g, ActivePress, Rwater, UseGWL2)
                    MomentI = Mbot_about_i(iMax, Loop_Moment, b, LLonly, PresTotI, PresTotD, BinaryResources.GetDouble(8), g, y)
                    Dim VtotalI As Double
                    VtotalI = Total_F_i1toi2(a, b, iMax, Loop_Moment, PresTotI, PresTotD, LLonly, MoTotI)

                    Select Case g
                        Case -1
                            ' For g = -1 a span passes when the moment lies between the
                            ' GetDouble(465) and GetDouble(464) multiples of MmaxExact and the
                            ' force lies between the GetDouble(464) and GetDouble(16) multiples of
                            ' Vtot. The first passing pair (i0, Loop_Moment) leaves both loops
                            ' through Exit2. MplusDist keeps the previous in-band force.
                            If MomentI <= BinaryResources.GetDouble(464) * MmaxExact And MomentI >= BinaryResources.GetDouble(465) * MmaxExact Then
                                If VtotalI > BinaryResources.GetDouble(8) And MplusDist < BinaryResources.GetDouble(8) Then 'passed 0 moments
                                    ip = True
                                End If
                                If VtotalI <= BinaryResources.GetDouble(16) * Vtot And VtotalI > BinaryResources.GetDouble(464) * Vtot Then
                                    i2_Moment = Loop_Moment
                                    i1_Moment = i0
                                    GoTo Exit2
                                End If
                                MplusDist = VtotalI
                            End If
                        Case 1
                            ' The g = 1 test reverses the moment comparisons and swaps which
                            ' multiplier bounds the force from above and which from below.
                            If MomentI >= BinaryResources.GetDouble(464) * MmaxExact And MomentI <= BinaryResources.GetDouble(465) * MmaxExact Then
                                If VtotalI <= BinaryResources.GetDouble(464) * Vtot And VtotalI > BinaryResources.GetDouble(16) * Vtot Then
                                    i2_Moment = Loop_Moment
                                    i1_Moment = i0
                                    GoTo Exit2
                                End If

                            End If

                    End Select
                Next Loop_Moment
            Next i0
            ' Falling out of both loops means no span passed. i2_Moment stays zero, Exit2 is
            ' skipped, and c.bk is later set to True.
            GoTo EXIT1

Exit2:
            ' At the cut node only the moment springs change, with active and passive both taking
            ' the same second-snapshot value. Below the cut, both sides take the same
            ' second-snapshot shear and moment values.
            i0 = i2_Moment
            Select Case g
                Case -1
                    b.ActiveSpringsB(i0).R(a) = MoTotR_New(i0)
                    b.PassiveSpringsB(i0).R(a) = MoTotR_New(i0)
                Case 1
                    b.ActiveSpringsB(i0).R(a) = MoTotD_New(i0)
                    b.PassiveSpringsB(i0).R(a) = MoTotD_New(i0)
            End Select

            For i0 = i2_Moment + 1 To b.NodeCount()
                Select Case g
                    Case -1
                        b.ActiveSpringsA(i0).R(a) = ShearTotR_New(i0)
                        b.ActiveSpringsB(i0).R(a) = MoTotR_New(i0)
                        b.PassiveSpringsA(i0).R(a) = ShearTotR_New(i0)
                        b.PassiveSpringsB(i0).R(a) = MoTotR_New(i0)
                    Case 1
                        b.ActiveSpringsA(i0).R(a) = ShearTotD_New(i0)
                        b.ActiveSpringsB(i0).R(a) = MoTotD_New(i0)
                        b.PassiveSpringsA(i0).R(a) = ShearTotD_New(i0)
                        b.PassiveSpringsB(i0).R(a) = MoTotD_New(i0)
                End Select

            Next

EXIT1:

            Dim DrivingUnfavWaveFactor As Double
            Dim ResistingWallFactor As Double

            ' UndrainedStrengthIncrease stays False unless c.UndrainedAnalysis equals GetInt(2).
            ' When it is True, Place_TotalPres takes its total-stress route.
            If c.UndrainedAnalysis = BinaryResources.GetInt(2) Then UndrainedStrengthIncrease = True

            Dim SoilBearingFactor As Double = BinaryResources.GetDouble(9), LongTerm_ResistingFactor As Double = BinaryResources.GetDouble(9)

            DrivingUnfavWaveFactor = l.Cases(n).ReturnWaveFactorUnfavorable(c.WaterData.UseInitialHead, c.FloodSettings.IsCoastal())
            ResistingWallFactor = l.Cases(n).ReturnFloodWallFactor(c.FloodSettings.IsCoastal(), c.WaterData.UseBoundaryCondition)


            ' SoilBearingFactor starts at GetDouble(9) and drops to the unfavourable wave factor
            ' when that is smaller. The other three factors come straight from case n.
            SoilBearingFactor = Math.Min(DrivingUnfavWaveFactor, SoilBearingFactor)

            'environmental related to walls
            LongTerm_ResistingFactor = l.Cases(n).ReturnFloodWallFactorResisting(c.FloodSettings.IsCoastal(), c.WaterData.UseBoundaryCondition)
            ' Pressures are rebuilt over the full depth using ELPass and the case-n water factors.
            ' No start index is passed, so the base routine runs unless the undrained flag is set.
            Call Place_TotalPres(a, b, PresTotI, PresTotD, ELPass, g, l.Cases(n).F_WaterDR, l.Cases(n).F_WaterRES, UseGWL2, UndrainedStrengthIncrease, DrivingUnfavWaveFactor, SoilBearingFactor, ResistingWallFactor, LongTerm_ResistingFactor)
            Call Pass_WL_ToWall(b, a, PresTotI, PresTotD)


            ' Shear is placed before moment because Place_Moment takes the ShearTotI and ShearTotD
            ' arrays that Place_Shear filled.
            Call Place_Shear(a, b, ShearTotI, ShearTotD, PresTotI, PresTotD, LLonly, MoTotI, y)


            VV = CDbl(Place_Moment(a, b, MoTotD, ShearTotI, ShearTotD, PresTotI, PresTotD, LLonly, y))

            ' From i1_Moment down, moments on the other side of GetDouble(8) for this g are set to
            ' that value, and the matching result moment and shears are reset with them. For g =
            ' -1 that means moments below it; for g = 1, moments above it. When the search failed,
            ' i1_Moment is zero, so this pass covers the whole wall.
            Select Case g
                Case -1
                    For iLoop = i1_Moment To b.NodeCount()
                        If MoTotD(iLoop) < BinaryResources.GetDouble(8) Then
                            MoTotD(iLoop) = BinaryResources.GetDouble(8)
                            b.RES.Moment(iLoop, a) = BinaryResources.GetDouble(8)
                            b.RES.ShearJ(iLoop, a) = BinaryResources.GetDouble(8)
                            b.RES.ShearI(iLoop, a) = BinaryResources.GetDouble(8)
                        End If
                    Next
                Case 1
                    For iLoop = i1_Moment To b.NodeCount()
                        If MoTotD(iLoop) > BinaryResources.GetDouble(8) Then
                            MoTotD(iLoop) = BinaryResources.GetDouble(8)
                            b.RES.Moment(iLoop, a) = BinaryResources.GetDouble(8)
                            b.RES.ShearJ(iLoop, a) = BinaryResources.GetDouble(8)
                            b.RES.ShearI(iLoop, a) = BinaryResources.GetDouble(8)
                        End If
                    Next
            End Select


            ' A found cut fills MoTotD from i2_Moment to the last node through Set_Value, and sets
            ' c.bl to the elevation drop from node bb(a) to the cut. When the cut lies above the
            ' last node, c.bm is the full drop divided by c.bl. For example, elevations 0 at bb,
            ' -4 at the cut and -10 at the bottom give c.bl = 4 and c.bm = 2.5.
            If i2_Moment > 0 Then
                Call Set_Value(BinaryResources.GetDouble(8), i2_Moment, b.NodeCount(), MoTotD)

                c.bk = False
                c.bl = b.RES.EL(b.RES.bb(a)) - b.RES.EL(i2_Moment)
                If c.bl < b.RES.EL(b.RES.bb(a)) - b.RES.EL(b.NodeCount()) Then
                    c.bk = False
                    Try
                        c.bm = (b.RES.EL(b.RES.bb(a)) - b.RES.EL(b.NodeCount())) / c.bl

                    Catch ex As Exception
                        c.bm = BinaryResources.GetDouble(8)
                    End Try
                Else
                    c.bm = BinaryResources.GetDouble(8)
                End If
            Else
                ' Without a cut, c.bk is set True and c.bl gets GetDouble(3).
                c.bk = True
                c.bl = BinaryResources.GetDouble(3)
            End If

            ' Shears below the cut are filled the same way. ShearTotI at the cut node itself is
            ' saved first and put back, so that node keeps its value.
            If i2_Moment > 0 Then

                Dim shear As Double
                Call Set_Value(BinaryResources.GetDouble(8), i2_Moment, b.NodeCount(), ShearTotD)
                shear = ShearTotI(i2_Moment)
                Call Set_Value(BinaryResources.GetDouble(8), i2_Moment, b.NodeCount(), ShearTotI)
                ShearTotI(i2_Moment) = shear

                ' Pressures below the cut, and PresTotD at the cut, are cleared only when at least
                ' two nodes lie below it. With the cut at the last or next-to-last node, they stay
                ' as placed.
                If i2_Moment + 1 < b.NodeCount() Then
                    PresTotD(i2_Moment) = BinaryResources.GetDouble(8)
                    For iLoop = i2_Moment + 1 To b.NodeCount()
                        PresTotI(iLoop) = BinaryResources.GetDouble(8)
                        PresTotD(iLoop) = BinaryResources.GetDouble(8)
                    Next
                End If
            End If


            ' Wall stiffness is set from the final, truncated MoTotD. Any change to the clipping
            ' above also changes EI and the slope and deflection results computed next.
            Call WallDesign.SetUpWallEI(b, a, MoTotD, i, m, m.GetWallSection(j, aa), m.UseRT_Wall(j), j, aa)


            'Effective EI
            Call Place_CantSlope(a, b, DefTot, MoTotD, ShearTotI, ShearTotD, PresTotI, PresTotD, LLonly, m.ProjectInfo, y)
            'Elastic load deflections
            Call Place_CantDeflections(a, b, Dz, rot, DefTot, MoTotD, ShearTotI, ShearTotD, PresTotI, PresTotD, LLonly, m.ProjectInfo, y)
            ' Results go back to column a: MoTotD as moment, ShearTotI and ShearTotD as the two
            ' shear ends, DefTot into SoilStressAn and Dz into DisplacementDx. rot is not copied
            ' back.
            For iLoop = 0 To b.NodeCount()
                b.RES.Moment(iLoop, a) = MoTotD(iLoop)
                b.RES.ShearI(iLoop, a) = ShearTotI(iLoop)
                b.RES.ShearJ(iLoop, a) = ShearTotD(iLoop)
                b.SoilStressAn(iLoop, a) = DefTot(iLoop)
                b.DisplacementDx(iLoop, a) = Dz(iLoop)
            Next
        End If

    End Sub


    ''' <summary>
    ''' Builds the per-node line-load column b for stage a. After b is reset, each line load active
    ''' in stage a, lying on the wall and with WallIndex equal to i, is multiplied by its load
    ''' factor and added at one node. Elevations c.RES.EL are taken as falling from node 0. The load
    ''' goes to the lower node of the first element whose range contains ZPositions(a), scaled by
    ''' c.Spacing if that node is at or above g and by c.Sact otherwise.
    ''' </summary>
    Public Sub Place_LineLoadQ(ByVal a As Integer, ByRef b() As Double, ByRef c As WallAnalysis.WallSolver, ByRef d As StageListHelpers.StageSettings, ByRef e As FlowBoundaryHelpers.AnalysisOptions, ByRef f As BoringHelpers.Boring, ByVal g As Double, ByVal h As Integer, ByVal i As Integer,
                           ByRef j As SummaryTableBuilder.DesignSection, ByRef k As SoilCodeDefaults.SoilCodeSet, ByRef l As Integer, ByRef m As Boolean, ByRef n As Double, ByRef o As String, ByRef p As String)

        Dim nNodes As Integer = c.NodeCount()
        Dim iLoopEL As Integer, iLoop As Integer
        Dim ActingShear As Double, Layerthick As Double, Scaled As Double
        Dim LLFactor As Double = BinaryResources.GetDouble(9)
        For iLoopEL = 0 To nNodes
            b(iLoopEL) = BinaryResources.GetDouble(8)
        Next
        If j.LineLoads.Count <> 0 Then
            Try

                For iLoop = 0 To j.LineLoads.Count - 1
                    ' LLFactor is reset for each load, and LoadFactor_LineLoad runs for every
                    ' active on-wall load, even one whose WallIndex differs from i.
                    LLFactor = BinaryResources.GetDouble(9)

                    'this is a line load for the stage number
                    If j.LineLoads(iLoop).IsActive(a) And j.LineLoads(iLoop).IsOnWall = True Then
                        LLFactor = FootingLoadFactors.LoadFactor_LineLoad(a, j.LineLoads(iLoop), iLoop, j, d, k, l, o, h, m, n, p)

                        If j.LineLoads(iLoop).WallIndex = i Then
                            ActingShear = j.LineLoads(iLoop).ZPositions(a)
                            ' Example: with node elevations 10, 9, 8, a load at 8.5 matches at
                            ' iLoopEL = 2 and adds to b(2). A load exactly at 9 already matches at
                            ' iLoopEL = 1 and adds to b(1), because Exit For stops at the first
                            ' bracket. A load above node 0 or below the last node adds nothing.
                            For iLoopEL = 1 To nNodes
                                If ActingShear <= c.RES.EL(iLoopEL - 1) And ActingShear >= c.RES.EL(iLoopEL) Then
                                    Layerthick = c.RES.EL(iLoopEL - 1) - c.RES.EL(iLoopEL)
                                    If ActingShear > c.RES.EL(iLoopEL) + Layerthick Then
                                        If c.RES.EL(iLoopEL - 1) >= g Then
                                            Scaled = c.Spacing
                                        Else
                                            Scaled = c.Sact
                                        End If
                                        b(iLoopEL - 1) = b(iLoopEL - 1) + j.LineLoads(iLoop).PxLoads(a) * LLFactor
                                        Exit For
                                    End If
                                    If c.RES.EL(iLoopEL) >= g Then
                                        Scaled = c.Spacing
                                    Else
                                        Scaled = c.Sact
                                    End If
                                    b(iLoopEL) = b(iLoopEL) + j.LineLoads(iLoop).PxLoads(a) * Scaled * LLFactor
                                    Exit For
                                End If
                            Next iLoopEL
                        End If
                    End If
                Next iLoop
            Catch ex As Exception
                ' Any exception ends the routine quietly, leaving b holding whatever loads were
                ' added before it.
                Exit Sub
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Dispatches to one of three pressure routines, passing its arguments through. j True always
    ''' selects the total-stress routine. Otherwise an o at or below zero, including the default -1,
    ''' selects the base routine, and a positive o selects the routine that also receives o.
    ''' </summary>
    Public Sub Place_TotalPres(ByVal a As Integer, ByRef b As WallAnalysis.WallSolver, ByRef c() As Double, ByRef d() As Double, ByVal e As Double, ByVal f As Integer, ByVal g As Double, ByVal h As Double, ByVal i As Boolean, ByRef j As Boolean,
                          ByRef k As Double, ByRef l As Double, ByRef m As Double, ByRef n As Double, Optional ByVal o As Integer = -1)

        If j = True Then
            Place_TotalPres_TotalStress(a, b, c, d, e, f, g, h, i, k, l, m, n)
            Exit Sub
        End If
        If o <= 0 Then
            Place_TotalPres_Base(a, b, c, d, e, f, g, h, i, k, l, m, n)
            Exit Sub
        End If

        Place_TotalPres_BaseIgnoreWaterAboveI(a, b, c, d, e, f, g, h, i, k, l, m, n, o)


    End Sub


End Module
