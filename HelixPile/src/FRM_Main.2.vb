Option Compare Text

Imports System.IO

Imports Elegant.Ui
Imports DeepExCloud
Imports GMap.NET
Imports DeepEx2.Geoid
Imports ZedGraph
Imports dxSectionTriangulator


Partial Public Class FRM_Main
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Works out the program folder, stores it in UnitConversions.ProjectFolder with a trailing
    ''' backslash, and derives CurrentLabel from it. Without AnalysisCheckEnabled the folder comes
    ''' from CurDir with a character from BinaryResources, trimmed by Substring. With the flag set,
    ''' it is the directory of the running assembly. The two If blocks test the same flag, so
    ''' exactly one of them applies.
    ''' </summary>
    Public Function SetParentDirectory() As String
        If UnitConversions.AnalysisCheckEnabled = False Then
            UnitConversions.ProjectFolder = CurDir(ChrW(BinaryResources.GetInt(292)))

            UnitConversions.ProjectFolder = UnitConversions.ProjectFolder.Substring(BinaryResources.GetInt(1), UnitConversions.ProjectFolder.Length - BinaryResources.GetInt(15))
        End If

        If UnitConversions.AnalysisCheckEnabled Then
            UnitConversions.ProjectFolder = (New FileInfo(Me.GetType.Assembly.Location)).Directory.ToString
        End If

        ' Compares a trailing slice of the path with a backslash and appends one when they differ,
        ' so later joins such as ProjectFolder + "SAMPLE\" form proper paths.
        If UnitConversions.ProjectFolder.Substring(UnitConversions.ProjectFolder.Length - BinaryResources.GetInt(0), BinaryResources.GetInt(0)) <> "\" Then
            UnitConversions.ProjectFolder += "\"
        End If

        ' With ShowWarnings, CurrentLabel is the SAMPLE subfolder of the project folder. Otherwise
        ' it uses a decoded name.
        If UnitConversions.ShowWarnings Then
            UnitConversions.CurrentLabel = UnitConversions.ProjectFolder + "SAMPLE\"
        Else
            UnitConversions.CurrentLabel = UnitConversions.ProjectFolder + TextDecoder.Decode("", 58273)
        End If


        Return UnitConversions.ProjectFolder
    End Function

    ''' <summary>
    ''' Forces the en-US culture. The constructor later calls ChangeCulture again with another
    ''' value, and that later call stays in effect.
    ''' </summary>
    Public Sub InitMyCulture()
        My.Application.ChangeCulture("en-US")
    End Sub

    ''' <summary>
    ''' Builds the main window and runs the start-up sequence: resources and folders, logging, code
    ''' settings, a new blank project, then either the requested file or the quick start, and
    ''' finally the record lists. A MyFileToOpen of "-Explorer" is treated as an empty string.
    ''' </summary>
    Public Sub New(MyFileToOpen As String)
        FileIsSaveAs = BinaryResources.GetInt(1) <> 0
        _recentFileList = New List(Of RecentFile)
        DynVideoPause = BinaryResources.GetInt(0) <> 0

        Dim pva As String = ""
        Dim i As Integer = BinaryResources.GetInt(1)
        Dim NewSetup As Boolean

        ' The ribbon license key is assigned before InitializeComponent creates the ribbon
        ' controls.
        RibbonLicenser.LicenseKey = TextDecoder.Decode("", 63212)


        ' EnableVisualStyles comes before any control is created, so the styles apply to them.
        System.Windows.Forms.Application.EnableVisualStyles()


        InitializeComponent()

        SetParentDirectory()


        ' The commands are registered after InitializeComponent because each one wraps a control
        ' that must already exist.
        DeepCommandManager.AddCommand(New DeepCommand(TextDecoder.Decode("", 57734), BinaryResources.GetInt(1) <> 0, CustomLineButton, Nothing))
        DeepCommandManager.AddCommand(New DeepCommand(TextDecoder.Decode("", 61172), BinaryResources.GetInt(1) <> 0, AddPileToggle, Nothing))
        DeepCommandManager.AddCommand(New DeepCommand(TextDecoder.Decode("", 57862), BinaryResources.GetInt(1) <> 0, PileCapDrawToggle, Nothing))
        DeepCommandManager.AddCommand(New DeepCommand(TextDecoder.Decode("", 57428), BinaryResources.GetInt(1) <> 0, SurchargeToggle, Nothing))

        ' Each map links a tab page to the form hosted in it, with one map per form type.
        tabFormHash = New Dictionary(Of System.Windows.Forms.TabPage, FormMainNew)
        tabFormHashPlan = New Dictionary(Of System.Windows.Forms.TabPage, FRM_DrawPlanNew)
        tabFormHash3D = New Dictionary(Of System.Windows.Forms.TabPage, FRM_3DVIEW)


        InitMyCulture()

        ' Runs a second time after InitMyCulture and rebuilds ProjectFolder and CurrentLabel from
        ' the same flags.
        SetParentDirectory()

        If MyFileToOpen = "-Explorer" Then
            MyFileToOpen = ""
        End If

        LanguagesComboBox.Items.Clear()

        ' The language registry is initialised from ProjectFolder, so this must follow
        ' SetParentDirectory.
        FormLocalizer.LanguageRegistry.initialize(UnitConversions.ProjectFolder)

        For Each lLanguage As FormLocalizer.LanguageRegistry.LanguageInfo In FormLocalizer.LanguageRegistry.GetLangaugesOrderedById()
            LanguagesComboBox.Items.Add(lLanguage)
        Next

        My.Application.ChangeCulture(TextDecoder.Decode("", 62707))

        UnitConversions.SetNewUnitConversions(UnitConversions.MaterialTable)
        ModMain.SetNewUnitConversions(ModMain.UnitConvert)

        SetCodeModesTemp()

        KnowledgeBaseButton.DefaultLargeImage = KnowledgeBaseButton.DefaultSmallImage

        SummaryTableBuilder.ResetResultDataSeriesSettings(UnitConversions.GroundLayers, UnitConversions.MemberFlags, BinaryResources.GetInt(379))
        LoadTypeHelpers.LoadTypeCatalog.ResetLoadTypeDescriptions(LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions)


        SummaryTableBuilder.ExamineTemporaryFileDirectory()

        LoadImportData.LoadImportService.ReadEXElocation()

        ' SetDefaultApplog and StartFile run before the first WriteMSG, and the log stays open
        ' until CloseFile near the end of the constructor.
        FileUtilities.NumberedLog.SetDefaultApplog()

        FileUtilities.NumberedLog.StartFile()

        FileUtilities.NumberedLog.WriteMSG(TextDecoder.Decode("", 58096) + My.Application.Info.Version.ToString)

        FileUtilities.NumberedLog.WriteMSG(TextDecoder.Decode("", 63200) + UnitConversions.MaterialName)

        FileUtilities.NumberedLog.WriteMSG(TextDecoder.Decode("", 61522))

        SummaryTableBuilder.CopyDefaultSettingsToDocFolder()


        FileUtilities.NumberedLog.WriteMSG(TextDecoder.Decode("", 58092))

        FileUtilities.NumberedLog.WriteMSG(TextDecoder.Decode("", 63560))

        CopyGraphics3DfontAndCreateDir()


        FileUtilities.NumberedLog.WriteMSG(TextDecoder.Decode("", 58257))

        CopyApropriateGmshToTemp()


        FileUtilities.NumberedLog.WriteMSG(TextDecoder.Decode("", 59531))

        MathReport.setMathFont(UnitConversions.ValueFont)

        SoilSpringSetup.GetInitialStructuralCode()

        ' The locals i and pva declared above are passed in with the log, and the result becomes
        ' DefaultOrigin.
        UnitConversions.DefaultOrigin = SoilSpringSetup.InitialStructuralCodeSettings(i, pva, FileUtilities.NumberedLog, UnitConversions.IsDrawingReady)


        SoilSpringSetup.SetDesignCodeAdvancedParameters()

        SoilSpringSetup.SetDesignCodeNode()


        If UnitConversions.AnalysisCheckEnabled Then
            CalcLateralButton.Visible = BinaryResources.GetInt(1) <> 0
        End If

        ' With AnalysisCheckEnabled, one ribbon tab is removed and a toggle's visibility is set.
        If UnitConversions.AnalysisCheckEnabled Then
            MainRibbon.TabPages.Remove(MainRibbonTab4)
            AnalysisSinglePileToggle.Visible = BinaryResources.GetInt(1) <> 0
        End If

        Me.Tag = TextDecoder.Decode("", 59496) + My.Application.Info.Version.ToString + TextDecoder.Decode("", 60999)
        If UnitConversions.ShowWarnings Then
            Me.Tag = TextDecoder.Decode("", 62050) + My.Application.Info.Version.ToString + TextDecoder.Decode("", 60999)

            UnitConversions.AppTitle = TextDecoder.Decode("", 59423)
        End If
        Try
            MainRibbon.Text = TextDecoder.Decode("", 58096) + My.Application.Info.Version.ToString
            MainRibbon.Tag = TextDecoder.Decode("", 58096) + My.Application.Info.Version.ToString
        Catch ex As Exception

        End Try
        ' In this mode, without SI units, the bearing list is replaced by four entries. Because
        ' the bearing handler stores the selected position, this order defines the stored codes.
        ' Adhesion items are appended without clearing the list first.
        If UnitConversions.AnalysisCheckEnabled Then
            If UnitConversions.UseSiUnits = False Then
                BearingMethodBox.Items.Clear()
                BearingMethodBox.Items.Add(TextDecoder.Decode("", 57535))
                BearingMethodBox.Items.Add(TextDecoder.Decode("", 60389))
                BearingMethodBox.Items.Add(TextDecoder.Decode("", 61064))
                BearingMethodBox.Items.Add(TextDecoder.Decode("", 62674))

                AdhesionModeBox.Items.Add(TextDecoder.Decode("", 60716))
                AdhesionModeBox.Items.Add(TextDecoder.Decode("", 57663))
                AdhesionModeBox.Items.Add(TextDecoder.Decode("", 58387))
                AdhesionModeBox.Items.Add(TextDecoder.Decode("", 61850))
                AdhesionModeBox.Items.Add(TextDecoder.Decode("", 58418))
                AdhesionModeBox.Items.Add(TextDecoder.Decode("", 61911))

            End If
        End If

        If UnitConversions.AnalysisCheckEnabled Then
            FileUtilities.NumberedLog.WriteMSG(TextDecoder.Decode("", 60434))

            ' The update check runs only when a particular file is missing from the project
            ' folder.
            If My.Computer.FileSystem.FileExists(UnitConversions.ProjectFolder + TextDecoder.Decode("", 60482)) = False Then
                FileUtilities.NumberedLog.WriteMSG(TextDecoder.Decode("", 60434))

                Dim m As UpdateCheckModule.UpdateChecker = New UpdateCheckModule.UpdateChecker

                m.AutoCheckUpdates()
            End If
        End If

        If UnitConversions.ShowWarnings = False Then
            PileSectionsButton.Enabled = BinaryResources.GetInt(1) <> 0
        End If


        If UnitConversions.ShowWarnings And (If(UnitConversions.EnableLogging, 1, 0) = BinaryResources.GetInt(1)) Then
            HelicalButton.Visible = BinaryResources.GetInt(1) <> 0
        End If

        Try
            FRM_Reports.defaultTemplate = New ReportTemplate
        Catch ex As Exception

        End Try

        UnitConversions.LoadFlagFromFile()

        FileUtilities.NumberedLog.WriteMSG(TextDecoder.Decode("", 63067))

        ' A blank project is created before the member flags, design code tables and default
        ' project info below are applied to it.
        CreateNewProject(CountryLookup.Project3D.DesignSections, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, CountryLookup.Project3D)


        UnitConversions.MemberFlags(BinaryResources.GetInt(70)) = BinaryResources.GetInt(0) <> 0
        UnitConversions.MemberFlags(BinaryResources.GetInt(74)) = BinaryResources.GetInt(0) <> 0
        UnitConversions.MemberFlags(BinaryResources.GetInt(80)) = BinaryResources.GetInt(0) <> 0
        UnitConversions.MemberFlags(BinaryResources.GetInt(81)) = BinaryResources.GetInt(0) <> 0
        UnitConversions.MemberFlags(BinaryResources.GetInt(82)) = BinaryResources.GetInt(0) <> 0
        UnitConversions.MemberFlags(BinaryResources.GetInt(257)) = BinaryResources.GetInt(0) <> 0

        UnitConversions.MemberFlags(BinaryResources.GetInt(37)) = BinaryResources.GetInt(0) <> 0
        UnitConversions.MemberFlags(BinaryResources.GetInt(39)) = BinaryResources.GetInt(0) <> 0
        UnitConversions.MemberFlags(BinaryResources.GetInt(260)) = BinaryResources.GetInt(0) <> 0
        UnitConversions.MemberFlags(BinaryResources.GetInt(173)) = BinaryResources.GetInt(0) <> 0

        BuildingCodeTables.SetUpPILEstrCodes(BuildingCodeTables.Standards)

        TimberDesignModule.SetUpTimberDesignCodes()

        UpdateCBX_PileSTRmethod()

        Me.Tag = TextDecoder.Decode("", 59496) + My.Application.Info.Version.ToString + TextDecoder.Decode("", 60550)
        If UnitConversions.ShowWarnings Then
            Me.Tag = TextDecoder.Decode("", 62050) + My.Application.Info.Version.ToString + TextDecoder.Decode("", 60999)
        End If
        Try
            MainRibbon.Text = TextDecoder.Decode("", 58096) + My.Application.Info.Version.ToString
            MainRibbon.Tag = TextDecoder.Decode("", 58096) + My.Application.Info.Version.ToString
        Catch ex As Exception

        End Try

        Me.Text = Me.Tag.ToString + TextDecoder.Decode("", 60971)

        Try
            FileUtilities.NumberedLog.WriteMSG(TextDecoder.Decode("", 58228))

            CopyOpenDefaultFile()


            FileUtilities.NumberedLog.WriteMSG(TextDecoder.Decode("", 62537))

        Catch ex As Exception

        End Try


        FileUtilities.NumberedLog.WriteMSG(TextDecoder.Decode("", 58046))


        Try


            Dim sGeneralInfo As ProjectInfoHelper.ProjectInfo2 = CountryLookup.GeneralInfo()

            ProjectInfoHelper.OpenDefaultProjectInfo(sGeneralInfo)

            ' Company and Engineer from the default project info are copied into one design
            ' section of the new project. A failure is only logged.
            CountryLookup.Project3D.DesignSections(BinaryResources.GetInt(1)).ProjectInfo.Company = CountryLookup.GeneralInfo.Company
            CountryLookup.Project3D.DesignSections(BinaryResources.GetInt(1)).ProjectInfo.Engineer = CountryLookup.GeneralInfo.Engineer
        Catch ex As Exception
            FileUtilities.NumberedLog.WriteMSG(TextDecoder.Decode("", 61878))

        End Try

        SummaryTableBuilder.ProjectFilePath = ""

        Try


            ' A file argument is opened and recorded as ProjectFilePath. Otherwise the country
            ' settings and quick start run, and HandleQuickStart's result picks the starting
            ' ribbon tab further down. Any exception is shown with its full text, and start-up
            ' continues.
            If MyFileToOpen <> "" Then
                OpenAFile(MyFileToOpen)
                SummaryTableBuilder.ProjectFilePath = MyFileToOpen
            Else
                FileUtilities.NumberedLog.WriteMSG(TextDecoder.Decode("", 60428))

                AdjustForCountrySettings()

                NewSetup = HandleQuickStart()
            End If

        Catch ex As Exception

            MsgBox(ex.ToString, TextDecoder.Decode("", 62257))


        End Try

        If MyFileToOpen = TextDecoder.Decode("", 59918) Then MyFileToOpen = ""


        If MyFileToOpen <> "" Then
            SummaryTableBuilder.ProjectFilePath = MyFileToOpen
            Me.Text = Me.Tag.ToString + MyFileToOpen
        End If


        ' The combo boxes are filled only now, after the project exists or was opened, so they
        ' list its borings, SPT, DCP and CPT records, load tests, torque profiles and design
        ' sections.
        Update_BoringListElegant(BoringBox, CountryLookup.Project3D.Borings)

        Update_SPTListElegant(DcpComboBox, CountryLookup.Project3D.SptRecords)

        Update_DCPListElegant(DcpCombo, CountryLookup.Project3D.DCP_Records)

        Update_CPTListElegant(CptComboBox, CountryLookup.Project3D.CptRecords)


        Update_LoadTestListElegant(LoadTestComboBox, CountryLookup.LoadTestRecords)

        Update_LoadTestListElegant(FilterBox, CountryLookup.LoadTestRecordsLat)

        Update_TorqueProfileListElegant(TorqueFactorBox, CodeTables.TorqueFactorProfiles)

        Update_DesignSectionElegant(DesignSectionList, CountryLookup.Project3D.DesignSections)

        FileUtilities.NumberedLog.WriteMSG(TextDecoder.Decode("", 57571))

        SlabDesign.SetUpAllDefaultRebars(CountryLookup.Rebars, CountryLookup.Project3D.GeneralInfo, CountryLookup.Project3D)

        If UnitConversions.AnalysisCheckEnabled = True Then
            If AppFlags.AutomationTestingMode = False Then
                MyBase.Dispose()
            End If
        End If

        If NewSetup = False Then
            MainRibbon.CurrentTabPage = HomeRibbonTab
        Else
            MainRibbon.CurrentTabPage = RibbonTab2
        End If

        If UnitConversions.DataFileFound Then
            CptComboBox.Enabled = BinaryResources.GetInt(1) <> 0
            DcpComboBox.Enabled = BinaryResources.GetInt(1) <> 0
            PrintScreenButton.Enabled = BinaryResources.GetInt(1) <> 0
        End If

        UnitConversions.HasChanges = BinaryResources.GetInt(1) <> 0

        FileUtilities.NumberedLog.WriteMSG(TextDecoder.Decode("", 59342))

        ' The start-up log is closed here, and nothing after this line writes to it.
        FileUtilities.NumberedLog.CloseFile()

        Me.WindowState = CType(BinaryResources.GetInt(3), FormWindowState)

        UnitConversions.ResultsStore.initialize()

        ' ShowDialog runs the form modally, so the constructor returns only after the window is
        ' closed.
        ShowDialog()

    End Sub

    ' A new project without a file: the country chosen in the start settings window sets its units and codes (the window applies them on OK)
    Private Sub AdjustForCountrySettings()
        Dim optModifyUnits As Boolean = False
        Dim startSettings As New FRM_StartSettings(optModifyUnits)
    End Sub

End Class
