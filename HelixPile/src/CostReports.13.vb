Imports System.Math

Partial Module CostReports
    ''' <summary>
    ''' Runs the wall cost pass and then the time-cost auto-scheduling for one design section, in
    ''' two separate Try blocks. An exception in the first block is reported and the second block
    ''' still runs. The Exit Sub inside the first block ends the whole method, so the second block
    ''' is reached only when stage 0 is not Allowed or the run is in batch mode.
    ''' </summary>
    Public Sub COST_PerformAllCalculationsForDesignSection(ByRef Current_StudyCase As SummaryTableBuilder.DesignSection,
                                                           ByRef wMessage As TextBox, ByRef tbMessage_Time As TextBox,
                                                           ByRef USDSteels As SoilCodeDefaults.SoilCodeSet,
                                                           ByRef USDUnitCost As List(Of EarthPressure.SoilLayer2),
                                                           ByRef ExcProg As FileUtilities.LogFile,
                                                           ByRef USDTimeCostObject As CountryLookup.ProjectModel)

        Dim st As String

        ' The stage index is shared by both blocks and their Catch handlers. When a handler runs,
        ' it refers to whatever stage the loop had reached.
        Dim s As Integer

        Try

            ' Stage 0's Allowed flag decides for the whole section whether stage costs are
            ' computed here or left to the second block.
            If Current_StudyCase.Walls(0).Stages(0).Allowed = True Then

                ' In interactive mode the user gets a notice and the method returns before any
                ' cost or schedule work. Only batch mode goes on to compute costs here.
                If IsBatchMode = False Then
                    ' A StageCount of 1 selects the Spanish wording of the notice; any other count
                    ' gives the English one. Both use the same title.
                    If UnitConversions.StageCount = 1 Then
                        st = ("No ha sido optimizado el modelo, no hay sección de pared disponibles, por favor optimice o realice todos los cálculos para la sección de diseño primero ")
                        MsgBox(st, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & "Wall costs are missing..!!")
                    Else
                        st = ("Optimization has not been done. There is no wall section available. Please optimize or do all the calculations for the design section first.")
                        MsgBox(st, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & "Wall costs are missing..!!")
                    End If

                    Exit Sub
                End If

                ' The progress label is stored as ProjectName so the on-screen message box and the
                ' optional log show the same text.
                UnitConversions.ProjectName = RM_General_PerformingWallCostCalculationLabel.Text

                UnitConversions.Update_TXTbox(wMessage, UnitConversions.ProjectName)
                If ExcProg IsNot Nothing Then ExcProg.WriteMSG(RM_Error.Text & UnitConversions.ProjectName)

                ' Stage costs are computed only when DataFileFound is False. Otherwise the user
                ' gets a notice and no stage cost is produced.
                If UnitConversions.DataFileFound = False Then

                    ' The loop runs from 0 through the value GetNumberOfStages returns, inclusive.
                    ' Every pass uses the boring chosen by BoringIndex and the first CostInputs
                    ' entry.
                    For s = 0 To Current_StudyCase.GetNumberOfStages()
                        Calculate_StageCost(s,
                                            Current_StudyCase.Walls(0).Stages,
                                            Current_StudyCase.Supports2,
                                            Current_StudyCase.Walls(0).GroundWater,
                                            USDTimeCostObject.Borings(Current_StudyCase.BoringIndex),
                                            USDTimeCostObject.CostInputs(0),
                                            Current_StudyCase.ProjectInfo,
                                            Current_StudyCase,
                                            False,
                                            0.0#,
                                            USDTimeCostObject,
                                            USDTimeCostObject.Corners,
                                            USDTimeCostObject.Slots)
                        ' Each stage is flagged as calculated only after its Calculate_StageCost
                        ' call returns, so a stage that throws keeps its previous flag.
                        Current_StudyCase.Walls(0).Stages(s).Calculate_Progress = True
                    Next
                Else
                    st = RM_General_GeneratingInputCSV.Text
                    UnitConversions.Update_TXTbox(tbMessage_Time, st & RM_General_UsingExcel.Text)
                    If ExcProg IsNot Nothing Then ExcProg.WriteMSG(RM_Error.Text & st)
                    MsgBox(st, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & RM_Warning.Text)

                    ' The loop above did not run on this path, so s still holds its default 0 and
                    ' only stage 0's flag is cleared.
                    Current_StudyCase.Walls(0).Stages(s).Calculate_Progress = False

                End If

            End If

        Catch ex As Exception
            ' s holds the index of the stage being costed when the exception occurred, so that
            ' stage's progress flag is cleared.
            Current_StudyCase.Walls(0).Stages(s).Calculate_Progress = False
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & "Error in wall cost calculation")
            st = UnitConversions.AppTitle & "Error in wall cost calculation"
            UnitConversions.Update_TXTbox(tbMessage_Time, st)
            If ExcProg IsNot Nothing Then ExcProg.WriteMSG(RM_Error.Text & st)
        End Try

        Try
            ' Needs is a Boolean set from the integers 0 and 1, which convert to False and True.
            ' It becomes True if any stage requests a time cost.
            Dim Needs As Boolean = 0

            For s = 0 To Current_StudyCase.GetNumberOfStages()
                If Current_StudyCase.Walls(0).Stages(s).Calculate_TimeCost = True Then
                    Needs = 1
                End If
            Next

            If Needs = True Then

                ' When stage 0 was Allowed, the stage costs were already computed in the first
                ' block, so they are computed here only in the opposite case.
                If Current_StudyCase.Walls(0).Stages(0).Allowed = False Then
                    If UnitConversions.DataFileFound = False Then

                        ' This repeats the first block's per-stage call with identical arguments,
                        ' so the scheduler below always has stage costs to work from.
                        For s = 0 To Current_StudyCase.GetNumberOfStages()
                            Calculate_StageCost(s,
                                       Current_StudyCase.Walls(0).Stages,
                                       Current_StudyCase.Supports2,
                                       Current_StudyCase.Walls(0).GroundWater,
                                       USDTimeCostObject.Borings(Current_StudyCase.BoringIndex),
                                       USDTimeCostObject.CostInputs(0),
                                       Current_StudyCase.ProjectInfo,
                                       Current_StudyCase,
                                       False,
                                       0.0#,
                                       USDTimeCostObject,
                                       USDTimeCostObject.Corners,
                                       USDTimeCostObject.Slots)

                            Current_StudyCase.Walls(0).Stages(s).Calculate_Progress = True
                        Next

                    End If
                End If

                ' PERFORM GENERAL AUTO-SCHEDULING:
                Try
                    ' Auto-scheduling has the same DataFileFound gate as the cost pass. The
                    ' schedule uses the first wall's stages, settings and MyWall, plus the wall
                    ' section returned for index 0 and cast to WallDesign.Wall.
                    If UnitConversions.DataFileFound = False Then
                        UnitConversions.ProjectName = RM_General_PerformingTimeCostGeneralAutoSchedulingLabel.Text
                        UnitConversions.Update_TXTbox(wMessage, UnitConversions.ProjectName)
                        If ExcProg IsNot Nothing Then ExcProg.WriteMSG(RM_Error.Text & UnitConversions.ProjectName)

                        ConstructionTeamXml.AUTO_SCHEDULE(Current_StudyCase.Walls(0).Stages,
                                      Current_StudyCase.Walls(0).Settings,
                                      Current_StudyCase.ProjectInfo,
                                      USDTimeCostObject.CostInputs(0),
                                      ConstructionTeamXml.CurrentReport,
                                      Current_StudyCase.Walls(0).GroundWater,
                                      USDTimeCostObject.Borings(Current_StudyCase.BoringIndex),
                                      USDUnitCost,
                                      USDSteels,
                                      Current_StudyCase,
                                      Current_StudyCase.Walls(0).MyWall,
                                      CType(Current_StudyCase.GetWallSection(0, USDTimeCostObject), WallDesign.Wall))

                    Else
                        st = RM_General_GeneratingInputCSV.Text
                        MsgBox(st, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & RM_Warning.Text)
                        Current_StudyCase.Walls(0).Stages(s).Calculate_Progress = False
                        st = st & RM_General_UsingExcel.Text
                        UnitConversions.Update_TXTbox(tbMessage_Time, st)
                        If ExcProg IsNot Nothing Then ExcProg.WriteMSG(RM_Error.Text & st)
                    End If
                Catch ex As Exception
                    ' Scheduling errors are caught here with their own message. An exception from
                    ' the stage-cost loop above goes to the outer handler, which discards it
                    ' without a message.
                    MsgBox(ex.ToString, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & RM_Error.Text & RM_General_Time_Cost_Analysis_Error_in_Auto_Schedulling)
                    st = UnitConversions.AppTitle & RM_Error.Text & RM_General_Time_Cost_Analysis_Error_in_Auto_Schedulling
                    UnitConversions.Update_TXTbox(tbMessage_Time, st)
                    If ExcProg IsNot Nothing Then ExcProg.WriteMSG(RM_Error.Text & st)
                End Try

            End If

        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Returns d times (b/c) raised to a; when e is True the result is floored at 1. Example:
    ''' a=0.5, b=4, c=1, d=2 gives 2*4^0.5 = 4. A result of 0.3 with e True becomes 1.
    ''' </summary>
    Public Function Size_M(ByVal a As Double, ByVal b As Double, ByVal c As Double, ByVal d As Double, ByVal e As Boolean) As Double

        Size_M = d * (b / c) ^ a
        If e Then Size_M = Max(1.0#, Size_M)

    End Function

    ''' <summary>
    ''' Fills the quantity factors of MyUnitCosts for one wall: Factor12, 17, 19, 18 and 21 for
    ''' members and sheets, Factor11, 13, 14 and 15 for volumes, and Factor16 for rebar weight.
    ''' A_Shoring is the shored area, MyWall.S is the member spacing, and every count and volume is
    ''' scaled by the length multiplier S_L. CostCalc_Wall passes its lagging height as W and its
    ''' own W as A_Shoring.
    ''' </summary>
    Public Sub Calculate_Wall_Quantities(ByRef MyWall As WallDesign.Wall, ByRef MyUnitCosts As CostResult,
                                         ByRef CostPEr_st_S0 As CostInputs,
                                         ByRef Coor As BoringHelpers.Boring,
                                         ByRef Use_Length As Boolean,
                                         ByRef ProjectSpecs As ProjectInfoHelper.ProjectInfo2, ByRef W As Double,
                                         ByRef SectDef As WallStressCalculator.WallData,
                                         ByRef A_Shoring As Double, ByVal SkipsheetPillInterface As Boolean,
                                         ByRef UseTieBacks As Boolean,
                                         ByRef L_TieBack As Double,
                                         ByRef MyBox As WallAnalysis.RetainingWall, ByRef Current_StudyCase As CountryLookup.ProjectModel)

        Dim U As Integer = ProjectSpecs.UnitSystem
        Dim s As Double

        Dim Q As Double

        Dim S_ton As Double
        Dim S_S As Double
        Dim S_L As Double
        Dim S_C As Double

        Dim S_T As Double = 0.0#
        Dim S_m As Double = 0.0#

        Dim iR As Integer
        Dim nr As Integer

        ' De scales the per-spacing rebar area of wall type 7 below.
        Dim De As Double = ProjectSpecs.Scale

        ' FEYRE is the square of ProjectSpecs.Span and multiplies every weight factor, so a Span
        ' of 0 makes all weights zero.
        Dim FEYRE As Double = ProjectSpecs.Span ^ 2.0#

        Dim Gamma0_shotcrect As Double
        Dim fc As Integer

        ' Gamma0_shotcrect and fc come from resource tables, with a separate pair when UnitSystem
        ' is 1. Their product multiplies every weight computed below.
        Gamma0_shotcrect = BinaryResources.GetDouble(240)
        fc = BinaryResources.GetInt(1315)

        If ProjectSpecs.UnitSystem = 1 Then

            Gamma0_shotcrect = BinaryResources.GetDouble(454)
            fc = BinaryResources.GetInt(1316)

        End If

        ' S_S and S_C stay at zero except for types 1 and 8. S_L defaults to 1 so the counts are
        ' per unit length unless a length is supplied.
        S_S = 0.0#
        S_C = 0.0#
        S_L = 1.0#

        Dim V_timber As Double
        Dim V_shotcrete As Double
        Dim V_steel As Double
        Dim V_rock As Double
        Dim A_rebar As Double
        Dim Hw As Double

        ' Member counts per wall type: S_m is the number of members, S_ton is the number weighed
        ' as beams (zero when reinforcement is used), and S_T carries W for type 0 only. Type 2
        ' counts two members per spacing, so A_Shoring=30 and S=2.5 give S_m=24 and S_ton=12.
        ' Types 6 and any other unlisted type leave all counts at zero.
        Select Case MyWall.WallType
            Case 0
                S_m = A_Shoring / MyWall.S

                If MyWall.UseReinforcement = False Then
                    S_ton = A_Shoring / MyWall.S

                Else
                    S_ton = 0.0#

                End If

                S_T = W
            Case 1, 8
                S_ton = 0.0#
                ' Sheet-type walls are measured by area, so S_S and S_C are the shored area itself
                ' rather than a count.
                S_S = A_Shoring
                S_C = A_Shoring

            Case 2
                S_m = 2.0# * A_Shoring / MyWall.S

                If MyWall.UseReinforcement = False Then
                    S_ton = A_Shoring / MyWall.S

                Else
                    S_ton = 0.0#

                End If
            Case 3
                S_m = A_Shoring / MyWall.S

                If MyWall.UseReinforcement = False Then
                    S_ton = A_Shoring / MyWall.S

                Else
                    S_ton = 0.0#

                End If
            Case 4
                S_ton = 0.0#

            Case 5
                S_m = A_Shoring / MyWall.S
                S_ton = A_Shoring / MyWall.S

            Case 7
                S_ton = 0.0#

        End Select

        ' The tieback length is checked last, so it overrides Exc_L when both Use_Length and
        ' UseTieBacks are set.
        If Use_Length = True Then
            S_L = CostPEr_st_S0.Exc_L
        End If
        If UseTieBacks = True Then
            S_L = L_TieBack
        End If

        ' S_S is not scaled here; it is multiplied by S_L directly in the sheet weight formula
        ' below.
        S_ton = S_ton * S_L
        S_m = S_m * S_L
        S_C = S_C * S_L
        S_T = S_T * S_L

        MyUnitCosts.Factor12 = S_T
        MyUnitCosts.Factor19 = S_ton
        MyUnitCosts.Factor17 = S_m

        ' Beam weight is the beam count times the beam section area, scaled by FEYRE, fc and the
        ' density constant. It is doubled when double channels are used.
        s = S_ton * MyWall.Beam.A * FEYRE * fc * Gamma0_shotcrect

        If MyWall.UseDoubleChannel = True Then
            s = s * 2.0#
        End If

        MyUnitCosts.Factor18 = s

        ' Sheet weight uses MyWall.Sheet by default. It switches to the combined sheet or the
        ' box's primary sheet when WallType equals the matching resource code, and it is zero for
        ' any type other than 1 and 8 because S_S is zero for them.
        s = MyWall.Sheet.Area * S_S * S_L * FEYRE * fc * Gamma0_shotcrect
        If MyWall.WallType = BinaryResources.GetInt(19) Then
            s = MyWall.CombinedSheet.Area * S_S * S_L * FEYRE * fc * Gamma0_shotcrect
        End If
        If MyWall.WallType = BinaryResources.GetInt(20) Then
            s = MyWall.MyBoxSheet.Primary.Area * S_S * S_L * FEYRE * fc * Gamma0_shotcrect
        End If

        MyUnitCosts.Factor21 = s

        V_shotcrete = 0.0#
        V_steel = 0.0#
        V_rock = 0.0#

        ' Volumes per wall type. Timber volume follows a width-squared formula per member times
        ' area over spacing, while types 4 and 5 split the full-width volume into a rock part and
        ' the rest. Each volume starts at zero, so unlisted types contribute nothing.
        Select Case MyWall.WallType
            Case 0
                If MyWall.UseReinforcement = False Then
                    ' For unreinforced type 0, SP_Type 0 gives no timber and SP_Type 1 uses the
                    ' formula.
                    If CostPEr_st_S0.C_WALL.SP_Type = 0 Then
                        V_timber = 0.0#
                    ElseIf CostPEr_st_S0.C_WALL.SP_Type = 1 Then
                        V_timber = BinaryResources.GetDouble(10) * (MyWall.Width ^ 2.0# / BinaryResources.GetDouble(15)) * A_Shoring
                        V_timber = V_timber * (1.0# / MyWall.S)
                    End If
                    ' The timber formula is also applied when the width, rounded, exceeds Beam.D
                    ' times GeneralInfo.x, whatever SP_Type says.
                    If Round(MyWall.Width, BinaryResources.GetInt(3)) > Round(MyWall.Beam.D * Current_StudyCase.GeneralInfo.x, BinaryResources.GetInt(3)) Then
                        V_timber = BinaryResources.GetDouble(10) * (MyWall.Width ^ 2.0# / BinaryResources.GetDouble(15)) * A_Shoring
                        V_timber = V_timber * (1.0# / MyWall.S)
                    End If
                Else
                    'TYPICAL SOLDIER PILE REINFORCEMENT
                    V_timber = BinaryResources.GetDouble(10) * (MyWall.Width ^ 2.0# / BinaryResources.GetDouble(15)) * A_Shoring
                    V_timber = V_timber * (1.0# / MyWall.S)
                End If

            Case 1, 8
                V_timber = 0.0#
            Case 2
                V_timber = BinaryResources.GetDouble(10) * (MyWall.Width ^ 2.0# / BinaryResources.GetDouble(15)) * A_Shoring
                ' The factor 2 matches the two members per spacing counted for type 2 above.
                V_timber = V_timber * (2.0# / MyWall.S)
            Case 3
                V_timber = BinaryResources.GetDouble(10) * (MyWall.Width ^ 2.0# / BinaryResources.GetDouble(15)) * A_Shoring
                V_timber = V_timber * (1.0# / MyWall.S)
            Case 4
                V_timber = 0.0#
                ' Example: A_Shoring=40 and Width=0.6 give 24. A rock length of 10 from
                ' L_ROCK_WALL gives V_rock=6, which leaves V_steel=18.
                V_shotcrete = (A_Shoring * MyWall.Width)
                s = L_ROCK_WALL(MyBox, Coor, ProjectSpecs, Current_StudyCase)
                V_rock = MyWall.Width * s
                V_steel = V_shotcrete - V_rock
            Case 5
                V_shotcrete = (A_Shoring * MyWall.Width)
                s = L_ROCK_WALL(MyBox, Coor, ProjectSpecs, Current_StudyCase)
                V_rock = MyWall.Width * s
                V_steel = V_shotcrete - V_rock
            Case 7
                Try
                    ' Type 7 timber is the area enclosed by the section's node polygon. If
                    ' Region_Area throws, V_timber stays zero.
                    s = GeometryHelpers.Region_Area(SectDef.NodeX, SectDef.NodeY, True)
                    V_timber = s
                Catch ex As Exception

                End Try

        End Select

        V_timber = V_timber * S_L
        V_shotcrete = V_shotcrete * S_L
        V_rock = V_rock * S_L
        V_steel = V_steel * S_L

        ' Each volume is raised by the SW_Over overage, taken as a fraction of a resource
        ' constant, before unit conversion.
        V_timber = V_timber * (1.0# + CostPEr_st_S0.C_WALL.SW_Over / BinaryResources.GetDouble(88))
        V_shotcrete = V_shotcrete * (1.0# + CostPEr_st_S0.C_WALL.SW_Over / BinaryResources.GetDouble(88))
        V_steel = V_steel * (1.0# + CostPEr_st_S0.C_WALL.SW_Over / BinaryResources.GetDouble(88))
        V_rock = V_rock * (1.0# + CostPEr_st_S0.C_WALL.SW_Over / BinaryResources.GetDouble(88))

        ' Only UnitSystem 1 converts the volumes, all by the same resource factor. The other
        ' listed case leaves them unchanged.
        Select Case U
            Case 1
                V_timber = V_timber * BinaryResources.GetDouble(650)
                V_shotcrete = V_shotcrete * BinaryResources.GetDouble(650)
                V_rock = V_rock * BinaryResources.GetDouble(650)
                V_steel = V_steel * BinaryResources.GetDouble(650)
            Case BinaryResources.GetInt(3)

        End Select

        ' Skipping the interface clears the shotcrete, rock and steel volumes but keeps the timber
        ' volume.
        If SkipsheetPillInterface = True Then
            V_shotcrete = 0.0#
            V_rock = 0.0#
            V_steel = 0.0#
        End If

        MyUnitCosts.Factor11 = V_timber
        MyUnitCosts.Factor13 = V_shotcrete
        MyUnitCosts.Factor15 = V_rock
        MyUnitCosts.Factor14 = V_steel

        ' Hw starts as the shored area. Type 7 adds the straight length of each used reinforcement
        ' segment to it before the rebar weight is formed.
        Hw = A_Shoring

        Q = 0.0#

        Select Case MyWall.WallType
            Case 0
                If MyWall.UseReinforcement = False Then
                    A_rebar = 0.0#

                Else
                    If MyWall.UsePlainConcrete = False Then
                        ' The rebar area is the steel area of the first top reinforcement row of
                        ' the first diaphragm, multiplied by the Mties setting. Types 0, 2 and 3
                        ' share this rule.
                        A_rebar = MyWall.Diaphragm(0).RStop(0).SteelArea * CostPEr_st_S0.C_SLB.Mties

                    Else
                        A_rebar = 0.0#

                    End If

                End If
            Case 1, 8
                A_rebar = 0.0#
            Case 2
                If MyWall.UseReinforcement = False Then
                    A_rebar = 0.0#

                Else
                    If MyWall.UsePlainConcrete = False Then
                        A_rebar = MyWall.Diaphragm(0).RStop(0).SteelArea * CostPEr_st_S0.C_SLB.Mties

                    Else
                        A_rebar = 0.0#

                    End If

                End If
            Case 3
                If MyWall.UseReinforcement = False Then
                    A_rebar = 0.0#

                Else
                    If MyWall.UsePlainConcrete = False Then
                        A_rebar = MyWall.Diaphragm(0).RStop(0).SteelArea * CostPEr_st_S0.C_SLB.Mties

                    Else
                        A_rebar = 0.0#

                    End If

                End If
            Case 4
                ' Type 4 adds the first bottom and first top steel areas, applies the rebar
                ' multiplier, and divides by the member spacing.
                A_rebar = (MyWall.Diaphragm(0).RSbot(0).SteelArea + MyWall.Diaphragm(0).RStop(0).SteelArea) * CostPEr_st_S0.C_WALL.SW_RebarMatMultiplier
                A_rebar = A_rebar / MyWall.S

            Case 5
                A_rebar = 0.0#

            Case 7
                Try
                    ' Each used reinforcement adds its area times De over its spacing, and a zero
                    ' spacing skips only that area term. Its segment adds the distance from its
                    ' first point to its last point to Hw.
                    For iR = 0 To SectDef.Reinforcements.Count - 1
                        If SectDef.REB_Use(iR) = True Then
                            If SectDef.GetReinforcementSpacing(iR) <> 0.0# Then
                                A_rebar = A_rebar + SectDef.GetReinforcementArea(iR) * De / SectDef.GetReinforcementSpacing(iR)
                            End If

                            nr = SectDef.LineSegments(iR).xp.GetUpperBound(0)
                            Hw = Hw + Sqrt((SectDef.LineSegments(iR).xp(nr) - SectDef.LineSegments(iR).xp(0)) ^ 2 + (SectDef.LineSegments(iR).yp(nr) - SectDef.LineSegments(iR).yp(0)) ^ 2)

                        End If
                    Next

                    ' Shrinkage steel is spread over the accumulated Hw. An exception anywhere in
                    ' the loop keeps whatever sums were reached.
                    A_rebar = A_rebar + SectDef.REB_ShrinkAS / Hw
                Catch ex As Exception

                End Try

        End Select

        A_rebar = A_rebar * FEYRE

        ' Rebar weight is the area times Hw, S_L and the same fc and density factors used for the
        ' beams and sheets.
        Q = A_rebar * Hw * S_L * fc * Gamma0_shotcrect

        MyUnitCosts.Factor16 = Q

    End Sub
    ''' <summary>
    ''' Returns the length of the wall, between Wp.Top and Wp.Top - Wp.L, that lies in layers whose
    ''' soil type equals the rock code from resources. Layers are indexed from 1 to Nlayers. Each
    ''' layer runs from its EL down to the next layer's EL, and the last one runs down to
    ''' ProjectSpecs.Bottom. With zero layers the result is 0.
    ''' </summary>
    Function L_ROCK_WALL(ByRef Wp As WallAnalysis.RetainingWall, ByRef SectDef As BoringHelpers.Boring, ByRef ProjectSpecs As ProjectInfoHelper.ProjectInfo2,
                         ByRef Current_StudyCase As CountryLookup.ProjectModel) As Double

        '      A LOOP OF i;

        'A    B           B    C             C   D          D    E             E   F          F    G             G   H
        ' EL1             Top                  EL2                              EL3            Bottom              EL4
        '*-------------------*----------------*-------------------------------------*-------------*-----------------*
        '  LOOP i=1-----------------------------------------------------------------------------------------------

        Dim i As Integer, N As Integer

        Dim EL2 As Double, EL3 As Double

        L_ROCK_WALL = 0.0#

        ' The N=1 case and the final step of the N>1 case apply the same rule to the last layer,
        ' using Bottom as its lower edge.
        N = SectDef.Nlayers
        If N = 1 Then

            i = 1

            If Current_StudyCase.Sleeves(SectDef.Layers(i).SoilTypeIndex).SoilType = BinaryResources.GetInt(16) Then

                EL2 = SectDef.Layers(i).EL
                EL3 = ProjectSpecs.Bottom

                ' A layer that starts at or above the wall top adds the wall top minus the higher
                ' of the layer bottom and the wall bottom. A layer that starts inside the wall
                ' adds from its EL instead. Example: Top=100 and L=12 put the wall bottom at 88. A
                ' layer from 105 to 97 adds 3, and a layer from 95 to 80 adds 7.
                If EL2 >= Wp.Top = True And EL3 < Wp.Top = True Then L_ROCK_WALL = L_ROCK_WALL + Wp.Top - Max(EL3, Wp.Top - Wp.L)
                If EL2 < Wp.Top = True And EL2 > Wp.Top - Wp.L = True Then L_ROCK_WALL = L_ROCK_WALL + EL2 - Max(EL3, Wp.Top - Wp.L)

            End If

        End If
        If N > 1 Then
            ' The loop stops at N-1 because each layer reads the next layer's EL as its bottom.
            For i = 1 To N - 1

                If Current_StudyCase.Sleeves(SectDef.Layers(i).SoilTypeIndex).SoilType = BinaryResources.GetInt(16) Then


                    EL2 = SectDef.Layers(i).EL
                    EL3 = SectDef.Layers(i + 1).EL

                    If EL2 >= Wp.Top = True And EL3 < Wp.Top = True Then L_ROCK_WALL = L_ROCK_WALL + Wp.Top - Max(EL3, Wp.Top - Wp.L)
                    If EL2 < Wp.Top = True And EL2 > Wp.Top - Wp.L = True Then L_ROCK_WALL = L_ROCK_WALL + EL2 - Max(EL3, Wp.Top - Wp.L)

                End If

            Next i

            i = N
            If Current_StudyCase.Sleeves(SectDef.Layers(i).SoilTypeIndex).SoilType = BinaryResources.GetInt(16) Then

                EL2 = SectDef.Layers(i).EL
                EL3 = ProjectSpecs.Bottom

                If EL2 >= Wp.Top = True And EL3 < Wp.Top = True Then L_ROCK_WALL = L_ROCK_WALL + Wp.Top - Max(EL3, Wp.Top - Wp.L)
                If EL2 < Wp.Top = True And EL2 > Wp.Top - Wp.L = True Then L_ROCK_WALL = L_ROCK_WALL + EL2 - Max(EL3, Wp.Top - Wp.L)

            End If
        End If

    End Function
    ''' <summary>
    ''' Applies the same layer walk as L_ROCK_WALL, but to the interval from W_Z1 down to W_Z2,
    ''' which the caller gives directly. Example: W_Z1=50 and W_Z2=40 with a rock layer from 45 to
    ''' 30 give 45 - 40 = 5.
    ''' </summary>
    Function L_ROCK_WALLitem(ByRef SectDef As BoringHelpers.Boring, ByRef ProjectSpecs As ProjectInfoHelper.ProjectInfo2, ByRef W_Z1 As Double, ByRef W_Z2 As Double, ByRef Current_StudyCase As CountryLookup.ProjectModel) As Double

        'A LOOP OF i;

        'A    B           B    C             C   D          D    E             E   F          F    G             G   H
        ' EL1             Z1                   EL2                              EL3            Z2                  EL4
        '*------------------*-----------------*---------------------------------------------*---------------*-----------------*
        '   LOOP i=1-----------------------------------------------------------------------------------------------

        Dim i As Integer, N As Integer
        Dim EL2 As Double, EL3 As Double

        L_ROCK_WALLitem = 0.0#

        N = SectDef.Nlayers
        If N = 1 Then

            i = 1

            If Current_StudyCase.Sleeves(SectDef.Layers(i).SoilTypeIndex).SoilType = BinaryResources.GetInt(16) Then

                EL2 = SectDef.Layers(i).EL
                EL3 = ProjectSpecs.Bottom

                If EL2 >= W_Z1 = True And EL3 < W_Z1 = True Then L_ROCK_WALLitem = L_ROCK_WALLitem + W_Z1 - Max(EL3, W_Z2)
                If EL2 < W_Z1 = True And EL2 > W_Z2 = True Then L_ROCK_WALLitem = L_ROCK_WALLitem + EL2 - Max(EL3, W_Z2)

            End If

        End If
        If N > 1 Then
            For i = 1 To N - 1

                If Current_StudyCase.Sleeves(SectDef.Layers(i).SoilTypeIndex).SoilType = BinaryResources.GetInt(16) Then

                    EL2 = SectDef.Layers(i).EL
                    EL3 = SectDef.Layers(i + 1).EL

                    If EL2 >= W_Z1 = True And EL3 < W_Z1 = True Then L_ROCK_WALLitem = L_ROCK_WALLitem + W_Z1 - Max(EL3, W_Z2)
                    If EL2 < W_Z1 = True And EL2 > W_Z2 = True Then L_ROCK_WALLitem = L_ROCK_WALLitem + EL2 - Max(EL3, W_Z2)

                End If

            Next i

            i = N
            If Current_StudyCase.Sleeves(SectDef.Layers(i).SoilTypeIndex).SoilType = BinaryResources.GetInt(16) Then

                EL2 = SectDef.Layers(i).EL
                EL3 = ProjectSpecs.Bottom

                If EL2 >= W_Z1 = True And EL3 < W_Z1 = True Then L_ROCK_WALLitem = L_ROCK_WALLitem + W_Z1 - Max(EL3, W_Z2)
                If EL2 < W_Z1 = True And EL2 > W_Z2 = True Then L_ROCK_WALLitem = L_ROCK_WALLitem + EL2 - Max(EL3, W_Z2)

            End If
        End If

    End Function

    ''' <summary>
    ''' Costs one wall for stage Si. It gets the lagging height for that stage, fills the quantity
    ''' factors on MyCost_1, and passes them on to CalculateIndividualWallCosts. The order matters
    ''' because MyCost_1 must hold the factors before that call.
    ''' </summary>
    Public Sub CostCalc_Wall(ByVal ProjectSpecs_UnitSystem As Double, ByVal usdtoMXN As Double, ByRef MyWall As WallDesign.Wall,
                             ByRef CostPEr_st_S0 As CostInputs, ByRef MyCost_1 As CostResult, ByRef Stage_i As List(Of StageListHelpers.StageSettings),
                             ByRef Si As Integer, ByRef ProjectBorBoy As BoringHelpers.Boring, ByRef ProjectSpecs As ProjectInfoHelper.ProjectInfo2,
                             ByRef SectDef As WallStressCalculator.WallData,
                             ByRef SkipSheetPileInterface As Boolean, ByRef UseTieBacks As Boolean,
                             ByRef L_TIE As Boolean, ByRef AnalysisParameters As WallAnalysis.WallSolver,
                             ByRef W As Double, ByRef MyBox As WallAnalysis.RetainingWall,
                             ByRef Current_StudyCase As CountryLookup.ProjectModel)

        Dim SW As Double

        ' SW goes to Calculate_Wall_Quantities in its W position, and this method's W goes in as
        ' the shored area.
        SW = COST_CalculateLaggingHeight(Si, AnalysisParameters, Stage_i(Si))

        Calculate_Wall_Quantities(MyWall, MyCost_1, CostPEr_st_S0, ProjectBorBoy, CostPEr_st_S0.Use_Length, ProjectSpecs, SW, SectDef, W, SkipSheetPileInterface, UseTieBacks,
                                  L_TIE,
                                  MyBox, Current_StudyCase)

        Dim W_L As Double

        ' The length passed on is W unless tiebacks are used, in which case L_TIE is passed
        ' instead.
        W_L = W

        If UseTieBacks = True Then

            W_L = L_TIE

        End If

        CalculateIndividualWallCosts(ProjectSpecs_UnitSystem, usdtoMXN, MyWall, CostPEr_st_S0, MyCost_1, ProjectSpecs, SectDef, SkipSheetPileInterface, W_L)

    End Sub
End Module
