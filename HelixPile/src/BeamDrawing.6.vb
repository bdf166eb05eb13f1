Partial Module BeamDrawing

    Partial Public Class WallElement


        ''' <summary>
        ''' Unpacks one stage's flat result vectors into this element's per-row arrays for stage i.
        ''' Entries come in start and end pairs per row, with a single entry at each extreme. MIi
        ''' supplies the elevations, MJi the moments, VIi the shears and Pi the axial values.
        ''' Moments and shears are negated and multiplied by the stage wall's S. Elevations and the
        ''' result arrays must already be sized.
        ''' </summary>
        Public Sub PassParatieResults(ByRef i As Integer, ByRef MIi() As Double, ByRef MJi() As Double, ByRef VIi() As Double, ByRef Pi() As Double, ByRef Wall() As WallDesign.Wall)
            Dim k As Integer, kk As Integer

            Dim W As Double
            Dim kmax As Integer
            W = Wall(WallProperty(i)).S
            kmax = 0

            ' Elevations are written only at stage 0, so later stages assume the same node
            ' positions.
            If i = 0 Then
                Elevations(kmax) = MIi(kmax)
            End If


            ' First row: the I-end moment and axial value are 0, and the remaining values come
            ' from entry 0.
            MomentI(kmax, i) = 0
            MomentJ(kmax, i) = -MJi(kmax) * W
            ShearI(kmax, i) = -VIi(kmax) * W

            ShearJ(kmax, i) = -VIi(kmax) * W

            Me.AxialGrid(kmax, i) = 0
            Me.AxialLoadJ(kmax, i) = Pi(kmax)

            kk = 1
            For k = 0 To MIi.GetUpperBound(0) - 2 Step 2
                If i = 0 Then
                    Elevations(kk) = MIi(k)
                End If
                MomentI(kk, i) = -MJi(k) * W
                MomentJ(kk, i) = -MJi(k + 1) * W
                ShearI(kk, i) = -VIi(k) * W
                ShearJ(kk, i) = -VIi(k + 1) * W

                Me.AxialGrid(kk, i) = Pi(k)
                Me.AxialLoadJ(kk, i) = Pi(k + 1)

                kk = kk + 1
            Next
            ' The last row is addressed by the upper bound of Elevations, not by the running kk,
            ' so it always lands in the final row.
            k = MIi.GetUpperBound(0)
            kk = Elevations.GetUpperBound(0)

            If i = 0 Then
                Elevations(kk) = MIi(k)
            End If

            MomentI(kk, i) = -MJi(k) * W
            MomentJ(kk, i) = MomentI(kk, i)
            ShearI(kk, i) = -VIi(k) * W
            ShearJ(kk, i) = -VIi(k) * W

            Me.AxialGrid(kk, i) = Pi(k)
            Me.AxialLoadJ(kk, i) = 0
        End Sub
        ''' <summary>
        ''' Builds command text for a change of wall section at stage k. A change is recognised only
        ''' for an active stage k above kMax whose previous stage was inactive or used a different
        ''' wall property; otherwise no text is built. The detailed text goes out through
        ''' VariableThicknesspucCommand, and the short thickness line is the return value.
        ''' </summary>
        Public Function GenerateVariableThicknessCommand(ByRef CommandAll As String, ByRef k As Integer, ByRef kMax As Integer, ByRef ThAll As Double, ByRef Hfactor As Double, Wall() As WallDesign.Wall, ByRef Analysis As ProjectInfoHelper.ProjectInfo2, ByRef VariableThicknesspucCommand As String, ByRef Disp0 As String, ByRef ElementWallConstrProp() As MaterialRoutines.Material, ByRef ElementSlabConstrProp() As MaterialRoutines.Material, ByRef MyExcavation As SummaryTableBuilder.DesignSection, ByRef MySeismicData As CountryLookup.ProjectModel) As String
            Dim CommandOld, Command As String
            Dim Command0 As String
            Dim Find As Boolean
            Dim kWall As Integer
            Dim ThNew As Double
            Dim Th1 As Double
            Dim Th2 As Double

            ' kMax >= 0 together with k > kMax guarantees k >= 1, so IsActive(k - 1) and
            ' WallProperty(k - 1) stay in range.
            If kMax >= 0 Then

                Find = True
                CommandOld = ""

                Th2 = 1
                If k > kMax AndAlso IsActive(k) Then
                    If IsActive(k - 1) Then
                        If WallProperty(k) <> WallProperty(k - 1) Then
                            Find = False
                            kWall = WallProperty(k)
                        End If
                    Else
                        Find = False
                        kWall = WallProperty(k)
                    End If
                End If
                If Not Find Then
                    Command = Disp0 & "Generate Shell thickness at Element " & CommandAll & " = " & k & " "

                    WINPARA_SetDefaultWallMaterial(Wall(WallProperty(k)), WallIndex, Command0, Th1, ElementWallConstrProp, ElementSlabConstrProp, MyExcavation.ShapeType, MySeismicData.StructuralMaterials, MySeismicData.RebarSteel)

                    ThNew = PAR_GEN_WALL_TH(Wall(kWall), Th1, Analysis.UnitSystem, Analysis, Command, Disp0, False, MyExcavation.ShapeType, MyExcavation.Walls(WallIndex).MyWall, MySeismicData, MyExcavation.UseLimitState)

                    ' The ratio is scaled and rounded to 5 places, and raising it to the power 1
                    ' leaves it unchanged. Example: Th1 0.6, ThAll 0.8, ThNew 1.2 and Hfactor 1.5
                    ' give 0.75 * 0.8 = 0.6.
                    Th2 = Math.Round(Th1 / ThAll * (ThNew / Hfactor) ^ 1, 5)

                    Command = Command & Disp0 & " "
                    Command = Command & Disp0 &
                "Generate Shell ThickMix * h1/hm (" & Math.Round(Th1, 3) & "/" & Math.Round(ThAll, 3) & ")*(" &
                Math.Round(ThNew, 5) & "/" & Math.Round(Hfactor, 5) & ")^" & Th2 &
                " "

                    CommandOld = "Generate Shell thickness at Element " & CommandAll & " = " & Th2 & " "
                End If
            End If
            ' When no change was found, Command was never assigned, so Nothing is written out. The
            ' function returns Nothing whenever CommandOld is empty or unset, since Nothing equals
            ' "" in a VB string comparison.
            VariableThicknesspucCommand = Command
            If CommandOld <> "" Then GenerateVariableThicknessCommand = CommandOld
        End Function
        ''' <summary>
        ''' Places the element horizontally from the retaining wall's X according to PositionOption;
        ''' option 3 leaves XPosition unchanged. Xmax is the far edge of the passed wall, and
        ''' Xprevious is the width of the stage-0 wall property. The options select the near edge,
        ''' the far edge, an Xoff offset, or a position set back by Xprevious.
        ''' </summary>
        Public Sub ExaminePosition(ByRef Wall As WallDesign.Wall, ByRef WALLS() As WallDesign.Wall, ByRef Apotelesmata As WallAnalysis.RetainingWall, ByRef Analysis As ProjectInfoHelper.ProjectInfo2)
            Dim Xo As Double
            Dim Xprevious As Double
            Dim Xmax As Double
            Dim WClass As Integer

            If PositionOption <> 3 Then
                Xo = Apotelesmata.X
                ' Inclined walls shift the reference by the height difference times tan(BetaWall).
                ' Example: Apotelesmata.Top 10, Top 8 and BetaWall 45 give Xo + 2.
                If Apotelesmata.WallIsInclined Then
                    Xo = Xo + (Apotelesmata.Top - Top) * Math.Tan(Apotelesmata.BetaWall * Math.PI / 180)
                End If

                WClass = Wall.WallType
                ' Types 0, 2 and 3 may add PileOffset, the other listed types use the width alone,
                ' and any type not listed leaves Xmax at 0.
                Select Case WClass
                    Case 0, 2, 3
                        If Not Wall.UsePileOffset Then
                            Xmax = Xo + Wall.Width
                        Else
                            Xmax = Xo + Wall.Width + Wall.PileOffset
                        End If
                    Case 1
                        Xmax = Xo + Wall.Width
                    Case 4
                        Xmax = Xo + Wall.Width
                    Case 5, 6, 8, 9
                        Xmax = Xo + Wall.Width
                End Select
                ' Xprevious is taken from the wall used at stage 0 and stays 0 for wall types not
                ' listed.
                WClass = WALLS(WallProperty(0)).WallType
                Select Case WClass
                    Case 0, 2, 3
                        If Not Wall.UsePileOffset Then
                            Xprevious = WALLS(WallProperty(0)).Width
                        Else
                            Xprevious = WALLS(WallProperty(0)).Width + WALLS(WallProperty(0)).PileOffset
                        End If
                    Case 1, 4, 5, 6
                        Xprevious = WALLS(WallProperty(0)).Width
                End Select

                Select Case PositionOption
                    Case 0
                        XPosition = Xo
                    Case 1
                        XPosition = Xmax
                        ' When TrimWall holds, the position moves back by half the difference
                        ' between Width and Beam.D * Span. Example: Width 1.0, D 0.6 and Span 1
                        ' give 0.2. Case -1 applies the same amount in the other direction.
                        If TrimWall(Wall, Analysis) = True Then _
                            XPosition = XPosition - 0.5 * (Wall.Width - Wall.Beam.D * Analysis.Span)
                    Case 2
                        XPosition = Xo + Xoff
                    Case 3
                    Case -1
                        XPosition = Xo - Xprevious
                        If TrimWall(Wall, Analysis) = True Then _
                            XPosition = XPosition + 0.5 * (Wall.Width - Wall.Beam.D * Analysis.Span)
                End Select
            End If
        End Sub


        ''' <summary>
        ''' Copies identity, position, fixity and per-stage settings from W1 into W2. IsActive and
        ''' WallProperty get new arrays, so later element writes to W2 do not reach W1's arrays.
        ''' Result arrays such as MomentI are not copied.
        ''' </summary>
        Public Sub Copy(W1 As WallElement, ByRef W2 As WallElement)
            W2.Name = W1.Name
            W2.WallIndex = W1.WallIndex
            W2.Xoff = W1.Xoff
            W2.XPosition = W1.XPosition
            W2.Top = W1.Top
            W2.Bottom = W1.Bottom
            W2.Left = W1.Left
            W2.PositionOption = W1.PositionOption
            W2.IsSlave = W1.IsSlave
            W2.UseDifferentWallSections = W1.UseDifferentWallSections

            W2.FIX_ROT_top = W1.FIX_ROT_top
            W2.FIX_ROT_bot = W1.FIX_ROT_bot
            W2.FIX_TR_top = W1.FIX_TR_top
            W2.FIX_TR_bot = W1.FIX_TR_bot

            Dim NStages, k As Integer

            Try
                ' GetUpperBound on a missing array throws, so NStages becomes -1 and W2's
                ' per-stage arrays are cleared instead.
                NStages = W1.IsActive.GetUpperBound(0)
            Catch ex As Exception
                NStages = -1
            End Try

            If NStages >= 0 Then
                ReDim W2.IsActive(NStages)
                ' WallProperty is sized from the bound of IsActive, so W1.WallProperty must have
                ' at least as many entries.
                ReDim W2.WallProperty(NStages)

                For k = 0 To NStages
                    W2.IsActive(k) = W1.IsActive(k)
                    W2.WallProperty(k) = W1.WallProperty(k)
                Next
            Else
                Try
                    W2.IsActive = Nothing
                    W2.WallProperty = Nothing
                Catch ex As Exception

                End Try
            End If
        End Sub
        ''' <summary>
        ''' Runs CapacityDeepCalcs and reports any error in a message box. It then calls
        ''' Lagging_DesignWallElement for every stage from 0 to GetNumberOfStages. For each stage, a
        ''' wall factor is taken from the stage settings and then from the temporary user code,
        ''' which takes precedence. An error inside the stage loop silently stops the remaining
        ''' stages.
        ''' </summary>
        Public Sub CalculateCapacity(iWallIndex As Integer,
                                     ByRef CurrentStage As Integer,
                                     ByRef MyExcavation As SummaryTableBuilder.DesignSection,
                                     ByRef kWallIndex As Integer,
                                     ByRef Analysis As ConcreteCodeDefaults.ConcreteCode,
                                     ByRef Wall() As WallDesign.Wall,
                                     ByRef MySeismicData As CountryLookup.ProjectModel)

            Dim k As Integer
            Dim Seisfactor As Boolean
            Dim DrivingEarthFS As Double
            Dim FSWall As Double

            Try
                CapacityDeepCalcs(MyExcavation, kWallIndex, Analysis, Wall, CurrentStage, MySeismicData)

            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try

            FSWall = 1
            DrivingEarthFS = 1
            Dim CS As New SoilCodeDefaults.SoilCodeSet(0)
            Try
                ' FSWall is initialised before the loop rather than per stage, so a stage with
                ' neither UseWallFS flag reuses the previous stage's value. Seisfactor is reset to
                ' True for each stage.
                For k = 0 To MyExcavation.GetNumberOfStages
                    Seisfactor = True
                    If MyExcavation.Walls(0).Stages(k).UseWallFS Then
                        Seisfactor = False
                        FSWall = MyExcavation.Walls(0).Stages(k).FS_STR_Wall
                    End If

                    ' CS is passed in for stage k relative to CurrentStage, and only its first
                    ' case is read afterwards.
                    MyExcavation.Return_TempUserCode(k, CurrentStage, CS)


                    If CS.Cases(0).UseWallFS Then
                        Seisfactor = False
                        FSWall = CS.Cases(0).F_Wall
                    End If

                    DrivingEarthFS = FSWall
                    ' Example: FSWall 1.2 with F_DriveEarth 1.5 gives 1.5. With F_DriveEarth 0.8
                    ' the condition fails and 1.2 is kept.
                    If CS.Cases(0).F_DriveEarth > 1 Then
                        DrivingEarthFS = Math.Max(DrivingEarthFS, CS.Cases(0).F_DriveEarth)
                    End If

                    Lagging_DesignWallElement(Me, Wall, MyExcavation.GetWallSection(WallIndex, MySeismicData), k, MyExcavation.Walls(0).Stages(k), MySeismicData.TimberLaggings, MySeismicData.ConcreteLaggings, MyExcavation.ProjectInfo, Seisfactor, DrivingEarthFS, MyExcavation.Walls(WallIndex).Settings, MySeismicData)
                Next
            Catch ex As Exception

            End Try

        End Sub
        ''' <summary>
        ''' Recomputes moment and shear capacities and stress checks for each stage where the
        ''' element is active. For each active stage, the forces are copied into a solver sized from
        ''' this element and a wall factor is chosen. The stage's wall section and materials are
        ''' then prepared, and Update_WallCapacity_M runs before Update_WallCapacity_V. Results are
        ''' copied back into this element only after all stages are done.
        ''' </summary>
        Public Sub CapacityDeepCalcs(ByRef MyExcavation As SummaryTableBuilder.DesignSection,
                                     ByRef kWallIndex As Integer,
                                ByRef MyElement As ConcreteCodeDefaults.ConcreteCode,
                                     ByRef Wall() As WallDesign.Wall, CurrentStage As Integer, ByRef MySeismicData As CountryLookup.ProjectModel)


            Dim k As Integer, kWALLLOC As Integer
            Dim NStages As Integer
            Dim Wall_Active() As Boolean
            Dim Wall_Index_Initial() As Boolean
            Dim Wall_N_Initial() As Boolean
            Dim [VARIANT] As Boolean
            Dim Seisfactor As Boolean

            Dim i As Integer
            Dim j As Integer

            NStages = MyExcavation.GetNumberOfStages()
            ReDim Wall_Active(NStages)
            ReDim Wall_Index_Initial(NStages)
            ReDim Wall_N_Initial(NStages)
            Dim Apotelesmata As New StressCheckHelpers.SlabStressChecker()

            ' Marks the active stages. If none is active, the whole calculation is skipped.
            For i = 0 To NStages
                If IsActive(i) Then
                    kWALLLOC = WallProperty(i)
                    Wall_Active(i) = True
                    [VARIANT] = True
                End If
            Next

            If [VARIANT] Then


                ' CopyToWall must run before the stage loop because it sizes every RES and stress
                ' array that the updates write into.
                Dim W1Condition As WallAnalysis.WallSolver = New WallAnalysis.WallSolver()
                Dim CurrentWallSection As WallDesign.Wall = New WallDesign.Wall()
                Dim Elmax As Integer = Elevations.GetUpperBound(0)
                Dim Mcode As Double() = New Double(Elmax) {}
                Dim WallCapacityFS As Double

                Dim ResultsStage As New SoilCodeDefaults.SoilCodeSet(0)

                'Copy W infos to W1Condition
                CopyToWall(W1Condition)

                For k = 0 To NStages

                    If IsActive(k) Then
                        'If So, we want to update capacities and  and if seismic than we also want to update stress check.
                        'So first apply FSs

                        If Wall_Active(k) Then

                            ' The factor resets to 1 and Seisfactor to True at every stage. A
                            ' stage UseWallFS flag sets the factor, and the user code case
                            ' overrides it when its own flag is set.
                            WallCapacityFS = 1.0#
                            Seisfactor = True
                            If MyExcavation.Walls(0).Stages(k).UseWallFS Then
                                Seisfactor = False
                                WallCapacityFS = MyExcavation.Walls(0).Stages(k).FS_STR_Wall
                            End If
                            MyExcavation.Return_TempUserCode(k, CurrentStage, ResultsStage)
                            'If the variable is true it means we should use the ResultsStage user code coefficients
                            If ResultsStage.Cases(0).UseWallFS Then
                                Seisfactor = False
                                WallCapacityFS = ResultsStage.Cases(0).F_Wall
                            End If

                            ' The Find_iExc result for the stage is stored in RES.bb(k).
                            W1Condition.RES.bb(k) = Find_iExc(W1Condition, MyExcavation.Walls(WallIndex).Stages(k))

                            ' Mcode carries the stage's AxialForce column and is reused and
                            ' overwritten for each stage.
                            For j = 0 To Elmax
                                Mcode(j) = AxialForce(j, k)
                            Next

                            'WallSection is Necessary Here
                            CopyWallSection(Wall(WallProperty(k)), CurrentWallSection, True, True, True)
                            ' The stage's wall section is copied into CurrentWallSection and given
                            ' the project materials before the capacity updates read it.
                            PassWallMat(CurrentWallSection, MySeismicData.Steel, MySeismicData.Concrete, MySeismicData.RebarSteel, MySeismicData.SupplementaryMaterials)

                            'Main update routines ------------------------------------------------------------------------------------------------
                            CopyToWallResults(W1Condition, k)
                            ' Spacing is taken from the section's S, the same value
                            ' PassParatieResults uses to scale moments and shears.
                            W1Condition.Spacing = CurrentWallSection.S
                            Dim WResults As New WallDesign.PlateSupportData
                            WResults.SetFromWallType(W1Condition.RES, MyExcavation.Supports2, WallIndex, k, MyExcavation.Walls(WallIndex).Stages(k), CurrentWallSection)

                            ' The moment update runs before the shear update, and both use the
                            ' same section, Mcode, factor and Seisfactor.
                            Update_WallCapacity_M(W1Condition.RES, Mcode, k, MyExcavation.Geometry, MyExcavation.Walls(WallIndex).MyWall, MyExcavation.Walls(WallIndex).Stages(k), MyExcavation, MySeismicData.Concrete, MySeismicData.RebarSteel, Seisfactor, WallCapacityFS, CurrentWallSection, True, MySeismicData, WResults, WallIndex)

                            Update_WallCapacity_V(CurrentWallSection, Mcode, k, MyExcavation, WallIndex, Seisfactor, WallCapacityFS, MyExcavation.ConcCodeIndex, W1Condition.RES, True, MySeismicData, W1Condition)

                        End If
                    End If

                Next

                ' Results are copied back for every active stage after the loop, so inactive
                ' stages keep their earlier capacity values.
                For k = 0 To NStages
                    If Wall_Active(k) Then CopyWallCapToElement(W1Condition, k)
                Next
            End If

        End Sub


        ''' <summary>
        ''' Sizes every result array of the solver to rows from Elevations by stages from IsActive,
        ''' discarding any earlier contents. It then seeds the solver with this element's top,
        ''' length, active flags and elevations. It must run before CopyToWallResults or
        ''' CopyWallCapToElement index into those arrays.
        ''' </summary>
        Public Sub CopyToWall(ByRef C As WallAnalysis.WallSolver)

            Dim kWallLast, ElemLast, dumk, k As Integer
            kWallLast = IsActive.GetUpperBound(0)
            ElemLast = Elevations.GetUpperBound(0)

            ReDim C.RES.bc(kWallLast)
            ReDim C.RES.bb(kWallLast)
            ReDim C.RES.Pressure(ElemLast, kWallLast)

            ReDim C.StressBb(ElemLast, kWallLast)
            ReDim C.StressBc(ElemLast, kWallLast)
            ReDim C.StressBd(ElemLast, kWallLast)
            ReDim C.StressBe(ElemLast, kWallLast)

            ReDim C.NodeForceBf(kWallLast)
            ReDim C.NodeForceBg(kWallLast)
            ReDim C.RES.ElementLengths(ElemLast)
            ReDim C.RES.Moment(ElemLast, kWallLast)
            ReDim C.RES.Displacement(ElemLast, kWallLast)
            ReDim C.RES.ShearI(ElemLast, kWallLast)
            ReDim C.RES.ShearJ(ElemLast, kWallLast)

            ReDim C.RES.Strain(ElemLast, kWallLast)
            ReDim C.RES.Curvature(ElemLast, kWallLast)
            ReDim C.RES.CapacityPositive(ElemLast, kWallLast)
            ReDim C.RES.CapacityNegative(ElemLast, kWallLast)
            ReDim C.RES.ReserveRatioPositive(ElemLast, kWallLast)
            ReDim C.RES.ReserveRatioNegative(ElemLast, kWallLast)
            ReDim C.RES.StressCheck(ElemLast, kWallLast)
            ReDim C.RES.StressCheckV(ElemLast, kWallLast)
            ReDim C.RES.StressCheckM(ElemLast, kWallLast)
            ReDim C.RES.SlabIndex(ElemLast)
            ReDim C.RES.Excluded(ElemLast, kWallLast)
            ReDim C.RES.MyXML(ElemLast, kWallLast)
            ReDim C.ActiveFlags(kWallLast)

            C.RES.Top = Top
            ' L is Top minus Bottom; for example, Top 10 and Bottom -5 give 15.
            C.RES.L = Top - Bottom

            For dumk = 0 To kWallLast
                C.ActiveFlags(dumk) = IsActive(dumk)
            Next
            ' ElementLengths receives the elevation values themselves, and CopyWallCapToElement
            ' uses its bound as the row count.
            For k = 0 To ElemLast
                C.RES.ElementLengths(k) = Elevations(k)
            Next
            ' Each row and stage gets its own new FractionBuilder, so no cell shares an instance.
            For dumk = 0 To kWallLast
                For k = 0 To ElemLast
                    C.RES.MyXML(k, dumk) = New FormulaFormatting.FractionBuilder()
                Next
            Next

        End Sub
        ''' <summary>
        ''' Copies stage k's axial force, I-end moment and both shears into the solver rows; MomentJ
        ''' is not passed.
        ''' </summary>
        Public Sub CopyToWallResults(ByRef C As WallAnalysis.WallSolver, ByRef k As Integer)
            Dim j As Integer

            For j = 0 To Elevations.GetUpperBound(0)
                C.RES.Pressure(j, k) = AxialForce(j, k)
                C.RES.Moment(j, k) = MomentI(j, k)
                C.RES.ShearI(j, k) = ShearI(j, k)
                C.RES.ShearJ(j, k) = ShearJ(j, k)
            Next
        End Sub
        ''' <summary>
        ''' Writes the solver's results for stage k back to this element. CapacityPositive goes to
        ''' ModulusTop and CapacityNegative to StiffnessMatrix. The reserve ratios go to
        ''' ElasticModulusMajor and Compliance, along with the three stress checks. Draw_MomentRatio
        ''' divides moments by ModulusTop and StiffnessMatrix, so it depends on this mapping.
        ''' </summary>
        Public Sub CopyWallCapToElement(ByRef C As WallAnalysis.WallSolver, ByRef k As Integer)
            Dim j As Integer

            For j = 0 To C.RES.ElementLengths.GetUpperBound(0)
                ModulusTop(j, k) = C.RES.CapacityPositive(j, k)
                StiffnessMatrix(j, k) = C.RES.CapacityNegative(j, k)
                ElasticModulusMajor(j, k) = C.RES.ReserveRatioPositive(j, k)
                Compliance(j, k) = C.RES.ReserveRatioNegative(j, k)
                StressCheck(j, k) = C.RES.StressCheck(j, k)
                StressCheckM(j, k) = C.RES.StressCheckM(j, k)
                StressCheckV(j, k) = C.RES.StressCheckV(j, k)
            Next
        End Sub
        ''' <summary>
        ''' A shear-side subset of CopyWallCapToElement: only the reserve ratios and StressCheckV
        ''' are written back for stage k.
        ''' </summary>
        Public Sub CopyWallCapToElementShearOnly(ByRef C As WallAnalysis.WallSolver, ByRef k As Integer)

            For j As Integer = 0 To C.RES.ElementLengths.GetUpperBound(0)

                ElasticModulusMajor(j, k) = C.RES.ReserveRatioPositive(j, k)
                Compliance(j, k) = C.RES.ReserveRatioNegative(j, k)
                StressCheckV(j, k) = C.RES.StressCheckV(j, k)

            Next
        End Sub
        ''' <summary>
        ''' Divides both moment capacity arrays of stage kWALL by FS over the rows of MomentI.
        ''' Example: 300 with FS 1.5 becomes 200. A second call divides again, and FS 0 gives
        ''' infinity or NaN in Double arithmetic.
        ''' </summary>
        Public Sub Mcap_DIVIDE(kWALL As Integer, FS As Double)
            Dim k As Integer

            For k = 0 To MomentI.GetUpperBound(0)
                ModulusTop(k, kWALL) = ModulusTop(k, kWALL) / FS
                StiffnessMatrix(k, kWALL) = StiffnessMatrix(k, kWALL) / FS
            Next
        End Sub
        ''' <summary>
        ''' Applies the same division to ElasticModulusMajor and Compliance over the rows of ShearI.
        ''' </summary>
        Public Sub Vcap_DIVIDE(kWALL As Integer, FS As Double)
            Dim k As Integer

            For k = 0 To ShearI.GetUpperBound(0)
                ElasticModulusMajor(k, kWALL) = ElasticModulusMajor(k, kWALL) / FS
                Compliance(k, kWALL) = Compliance(k, kWALL) / FS
            Next
        End Sub
    End Class

End Module
