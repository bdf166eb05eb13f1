Imports m = System.Math
Partial Public Class FRM_Main
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Rebuilds googl as a one-element array holding a fresh design section. It then fills in that
    ''' section's unit system, layer styles, lists, stages, water, supports and one default helical
    ''' pile. Along the way it resets the shared tables for materials, rebars, soil and steel codes,
    ''' and the project info. When Toupgrade is False, it also opens the first tab, backed by a
    ''' FormMainNew child. Several steps are wrapped in Try blocks whose exceptions are ignored, so
    ''' a failing step does not stop the remaining defaults.
    ''' </summary>
    Private Sub CreateNewProject(ByRef googl() As SummaryTableBuilder.DesignSection, ByVal Toupgrade As Boolean, ByVal StartNewDesignSection As Boolean, ByRef t2 As ProjectModel)
        Dim i As Integer

        ' The fin configuration list and TagCounter are reset together, so tags for the new
        ' project start again from the reset value.
        CountryLookup.Project3D.PileFinConfigs = New List(Of PileFinModule.PileFinConfiguration)
        PileFinModule.PileFinConfiguration.TagCounter = -1

        ' ReDim Preserve to upper bound 0 keeps at most the old first element, and the next line
        ' replaces it. The array therefore always ends with exactly one new section.
        ReDim Preserve googl(0)
        googl(0) = New SummaryTableBuilder.DesignSection()


        Dim TheUnitSystem As Integer = googl(0).ProjectInfo.UnitSystem
        ' A unit system of 0 is mapped to 1. This keeps MaterialTable(TheUnitSystem - 1) at index
        ' 0 or above in the converter calls below.
        If TheUnitSystem = 0 Then TheUnitSystem = 1
        ResetProjectInfo(googl(0).Geometry)
        googl(0).Geometry.UnitSystem = TheUnitSystem

        googl(0).UseCustomLineMode = False
        googl(0).OptionNoTension = True


        ResetProjectInfo(googl(0).ProjectInfo, TheUnitSystem)
        ResetProjectInfo(googl(0).Geometry, TheUnitSystem)
        CountryLookup.Project3D.GeneralInfo = googl(0).Geometry


        UnitConversions.SetNewUnitConversions(MaterialTable)

        googl(0).UseSoilBonds = True
        UnitConversions.SetDefaultGlobal(googl(0).GroundProfile, googl(0).Geometry)
        googl(0).ProjectInfo = googl(0).Geometry

        googl(0).UseRightWall = False
        googl(0).UserDrivingSide = False
        googl(0).ProblemType = 0

        googl(0).UseCustomResultAxisElevation = False
        googl(0).CustomAxisElevationDifference = 8

        ' The upper bound 2 gives three soil layers, of which only elements 0 and 1 are styled
        ' here. Bearing layers and ties get one element each.
        ReDim Preserve googl(0).SoilLayers(2)
        ReDim Preserve googl(0).BearingLayers(0)
        ReDim Preserve googl(0).Ties(0)
        'initialize pens
        googl(0).SoilLayers(0).LinePen = New Pen(Color.Black, 2)
        googl(0).SoilLayers(0).BackColor = Color.White
        googl(0).SoilLayers(0).LineColor = Color.Black
        googl(0).SoilLayers(0).MarkerSize = 5
        googl(0).SoilLayers(0).UseBackColor = True
        googl(0).SoilLayers(0).LineWidth = 5
        googl(0).SoilLayers(1).BackColor = Color.White
        googl(0).SoilLayers(1).LineColor = Color.Magenta
        googl(0).SoilLayers(1).MarkerSize = 0
        googl(0).SoilLayers(1).UseBackColor = False
        googl(0).SoilLayers(1).LineWidth = 0
        googl(0).SoilLayers(1).ShowSymbols = True
        ' This pen is built from LineColor, which was set to Magenta two lines above, with width
        ' 6.
        googl(0).SoilLayers(1).LinePen = New Pen(googl(0).SoilLayers(1).LineColor, 6)

        googl(0).BearingLayers(0).LinePen = New Pen(Color.Blue, 2)
        googl(0).BearingLayers(0).BackColor = Color.White
        googl(0).BearingLayers(0).LineColor = Color.Black
        googl(0).BearingLayers(0).MarkerSize = 5
        googl(0).BearingLayers(0).UseBackColor = True
        googl(0).BearingLayers(0).LineWidth = 5

        ' A width of 0 together with the Dash style gives the single tie a dashed light-gray
        ' outline.
        googl(0).Ties(0).LinePen = New Pen(Color.LightGray, 0)
        googl(0).Ties(0).LinePen.DashStyle = Drawing2D.DashStyle.Dash
        googl(0).Ties(0).BackColor = Color.White
        googl(0).Ties(0).LineColor = Color.Black
        googl(0).Ties(0).MarkerSize = 5
        googl(0).Ties(0).UseBackColor = True
        googl(0).Ties(0).LineWidth = 5


        googl(0).ControlESP = False
        googl(0).UseLoadCombination = False
        googl(0).LoadCombinationIndex = -1

        googl(0).DoNotPerformStructuralDesign = False
        googl(0).ExamineHighSeismicReinfRequire = False
        googl(0).Anchors3.Clear()

        ' Materials, soils and borings are reset on t2, not on googl. The boring coordinates
        ' edited below therefore refer to t2.Borings.
        SetDefaultMaterials(TheUnitSystem, t2)
        EarthPressure.ResetSoils(t2.GeneralInfo, t2.Sleeves)

        ResetBorings(t2)
        'no boring passing throuhg mian excavation
        t2.Borings(1).X = 87

        ' Both rebar setups are called, and each is given the current unit system.
        SlabDesign.SetUpUSrebars(t2.Rebars, t2.GeneralInfo.UnitSystem)
        SlabDesign.SetUpMETRICrebars(t2.Rebars, t2.GeneralInfo.UnitSystem)
        SlabDesign.SetUpDesignCodes()
        ' Failures while setting the soil code defaults are caught and ignored, so the steel code
        ' setup and the rest of the project creation still run.
        Try
            SoilCodeDefaults.Set_DefaultSoilCodes(SoilCodeDefaults.Columns)
        Catch ex As Exception

        End Try
        Try
            SoilCodeDefaults.Reset_SoilCode(SoilCodeDefaults.ColumnList)
        Catch ex As Exception

        End Try
        SteelCodes.Set_SteelDesign_Codes(SteelCodes.CodeRecords)


        googl(0).Supports2.Clear()


        googl(0).SoilNails.Clear()
        googl(0).Anchors.Clear()
        googl(0).AlternateSurfaceLines.Clear()
        googl(0).SurfaceLines.Clear()
        googl(0).FootingList.Clear()
        googl(0).SoilZones.Clear()
        googl(0).StoneColumns.Clear()
        ' Walls are set to zero before the default stages are built from Walls(0).Stages.
        googl(0).SetNumberOfWalls(0)

        SummaryTableBuilder.SetUpDefaultStages(googl(0).Walls(0).Stages, googl(0).Nstages, googl(0))

        FlowBoundaryHelpers.ResetWater(googl(0).Water, googl(0), CountryLookup.Project3D.GeneralInfo)


        SummaryTableBuilder.SetDefaultSupports(googl(0).Anchors3, googl(0).Nstages, googl(0))


        SummaryTableBuilder.SetDefaultSurcharges(googl(0))
        SummaryTableBuilder.SetDefaultLineLoads(googl(0))

        googl(0).BoringIndex = 1

        googl(0).Surcharges.Clear()
        googl(0).LineLoads.Clear()


        Try
            ' With unit system 1, both arguments are MaterialTable(0). With unit system 3, the
            ' converter maps MaterialTable(0) to MaterialTable(2).
            UnitConversions.DetermineUnitConvertor(MaterialTable(0), MaterialTable(TheUnitSystem - 1))
        Catch ex As Exception

        End Try

        ResetProjectInfo(CountryLookup.GeneralInfo(), TheUnitSystem)
        SetDefaultConcreteCodes()

        CodeTables.SetDefault_HelicalAnchors(CountryLookup.HelicalAnchors(), TheUnitSystem)

        ' Anchors3 is cleared and receives exactly one Pile. The plate update and the load
        ' calculations at the end rely on Anchors3(0) existing.
        googl(0).Anchors3.Clear()
        googl(0).Anchors3.Add(New MOD_PileClass.Pile)
        CodeTables.CreateDefaultHelicalPile(googl(0).Anchors3(0).MyPile, googl(0))

        googl(0).UpdateAllPlatePositions(False)

        Dim tempint As Integer = TheUnitSystem
        Dim tryint As Integer = 0
        Try
            ' This block applies only to unit systems 3 and above. It re-runs the converter and
            ' re-applies the unit system to both ProjectInfo and Geometry.
            If TheUnitSystem >= 3 Then
                UnitConversions.DetermineUnitConvertor(MaterialTable(0), MaterialTable(TheUnitSystem - 1))
                googl(0).ProjectInfo.UnitSystem = TheUnitSystem
                googl(0).Geometry.UnitSystem = TheUnitSystem

                ResetProjectInfo(googl(0).ProjectInfo, TheUnitSystem)

                googl(0).Geometry = googl(0).ProjectInfo
            End If
        Catch ex As Exception

        End Try

        Try
            If (TheUnitSystem >= 3) Then
                googl(0).GroundProfile.ProjectName = "CONSTRUCTION HEAT PUMP STATION"

                googl(0).GroundProfile.ProjectSubtitle = "POWER TOWER"

                ' Every point of the first stage's left surface gets Y = 8. Only the first point's
                ' X is changed afterwards.
                For i = 0 To googl(0).Stages(0).LeftSurface.GetUpperBound(0)
                    googl(0).Stages(0).LeftSurface(i).Y = 8

                Next

                googl(0).Stages(0).LeftSurface(0).X = 2746

                googl(0).ProjectInfo.Right = 288
                googl(0).ProjectInfo.Left = 2746


                googl(0).ProjectInfo.Top = 85
                googl(0).ProjectInfo.Bottom = 748
                googl(0).Geometry = googl(0).ProjectInfo

                googl(0).Stages(0).WaterData.Z = 453
                googl(0).Stages(0).WaterData.PrimaryValue = 453

                t2.Borings(1).Z = 8
                t2.Borings(1).X = 1687
                t2.Borings(1).Y = 8
                t2.Borings(1).Layers(0).EL = 8
                t2.Borings(1).Layers(1).EL = 8


            Else
                googl(0).GroundProfile.ProjectName = "REMOVE AND REPLACE 6 STORY BUILDING"

                googl(0).GroundProfile.ProjectSubtitle = "REMOVE AND REPLACE 6 STORY BUILDING PHASE 1"
            End If



            ' The ground profile's X and Y extents are copied from ProjectInfo
            ' Right/Left/Top/Bottom after the defaults are applied. An exception anywhere in this
            ' Try skips the remaining steps, including the stage rebuild.
            UnitConversions.SetDefaultGlobal(googl(0).GroundProfile, googl(0).Geometry)

            googl(0).GroundProfile.Xmax = googl(0).ProjectInfo.Right
            googl(0).GroundProfile.Xmin = googl(0).ProjectInfo.Left
            googl(0).GroundProfile.Ymax = googl(0).ProjectInfo.Top
            googl(0).GroundProfile.Ymin = googl(0).ProjectInfo.Bottom

            googl(0).GroundProfile.ShowRulers = True
            googl(0).GroundProfile.ShowPoints = True

            ' For any unit system above 1, the stages are set up a second time, now on
            ' googl(0).Stages.
            If TheUnitSystem > 1 Then SummaryTableBuilder.SetUpDefaultStages(googl(0).Stages, googl(0).Nstages, googl(0))
        Catch ex As Exception

        End Try

        ' The unit system is applied once more to the shared general info, ProjectInfo and
        ' Geometry after all the steps above have run.
        CountryLookup.Project3D.GeneralInfo.UnitSystem = TheUnitSystem
        ResetProjectInfo(CountryLookup.GeneralInfo(), TheUnitSystem)

        ResetProjectInfo(googl(0).ProjectInfo, TheUnitSystem)



        ResetProjectInfo(googl(0).Geometry, TheUnitSystem)
        Try
            UnitConversions.OpenDefaultCompany(googl, True)
        Catch ex As Exception

        End Try

        Try
            SlabDesign.SetUpUSrebars(CountryLookup.Project3D.Rebars, CountryLookup.Project3D.GeneralInfo.UnitSystem)
            SlabDesign.SetUpMETRICrebars(CountryLookup.Project3D.Rebars, CountryLookup.Project3D.GeneralInfo.UnitSystem)
        Catch ex As Exception

        End Try

        ' The loads are computed only after the pile, stages and supports exist. The two load sets
        ' are called with different second arguments, -1 and 0.
        googl(0).Anchors3(0).MyLoads.CalculateAllLoadsAllStages(googl(0), -1)
        googl(0).Anchors3(0).myLoadsTrap.CalculateAllLoadsAllStages(googl(0), 0)
        googl(0).IncludeInReport = True
        Dim projectInfo As ProjectInfoHelper.ProjectInfo2 = CountryLookup.GeneralInfo()

        ' The SPT analysis is created from the freshly reset general project info.
        SptAnalysis.Analysis = New SptAnalysis.SPT_Bearing_Analysis(projectInfo)

        Dim criteria As New FailureCriteria.CriterionSettings()
        criteria.SetDefaultCriteria(CodeTables.PileSettlementCriteria, CountryLookup.Project3D.GeneralInfo.UnitSystem)

        googl(0).Stages(0).GeneralInfo.PileSTRcode = 2

        ' When Toupgrade is True, the method stops here and no tab, tree or company update is
        ' made.
        If Toupgrade = False Then


            SelectedLoadCase = 0

            ' SelectedLoadCase is set to 0 first, because the child form, the tab name and
            ' ResultsTab all index the single section through it.
            Dim childform As New FormMainNew(SelectedLoadCase)
            Try

                googl(SelectedLoadCase).Name = "Pile Layout 1"
                Dim page As New TabPage(googl(SelectedLoadCase).Name)
                page.Controls.Add(childform)
                childform.Dock = DockStyle.Fill
                DesignSectionTabs.TabPages.Add(page)
                DesignSectionTabs.SelectTab(page)
                CountryLookup.Project3D.DesignSections(SelectedLoadCase).ResultsTab = page
                ' tabFormHash maps the tab page to its child form. It is keyed by the same page
                ' object stored in ResultsTab.
                tabFormHash.Add(page, childform)
            Catch ex As Exception
                MessageBox.Show(ex.ToString(), "ERRoR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try


            Try
                UnitConversions.OpenDefaultCompany(CountryLookup.Project3D.DesignSections, True)
            Catch ex As Exception

            End Try

            Try
                Update()
            Catch ex As Exception

            End Try

            Try
                SummaryTableBuilder.Update_TreeALL(SectionTree, True, -1, True)
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Only the wizard branch assigns a result. The other branches, and any other OptSelected
    ''' value, return False, the default for a Boolean function.
    ''' </summary>
    Private Function HandleQuickStart() As Boolean
        If AnalysisCheckEnabled AndAlso Not AppFlags.TestingCodeReset Then MyBase.Dispose()
        GetStartupPile()


        ' With both flags set, a stored value of -1 gives GeneralType 1. Any other value gives
        ' GeneralType 0 with Type equal to the value; for example, 3 gives GeneralType 0 and Type
        ' 3.
        If UnitConversions.EnableLogging And UnitConversions.ShowWarnings Then

            If SettingsStore.Current.Value = -1 Then
                CountryLookup.Project3D.DesignSections(0).Anchors3(0).MyPile.GeneralType = 1
            Else
                CountryLookup.Project3D.DesignSections(0).Anchors3(0).MyPile.GeneralType = 0

                CountryLookup.Project3D.DesignSections(0).Anchors3(0).MyPile.Type = SettingsStore.Current.Value
            End If
        End If
        Dim startOptions As New FRM_START_OPTIONS()

        Select Case startOptions.OptSelected


            Case 0 'Wiz

                HandleQuickStart = HandleWiz(True, True)

                Exit Function
            Case 1 'OpenProject

                OpenProjectDialog.Filter = "DeepEx Project Files|*.mpx"
                If UnitConversions.ShowWarnings Then OpenProjectDialog.Filter = "DeepEX 项目文件|*.mpx"

                OpenProjectDialog.ShowDialog()
                Exit Function
            Case 2 'open ex.
                Dim blah3 As String = "http://software.example/tutorial/views/tut2.php"
                If UnitConversions.ShowWarnings Then blah3 = "http://software.example/tutorialChinese/views/tut2Chinese.php"
                Process.Start(blah3)
                Exit Function
        End Select


    End Function

    ''' <summary>
    ''' Ensures SettingsStore.Current exists. When ShowWarnings is True, the method either asks for
    ''' a start pile type, if no settings file exists yet, or loads the saved settings file.
    ''' </summary>
    Private Sub GetStartupPile()
        If SettingsStore.Current Is Nothing Then SettingsStore.Current = New SettingsStore.XmlSettings
        If UnitConversions.ShowWarnings Then

            If SettingsStore.Current.SetFileExists() = False Then
                Dim blah4 As New FRM_StartPileType(False, 1)
                If blah4.GetVals Then

                    SettingsStore.Current.Value = blah4.StartPTYPE
                    ' Without EnableLogging, a chosen -1 is stored as 1. The value -1 therefore
                    ' survives only when logging is enabled.
                    If UnitConversions.EnableLogging = False And SettingsStore.Current.Value = -1 Then
                        SettingsStore.Current.Value = 1

                    End If
                    SettingsStore.Current.SaveXMLFile()
                End If

            Else
                ' The settings path is built as documents folder, then a backslash, then FileNameZ
                ' followed directly by the settings file name.
                SettingsStore.Current.GetFromXML(GetDeepEXDocumentsFolder() & "\" & FileNameZ & SettingsStore._fileName)


            End If

        End If
    End Sub
    Private Sub SetCodeModesTemp()
        Try
            ' ReDim Preserve to upper bound 14 gives 15 code modes and keeps the existing entries
            ' before SetDefault fills them.
            ReDim Preserve SoilCodeDefaults.CodeModes(14)
            Dim defcodemodes As New SoilCodeDefaults.GeneralCodeMode

            defcodemodes.SetDefault(SoilCodeDefaults.CodeModes)
        Catch ex As Exception

        End Try


    End Sub

    Private Sub btnSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SettingsButton.Click
        ' The value is captured before the dialog so that a change made there can be pushed to
        ' LanguagesComboBox afterwards.
        Dim tempUnit As Integer = UnitConversions.StageCount
        Dim Set3 As New FRM_Settings(False)


        If ShowCopyright = True Then
            SummaryTableBuilder.SaveXMLFileProject(MaterialName & "\settings.dlp")

            ShowCopyright = False
        End If


        Try
            Set3.Dispose()
        Catch ex As Exception

        End Try
        Try

            If tempUnit <> UnitConversions.StageCount Then
                LanguagesComboBox.SelectedIndex = UnitConversions.StageCount
            End If
        Catch ex As Exception

        End Try
        autosaveTimer.Enabled = AllowEmptyInput
        ' ActiveProjectIndex is multiplied out as minutes with a floor of 6000 ms. For example, 5
        ' gives 300000 ms, and 0 gives 6000 ms.
        autosaveTimer.Interval = m.Max(ActiveProjectIndex * 60 * 1000, 6000)
        refreshViews()

        Me.Invalidate()
    End Sub

    Private Sub btnGRID_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GridToggle.Click

        ' The toggle's pressed state is kept in IsCancelled and drives both the grid and its
        ' labels, so the two are always shown or hidden together.
        IsCancelled = GridToggle.Pressed
        CountryLookup.Project3D.DesignSections(SelectedLoadCase).GroundProfile.ShowGrid = IsCancelled
        CountryLookup.Project3D.DesignSections(SelectedLoadCase).GroundProfile.ShowGridLabels = IsCancelled

        refreshViews()

    End Sub


    Private Sub btnSNAP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SnapToggle.Click

        EquivalentBorings = SnapToggle.Pressed


    End Sub

    Private Sub btnSnapOption_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SnapOptionButton.Click

        Dim snapForm As New FRM_Snap(ToleranceValue)
        Try
            snapForm.Dispose()
        Catch ex As Exception

        End Try

    End Sub


    Public Sub UpdateCBX_PileSTRmethod()
        ' "Default" is added first, followed by one entry per standard in list order.
        PileStrMethodBox.Items.Add("Default")


        If BuildingCodeTables.Standards.Count > 0 Then
            For i As Integer = 0 To BuildingCodeTables.Standards.Count - 1
                PileStrMethodBox.Items.Add(BuildingCodeTables.Standards(i).CodeName)
            Next
        End If


        AppFlags.TestingCodeReset = ColumnFlags(3)
    End Sub
    ''' <summary>
    ''' Each executable is copied into the RowHeaderText folder from ProjectFolder. Each copy has
    ''' its own Try, so a failure on the first executable does not stop the second.
    ''' </summary>
    Private Sub CopyApropriateGmshToTemp()
        Try
            Dim tempdirGmsh As String = RowHeaderText + "\gmsh.exe"
            ' If the copy is missing, the 64-bit build from ProjectFolder is copied in under the
            ' target name.
            If My.Computer.FileSystem.FileExists(tempdirGmsh) = False Then
                Is64bit()
                Dim appdiregmsh As String = ProjectFolder + "\gmsh64.exe"
                My.Computer.FileSystem.CopyFile(appdiregmsh, tempdirGmsh)
            Else

                ' With AnalysisCheckEnabled, an existing copy is replaced when its byte length
                ' differs from the application folder's file. Files of equal length are kept.
                If AnalysisCheckEnabled Then
                    Dim appdiregmsh As String = ProjectFolder + "\gmsh64.exe"
                    Dim existingsisze As Double = My.Computer.FileSystem.GetFileInfo(tempdirGmsh).Length
                    Dim newsize As Double = My.Computer.FileSystem.GetFileInfo(appdiregmsh).Length
                    If existingsisze <> newsize Then
                        Is64bit()
                        Dim gmshnewsameversion As String = appdiregmsh
                        My.Computer.FileSystem.DeleteFile(tempdirGmsh)
                        My.Computer.FileSystem.CopyFile(gmshnewsameversion, tempdirGmsh)

                    End If
                End If


            End If
        Catch ex As Exception

        End Try
        Try
            Dim tempdirgeotitle As String = RowHeaderText + "\gmsh2vtkTitle.exe"
            ' The second executable is copied only when it is absent; an existing copy is never
            ' compared or replaced.
            If My.Computer.FileSystem.FileExists(tempdirgeotitle) = False Then
                Is64bit()
                Dim appdiregmsh As String = ProjectFolder + "\gmsh2vtkTitle.exe"
                My.Computer.FileSystem.CopyFile(appdiregmsh, tempdirgeotitle)


            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
