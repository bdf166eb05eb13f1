' Applies on/off and choice commands to a design section's per-stage wall settings, water settings
' and section-level flags. It also holds helpers that rewrite wall friction settings, spread the
' statistical option to linked sections, and route optimization commands. Apply_CalculationCommand
' walks one stage, or every stage when allStages is set. For each stage it writes the setting
' picked by commandId into the wall at index BinaryResources.GetInt(1), then, when the section
' uses a right wall, into the wall at index BinaryResources.GetInt(0), gated by designSide and by
' activeSide/forceSide. HandlePerformCommands passes optimize commands to HandleOptimize, which
' picks wall-embedment optimization or design-section optimization.
Option Strict Off
Imports System.Math

Partial Module CalculationModule
    Partial Public Class CommandHandler

#Region "Apply"
        ''' <summary>
        ''' Apply Calculation Command For Generated Calculation
        ''' </summary>
        ''' 
        Public Sub Apply_CalculationCommand(ByRef section As SummaryTableBuilder.DesignSection, ByVal stageIndex As Integer, ByVal commandId As Integer, ByVal enabled As Boolean, ByVal designSide As Integer, ByVal allStages As Boolean, ByVal forceSide As Boolean, ByVal activeSide As Integer, ByRef intValue As Integer)
            ' stageCount starts as the single stage index, but command 67 later overwrites it with
            ' the section's stage count for its own inner loop.
            Dim stage As Integer, firstStage As Integer, lastStage As Integer, stageCount As Integer 'for stages loop
            ' loopStage drives the every-stage loops; selectedStage holds section.CurrentStage for
            ' commands that act only on the stage the user is on, whatever the outer loop's stage
            ' is.
            Dim loopStage As Integer, selectedStage As Integer 'for stage no.

            ' By default the outer loop runs once, over stageIndex only, so a command changes just
            ' the stage it was issued for.
            stageCount = stageIndex : firstStage = stageIndex : lastStage = stageIndex
            If allStages Then
                'since it is undrained operation then we must apply command to all stages as following stages are identical in there properties 
                'but only their loading are different that why there cohesion is the same
                firstStage = BinaryResources.GetInt(1)
                ' With allStages the range widens to run from the resource first-stage value
                ' through GetNumberOfStages. Every block below is then repeated once per stage
                ' with the same commandId and enabled values.
                lastStage = section.GetNumberOfStages()
            End If
            ' Each block in this loop is an independent If or Select rather than one Else chain. A
            ' single commandId can therefore hit more than one block, and ids that match no block
            ' leave the stage unchanged.
            For stage = firstStage To lastStage
                ' Active-side settings are written only when activeSide equals the resource value
                ' or forceSide is set. VB's Or is not short-circuit, so both comparisons are
                ' always evaluated.
                If activeSide = BinaryResources.GetInt(1) Or forceSide = True Then
                    Select Case commandId
                        'UseWall KaC US In ACTIVE EQ
                        Case BinaryResources.GetInt(78)
                            section.Walls(BinaryResources.GetInt(1)).Stages(stage).UseWallKaC = enabled
                        Case BinaryResources.GetInt(79)
                            section.Walls(BinaryResources.GetInt(1)).Stages(stage).UseWallKpC = enabled
                    End Select
                End If
                'Design Parameters
                If designSide = BinaryResources.GetInt(1) Or designSide = BinaryResources.GetInt(3) Then
                    ' And binds tighter than Or in VB, so this reads as (inside the resource
                    ' range) Or resource 295 Or resource 379. The Case 0 to 6 labels below are
                    ' literal integers compared with commandId directly. The other labels are
                    ' resource values.
                    If (commandId >= BinaryResources.GetInt(1)) = True And (commandId <= BinaryResources.GetInt(17)) = True Or commandId = BinaryResources.GetInt(295) Or commandId = BinaryResources.GetInt(379) Then
                        'DETERMINE THE STRUCTURE WALL TYOE
                        Select Case commandId
                            ' Each matching case overwrites DriveMethod for this stage of the wall
                            ' at index GetInt(1). Later blocks for commands 290 and 297 also write
                            ' DriveMethod, so the last command applied sets it.
                            Case 0 : section.Walls(BinaryResources.GetInt(1)).Stages(stage).DriveMethod = BinaryResources.GetInt(1)
                            Case 1 : section.Walls(BinaryResources.GetInt(1)).Stages(stage).DriveMethod = BinaryResources.GetInt(0)
                            Case 2 : section.Walls(BinaryResources.GetInt(1)).Stages(stage).DriveMethod = BinaryResources.GetInt(3)
                            Case 3 : section.Walls(BinaryResources.GetInt(1)).Stages(stage).DriveMethod = BinaryResources.GetInt(2)
                            Case 4 : section.Walls(BinaryResources.GetInt(1)).Stages(stage).DriveMethod = BinaryResources.GetInt(16)
                            Case 5 : section.Walls(BinaryResources.GetInt(1)).Stages(stage).DriveMethod = BinaryResources.GetInt(15)
                            Case 6 : section.Walls(BinaryResources.GetInt(1)).Stages(stage).DriveMethod = BinaryResources.GetInt(17)
                                'anchored bulkhead wall 
                            Case BinaryResources.GetInt(295) : section.Walls(BinaryResources.GetInt(1)).Stages(stage).DriveMethod = BinaryResources.GetInt(19)
                                'double sheet pile wall
                            Case BinaryResources.GetInt(379) : section.Walls(BinaryResources.GetInt(1)).Stages(stage).DriveMethod = BinaryResources.GetInt(20)
                        End Select
                    End If

                    ' This sits outside the range check above, so command 290 sets its own
                    ' DriveMethod value even if it is not inside that range.
                    If commandId = BinaryResources.GetInt(290) Then
                        section.Walls(BinaryResources.GetInt(1)).Stages(stage).DriveMethod = BinaryResources.GetInt(18)
                    End If

                    ' UseWallFRA takes the caller's enabled flag as is; the other settings on this
                    ' wall are left alone.
                    If commandId = BinaryResources.GetInt(18) Then section.Walls(BinaryResources.GetInt(1)).Stages(stage).UseWallFRA = enabled

                    ' The range guard limits the Select to four consecutive ids starting at
                    ' resource 19. Each id maps to a different PassiveMethod value, and ids
                    ' outside the four are never compared.
                    If (commandId >= BinaryResources.GetInt(19)) = True And (commandId <= BinaryResources.GetInt(22)) = True Then
                        Select Case commandId
                            Case BinaryResources.GetInt(19) : section.Walls(BinaryResources.GetInt(1)).Stages(stage).PassiveMethod = BinaryResources.GetInt(0)
                            Case BinaryResources.GetInt(19) + 1 : section.Walls(BinaryResources.GetInt(1)).Stages(stage).PassiveMethod = BinaryResources.GetInt(1)
                            Case BinaryResources.GetInt(19) + 2 : section.Walls(BinaryResources.GetInt(1)).Stages(stage).PassiveMethod = BinaryResources.GetInt(3)
                            Case BinaryResources.GetInt(19) + 3 : section.Walls(BinaryResources.GetInt(1)).Stages(stage).PassiveMethod = BinaryResources.GetInt(2)
                        End Select
                    End If
                    ' Commands 342 and 288 each set PassiveMethod to their own value, separate
                    ' from the four-way choice above. The last applied passive command wins.
                    If commandId = BinaryResources.GetInt(342) Then
                        section.Walls(BinaryResources.GetInt(1)).Stages(stage).PassiveMethod = BinaryResources.GetInt(15)
                    End If

                    If commandId = BinaryResources.GetInt(288) Then
                        section.Walls(BinaryResources.GetInt(1)).Stages(stage).PassiveMethod = BinaryResources.GetInt(16)
                    End If

                    ' ConsiderArching is on the stage's FactorSet rather than on the stage itself,
                    ' so it changes that factor set for this stage of this wall.
                    If commandId = BinaryResources.GetInt(286) Then
                        section.Walls(BinaryResources.GetInt(1)).Stages(stage).FactorSet.ConsiderArching = enabled
                    End If

                    If commandId = BinaryResources.GetInt(291) Then
                        ' The flags aw, ak and at each take enabled directly from their own
                        ' command id; no other field changes with them.
                        section.Walls(BinaryResources.GetInt(1)).Stages(stage).aw = enabled
                    End If

                    If commandId = BinaryResources.GetInt(285) Then
                        section.Walls(BinaryResources.GetInt(1)).Stages(stage).ak = enabled
                    End If

                    If commandId = BinaryResources.GetInt(363) Then section.Walls(BinaryResources.GetInt(1)).Stages(stage).at = enabled

                    ' When command 23 turns UseWallFRP off, it also writes an. It uses the same
                    ' value that commands 75 and 76 write when they are disabled, so switching
                    ' this off leaves an at that fallback value.
                    If commandId = BinaryResources.GetInt(23) Then
                        section.Walls(BinaryResources.GetInt(1)).Stages(stage).UseWallFRP = enabled
                        If enabled = False Then
                            section.Walls(BinaryResources.GetInt(1)).Stages(stage).an = BinaryResources.GetInt(1)
                        End If
                    End If

                    ' Water modes are stored per water entry and stage in section.Water, not on
                    ' the wall stage. The ids are the four consecutive ones from resource 24 plus
                    ' three more single ids, each giving its own Mode value.
                    If ((commandId >= BinaryResources.GetInt(24)) = True And (commandId <= BinaryResources.GetInt(27)) = True) Or commandId = BinaryResources.GetInt(331) Or commandId = BinaryResources.GetInt(376) Or commandId = BinaryResources.GetInt(305) Then
                        Select Case commandId
                            Case BinaryResources.GetInt(24) : section.Water(BinaryResources.GetInt(1), stage).Mode = BinaryResources.GetInt(0)
                            Case BinaryResources.GetInt(24) + 1 : section.Water(BinaryResources.GetInt(1), stage).Mode = BinaryResources.GetInt(3)
                            Case BinaryResources.GetInt(24) + 2 : section.Water(BinaryResources.GetInt(1), stage).Mode = BinaryResources.GetInt(2)
                            Case BinaryResources.GetInt(24) + 3 : section.Water(BinaryResources.GetInt(1), stage).Mode = BinaryResources.GetInt(15)
                            Case BinaryResources.GetInt(331) : section.Water(BinaryResources.GetInt(1), stage).Mode = BinaryResources.GetInt(16)
                            Case BinaryResources.GetInt(376) : section.Water(BinaryResources.GetInt(1), stage).Mode = BinaryResources.GetInt(17)
                            Case BinaryResources.GetInt(305) : section.Water(BinaryResources.GetInt(1), stage).Mode = BinaryResources.GetInt(19)
                        End Select
                        ' For a right-wall section with more walls than the resource count, the
                        ' other water entry copies the mode just chosen, so both sides end with
                        ' the same Mode. The statement is repeated after the colon, giving the
                        ' same result.
                        If section.UseRightWall = True And section.GetNumberOfWalls() > BinaryResources.GetInt(1) Then
                            section.Water(BinaryResources.GetInt(0), stage).Mode = section.Water(BinaryResources.GetInt(1), stage).Mode : section.Water(BinaryResources.GetInt(0), stage).Mode = section.Water(BinaryResources.GetInt(1), stage).Mode
                        End If
                    End If

                    ' These Boolean flags (net water force, automatic active search, rock setting,
                    ' ft.e) each copy enabled for this stage only and do not cross to the other
                    ' wall here.
                    If commandId = BinaryResources.GetInt(396) Then section.Walls(BinaryResources.GetInt(1)).Stages(stage).UseNetWaterForceMethod = enabled

                    If commandId = BinaryResources.GetInt(1086) Then
                        section.Walls(BinaryResources.GetInt(1)).Stages(stage).EQ_UseAutoActiveSearchFX_EQ = enabled
                    End If

                    If commandId = BinaryResources.GetInt(405) Then
                        section.Walls(BinaryResources.GetInt(1)).Stages(stage).EQ_MO_TO_ROCK = enabled
                    End If

                    If commandId = BinaryResources.GetInt(364) Then
                        section.Walls(BinaryResources.GetInt(1)).Stages(stage).ft.e = enabled
                    End If

                    If commandId = BinaryResources.GetInt(297) Then
                        ' Command 297 is another DriveMethod choice handled apart from the main
                        ' range check. A later command of the DriveMethod family overwrites it.
                        section.Walls(BinaryResources.GetInt(1)).Stages(stage).DriveMethod = BinaryResources.GetInt(26)
                    End If

                    If commandId = BinaryResources.GetInt(458) Then section.Walls(BinaryResources.GetInt(1)).Stages(stage).gq = enabled

                    If commandId = BinaryResources.GetInt(344) Then section.Walls(BinaryResources.GetInt(1)).Stages(stage).gr = enabled

                    ' EQ_Use is copied to the other wall at once when a right wall is present. The
                    ' right-wall block below also writes EQ_Use when designSide allows, giving the
                    ' same value.
                    If commandId = BinaryResources.GetInt(28) Then
                        section.Walls(BinaryResources.GetInt(1)).Stages(stage).EQ_Use = enabled
                        If section.UseRightWall = True And section.GetNumberOfWalls() > BinaryResources.GetInt(1) Then
                            section.Walls(BinaryResources.GetInt(0)).Stages(stage).EQ_Use = enabled
                        End If
                    End If

                    If commandId = BinaryResources.GetInt(14) Then section.Walls(BinaryResources.GetInt(1)).Stages(stage).g = enabled

                    ' Auto_Redesign_Supports is a section-level flag. When all stages are
                    ' processed it is rewritten once per stage with the same value.
                    If commandId = BinaryResources.GetInt(66) Then section.Auto_Redesign_Supports = enabled

                    ' The guard covers resource 72 through resource 72 plus resource 3. Only ids
                    ' named in the Case labels below change l; any other id in that span falls
                    ' through.
                    If ((commandId >= BinaryResources.GetInt(72)) = True And (commandId <= BinaryResources.GetInt(72) + BinaryResources.GetInt(3)) = True) Then
                        Select Case commandId
                            Case BinaryResources.GetInt(72)
                                section.Walls(BinaryResources.GetInt(1)).Stages(stage).l = BinaryResources.GetInt(1)
                            Case BinaryResources.GetInt(72) + BinaryResources.GetInt(0)
                                section.Walls(BinaryResources.GetInt(1)).Stages(stage).l = BinaryResources.GetInt(3)
                            Case BinaryResources.GetInt(72) + BinaryResources.GetInt(3)
                                section.Walls(BinaryResources.GetInt(1)).Stages(stage).l = BinaryResources.GetInt(0)
                        End Select
                    End If
                    ' Command 257 sets l to a fourth value outside the range above.
                    If commandId = BinaryResources.GetInt(257) Then section.Walls(BinaryResources.GetInt(1)).Stages(stage).l = BinaryResources.GetInt(2)

                    ' Commands 75 and 76 both write an. Enabled picks that command's own value,
                    ' and disabling either writes the shared fallback value. Applying 75 then 76
                    ' leaves the value chosen by 76.
                    If commandId = BinaryResources.GetInt(75) Then
                        If enabled = True Then
                            section.Walls(BinaryResources.GetInt(1)).Stages(stage).an = BinaryResources.GetInt(0)
                        Else
                            section.Walls(BinaryResources.GetInt(1)).Stages(stage).an = BinaryResources.GetInt(1)
                        End If
                    End If

                    If commandId = BinaryResources.GetInt(76) Then
                        If enabled = True Then
                            section.Walls(BinaryResources.GetInt(1)).Stages(stage).an = BinaryResources.GetInt(2)
                        Else
                            section.Walls(BinaryResources.GetInt(1)).Stages(stage).an = BinaryResources.GetInt(1)
                        End If
                    End If

                    If commandId = BinaryResources.GetInt(43) Then
                        section.Walls(BinaryResources.GetInt(1)).Stages(stage).Use_UserTiebackGEOFS = enabled
                    End If

                    ' ey and, further down, SlopeCharacterize take intValue rather than enabled.
                    ' intValue is passed ByRef but is only read in this method.
                    If commandId = BinaryResources.GetInt(256) Then section.Walls(BinaryResources.GetInt(1)).Stages(stage).ey = intValue
                    ' This Select needs no range guard because ids other than the four from
                    ' resource 54 match no case. It runs only when designSide selects this wall.
                    Select Case commandId
                        'wall slope Against
                        Case BinaryResources.GetInt(54) : section.Walls(BinaryResources.GetInt(1)).Stages(stage).fp = BinaryResources.GetInt(1)
                            'wall slope With
                        Case BinaryResources.GetInt(54) + 1 : section.Walls(BinaryResources.GetInt(1)).Stages(stage).fp = BinaryResources.GetInt(0)
                            'no wall slope
                        Case BinaryResources.GetInt(54) + 2 : section.Walls(BinaryResources.GetInt(1)).Stages(stage).fp = BinaryResources.GetInt(3)
                            'unspecified wall slope
                        Case BinaryResources.GetInt(54) + 3 : section.Walls(BinaryResources.GetInt(1)).Stages(stage).fp = BinaryResources.GetInt(2)
                    End Select
                End If
                'Toe failure optimization
                If commandId = BinaryResources.GetInt(42) Then
                    ' The toe option sits outside the designSide check, so it is written for any
                    ' designSide. It is a section-level flag on AnalysisSettings.
                    section.AnalysisSettings.Use_Toe_FS = enabled
                End If

                ' Command 67 ignores the outer stage and sets jf on every stage of this wall,
                ' mirroring each onto the other wall when a right wall is present. With allStages
                ' the whole sweep repeats for each outer stage and gives the same result.
                If commandId = BinaryResources.GetInt(67) Then
                    'all
                    stageCount = section.GetNumberOfStages()
                    For loopStage = BinaryResources.GetInt(1) To stageCount
                        section.Walls(BinaryResources.GetInt(1)).Stages(loopStage).jf = enabled
                        If section.UseRightWall = True And section.GetNumberOfWalls() > BinaryResources.GetInt(1) Then
                            section.Walls(BinaryResources.GetInt(0)).Stages(loopStage).jf = section.Walls(BinaryResources.GetInt(1)).Stages(loopStage).jf
                        End If
                    Next
                End If
                If commandId = BinaryResources.GetInt(68) Then
                    ' Command 68 targets section.CurrentStage, not the loop stage, so with
                    ' allStages the same stage is written again on each iteration.
                    selectedStage = section.CurrentStage
                    section.Walls(BinaryResources.GetInt(1)).Stages(selectedStage).jg = enabled
                    If section.UseRightWall = True And section.GetNumberOfWalls() > BinaryResources.GetInt(1) Then
                        section.Walls(BinaryResources.GetInt(0)).Stages(selectedStage).jg = section.Walls(BinaryResources.GetInt(1)).Stages(selectedStage).jg
                    End If
                End If
                ' The three ids from resource 69 choose the UndrainedAnalysis value for the
                ' current stage only. The value is then mirrored to the other wall for right-wall
                ' sections.
                If (commandId >= BinaryResources.GetInt(69)) = True And (commandId <= BinaryResources.GetInt(71)) = True Then
                    selectedStage = section.CurrentStage
                    Select Case commandId
                        'oeration type is UU
                        Case BinaryResources.GetInt(69)
                            section.Walls(BinaryResources.GetInt(1)).Stages(selectedStage).UndrainedAnalysis = BinaryResources.GetInt(1)
                            'oeration type is CU
                        Case BinaryResources.GetInt(69) + 1
                            section.Walls(BinaryResources.GetInt(1)).Stages(selectedStage).UndrainedAnalysis = BinaryResources.GetInt(0)
                            'Disable
                        Case BinaryResources.GetInt(69) + 2
                            section.Walls(BinaryResources.GetInt(1)).Stages(selectedStage).UndrainedAnalysis = BinaryResources.GetInt(3)
                    End Select
                    If section.UseRightWall = True And section.GetNumberOfWalls() > BinaryResources.GetInt(1) Then
                        section.Walls(BinaryResources.GetInt(0)).Stages(selectedStage).UndrainedAnalysis = section.Walls(BinaryResources.GetInt(1)).Stages(selectedStage).UndrainedAnalysis
                    End If
                    ' Only when UnitConversions.IsCalculated is set is this wall's stage array
                    ' passed to SummaryTableBuilder.ResetCalculated. With allStages the call
                    ' repeats on each outer iteration.
                    If UnitConversions.IsCalculated Then
                        SummaryTableBuilder.ResetCalculated(section.Walls(BinaryResources.GetInt(1)).Stages, BinaryResources.GetInt(1), True)
                    End If
                End If
                If commandId = BinaryResources.GetInt(77) Then
                    section.Walls(BinaryResources.GetInt(1)).Stages(stage).WedgeSettingsData.UseWedgeOptimization = enabled
                End If

                ' Turning lining on or off raises PrimaryValue and Z to the larger of the two and
                ' sets Type, whatever enabled is. For example, PrimaryValue 2.0 and Z 3.5 both
                ' become 3.5; applying it again changes nothing.
                If commandId = BinaryResources.GetInt(80) Then
                    section.Water(BinaryResources.GetInt(1), stage).UseLining = enabled
                    Dim liningLevel As Double
                    liningLevel = Max(section.Water(BinaryResources.GetInt(1), stage).PrimaryValue, section.Water(BinaryResources.GetInt(1), stage).Z)
                    section.Water(BinaryResources.GetInt(1), stage).PrimaryValue = liningLevel
                    section.Water(BinaryResources.GetInt(1), stage).Z = liningLevel
                    section.Water(BinaryResources.GetInt(1), stage).Type = BinaryResources.GetInt(3)
                End If

                ' IncludeWallFrictionForClays and SlopeCharacterize are written here for this wall
                ' outside the active-side gate. The right-wall block handles them for the other
                ' wall inside its gate.
                If commandId = BinaryResources.GetInt(81) Then
                    section.Walls(BinaryResources.GetInt(1)).Stages(stage).IncludeWallFrictionForClays = enabled
                End If

                If commandId = BinaryResources.GetInt(82) Then
                    section.Walls(BinaryResources.GetInt(1)).Stages(stage).SlopeCharacterize = intValue
                End If

                ' The block below applies the same commands to the wall and water entry at index
                ' GetInt(0). It checks only UseRightWall, not the wall count.
                If section.UseRightWall = True Then
                    ' This uses the same activeSide/forceSide gate as the first wall. Here the
                    ' friction-for-clays and slope-characterization settings are matched by
                    ' offsets from resource 78 rather than by their own ids.
                    If activeSide = BinaryResources.GetInt(1) Or forceSide Then
                        'here we specified it is active or passive case so apply option to this case
                        Select Case commandId
                            'UseWall KaC US In ACTIVE EQ
                            Case BinaryResources.GetInt(78)
                                section.Walls(BinaryResources.GetInt(0)).Stages(stage).UseWallKaC = enabled
                            Case BinaryResources.GetInt(78) + 1
                                section.Walls(BinaryResources.GetInt(0)).Stages(stage).UseWallKpC = enabled
                            Case BinaryResources.GetInt(78) + 3
                                section.Walls(BinaryResources.GetInt(0)).Stages(stage).IncludeWallFrictionForClays = enabled
                            Case BinaryResources.GetInt(78) + 4
                                section.Walls(BinaryResources.GetInt(0)).Stages(stage).SlopeCharacterize = intValue
                        End Select
                    End If


                    'no action paramters are the same
                    'design parameters is different
                    If designSide = BinaryResources.GetInt(0) Or designSide = BinaryResources.GetInt(3) Then
                        ' The range check and literal Case 0 to 6 labels match the first wall's,
                        ' so the same commandId gives the same DriveMethod on this wall.
                        If (commandId >= BinaryResources.GetInt(1)) = True And (commandId <= BinaryResources.GetInt(17)) = True Or commandId = BinaryResources.GetInt(295) Or commandId = BinaryResources.GetInt(379) Then
                            'DETERMINE THE STRUCTURE WALL TYOE
                            Select Case commandId
                                Case 0 : section.Walls(BinaryResources.GetInt(0)).Stages(stage).DriveMethod = BinaryResources.GetInt(1)
                                Case 1 : section.Walls(BinaryResources.GetInt(0)).Stages(stage).DriveMethod = BinaryResources.GetInt(0)
                                Case 2 : section.Walls(BinaryResources.GetInt(0)).Stages(stage).DriveMethod = BinaryResources.GetInt(3)
                                Case 3 : section.Walls(BinaryResources.GetInt(0)).Stages(stage).DriveMethod = BinaryResources.GetInt(2)
                                Case 4 : section.Walls(BinaryResources.GetInt(0)).Stages(stage).DriveMethod = BinaryResources.GetInt(16)
                                Case 5 : section.Walls(BinaryResources.GetInt(0)).Stages(stage).DriveMethod = BinaryResources.GetInt(15)
                                Case 6 : section.Walls(BinaryResources.GetInt(0)).Stages(stage).DriveMethod = BinaryResources.GetInt(17)
                                    'anchored bulkhead wall 
                                Case BinaryResources.GetInt(295) : section.Walls(BinaryResources.GetInt(0)).Stages(stage).DriveMethod = BinaryResources.GetInt(19)
                                    'double sheet pile wall
                                Case BinaryResources.GetInt(379) : section.Walls(BinaryResources.GetInt(0)).Stages(stage).DriveMethod = BinaryResources.GetInt(20)
                            End Select
                        End If

                        If commandId = BinaryResources.GetInt(290) Then
                            section.Walls(BinaryResources.GetInt(0)).Stages(stage).DriveMethod = BinaryResources.GetInt(18)
                        End If

                        ' The lines from here on mirror the first wall's handlers one for one, so
                        ' a change made to one wall's handling needs the matching change on the
                        ' other.
                        If commandId = BinaryResources.GetInt(18) Then section.Walls(BinaryResources.GetInt(0)).Stages(stage).UseWallFRA = enabled

                        If (commandId >= BinaryResources.GetInt(19)) = True And (commandId <= BinaryResources.GetInt(22)) = True Then
                            Select Case commandId
                                Case BinaryResources.GetInt(19) : section.Walls(BinaryResources.GetInt(0)).Stages(stage).PassiveMethod = BinaryResources.GetInt(0)
                                Case BinaryResources.GetInt(19) + 1 : section.Walls(BinaryResources.GetInt(0)).Stages(stage).PassiveMethod = BinaryResources.GetInt(1)
                                Case BinaryResources.GetInt(19) + 2 : section.Walls(BinaryResources.GetInt(0)).Stages(stage).PassiveMethod = BinaryResources.GetInt(3)
                                Case BinaryResources.GetInt(19) + 3 : section.Walls(BinaryResources.GetInt(0)).Stages(stage).PassiveMethod = BinaryResources.GetInt(2)
                            End Select
                        End If
                        If commandId = BinaryResources.GetInt(342) Then
                            section.Walls(BinaryResources.GetInt(0)).Stages(stage).PassiveMethod = BinaryResources.GetInt(15)
                        End If

                        If commandId = BinaryResources.GetInt(288) Then
                            section.Walls(BinaryResources.GetInt(0)).Stages(stage).PassiveMethod = BinaryResources.GetInt(16)
                        End If

                        If commandId = BinaryResources.GetInt(286) Then
                            section.Walls(BinaryResources.GetInt(0)).Stages(stage).FactorSet.ConsiderArching = enabled
                        End If

                        If commandId = BinaryResources.GetInt(291) Then
                            section.Walls(BinaryResources.GetInt(0)).Stages(stage).aw = enabled
                        End If

                        If commandId = BinaryResources.GetInt(285) Then
                            section.Walls(BinaryResources.GetInt(0)).Stages(stage).ak = enabled
                        End If

                        If commandId = BinaryResources.GetInt(363) Then
                            section.Walls(BinaryResources.GetInt(0)).Stages(stage).at = enabled
                        End If

                        ' As for the first wall, disabling UseWallFRP also writes the an fallback
                        ' value on this wall.
                        If commandId = BinaryResources.GetInt(23) Then
                            section.Walls(BinaryResources.GetInt(0)).Stages(stage).UseWallFRP = enabled
                            If enabled = False Then
                                section.Walls(BinaryResources.GetInt(0)).Stages(stage).an = BinaryResources.GetInt(1)
                            End If
                        End If

                        ' This water-mode handler writes the water entry at index GetInt(1) and
                        ' then copies it to index GetInt(0). Both entries end with the same mode,
                        ' as with the first-wall handler.
                        If ((commandId >= BinaryResources.GetInt(24)) = True And (commandId <= BinaryResources.GetInt(27)) = True) Or commandId = BinaryResources.GetInt(331) Or commandId = BinaryResources.GetInt(376) Then
                            Select Case commandId
                                Case BinaryResources.GetInt(24) : section.Water(BinaryResources.GetInt(1), stage).Mode = BinaryResources.GetInt(0)
                                Case BinaryResources.GetInt(24) + 1 : section.Water(BinaryResources.GetInt(1), stage).Mode = BinaryResources.GetInt(3)
                                Case BinaryResources.GetInt(24) + 2 : section.Water(BinaryResources.GetInt(1), stage).Mode = BinaryResources.GetInt(2)
                                Case BinaryResources.GetInt(24) + 3 : section.Water(BinaryResources.GetInt(1), stage).Mode = BinaryResources.GetInt(15)
                                Case BinaryResources.GetInt(331) : section.Water(BinaryResources.GetInt(1), stage).Mode = BinaryResources.GetInt(16)
                                Case BinaryResources.GetInt(376) : section.Water(BinaryResources.GetInt(1), stage).Mode = BinaryResources.GetInt(17)
                            End Select
                            If section.UseRightWall = True And section.GetNumberOfWalls() > BinaryResources.GetInt(1) Then
                                section.Water(BinaryResources.GetInt(0), stage).Mode = section.Water(BinaryResources.GetInt(1), stage).Mode
                            End If
                        End If

                        If commandId = BinaryResources.GetInt(396) Then section.Walls(BinaryResources.GetInt(0)).Stages(stage).UseNetWaterForceMethod = enabled

                        If commandId = BinaryResources.GetInt(1086) Then
                            section.Walls(BinaryResources.GetInt(0)).Stages(stage).EQ_UseAutoActiveSearchFX_EQ = enabled
                        End If

                        If commandId = BinaryResources.GetInt(405) Then
                            section.Walls(BinaryResources.GetInt(0)).Stages(stage).EQ_MO_TO_ROCK = enabled
                        End If

                        If commandId = BinaryResources.GetInt(364) Then section.Walls(BinaryResources.GetInt(0)).Stages(stage).ft.e = enabled

                        If commandId = BinaryResources.GetInt(297) Then
                            section.Walls(BinaryResources.GetInt(0)).Stages(stage).DriveMethod = BinaryResources.GetInt(26)
                        End If

                        If commandId = BinaryResources.GetInt(458) Then section.Walls(BinaryResources.GetInt(0)).Stages(stage).gq = enabled

                        If commandId = BinaryResources.GetInt(344) Then section.Walls(BinaryResources.GetInt(0)).Stages(stage).gr = enabled

                        ' Unlike the first-wall handler, EQ_Use here is written only on this wall,
                        ' with no copy back.
                        If commandId = BinaryResources.GetInt(28) Then section.Walls(BinaryResources.GetInt(0)).Stages(stage).EQ_Use = enabled

                        ' Command 14 writes g on both walls here, so with this designSide both
                        ' walls end equal even though the first-wall handler set only its own
                        ' wall.
                        If commandId = BinaryResources.GetInt(14) Then
                            section.Walls(BinaryResources.GetInt(0)).Stages(stage).g = enabled
                            section.Walls(BinaryResources.GetInt(1)).Stages(stage).g = enabled
                        End If

                        ' Auto_Redesign_Supports and Use_Toe_FS are section-level, so setting them
                        ' again here repeats values already written above with the same enabled
                        ' flag.
                        If commandId = BinaryResources.GetInt(66) Then
                            section.Auto_Redesign_Supports = enabled
                        End If
                        If commandId = BinaryResources.GetInt(42) Then
                            section.AnalysisSettings.Use_Toe_FS = enabled
                        End If
                        ' Same span and case mapping for l as for the first wall.
                        If (commandId >= BinaryResources.GetInt(72)) = True And (commandId <= BinaryResources.GetInt(72) + BinaryResources.GetInt(3)) = True Then
                            Select Case commandId
                                Case BinaryResources.GetInt(72)
                                    section.Walls(BinaryResources.GetInt(0)).Stages(stage).l = BinaryResources.GetInt(1)
                                Case BinaryResources.GetInt(72) + BinaryResources.GetInt(0)
                                    section.Walls(BinaryResources.GetInt(0)).Stages(stage).l = BinaryResources.GetInt(3)
                                Case BinaryResources.GetInt(72) + BinaryResources.GetInt(3)
                                    section.Walls(BinaryResources.GetInt(0)).Stages(stage).l = BinaryResources.GetInt(0)
                            End Select
                        End If
                        If commandId = BinaryResources.GetInt(257) Then section.Walls(BinaryResources.GetInt(0)).Stages(stage).l = BinaryResources.GetInt(2)


                        If commandId = BinaryResources.GetInt(75) Then
                            If enabled = True Then
                                section.Walls(BinaryResources.GetInt(0)).Stages(stage).an = BinaryResources.GetInt(0)
                            Else
                                section.Walls(BinaryResources.GetInt(0)).Stages(stage).an = BinaryResources.GetInt(1)
                            End If
                        End If

                        If commandId = BinaryResources.GetInt(76) Then
                            If enabled = True Then
                                section.Walls(BinaryResources.GetInt(0)).Stages(stage).an = BinaryResources.GetInt(2)
                            Else
                                section.Walls(BinaryResources.GetInt(0)).Stages(stage).an = BinaryResources.GetInt(1)
                            End If
                        End If

                        If commandId = BinaryResources.GetInt(43) Then
                            section.Walls(BinaryResources.GetInt(0)).Stages(stage).Use_UserTiebackGEOFS = enabled
                        End If

                        ' ey again takes the caller's intValue, and the fp Select below maps the
                        ' same four ids from resource 54 as for the first wall.
                        If commandId = BinaryResources.GetInt(256) Then section.Walls(BinaryResources.GetInt(0)).Stages(stage).ey = intValue
                        Select Case commandId
                            'wall slope Against
                            Case BinaryResources.GetInt(54) : section.Walls(BinaryResources.GetInt(0)).Stages(stage).fp = BinaryResources.GetInt(1)
                                'wall slope With
                            Case BinaryResources.GetInt(54) + 1 : section.Walls(BinaryResources.GetInt(0)).Stages(stage).fp = BinaryResources.GetInt(0)
                                'no wall slope
                            Case BinaryResources.GetInt(54) + 2 : section.Walls(BinaryResources.GetInt(0)).Stages(stage).fp = BinaryResources.GetInt(3)
                                'unspecified wall slope
                            Case BinaryResources.GetInt(54) + 3 : section.Walls(BinaryResources.GetInt(0)).Stages(stage).fp = BinaryResources.GetInt(2)
                        End Select
                    End If

                    ' Wedge optimization for this wall is set whatever designSide is, as it is for
                    ' the first wall.
                    If commandId = BinaryResources.GetInt(77) Then
                        section.Walls(BinaryResources.GetInt(0)).Stages(stage).WedgeSettingsData.UseWedgeOptimization = enabled
                    End If

                    ' After this water entry is levelled, the first entry's PrimaryValue is
                    ' compared with this entry's Z. If they differ, both are raised to the larger.
                    ' Example: first PrimaryValue 4.0, this Z 6.0 gives both 6.0; the first
                    ' entry's Z is left as it was.
                    If commandId = BinaryResources.GetInt(80) Then
                        section.Water(BinaryResources.GetInt(0), stage).UseLining = enabled
                        Dim liningLevel As Double
                        liningLevel = Max(section.Water(BinaryResources.GetInt(0), stage).PrimaryValue, section.Water(BinaryResources.GetInt(0), stage).Z)
                        section.Water(BinaryResources.GetInt(0), stage).PrimaryValue = liningLevel
                        section.Water(BinaryResources.GetInt(0), stage).Z = liningLevel
                        section.Water(BinaryResources.GetInt(0), stage).Type = BinaryResources.GetInt(3)
                        If section.Water(BinaryResources.GetInt(1), stage).PrimaryValue <> section.Water(BinaryResources.GetInt(0), stage).Z Then
                            liningLevel = Max(section.Water(BinaryResources.GetInt(1), stage).PrimaryValue, section.Water(BinaryResources.GetInt(0), stage).Z)
                            section.Water(BinaryResources.GetInt(1), stage).PrimaryValue = liningLevel
                            section.Water(BinaryResources.GetInt(0), stage).Z = liningLevel
                        End If
                    End If
                End If
                ' This block and the two after it sit outside the UseRightWall check, so they
                ' always write the wall at index GetInt(0). For command 67 the first block sets
                ' wall GetInt(1) and copies across, then this one sets wall GetInt(0) and copies
                ' back; both end at enabled.
                If commandId = BinaryResources.GetInt(67) Then
                    'all
                    stageCount = section.GetNumberOfStages()
                    For loopStage = BinaryResources.GetInt(1) To stageCount
                        section.Walls(BinaryResources.GetInt(0)).Stages(loopStage).jf = enabled
                        If section.UseRightWall = True And section.GetNumberOfWalls() > BinaryResources.GetInt(1) Then
                            section.Walls(BinaryResources.GetInt(1)).Stages(loopStage).jf = section.Walls(BinaryResources.GetInt(0)).Stages(loopStage).jf
                        End If
                    Next
                End If
                ' Same as the first-wall handler for command 68, on the current stage, with the
                ' mirror running from this wall to the other.
                If commandId = BinaryResources.GetInt(68) Then
                    selectedStage = section.CurrentStage
                    section.Walls(BinaryResources.GetInt(0)).Stages(selectedStage).jg = enabled
                    If section.UseRightWall = True And section.GetNumberOfWalls() > BinaryResources.GetInt(1) Then
                        section.Walls(BinaryResources.GetInt(1)).Stages(selectedStage).jg = section.Walls(BinaryResources.GetInt(0)).Stages(selectedStage).jg
                    End If
                End If
                ' The undrained choice is written to this wall's current stage and copied to the
                ' other wall for right-wall sections. Both walls end with the value the commandId
                ' picks.
                If (commandId >= BinaryResources.GetInt(69)) = True And (commandId <= BinaryResources.GetInt(71)) = True Then
                    selectedStage = section.CurrentStage
                    Select Case commandId
                        'oeration type is UU
                        Case BinaryResources.GetInt(69)
                            section.Walls(BinaryResources.GetInt(0)).Stages(selectedStage).UndrainedAnalysis = BinaryResources.GetInt(1)
                            'oeration type is CU
                        Case BinaryResources.GetInt(69) + 1
                            section.Walls(BinaryResources.GetInt(0)).Stages(selectedStage).UndrainedAnalysis = BinaryResources.GetInt(0)
                            'Disable
                        Case BinaryResources.GetInt(69) + 2
                            section.Walls(BinaryResources.GetInt(0)).Stages(selectedStage).UndrainedAnalysis = BinaryResources.GetInt(3)
                    End Select
                    If section.UseRightWall = True And section.GetNumberOfWalls() > BinaryResources.GetInt(1) Then
                        section.Walls(BinaryResources.GetInt(1)).Stages(selectedStage).UndrainedAnalysis = section.Walls(BinaryResources.GetInt(0)).Stages(selectedStage).UndrainedAnalysis
                    End If
                    ' The stage array passed to ResetCalculated is again that of the wall at index
                    ' GetInt(1), as in the first-wall handler.
                    If UnitConversions.IsCalculated Then
                        SummaryTableBuilder.ResetCalculated(section.Walls(BinaryResources.GetInt(1)).Stages, BinaryResources.GetInt(1), True)
                    End If
                End If
            Next
        End Sub
        ''' <summary>
        ''' apply the wall friction angle to zero
        ''' </summary>
        ''' <param name="section">The design section whose walls are changed</param>
        Public Sub Apply_WallFrictionToZero(ByRef section As SummaryTableBuilder.DesignSection)
            ' Every wall from the resource first index to GetNumberOfWalls has DFrictionType set
            ' to the same resource value; no other friction field changes.
            For wall = BinaryResources.GetInt(1) To section.GetNumberOfWalls()
                section.Walls(wall).MyWall.DFrictionType = BinaryResources.GetInt(1)
            Next
        End Sub

        ''' <summary>
        ''' Single-wall overload that writes the same DFrictionType value straight onto one
        ''' RetainingWall.
        ''' </summary>
        Public Sub Apply_WallFrictionToZero(ByRef wall As WallAnalysis.RetainingWall)
            wall.DFrictionType = BinaryResources.GetInt(1)
        End Sub
        ''' <summary>
        ''' Applies the statistical calculation option to a design section and to the sections linked to it
        ''' </summary>
        ''' <param name="sectionIndex">The design section index</param>
        ''' <param name="sections">List of design sections</param>
        ''' <param name="enabled">true or false force calculation to apply</param>
        Public Sub ApplyStatistical(ByVal sectionIndex As Integer, ByRef sections() As SummaryTableBuilder.DesignSection, ByVal enabled As Boolean)
            ' The chosen section is set first; the loop then copies the flag only to sections that
            ' link directly to it.
            sections(sectionIndex).STAT_Use = enabled
            ' The loop runs from the resource first index to the array's upper bound for the
            ' dimension given by the resource value, and skips sectionIndex itself. A section
            ' linked to a linked section is not reached, because only LinkIndex equal to
            ' sectionIndex is tested.
            For i = BinaryResources.GetInt(1) To sections.GetUpperBound(BinaryResources.GetInt(1))
                If i <> sectionIndex Then
                    If sections(i).LinkToDesignSection = True Then
                        If sections(i).LinkIndex = sectionIndex Then
                            sections(i).STAT_Use = enabled
                        End If
                    End If
                End If
            Next
        End Sub
        ''' <summary>
        ''' Resets the wall friction settings of the walls for the AASHTO 17 check
        ''' </summary>
        ''' <param name="section">The design section whose walls are changed</param>
        ''' <param name="checkStages">true to check the wall types of the stages first</param>
        Public Sub Apply_AASHTO17_GSBTW2_WallFriction(ByRef section As SummaryTableBuilder.DesignSection, ByVal checkStages As Boolean)
            ' With checkStages on a conventional section, a wall is changed only if at least one
            ' of its stages has the DriveMethod from resource 25. The Exit Sub below then skips
            ' the unconditional pass.
            If checkStages Then
                If section.UseConventional = True Then
                    Dim hasWallType As Boolean
                    For i = BinaryResources.GetInt(1) To section.GetNumberOfWalls()
                        hasWallType = False
                        ' Exit For stops the stage scan at the first matching stage, since one
                        ' match is enough to mark the wall.
                        For j As Integer = BinaryResources.GetInt(1) To section.GetNumberOfStages()
                            If section.Walls(i).Stages(j).DriveMethod = BinaryResources.GetInt(25) Then
                                hasWallType = True
                                Exit For
                            End If
                        Next
                        ' Walls are changed only when DFrictionType is above the resource
                        ' threshold. They then get the resource DFrictionType, the DFR_AP value
                        ' from BinaryResources.GetDouble(8), and OptUseDifferentActiveDelta turned
                        ' on.
                        If section.Walls(i).MyWall.DFrictionType > BinaryResources.GetInt(1) And hasWallType = True Then
                            section.Walls(i).MyWall.DFrictionType = BinaryResources.GetInt(0)
                            section.Walls(i).MyWall.DFR_AP = BinaryResources.GetDouble(8)
                            section.Walls(i).MyWall.OptUseDifferentActiveDelta = True
                        End If
                    Next
                    ' Without this exit the pass below would also change walls that had no
                    ' matching stage.
                    Exit Sub
                End If
            End If

            ' This pass runs when checkStages is false or the section is not conventional. It
            ' changes every wall whose DFrictionType is above the threshold, with no stage check.
            For i = BinaryResources.GetInt(1) To section.GetNumberOfWalls()
                If section.Walls(i).MyWall.DFrictionType > BinaryResources.GetInt(1) Then
                    section.Walls(i).MyWall.DFrictionType = BinaryResources.GetInt(0)
                    section.Walls(i).MyWall.DFR_AP = BinaryResources.GetDouble(8)
                    section.Walls(i).MyWall.OptUseDifferentActiveDelta = True
                End If
            Next

        End Sub
#End Region
        '''<summary>
        '''Runs the perform commands of a recognised command
        '''</summary>
        Public Sub HandlePerformCommands(ByRef command As VoiceCommands.ReasonData, ByRef sections() As SummaryTableBuilder.DesignSection, ByRef sectionIndex As Integer, ByRef stageIndex As Integer, ByRef project As CountryLookup.ProjectModel)
            'Optimize
            If command.SupportCodes.Contains(BinaryResources.GetInt(3365)) Then
                ' Only commands carrying the optimize support code do anything here; any other
                ' command returns without changing sections.
                HandleOptimize(command, sections, sectionIndex, project)
            End If
        End Sub
        ''' <summary>
        ''' Runs the optimization asked for by a command
        ''' </summary>
        ''' <param name="command">The recognised command</param>
        ''' <param name="sections">List of design sections</param>
        ''' <param name="sectionIndex">The design section index</param>
        ''' <param name="project">The project</param>
        Public Sub HandleOptimize(ByRef command As VoiceCommands.ReasonData, ByRef sections() As SummaryTableBuilder.DesignSection, ByRef sectionIndex As Integer, ByRef project As CountryLookup.ProjectModel)
            'Optimize Wall Penetration
            If command.SupportCodes.Contains(BinaryResources.GetInt(1972)) Then
                ' A command that also has the embedment code goes to HandleOptimizeWallEmbedment
                ' with the command itself. Any other optimize command runs OptimizeDesignSections
                ' on the section array and index.
                HandleOptimizeWallEmbedment(command, sections, sectionIndex, project)
            Else
                'Optimize Design Sections
                OptimizeDesignSections(sections, sectionIndex, project)
            End If
        End Sub
    End Class
End Module
