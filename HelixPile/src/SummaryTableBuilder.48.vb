Partial Friend Module SummaryTableBuilder
    Partial Public Class DesignSection
        ' The pile FS floor and the 1/phi returns below are taken as they stand in the helical twin (MOD_DesignSection.24): an FS of 1 is a factor of 1.
        Private Const ConvFsToGammaF As Double = 1

        ''' <summary>
        ''' Passes one stage of the chosen wall (UserWall 0 or 1) to the single-stage overload. Any
        ''' other UserWall value falls through to 9999, the value these methods use for "no
        ''' governing factor".
        ''' </summary>
        Public Function ReturnCriticalDS_FStipWedge(ByRef Stage As Integer, ByRef UserWall As Integer) As Double

            Select Case UserWall

                Case 0

                    Return ReturnCriticalDS_FStipWedge(Me.Walls(0).Stages(Stage))

                Case 1

                    Return ReturnCriticalDS_FStipWedge(Me.Walls(1).Stages(Stage))

            End Select

            Return 9999

        End Function

        ''' <summary>
        ''' Keeps the smallest tip-wedge factor of safety among stages that have the check on, are
        ''' calculated and carry a factor of at least 0.01. Factors below 0.01 count as not
        ''' computed. Example: eligible factors 1.8, 0.0 and 1.4 give 1.4. An empty list, or a list
        ''' with no eligible stage, returns 9999.
        ''' </summary>
        Public Function ReturnCriticalDS_FStipWedge(ByRef MyStages As System.Collections.Generic.List(Of StageListHelpers.StageSettings)) As Double

            Dim TempDouble, FS As Double, DoubleAssigned As Boolean

            FS = 9999

            For i = 0 To MyStages.Count - 1
                ' The And pair is evaluated before AndAlso, so SoilSettings is read only when both
                ' flags are true.
                If MyStages(i).CheckTipWedge = True And MyStages(i).IsCalculated = True AndAlso MyStages(i).SoilSettings.FactorOfSafety >= 0.01 Then
                    DoubleAssigned = True
                    TempDouble = MyStages(i).SoilSettings.FactorOfSafety
                    FS = Math.Min(FS, TempDouble)
                End If

            Next

            ' When no stage qualified, FS still holds its 9999 seed, which callers read as "no
            ' result".
            If DoubleAssigned = False Then FS = 9999

            Return FS

        End Function

        ''' <summary>
        ''' Applies the list overload's three tests to one stage. It returns that stage's tip-wedge
        ''' factor when the stage qualifies and 9999 otherwise.
        ''' </summary>
        Public Function ReturnCriticalDS_FStipWedge(ByRef MyStage As StageListHelpers.StageSettings) As Double

            Dim TempDouble, FS As Double, DoubleAssigned As Boolean

            FS = 9999


            If MyStage.CheckTipWedge = True And MyStage.IsCalculated = True AndAlso MyStage.SoilSettings.FactorOfSafety >= 0.01 Then
                DoubleAssigned = True
                TempDouble = MyStage.SoilSettings.FactorOfSafety
                FS = Math.Min(FS, TempDouble)

            End If


            If DoubleAssigned = False Then FS = 9999

            Return FS

        End Function

        ''' <summary>
        ''' Governing circular-slip factor over all stages of wall 0, combined with wall 1 when
        ''' UseRightWall is set. Each per-wall call already returns 9999 when nothing qualifies, so
        ''' 9999 passes the thresholds and simply loses any minimum. Example: left 1.5 and right 1.2
        ''' give 1.2; left 9999 and right 1.3 give 1.3.
        ''' </summary>
        Public Function ReturnCriticalDS_FScircular() As Double

            Dim tFS_left, tFS_right, FS As Double

            FS = 9999


            tFS_left = ReturnCriticalDS_FScircular(Me.Walls(0).Stages)

            If tFS_left > 0.01 Then
                FS = tFS_left
            End If

            If UseRightWall = True Then

                tFS_right = ReturnCriticalDS_FScircular(Me.Walls(1).Stages)

                If tFS_right >= 0.01 Then
                    If tFS_left >= 0.01 Then
                        FS = Math.Min(tFS_left, tFS_right)
                    Else
                        FS = tFS_right
                    End If
                End If
            End If


            Return FS

        End Function

        ''' <summary>
        ''' Same left/right combination as the parameterless overload, restricted to a single stage
        ''' index on each wall.
        ''' </summary>
        Public Function ReturnCriticalDS_FScircular(ByRef Stage As Integer) As Double

            Dim tFS_left, tFS_right, FS As Double

            FS = 9999


            tFS_left = ReturnCriticalDS_FScircular(Me.Walls(0).Stages(Stage))

            If tFS_left > 0.01 Then
                FS = tFS_left
            End If

            If UseRightWall = True Then

                tFS_right = ReturnCriticalDS_FScircular(Me.Walls(1).Stages(Stage))

                If tFS_right >= 0.01 Then
                    If tFS_left >= 0.01 Then
                        FS = Math.Min(tFS_left, tFS_right)
                    Else
                        FS = tFS_right
                    End If
                End If
            End If


            Return FS

        End Function

        ''' <summary>
        ''' Circular-slip counterpart of the tip-wedge selector: UserWall 0 or 1 chooses the wall,
        ''' and any other value returns 9999.
        ''' </summary>
        Public Function ReturnCriticalDS_FScircular(ByRef Stage As Integer, ByRef UserWall As Integer) As Double

            Select Case UserWall

                Case 0

                    Return ReturnCriticalDS_FScircular(Me.Walls(0).Stages(Stage))

                Case 1

                    Return ReturnCriticalDS_FScircular(Me.Walls(1).Stages(Stage))

            End Select

            Return 9999

        End Function

        ''' <summary>
        ''' Minimum CircularFS over stages that have CheckCircular on, are calculated and carry a
        ''' factor of at least 0.01. Example: eligible stages with 1.25 and 1.10 give 1.10. An empty
        ''' list or no qualifying stage gives 9999.
        ''' </summary>
        Public Function ReturnCriticalDS_FScircular(ByRef MyStages As System.Collections.Generic.List(Of StageListHelpers.StageSettings)) As Double

            Dim TempDouble, FS As Double, DoubleAssigned As Boolean

            FS = 9999

            For i = 0 To MyStages.Count - 1
                If MyStages(i).CheckCircular = True And MyStages(i).IsCalculated = True AndAlso MyStages(i).CircularFS >= 0.01 Then
                    DoubleAssigned = True
                    TempDouble = MyStages(i).CircularFS
                    FS = Math.Min(FS, TempDouble)
                End If

            Next

            If DoubleAssigned = False Then FS = 9999

            Return FS

        End Function

        ''' <summary>
        ''' Single-stage version: returns the stage's CircularFS if it passes the same three tests,
        ''' otherwise 9999.
        ''' </summary>
        Public Function ReturnCriticalDS_FScircular(ByRef MyStage As StageListHelpers.StageSettings) As Double

            Dim TempDouble, FS As Double, DoubleAssigned As Boolean

            FS = 9999

            If MyStage.CheckCircular = True And MyStage.IsCalculated = True AndAlso MyStage.CircularFS >= 0.01 Then
                DoubleAssigned = True
                TempDouble = MyStage.CircularFS
                FS = Math.Min(FS, TempDouble)
            End If

            If DoubleAssigned = False Then FS = 9999

            Return FS

        End Function

        ''' <summary>
        ''' Sets up one stage's FE run. The folder getters are called first, with their returned
        ''' paths not kept. The stage's solution, model and results folders are then put through the
        ''' delete-or-create step. Finally the model is exported in Gmsh format into the Gmsh
        ''' folder, with the flag set to True.
        ''' </summary>
        Sub loadFEM(ByRef Stage As Integer, ByRef MyWaterTable As DesignSection, ByRef MyWells As System.Collections.Generic.List(Of EarthPressure.SoilLayer2), ByRef MyTempWaterTable As FileUtilities.LogFile)

            Dim tempFolder As String

            FEMgetModelFolder(Stage)
            FEMgetRegultsFolder(Stage)
            FEMgetSolutionsFolder(Stage)
            FEMgetEngineFolder()
            tempFolder = FEMgetGmshFolder()

            FEMclearAndCreateResultFolders(Stage)

            ' Folder preparation has to come before this export, because
            ' FEMclearAndCreateResultFolders removes an existing folder together with everything
            ' in it.
            ExtraData.ExportModelInGmshFormat(tempFolder, True)

        End Sub

        ''' <summary>
        ''' The FE run for the ground flow alone, of a section analysed otherwise by limit
        ''' equilibrium: the model is set up and exported as for the full FE run (loadFEM), and the
        ''' flow solution then reads its heads from the results folder.
        ''' </summary>
        Sub PerformFEMonlygroundflow(ByRef Stage As Integer, ByRef MyWaterTable As DesignSection, ByRef MyWells As System.Collections.Generic.List(Of EarthPressure.SoilLayer2), ByRef MyTempWaterTable As FileUtilities.LogFile)
            ' Runs the same setup and export as loadFEM for the given stage; this method does
            ' nothing further.
            loadFEM(Stage, MyWaterTable, MyWells, MyTempWaterTable)
        End Sub

        ''' <summary>
        ''' Parallel counterpart of loadFEM. Its folders are keyed by UserWallForMapping rather than
        ''' by Stage and sit under temp_ paths; for example, index 2 gives
        ''' "...\Current_Model\temp_2\". The Gmsh export runs with its flag False, and the solution
        ''' export then writes into that temp_ model folder.
        ''' </summary>
        Sub PrepareForFEM_parallel(ByRef Stage As Integer, ByRef UserWallForMapping As Integer, ByRef MyWaterTable As DesignSection, ByRef MyWells As System.Collections.Generic.List(Of EarthPressure.SoilLayer2))

            Dim tempFolder, tempFolder00 As String

            tempFolder00 = FEMgetModelFolder_parallel(UserWallForMapping)
            tempFolder = FEMgetGmshFolder()

            ' Clearing runs before both exports so that neither export writes into a folder that
            ' is deleted afterwards.
            FEMclearAndCreateResultFolders_parallel(UserWallForMapping)

            ExtraData.ExportModelInGmshFormat_parallel(tempFolder, False)  'for parallel

            ExtraData.ExportModelForSolution_parallel(tempFolder00)

        End Sub

        ''' <summary>
        ''' Sets per-stage status flags before an FE second-order run. Every stage on every wall is
        ''' first marked solved, calculated and locked. FEMSecondOrderAll = -1 then unmarks and
        ''' unlocks all of them. Any other value N unmarks and unlocks stages 1 to N-3, marks stage
        ''' N-1 solved and calculated but unlocked, and leaves the rest solved and locked. Example N
        ''' = 5: stages 1 and 2 reset, stage 4 solved but unlocked, stages 3 and 5 onward locked.
        ''' Walls and stages are indexed from 1 here.
        ''' </summary>
        Public Sub adjustReturnCode(ByRef FEMSecondOrderAll As Integer, ByRef MyWaterTable As DesignSection)

            For UserWall = 1 To MyWaterTable.GetNumberOfWalls

                For Stage = 1 To MyWaterTable.GetNumberOfStages
                    MyWaterTable.Walls(UserWall).Stages(Stage).IsSolved = True
                    ' IsCalculated is copied from IsSolved, so the two flags stay equal in every
                    ' pass.
                    MyWaterTable.Walls(UserWall).Stages(Stage).IsCalculated = MyWaterTable.Walls(UserWall).Stages(Stage).IsSolved
                    MyWaterTable.Walls(UserWall).Stages(Stage).IsLocked = True
                Next
            Next

            If FEMSecondOrderAll = -1 Then 'calculating for all

                For UserWall = 1 To MyWaterTable.GetNumberOfWalls

                    For Stage = 1 To MyWaterTable.GetNumberOfStages
                        MyWaterTable.Walls(UserWall).Stages(Stage).IsSolved = False
                        MyWaterTable.Walls(UserWall).Stages(Stage).IsCalculated = MyWaterTable.Walls(UserWall).Stages(Stage).IsSolved
                        MyWaterTable.Walls(UserWall).Stages(Stage).IsLocked = False
                    Next
                Next

            Else 'only calculating for 1


                For UserWall = 1 To MyWaterTable.GetNumberOfWalls


                    ' For N below 4 the upper bound is under 1, so this loop runs zero times and
                    ' only stage N-1 is changed.
                    For Stage = 1 To FEMSecondOrderAll - 3
                        MyWaterTable.Walls(UserWall).Stages(Stage).IsSolved = False
                        MyWaterTable.Walls(UserWall).Stages(Stage).IsCalculated = MyWaterTable.Walls(UserWall).Stages(Stage).IsSolved
                        MyWaterTable.Walls(UserWall).Stages(Stage).IsLocked = False
                    Next

                    MyWaterTable.Walls(UserWall).Stages(FEMSecondOrderAll - 1).IsSolved = True
                    MyWaterTable.Walls(UserWall).Stages(FEMSecondOrderAll - 1).IsCalculated = True
                    MyWaterTable.Walls(UserWall).Stages(FEMSecondOrderAll - 1).IsLocked = False

                Next


            End If

        End Sub

        ''' <summary>
        ''' Handles the stage's solution, model and results folders with one rule. An existing
        ''' folder is deleted with all its contents and is not recreated in this method; a missing
        ''' folder is created. Example: the first call creates all three folders, and a second call
        ''' made while they still exist removes them.
        ''' </summary>
        Sub FEMclearAndCreateResultFolders(ByRef Stage As Integer)

            Dim tempFolder As String
            Dim tempFolder00 As String
            Dim tempFolder000 As String


            tempFolder = FEMgetSolutionsFolder(Stage)
            tempFolder00 = FEMgetModelFolder(Stage)
            tempFolder000 = FEMgetRegultsFolder(Stage)

            'Sol is assumed to be deleted after it is read.

            'Delete Sol precautionary
            If My.Computer.FileSystem.DirectoryExists(tempFolder) = True Then

                My.Computer.FileSystem.DeleteDirectory(tempFolder, FileIO.DeleteDirectoryOption.DeleteAllContents)

            Else

                My.Computer.FileSystem.CreateDirectory(tempFolder)

            End If

            If My.Computer.FileSystem.DirectoryExists(tempFolder00) = True Then
                My.Computer.FileSystem.DeleteDirectory(tempFolder00, FileIO.DeleteDirectoryOption.DeleteAllContents)
            Else

                My.Computer.FileSystem.CreateDirectory(tempFolder00)

            End If

            If My.Computer.FileSystem.DirectoryExists(tempFolder000) = True Then
                My.Computer.FileSystem.DeleteDirectory(tempFolder000, FileIO.DeleteDirectoryOption.DeleteAllContents)
            Else
                My.Computer.FileSystem.CreateDirectory(tempFolder000)
            End If

        End Sub

        ''' <summary>
        ''' Same delete-or-create rule for the temp_ folders of the given index.
        ''' PrepareForFEM_parallel passes the wall mapping index here, not a stage.
        ''' </summary>
        Sub FEMclearAndCreateResultFolders_parallel(ByRef Stage As Integer)

            Dim tempFolder As String
            Dim tempFolder00 As String
            Dim tempFolder000 As String


            tempFolder = FEMgetSolutionsFolder_parallel(Stage)
            tempFolder00 = FEMgetModelFolder_parallel(Stage)
            tempFolder000 = FEMgetRegultsFolder_parallel(Stage)

            'Sol is assumed to be deleted after it is read.

            'Delete Sol precautionary
            If My.Computer.FileSystem.DirectoryExists(tempFolder) = True Then

                My.Computer.FileSystem.DeleteDirectory(tempFolder, FileIO.DeleteDirectoryOption.DeleteAllContents)

            Else

                My.Computer.FileSystem.CreateDirectory(tempFolder)

            End If

            If My.Computer.FileSystem.DirectoryExists(tempFolder00) = True Then
                My.Computer.FileSystem.DeleteDirectory(tempFolder00, FileIO.DeleteDirectoryOption.DeleteAllContents)
            Else

                My.Computer.FileSystem.CreateDirectory(tempFolder00)

            End If

            If My.Computer.FileSystem.DirectoryExists(tempFolder000) = True Then
                My.Computer.FileSystem.DeleteDirectory(tempFolder000, FileIO.DeleteDirectoryOption.DeleteAllContents)
            Else
                My.Computer.FileSystem.CreateDirectory(tempFolder000)
            End If

        End Sub

        ''' <summary>
        ''' Each path builder joins UnitConversions.ColumnHeaderText with a fixed subfolder.
        ''' Non-parallel paths end in the bare index with no trailing backslash; stage 3 gives
        ''' "...FEM_Models\Current_Model\3". Parallel paths use "temp_" plus the index and end with
        ''' a backslash, as in "...\temp_3\". This function builds the same string as
        ''' FEMgetModelFolder_parallel.
        ''' </summary>
        Function FEMgetModelFolderParallel(ByRef Stage As Integer) As String
            FEMgetModelFolderParallel = UnitConversions.ColumnHeaderText + "FEM_Models\Current_Model\temp_" + CStr(Stage) + "\"
        End Function

        Function FEMgetModelFolder(ByRef Stage As Integer) As String
            FEMgetModelFolder = UnitConversions.ColumnHeaderText + "FEM_Models\Current_Model\" + CStr(Stage) + ""
        End Function

        Function FEMgetModelFolder_parallel(ByRef Stage As Integer) As String
            FEMgetModelFolder_parallel = UnitConversions.ColumnHeaderText + "FEM_Models\Current_Model\temp_" + CStr(Stage) + "\"
        End Function

        Function FEMgetRegultsFolder(ByRef Stage As Integer) As String
            FEMgetRegultsFolder = UnitConversions.ColumnHeaderText + "FEM_Models\Current_Results\" + CStr(Stage) + ""
        End Function

        Function FEMgetRegultsFolder_parallel(ByRef Stage As Integer) As String
            FEMgetRegultsFolder_parallel = UnitConversions.ColumnHeaderText + "FEM_Models\Current_Results\temp_" + CStr(Stage) + "\"
        End Function

        Function FEMgetSolutionsFolder(ByRef Stage As Integer) As String
            FEMgetSolutionsFolder = UnitConversions.ColumnHeaderText + "FEM_Models\Current_Solution\" + CStr(Stage) + ""
        End Function

        Function FEMgetSolutionsFolder_parallel(ByRef Stage As Integer) As String
            FEMgetSolutionsFolder_parallel = UnitConversions.ColumnHeaderText + "FEM_Models\Current_Solution\temp_" + CStr(Stage) + "\"
        End Function

        ''' <summary>
        ''' Fixed soil-tests folder with a trailing backslash; it does not depend on any stage.
        ''' </summary>
        Function FEMSoilTestsFolder() As String
            FEMSoilTestsFolder = UnitConversions.ColumnHeaderText + "FEM_Models\Current_SoilTests\"
        End Function


        ''' <summary>
        ''' Joins UnitConversions.ProjectFolder and UnitConversions.WarningMessage with no separator
        ''' added, so any separator must already be part of one of them.
        ''' </summary>
        Function FEMgetEngineFolder() As String
            FEMgetEngineFolder = UnitConversions.ProjectFolder + UnitConversions.WarningMessage
        End Function

        ''' <summary>
        ''' Returns UnitConversions.RowHeaderText unchanged. loadFEM and PrepareForFEM_parallel
        ''' export the Gmsh model to this path.
        ''' </summary>
        Function FEMgetGmshFolder() As String
            FEMgetGmshFolder = UnitConversions.RowHeaderText
        End Function

        ''' <summary>
        ''' Chooses a suggested wall friction ratio from each wall's section (1/2, 1/5 or 1.0) and
        ''' writes it to DFRP with DFrictionType 0. It then clears UseWallFRA and UseWallFRP on
        ''' every stage of that wall. The wall section is looked up through GetWallSection with the
        ''' given project model.
        ''' </summary>
        Public Sub FEM_SetSuggestedWallFrictionSettings(ByRef MySheetPilingManager As CountryLookup.ProjectModel)

            Dim LongTermStiffness_GH As Double = 1.0 / 2.0
            Dim LongTermStiffness_5H As Double = 1.0 / 5.0
            Dim ShortTermWallStiffness As Double = 1.0

            ' ActiveWallIndex is set to 1 before the loop, and walls are visited from index 1 up
            ' to GetNumberOfWalls.
            Me.ActiveWallIndex = 1
            For UserWall = 1 To GetNumberOfWalls()

                ' The 0.5 start value stays for any WallType not matched below.
                Dim tempDouble As Double = LongTermStiffness_GH

                Dim MyWall As WallDesign.Wall = GetWallSection(UserWall, MySheetPilingManager)



                Select Case MyWall.WallType

                    Case 0 'soil wall

                        ' For soil walls the class index decides: 0 and 17 give 0.5, while 78, 172
                        ' and 37 give 0.2. Every other class goes to the width comparison.
                        Select Case MyWall.WallTypeClassIndex

                            Case 0, 17 'clay  or tie back wall (e.g. slurry)


                                tempDouble = LongTermStiffness_GH

                            Case 78, 172  'ETA of soilmix

                                tempDouble = LongTermStiffness_5H

                            Case 37

                                tempDouble = LongTermStiffness_5H

                            Case Else

                                ' Both sides are rounded to two decimals before the comparison, so
                                ' differences below 0.005 cannot change the choice. Example: Width
                                ' 0.60 against Beam.D 0.50 times Span 1.0 gives 0.5. A Width of
                                ' exactly 0.50 is not greater, so it gives 0.2.
                                If Math.Round(MyWall.Width, 2) > Math.Round(MyWall.Beam.D * ProjectInfo.Span, 2) Then

                                    tempDouble = LongTermStiffness_GH

                                Else

                                    tempDouble = LongTermStiffness_5H

                                End If

                        End Select


                    Case 1, 18 'Interlocking or Interlocking with capping beam


                        tempDouble = LongTermStiffness_5H

                    Case 21

                        tempDouble = ShortTermWallStiffness

                End Select


                Walls(UserWall).MyWall.DFRP = tempDouble
                Walls(UserWall).MyWall.DFrictionType = 0

                For Stage = 1 To GetNumberOfStages()
                    Walls(UserWall).Stages(Stage).UseWallFRA = False
                    Walls(UserWall).Stages(Stage).UseWallFRP = False
                Next

            Next

        End Sub

        ''' <summary>
        ''' Recomputes wave and flood pressures stage by stage. For each stage, Return_TempUserCode
        ''' fills one temporary user code set, which all walls then share. Its Cases(1) supplies the
        ''' global-multiplier flag and the F_DriveEarth factor to both calculations. Waves are
        ''' computed only when DesignMethod is above 1, and floods only when CalculationMode is
        ''' above 1. Because the Try surrounds both loops, an exception ends the pass for all
        ''' remaining stages and walls without any report.
        ''' </summary>
        Public Sub SetWavePressuresAllStages(ByRef tMySheetPilingManager As CountryLookup.ProjectModel)

            Try


                For Stage = 1 To GetNumberOfStages()

                    Dim MyTempUserCode As SoilCodeDefaults.SoilCodeSet = New SoilCodeDefaults.SoilCodeSet()

                    Call Return_TempUserCode(Stage, MyTempUserCode)

                    For UserWall = 1 To GetNumberOfWalls()

                        If Me.Walls(UserWall).Stages(Stage).WaveSettings.DesignMethod > 1 Then

                            Call Me.Walls(UserWall).Stages(Stage).WaveSettings.CalculateWavePressures(Stage, Me, UserWall, Me.Walls(UserWall).Stages(Stage).MyXML, Me.Walls(UserWall).Settings, tMySheetPilingManager, True, MyTempUserCode, MyTempUserCode.Cases(1).UseGlobalMultiplierInParatie, MyTempUserCode.Cases(1).F_DriveEarth)

                        End If

                        If Me.Walls(UserWall).Stages(Stage).FloodSettings.CalculationMode > 1 Then

                            Call DebrisLoadModule.Context.CalculateFloodPressuresOnWallSide(Me, Stage, UserWall, Me.Walls(UserWall).Settings, MyTempUserCode.Cases(1), tMySheetPilingManager.Walls, MyTempUserCode.Cases(1).UseGlobalMultiplierInParatie, MyTempUserCode.Cases(1).F_DriveEarth, True, True, Me.Walls(UserWall).Stages(Stage).MyXML)

                        End If

                    Next UserWall

                Next Stage



            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Helical bearing factor, chosen by precedence where later steps overwrite earlier ones.
        ''' It starts at Math.Max(1, FS_HelicalBearing), so 0.8 gives 1 and 2.5 gives 2.5. User pile
        ''' factors replace that value. A risk method above 0 returns 1/phi at once; phi 0.5 gives
        ''' 2.0. Otherwise an active soil code, and then an active user code, overwrite the value in
        ''' turn.
        ''' </summary>
        Public Function Return_FS_BearingHelical(ByRef Stage As Integer, ByRef [Lib] As DesignSection, ByRef SheetPiling_gammaB As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings) As Double

            Dim Part2 As Double = Math.Max(1 / ConvFsToGammaF, SheetPiling_gammaB.FS_HelicalBearing)
            '
            If [Lib].Stages(Stage).UseUserPileFactors = True Then
                Part2 = [Lib].Stages(Stage).UserBearingFactor
            End If

            ' This risk return sits before the Try, so an exception raised by Return_PHI_g_ULT
            ' here reaches the caller.
            If SheetPiling_gammaB.RiskSettings.RiskMethod > 0 Then
                Return 1 / ConvFsToGammaF / SheetPiling_gammaB.Return_PHI_g_ULT(SheetPiling_gammaB.RiskSettings, -1)
            End If
            '
            Try
                ' The soil-code value is PileResistanceCases(2).GammaB, indexed by the RcombPiles
                ' of the stage's selected code case.
                If [Lib].Stages(Stage).SoilCode_Use = True Then
                    Part2 = SoilCodeDefaults.Columns([Lib].Stages(Stage).SoilCode_Index).PileResistanceCases(2).GammaB(SoilCodeDefaults.Columns([Lib].Stages(Stage).SoilCode_Index).Cases([Lib].Stages(Stage).SoilCode_Case).RcombPiles)
                End If

                'User Code
                If [Lib].Stages(Stage).UseMultipleCodes = True Then
                    ' The temporary user code set is filled for this stage from the section's user
                    ' code index, and its GammaB(0) replaces any earlier value. An exception in
                    ' either lookup is swallowed, leaving Part2 at the last value assigned.
                    Dim iTemp As Integer = [Lib].Return_UserCodeIndex
                    Dim MyTempUserCode As New SoilCodeDefaults.SoilCodeSet(0)
                    Call [Lib].Return_TempUserCode(Stage, iTemp, MyTempUserCode)

                    Part2 = MyTempUserCode.PileResistanceCases(2).GammaB(0)

                End If
            Catch ex As Exception

            End Try

            Return Part2
        End Function

        ''' <summary>
        ''' Helical shaft factor, following the same precedence as the bearing version but producing
        ''' two results. Part2_1, the resistance factor, is returned when IsLRFD is False; Part2_2,
        ''' the skin factor F_Qskin, is returned when it is True. The risk shortcut here needs
        ''' RiskMethod above 1, so RiskMethod 1 falls through to the code lookups.
        ''' </summary>
        Public Function Return_FS_ShaftHelical(ByRef Stage As Integer, ByRef [Lib] As DesignSection, ByRef IsLRFD As Boolean, ByRef SheetPiling_gammaS As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings) As Double 'IsLRFD = True for LRFD

            Dim Part2_1 As Double = Math.Max(1 / ConvFsToGammaF, SheetPiling_gammaS.FS_HelicalShaft)
            '
            If [Lib].Stages(Stage).UseUserPileFactors = True Then
                Part2_1 = [Lib].Stages(Stage).UserShaftFactor
            End If

            If SheetPiling_gammaS.RiskSettings.RiskMethod > 1 Then
                Return 1 / ConvFsToGammaF / SheetPiling_gammaS.Return_PHI_g_ULT(SheetPiling_gammaS.RiskSettings, -1)
            End If

            ' Part2_2 starts equal to Part2_1, so without any code both modes return the same
            ' value; for example, a user shaft factor of 1.8 gives 1.8 either way.
            Dim Part2_2 As Double = Part2_1

            Try
                If [Lib].Stages(Stage).SoilCode_Use = True Then
                    ' The soil code supplies GammaST from PileResistanceCases(3), indexed by the
                    ' case's RcombPiles, and supplies F_Qskin from that same case.
                    Part2_1 = SoilCodeDefaults.Columns([Lib].Stages(Stage).SoilCode_Index).PileResistanceCases(3).GammaST(SoilCodeDefaults.Columns([Lib].Stages(Stage).SoilCode_Index).Cases([Lib].Stages(Stage).SoilCode_Case).RcombPiles)
                    Part2_2 = SoilCodeDefaults.Columns([Lib].Stages(Stage).SoilCode_Index).Cases([Lib].Stages(Stage).SoilCode_Case).F_Qskin
                End If

                'User Code
                If [Lib].Stages(Stage).UseMultipleCodes = True Then

                    ' This user code set is built with 1 and read at index 1 for both GammaST and
                    ' Cases. When active, it overrides both soil-code values.
                    Dim MyTempUserCode As New SoilCodeDefaults.SoilCodeSet(1)
                    Call [Lib].Return_TempUserCode(Stage, [Lib].Return_UserCodeIndex, MyTempUserCode)

                    Part2_1 = MyTempUserCode.PileResistanceCases(3).GammaST(1)
                    Part2_2 = MyTempUserCode.Cases(1).F_Qskin

                End If
            Catch ex As Exception

            End Try

            If IsLRFD = False Then

                Return Part2_1

            Else

                Return Part2_2

            End If
        End Function

        ''' <summary>
        ''' Bearing factor for general piles. It uses the same default and user override as the
        ''' helical version. A risk method, either in the settings or in the selected code case,
        ''' returns 1/phi. Otherwise, with IsActive6 off, pilingType picks a resistance case whose
        ''' GammaB is used. With IsActive6 on, the factor is the reciprocal of Return_TipResist for
        ''' the pile's soil type. An active user code then overwrites the result by the same rules.
        ''' </summary>
        Public Function Return_FS_Bearing(ByRef Stage As Integer, ByRef [Lib] As DesignSection, ByRef pilingType As Integer, ByRef EachPile As EarthPressure.SoilLayer2, ByRef SheetPiling_gammaB As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings) As Double

            Dim Part2 As Double = Math.Max(1 / ConvFsToGammaF, SheetPiling_gammaB.FS_HelicalBearing)
            '
            If [Lib].Stages(Stage).UseUserPileFactors = True Then
                Part2 = [Lib].Stages(Stage).UserBearingFactor
            End If

            Dim cs As Integer = 2

            Try

                ' Unlike the helical version, this check sits inside the Try, so an exception here
                ' is swallowed and the default or user factor is returned.
                If SheetPiling_gammaB.RiskSettings.RiskMethod > 0 Then
                    Return 1 / ConvFsToGammaF / SheetPiling_gammaB.Return_PHI_g_ULT(SheetPiling_gammaB.RiskSettings, -1)
                End If
                '
                If [Lib].Stages(Stage).SoilCode_Use = True Then

                    ' The code case's own risk method is passed to Return_PHI_g_ULT in place of
                    ' -1.
                    If SoilCodeDefaults.Columns([Lib].Stages(Stage).SoilCode_Index).Cases([Lib].Stages(Stage).SoilCode_Case).RiskBasedMethodForPileCapacity > 0 Then
                        Return 1 / ConvFsToGammaF / SheetPiling_gammaB.Return_PHI_g_ULT(SheetPiling_gammaB.RiskSettings, SoilCodeDefaults.Columns([Lib].Stages(Stage).SoilCode_Index).Cases([Lib].Stages(Stage).SoilCode_Case).RiskBasedMethodForPileCapacity)
                    End If

                    If SoilCodeDefaults.Columns([Lib].Stages(Stage).SoilCode_Index).IsActive6 = False Then

                        ' Mapping: pile types 5 and 6 give case 2; -1, 1, 3 and 4 give case 1;
                        ' type 2 gives case 0. Any other pilingType keeps cs at 2.
                        Select Case pilingType

                            Case 5, 6
                                'chgv(rev1)
                                cs = 2
                            Case -1, 1, 3, 4
                                cs = 1
                            Case 2
                                cs = 0
                        End Select

                        Part2 = SoilCodeDefaults.Columns([Lib].Stages(Stage).SoilCode_Index).PileResistanceCases(cs).GammaB(SoilCodeDefaults.Columns([Lib].Stages(Stage).SoilCode_Index).Cases([Lib].Stages(Stage).SoilCode_Case).RcombPiles)


                    Else
                        ' With IsActive6 on, the default case is 1. Only type 4 (case 2) and type
                        ' 2 (case 0) differ, so -1, 5 and 6 all use case 1.
                        cs = 1
                        Select Case pilingType
                            Case 5, 6
                                'chgv(rev1)
                                cs = 1
                            Case 1, 3
                                cs = 1
                            Case 4
                                cs = 2
                            Case 2
                                cs = 0

                        End Select


                        ' The factor is the reciprocal of the tip resistance; for example, a tip
                        ' resistance of 0.8 gives 1.25.
                        Part2 = 1 / ConvFsToGammaF / SoilCodeDefaults.Columns([Lib].Stages(Stage).SoilCode_Index).Reinforcements(cs).Return_TipResist(EachPile.SoilType, cs)
                    End If

                End If

                'User Code
                If [Lib].Stages(Stage).UseMultipleCodes = True Then
                    Dim iTemp As Integer = [Lib].Return_UserCodeIndex
                    Dim MyTempUserCode As New SoilCodeDefaults.SoilCodeSet(0)
                    Call [Lib].Return_TempUserCode(Stage, iTemp, MyTempUserCode)

                    ' A risk method on the user code's Cases(0) takes precedence over all of the
                    ' user code's factors.
                    If MyTempUserCode.Cases(0).RiskBasedMethodForPileCapacity > 0 Then
                        Return 1 / ConvFsToGammaF / SheetPiling_gammaB.Return_PHI_g_ULT(SheetPiling_gammaB.RiskSettings, MyTempUserCode.Cases(0).RiskBasedMethodForPileCapacity)
                    End If


                    ' Reads with cs as it currently stands: either 2 or whatever the soil-code
                    ' branch set. Either branch below replaces this value unless a lookup between
                    ' them throws.
                    Part2 = MyTempUserCode.PileResistanceCases(cs).GammaB(0)


                    If MyTempUserCode.IsActive6 = False Then
                        Select Case pilingType
                            Case 5, 6
                                'chgv(rev1)
                                cs = 2
                            Case -1, 1, 3, 4
                                cs = 1
                            Case 2
                                cs = 0
                        End Select
                        Part2 = MyTempUserCode.PileResistanceCases(cs).GammaB(MyTempUserCode.Cases(0).RcombPiles)
                    Else
                        ' Same mapping as the soil-code IsActive6 branch. Type 6 is not listed, so
                        ' it falls to the default 1, which gives the same result.
                        cs = 1
                        Select Case pilingType
                            Case 5
                                'chgv(rev1)
                                cs = 1
                            Case 1, 3
                                cs = 1
                            Case 4
                                cs = 2
                            Case 2
                                cs = 0
                        End Select
                        Part2 = 1 / ConvFsToGammaF / MyTempUserCode.Reinforcements(cs).Return_TipResist(EachPile.SoilType, cs)
                    End If

                End If


            Catch ex As Exception

            End Try

            Return Part2

        End Function

        ''' <summary>
        ''' Shaft factor for general piles. IsModif selects GammaST instead of GammaS. A risk method
        ''' above 0 returns 1/phi from inside the Try. The soil code applies only when its IsActive6
        ''' is off; when it is on, the earlier values stay. The active user code sets Part2_1 only
        ''' when its own IsActive6 is off. IsLRFD then picks Part2_1 or Part2_2.
        ''' </summary>
        Public Function Return_FS_Shaft(ByRef Stage As Integer, ByRef [Lib] As DesignSection, ByRef IsLRFD As Boolean, ByRef pilingType As Integer, ByVal IsModif As Boolean, ByRef SheetPiling_gammaS As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings) As Double 'IsLRFD = True for LRFD

            Dim Part2_1 As Double = Math.Max(1 / ConvFsToGammaF, SheetPiling_gammaS.FS_HelicalShaft)

            If [Lib].Stages(Stage).UseUserPileFactors = True Then
                Part2_1 = [Lib].Stages(Stage).UserShaftFactor
            End If

            Dim Part2_2 As Double = Part2_1

            Dim cs As Integer = 2


            Try
                If SheetPiling_gammaS.RiskSettings.RiskMethod > 0 Then
                    Return 1 / ConvFsToGammaF / SheetPiling_gammaS.Return_PHI_g_ULT(SheetPiling_gammaS.RiskSettings, -1)
                End If


                If [Lib].Stages(Stage).SoilCode_Use = True Then

                    If SoilCodeDefaults.Columns([Lib].Stages(Stage).SoilCode_Index).IsActive6 = False Then


                        Select Case pilingType

                            Case 5, 6
                                cs = 2
                            Case -1, 1, 3, 4
                                cs = 1
                            Case 2
                                cs = 0
                        End Select

                        ' The selected case's RcombPiles indexes whichever gamma row IsModif
                        ' chooses.
                        Dim iTemp As Integer = SoilCodeDefaults.Columns([Lib].Stages(Stage).SoilCode_Index).Cases([Lib].Stages(Stage).SoilCode_Case).RcombPiles

                        If IsModif = False Then

                            Part2_1 = SoilCodeDefaults.Columns([Lib].Stages(Stage).SoilCode_Index).PileResistanceCases(cs).GammaS(iTemp)

                        Else

                            Part2_1 = SoilCodeDefaults.Columns([Lib].Stages(Stage).SoilCode_Index).PileResistanceCases(cs).GammaST(iTemp)

                        End If

                        Part2_2 = SoilCodeDefaults.Columns([Lib].Stages(Stage).SoilCode_Index).Cases([Lib].Stages(Stage).SoilCode_Case).F_Qskin

                    End If
                End If

                'User Code
                If [Lib].Stages(Stage).UseMultipleCodes = True Then
                    Dim iTemp As Integer = [Lib].Return_UserCodeIndex
                    Dim MyTempUserCode As New SoilCodeDefaults.SoilCodeSet(0)
                    Call [Lib].Return_TempUserCode(Stage, iTemp, MyTempUserCode)
                    If MyTempUserCode.IsActive6 = False Then

                        Select Case pilingType

                            Case 5, 6
                                cs = 2
                            Case -1, 1, 3, 4
                                cs = 1
                            Case 2
                                cs = 0
                        End Select

                        If IsModif = False Then
                            Part2_1 = MyTempUserCode.PileResistanceCases(cs).GammaS(0)
                        Else
                            Part2_1 = MyTempUserCode.PileResistanceCases(cs).GammaST(0)
                        End If
                    End If
                    ' This assignment sits outside the IsActive6 check, so with a user code active
                    ' the LRFD result always comes from its Cases(0).F_Qskin.
                    Part2_2 = MyTempUserCode.Cases(0).F_Qskin

                End If
            Catch ex As Exception

            End Try

            ' Example: with Part2_1 at 1.5 and Part2_2 at 1.3, IsLRFD True returns 1.3 and False
            ' returns 1.5.
            If IsLRFD = False Then

                Return Part2_1

            Else

                Return Part2_2

            End If
        End Function

    End Class

End Module
