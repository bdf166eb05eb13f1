Option Strict Off

Partial Module SoilSpringSetup

    ''' <summary>
    ''' Runs the structural code checks for wall ii across every stage. It sizes and resets the
    ''' wall's result storage, computes moment and shear capacities for each active stage, runs
    ''' lagging design when a contiguous pile wall is present, and then computes anchor capacities.
    ''' All of that is skipped when SkipWallDesign is True, but the support and tunnel checks at the
    ''' end still run on their own conditions.
    ''' </summary>
    Public Sub Calculate_DesignSectionWallCapacities(ByRef s As SummaryTableBuilder.DesignSection, ByRef user_code As SoilCodeDefaults.SoilCodeSet, ByRef NumStg As Integer, ByVal ii As Integer, ByRef tmpTxtBox As Object,
                                    ByVal IsUsed As Integer, ByRef w_selected_stage As Integer, ByRef UseFS As Boolean, ByRef SkipWallDesign As Boolean, ByRef tmpWalls As WallDesign.Wall(),
                                    ByVal doFEMDesign As Boolean, ByRef tmpWriteText As FileUtilities.LogFile, ByRef tmp As CountryLookup.ProjectModel)
        Dim nExc As Integer, SupportString As String
        Dim i As Integer, j As Integer, k As Integer, iExc As Integer
        Dim SynthFS_Used As Boolean = False
        Dim FS_Str_Excav As Double = 0
        ' user_code_Excav starts from a clone of the first default case so Return_TempUserCode has
        ' a case to fill. It is refilled for each stage before its flags are read.
        Dim user_code_Excav As New SoilCodeDefaults.SoilCodeSet(0)
        Dim tmp_fs_str As Double = 0
        user_code_Excav.Cases(0) = SoilCodeDefaults.Columns(0).Cases(0).Clone()
        Dim IsAllowableStressMethod As Boolean = False
        Dim SpringCode As String = ""
        ' tmp_fs starts from the caller's first case and is the code set passed to the support and
        ' tunnel checks.
        Dim tmp_fs As New SoilCodeDefaults.SoilCodeSet(0)
        tmp_fs.Cases(0) = user_code.Cases(0).Clone()
        Dim ConcDesignCode As Integer
        Dim AxialWallLoad() As Double


        If Not SkipWallDesign Then
            ' If reading the node count throws, nExc stays 0 and the result arrays are sized from
            ' that 0.
            Try
                nExc = s.Walls(ii).MyWall.Nd
            Catch ex As Exception

            End Try

            ' Result storage is resized and reset before any stage writes into it, so these calls
            ' must come before the capacity calls below.
            s.Walls(ii).Settings.RedimCapacityAndStressCheckResults(nExc, NumStg, doFEMDesign)
            s.Walls(ii).Settings.Reset_Wall_XMLresults(nExc, NumStg)

            WallDesign.AssignSlabIndexToWall(s.Walls(ii), s.GetWallSection(ii, tmp))


            ConcDesignCode = s.ConcCodeIndex

            ' With FE in use, each wall and stage pair stores the result of Find_iExc in RES.bb.
            ' Both loops include the values returned by GetNumberOfWalls and GetNumberOfStages as
            ' their last indices. A failure for one pair is swallowed and leaves that entry
            ' unchanged.
            If s.UseFE() = True Then
                For i = 0 To s.GetNumberOfWalls()

                    For j = 0 To s.GetNumberOfStages()

                        Try
                            s.Walls(i).Settings.RES.bb(j) = WallDesign.Find_iExc(s.Walls(i).Settings, s.Walls(i).Stages(j))
                        Catch ex As Exception

                        End Try

                    Next
                Next
            End If

            ' Anchors(0)'s method is called once per stage with the whole anchor list and wall
            ' ii's settings; an error in a stage is swallowed.
            If Not s.Anchors.Count = 0 Then
                For k = 0 To s.GetNumberOfStages()
                    Try
                        s.Anchors(0).DeactivateBaseWallSTRaboveCurrentWallTop(k, s.Walls(ii).Settings, s.Anchors, ii)
                    Catch ex As Exception

                    End Try
                Next


            End If

            ' AxialWallLoad gets Nd + 1 entries, indexed 0 to Nd.
            ReDim AxialWallLoad(s.Walls(ii).MyWall.Nd)


            ' In FEM design mode, Calc_AxialWallLoad is called for each stage with that stage's
            ' UseWallAxial flag from wall 0, and the same array is passed every time.
            If doFEMDesign = True Then
                For k = 0 To s.GetNumberOfStages()
                    WallDesign.Calc_AxialWallLoad(k, s, ii, AxialWallLoad, s.Walls(0).Stages(k).UseWallAxial, tmpWalls, tmp.Steel, tmp.Concrete, tmp.RebarSteel, tmp)
                Next

            End If


            For k = 0 To s.GetNumberOfStages()

                ' Stages where the base wall is inactive get no moment or shear check.
                If s.BaseWallIsActive(ii, k) Then

                    ' UnitConversions.ProjectName serves as the message buffer. Each message is
                    ' written there and then pushed to the text box and the log, so the last
                    ' message stays in it.
                    UnitConversions.ProjectName = "Code Check on Design Section at Excavation Side for Wall #" & ii & ": " & s.Walls(ii).MyWall.Name & vbNewLine
                    UnitConversions.Update_TXTbox(tmpTxtBox, UnitConversions.ProjectName)

                    If Not tmpWriteText Is Nothing Then tmpWriteText.WriteMSG("             - " & UnitConversions.ProjectName)

                    ' The FS is reset every stage so a previous stage's value never carries over.
                    ' The stage flag on wall 0 sets FS_STR_Wall first, and a stage code with
                    ' UseWallFS then replaces it. For example, stage FS 1.5 and code F_Wall 1.8
                    ' give 1.8, and that override is logged.
                    FS_Str_Excav = 0
                    SynthFS_Used = False

                    If s.Walls(0).Stages(k).UseWallFS = True Then
                        SynthFS_Used = True
                        FS_Str_Excav = s.Walls(0).Stages(k).FS_STR_Wall
                    End If

                    s.Return_TempUserCode(k, w_selected_stage, user_code_Excav)

                    If user_code_Excav.Cases(0).UseWallFS = True Then
                        SynthFS_Used = True
                        FS_Str_Excav = user_code_Excav.Cases(0).F_Wall
                        UnitConversions.ProjectName = "     Over-ride FS for stage: " & k & " to be: " & FS_Str_Excav & vbNewLine
                        UnitConversions.Update_TXTbox(tmpTxtBox, UnitConversions.ProjectName)

                        If Not tmpWriteText Is Nothing Then tmpWriteText.WriteMSG("             - " & UnitConversions.ProjectName)
                    End If

                    ' Entries 0 to NodeCount() are overwritten with this stage's pressure column
                    ' before the capacity calls read the array. NodeCount() must not exceed Nd, or
                    ' the index runs past the array.
                    For iExc = 0 To s.Walls(ii).Settings.NodeCount()
                        AxialWallLoad(iExc) = s.Walls(ii).Settings.RES.Pressure(iExc, k)
                    Next

                    ' Plate support data is rebuilt for each stage from the results, Supports2 and
                    ' the stage, and only the moment check receives it.
                    Dim Vdp_Info As New WallDesign.PlateSupportData
                    Vdp_Info.SetFromWallType(s.Walls(ii).Settings.RES, s.Supports2, ii, k, s.Walls(ii).Stages(k), s.GetWallSection(ii, tmp))

                    ' Moment capacity is computed before shear capacity, and both receive the same
                    ' SynthFS_Used and FS_Str_Excav pair for this stage.
                    Call WallDesign.Update_WallCapacity_M(s.Walls(ii).Settings.RES, AxialWallLoad, k, s.ProjectInfo, s.Walls(ii).MyWall, s.Walls(ii).Stages(k), s, tmp.Concrete, tmp.RebarSteel, SynthFS_Used,
                                      FS_Str_Excav, s.GetWallSection(ii, tmp), s.UseRT_Wall(ii), tmp, Vdp_Info, ii)

                    Call WallDesign.Update_WallCapacity_V(s.GetWallSection(ii, tmp), AxialWallLoad, k, s, ii, SynthFS_Used, FS_Str_Excav,
                                         s.ConcCodeIndex, s.Walls(ii).Settings.RES, s.UseRT_Wall(ii), tmp, s.Walls(ii).Settings)

                End If


            Next


            ' Lagging design runs when wall 0 is a contiguous pile wall, or, with a right wall in
            ' use, when wall 0 or wall 1 is one. That second case reads Walls(1), so a right wall
            ' needs an entry at index 1.
            If (s.UseRightWall = False AndAlso s.Walls(0).MyWall.WallType() = CODE_WALL_TYPE.CONTIGUOUS_PILE_WALL) OrElse
               (s.UseRightWall = True AndAlso (s.Walls(0).MyWall.WallType() = CODE_WALL_TYPE.CONTIGUOUS_PILE_WALL Or s.Walls(1).MyWall.WallType() = CODE_WALL_TYPE.CONTIGUOUS_PILE_WALL)) Then

                UnitConversions.ProjectName = "---------------------------------------------------------------" & vbNewLine
                UnitConversions.Update_TXTbox(tmpTxtBox, UnitConversions.ProjectName)

                If Not tmpWriteText Is Nothing Then tmpWriteText.WriteMSG("             - " & UnitConversions.ProjectName)

                For k = 0 To s.GetNumberOfStages()
                    FS_Str_Excav = 0
                    SynthFS_Used = False

                    If s.Walls(0).Stages(k).UseWallFS = True Then
                        SynthFS_Used = True
                        FS_Str_Excav = s.Walls(0).Stages(k).FS_STR_Wall
                    End If

                    s.Return_TempUserCode(k, w_selected_stage, user_code_Excav)

                    If user_code_Excav.Cases(0).UseWallFS = True Then
                        SynthFS_Used = True
                        FS_Str_Excav = user_code_Excav.Cases(0).F_Wall
                        UnitConversions.ProjectName = "     Over-ride FS for stage: " & k & " to be: " & FS_Str_Excav & vbNewLine
                        UnitConversions.Update_TXTbox(tmpTxtBox, UnitConversions.ProjectName)

                        If Not tmpWriteText Is Nothing Then tmpWriteText.WriteMSG("             - " & UnitConversions.ProjectName)
                    End If

                    ' The lagging FS is the larger of the wall FS and the driving-earth factor
                    ' when that factor is positive. For example, FS 1.3 and F_DriveEarth 1.5 give
                    ' 1.5, and with no FS flag set, 0 and 1.5 also give 1.5.
                    tmp_fs_str = FS_Str_Excav
                    If user_code_Excav.Cases(0).F_DriveEarth > 0 Then
                        tmp_fs_str = Math.Max(tmp_fs_str, user_code_Excav.Cases(0).F_DriveEarth)
                    End If


                    ' Every wall's concrete-lagging min/max checks are reset in each stage, but
                    ' only contiguous pile walls are then designed.
                    For l As Integer = 0 To s.GetNumberOfWalls()
                        Call ConcLagging.ResetConcLaggingMinMaxRchecks(s.Walls(l).Settings.ResultsBx)

                        If s.Walls(l).MyWall.WallType() = CODE_WALL_TYPE.CONTIGUOUS_PILE_WALL Then
                            Call LaggingDesign.Lagging_Design(s.Walls(l).Settings, k, s.Walls(l).Stages(k), tmp.TimberLaggings, tmp.ConcreteLaggings, s.ProjectInfo, SynthFS_Used, tmp_fs_str, s.GetWallSection(l, tmp), tmp)
                        End If
                    Next


                Next
            End If


            If s.Walls(ii).MyWall.WallType() = CODE_WALL_TYPE.NON_KEYED_STEEL_SHEET_PILE And IsAllowableStressMethod Then

                For k = 0 To s.GetNumberOfStages()
                    FS_Str_Excav = 0
                    SynthFS_Used = False


                    If s.Walls(0).Stages(k).UseWallFS = True Then
                        SynthFS_Used = True
                        FS_Str_Excav = s.Walls(0).Stages(k).FS_STR_Wall
                    End If

                    s.Return_TempUserCode(k, w_selected_stage, user_code_Excav)

                    If user_code_Excav.Cases(0).UseWallFS = True Then
                        SynthFS_Used = True
                        FS_Str_Excav = user_code_Excav.Cases(0).F_Wall
                        UnitConversions.ProjectName = "     Over-ride FS for stage: " & k & " to be: " & FS_Str_Excav & vbNewLine
                        UnitConversions.Update_TXTbox(tmpTxtBox, UnitConversions.ProjectName)

                        If Not tmpWriteText Is Nothing Then tmpWriteText.WriteMSG("             - " & UnitConversions.ProjectName)
                    End If

                    tmp_fs_str = FS_Str_Excav


                    If user_code_Excav.Cases(0).F_DriveEarth > 0 Then
                        tmp_fs_str = Math.Max(tmp_fs_str, user_code_Excav.Cases(0).F_DriveEarth)
                    End If


                    Call WallDesign.Vcapacity_PlainPileWall(k, s.GetWallSection(ii, tmp), s.ProjectInfo.UnitSystem, s.ProjectInfo, True, FS_Str_Excav, s.Walls(ii).Settings.RES, False)
                Next

            End If


            Try
                ' The concrete code index may be replaced by a service code before it selects the
                ' material code passed to each anchor.
                ConcDesignCode = s.ConcCodeIndex
                If s.UseServiceConcreteCodeIfApplicable = True Then
                    ConcDesignCode = s.ExamineIfServiceConcreteCodeCanBeApplied(ConcDesignCode, w_selected_stage)
                End If
                If Not s.Anchors Is Nothing Then
                    ' Only anchors attached to wall ii are checked. Each anchor's failure is
                    ' caught on its own, so the remaining anchors are still processed.
                    For k = 0 To s.Anchors.Count - 1
                        Try
                            If s.Anchors(k).WallIndex = ii Then
                                s.Anchors(k).CalculateCapacity(k, w_selected_stage, s, IsUsed, SlabDesign.MaterialCodes(ConcDesignCode), tmp.Walls, tmp)
                            End If
                        Catch verEx2 As Exception


                        End Try
                    Next
                End If
            Catch verEx As Exception


            End Try
        End If

        ' Support checks run whenever springs or FE are in use, even when SkipWallDesign skipped
        ' the wall design.
        If s.UseSprings Or s.UseFE() Then
            UpdateSupportChecks(s, tmpTxtBox, ii, w_selected_stage, tmp_fs, IsUsed, UseFS, SupportString, SpringCode, tmpWriteText, tmp)
        End If

        If UnitConversions.AutoSave Then
            ' Tunnel checks depend on UnitConversions.AutoSave. With Option Strict Off, the Object
            ' passed as tmpTxtBox is converted to TextBox at this call, and an object of another
            ' type raises InvalidCastException.
            UpdatetunnelChecks(s, tmpTxtBox, ii, w_selected_stage, tmp_fs, IsUsed, UseFS, SupportString, SpringCode, tmpWriteText, tmp)
        End If


    End Sub

    ''' <summary>
    ''' For each stage, logs a progress line, loads that stage's code set into tmpFS and runs
    ''' TunnelData.Update_TunnelDesign for wall sel_ii with the design section's loads, boring and
    ''' sleeves. Both UseMultipleCodes branches perform the same steps. An exception in one stage is
    ''' swallowed, so later stages still run.
    ''' </summary>
    Public Sub UpdatetunnelChecks(ByRef s As SummaryTableBuilder.DesignSection, ByRef tmpTxtBox As TextBox, ByRef sel_ii As Integer, ByRef w_selected_stage As Integer, ByRef tmpFS As SoilCodeDefaults.SoilCodeSet, ByRef tmpFS_STR As Integer,
                            ByRef UseFS As Boolean, ByRef WaterStr As String, ByRef SpringStr As String, ByRef tmpWriteText As FileUtilities.LogFile, ByRef tmp As CountryLookup.ProjectModel)

        Dim kk As Integer

        For kk = 0 To s.GetNumberOfStages()

            If s.Walls(0).Stages(kk).UseMultipleCodes = False Then
                Try

                    UnitConversions.ProjectName = "Code Check on Tunnel Design for stage: " & kk & " ... " & vbNewLine
                    UnitConversions.Update_TXTbox(tmpTxtBox, UnitConversions.ProjectName)
                    If Not tmpWriteText Is Nothing Then tmpWriteText.WriteMSG("             - " & UnitConversions.ProjectName)

                    ' tmpFS is refilled before each design call because the same set is reused for
                    ' every stage.
                    s.Return_TempUserCode(kk, w_selected_stage, tmpFS)

                    TunnelData.Update_TunnelDesign(kk, s.DistributedLoads, s.Walls(sel_ii).MyWall, tmp.Borings(s.BoringIndex), tmp.GeneralInfo.UnitSystem, tmp.Sleeves, tmpFS,
                                    s, tmpFS_STR, UseFS, False, WaterStr, SpringStr, tmp)

                Catch ex As Exception

                End Try
            ElseIf s.Walls(0).Stages(kk).UseMultipleCodes = True Then
                Try

                    UnitConversions.ProjectName = "Code Check on Tunnel Design for stage: " & kk & " ... " & vbNewLine
                    UnitConversions.Update_TXTbox(tmpTxtBox, UnitConversions.ProjectName)
                    If Not tmpWriteText Is Nothing Then tmpWriteText.WriteMSG("             - " & UnitConversions.ProjectName)

                    s.Return_TempUserCode(kk, w_selected_stage, tmpFS)

                    TunnelData.Update_TunnelDesign(kk, s.DistributedLoads, s.Walls(sel_ii).MyWall, tmp.Borings(s.BoringIndex), tmp.GeneralInfo.UnitSystem, tmp.Sleeves, tmpFS,
                                    s, tmpFS_STR, UseFS, False, WaterStr, SpringStr, tmp)

                Catch ex As Exception

                End Try
            End If
        Next

    End Sub
    ''' <summary>Wall.WallType codes the code checks name (3 tangent/contiguous pile wall, 1 sheet pile wall)</summary>
    Private Enum CODE_WALL_TYPE
        NON_KEYED_STEEL_SHEET_PILE = 1
        CONTIGUOUS_PILE_WALL = 3
    End Enum
End Module
