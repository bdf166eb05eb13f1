Partial Friend Module WarningChecks

    ''' <summary>
    ''' Raises a cantilever warning for each stage in which a wall has no active support. For each
    ''' stage it measures the retained height from the two ground surfaces and the wall top, then
    ''' scans Supports2 for an active support on that wall. Only an unsupported wall has its height
    ''' compared with a standard warning entry. The same steps repeat for the second wall when
    ''' UseRightWall is set.
    ''' </summary>
    Public Sub Warnings_Cantilever(ByRef section As SummaryTableBuilder.DesignSection, ByRef warnings As List(Of WarningItem), ByRef standardWarnings As List(Of WarningItem), ByRef warningCount As Integer)
        Dim stage, supportIndex, lastPoint As Integer
        ' Last support index for both scans below, derived from Count and the same resource value
        ' used as the loop step.
        Dim lastSupport As Integer = section.Supports2.Count - BinaryResources.GetInt(0)
        ' The empty Catch means any exception, such as an index outside a surface array or the
        ' stage list, silently stops the remaining stages; warnings already appended stay in the
        ' list.
        Try
            Dim bottomLevel, retainedHeight, checkValue As Double
            Dim warningIndex As Integer
            For stage = BinaryResources.GetInt(1) To section.GetNumberOfStages() Step BinaryResources.GetInt(0)
                ' Upper bound of this stage's left surface. Its last point, together with the
                ' right-surface point chosen by resource index 1, gives the ground level on each
                ' side of the wall.
                lastPoint = section.Walls(BinaryResources.GetInt(1)).Stages(stage).LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
                ' Retained height is the spread between the highest and lowest of three levels:
                ' left ground, right ground and wall top. Example: left ground 0, right ground -5
                ' and wall top 0.5 give top 0.5, bottom -5 and height 5.5.
                Dim topLevel As Double = Math.Max(Math.Max(section.Walls(BinaryResources.GetInt(1)).Stages(stage).LeftSurface(lastPoint).Y, section.Walls(BinaryResources.GetInt(1)).Stages(stage).RightSurface(BinaryResources.GetInt(1)).Y), section.Walls(BinaryResources.GetInt(1)).MyWall.Top)
                bottomLevel = Math.Min(section.Walls(BinaryResources.GetInt(1)).Stages(stage).LeftSurface(lastPoint).Y, section.Walls(BinaryResources.GetInt(1)).Stages(stage).RightSurface(BinaryResources.GetInt(1)).Y)
                bottomLevel = Math.Min(bottomLevel, section.Walls(BinaryResources.GetInt(1)).MyWall.Top)
                retainedHeight = topLevel - bottomLevel
                ' Floors the height at a resource value, so a zero spread, where all three levels
                ' coincide, is replaced by that floor before the comparison.
                retainedHeight = Math.Max(retainedHeight, BinaryResources.GetDouble(8))

                'a support acting on the left wall in this stage means the wall is not a cantilever
                Dim isSupported As Boolean = False
                For supportIndex = BinaryResources.GetInt(1) To lastSupport Step BinaryResources.GetInt(0)
                    ' A support counts if either its start or its end wall index names this wall
                    ' and it is active in the current stage. The first match ends the scan, so
                    ' later supports are not examined.
                    If (section.Supports2(supportIndex).WallIndex = BinaryResources.GetInt(1) Or section.Supports2(supportIndex).WallIndexEnd = BinaryResources.GetInt(1)) AndAlso section.Supports2(supportIndex).IsActive(stage) Then
                        isSupported = True
                        Exit For
                    End If
                Next

                ' A supported wall skips the check entirely. For an unsupported wall, the retained
                ' height is compared with the entry at resource index 71; when CompareToValue
                ' reports a hit, a warning for this stage is added through AddFromStandardWarning,
                ' which receives warningCount by reference.
                If Not isSupported Then
                    checkValue = retainedHeight
                    warningIndex = BinaryResources.GetInt(71)
                    If standardWarnings(warningIndex).CompareToValue(standardWarnings(warningIndex), checkValue) Then
                        standardWarnings(warningIndex).AddFromStandardWarning(warnings, standardWarnings(warningIndex), warningCount, BinaryResources.GetInt(1), stage, stage, "", checkValue, TextDecoder.Decode("", 63428))
                    End If
                End If

                ' The second wall repeats the same height calculation and support scan on its own
                ' wall entry, reusing checkValue and warningIndex.
                If section.UseRightWall Then
                    Dim rightTopLevel As Double = Math.Max(Math.Max(section.Walls(BinaryResources.GetInt(0)).Stages(stage).LeftSurface(lastPoint).Y, section.Walls(BinaryResources.GetInt(0)).Stages(stage).RightSurface(BinaryResources.GetInt(1)).Y), section.Walls(BinaryResources.GetInt(0)).MyWall.Top)
                    bottomLevel = Math.Min(section.Walls(BinaryResources.GetInt(0)).Stages(stage).LeftSurface(lastPoint).Y, section.Walls(BinaryResources.GetInt(0)).Stages(stage).RightSurface(BinaryResources.GetInt(1)).Y)
                    bottomLevel = Math.Min(bottomLevel, section.Walls(BinaryResources.GetInt(0)).MyWall.Top)
                    retainedHeight = rightTopLevel - bottomLevel
                    retainedHeight = Math.Max(retainedHeight, BinaryResources.GetDouble(8))

                    Dim isRightSupported As Boolean = False
                    For supportIndex = BinaryResources.GetInt(1) To lastSupport Step BinaryResources.GetInt(0)
                        If (section.Supports2(supportIndex).WallIndex = BinaryResources.GetInt(0) Or section.Supports2(supportIndex).WallIndexEnd = BinaryResources.GetInt(0)) AndAlso section.Supports2(supportIndex).IsActive(stage) Then
                            isRightSupported = True
                            Exit For
                        End If
                    Next

                    If Not isRightSupported Then
                        checkValue = retainedHeight
                        warningIndex = BinaryResources.GetInt(71)
                        If standardWarnings(stage).CompareToValue(standardWarnings(warningIndex), checkValue) Then
                            standardWarnings(warningIndex).AddFromStandardWarning(warnings, standardWarnings(warningIndex), warningCount, BinaryResources.GetInt(0), stage, stage, TextDecoder.Decode("", 59631), checkValue, TextDecoder.Decode("", 62202))
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Raises wall-level friction warnings, then repeats them for each stage that uses the wall
    ''' friction value. The friction type decides which wall field and which standard entry are
    ''' checked. warningIndex and frictionValue carry the result of that check into the stage loop,
    ''' and the flags record whether it fired. The same sequence runs for the second wall when
    ''' UseRightWall is set.
    ''' </summary>
    Public Sub Warnings_WallFriction(ByRef section As SummaryTableBuilder.DesignSection, ByRef warnings As List(Of WarningItem), ByRef standardWarnings As List(Of WarningItem), ByRef warningCount As Integer)
        Dim checkIndex As Integer
        Dim warningIndex As Integer = 0
        ' Each flag starts at one resource value and is switched to another when the wall-level
        ' warning fires; the stage loop below gates on the flag.
        Dim leftFrictionFlagged As Boolean = CBool(BinaryResources.GetInt(1))
        Dim rightFrictionFlagged As Boolean = CBool(BinaryResources.GetInt(1))
        Dim frictionValue As Double = 0

        ' Type 1 checks DFRP against the entry at resource index 28, and type 2 checks DFR against
        ' the entry at resource index 14. A value equal to the resource double at index 8 is
        ' skipped without a comparison.
        Select Case section.Walls(BinaryResources.GetInt(1)).MyWall.DFrictionType
            Case 1
                If section.Walls(BinaryResources.GetInt(1)).MyWall.DFRP <> BinaryResources.GetDouble(8) Then
                    frictionValue = section.Walls(BinaryResources.GetInt(1)).MyWall.DFRP
                    checkIndex = BinaryResources.GetInt(28)
                    If standardWarnings(checkIndex).CompareToValue(standardWarnings(checkIndex), frictionValue) Then
                        warningIndex = checkIndex
                        ' Passes -1 as the stage because this warning belongs to the wall as a
                        ' whole, not to one stage.
                        standardWarnings(checkIndex).AddFromStandardWarning(warnings, standardWarnings(checkIndex), warningCount, BinaryResources.GetInt(1), -1, BinaryResources.GetInt(1), TextDecoder.Decode("", 60326), frictionValue, TextDecoder.Decode("", 60326))
                        leftFrictionFlagged = CBool(BinaryResources.GetInt(0))
                    End If
                End If
            Case 2
                If section.Walls(BinaryResources.GetInt(1)).MyWall.DFR <> BinaryResources.GetDouble(8) Then
                    frictionValue = section.Walls(BinaryResources.GetInt(1)).MyWall.DFR
                    checkIndex = BinaryResources.GetInt(14)
                    If standardWarnings(checkIndex).CompareToValue(standardWarnings(checkIndex), frictionValue) Then
                        warningIndex = checkIndex
                        standardWarnings(checkIndex).AddFromStandardWarning(warnings, standardWarnings(checkIndex), warningCount, BinaryResources.GetInt(1), -1, BinaryResources.GetInt(1), TextDecoder.Decode("", 62393), frictionValue, TextDecoder.Decode("", 60326))
                        leftFrictionFlagged = CBool(BinaryResources.GetInt(0))
                    End If
                End If
            ' Type 0 is listed but does nothing, the same as any type not listed.
            Case 0
        End Select

        ' Every stage whose wall data sets UseWallFRP gets its own warning from the entry that
        ' fired above, reporting the same frictionValue; And evaluates both operands, which only
        ' reads two values here.
        For stage As Integer = BinaryResources.GetInt(1) To section.GetNumberOfStages() Step BinaryResources.GetInt(0)
            If section.Walls(BinaryResources.GetInt(1)).Stages(stage).UseWallFRP And leftFrictionFlagged Then
                standardWarnings(warningIndex).AddFromStandardWarning(warnings, standardWarnings(warningIndex), warningCount, BinaryResources.GetInt(1), stage, stage, TextDecoder.Decode("", 62925), frictionValue, TextDecoder.Decode("", 60326))
            End If
        Next

        ' The second wall follows the same type-by-type rule, then runs its own stage loop;
        ' frictionValue and warningIndex are overwritten when its check fires.
        If section.UseRightWall Then
            Select Case section.MyWall(BinaryResources.GetInt(21)).DFrictionType
                Case 1
                    If section.Walls(BinaryResources.GetInt(0)).MyWall.DFRP <> BinaryResources.GetDouble(8) Then
                        frictionValue = section.Walls(BinaryResources.GetInt(0)).MyWall.DFRP
                        checkIndex = BinaryResources.GetInt(28)
                        If standardWarnings(checkIndex).CompareToValue(standardWarnings(checkIndex), frictionValue) Then
                            standardWarnings(checkIndex).AddFromStandardWarning(warnings, standardWarnings(checkIndex), warningCount, BinaryResources.GetInt(0), -1, BinaryResources.GetInt(0), TextDecoder.Decode("", 60023), frictionValue, TextDecoder.Decode("", 60023))
                            rightFrictionFlagged = CBool(BinaryResources.GetInt(0))
                            warningIndex = checkIndex
                        End If
                    End If
                Case 2
                    If section.Walls(BinaryResources.GetInt(0)).MyWall.DFR <> BinaryResources.GetDouble(8) Then
                        frictionValue = section.Walls(BinaryResources.GetInt(0)).MyWall.DFR
                        checkIndex = BinaryResources.GetInt(14)
                        If standardWarnings(checkIndex).CompareToValue(standardWarnings(checkIndex), frictionValue) Then
                            warningIndex = BinaryResources.GetInt(14)
                            standardWarnings(checkIndex).AddFromStandardWarning(warnings, standardWarnings(checkIndex), warningCount, BinaryResources.GetInt(0), -1, BinaryResources.GetInt(0), TextDecoder.Decode("", 60023), frictionValue, TextDecoder.Decode("", 60023))
                            rightFrictionFlagged = CBool(BinaryResources.GetInt(0))
                        End If
                    End If
                Case 0
            End Select

            ' Stage loop for the second wall, gated by its own flag.
            For stage As Integer = BinaryResources.GetInt(1) To section.GetNumberOfStages() Step BinaryResources.GetInt(0)
                If section.Walls(BinaryResources.GetInt(0)).Stages(stage).UseWallFRP And rightFrictionFlagged Then
                    standardWarnings(warningIndex).AddFromStandardWarning(warnings, standardWarnings(warningIndex), warningCount, BinaryResources.GetInt(0), stage, stage, TextDecoder.Decode("", 57666), frictionValue, TextDecoder.Decode("", 60023))
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Raises warnings about one stage's earth pressure settings on one wall. The drive method
    ''' picks a fixed group of threshold checks or unconditional warnings. After that,
    ''' stageSettings.l, the passive method and stageSettings.fp each can add their own warning.
    ''' Every warning carries wallText as both description texts and the given stage for both stage
    ''' arguments.
    ''' </summary>
    Public Sub Warnings_ClassicalAssumptions(ByRef stage As Integer, ByRef stageSettings As StageListHelpers.StageSettings, ByRef warnings As List(Of WarningItem), ByRef standardWarnings As List(Of WarningItem), ByRef warningCount As Integer, ByRef wallIndex As Integer, ByRef section As SummaryTableBuilder.DesignSection)
        Dim checkIndex As Integer = 0
        Dim isFlagged As Boolean = False
        Dim checkValue As Object = Nothing
        Dim supportIndex, lastSupport As Integer
        Dim wallText As String

        ' Picks the wall label: fixed labels for index 0, for the value of
        ' BinaryResources.GetInt(0) and for anything below BinaryResources.GetInt(1); otherwise a
        ' label composed around the wall number. The first matching test wins.
        If wallIndex = 0 Then
            wallText = TextDecoder.Decode("", 61689)
        ElseIf wallIndex = BinaryResources.GetInt(0) Then
            wallText = TextDecoder.Decode("", 60856)
        ElseIf wallIndex < BinaryResources.GetInt(1) Then
            wallText = TextDecoder.Decode("", 58153)
        Else
            wallText = TextDecoder.Decode("", 61112) + CStr(wallIndex) + TextDecoder.Decode("", 60509)
        End If

        ' At most one branch of this chain runs. The first three compare DriveMethod with fixed
        ' resource values; the last runs for any other method except the GetInt(15) value, which
        ' raises no drive-method warning.
        If stageSettings.DriveMethod = BinaryResources.GetInt(2) Then
            checkIndex = BinaryResources.GetInt(304)
            ' Drive_Ka_Mult is tested against two separate standard entries, so one value can
            ' raise two warnings; Drive_Ka_HtriBot is treated the same way below.
            checkValue = stageSettings.Drive_Ka_Mult
            ' isFlagged is reassigned by every check, so it reflects only the most recent
            ' comparison.
            isFlagged = standardWarnings(checkIndex).CompareToValue(standardWarnings(checkIndex), checkValue)
            If isFlagged Then
                standardWarnings(checkIndex).AddFromStandardWarning(warnings, standardWarnings(checkIndex), warningCount, wallIndex, stage, stage, wallText, checkValue, wallText)
            End If

            checkIndex = BinaryResources.GetInt(301)
            checkValue = stageSettings.Drive_Ka_Mult
            isFlagged = standardWarnings(checkIndex).CompareToValue(standardWarnings(checkIndex), checkValue)
            If isFlagged Then
                standardWarnings(checkIndex).AddFromStandardWarning(warnings, standardWarnings(checkIndex), warningCount, wallIndex, stage, stage, wallText, checkValue, wallText)
            End If

            checkIndex = BinaryResources.GetInt(293)
            checkValue = stageSettings.Drive_Ka_Htri
            isFlagged = standardWarnings(checkIndex).CompareToValue(standardWarnings(checkIndex), checkValue)
            If isFlagged Then
                standardWarnings(checkIndex).AddFromStandardWarning(warnings, standardWarnings(checkIndex), warningCount, wallIndex, stage, stage, wallText, checkValue, wallText)
            End If

            checkIndex = BinaryResources.GetInt(390)
            checkValue = stageSettings.Drive_Ka_HtriBot
            isFlagged = standardWarnings(checkIndex).CompareToValue(standardWarnings(checkIndex), checkValue)
            If isFlagged Then
                standardWarnings(checkIndex).AddFromStandardWarning(warnings, standardWarnings(checkIndex), warningCount, wallIndex, stage, stage, wallText, checkValue, wallText)
            End If

            checkIndex = BinaryResources.GetInt(294)
            checkValue = stageSettings.Drive_Ka_HtriBot
            isFlagged = standardWarnings(checkIndex).CompareToValue(standardWarnings(checkIndex), checkValue)
            If isFlagged Then
                standardWarnings(checkIndex).AddFromStandardWarning(warnings, standardWarnings(checkIndex), warningCount, wallIndex, stage, stage, wallText, checkValue, wallText)
            End If
        ElseIf stageSettings.DriveMethod = BinaryResources.GetInt(17) Then
            checkIndex = BinaryResources.GetInt(298)
            checkValue = stageSettings.Drive_Ka_Mult
            isFlagged = standardWarnings(checkIndex).CompareToValue(standardWarnings(checkIndex), checkValue)
            If isFlagged Then
                standardWarnings(checkIndex).AddFromStandardWarning(warnings, standardWarnings(checkIndex), warningCount, wallIndex, stage, stage, wallText, checkValue, wallText)
            End If

            checkIndex = BinaryResources.GetInt(296)
            checkValue = stageSettings.Drive_Ka_Mult
            isFlagged = standardWarnings(checkIndex).CompareToValue(standardWarnings(checkIndex), checkValue)
            If isFlagged Then
                standardWarnings(checkIndex).AddFromStandardWarning(warnings, standardWarnings(checkIndex), warningCount, wallIndex, stage, stage, wallText, checkValue, wallText)
            End If

            ' When the 50 percent limit for stiff profiles is off, the warning is added without
            ' any comparison, with a resource value as its reported value.
            If Not stageSettings.Use50PerCentLimitStiffProfiles Then
                checkValue = BinaryResources.GetInt(1)
                checkIndex = BinaryResources.GetInt(294)
                standardWarnings(checkIndex).AddFromStandardWarning(warnings, standardWarnings(checkIndex), warningCount, wallIndex, stage, stage, wallText, checkValue, wallText)
            End If
        ElseIf stageSettings.DriveMethod = BinaryResources.GetInt(0) Then
            ' This method always adds its warning, reporting fixed text instead of a number, which
            ' is one reason checkValue is an Object.
            checkIndex = BinaryResources.GetInt(342)
            checkValue = TextDecoder.Decode("", 57713)
            standardWarnings(checkIndex).AddFromStandardWarning(warnings, standardWarnings(checkIndex), warningCount, wallIndex, stage, stage, wallText, checkValue, wallText)
        ElseIf stageSettings.DriveMethod <> BinaryResources.GetInt(15) Then
            ' If Supports2 cannot be read, the index falls back to -1 instead of letting the
            ' exception escape.
            Try
                lastSupport = section.Supports2.Count - BinaryResources.GetInt(0)
            Catch ex As Exception
                lastSupport = -1
            End Try

            Dim supportFound As Boolean = False
            ' When supports exist, the scan looks for one on wall GetInt(1) at either end. Finding
            ' one sets supportFound, which suppresses the warning below. When there are none,
            ' isFlagged takes the converted resource value.
            If lastSupport >= BinaryResources.GetInt(1) Then
                For supportIndex = BinaryResources.GetInt(1) To lastSupport Step BinaryResources.GetInt(0)
                    If (section.Supports2(supportIndex).WallIndex = BinaryResources.GetInt(1) Or section.Supports2(supportIndex).WallIndexEnd = BinaryResources.GetInt(1)) AndAlso section.Supports2(supportIndex).IsActive(checkIndex) Then
                        isFlagged = CBool(BinaryResources.GetInt(0))
                        supportFound = True
                        Exit For
                    End If
                Next
            Else
                isFlagged = CBool(BinaryResources.GetInt(1))
            End If

            ' The warning needs both a raised flag and no matching support.
            If isFlagged AndAlso Not supportFound Then
                checkIndex = BinaryResources.GetInt(290)
                checkValue = TextDecoder.Decode("", 58895)
                standardWarnings(checkIndex).AddFromStandardWarning(warnings, standardWarnings(checkIndex), warningCount, wallIndex, stage, stage, wallText, checkValue, wallText)
            End If
        End If

        ' When stageSettings.l equals the resource value, an unconditional warning carrying fixed
        ' text is added.
        If stageSettings.l = BinaryResources.GetInt(0) Then
            checkIndex = BinaryResources.GetInt(288)
            checkValue = TextDecoder.Decode("", 59953)
            standardWarnings(checkIndex).AddFromStandardWarning(warnings, standardWarnings(checkIndex), warningCount, wallIndex, stage, stage, wallText, checkValue, wallText)
        End If

        ' The passive method decides which resistance setting is checked: Resist_Ko_M for one
        ' value and Resist_KpDIV for another. Other methods add nothing here.
        If stageSettings.PassiveMethod = BinaryResources.GetInt(3) Then
            checkIndex = BinaryResources.GetInt(286)
            checkValue = stageSettings.Resist_Ko_M
            isFlagged = standardWarnings(checkIndex).CompareToValue(standardWarnings(checkIndex), checkValue)
            If isFlagged Then
                standardWarnings(checkIndex).AddFromStandardWarning(warnings, standardWarnings(checkIndex), warningCount, wallIndex, stage, stage, wallText, checkValue, wallText)
            End If
        ElseIf stageSettings.PassiveMethod = BinaryResources.GetInt(2) Then
            checkIndex = BinaryResources.GetInt(291)
            checkValue = stageSettings.Resist_KpDIV
            isFlagged = standardWarnings(checkIndex).CompareToValue(standardWarnings(checkIndex), checkValue)
            If isFlagged Then
                standardWarnings(checkIndex).AddFromStandardWarning(warnings, standardWarnings(checkIndex), warningCount, wallIndex, stage, stage, wallText, checkValue, wallText)
            End If
        End If

        ' Either of two fp values adds this warning without a comparison; checkValue is passed as
        ' it stands after the earlier steps.
        If stageSettings.fp = BinaryResources.GetInt(0) Or stageSettings.fp = BinaryResources.GetInt(15) Then
            checkIndex = BinaryResources.GetInt(33)
            standardWarnings(checkIndex).AddFromStandardWarning(warnings, standardWarnings(checkIndex), warningCount, wallIndex, stage, stage, wallText, checkValue, wallText)
        End If
    End Sub

    ''' <summary>
    ''' Raises a water warning for one stage and wall when the stage's water data uses the mode
    ''' given by resource index 0. It compares the gap between WaterData.Z and
    ''' WaterData.PrimaryValue with a standard entry. stages is indexed directly by stage, so the
    ''' list must contain that index.
    ''' </summary>
    Public Sub Warnings_WaterChecks(ByRef stage As Integer, ByRef stages As List(Of StageListHelpers.StageSettings), ByRef warnings As List(Of WarningItem), ByRef standardWarnings As List(Of WarningItem), ByRef warningCount As Integer, ByRef wallIndex As Integer)
        Dim checkIndex As Integer
        Dim checkValue As Double
        Dim wallText As String = Nothing

        If stages(stage).WaterData.Mode = BinaryResources.GetInt(0) Then
            ' Only three wall indices get a label; any other index leaves wallText as Nothing,
            ' which is then passed on as both texts.
            If wallIndex = 0 Then
                wallText = TextDecoder.Decode("", 61252)
            ElseIf wallIndex = BinaryResources.GetInt(0) Then
                wallText = TextDecoder.Decode("", 62476)
            ElseIf wallIndex < BinaryResources.GetInt(1) Then
                wallText = TextDecoder.Decode("", 59390)
            End If

            ' The absolute difference makes the order of the two levels irrelevant: Z -3 and
            ' PrimaryValue -5 give 2.
            Dim waterDifference As Double = Math.Abs(stages(stage).WaterData.Z - stages(stage).WaterData.PrimaryValue)
            checkIndex = BinaryResources.GetInt(334)
            checkValue = waterDifference
            If standardWarnings(checkIndex).CompareToValue(standardWarnings(checkIndex), checkValue) Then
                standardWarnings(checkIndex).AddFromStandardWarning(warnings, standardWarnings(checkIndex), warningCount, wallIndex, stage, stage, wallText, checkValue, wallText)
            End If
        End If
    End Sub

End Module
