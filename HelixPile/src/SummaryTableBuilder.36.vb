Partial Module SummaryTableBuilder

    Partial Public Class DesignSection

        ''' <summary>
        ''' Returns the RetainingWall held by this section's wall entry at wallIndex; an index
        ''' outside Walls throws the List's out-of-range exception.
        ''' </summary>
        Public Function MyWall(ByVal wallIndex As Integer) As WallAnalysis.RetainingWall
            Return Walls(wallIndex).MyWall
        End Function

        ''' <summary>
        ''' wallIndex is a position in this section's Walls, but the item returned comes from
        ''' project.Walls, found through that entry's MyWallIndex; project is passed ByRef but only
        ''' read.
        ''' </summary>
        Public Function GetWallSection(ByVal wallIndex As Integer, ByRef project As CountryLookup.ProjectModel) As Object
            Return project.Walls(Me.Walls(wallIndex).MyWall.MyWallIndex)
        End Function

        Public Sub UpdateAllPlatePositions(ByVal OptIncludeExternalRC As Boolean)
            ' With Resume Next, a pile that fails is skipped and the loop goes on to the next one.
            On Error Resume Next
            ' CountryLookup.HelicalAnchors() is called again for every pile, and each pile
            ' regenerates its own plate positions with the same OptIncludeExternalRC flag.
            For I As Integer = 0 To Anchors3.Count - 1
                Anchors3(I).MyPile.GeneratePlatePositions(OptIncludeExternalRC, CountryLookup.HelicalAnchors())
            Next
        End Sub

        ''' <summary>
        ''' Hands back the wall entry's Settings object, which SetWallResultSpacings writes spacing
        ''' values into.
        ''' </summary>
        Public Function WallResult(ByVal wallIndex As Integer) As WallAnalysis.WallSolver
            Return Walls(wallIndex).Settings
        End Function

        ''' <summary>
        ''' Reads from the wall entry at BinaryResources.GetInt(1) whatever the caller's context is;
        ''' stageIndex is ByRef but is never written.
        ''' </summary>
        Public Function Stages(ByRef stageIndex As Integer) As StageListHelpers.StageSettings
            Return Walls(BinaryResources.GetInt(1)).Stages(stageIndex)
        End Function
        ''' <summary>
        ''' Returns the wall entry's own list reference, so adding or removing items through it
        ''' changes that wall's stages.
        ''' </summary>
        Public Function Stages() As List(Of StageListHelpers.StageSettings)
            Return Walls(BinaryResources.GetInt(1)).Stages
        End Function

        Public Function BaseWallIsActive(ByRef wallIndex As Integer, ByRef stageIndex As Integer) As Boolean
            Return Walls(wallIndex).Stages(stageIndex).BaseWallActive
        End Function
        ''' <summary>
        ''' Same lookup as Stages(stageIndex) but against the wall entry at
        ''' BinaryResources.GetInt(0) instead of BinaryResources.GetInt(1).
        ''' </summary>
        Public Function StagesR(ByRef stageIndex As Integer) As StageListHelpers.StageSettings
            Return Walls(BinaryResources.GetInt(0)).Stages(stageIndex)
        End Function

        Public Function MyWallIndex(ByRef wallIndex As Integer) As Integer
            Return Walls(wallIndex).MyWall.MyWallIndex
        End Function

        Public Function GetRealTimeWall(ByRef wallIndex As Integer) As WallStressCalculator.WallData
            Return Walls(wallIndex).TieRods
        End Function

        Public Function UseRT_Wall(ByRef wallIndex As Integer) As Boolean
            Return Walls(wallIndex).MyWall.UseRT_Wall
        End Function

        Public Function MyRT_WallIndex(ByRef wallIndex As Integer) As Integer
            Return Walls(wallIndex).MyWall.MyRT_WallIndex
        End Function

        ''' <summary>
        ''' Scans wall entries from BinaryResources.GetInt(1) up to GetNumberOfWalls and returns the
        ''' first idx whose wall X is at or beyond x, or the idx whose following entry's X is. For
        ''' example, with wall X values 10 then 20 in scan order, x = 15 fails the first test at the
        ''' wall at 10 but passes against 20, so the index of the wall at 10 is returned.
        ''' </summary>
        Public Function GetWallIndexAtX(ByRef x As Double) As Integer
            Dim wallCount As Integer = GetNumberOfWalls()
            For idx = BinaryResources.GetInt(1) To wallCount
                If x <= Walls(idx).MyWall.X Then
                    Return idx
                ElseIf idx < wallCount Then
                    If x <= Walls(idx + BinaryResources.GetInt(0)).MyWall.X Then Return idx
                Else
                    If x > Walls(idx).MyWall.X Then
                        Return idx
                    End If
                End If
            Next

            Return BinaryResources.GetInt(1)

        End Function
        Public Sub AddRightWall(ByRef project As CountryLookup.ProjectModel)
            ' The list is resized first so the entry at BinaryResources.GetInt(0) exists before
            ' its Stages are passed to ADD_RIGHTWALL.
            SetNumberOfWalls(BinaryResources.GetInt(0))

            CalculationModule.DefaultHandler.ADD_RIGHTWALL(Walls(BinaryResources.GetInt(1)).Stages, Walls(BinaryResources.GetInt(0)).Stages, ProjectInfo, Me, project)

        End Sub
        ''' <summary>
        ''' For each wall entry, fills its Settings spacings either from the spacings array or, for
        ''' entries flagged UseRT_Wall, from their TieRods data.
        ''' </summary>
        Public Sub SetWallResultSpacings(ByRef spacings() As WallDesign.Wall)
            'assume even number of stages per wall and number of stages same for all walls
            For idx = BinaryResources.GetInt(1) To GetNumberOfWalls()
                Try
                    If Not Walls(idx).MyWall.UseRT_Wall Then
                        ' spacings is indexed by the wall's MyWallIndex, not by the loop position
                        ' idx.
                        Dim wallIdx = Walls(idx).MyWall.MyWallIndex
                        Walls(idx).Settings.Spacing = spacings(wallIdx).S
                        Walls(idx).Settings.Sact = spacings(wallIdx).Sact
                        Walls(idx).Settings.Spass = spacings(wallIdx).Spass
                        Walls(idx).Settings.Swater = spacings(wallIdx).Swater
                    Else
                        ' All four spacings are first reset to BinaryResources.GetDouble(9), so RT
                        ' walls whose TieRods.GeneralType does not match keep that value.
                        Walls(idx).Settings.Spacing = BinaryResources.GetDouble(9)
                        Walls(idx).Settings.Sact = BinaryResources.GetDouble(9)
                        Walls(idx).Settings.Spass = BinaryResources.GetDouble(9)
                        Walls(idx).Settings.Swater = BinaryResources.GetDouble(9)

                        If Walls(idx).TieRods.GeneralType = BinaryResources.GetInt(0) Then
                            'Horizontal support
                            Walls(idx).Settings.Spacing = Walls(idx).TieRods.SpaceH
                            ' The Min caps each pressure spacing at SpaceH. For example, Sact 5
                            ' with SpaceH 3 gives 3, and Sact 2 with SpaceH 3 stays 2.
                            Walls(idx).Settings.Sact = Math.Min(Walls(idx).TieRods.Sact, Walls(idx).TieRods.SpaceH) 'User spacing for active pressure only, ie skip, typically one each 5th, but ignore here
                            Walls(idx).Settings.Spass = Math.Min(Walls(idx).TieRods.Spass, Walls(idx).TieRods.SpaceH) 'User spacing for passive pressure only, ie skip, typically one each 4th, but ignore here
                            'when multiple walls at the same section along the wall, according to user input skip spacing
                            'the Spass normal force in each wall should be compared with shear strength provided by tiebacks
                            'when Spass>Sstrength ... reduce active, increase passive, or leave it as it is
                            Walls(idx).Settings.Swater = Walls(idx).TieRods.WidthH 'totally independent of soil pressures, and user spacing
                        End If
                    End If
                Catch ex As Exception
                End Try
            Next
        End Sub

        Public Sub SetNumberOfWalls(ByRef wallCount As Integer)
            SetNumberOfWalls(wallCount, Walls)
        End Sub
        ''' <summary>
        ''' Grows or shrinks wallList so that lastIndex (Count minus BinaryResources.GetInt(0))
        ''' equals wallCount; the list is modified in place and never reassigned.
        ''' </summary>
        Public Sub SetNumberOfWalls(ByRef wallCount As Integer, ByRef wallList As List(Of StageHelpers.WallModel))
            'Need at least two entries such that a target wall and lateral movement wall can be stored and retrieved in separate memory
            Dim lastIndex As Integer = wallList.Count - BinaryResources.GetInt(0)

            ' When the counts already match, nothing runs, including the padding step below.
            If wallCount <> lastIndex Then
                If lastIndex < BinaryResources.GetInt(1) Then
                    Dim firstWall As New StageHelpers.WallModel
                    wallList.Add(firstWall)
                    lastIndex = BinaryResources.GetInt(1)
                End If

                If wallCount < lastIndex Then
                    ' Removal starts at wallCount + BinaryResources.GetInt(0) and removes
                    ' lastIndex - wallCount items, then exits without adding.
                    wallList.RemoveRange(wallCount + BinaryResources.GetInt(0), lastIndex - wallCount)
                    Exit Sub
                End If

                ' One new default WallModel is appended for each index from lastIndex +
                ' BinaryResources.GetInt(0) through wallCount.
                For idx As Integer = lastIndex + BinaryResources.GetInt(0) To wallCount
                    Dim newWall As New StageHelpers.WallModel
                    wallList.Add(newWall)
                Next
            End If

        End Sub
        Public Sub RedimPreserveStaging(ByVal stageCount As Integer)
            RedimPreserveStaging(stageCount, Walls)
        End Sub
        Public Sub RedimPreserveStaging(ByVal stageCount As Integer, ByRef wallList As List(Of StageHelpers.WallModel))
            ' Each wall entry's idx is passed on, so a default first stage created for that wall
            ' is set up with its own wall index.
            For idx = BinaryResources.GetInt(1) To wallList.Count - BinaryResources.GetInt(0)
                RedimPreserveStaging(stageCount, wallList(idx).Stages, idx)
            Next
        End Sub
        ''' <summary>
        ''' Resizes a single wall's stage list to stageCount, padding it first if it is below
        ''' BinaryResources.GetInt(1) and copying new stages from an existing one.
        ''' </summary>
        Public Sub RedimPreserveStaging(ByVal stageCount As Integer, ByRef stageList As List(Of StageListHelpers.StageSettings), ByRef wallIndex As Integer)
            With Me

                Dim lastIndex As Integer = stageList.Count - BinaryResources.GetInt(0)

                ' Unlike SetNumberOfWalls, this padding runs whether or not the target count
                ' differs.
                If lastIndex < BinaryResources.GetInt(1) Then
                    Dim firstStage As New StageListHelpers.StageSettings
                    firstStage.SetDefaultStageMethods(Me, BinaryResources.GetInt(1), wallIndex)
                    stageList.Add(firstStage)
                    lastIndex = BinaryResources.GetInt(1)
                End If

                If stageCount <> lastIndex Then

                    If stageCount < lastIndex Then
                        stageList.RemoveRange(stageCount + BinaryResources.GetInt(0), lastIndex - stageCount)
                        Exit Sub
                    End If

                    For idx As Integer = lastIndex + BinaryResources.GetInt(0) To stageCount
                        Dim newStage As New StageListHelpers.StageSettings

                        Try

                            ' lastIndex is not updated inside the loop, so every new stage is
                            ' copied from the same source stage; if Copy throws, the new stage
                            ' keeps its constructor defaults.
                            stageList(lastIndex).Copy(newStage, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0)
                        Catch ex As Exception

                        End Try
                        ' Concatenating with an empty string turns the integer into text, so idx 4
                        ' names the stage "4".
                        newStage.Name = "" & idx
                        stageList.Add(newStage)

                    Next
                End If

            End With
        End Sub

        ''' <summary>
        ''' The soil-code case comes from the support entry at BinaryResources.GetInt(1) and is
        ''' looked up in the column at sectionIndex. Each of the two checks below changes that
        ''' support only when the case calls for it and either prompt is False or the user gives the
        ''' accepted answer.
        ''' </summary>
        Public Sub SlopeApplySlopeCaseTiebackShearFactors(ByRef sectionIndex As Integer, Optional ByRef prompt As Boolean = True)
            'Check if user has checked slope factor so that application of factor is to be applied
            'then prompt, if not skip applying the slope factor
            Dim slopeCase As Integer = Supports(BinaryResources.GetInt(1)).SoilCode_Case
            ' A Boolean starts False, so declining the dialog leaves the support settings
            ' unchanged.
            Dim applySlope As Boolean
            If SoilCodeDefaults.Columns(sectionIndex).Cases(slopeCase).UseSlopeFactorForTiebackShear Then
                If prompt Then
                    ' The factor is rounded to BinaryResources.GetInt(2) decimal places for
                    ' display only; the unrounded value is what gets stored below.
                    If MsgBox("Warning: Slope-Geometry Simulation requires Tieback Factor of " & Math.Round(SoilCodeDefaults.Columns(sectionIndex).Cases(slopeCase).SlopeFactorForTiebackShear, BinaryResources.GetInt(2)) & " and Uses the Tieback Shear Design Parameter representing cohesion intercept just as a resistance for shear, but should the slope-geometry, Case-By-Case Tieback Shear Factor be applied to this design section?", CType(BinaryResources.GetInt(15), MsgBoxStyle), UnitConversions.AppTitle & " Design Section Could Be Affected By Tieback-Shear Design Parameters of SLOPE GEOMETRY") = BinaryResources.GetInt(17) Then
                        applySlope = BinaryResources.GetInt(0) <> 0
                    End If
                Else
                    applySlope = BinaryResources.GetInt(0) <> 0
                End If


                If applySlope Then
                    Supports(BinaryResources.GetInt(1)).Option_IncreaseBaseShearDueToTiebacks = BinaryResources.GetInt(0) <> 0
                    Supports(BinaryResources.GetInt(1)).UseFactorForTiebackShear = BinaryResources.GetInt(0) <> 0
                    ' The stored shear factor is the case's SlopeFactorForTiebackShear, taken
                    ' straight from SoilCodeDefaults.
                    Supports(BinaryResources.GetInt(1)).FactorTiebackShear = SoilCodeDefaults.Columns(sectionIndex).Cases(slopeCase).SlopeFactorForTiebackShear

                End If
            End If


            'If active coeff is Rankine then check if user has checked slope factor so that normal-tieback force is not included in pressure calculation
            'then prompt, if not skip
            Dim applyNormalTiebackIgnore As Boolean

            ' This check is skipped when the support already ignores the tieback normal force, so
            ' that case produces no second prompt.
            If SoilCodeDefaults.Columns(sectionIndex).Cases(slopeCase).IgnoreNormalTiebackAtWall And Not Supports(BinaryResources.GetInt(1)).IgnoreTiebackNormalAtWall Then
                If prompt Then
                    ' This dialog shows the same text and style as the shear-factor prompt above.
                    If MsgBox("Warning: Slope-Geometry Simulation requires Tieback Factor of " & Math.Round(SoilCodeDefaults.Columns(sectionIndex).Cases(slopeCase).SlopeFactorForTiebackShear, BinaryResources.GetInt(2)) & " and Uses the Tieback Shear Design Parameter representing cohesion intercept just as a resistance for shear, but should the slope-geometry, Case-By-Case Tieback Shear Factor be applied to this design section?", CType(BinaryResources.GetInt(15), MsgBoxStyle), UnitConversions.AppTitle & " Design Section Could Be Affected By Tieback-Shear Design Parameters of SLOPE GEOMETRY") = BinaryResources.GetInt(17) Then
                        applyNormalTiebackIgnore = BinaryResources.GetInt(0) <> 0
                    End If
                Else
                    applyNormalTiebackIgnore = BinaryResources.GetInt(0) <> 0
                End If


                If applyNormalTiebackIgnore Then
                    Supports(BinaryResources.GetInt(1)).IgnoreTiebackNormalAtWall = BinaryResources.GetInt(0) <> 0
                End If
            End If


        End Sub


        ''' <summary>
        ''' Math.Max raises any code below BinaryResources.GetInt(1), including the default -1, to
        ''' BinaryResources.GetInt(1). Every stage of every wall is then left with a single-entry
        ''' MultCode list.
        ''' </summary>
        Public Sub ResetMultCodeUseAllStagesAndWalls(Optional ByRef code As Integer = -1)
            Dim maxCode As Integer = Math.Max(code, BinaryResources.GetInt(1))

            For wallIdx As Integer = BinaryResources.GetInt(1) To GetNumberOfWalls()
                ' Stage indices come from GetNumberOfStages for every wall, so each wall's Stages
                ' must hold at least that many entries.
                For stageIdx As Integer = BinaryResources.GetInt(1) To GetNumberOfStages()
                    Walls(wallIdx).Stages(stageIdx).MultCode.Clear()
                    Walls(wallIdx).Stages(stageIdx).MultCode.Add(New StageListHelpers.SoilCodeEntry With {.Enabled = BinaryResources.GetInt(0) <> 0, .CodeIndex = maxCode})
                Next
            Next

        End Sub

        ''' <summary>
        ''' Builds one entry per code index from BinaryResources.GetInt(1) through codeCount, then
        ''' calls CloneList once per stage instead of assigning userDesignCodes itself.
        ''' </summary>
        Public Sub RedimDesignSectionMultipleUserSelect(ByRef codeCount As Integer)
            Dim userDesignCodes As New List(Of StageListHelpers.SoilCodeEntry)

            For idx = BinaryResources.GetInt(1) To codeCount
                userDesignCodes.Add(New StageListHelpers.SoilCodeEntry With {.Enabled = BinaryResources.GetInt(0) <> 0, .CodeIndex = idx})
            Next

            For wallIdx As Integer = BinaryResources.GetInt(1) To GetNumberOfWalls()
                For stageIdx = BinaryResources.GetInt(1) To GetNumberOfStages()
                    Walls(wallIdx).Stages(stageIdx).MultCode = StageListHelpers.SoilCodeEntry.CloneList(userDesignCodes)
                Next
            Next
        End Sub
        Public Sub PassUserCodeSelectionsToAllStages()
            Dim codes As New List(Of StageListHelpers.SoilCodeEntry)

            ' The MultCode of the reference stage (wall and stage at BinaryResources.GetInt(1)) is
            ' taken as the list to spread to all stages.
            codes = StageListHelpers.SoilCodeEntry.CloneList(Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).MultCode) 'all previous stages had the same value so need to retrieve one so, set default value to this user code list
            ' An empty reference list is replaced by one entry with CodeIndex
            ' BinaryResources.GetInt(1), so no stage ends up with an empty list.
            If codes.Count = 0 Then
                Dim entry As New StageListHelpers.SoilCodeEntry With {.CodeIndex = BinaryResources.GetInt(1), .Enabled = BinaryResources.GetInt(0) <> 0}
                codes.Add(entry)
            End If
            For wallIdx As Integer = BinaryResources.GetInt(1) To GetNumberOfWalls()
                For stageIdx = BinaryResources.GetInt(1) To GetNumberOfStages()
                    Walls(wallIdx).Stages(stageIdx).MultCode = StageListHelpers.SoilCodeEntry.CloneList(codes)
                Next
            Next
        End Sub
        ''' <summary>
        ''' Like PassUserCodeSelectionsToAllStages, but first drops entries whose CodeIndex lies
        ''' outside BinaryResources.GetInt(1) through maxCode.
        ''' </summary>
        Public Sub ExamineUserCodeLists(ByRef maxCode As Integer)

            Dim codes As New List(Of StageListHelpers.SoilCodeEntry)

            codes = StageListHelpers.SoilCodeEntry.CloneList(Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).MultCode) 'all previous stages had the same value so need to retrieve one so, set default value to this user code list

            ' Walking backwards keeps RemoveAt from shifting entries that have not been visited
            ' yet. For example, with maxCode 3 and codes 2 and 5, only 5 is removed.
            For idx As Integer = codes.Count - BinaryResources.GetInt(0) To BinaryResources.GetInt(1) Step -1
                If codes(idx).CodeIndex > maxCode Or codes(idx).CodeIndex < BinaryResources.GetInt(1) Then
                    codes.RemoveAt(idx)
                End If

            Next
            ' If every entry was out of range, a single default entry is restored before the list
            ' is spread.
            If codes.Count = 0 Then
                Dim entry As New StageListHelpers.SoilCodeEntry With {.CodeIndex = BinaryResources.GetInt(1), .Enabled = BinaryResources.GetInt(0) <> 0}
                codes.Add(entry)
            End If
            For wallIdx As Integer = BinaryResources.GetInt(1) To GetNumberOfWalls()
                For stageIdx = BinaryResources.GetInt(1) To GetNumberOfStages()
                    Walls(wallIdx).Stages(stageIdx).MultCode = StageListHelpers.SoilCodeEntry.CloneList(codes)
                Next
            Next
        End Sub

        ''' <summary>
        ''' Grows by calling AddStage once per missing stage, or shrinks by deleting stage indices
        ''' from currentStages down to numStages + BinaryResources.GetInt(0).
        ''' </summary>
        Public Sub AdjustStages(ByRef numStages As Integer, ByRef project As CountryLookup.ProjectModel)

            Dim currentStages As Integer = GetNumberOfStages()

            If numStages > currentStages Then
                For idx = currentStages + BinaryResources.GetInt(0) To numStages
                    AddStage(project, "")
                Next
            ElseIf currentStages > numStages Then
                ' Deleting from the highest index downward keeps the lower indices still to be
                ' visited valid.
                For idx = currentStages To numStages + BinaryResources.GetInt(0) Step -1
                    DeleteStageDS(idx, project)
                Next
            End If

        End Sub
        Public Sub AddStage(ByRef project As CountryLookup.ProjectModel, Optional ByVal stageName As String = "")
            ' Calculated results are reset before the stage lists change.
            ResetCalculatedDesignSection(Me, BinaryResources.GetInt(1) <> 0)
            Nstages = GetNumberOfStages()
            ' The new stage is added first to the wall entry at BinaryResources.GetInt(1), and
            ' Nstages is read again afterwards because the count has changed.
            AddStage(Walls(BinaryResources.GetInt(1)).Stages, Nstages + BinaryResources.GetInt(0), Me, project)
            Nstages = GetNumberOfStages() 'numstages is index of last stage here, ie from excavation lifts

            CurrentStage = Nstages

            If GetNumberOfWalls() > BinaryResources.GetInt(1) Then
                ' The Try wraps the whole loop, so an exception on one wall also skips the walls
                ' after it.
                Try
                    For idx = BinaryResources.GetInt(0) To GetNumberOfWalls()

                        AddStage_ForStage(Walls(idx).Stages, Nstages, BinaryResources.GetInt(1) <> 0)

                    Next
                Catch ex As Exception

                End Try
            End If

            ' With an empty name, each new stage keeps the name given by the AddStage overloads.
            If stageName <> "" Then
                Dim lastStage = GetNumberOfStages()
                For idx = BinaryResources.GetInt(1) To GetNumberOfWalls()
                    Walls(idx).Stages(lastStage).Name = stageName
                Next
            End If
        End Sub


    End Class

End Module
