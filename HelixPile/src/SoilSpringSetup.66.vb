Imports TopoMarkMapProjections

Partial Module SoilSpringSetup

    ''' <summary>
    ''' Sets each line load's WallIndex from its X position. With no walls every load gets 0. When
    ''' GetNumberOfWalls returns 1 and OnTheWall is True, loads not flagged IsOnWall are sorted
    ''' against Walls(0) and Walls(1). In every other case the indexes are left unchanged. Example:
    ''' wall 0 at X=2 with width 0.5, and wall 1 at X=10 with width 0.5. A load at X=1 gets 0, X=5
    ''' gets -1, X=11 gets 1, and X=2.3 keeps its old index.
    ''' </summary>
    Public Sub LineLoad_WallIndexes(ByRef Ne As List(Of LineLoads.LineLoad), ByRef u As SummaryTableBuilder.DesignSection, ByVal OnTheWall As Boolean)

        ' An empty list returns before the walls are read.
        If Ne.Count = 0 Then Exit Sub
        Dim i As Integer, c As Integer
        Dim NoW As Integer = u.GetNumberOfWalls

        ' Any exception is swallowed, so loads handled before the failure keep their new index and
        ' the rest keep their old one.
        Try
            c = Ne.Count - 1
            If NoW = 0 Then
                For i = 0 To c
                    Ne(i).WallIndex = 0
                Next
            ElseIf NoW = 1 And OnTheWall Then
                For i = 0 To c
                    ' Loads flagged IsOnWall are skipped and keep whatever index they already had.
                    If Ne(i).IsOnWall = False Then
                        If Ne(i).XPosition <= u.Walls(0).MyWall.X Then
                            Ne(i).WallIndex = 0
                        ElseIf Ne(i).XPosition > u.Walls(0).MyWall.X + u.Walls(0).MyWall.WallWidth() And Ne(i).XPosition <= u.Walls(1).MyWall.X = True Then
                            Ne(i).WallIndex = -1
                        ElseIf (Ne(i).XPosition >= u.Walls(1).MyWall.X + u.Walls(1).MyWall.WallWidth()) = True And (Ne(i).XPosition >= u.Walls(1).MyWall.X + u.Walls(1).MyWall.WallWidth()) = True Then
                            Ne(i).WallIndex = 1
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Normalizes the MultCode list of wall 0, stage 0, and then gives every other stage of every
    ''' wall a list made by CloneList from it. The normalizing rules are: no entry stays IsIncluded,
    ''' code indexes are clamped, and at least one entry is enabled.
    ''' </summary>
    Public Sub PassZeroStageMultipleCodeSettingsToAllStages(ByRef U_Ult As SummaryTableBuilder.DesignSection)

        Dim SNo As Integer
        Dim NS As Integer = U_Ult.GetNumberOfStages
        Try
            Dim MAX_NoC As Integer = SoilCodeDefaults.ColumnList.Count - 1
            Dim DoneZeroStage As Boolean

            ' Clamps each CodeIndex to the last index of ColumnList. Example: with 5 columns,
            ' MAX_NoC is 4 and a CodeIndex of 7 becomes 4. The loop also records whether any entry
            ' is enabled.
            For Each M As StageListHelpers.SoilCodeEntry In U_Ult.Walls(0).Stages(0).MultCode
                M.IsIncluded = False
                If M.Enabled Then DoneZeroStage = True
                M.CodeIndex = Math.Min(M.CodeIndex, MAX_NoC)
            Next

            ' Makes sure the source list has an enabled entry. It enables the first entry, or adds
            ' one with CodeIndex 0 when the list is empty.
            If DoneZeroStage = False Then
                If U_Ult.Walls(0).Stages(0).MultCode.Count > 0 Then
                    U_Ult.Walls(0).Stages(0).MultCode(0).Enabled = True
                Else
                    U_Ult.Walls(0).Stages(0).MultCode.Add(New StageListHelpers.SoilCodeEntry With {.Enabled = True, .CodeIndex = 0})
                End If
            End If

            ' Copying happens only when GetNumberOfStages is at least 1. Both loops below run up
            ' to their counts inclusively.
            If NS >= 1 Then
                For MyWall As Integer = 0 To U_Ult.GetNumberOfWalls

                    ' Wall 0 starts at stage 1, so its stage 0 list, the source for CloneList, is
                    ' never cleared before it is cloned.
                    For SNo = If(MyWall = 0, 1, 0) To NS
                        U_Ult.Walls(MyWall).Stages(SNo).MultCode.Clear()
                        U_Ult.Walls(MyWall).Stages(SNo).MultCode = StageListHelpers.SoilCodeEntry.CloneList(U_Ult.Walls(0).Stages(0).MultCode)
                    Next
                Next
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Builds the surcharge arrays for stage Code in myU. It resets them, then applies line, strip,
    ''' wall, footing, vertical impact, building, uniform, point, vehicle, train and 3D structure
    ''' loads. It can then add seismic, arching and wave or flood contributions into SurchargeK and
    ''' SurchargeL. Almost every step has its own Try with an empty Catch, so a failure skips only
    ''' that step.
    ''' </summary>
    Public Sub Calc_ALL_WallSurcharges(ByVal Code As Integer, ByRef myU As WallAnalysis.WallSolver, ByRef MyS As StageListHelpers.StageSettings,
                                       ByRef MyBoring As BoringHelpers.Boring, ByRef MyInfo As ProjectInfoHelper.ProjectInfo2,
                                       ByRef MyOptions As FlowBoundaryHelpers.AnalysisOptions, ByVal IsCalc_LS As Boolean, ByRef deverr As Boolean,
                                       ByVal CalcWithSeismicReversal As Boolean, ByVal NCC As Integer, ByRef iWall As Integer,
                                       ByRef SI As List(Of EarthPressure.SoilLayer2),
                                       ByRef U_Ult As SummaryTableBuilder.DesignSection, ByVal MC As SoilCodeDefaults.SoilCodeSet,
                                       ByRef GWT_Exists As Boolean, ByRef GWT_Elevation As Double,
                                       ByVal IsOriginalSignConventionTaken As Boolean,
                                       ByRef MyName As String, ByRef WMS As Integer,
                                       ByVal IsStripLoad As Boolean, ByRef IsStripReversed As Boolean,
                                       ByVal IsSeismic As Boolean, ByRef IsContinuing As Boolean,
                                       ByRef ReverseSeismic As Boolean, ByRef FailurePlane_Exists As Boolean,
                                       ByRef SeismicData_CALCULATED As Boolean, ByRef ERR_MSG As String,
                                       ByRef LF As FormulaFormatting.FractionBuilder, ByRef CalcVerticalImpact As Boolean,
                                       ByRef AddArchingToTotal As Boolean, ByRef WrittenSurcharges As Integer,
                                       ByRef MyWall As WallAnalysis.RetainingWall, ByRef CurrentWall As WallDesign.Wall,
                                       ByRef DEV As FileUtilities.LogFile, ByRef S3D As CountryLookup.ProjectModel,
                                       ByRef HasWater As Boolean, ByRef ApplyWaterLoads As Boolean)

        Dim WD As Integer
        Dim iC As Integer
        Dim UB As Integer
        Dim Do_zerostage As Boolean = False
        Dim Do_reset As Boolean = True

        ' Do_zerostage gates the line surcharge step. Together with Do_reset it also gates the
        ' wall surcharge step.
        If U_Ult.LineLoads.Count > 0 Then Do_zerostage = True
        Try
            ' If reading Surcharges.Count throws, WD keeps its default of 0, so Do_reset stays
            ' True.
            WD = U_Ult.Surcharges.Count - 1
        Catch ex As Exception

        End Try

        ' With no surcharges (Count 0 gives WD = -1), the strip step is skipped.
        If WD < 0 Then Do_reset = False

        Try
            ' The reset runs first. The seismic, arching and water steps later in this method add
            ' onto the arrays with +=.
            Reset_Surcharges(Code, myU)
        Catch ex As Exception
        End Try

        Try
            If Do_zerostage Then
                Calculate_LineSurcharges(Code, myU, MyS, iWall, U_Ult, MC, WMS, MyName,
                        NCC, GWT_Exists, GWT_Elevation, MyS.UseElasticityRigidityEquations, LF, WrittenSurcharges, MyBoring, SI,
                        MyWall, CurrentWall, DEV, S3D)
            End If
        Catch ex As Exception
        End Try

        Try
            ' Strip surcharges need existing surcharges and no failure plane.
            If Do_reset And FailurePlane_Exists = False Then
                Call Calculate_StripSurcharges(Code, myU, MyS, iWall, U_Ult, MC, WMS, MyName,
                                               NCC, GWT_Exists, GWT_Elevation, IsStripLoad, IsStripReversed, MyS.UseElasticityRigidityEquations, True, LF, WrittenSurcharges, MyBoring, SI,
                                               MyWall, DEV, S3D)
            End If
        Catch ex As Exception
        End Try

        If IsCalc_LS Then

            Try

                ' Wall surcharges run when there are line loads or surcharges or both. They are
                ' skipped only when both are absent.
                If Not (Do_zerostage = False And Do_reset = False) Then

                    Calculate_WallSurcharges(Code, myU, MyS, iWall, U_Ult, MC, WMS, MyName, NCC, GWT_Exists, GWT_Elevation, True, LF, DEV)

                End If

            Catch ex As Exception
            End Try

        End If

        Try

            If S3D.Footings.Count > 0 Then
                FootingPileAnalysis.PileGroupLoadCalculator.Calculate_FootingStressesOnWall(S3D.Footings, myU, MyS, Code, U_Ult, MC, WMS, MyName, NCC, GWT_Exists, GWT_Elevation, iWall, SI, MyWall, True, DEV, S3D, True)
            End If

        Catch ex As Exception
        End Try

        Try
            If U_Ult.GetNumberOfWalls > 0 Then
                MseCalculator.CalculateVerticalImpactStresses(myU, MyS, Code, U_Ult, MC, WMS, MyName, NCC, GWT_Exists, GWT_Elevation, iWall, SI, MyWall, MyBoring, U_Ult.PileCount, False, DEV, S3D)
            End If
        Catch ex As Exception
        End Try

        Dim BuildingLoadFactor As Double

        Try

            ' Each active foundation element gets a load factor first, and that factor is then
            ' passed to the building surcharge calculation.
            For iC = 0 To S3D.FoundationElements.Count - 1

                If S3D.FoundationElements(iC).IsActive(Code) Then
                    WD = myU.SurchargeK.GetUpperBound(0)

                    BuildingLoadFactor = FootingLoadFactors.LoadFactor_Building(Code, S3D.FoundationElements(iC), iC, U_Ult, MyS, MC, WMS, MyName, NCC, GWT_Exists, GWT_Elevation, myU)

                    BuildingModel.Calculate_BuildingSurchargeOnWall(Code, S3D.FoundationElements(iC), S3D.FoundationElements(iC).Foot, myU, MyBoring, MyS, U_Ult, BuildingLoadFactor, MyWall, DEV, S3D)

                    ' The relief load has its own Try, so its failure does not stop the remaining
                    ' foundation elements.
                    Try
                        If S3D.FoundationElements(iC).IncludeReliefLoad Then
                            S3D.FoundationElements(iC).CALC_BuildingReliefLoad(Code, MyWall, MyS, MyBoring, MyOptions, MyInfo.UnitSystem, SI, U_Ult, myU, DEV, S3D)
                        End If
                    Catch ex As Exception
                    End Try

                End If

            Next

        Catch ex As Exception
        End Try

        Try
            For iC = 0 To S3D.UniformSurcharges.Count - 1
                UniformSurchargeTools.UniformSurcharge_PlaceToWall(Code, S3D.UniformSurcharges(iC), MyS, myU, iWall, MyInfo.UnitSystem, MC, WMS, iC, U_Ult, NCC, MyName, GWT_Exists, GWT_Elevation, S3D)
            Next
        Catch ex As Exception
        End Try

        Try
            ' PointLoads and Vehicles are arrays. An empty array has an upper bound of -1, so the
            ' loop body never runs.
            For iC = 0 To S3D.PointLoads.GetUpperBound(0)
                LoadCalculator.PointLoad_PlaceToWall(Code, S3D.PointLoads(iC), MyS, myU, iWall, MyInfo.UnitSystem, MC, WMS, U_Ult, NCC, MyName, iC, GWT_Exists, GWT_Elevation, S3D)
            Next
        Catch ex As Exception
        End Try

        Try
            For iC = 0 To S3D.Vehicles.GetUpperBound(0)
                LoadCalculator.Vehicle_PlaceQxToWall(Code, S3D.Vehicles(iC), MyS, myU, iWall, MyInfo.UnitSystem, MC, WMS, U_Ult, NCC, MyName, iC, GWT_Exists, GWT_Elevation, S3D)
            Next
        Catch ex As Exception
        End Try

        Try

            TrainTrackLoadModule.TrainLoadCalculator.CalculateTrainTrackLoads(U_Ult.Trains, Code, myU, MyS, iWall, U_Ult, MC, WMS, MyName, NCC, GWT_Exists, GWT_Elevation, True, MyS.MyXML, MyBoring, SI, MyWall, CurrentWall, DEV, S3D)

        Catch ex As Exception

        End Try

        Try
            ' This reads the shared CountryLookup.Project3D structures rather than S3D, but S3D is
            ' still passed to the calculation.
            If CountryLookup.Project3D.ExtrudedStructures IsNot Nothing Then
                If CountryLookup.Project3D.ExtrudedStructures.Count <> 0 Then
                    If DEV IsNot Nothing Then DEV.WriteMSG("   |- Calculating (3D) loads on the cross Section ()")
                    BuildingDamageAnalysis.Building.CalculateLoadsOnSection(Code, CountryLookup.Project3D.ExtrudedStructures, MyS, myU, iWall, MC, WMS, U_Ult, NCC, MyName, False, BinaryResources.GetDouble(9), SI, DEV, S3D)
                End If
            End If
        Catch ex As Exception
            ' Of all the Catch blocks in this method, only this one logs a message, and only when
            ' a log is supplied.
            If DEV IsNot Nothing Then DEV.WriteMSG("Error: ()")
        End Try

        ' Seismic pressures are computed only when both deverr and MyS.EQ_Use are True.
        If deverr AndAlso MyS.EQ_Use Then

            ' With a right wall, FootingIndex 1 skips the seismic step for wall 1 and FootingIndex
            ' 2 skips it for wall 0. The jump lands at I22, so the arching and water steps still
            ' run.
            If U_Ult.UseRightWall Then
                Select Case U_Ult.FootingIndex
                    Case 1
                        If iWall = 1 Then GoTo I22
                    Case 2
                        If iWall = 0 Then GoTo I22
                End Select
            End If

            ' Without reversal, False is passed for both the sign convention flag and the reverse
            ' flag. With reversal, the caller's values are passed.
            If CalcWithSeismicReversal = False Then
                SeismicCalculations.EquilibriumSolver.Calculate_Seismic_Pres(Code, NCC, myU, MyS, U_Ult.Walls(iWall).GroundWater, MyInfo, MyBoring, MC, False, MyName, IsSeismic, False, U_Ult, iWall, SeismicData_CALCULATED, SI, ERR_MSG, False, LF, DEV, S3D)
            Else
                SeismicCalculations.EquilibriumSolver.Calculate_Seismic_Pres(Code, NCC, myU, MyS, U_Ult.Walls(iWall).GroundWater, MyInfo, MyBoring, MC, IsOriginalSignConventionTaken, MyName, IsSeismic, ReverseSeismic, U_Ult, iWall, SeismicData_CALCULATED, SI, ERR_MSG, False, LF, DEV, S3D)
            End If

            ' The two upper bounds are compared and WD takes the smaller one, so both arrays stay
            ' in range. Example: with bounds 50 and 60, WD becomes 50.
            UB = myU.EarthquakeAc.GetUpperBound(0)
            WD = myU.SurchargeK.GetUpperBound(0)
            If UB <> WD Then WD = Math.Min(WD, UB)

            ' Seismic increments are added to the surcharges only when IsContinuing is True. The
            ' loop also stops at NodeCount, so with NodeCount 40 it covers indexes 0 to 40.
            If IsContinuing Then
                For iC = 0 To Math.Min(myU.NodeCount, WD)
                    myU.SurchargeK(iC, Code) += myU.EarthquakeAc(iC, Code)
                    myU.SurchargeL(iC, Code) += myU.EarthquakeAd(iC, Code)
                Next
            End If

        End If
I22:

        ' Qf and Qr are declared with upper bound UB, giving one slot per elevation in RES.EL, and
        ' GenerateArchingPressures fills them.
        If CalcVerticalImpact Then

            UB = myU.RES.EL.GetUpperBound(0)

            Dim Qf(UB) As Double
            Dim Qr(UB) As Double

            MyS.FactorSet.GenerateArchingPressures(myU, Code, U_Ult, iWall, Qf, Qr, NCC)

            ' Arching pressures always go into EarthquakeM and EarthquakeN. They reach SurchargeK
            ' and SurchargeL only when AddArchingToTotal is True.
            For iC = 0 To myU.RES.EL.GetUpperBound(0)
                myU.EarthquakeM(iC, Code) += Qf(iC)
                myU.EarthquakeN(iC, Code) += Qr(iC)
            Next

            If AddArchingToTotal Then

                For iC = 0 To myU.RES.EL.GetUpperBound(0)
                    myU.SurchargeK(iC, Code) += Qf(iC)
                    myU.SurchargeL(iC, Code) += Qr(iC)
                Next

            End If

        End If

        If HasWater Then

            ' IS_EQ becomes True only when a wave or flood calculation has actually run for this
            ' stage.
            Dim IS_EQ As Boolean = False

            If MyS.WaveSettings.DesignMethod > 0 Then
                MyS.WaveSettings.CalculateWavePressures(Code, U_Ult, iWall, MyS.MyXML, myU, S3D, True, MC, GWT_Exists, GWT_Elevation)
                IS_EQ = True
            End If

            If U_Ult.Walls(iWall).Stages(Code).FloodSettings.CalculationMode > 0 Then
                DebrisLoadModule.Context.CalculateFloodPressuresOnWallSide(U_Ult, Code, iWall,
                                                                          myU, MC.Cases(0), S3D.Walls, GWT_Exists, GWT_Elevation,
                                                                          True, True, MyS.MyXML)
                IS_EQ = True
            End If

            ' Both loops add the same differences to SurchargeK and SurchargeL at every elevation
            ' index: WaveLoad minus LoadZ, then WaveAa minus SeismicAb.
            If ApplyWaterLoads And IS_EQ Then
                For iC = 0 To myU.RES.EL.GetUpperBound(0)
                    myU.SurchargeK(iC, Code) += myU.WaveLoad(iC, Code) - myU.LoadZ(iC, Code)
                    myU.SurchargeL(iC, Code) += myU.WaveLoad(iC, Code) - myU.LoadZ(iC, Code)
                Next

                For iC = 0 To myU.RES.EL.GetUpperBound(0)
                    myU.SurchargeK(iC, Code) += (myU.WaveAa(iC, Code) - myU.SeismicAb(iC, Code))
                    myU.SurchargeL(iC, Code) += (myU.WaveAa(iC, Code) - myU.SeismicAb(iC, Code))
                Next
            End If

        End If

    End Sub

    ''' <summary>
    ''' For each line load on the given wall, flagged IsOnWall and active in StageNo, this adds
    ''' PzLoads times Spacing to RES.Pressure at every node from 0 to NodeCount whose elevation is
    ''' at or below the load's Z. Example: Pz 10 with Spacing 2 adds 20 to each such node. Several
    ''' loads accumulate.
    ''' </summary>
    Public Sub PAXIAL_VerticalLineLoads(ByRef NE As List(Of LineLoads.LineLoad), ByRef myU As WallAnalysis.WallSolver, ByRef WallIndex As Integer, ByRef StageNo As Integer)

        If NE.Count = 0 Then Exit Sub

        Dim iE As Integer
        Dim iX As Integer

        Try
            For iE = 0 To NE.Count - 1
                If NE(iE).WallIndex = WallIndex And NE(iE).IsOnWall And NE(iE).IsActive(StageNo) Then
                    For iX = 0 To myU.NodeCount
                        If myU.RES.EL(iX) <= NE(iE).ZPositions(StageNo) Then myU.RES.Pressure(iX, StageNo) += (NE(iE).PzLoads(StageNo) * myU.Spacing)

                    Next
                End If
            Next

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Adds vertical pressure from each active on-wall surcharge of the given wall to RES.Pressure
    ''' for StageNo.
    ''' </summary>
    Public Sub PAXIAL_VerticalSurcharge(ByRef CA As List(Of SurchargeCalculations.Surcharge), ByRef StageNo As Integer, ByRef myU As WallAnalysis.WallSolver, ByRef WallIndex As Integer)
        Dim iX As Integer
        Dim i2 As Integer
        Dim Z1 As Double
        Dim Z2 As Double
        Dim QS1 As Double
        Dim QS2 As Double
        Dim Sic As Double

        If CA.Count = 0 Then Exit Sub

        Try

            For i2 = 0 To CA.Count - 1

                If CA(i2).WallIndex = WallIndex And CA(i2).IsOnWall And CA(i2).IsActive(StageNo) Then

                    ' Z1 is the higher and Z2 the lower of the surcharge's two Z values.
                    Z1 = Math.Max(CA(i2).GetZ(1, StageNo), CA(i2).GetZ(0, StageNo))
                    Z2 = Math.Min(CA(i2).GetZ(1, StageNo), CA(i2).GetZ(0, StageNo))

                    ' QS1 is the spacing-scaled value at the higher end and QS2 the value at the
                    ' lower end, whichever of points 0 and 1 that is. Sic is their difference
                    ' divided by Z2 - Z1.
                    If CA(i2).GetZ(1, StageNo) > CA(i2).GetZ(0, StageNo) Then

                        QS1 = CA(i2).GetStageZ(1, StageNo) * myU.Spacing
                        QS2 = CA(i2).GetStageZ(0, StageNo) * myU.Spacing
                        Sic = (QS2 - QS1) / (Z2 - Z1)

                    ElseIf CA(i2).GetZ(1, StageNo) < CA(i2).GetZ(0, StageNo) Then
                        QS1 = CA(i2).GetStageZ(0, StageNo) * myU.Spacing
                        QS2 = CA(i2).GetStageZ(1, StageNo) * myU.Spacing
                        Sic = (QS2 - QS1) / (Z2 - Z1)
                    End If

                    ' When both Z values are equal, Sic is not set and the surcharge adds nothing.
                    If Z2 <> Z1 Then
                        ' The loop starts at node 1. A node in [Z2, Z1) gets a term scaled by the
                        ' element length EL(iX+1) - EL(iX). A node below Z2 gets QS2, and a node
                        ' at or above Z1 gets nothing.
                        For iX = 1 To myU.NodeCount
                            If myU.RES.EL(iX) < Z1 And myU.RES.EL(iX) >= Z2 = True Then
                                myU.RES.Pressure(iX, StageNo) += (myU.RES.EL(iX + 1) - myU.RES.EL(iX)) * (BinaryResources.GetDouble(11) * QS1 + Sic * (Z1 - myU.RES.EL(iX))) / BinaryResources.GetDouble(11)
                            ElseIf myU.RES.EL(iX) < Z2 Then
                                myU.RES.Pressure(iX, StageNo) += QS2
                            End If
                        Next

                    End If

                End If

            Next
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Sums the stage-NoC values of active surface field surcharges whose X range contains X. Each
    ''' value is found by Find_VALinBetweenX between the two end values. The range runs from GetX(1)
    ''' to GetX(0), both inclusive, so a surcharge with GetX(1) greater than GetX(0) never matches.
    ''' </summary>
    Public Function QfieldSuchargesAtX(ByRef NoC As Integer, ByRef X As Double, ByRef SI As List(Of SurchargeCalculations.Surcharge)) As Double

        ' An empty list returns the same resource value that the sum starts from.
        If SI.Count = 0 Then Return BinaryResources.GetDouble(8)
        Dim i1 As Integer
        Dim Out1 As Double = BinaryResources.GetDouble(8)
        Dim OutVij As Double

        ' An exception returns the sum collected so far.
        Try

            For i1 = 0 To SI.Count - 1

                If SI(i1).IsActive(NoC) AndAlso (SI(i1).IsSurface And SI(i1).IsFieldSurcharge) AndAlso Not (X < SI(i1).GetX(1) Or X > SI(i1).GetX(0)) Then

                    OutVij = GeometryHelpers.Find_VALinBetweenX(X, SI(i1).GetX(1), SI(i1).GetStageZ(1, NoC), SI(i1).GetX(0), SI(i1).GetStageZ(0, NoC))

                    Out1 += OutVij

                End If

            Next

        Catch ex As Exception

        End Try

        Return Out1
    End Function

    ''' <summary>
    ''' Spreads a load that varies between Qy1 at elevation Yic1 and Qy2 at elevation Yic2, scaled
    ''' by f1, over the nodes between them in SurchargeK and SurchargeL for stage Code. A negative
    ''' index from Find_iAtEL is treated as not found.
    ''' </summary>
    Public Sub PlaceWallLoadOnWallSurcharge(ByRef Code As Integer, ByRef myU As WallAnalysis.WallSolver, ByRef Qy1 As Double, ByRef Yic1 As Double, ByRef Qy2 As Double, ByRef Yic2 As Double, ByRef f1 As Double)

        Dim iy1 As Integer, iy2 As Integer, i1 As Integer
        Dim Sic As Double
        Dim Q1 As Double = Qy2
        iy1 = WallDesign.Find_iAtEL(myU, Yic1)
        iy2 = WallDesign.Find_iAtEL(myU, Yic2)

        ' When Yic2 lies below the last elevation but Yic1 is found, the end value is cut back to
        ' the last node. Example: Yic1 10, Yic2 0, last EL 4 and Qy2 20 give Q1 = 20*6/10 = 12 and
        ' iy2 = last index.
        If iy2 < 0 And iy1 < 0 = False Then

            Dim iLast As Integer = myU.RES.EL.GetUpperBound(0)
            If Yic2 < myU.RES.EL(iLast) Then

                Q1 = Qy2 * (Yic1 - myU.RES.EL(iLast)) / (Yic1 - Yic2)
                iy2 = iLast
            End If
        End If

        If iy1 <> -1 And iy2 <> -1 Then

            ' A load that falls on a single node is spread to the next node, and the swap below
            ' keeps iy1 at or below iy2.
            If iy1 = iy2 Then iy2 = iy1 + 1

            If iy1 > iy2 Then
                i1 = iy1
                iy1 = iy2
                iy2 = i1
            End If


            If iy1 <> iy2 Then

                ' Sic makes the loop's expression equal f1*Qy1 at iy1 and f1*Q1 at iy2.
                Sic = (Q1 - Qy1) / (myU.RES.EL(iy1) - myU.RES.EL(iy2))

                For i1 = iy1 To iy2

                    myU.SurchargeK(i1, Code) += (f1 * (Qy1 + Sic * (myU.RES.EL(iy1) - myU.RES.EL(i1))))
                    myU.SurchargeL(i1, Code) += (f1 * (Qy1 + Sic * (myU.RES.EL(iy1) - myU.RES.EL(i1))))
                Next
                ' After the loop, the end value is taken back out of SurchargeK at iy1 and out of
                ' SurchargeL at iy2. Each of those two end nodes therefore keeps its share in only
                ' one array.
                myU.SurchargeK(iy1, Code) -= Qy1 * f1

                myU.SurchargeL(iy2, Code) -= Q1 * f1

            End If

        End If

    End Sub

End Module
