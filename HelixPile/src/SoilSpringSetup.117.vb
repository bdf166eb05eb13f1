Partial Module SoilSpringSetup
    ' RetainingWall.DFrictionType as the wall friction check reads it: the kinds WallAnalysis.DFrictionTypes
    ' names (0 to 2), and a displacement-based friction numbered on after them (no file gives its number).
    Private Enum DFriction
        Displacement = 3
    End Enum
    Partial Public Class MseCalculator
        ''' <summary>
        ''' Runs one construction stage s for one wall, working on a clone of SoilLoc. The steps run
        ''' in a fixed order: log a stage label, choose the partial factors, find the driving side,
        ''' and place each kind of external load. It then sets up seepage and spring pressures,
        ''' optionally runs the conventional method, and places total horizontal pressure. Last come
        ''' the basal, circular and toe safety factors and the progress update. Most steps sit in
        ''' their own Try block, so a failing step only loses its own result and the stage still
        ''' ends with wall.IsCalculated = True.
        ''' </summary>
        Public Shared Sub CalculateStage(s As Integer, ByRef Pile As WallAnalysis.WallSolver, ByRef wall As StageListHelpers.StageSettings, ByRef BD As List(Of SoilReinforcement.Support), ByRef W As FlowBoundaryHelpers.AnalysisOptions, ByRef d As BoringHelpers.Boring, ByRef P As ProjectInfoHelper.ProjectInfo2, H As Integer, ByRef Anchor As List(Of EarthPressure.SoilLayer2), SoilLoc As SoilCodeDefaults.SoilCodeSet, ByRef B As SummaryTableBuilder.DesignSection, ByRef TextBox As TextBox, ByRef WallRowHeight As Integer, ByRef WallGridPattern As Integer, ByRef tbStage As TextBox, ByRef ProgressBar As ProgressBar, ByRef WallNo As Integer, ByRef waveapp As Boolean, ByRef V As HelixPile.FormMainNew, ByRef NoGUI As Boolean, ByRef E As Integer, ByRef RetWall As WallAnalysis.RetainingWall, ByRef NewWall As WallDesign.Wall, ByRef xmlSpecial As FileUtilities.LogFile, ByRef Wall_XML As CountryLookup.ProjectModel)

            'E' this means what to do with the excavation 'H' [either left or right]
            'S' this means what to do with the support 'H' [either left or right]
            Dim i As Integer
            Dim msgSpecial As String
            ' Side code returned by DrivingSide; it stays 0 if that call throws, and 0 is then
            ' stored in wall.DR_Side.
            Dim DriveSide As Integer
            ' Case index handed to every load-placing routine; only assigned (0) in the
            ' multiple-code branch, so it is 0 in every path.
            Dim haveEQcase As Integer
            Dim st1 As String
            ' Stays False unless a soil code is chosen at wall or stage level, and then gates both
            ' the global-multiplier adjustment and the XML soil code record.
            Dim UseSoilFactors As Boolean
            ' Passed to both basal stability calculations.
            Dim haveEQ As Double
            ' Filled by HasBASALFS_Equation_Circular and copied into wall.FS_CircularSlope only
            ' when the basal FS was computed.
            Dim dxin As Double
            ' Target of CopySoilCode before the circular slip calculation, so changes made for
            ' that calculation do not touch ActiveSoilCodeCase_Temp.
            Dim CircularSoilCode As SoilCodeDefaults.SoilCodeSet
            Dim txt As String = ""
            ' Passed empty to the basal and circular calculations.
            Dim SoilCodeCollectionName As String = ""
            'SoilLoc shows that which side of the wall we are calculating
            Dim ActiveSoilCodeCase_Temp As New SoilCodeDefaults.SoilCodeSet

            'Make copy
            ActiveSoilCodeCase_Temp = SoilLoc.Clone

            ' Local copies of the seven partial factors; whichever branch below applies fills
            ' them, and they are then written back into Cases(0) of the working copy.
            Dim Load_Eqarth As Double
            Dim Load_Resist As Double
            Dim SF_pf As Double
            Dim SF_Lp As Double
            Dim SF_EQ As Double
            Dim SF_LPfavor As Double
            Dim SF_LV As Double
            Dim d2 As Boolean

            'Reset Soilcode fieldr suitable for excavation
            If Not xmlSpecial Is Nothing Then
                xmlSpecial.WriteMSG("2.a Define Active Soilcode and Excavation Height")
            End If

            If Not xmlSpecial Is Nothing Then
                xmlSpecial.WriteMSG("2.a Define Active Soilcode and Excavation Height")
            End If

            ' Builds the stage label; the empty Catch means a failure here only skips the XML
            ' note, the log line and the textbox update.
            Try

                ' With one wall the label starts with "E"; with a right wall the prefix depends on
                ' H, e.g. H = 0 and s = 2 on wall "A" gives "S2 Calculate stage A".
                If B.UseRightWall = False Then

                    msgSpecial = "E" & s & " Calculate stage " & wall.Name

                Else

                    If H = 0 Then

                        msgSpecial = "S" & s & " Calculate stage " & wall.Name

                    ElseIf H = 1 Then

                        msgSpecial = "W" & s & " Calculate stage " & wall.Name

                    Else

                        ' Any H of 2 or more gets a numbered label, e.g. H = 3, s = 2 gives "Wall#
                        ' 3, Edit stage 2 Calculate stage A".
                        msgSpecial = "Wall# " & H & ", Edit stage " & s & " Calculate stage " & wall.Name

                    End If

                End If

                wall.MyXML.Add_SimpleText(msgSpecial)
                ' The colon is appended after the XML record, so only the log line and textbox
                ' carry it.
                msgSpecial = msgSpecial & " :"
                If Not xmlSpecial Is Nothing Then

                    xmlSpecial.WriteMSG("IC155 " & msgSpecial)

                End If

                'Update Textbox
                UnitConversions.Update_TXTbox(tbStage, msgSpecial)
            Catch ex As Exception
            End Try

            'Reset
            Load_Eqarth = 0
            ' All factors start at 0, so when neither branch below applies, zeros are written into
            ' Cases(0) and UseSoilFactors stays False.
            Load_Resist = 0
            SF_pf = 0
            SF_Lp = 0
            SF_EQ = 0
            SF_LPfavor = 0
            SF_LV = 0

            'set soilcode factors to 0
            ActiveSoilCodeCase_Temp.Cases(0).F_HYDgDST = 0

            ' Single wall-level code: factors come from the global SoilCodeDefaults table at the
            ' wall's index and case, and the Factors list is replaced by a CloneList of that
            ' column's list.
            If wall.SoilCode_Use And wall.UseMultipleCodes = False Then

                Load_Eqarth = SoilCodeDefaults.Columns(wall.SoilCode_Index).Cases(wall.SoilCode_Case).F_DriveEarth
                SF_pf = SoilCodeDefaults.Columns(wall.SoilCode_Index).Cases(wall.SoilCode_Case).F_gSTAB
                Load_Resist = SoilCodeDefaults.Columns(wall.SoilCode_Index).Cases(wall.SoilCode_Case).F_RES
                SF_Lp = SoilCodeDefaults.Columns(wall.SoilCode_Index).Cases(wall.SoilCode_Case).F_gDSTAB
                SF_EQ = SoilCodeDefaults.Columns(wall.SoilCode_Index).Cases(wall.SoilCode_Case).F_EQ
                SF_LPfavor = SoilCodeDefaults.Columns(wall.SoilCode_Index).Cases(wall.SoilCode_Case).F_LPfavor
                SF_LV = SoilCodeDefaults.Columns(wall.SoilCode_Index).Cases(wall.SoilCode_Case).F_LVfavor
                ActiveSoilCodeCase_Temp.Factors = SoilCodeDefaults.AdditionalLoad.CloneList(SoilCodeDefaults.Columns(wall.SoilCode_Index).Factors)
                UseSoilFactors = True

            ElseIf wall.UseMultipleCodes = True Then

                ' Multiple codes: the factors are read from the cloned SoilLoc itself, so writing
                ' them back below leaves them unchanged.
                Load_Eqarth = ActiveSoilCodeCase_Temp.Cases(0).F_DriveEarth
                SF_pf = ActiveSoilCodeCase_Temp.Cases(0).F_gSTAB
                SF_Lp = ActiveSoilCodeCase_Temp.Cases(0).F_gDSTAB
                Load_Resist = ActiveSoilCodeCase_Temp.Cases(0).F_RES
                SF_EQ = ActiveSoilCodeCase_Temp.Cases(0).F_EQ
                SF_LPfavor = ActiveSoilCodeCase_Temp.Cases(0).F_LPfavor
                SF_LV = ActiveSoilCodeCase_Temp.Cases(0).F_LVfavor
                haveEQcase = 0

                UseSoilFactors = True

            End If

            ' Every later step reads factors from Cases(0) of the working copy, so this is where
            ' the chosen values take effect.
            ActiveSoilCodeCase_Temp.Cases(0).F_gDSTAB = SF_Lp
            ActiveSoilCodeCase_Temp.Cases(0).F_gSTAB = SF_pf
            ActiveSoilCodeCase_Temp.Cases(0).F_RES = Load_Resist
            ActiveSoilCodeCase_Temp.Cases(0).F_DriveEarth = Load_Eqarth
            ActiveSoilCodeCase_Temp.Cases(0).F_EQ = SF_EQ
            ActiveSoilCodeCase_Temp.Cases(0).F_LPfavor = SF_LPfavor
            ActiveSoilCodeCase_Temp.Cases(0).F_LVfavor = SF_LV

            ' A stage-level code is checked on wall 0's stage s whatever H is; it runs after the
            ' wall-level write-back, so its changes to the copy come last.
            If B.Walls(0).Stages(s).SoilCode_Use And B.Walls(0).Stages(s).UseMultipleCodes = False Then

                UseSoilFactors = True
                B.Return_TempUserCode(s, 0, ActiveSoilCodeCase_Temp)
                wall.MyXML.Add_SimpleText("Param1  Soilcode properties Apply  ")
                ' Records which table column and case the stage uses.
                wall.MyXML.Add_SimpleText(SoilCodeDefaults.Columns(B.Walls(0).Stages(s).SoilCode_Index).Name & " case:" & SoilCodeDefaults.Columns(B.Walls(0).Stages(s).SoilCode_Index).Cases(B.Walls(0).Stages(s).SoilCode_Case).Name)
            End If

            'This applies the soil factors- need to call again if you change the soilcode in case where it has multiple soilcodes
            If UseSoilFactors = True Then

                'Combines user defined factors with obligatory soil factors as they are defined in the local norm
                If ActiveSoilCodeCase_Temp.Cases(0).UseGlobalMultiplierInLEM Then ActiveSoilCodeCase_Temp.Cases(0) = SoilCodeDefaults.AdjustSoilCaseForEffectOfActions(ActiveSoilCodeCase_Temp.Cases(0))

            End If

            Try
                ' Gets the copy after any global-multiplier adjustment. The variable i is still 0
                ' at this point because no loop has run yet.
                DriveSide = DrivingSide(i, Pile, wall, B.Walls(0).Stages(s), B.Water(H, s), d, P.UnitSystem, Anchor, ActiveSoilCodeCase_Temp, B, H, waveapp, RetWall, Wall_XML)
            Catch ex As Exception
            End Try

            'Store result 
            wall.DR_Side = DriveSide

            ' Dumps case 0 of the working copy to the log, whether or not a soil code was chosen.
            If Not xmlSpecial Is Nothing Then xmlSpecial.WriteSoilCodeCaseTable(ActiveSoilCodeCase_Temp, 0)

            ' Only chosen soil codes are added to the wall's XML soil code record, together with
            ' flags for soil reinforcements and their supports.
            If UseSoilFactors = True Then

                'Add this to the final soil code pool that is being used for this wall 
                SoilCodeDefaults.GenerateSoilCode_toXML(ActiveSoilCodeCase_Temp, 0, wall.MyXML, B.HasSoilReinforcements(), B.HasSoilReinforcementSupports())

            End If

            'Calculate water pressures and vertical stress adjustments
            If NoGUI = True Then
                ' Water pressures and vertical stress adjustments are computed here only when
                ' there is no GUI.
                CalculateLEM_WaterPressuresAndVerticalStresses(s, Pile, B, wall, B.Walls(H).GroundWater, d, Anchor, ActiveSoilCodeCase_Temp, waveapp, H, P, RetWall, xmlSpecial, Wall_XML)
            End If

            'Reset the surcharge on top of the wall so the calculations can start from zero
            Reset_Surcharges(s, Pile)

            '_______________________________
            'External Load Calculations
            '_______________________________
            If wall.IncludeExternalLoads Then

                ' FootingCount 20 to 22 places only the surcharge on top of the wall. Every other
                ' value places line, strip, wall and train loads in that order, each in its own
                ' Try.
                Select Case B.FootingCount

                    'Standard trapezoidal load on top of the wall
                    Case 20, 21, 22

                        Try
                            If Not xmlSpecial Is Nothing Then xmlSpecial.WriteMSG("Calculate_WallSurcharges")

                            Calculate_WallSurcharges(s, Pile, wall, H, B, ActiveSoilCodeCase_Temp, 0, txt, DriveSide, False, 0, True, wall.MyXML, xmlSpecial)

                        Catch EX As Exception

                            If Not xmlSpecial Is Nothing Then xmlSpecial.WriteMSG("Calculate_WallSurcharges sub has failed")

                        End Try

                    ' Each load type below has its own Try, so a failure in one is logged and the
                    ' remaining load types are still placed.
                    Case Else

                        'Calculate areal trapezoidal loads on the terrain
                        Try
                            If Not xmlSpecial Is Nothing Then xmlSpecial.WriteMSG("Calculate_LineSurcharges")

                            Calculate_LineSurcharges(s, Pile, wall, H, B, ActiveSoilCodeCase_Temp, 0, txt, DriveSide, False, 0, wall.UseElasticityRigidityEquations, wall.MyXML, E, d, Anchor, RetWall, NewWall, xmlSpecial, Wall_XML)

                        Catch EX As Exception

                            If Not xmlSpecial Is Nothing Then xmlSpecial.WriteMSG("Calculate_AreaSurcharges sub has failed")

                        End Try

                        Try
                            If Not xmlSpecial Is Nothing Then xmlSpecial.WriteMSG("Calculate_StripSurcharges")

                            'Calculate areal strip loads perpendicular to the structure
                            Calculate_StripSurcharges(s, Pile, wall, H, B, ActiveSoilCodeCase_Temp, 0, txt, DriveSide, False, 0, True, False, wall.UseElasticityRigidityEquations, True, wall.MyXML, E, d, Anchor, RetWall, xmlSpecial, Wall_XML)

                        Catch EX As Exception

                            If Not xmlSpecial Is Nothing Then xmlSpecial.WriteMSG("Calculate_StripSurcharges sub has failed")

                        End Try

                        Try
                            If Not xmlSpecial Is Nothing Then xmlSpecial.WriteMSG("Calculate_WallSurcharges")

                            Calculate_WallSurcharges(s, Pile, wall, H, B, ActiveSoilCodeCase_Temp, 0, txt, DriveSide, False, 0, True, wall.MyXML, xmlSpecial)

                        Catch EX As Exception

                            If Not xmlSpecial Is Nothing Then xmlSpecial.WriteMSG("Calculate_WallSurcharges sub has failed")

                        End Try

                        'Calculate Train Loads from the relevant buffer
                        Try

                            ' Train load failures are swallowed with no log line.
                            TrainTrackLoadModule.TrainLoadCalculator.CalculateTrainTrackLoads(B.Trains, s, Pile, wall, H, B, ActiveSoilCodeCase_Temp, haveEQcase, st1, DriveSide, False, 0, True, wall.MyXML, d, Anchor, RetWall, NewWall, xmlSpecial, Wall_XML)

                        Catch EX As Exception
                        End Try

                End Select

                Try
                    If Not xmlSpecial Is Nothing Then xmlSpecial.WriteMSG("Calculate_FootingStressesOnWall")

                    ' Footing stresses run for every FootingCount value, after the select above.
                    Calculate_FootingStressesOnWall(Wall_XML.Footings, Pile, wall, s, B, ActiveSoilCodeCase_Temp, haveEQcase, txt, DriveSide, False, 0, H, Anchor, RetWall, True, xmlSpecial, Wall_XML, True)

                Catch ex As Exception

                    If Not xmlSpecial Is Nothing Then xmlSpecial.WriteMSG("Calculate_FootingStressesOnWall sub has failed")

                End Try

                '------------------------------------------------
                'Loads transfered from the superstructure-building
                '-----------------------------------------------
                Dim FullLoad As Double = 0

                ' One Try covers the whole loop, so an exception in the load factor or surcharge
                ' of one element skips all later elements. Only the relief step has its own inner
                ' Try.
                Try
                    If Not xmlSpecial Is Nothing Then xmlSpecial.WriteMSG("Calculate_Foundation")

                    ' Index 0 is never visited; with Count = 4 the loop runs i = 1 to 3, and with
                    ' Count = 1 it does nothing.
                    For i = 1 To Wall_XML.FoundationElements.Count - 1

                        ' Elements are processed only in the stages where they are active.
                        If Wall_XML.FoundationElements(i).IsActive(s) = True Then

                            ' Reset per element so each element's surcharge uses only its own
                            ' factored load.
                            FullLoad = 0

                            ' The factored building load is computed first and then passed as
                            ' FullLoad to the surcharge placement below.
                            FullLoad = FootingLoadFactors.LoadFactor_Building(s, Wall_XML.FoundationElements.Item(i), i, B, wall, ActiveSoilCodeCase_Temp, haveEQcase, txt, DriveSide, False, 0, Pile)

                            wall.MyXML.Add_SimpleText("Ext Line Surcharge for Foundation: [" & i & "] " & Wall_XML.FoundationElements(i).Name)

                            If Not xmlSpecial Is Nothing Then xmlSpecial.WriteMSG("Calculate_BuildingSurchargeOnWall(" & i & ") ," & i &
                                                                                    " FullLoad=")

                            BuildingModel.Calculate_BuildingSurchargeOnWall(s, Wall_XML.FoundationElements.Item(i), Wall_XML.FoundationElements(i).Foot, Pile, d, wall, B, FullLoad, RetWall, xmlSpecial, Wall_XML)

                            ' The inner Try lets a failed relief calculation be logged while the
                            ' loop goes on to the next element.
                            Try

                                ' Relief load is only computed for elements that ask for it, after
                                ' their surcharge is placed.
                                If Wall_XML.FoundationElements(i).IncludeReliefLoad = True Then
                                    wall.MyXML.Add_SimpleText("Relief vertical load on wall 2  (" & i)
                                    Wall_XML.FoundationElements(i).CALC_BuildingReliefLoad(s, RetWall, wall, d, W, P.UnitSystem, Anchor, B, Pile, xmlSpecial, Wall_XML)
                                End If

                            Catch ex As Exception

                                If Not xmlSpecial Is Nothing Then xmlSpecial.WriteMSG("Calculate_Foundation relief sub has failed")

                            End Try

                        End If

                    Next

                Catch ex As Exception

                    If Not xmlSpecial Is Nothing Then xmlSpecial.WriteMSG("Calculate_Foundation sub has failed")

                End Try

                If Not xmlSpecial Is Nothing Then xmlSpecial.WriteMSG("Calculate_POINTLOADS")

                'Uniform surcharges
                Try
                    ' A missing list skips uniform surcharges entirely; as with foundations, index
                    ' 0 is skipped and one failure aborts the rest of the list.
                    If Not Wall_XML.UniformSurcharges Is Nothing Then

                        If Not xmlSpecial Is Nothing Then xmlSpecial.WriteMSG("Calculate_UniformSurcharges")

                        For i = 1 To Wall_XML.UniformSurcharges.Count - 1
                            UniformSurchargeTools.UniformSurcharge_PlaceToWall(s, Wall_XML.UniformSurcharges(i), wall, Pile, H, P.UnitSystem, ActiveSoilCodeCase_Temp, haveEQcase, i, B, DriveSide, txt, False, 0, Wall_XML)
                        Next

                    End If

                Catch ex As Exception

                    If Not xmlSpecial Is Nothing Then xmlSpecial.WriteMSG("Calculate_Loads_on_Section sub has failed")

                End Try

                'Concentrated point load
                Try

                    If Not xmlSpecial Is Nothing Then xmlSpecial.WriteMSG("Calculate_POINTLOADS")

                    ' Point loads are an array; the loop runs from 1 to GetUpperBound(0), so
                    ' element 0 is never placed.
                    If Not Wall_XML.PointLoads Is Nothing Then

                        For i = 1 To Wall_XML.PointLoads.GetUpperBound(0)

                            LoadCalculator.PointLoad_PlaceToWall(s, Wall_XML.PointLoads(i), wall, Pile, H, P.UnitSystem, ActiveSoilCodeCase_Temp, haveEQcase, B, DriveSide, txt, i, False, 0, Wall_XML)

                        Next

                    End If

                Catch ex As Exception

                    If Not xmlSpecial Is Nothing Then xmlSpecial.WriteMSG("Calculate_POINTLOADS sub has failed")

                End Try

                Try
                    '---------------------------------------------
                    'Vehicle Local Loads
                    '-----------------------------
                    If Not xmlSpecial Is Nothing Then xmlSpecial.WriteMSG("Calculate_Qx")

                    ' Vehicles follow the same rule as point loads: the array is checked for
                    ' Nothing and element 0 is skipped.
                    If Not Wall_XML.Vehicles Is Nothing Then

                        For i = 1 To Wall_XML.Vehicles.GetUpperBound(0)
                            LoadCalculator.Vehicle_PlaceQxToWall(s, Wall_XML.Vehicles(i), wall, Pile, H, P.UnitSystem, ActiveSoilCodeCase_Temp, haveEQcase, B, DriveSide, txt, i, False, 0, Wall_XML)
                        Next

                    End If

                Catch ex As Exception

                    If Not xmlSpecial Is Nothing Then xmlSpecial.WriteMSG("Calculate_Qx sub has failed")

                End Try

                '-------------------------------------------------
                'Calculate loads on section and place them on the wall
                '------------------------------------------------
                Try
                    ' Loads on section are computed only when the list exists and has at least one
                    ' structure; the whole list goes to one call.
                    If Not Wall_XML.ExtrudedStructures Is Nothing Then
                        If Not Wall_XML.ExtrudedStructures.Count = 0 Then

                            If Not xmlSpecial Is Nothing Then xmlSpecial.WriteMSG("Calculate_LoadsOnSection")

                            BuildingDamageAnalysis.Building.CalculateLoadsOnSection(s, Wall_XML.ExtrudedStructures, wall, Pile, H, ActiveSoilCodeCase_Temp, haveEQcase, B, DriveSide, st1, False, 0, Anchor, xmlSpecial, Wall_XML)

                        End If

                    End If

                Catch ex As Exception

                    If Not xmlSpecial Is Nothing Then xmlSpecial.WriteMSG("Calculate_Loads_on_Section sub has failed")

                End Try

            End If

            'Calculate Seepage Parameters
            FlowBoundaryHelpers.Calculate_FShyd_SimpleFlow(s, wall, Pile, W, ActiveSoilCodeCase_Temp.Cases(0), P, True, wall.MyXML, B.Walls(H).GroundWater)

            ' Wall friction starts from the design option. For wall types 0, 6, 19 and 20 a
            ' displacement friction type forces it on: for example, UseWallFriction False,
            ' WallType 19 and DFrictionType 3 give d2 = True, while WallType 5 keeps False.
            d2 = B.DesignOptions.UseWallFriction
            If wall.WallType = 0 Or wall.WallType = 19 Or wall.WallType = 20 Or wall.WallType = 6 Then
                If RetWall.DFrictionType = DFriction.Displacement Then d2 = True
            End If

            'ACTIVE
            Call SetUp_SPRpressures(s, Pile, wall, d2, wall.MyXML, RetWall, Wall_XML.Sleeves, P)

            ' The conventional method runs only after the spring pressures are set up. It gets the
            ' wall section for H from B.GetWallSection, cast to WallDesign.Wall.
            If B.UseConventional = True Then
                Conventional_Method(s, Pile, wall, BD, B.Water(H, s), d, P, H, Anchor, ActiveSoilCodeCase_Temp, B, TextBox, WallRowHeight, WallGridPattern, haveEQcase, txt, waveapp, wall.MyXML, V, RetWall, CType(B.GetWallSection(H, Wall_XML), WallDesign.Wall), xmlSpecial, Wall_XML)

                Try
                    ' Base wall moments are distributed only when anchors exist, through the first
                    ' anchor; failures are swallowed.
                    If B.Anchors.Count > 0 Then
                        B.Anchors.Item(0).DistributeBaseWallMomentsToElements(B.Walls(H).Settings, H, B.Anchors, Wall_XML.Walls, s, B.ProjectInfo, False, False, B, Wall_XML)
                    End If
                Catch ex As Exception
                End Try
            End If

            'Calculation of pressures
            Place_TotalSoilHorPress(B.Walls(H).Settings, wall, s)

            'Basal Stability Condition
            Try
                'prepare to calculate failure condition in the base
                st1 = ""

                ' Without the flag, BasalFS_Calculated is cleared, which also stops the circular
                ' step from taking dxin.
                If wall.Calculate_BasalFS = True Then

                    Dim UseArchLatEff As Boolean = B.DesignOptions.UseArchingLateralEffect

                    ' For H = 0 the wall itself is passed as both wall arguments; for H of 1 or
                    ' more with a right wall, wall 0's stage s is passed as the second one.
                    If H = 0 Then wall.FS_BasalStability = BasalFootingCalculator.Calculate_BasalFSIndex(s, Pile, d, wall, wall, W, P, Anchor, ActiveSoilCodeCase_Temp, B, haveEQ, waveapp, st1, SoilCodeCollectionName, UseArchLatEff, wall.MyXML, H, RetWall, Wall_XML)

                    If B.UseRightWall = True And H >= 1 Then

                        wall.FS_BasalStability = BasalFootingCalculator.Calculate_BasalFSIndex(s, Pile, d, wall,
                        B.Walls(0).Stages(s), W, P, Anchor, ActiveSoilCodeCase_Temp, B, haveEQ, waveapp, st1, SoilCodeCollectionName, UseArchLatEff, wall.MyXML, H, RetWall, Wall_XML)

                    End If

                    ' Set whenever the flag is on and no exception occurred, even when the H and
                    ' UseRightWall values select neither call above.
                    wall.BasalFS_Calculated = True
                Else
                    wall.BasalFS_Calculated = False
                End If

            Catch ex As Exception

                ' Any exception in the basal step clears the flag, so the circular step will not
                ' copy dxin.
                wall.BasalFS_Calculated = False

            End Try

            ' st1 holds text produced by the basal calculations and is logged only when non-empty.
            If st1 <> "" Then

                If Not xmlSpecial Is Nothing Then xmlSpecial.WriteMSG(st1)

            End If

            '------ Calculate the Circular FS in the plane---------
            wall.FS_CircularSlope = Double.NaN

            If wall.Calculate_CircularFS = True Then

                ' When the layers supply a circular basal equation, its value comes back in dxin
                ' and is used only if the basal FS was computed; otherwise FS_CircularSlope stays
                ' NaN.
                If wall.SoilLayerList(0).HasBASALFS_Equation_Circular(wall.SoilLayerList, dxin) Then
                    If wall.BasalFS_Calculated = True Then
                        wall.FS_CircularSlope = dxin
                    End If
                Else

                    wall.MyXML.Add_SimpleText("Calculate circular slip surface FS")

                    ' Works on a separate copy so the circular calculation can use another code
                    ' without changing the stage's working copy.
                    Call SoilCodeDefaults.CopySoilCode(ActiveSoilCodeCase_Temp, CircularSoilCode)

                    'there is no soil code selected
                    If B.Walls(0).Stages(0).UseMultipleCodes = False AndAlso B.Supports(0).UseCustomSoilCode = True Then
                        ' When wall 0's stage 0 uses a single code and support 0 has a custom
                        ' code, that table case replaces case 0 of the circular copy. The check
                        ' reads stage 0, not stage s.
                        CircularSoilCode.Cases(0) = SoilCodeDefaults.Columns(B.Supports(0).SoilCode_Index).Cases(B.Supports(0).SoilCode_Case)
                    End If

                    Dim UseArchLatEff As Boolean = B.DesignOptions.UseArchingLateralEffect

                    ' Unlike the basal branch, the second wall argument here is always wall 0's
                    ' stage s.
                    wall.FS_CircularSlope = BasalFootingCalculator.Calculate_BasalFSIndex_CircularSlope(Wall_XML, s, Pile, d, wall, B.Walls(0).Stages(s), W, P, Anchor, CircularSoilCode, B, haveEQ, waveapp, st1, SoilCodeCollectionName, UseArchLatEff, wall.MyXML, H, True)

                End If

            End If

            'Obtain Safety factor for toe
            wall.SoilSettings.FactorOfSafety = Double.NaN
            ' With springs, or with the flag off, the toe FOS stays NaN.
            If Not B.UseSprings Then
                ' The driving side is negated before the call, e.g. DR_Side = 1 is passed as -1.
                If wall.Calculate_ToeFS = True Then

                    'The toe FOS depends on the driving side
                    wall.SoilSettings.FactorOfSafety = wall.SoilSettings.ToeBaseWedgeFS(s, Pile, wall, B, 0 - wall.DR_Side, ActiveSoilCodeCase_Temp, Anchor, d, H, Wall_XML)

                End If

            End If

            ' Second label: for H of 2 or more with a right wall, neither branch assigns, so
            ' msgSpecial keeps the first label, which already ends in " :".
            Try

                If B.UseRightWall = False Then

                    msgSpecial = "E" & s & " Calculate stage " & wall.Name & " :"

                Else
                    If H = 0 Then

                        msgSpecial = "W" & s & " Calculate stage " & wall.Name & " :"

                    ElseIf H = 1 Then

                        msgSpecial = "S" & s & " Calculate stage " & wall.Name & " :"

                    End If

                End If

                If Not xmlSpecial Is Nothing Then xmlSpecial.WriteMSG("IC0 " & msgSpecial)

                If Not xmlSpecial Is Nothing Then xmlSpecial.WriteMSG("IC0 Procced to Calculate Wall")

                'Update Textbox
                UnitConversions.Update_TXTbox(tbStage, msgSpecial)

            Catch ex As Exception

            End Try

            ' Progress value is WallNo + s + 1, e.g. WallNo = 10 and s = 2 gives 13.
            SummaryTableBuilder.UpdateProgressBar(ProgressBar, WallNo + s + 1)

            ' Marked calculated even if caught exceptions skipped some steps above.
            wall.IsCalculated = True

        End Sub

    End Class

End Module
