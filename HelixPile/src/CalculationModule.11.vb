Partial Module CalculationModule
    Partial Public Class CommandHandler
        ''' <summary>
        ''' Resolves iDS to its parent section, decides whether the change covers all stages, builds
        ''' the wall list, and passes everything to Update_Calc_CommandNewDS on the parent. Any
        ''' exception in these steps is caught and dropped, so updates already written stay in
        ''' place.
        ''' </summary>
        Public Shared Sub ApplyUpdateCommandWithAsk(ByRef x As CountryLookup.ProjectModel, ByRef iDS As Integer, ByRef nMaxStagesOnCommand As Integer _
                                            , ByVal ItemUpdateOption As Integer, ByVal Lock_or_Unlock As Boolean, ByVal IndexWallToLock As Integer _
                                            , UpdateWallCheckboxes As Boolean, WallestToUpdate As List(Of Integer) _
                                            , ByRef ItemToUpdate_Value As Integer, ByVal PhaseTypeDS As Integer, ByVal strName_Phase As String, ByVal strName_Form As String,
                                                Optional ByVal ShowAskPrompt As Boolean = True, Optional ByRef AskApplyToAllStages As Boolean = False)

            Dim MyDSparent As Integer
            Try


                MyDSparent = iDS
                MyDSparent = MOD_DesignSection.GetMyDSparent(x.DesignSections, MyDSparent)

                Dim ApplyUpdateToAllStages As Boolean = False
                Dim str As String = ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(3369))
                ' A parent with GetNumberOfStages 0 always updates "all stages". With stages,
                ' ShowAskPrompt shows str with strName_Phase as the title. Without the prompt, the
                ' AskApplyToAllStages value carried over from an earlier call decides.
                If x.DesignSections(MyDSparent).GetNumberOfStages > 0 Then
                    If ShowAskPrompt Then
                        Dim Case_Result As Integer = MsgBox(str, MsgBoxStyle.YesNo, strName_Phase)
                        If Case_Result = MsgBoxResult.Yes Then
                            ApplyUpdateToAllStages = True
                        End If
                    ElseIf AskApplyToAllStages Then
                        ApplyUpdateToAllStages = True
                    End If
                Else
                    ApplyUpdateToAllStages = True
                End If

                ' The caller's list is copied, never modified. A null or empty list becomes {0}.
                Dim WallListToUpdate = New List(Of Integer)
                If Not WallestToUpdate Is Nothing Then WallListToUpdate.AddRange(WallestToUpdate)
                If WallListToUpdate.Count = 0 Then WallListToUpdate.Add(0)
                ' UpdateWallCheckboxes replaces the list with 0 through GetNumberOfWalls
                ' inclusive, counted on x.DesignSections(iDS). For example, 2 gives {0,1,2}.
                If UpdateWallCheckboxes Then
                    WallListToUpdate.Clear()
                    Dim nw As Integer = x.DesignSections(iDS).GetNumberOfWalls
                    For i = 0 To nw
                        WallListToUpdate.Add(i)
                    Next
                End If


                Update_Calc_CommandNewDS(x.DesignSections(MyDSparent), nMaxStagesOnCommand, ItemUpdateOption, Lock_or_Unlock, IndexWallToLock, ApplyUpdateToAllStages _
                                       , UpdateWallCheckboxes, WallListToUpdate, ItemToUpdate_Value)
                ' After a prompted Yes, the ByRef AskApplyToAllStages returns True. A later call
                ' with ShowAskPrompt False can then reuse the answer without asking again.
                If ShowAskPrompt And ApplyUpdateToAllStages Then
                    AskApplyToAllStages = True
                End If


            Catch ex As Exception

            End Try

        End Sub
        ''' <summary>
        ''' Calls the single-wall overload once per list entry, in order, with the same option,
        ''' flags and value each time.
        ''' </summary>
        Public Shared Sub Update_Calc_CommandNewDS(ByRef x As SummaryTableBuilder.DesignSection, ByVal iStage As Integer _
                                            , ByVal ItemUpdateOption As Integer, ByVal Lock_or_Unlock As Boolean, ByVal IndexWallToLock As Integer _
                                            , ByVal ApplyUpdateToAllStages As Boolean, UpdateWallCheckboxes As Boolean, WallestToUpdate As List(Of Integer) _
                                            , ByRef ItemToUpdate_Value As Integer)

            For i = 0 To WallestToUpdate.Count - 1
                Update_Calc_CommandNewDS(x, iStage, ItemUpdateOption, Lock_or_Unlock, IndexWallToLock, ApplyUpdateToAllStages,
                                           UpdateWallCheckboxes, WallestToUpdate(i), ItemToUpdate_Value)
            Next

        End Sub
        ''' <summary>
        ''' Applies one option code to a block of walls and stages. The stage range is iStage alone,
        ''' or 0 to GetNumberOfStages when ApplyUpdateToAllStages is set. The wall range is
        ''' WallestToUpdate alone, or 0 to GetNumberOfWalls when UpdateWallCheckboxes is set. Most
        ''' codes are compared with BinaryResources values, so the mapping follows that table. Some
        ''' settings are written to wall 0 and copied to the other walls, or loop over all walls or
        ''' stages themselves, whatever the range.
        ''' </summary>
        Public Shared Sub Update_Calc_CommandNewDS(ByRef x As SummaryTableBuilder.DesignSection, ByVal iStage As Integer _
                                            , ByVal ItemUpdateOption As Integer, ByVal Lock_or_Unlock As Boolean, ByVal IndexWallToLock As Integer _
                                            , ByVal ApplyUpdateToAllStages As Boolean, UpdateWallCheckboxes As Boolean, WallestToUpdate As Integer _
                                            , ByRef ItemToUpdate_Value As Integer)

            ' The stage range is captured before the loop reuses iStage as its counter. The final
            ' lining loop uses these same saved bounds.
            Dim iStartStageToUpdate As Integer = iStage, iStopStageToUpdate As Integer = iStage

            If ApplyUpdateToAllStages Then
                iStartStageToUpdate = 0
                iStopStageToUpdate = x.GetNumberOfStages
            End If
            Dim K As Double
            Dim nTotWalls As Integer = x.GetNumberOfWalls
            Dim iStartWallToUpdate As Integer = WallestToUpdate, iStopWallToUpdate As Integer = WallestToUpdate
            If UpdateWallCheckboxes Then
                iStartWallToUpdate = 0
                iStopWallToUpdate = nTotWalls
            End If
            For iWall = iStartWallToUpdate To iStopWallToUpdate
                For iStage = iStartStageToUpdate To iStopStageToUpdate
                    ' The KaC and KpC flags change only when the wall index is non-negative or
                    ' checkbox mode is on. With WallestToUpdate = -1 and no checkbox mode they are
                    ' skipped.
                    If (WallestToUpdate < 0) = False Or UpdateWallCheckboxes Then
                        Select Case ItemUpdateOption
                            Case BinaryResources.GetInt(78)
                                x.Walls(iWall).Stages(iStage).UseWallKaC = Lock_or_Unlock
                            Case BinaryResources.GetInt(79)
                                x.Walls(iWall).Stages(iStage).UseWallKpC = Lock_or_Unlock
                        End Select
                    End If
                    ' Every setting inside this block changes only when IndexWallToLock is 0 or
                    ' equals the constant at index 3.
                    If IndexWallToLock = 0 Or IndexWallToLock = BinaryResources.GetInt(3) Then
                        ' In VB, And binds tighter than Or. The test therefore accepts codes 0 to
                        ' 6, or any of the three resource codes listed after them.
                        If (ItemUpdateOption < 0) = False And (ItemUpdateOption > 6) = False Or ItemUpdateOption = BinaryResources.GetInt(295) Or ItemUpdateOption = BinaryResources.GetInt(379) Or ItemUpdateOption = BinaryResources.GetInt(405) Then
                            Select Case ItemUpdateOption
                                Case 0
                                    x.Walls(iWall).Stages(iStage).DriveMethod = 0
                                Case 1
                                    x.Walls(iWall).Stages(iStage).DriveMethod = 1
                                Case 2
                                    x.Walls(iWall).Stages(iStage).DriveMethod = BinaryResources.GetInt(3)
                                Case 3
                                    x.Walls(iWall).Stages(iStage).DriveMethod = BinaryResources.GetInt(2)
                                Case 4
                                    x.Walls(iWall).Stages(iStage).DriveMethod = BinaryResources.GetInt(16)
                                Case 5
                                    x.Walls(iWall).Stages(iStage).DriveMethod = BinaryResources.GetInt(15)
                                Case 6
                                    x.Walls(iWall).Stages(iStage).DriveMethod = 6
                                Case BinaryResources.GetInt(295)
                                    x.Walls(iWall).Stages(iStage).DriveMethod = BinaryResources.GetInt(19)
                                Case BinaryResources.GetInt(379)
                                    x.Walls(iWall).Stages(iStage).DriveMethod = BinaryResources.GetInt(20)
                                Case BinaryResources.GetInt(405)
                                    x.Walls(iWall).Stages(iStage).DriveMethod = BinaryResources.GetInt(23)
                            End Select
                        End If
                        If ItemUpdateOption = BinaryResources.GetInt(290) Then
                            x.Walls(iWall).Stages(iStage).DriveMethod = BinaryResources.GetInt(18)
                        End If
                        If ItemUpdateOption = BinaryResources.GetInt(18) Then
                            x.Walls(iWall).Stages(iStage).UseWallFRA = Lock_or_Unlock
                        End If

                        ' Accepts codes from the constant at index 19 to the one at index 22
                        ' inclusive. The arms match index 19 plus 0 to 3 and give passive methods
                        ' 1, 0, and the constants at indices 3 and 2.
                        If (ItemUpdateOption < BinaryResources.GetInt(19)) = False And (ItemUpdateOption > BinaryResources.GetInt(22)) = False Then
                            Select Case ItemUpdateOption
                                Case BinaryResources.GetInt(19)
                                    x.Walls(iWall).Stages(iStage).PassiveMethod = 1
                                Case BinaryResources.GetInt(19) + 1
                                    x.Walls(iWall).Stages(iStage).PassiveMethod = 0
                                Case BinaryResources.GetInt(19) + 2
                                    x.Walls(iWall).Stages(iStage).PassiveMethod = BinaryResources.GetInt(3)
                                Case BinaryResources.GetInt(19) + 3
                                    x.Walls(iWall).Stages(iStage).PassiveMethod = BinaryResources.GetInt(2)
                            End Select
                        End If

                        If ItemUpdateOption = BinaryResources.GetInt(342) Then x.Walls(iWall).Stages(iStage).PassiveMethod = BinaryResources.GetInt(15)
                        If ItemUpdateOption = BinaryResources.GetInt(288) Then x.Walls(iWall).Stages(iStage).PassiveMethod = BinaryResources.GetInt(16)
                        If ItemUpdateOption = BinaryResources.GetInt(286) Then x.Walls(iWall).Stages(iStage).FactorSet.ConsiderArching = Lock_or_Unlock
                        If ItemUpdateOption = BinaryResources.GetInt(291) Then x.Walls(iWall).Stages(iStage).aw = Lock_or_Unlock
                        If ItemUpdateOption = BinaryResources.GetInt(285) Then x.Walls(iWall).Stages(iStage).ak = Lock_or_Unlock
                        If ItemUpdateOption = BinaryResources.GetInt(363) Then x.Walls(iWall).Stages(iStage).at = Lock_or_Unlock
                        If ItemUpdateOption = BinaryResources.GetInt(23) Then x.Walls(iWall).Stages(iStage).UseWallFRP = Lock_or_Unlock
                        ' The water mode is written to wall 0 for this stage whatever iWall is,
                        ' then copied to walls 1 and up, so every wall shares one mode.
                        If (ItemUpdateOption < BinaryResources.GetInt(24)) = False And (ItemUpdateOption > BinaryResources.GetInt(27)) = False Or ItemUpdateOption = BinaryResources.GetInt(331) Or ItemUpdateOption = BinaryResources.GetInt(376) Or ItemUpdateOption = BinaryResources.GetInt(344) Or ItemUpdateOption = BinaryResources.GetInt(305) Then
                            Select Case ItemUpdateOption
                                Case BinaryResources.GetInt(24) : x.Walls(0).Stages(iStage).WaterData.Mode = 1
                                Case BinaryResources.GetInt(24) + 1 : x.Walls(0).Stages(iStage).WaterData.Mode = BinaryResources.GetInt(3)
                                Case BinaryResources.GetInt(24) + 2 : x.Walls(0).Stages(iStage).WaterData.Mode = BinaryResources.GetInt(2)
                                Case BinaryResources.GetInt(24) + 3 : x.Walls(0).Stages(iStage).WaterData.Mode = BinaryResources.GetInt(15)
                                Case BinaryResources.GetInt(331) : x.Walls(0).Stages(iStage).WaterData.Mode = BinaryResources.GetInt(16)
                                Case BinaryResources.GetInt(376) : x.Walls(0).Stages(iStage).WaterData.Mode = 6
                                Case BinaryResources.GetInt(344) : x.Walls(0).Stages(iStage).WaterData.Mode = BinaryResources.GetInt(18)
                                Case BinaryResources.GetInt(305) : x.Walls(0).Stages(iStage).WaterData.Mode = BinaryResources.GetInt(19)
                            End Select
                            If x.GetNumberOfWalls > 0 Then
                                For i = 1 To x.GetNumberOfWalls
                                    x.Walls(i).Stages(iStage).WaterData.Mode = x.Walls(0).Stages(iStage).WaterData.Mode
                                Next
                            End If
                        End If

                        If ItemUpdateOption = BinaryResources.GetInt(396) Then
                            x.Walls(iWall).Stages(iStage).UseNetWaterForceMethod = Lock_or_Unlock
                        End If

                        If ItemUpdateOption = BinaryResources.GetInt(1086) Then x.Walls(iWall).Stages(iStage).an = BinaryResources.GetInt(3)
                        If ItemUpdateOption = BinaryResources.GetInt(364) Then x.Walls(iWall).Stages(iStage).an = BinaryResources.GetInt(15)
                        If ItemUpdateOption = BinaryResources.GetInt(297) Then x.Walls(iWall).Stages(iStage).an = BinaryResources.GetInt(16)
                        If ItemUpdateOption = BinaryResources.GetInt(410) Then x.Walls(iWall).Stages(iStage).an = 6
                        If ItemUpdateOption = BinaryResources.GetInt(350) Then x.Walls(iWall).Stages(iStage).cd = Lock_or_Unlock
                        If ItemUpdateOption = BinaryResources.GetInt(389) Then x.Walls(iWall).Stages(iStage).Calculate_AxialGEO = Lock_or_Unlock
                        If ItemUpdateOption = BinaryResources.GetInt(359) Then x.Walls(iWall).Stages(iStage).ce = Lock_or_Unlock
                        ' EQ_Use is set on iWall and then, when there are further walls, on every
                        ' wall for this stage.
                        If ItemUpdateOption = BinaryResources.GetInt(28) Then
                            x.Walls(iWall).Stages(iStage).EQ_Use = Lock_or_Unlock
                            If x.GetNumberOfWalls > 0 Then
                                For i = 0 To x.GetNumberOfWalls
                                    x.Walls(i).Stages(iStage).EQ_Use = Lock_or_Unlock
                                Next
                            End If
                        End If
                        If ItemUpdateOption = BinaryResources.GetInt(14) Then x.Walls(iWall).Stages(iStage).g = Lock_or_Unlock
                        If ItemUpdateOption = BinaryResources.GetInt(66) Then x.Auto_Redesign_Supports = Lock_or_Unlock
                        Dim AccLat As Integer = BinaryResources.GetInt(72)
                        ' The window runs from AccLat to AccLat plus the constant at index 3.
                        ' AccLat gives 0, AccLat+1 gives that constant, and AccLat plus that
                        ' constant gives 1. A code inside the window that matches no arm changes
                        ' nothing.
                        If (ItemUpdateOption < AccLat) = False And (ItemUpdateOption > AccLat + BinaryResources.GetInt(3)) = False Then
                            Select Case ItemUpdateOption
                                Case AccLat
                                    x.Walls(iWall).Stages(iStage).l = 0
                                Case AccLat + 1
                                    x.Walls(iWall).Stages(iStage).l = BinaryResources.GetInt(3)
                                Case AccLat + BinaryResources.GetInt(3)
                                    x.Walls(iWall).Stages(iStage).l = 1
                            End Select
                        End If
                        ' The code at index 364 is also tested earlier for an, so that one code
                        ' sets both an and l to the constant at index 15.
                        If ItemUpdateOption = BinaryResources.GetInt(364) Then x.Walls(iWall).Stages(iStage).l = BinaryResources.GetInt(15)
                        If ItemUpdateOption = BinaryResources.GetInt(257) Then x.Walls(iWall).Stages(iStage).l = BinaryResources.GetInt(2)
                        ' Codes 75 and 76 switch an between 0 and, respectively, 1 or the constant
                        ' at index 2, depending on Lock_or_Unlock.
                        If ItemUpdateOption = BinaryResources.GetInt(75) Then
                            If Lock_or_Unlock Then
                                x.Walls(iWall).Stages(iStage).an = 1
                            Else
                                x.Walls(iWall).Stages(iStage).an = 0
                            End If
                        End If
                        If ItemUpdateOption = BinaryResources.GetInt(76) Then
                            If Lock_or_Unlock Then
                                x.Walls(iWall).Stages(iStage).an = BinaryResources.GetInt(2)
                            Else
                                x.Walls(iWall).Stages(iStage).an = 0
                            End If
                        End If

                        If ItemUpdateOption = BinaryResources.GetInt(43) Then x.Walls(iWall).Stages(iStage).Use_UserTiebackGEOFS = Lock_or_Unlock
                        ' ey, like SlopeCharacterize below, takes ItemToUpdate_Value instead of
                        ' Lock_or_Unlock.
                        If ItemUpdateOption = BinaryResources.GetInt(256) Then x.Walls(iWall).Stages(iStage).ey = ItemToUpdate_Value

                        Select Case ItemUpdateOption
                            Case BinaryResources.GetInt(54) : x.Walls(iWall).Stages(iStage).fp = 1
                            Case BinaryResources.GetInt(54) + 1 : x.Walls(iWall).Stages(iStage).fp = 0
                            Case BinaryResources.GetInt(54) + 2 : x.Walls(iWall).Stages(iStage).fp = BinaryResources.GetInt(3)
                            Case BinaryResources.GetInt(54) + 3 : x.Walls(iWall).Stages(iStage).fp = BinaryResources.GetInt(2)
                            Case BinaryResources.GetInt(54) + 4 : x.Walls(iWall).Stages(iStage).fp = BinaryResources.GetInt(15)
                        End Select
                    End If

                    ' Sits outside the IndexWallToLock test. It is a section-level setting,
                    ' rewritten with the same value on every wall and stage pass.
                    If ItemUpdateOption = BinaryResources.GetInt(42) Then x.AnalysisSettings.Use_Toe_FS = Lock_or_Unlock

                    ' jf is set on wall 0 for every stage, whatever the stage range, and then
                    ' copied to all other walls.
                    If ItemUpdateOption = BinaryResources.GetInt(67) Then
                        For i = 0 To x.GetNumberOfStages
                            x.Walls(0).Stages(i).jf = Lock_or_Unlock
                            If x.GetNumberOfWalls > 0 Then
                                For j = 1 To x.GetNumberOfWalls
                                    x.Walls(j).Stages(i).jf = x.Walls(0).Stages(i).jf
                                Next
                            End If
                        Next
                    End If
                    ' jg is set on every wall for the current stage only.
                    If ItemUpdateOption = BinaryResources.GetInt(68) Then
                        For j = 0 To x.GetNumberOfWalls
                            x.Walls(j).Stages(iStage).jg = Lock_or_Unlock
                        Next
                    End If
                    ' The undrained mode is set on wall 0 and copied to the other walls. When
                    ' UnitConversions.IsCalculated is true, ResetCalculated runs on wall 0's
                    ' stages so existing results are cleared.
                    If (ItemUpdateOption < BinaryResources.GetInt(69)) = False And (ItemUpdateOption > BinaryResources.GetInt(71)) = False Then
                        Select Case ItemUpdateOption
                            Case BinaryResources.GetInt(69)
                                x.Walls(0).Stages(iStage).UndrainedAnalysis = 1
                            Case BinaryResources.GetInt(69) + 1
                                x.Walls(0).Stages(iStage).UndrainedAnalysis = 0
                            Case BinaryResources.GetInt(69) + 2
                                x.Walls(0).Stages(iStage).UndrainedAnalysis = BinaryResources.GetInt(3)
                        End Select
                        If x.GetNumberOfWalls > 0 Then
                            For j = 1 To x.GetNumberOfWalls
                                x.Walls(j).Stages(iStage).UndrainedAnalysis = x.Walls(0).Stages(iStage).UndrainedAnalysis
                            Next
                        End If
                        If UnitConversions.IsCalculated Then
                            SummaryTableBuilder.ResetCalculated(x.Walls(0).Stages, 0, True)
                        End If
                    End If
                    If ItemUpdateOption = BinaryResources.GetInt(77) Then
                        x.Walls(iWall).Stages(iStage).WedgeSettingsData.UseWedgeOptimization = Lock_or_Unlock
                    End If
                    If ItemUpdateOption = BinaryResources.GetInt(80) Then
                        x.Walls(iWall).Stages(iStage).WaterData.UseLining = Lock_or_Unlock

                        ' Whether lining is turned on or off, both water values are raised to
                        ' their larger value. For example, PrimaryValue 3 and Z 5 both become 5.
                        ' The water Type is then set to the constant at index 3.
                        K = Math.Max(x.Walls(iWall).Stages(iStage).WaterData.PrimaryValue, x.Walls(iWall).Stages(iStage).WaterData.Z)
                        x.Walls(iWall).Stages(iStage).WaterData.PrimaryValue = K
                        x.Walls(iWall).Stages(iStage).WaterData.Z = K
                        x.Walls(iWall).Stages(iStage).WaterData.Type = BinaryResources.GetInt(3)

                    End If

                    If ItemUpdateOption = BinaryResources.GetInt(81) Then
                        x.Walls(iWall).Stages(iStage).IncludeWallFrictionForClays = Lock_or_Unlock
                    End If

                    If ItemUpdateOption = BinaryResources.GetInt(82) Then x.Walls(iWall).Stages(iStage).SlopeCharacterize = ItemToUpdate_Value
                Next
            Next

            ' Runs after every wall has been updated. For the lining option it pushes the lining
            ' booleans to the model once per stage in the saved range, not once per wall.
            For iStage = iStartStageToUpdate To iStopStageToUpdate
                Select Case ItemUpdateOption
                    Case BinaryResources.GetInt(80)
                        FlowBoundaryHelpers.Pass_LiningBooleansOnModel(x, iStage)
                End Select
            Next


        End Sub
        ''' <summary>
        ''' Applies the change to the parent of the section at index iStage, which is used here as a
        ''' section index, and resets that section's results. It then repeats the change for every
        ''' section linked to that parent, with prompts off.
        ''' </summary>
        Public Sub ApplyWallConditionDS(ByRef DesignSections() As SummaryTableBuilder.DesignSection, ByRef iStage As Integer, ByRef Lock_or_Unlock As Boolean _
                                        , ByRef IndexWallToLock As Integer, ByRef ItemUpdateOption As Integer _
                   , ByVal BothPressureCEw As Boolean, ByVal ApplyToAllSubComponents As Boolean, ByVal UpdateWallNotDesignsection As Boolean, ByVal ShowAskPrompt As Boolean)

            Dim iMyDS As Integer = MOD_DesignSection.GetMyDSparent(DesignSections, iStage) 'treat the changes here on the mayor ds then apply them to the others
            ApplyWallCondition(DesignSections(iMyDS), Lock_or_Unlock, IndexWallToLock, ItemUpdateOption _
                               , BothPressureCEw, ApplyToAllSubComponents, UpdateWallNotDesignsection, ShowAskPrompt)
            SummaryTableBuilder.ResetCalculatedDesignSection(DesignSections(iMyDS), False)
            '-----------------------------------------
            If DesignSections.GetUpperBound(0) > 0 Then
                For i = 0 To DesignSections.GetUpperBound(0)
                    If i <> iMyDS Then
                        If DesignSections(i).LinkToDesignSection And (DesignSections(i).LinkIndex = iMyDS) Then
                            ApplyWallCondition(DesignSections(i), Lock_or_Unlock, IndexWallToLock, ItemUpdateOption _
                               , False, ApplyToAllSubComponents, UpdateWallNotDesignsection, False)
                            SummaryTableBuilder.ResetCalculatedDesignSection(DesignSections(i), False)
                        End If
                    End If
                Next
            End If

        End Sub
        ''' <summary>
        ''' Writes ItemUpdateOption into the im field for a block of walls and stages.
        ''' IndexWallToLock serves as the stage index, and the wall range starts from
        ''' Lock_or_Unlock.
        ''' </summary>
        Public Sub ApplyWallCondition(ByRef MyDS As SummaryTableBuilder.DesignSection, ByRef Lock_or_Unlock As Boolean _
                                      , ByRef IndexWallToLock As Integer, ByRef ItemUpdateOption As Integer _
                   , ByRef BothPressureCEw As Boolean, ByRef ApplyToAllSubComponents As Boolean, ByRef UpdateWallNoDesignSection As Boolean, ByRef ShowAskPrompt As Boolean)

            ' VB's CInt turns True into -1 and False into 0. Both wall bounds take this value
            ' unless they are widened below.
            Dim StartWallToChange As Integer = CInt(Lock_or_Unlock <> False)
            Dim StopWallToChange As Integer = CInt(Lock_or_Unlock <> False)

            ' UpdateWallNoDesignSection widens the range to all walls. Otherwise, with a prompt
            ' and more than one wall, a Yes widens the range and sets the flag to True for the
            ' caller.
            If UpdateWallNoDesignSection Then
                StartWallToChange = 0
                StopWallToChange = MyDS.GetNumberOfWalls
            ElseIf ShowAskPrompt Then
                If MyDS.GetNumberOfWalls > 0 Then
                    Dim Case_Result As Integer = MsgBox("Apply value to all walls.", MsgBoxStyle.YesNo, UnitConversions.AppTitle & " Update model")
                    If Case_Result = MsgBoxResult.Yes Then
                        StartWallToChange = 0
                        StopWallToChange = MyDS.GetNumberOfWalls
                        UpdateWallNoDesignSection = True
                    End If
                End If
            End If

            Dim StartStageToChange As Integer = IndexWallToLock, StopStageToChange As Integer = IndexWallToLock
            'test if to apply to all stages:
            Dim RowMax As Integer = MyDS.GetNumberOfStages
            ' BothPressureCEw acts as the prompt switch, and ApplyToAllSubComponents may come back
            ' changed ByRef.
            AskApplyToAllStages(BothPressureCEw, ApplyToAllSubComponents, IndexWallToLock, StartStageToChange, StopStageToChange, RowMax)

            For j = StartWallToChange To StopWallToChange
                For i = StartStageToChange To StopStageToChange
                    MyDS.Walls(j).Stages(i).im = ItemUpdateOption

                Next
            Next

        End Sub
        ''' <summary>
        ''' Decides the stage range. The prompt appears only when nStages &gt; 0. Yes sets the range
        ''' to 0 through nStages and the flag to True; No sets the flag to False and leaves the
        ''' range as given. Without a prompt, a True flag selects the full range. A prompt with
        ''' nStages 0 changes nothing, and iStage is never read.
        ''' </summary>
        Public Sub AskApplyToAllStages(ByRef AskPrompt As Boolean, ByRef ApplyToAllStages As Boolean, ByRef iStage As Integer _
                                       , ByRef StartStageToChange As Integer, ByRef StopStageToChange As Integer, ByRef nStages As Integer)

            If AskPrompt Then
                If nStages > 0 Then
                    Dim Case_Result As Integer = MsgBox(TextDecoder.Decode("", 59856), MsgBoxStyle.YesNo, UnitConversions.AppTitle & TextDecoder.Decode("", 60612))
                    If Case_Result = MsgBoxResult.Yes Then
                        StartStageToChange = 0
                        StopStageToChange = nStages
                        ApplyToAllStages = True
                    Else
                        ApplyToAllStages = False
                    End If
                End If
            ElseIf ApplyToAllStages Then
                StartStageToChange = 0
                StopStageToChange = nStages
            End If

        End Sub
        Public Sub ApplyPerformConsolidationDS(ByRef DesignSections() As SummaryTableBuilder.DesignSection, ByRef iDS As Integer, ByRef iStartStage As Integer _
                                               , ByRef iStopStage As Integer, ByRef PerformConsolidation As Boolean _
                                               , ByVal AskPrompt As Boolean, ByVal ApplyToAllStages As Boolean)

            ' The stage range is decided once, on the parent, and reused unchanged for every
            ' linked section, so the children are never prompted.
            Dim iMyDS As Integer = MOD_DesignSection.GetMyDSparent(DesignSections, iDS)
            Dim StartStageToChange As Integer = iStartStage
            Dim StopStageToChange As Integer = iStopStage
            Dim RowMax As Integer = DesignSections(iMyDS).GetNumberOfStages
            AskApplyToAllStages(AskPrompt, ApplyToAllStages, iStartStage, StartStageToChange, StopStageToChange, RowMax)
            ApplyPerformConsolidation(DesignSections(iMyDS), StartStageToChange, StopStageToChange, PerformConsolidation)
            SummaryTableBuilder.ResetCalculatedDesignSection(DesignSections(iMyDS), False)
            If DesignSections.GetUpperBound(0) > 0 Then
                For i = 0 To DesignSections.GetUpperBound(0)
                    If i <> iMyDS Then
                        If DesignSections(i).LinkToDesignSection And (DesignSections(i).LinkIndex = iMyDS) Then
                            ApplyPerformConsolidation(DesignSections(i), StartStageToChange, StopStageToChange, PerformConsolidation)
                            SummaryTableBuilder.ResetCalculatedDesignSection(DesignSections(i), False)
                        End If
                    End If
                Next
            End If

        End Sub
        ''' <summary>
        ''' Sets [in] on every wall for each stage in the inclusive range. When it is True, ga is
        ''' also set to the constant at index 2 and io to False; False leaves ga and io as they
        ''' were. A start above the stop does nothing.
        ''' </summary>
        Public Sub ApplyPerformConsolidation(ByRef MyDS As SummaryTableBuilder.DesignSection, ByRef iStartStage As Integer _
                                             , ByRef iStopStage As Integer, ByRef PerformConsolidation As Boolean)

            For iStage = iStartStage To iStopStage
                For iWall = 0 To MyDS.GetNumberOfWalls
                    MyDS.Walls(iWall).Stages(iStage).[in] = PerformConsolidation
                    If PerformConsolidation Then
                        MyDS.Walls(iWall).Stages(iStage).ga = BinaryResources.GetInt(2)
                        MyDS.Walls(iWall).Stages(iStage).io = False
                    End If
                Next
            Next

        End Sub


        ''' <summary>
        ''' Builds the lists of excavation levels and tieback elevations by stepping from the top of
        ''' the right surface towards RetainElev. It then hands them to the list overload, which
        ''' adds the wall, the stages and the tiebacks.
        ''' </summary>
        Public Sub AddTiebackWallTierOnRight(ByRef x As CountryLookup.ProjectModel, ByRef MyDS As SummaryTableBuilder.DesignSection, ByRef iWall As Integer _
                                             , ByRef RetainElev As Double, ByRef L As Double, ByRef STA As Double _
                                             , ByRef Amax As Double, ByRef hWaterlevel As Double, ByRef Phreaticlevel As Double _
                                             , Optional ByRef NumberOfTiebacks As Integer = 1)

            Dim nStages As Integer = MyDS.GetNumberOfStages
            Dim nWalls = MyDS.GetNumberOfWalls
            ' The start Y is the last right-surface point of the last wall in the last stage,
            ' minus STA.
            Dim L_UpperPhreaticLevel = MyDS.Walls(nWalls).Stages(nStages).RightSurface(MyDS.Walls(nWalls).Stages(nStages).RightSurface.GetUpperBound(0)).Y - STA

            Dim WaterRangeElev As New List(Of Double)
            Dim ELColorThisRange, ELFilteredIRange As New List(Of Double)
            Dim FilteredColorRange As New List(Of Double)
            Dim ssLine As New List(Of Integer)
            Dim WtColor As Double = BinaryResources.GetDouble(377)
            Dim GwColor As Double = BinaryResources.GetDouble(326)
            ' WtColor and GwColor fill ELColorThisRange and FilteredColorRange. Their sum later
            ' sets each tieback's projected length. A UnitSystem above 0 selects the other pair of
            ' constants.
            If MyDS.ProjectInfo.UnitSystem > 0 Then
                WtColor = BinaryResources.GetDouble(92)
                GwColor = BinaryResources.GetDouble(94)
            End If
            Dim Y As Double = L_UpperPhreaticLevel
            Dim dY As Double = -Amax
            ' dY is -Amax. dYPositive compares dY with the constant at index 8 and decides which
            ' side of RetainElev keeps the loop running.
            Dim dYPositive As Boolean = dY >= BinaryResources.GetDouble(8)
            Do While If(dYPositive, Y <= RetainElev, Y >= RetainElev)
                ' The loop ends early once Y is at or below RetainElev plus hWaterlevel times the
                ' constant at index 83.
                If Y <= RetainElev + hWaterlevel * BinaryResources.GetDouble(83) Then
                    Exit Do
                End If

                ' Each pass records Y minus hWaterlevel as an excavation level and Y as a tieback
                ' elevation. It also adds the two length parts and a 0 to ssLine.
                ELFilteredIRange.Add(Y - hWaterlevel)
                WaterRangeElev.Add(Y)
                ELColorThisRange.Add(WtColor)
                FilteredColorRange.Add(GwColor)
                ssLine.Add(0)
                Y += dY
            Loop
            ' RetainElev is appended after the loop, so ELFilteredIRange holds one more entry than
            ' the other lists. For example, three passes give four excavation levels and three
            ' tieback elevations, and the last excavation reaches RetainElev.
            ELFilteredIRange.Add(RetainElev)
            ' L is forwarded as the new wall's length, the constant at index 97 is passed as STA,
            ' and Phreaticlevel and NumberOfTiebacks are forwarded unchanged.
            AddTiebackWallTierOnRight(x, MyDS, iWall, L, BinaryResources.GetDouble(97), ELFilteredIRange, WaterRangeElev, ELColorThisRange _
                                      , FilteredColorRange, ssLine, Phreaticlevel, NumberOfTiebacks)

        End Sub
        ''' <summary>
        ''' Shifts the current last wall's right surface, adds a new wall with ADD_WALL_TO_RIGHT,
        ''' and gives it a top, a length, surfaces and water levels taken from its neighbour. It
        ''' then adds the tieback stages, clears fa, and resets the water tables of all tiered
        ''' walls.
        ''' </summary>
        Public Sub AddTiebackWallTierOnRight(ByRef x As CountryLookup.ProjectModel, ByRef MyDS As SummaryTableBuilder.DesignSection, ByRef iWall As Integer _
                                             , ByRef L As Double, ByRef STA As Double, ByRef ELFilteredIRange As List(Of Double) _
                                             , ByRef WaterRangeElev As List(Of Double), ByRef ELColorThisRange As List(Of Double) _
                                              , ByRef FilteredColorRange As List(Of Double) _
                                              , ByRef TieBackAtSteps As List(Of Integer) _
                                              , ByRef Phreaticlevel As Double _
                                              , Optional ByRef NumberOfTiebacks As Integer = 1)

            Dim nStages As Integer = MyDS.GetNumberOfStages
            Dim nWalls = MyDS.GetNumberOfWalls
            Dim imax As Integer
            Dim pi As Integer
            ' For every stage, the last right-surface point of the current last wall gets an X
            ' equal to that wall's X plus Phreaticlevel. This happens before the new wall exists.
            For iStage = 0 To nStages
                imax = MyDS.Walls(nWalls).Stages(iStage).RightSurface.GetUpperBound(0)
                MyDS.Walls(nWalls).Stages(iStage).RightSurface(imax).X = MyDS.Walls(nWalls).MyWall.X + Phreaticlevel

            Next

            Me.ADD_WALL_TO_RIGHT(MyDS, x)
            ' The counts are read again because ADD_WALL_TO_RIGHT changes them. From here on,
            ' nWalls indexes the new wall and nWalls - 1 the previous one.
            nStages = MyDS.GetNumberOfStages
            nWalls = MyDS.GetNumberOfWalls

            'set the level to the one just created
            MyDS.Walls(nWalls).MyWall.Top = MyDS.Walls(nWalls).Stages(nStages).GetSurfaceELleft
            MyDS.Walls(nWalls).MyWall.L = L
            ' Each stage's right surface is set to that stage's own left-surface elevation.
            For pi = 0 To nStages
                SetSurfaceLevelRight(MyDS, MyDS.Walls(nWalls).Stages(pi).GetSurfaceELleft, pi, nWalls, x, True)
            Next
            ' The new wall's Z and PrimaryValue both take the previous wall's PrimaryValue for the
            ' same stage.
            For pi = 0 To nStages
                MyDS.Walls(nWalls).Stages(pi).WaterData.Z = MyDS.Walls(nWalls - 1).Stages(pi).WaterData.PrimaryValue
                MyDS.Walls(nWalls).Stages(pi).WaterData.PrimaryValue = MyDS.Walls(nWalls - 1).Stages(pi).WaterData.PrimaryValue
            Next

            AddTiebacksAndStagesToWall(x, MyDS, iWall, nWalls, STA _
                                    , nStages, ELFilteredIRange, WaterRangeElev, ELColorThisRange, FilteredColorRange, TieBackAtSteps, NumberOfTiebacks)

            ' nStages was read before AddTiebacksAndStagesToWall added stages through AddStage,
            ' and that call leaves nStages unchanged. This loop therefore covers only the stages
            ' that existed before.
            For iStage = 0 To nStages
                MyDS.Walls(nWalls).Stages(iStage).fa = False
            Next
            'set water table on every column
            SetWaterTablesTieredWalls(MyDS, MyDS.Walls(0).Stages(0).WaterData.Z)

        End Sub

        ''' <summary>
        ''' For each entry in ELFilteredIRange it adds an excavation stage and, while tieback
        ''' elevations remain, a further stage with one tieback. For example, 4 levels and 3
        ''' elevations give seven new stages: excavate, tieback, excavate, tieback, excavate,
        ''' tieback, excavate. An empty SurfBarrierRangeElev adds nothing.
        ''' </summary>
        Public Sub AddTiebacksAndStagesToWall(ByRef x As CountryLookup.ProjectModel, ByRef MyDS As SummaryTableBuilder.DesignSection _
                                            , ByRef iWall As Integer, ByRef nWalls As Integer, ByRef STA As Double, ByRef nStages As Integer _
                                            , ByRef ELFilteredIRange As List(Of Double), ByRef SurfBarrierRangeElev As List(Of Double) _
                                            , ByRef ELColorThisRange As List(Of Double), ByRef FilteredColorRange As List(Of Double) _
                                            , ByRef TieBackAtSteps As List(Of Integer), Optional ByRef NumberOfTiebacks As Integer = 1)


            Dim nMyStages = MyDS.GetNumberOfStages
            If Not SurfBarrierRangeElev.Count = 0 Then 'no stages added if no barrier ranges are added
                Dim kF As Integer = -1
                Dim ub = SurfBarrierRangeElev.Count - 1
                ' SimulationElev is read once, from the previous wall's last stage, before any
                ' stage is added. It is reused for every new excavation stage.
                Dim SimulationElev As Double = MyDS.Walls(nWalls - 1).Stages(nMyStages).WaterData.PrimaryValue
                For ip = 0 To ELFilteredIRange.Count - 1
                    MyDS.AddStage(x, "")
                    nMyStages = MyDS.GetNumberOfStages
                    ' Surface and water levels are set only when NumberOfTiebacks is 1. With any
                    ' other count, the stage stays as AddStage created it.
                    If NumberOfTiebacks = 1 Then
                        SetSurfaceLevelRight(MyDS, ELFilteredIRange(ip), nMyStages, nWalls, x, True)
                        SetWaterLevelMultWalls(MyDS, -1, nMyStages, SimulationElev, False, nWalls)
                        MyDS.Walls(nWalls).Stages(nMyStages).WaterData.Z = SimulationElev
                        MyDS.Walls(nWalls - 1).Stages(nMyStages).WaterData.PrimaryValue = SimulationElev
                    End If
                    kF = kF + 1
                    If kF <= ub Then
                        MyDS.AddStage(x, "")
                        nMyStages = MyDS.GetNumberOfStages
                        ' Xt is the new wall's x at the tieback elevation. It is found through
                        ' xAtElev with the constant at index 9 and the matching x.Walls entry.
                        Dim stx = MyDS.Walls(nWalls).MyWall.xAtElev(SurfBarrierRangeElev(kF), BinaryResources.GetDouble(9), x.Walls(MyDS.Walls(nWalls).MyWall.MyWallIndex))
                        Dim Xt As Double = stx
                        ' The tieback runs at angle STA, converted with ToRadians, and its length
                        ' is ELColorThisRange(kF) plus FilteredColorRange(kF). The end point lies
                        ' length times cos to the left of the head and length times sin below it.
                        ' For example, length 10, STA 30 and head (50, 20) give (41.34, 15).
                        Dim Xb As Double = Xt - (ELColorThisRange(kF) + FilteredColorRange(kF)) * Math.Cos(GeometryHelpers.ToRadians(STA))
                        Dim Yt As Double = SurfBarrierRangeElev(kF) - (ELColorThisRange(kF) + FilteredColorRange(kF)) * Math.Sin(GeometryHelpers.ToRadians(STA))
                        ' The tieback is added to MyDS.Supports2 at the stage just created.
                        AddNewTieback(MyDS.Supports2, Xt, SurfBarrierRangeElev(kF), Xb, Yt, ELColorThisRange(kF), iWall, nWalls, -1, nMyStages, -1, MyDS, x)
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' For every stage and every wall except wall 0, Z becomes the lower of the left surface
        ''' and STA, and PrimaryValue the lower of the right surface and STA. For example, left 10,
        ''' right 6 and STA 8 give Z 8 and PrimaryValue 6. Wall 0 is left unchanged.
        ''' </summary>
        Public Sub SetWaterTablesTieredWalls(ByRef MyDS As SummaryTableBuilder.DesignSection, ByRef STA As Double)

            For iStage = 0 To MyDS.GetNumberOfStages
                For iWall = 1 To MyDS.GetNumberOfWalls
                    Dim Ek = MyDS.Walls(iWall).Stages(iStage).GetSurfaceELleft
                    Dim Ep = MyDS.Walls(iWall).Stages(iStage).GetSurfaceELright
                    MyDS.Walls(iWall).Stages(iStage).WaterData.Z = Math.Min(Ek, STA)
                    MyDS.Walls(iWall).Stages(iStage).WaterData.PrimaryValue = Math.Min(Ep, STA)

                Next
            Next

        End Sub

    End Class
End Module
