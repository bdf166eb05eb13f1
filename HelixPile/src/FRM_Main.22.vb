Option Explicit On
Imports System.Math


Partial Public Class FRM_Main
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Same flow as the Esoil check box. Options.EstimateKoOCR_FromSPT is set once, and
    ''' Soil_EstimateOCR_FromSPT is set over the stage range.
    ''' </summary>
    Private Sub CHK_EST_OCR_Ko_From_SPT_Click(a As Object, b As EventArgs) Handles OcrKoFromSptCheckBox.Click
        Dim myDS As Integer
        Try
            myDS = SelectedLoadCase
            myDS = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, myDS)
            Dim Stg As Integer = CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage
            Dim val As Boolean = OcrKoFromSptCheckBox.Checked
            ' Exit Sub skips the relink and refresh. A failure before this point still reaches
            ' them through the outer Catch, with myDS possibly still 0.
            If val = CountryLookup.Project3D.DesignSections(myDS).Stages(Stg).GeneralInfo.Soil_EstimateOCR_FromSPT Then Exit Sub
            CountryLookup.Project3D.DesignSections(myDS).Options.EstimateKoOCR_FromSPT = val
            ' Current stage only, widened to every stage when ApplyToAllStages returns True.
            Dim lower As Integer = Stg : Dim upper As Integer = lower
            If ApplyToAllStages(CountryLookup.Project3D.DesignSections(myDS)) Then
                lower = 0 : upper = CountryLookup.Project3D.DesignSections(myDS).Stages.Count - 1
            End If
            Try
                For i As Integer = lower To upper
                    CountryLookup.Project3D.DesignSections(myDS).Stages(i).GeneralInfo.Soil_EstimateOCR_FromSPT = val
                Next
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
        SummaryTableBuilder.ExamineAllLinks(myDS, CountryLookup.Project3D.DesignSections)
        refreshViews() : Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Same flow for the Su estimate: Options.EstimateSu_FromSPT once, Soil_EstimateSu_FromSPT over
    ''' the stage range.
    ''' </summary>
    Private Sub CHK_EST_Su_From_SPT_Click(a As Object, b As EventArgs) Handles SuFromSptCheckBox.Click
        Dim myDS As Integer
        Try
            myDS = SelectedLoadCase
            myDS = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, myDS)
            Dim Stg As Integer = CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage
            Dim val As Boolean = SuFromSptCheckBox.Checked
            If val = CountryLookup.Project3D.DesignSections(myDS).Stages(Stg).GeneralInfo.Soil_EstimateSu_FromSPT Then Exit Sub
            CountryLookup.Project3D.DesignSections(myDS).Options.EstimateSu_FromSPT = val
            Dim lower As Integer = Stg : Dim upper As Integer = lower
            If ApplyToAllStages(CountryLookup.Project3D.DesignSections(myDS)) Then
                lower = 0 : upper = CountryLookup.Project3D.DesignSections(myDS).Stages.Count - 1
            End If
            Try
                For i As Integer = lower To upper
                    CountryLookup.Project3D.DesignSections(myDS).Stages(i).GeneralInfo.Soil_EstimateSu_FromSPT = val
                Next
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
        SummaryTableBuilder.ExamineAllLinks(myDS, CountryLookup.Project3D.DesignSections)
        refreshViews() : Me.Invalidate()
    End Sub

    Private Sub CBX_SPT_Friction_UserChangeIndex(a As Object, b As EventArgs) Handles SptFrictionComboBox.SelectedIndexChanged
        ' The flag check sits before the Try, so no model read happens while MyTabsAreUpdatingNow
        ' is set.
        If MyTabsAreUpdatingNow Then Exit Sub
        Dim myDS As Integer
        Try
            myDS = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, SelectedLoadCase)
            Dim Stg As Integer = CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage
            Dim oldindex As Integer = CountryLookup.Project3D.DesignSections(myDS).Stages(Stg).GeneralInfo.SoilFrictionFromSPT
            ' Max turns no selection into 0: -1 gives 0 and 2 gives 2, so index -1 is never
            ' stored.
            Dim newindex As Integer = Max(SptFrictionComboBox.SelectedIndex, 0)
            If newindex = CountryLookup.Project3D.DesignSections(myDS).Stages(Stg).GeneralInfo.SoilFrictionFromSPT Then Exit Sub
            Dim lower As Integer = Stg
            Dim upper As Integer = lower
            If ApplyToAllStages(CountryLookup.Project3D.DesignSections(myDS)) Then
                lower = 0
                upper = CountryLookup.Project3D.DesignSections(myDS).Stages.Count - 1
            End If
            Try
                ' The section-level SoilFrictionSPT_Equation is set before the loop, inside the
                ' inner Try, so it changes even if a stage write then fails.
                CountryLookup.Project3D.DesignSections(myDS).Options.SoilFrictionSPT_Equation = newindex
                For i As Integer = lower To upper
                    CountryLookup.Project3D.DesignSections(myDS).Stages(i).GeneralInfo.SoilFrictionFromSPT = newindex
                Next
            Catch ex As Exception
            End Try
            ' Reselects the entry at newindex. When nothing was selected, this selects item 0,
            ' which raises SelectedIndexChanged again; that second call finds 0 already stored and
            ' exits.
            SptFrictionComboBox.SelectedItem = SptFrictionComboBox.Items.Item(newindex)
        Catch ex As Exception
        End Try
        SummaryTableBuilder.ExamineAllLinks(myDS, CountryLookup.Project3D.DesignSections)
        refreshViews() : Me.Invalidate()
    End Sub


    Private Sub CBX_SoilEst_RQD_UserChangeIndex(a As Object, b As EventArgs) Handles SoilEstRqdComboBox.SelectedIndexChanged
        If MyTabsAreUpdatingNow Then Exit Sub
        Dim myDS As Integer
        Try
            myDS = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, SelectedLoadCase)
            Dim Stg As Integer = CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage
            Dim oldindex As Integer = CountryLookup.Project3D.DesignSections(myDS).Stages(Stg).GeneralInfo.Soil_EstimateRQD_FromRecord
            ' Same Max rule as the friction list: no selection stores 0.
            Dim newindex As Integer = Max(SoilEstRqdComboBox.SelectedIndex, 0)
            If newindex = CountryLookup.Project3D.DesignSections(myDS).Stages(Stg).GeneralInfo.Soil_EstimateRQD_FromRecord Then Exit Sub
            Dim lower As Integer = Stg : Dim upper As Integer = lower
            If ApplyToAllStages(CountryLookup.Project3D.DesignSections(myDS)) Then
                lower = 0 : upper = CountryLookup.Project3D.DesignSections(myDS).Stages.Count - 1
            End If
            Try
                For i As Integer = lower To upper
                    CountryLookup.Project3D.DesignSections(myDS).Stages(i).GeneralInfo.Soil_EstimateRQD_FromRecord = newindex
                Next
            Catch ex As Exception
            End Try
            ' Reselects the stored entry, with the same re-entry behaviour as the friction list.
            SoilEstRqdComboBox.SelectedItem = SoilEstRqdComboBox.Items.Item(newindex)
        Catch ex As Exception
        End Try
        SummaryTableBuilder.ExamineAllLinks(myDS, CountryLookup.Project3D.DesignSections)
        refreshViews() : Me.Invalidate()
    End Sub


    ''' <summary>
    ''' Two independent prompts. The first offers suggested settings for the selected section only
    ''' when its NHsettingsAreSuggested is False. The second appears whenever the count exceeds one
    ''' and applies them to every section.
    ''' </summary>
    Private Sub BTN_CheckMethods_Click(a As Object, b As EventArgs) Handles CheckMethodsButton.Click
        If CountryLookup.Project3D.DesignSections(SelectedLoadCase).NHsettingsAreSuggested = False Then
            If MsgBox("The N-Ntypes visible on the table do not match the designProgram's suggested Settings." & vbNewLine & vbNewLine &
            "Would you like to apply this recommended settings set for the various pile/lateral/Fd tabs?", MsgBoxStyle.YesNo,
            "Apply Suggested Settings") = MsgBoxResult.Yes Then
                CountryLookup.Project3D.DesignSections(SelectedLoadCase).ApplyAxialGeoSuggestedSettings()
            End If
        End If
        ' Count is read from CountryLookup.DesignSections, while the loop walks
        ' CountryLookup.Project3D.DesignSections from 0 to Count - 1, including the selected
        ' section again.
        If CountryLookup.DesignSections.Count > 1 Then
            If MsgBox("Apply similar settings to all entities of the same type in the project?", MsgBoxStyle.YesNo, "Apply Suggested Settings") = MsgBoxResult.Yes Then
                For DS As Integer = 0 To CountryLookup.Project3D.DesignSections.Count - 1
                    CountryLookup.Project3D.DesignSections(DS).ApplyAxialGeoSuggestedSettings()
                Next
            End If
        End If
    End Sub


    ''' <summary>
    ''' Each toggle below writes its Pressed state into one MemberFlags slot indexed by a
    ''' BinaryResources integer, then redraws; no design section is changed.
    ''' </summary>
    Private Sub TOG_ShearStrength_Click(a As Object, b As EventArgs) Handles ShearStrengthToggle.Click
        MemberFlags(BinaryResources.GetInt(259)) = ShearStrengthToggle.Pressed
        refreshViews()
    End Sub

    Private Sub TOG_CPT_qt_Click(a As Object, b As EventArgs) Handles CptQtToggle.Click
        MemberFlags(BinaryResources.GetInt(260)) = CptQtToggle.Pressed
        refreshViews()
    End Sub
    Private Sub TOG_CPT_fs_Click(a As Object, b As EventArgs) Handles CptFsToggle.Click
        MemberFlags(BinaryResources.GetInt(173)) = CptFsToggle.Pressed
        refreshViews()
    End Sub
    Private Sub TOG_CPT_u2_Click(a As Object, b As EventArgs) Handles CptU2Toggle.Click
        MemberFlags(BinaryResources.GetInt(261)) = CptU2Toggle.Pressed
        refreshViews()
    End Sub

    Private Sub TOG_CPT_SBTn_Click(a As Object, b As EventArgs) Handles CptSbtnToggle.Click
        ' Sets CptAnalysis.UseLegacyFormat, a single shared flag rather than a per-section
        ' setting.
        CptAnalysis.UseLegacyFormat = CptSbtnToggle.Pressed
        refreshViews()
    End Sub

    ''' <summary>
    ''' Bound to PressedChanged instead of Click, so it also runs when Pressed is set from code.
    ''' </summary>
    Private Sub TOG_SuOrC_PressedChanged(a As Object, b As EventArgs) Handles SuOrCToggle.PressedChanged
        MemberFlags(BinaryResources.GetInt(174)) = SuOrCToggle.Pressed
        refreshViews()
    End Sub

    ''' <summary>
    ''' Each size-standard button sets IsDesignMode and one SizeStandard code on every design
    ''' section, then appends a decoded suffix to ModeDropDown's Tag; StageCount = 1 picks the first
    ''' suffix. This button leaves ReadCanadianSteelMemberDatabase as it was.
    ''' </summary>
    Private Sub RBTM_STR_Standard_0_Click(a As Object, b As EventArgs) Handles StandardButton0.Click
        Dim modeSuffix As String
        If UnitConversions.StageCount = 1 Then modeSuffix = TextDecoder.Decode("", 60244) Else modeSuffix = TextDecoder.Decode("", 58974)
        Dim i As Integer
        Dim RectangularTubeStandard As Integer = 0
        IsDesignMode = False

        Try
            ' GetUpperBound(0) is the last index of the DesignSections array; an empty array gives
            ' -1, so the loop does not run and only the label changes.
            For i = 0 To CountryLookup.Project3D.DesignSections.GetUpperBound(0)
                CountryLookup.Project3D.DesignSections(i).SizeStandard = RectangularTubeStandard
            Next
            ' The label update follows the loop inside the Try. A failure on one section leaves
            ' earlier sections changed and the label as it was.
            ModeDropDown.Text = ModeDropDown.Tag & modeSuffix
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Stores code 1 with ReadCanadianSteelMemberDatabase False; the button below stores the same
    ''' code 1 and differs only by setting that flag True.
    ''' </summary>
    Private Sub RBTM_STR_Standard_1_Click(a As Object, b As EventArgs) Handles StandardButton1.Click
        Dim modeSuffix As String
        If UnitConversions.StageCount = 1 Then modeSuffix = TextDecoder.Decode("", 62128) Else modeSuffix = TextDecoder.Decode("", 59793)
        Dim i As Integer
        Dim HSSStandard As Integer = 1
        IsDesignMode = False
        ReadCanadianSteelMemberDatabase = False
        Try
            For i = 0 To CountryLookup.Project3D.DesignSections.GetUpperBound(0)
                CountryLookup.Project3D.DesignSections(i).SizeStandard = HSSStandard

            Next
            ModeDropDown.Text = ModeDropDown.Tag & modeSuffix
        Catch ex As Exception
        End Try


    End Sub


    ''' <summary>
    ''' Code 1 with ReadCanadianSteelMemberDatabase True, outside design mode.
    ''' </summary>
    Private Sub RBTM_STR_Standard_1_CAN_Click(a As Object, b As EventArgs) Handles StandardCanButton.Click
        Dim modeSuffix As String
        If UnitConversions.StageCount = 1 Then modeSuffix = TextDecoder.Decode("", 60355) Else modeSuffix = TextDecoder.Decode("", 58175)
        Dim i As Integer
        Dim HSSStandard As Integer = 1
        IsDesignMode = False
        ReadCanadianSteelMemberDatabase = True
        Try
            For i = 0 To CountryLookup.Project3D.DesignSections.GetUpperBound(0)
                CountryLookup.Project3D.DesignSections(i).SizeStandard = HSSStandard

            Next
            ModeDropDown.Text = ModeDropDown.Tag & modeSuffix
        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Design mode on, ReadCanadianSteelMemberDatabase off, code 3 on every section.
    ''' </summary>
    Private Sub RBTM_STR_Standard_2_Click(a As Object, b As EventArgs) Handles StandardButton2.Click
        IsDesignMode = True
        Dim modeSuffix As String

        If UnitConversions.StageCount = 1 Then modeSuffix = TextDecoder.Decode("", 58042) Else modeSuffix = TextDecoder.Decode("", 58327)
        Dim i As Integer
        Dim PipestandardHelp As Integer = 3
        ReadCanadianSteelMemberDatabase = False
        Try
            For i = 0 To CountryLookup.Project3D.DesignSections.GetUpperBound(0)
                CountryLookup.Project3D.DesignSections(i).SizeStandard = PipestandardHelp
            Next
            ModeDropDown.Text = ModeDropDown.Tag & modeSuffix
        Catch ex As Exception
        End Try


    End Sub


    ''' <summary>
    ''' Design mode on, ReadCanadianSteelMemberDatabase off, code 2 on every section.
    ''' </summary>
    Private Sub RBTM_STR_Standard_3_Click(a As Object, b As EventArgs) Handles StandardButton3.Click
        Dim modeSuffix As String
        If UnitConversions.StageCount = 1 Then modeSuffix = TextDecoder.Decode("", 63060) Else modeSuffix = TextDecoder.Decode("", 63641)
        Dim i As Integer
        Dim AISCisMetric As Integer = 2
        IsDesignMode = True
        ReadCanadianSteelMemberDatabase = False
        Try
            For i = 0 To CountryLookup.Project3D.DesignSections.GetUpperBound(0)
                CountryLookup.Project3D.DesignSections(i).SizeStandard = AISCisMetric
            Next
            ModeDropDown.Text = ModeDropDown.Tag & modeSuffix
        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Design mode on, ReadCanadianSteelMemberDatabase off, code 15 on every section.
    ''' </summary>
    Private Sub RBTM_STR_Standard_4_Click(a As Object, b As EventArgs) Handles StandardButton4.Click
        Dim modeSuffix As String
        If UnitConversions.StageCount = 1 Then modeSuffix = TextDecoder.Decode("", 57570) Else modeSuffix = TextDecoder.Decode("", 60747)
        Dim i As Integer
        Dim WFMember As Integer = 15
        IsDesignMode = True
        ReadCanadianSteelMemberDatabase = False
        Try
            For i = 0 To CountryLookup.Project3D.DesignSections.GetUpperBound(0)
                CountryLookup.Project3D.DesignSections(i).SizeStandard = WFMember
            Next
            ModeDropDown.Text = ModeDropDown.Tag & modeSuffix
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Design mode on, ReadCanadianSteelMemberDatabase off, code 16 on every section.
    ''' </summary>
    Private Sub RBTM_STR_Standard_5_Click(a As Object, b As EventArgs) Handles StandardButton5.Click
        Dim modeSuffix As String
        If UnitConversions.StageCount = 1 Then modeSuffix = TextDecoder.Decode("", 62728) Else modeSuffix = TextDecoder.Decode("", 61549)
        Dim i As Integer
        Dim WWMember As Integer = 16
        IsDesignMode = True
        ReadCanadianSteelMemberDatabase = False
        Try
            For i = 0 To CountryLookup.Project3D.DesignSections.GetUpperBound(0)
                CountryLookup.Project3D.DesignSections(i).SizeStandard = WWMember
            Next
            ModeDropDown.Text = ModeDropDown.Tag & modeSuffix
        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Opens FRM_CPT_AdvancedTipMethods on the GetMyDSparent section and the selected load case's
    ''' current stage. Relink and redraw happen only when getVals returns True.
    ''' </summary>
    Private Sub BTN_CPT_TipAdvanced_Click(a As Object, b As EventArgs) Handles TipAdvancedButton.Click
        Try
            Dim myDS As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, SelectedLoadCase)
            Dim stg As Integer = CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage
            Dim advFrm As New FRM_CPT_AdvancedTipMethods(myDS, stg)
            If advFrm.getVals Then
                SummaryTableBuilder.ExamineAllLinks(myDS, CountryLookup.Project3D.DesignSections)
                refreshViews() : Me.Invalidate()
            End If
        Catch ex As Exception
        End Try
    End Sub


    Private Sub BTN_TrapezoidalLoads_Click(a As Object, b As EventArgs) Handles TrapezoidalLoadsButton.Click
        ' Passes the first anchor's myLoadsTrap and the section's Nstages to TrapSetupForm and
        ' shows it modally. Anchors3(0) needs at least one anchor, and the redraw runs whatever
        ' the dialog's outcome.
        Dim Tcal As New TrapSetupForm(CountryLookup.Project3D.DesignSections(SelectedLoadCase).Anchors3(0).myLoadsTrap, CountryLookup.Project3D.DesignSections(SelectedLoadCase).Nstages)
        Tcal.ShowDialog()
        refreshViews()
    End Sub


    Private Sub TOG_ANALYSIS_SINGLE_PILE_Click(a As Object, b As EventArgs) Handles AnalysisSinglePileToggle.Click, DeepModeToggle1.Click, DeepModeToggle0.Click
        ' Shared by three toggles; each sender's Tag holds a mode number as text, e.g. Tag "1"
        ' becomes 1.
        Dim user As String = CStr(a.Tag)
        Dim val As Integer = CInt(user)
        Try
            Dim myDS As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, SelectedLoadCase)
            ' Only a different mode is stored, linked and shown in the rebuilt design section
            ' list; clicking the current mode only redraws.
            If val <> CountryLookup.Project3D.DesignSections(myDS).DeepFNDanalysisMode Then
                CountryLookup.Project3D.DesignSections(myDS).DeepFNDanalysisMode = val
                SummaryTableBuilder.ExamineAllLinks(myDS, CountryLookup.Project3D.DesignSections)
                Update_DesignSectionElegant(Me.DesignSectionList, CountryLookup.Project3D.DesignSections)
            End If
        Catch ex As Exception
        End Try
        refreshViews()
    End Sub


    Private Sub BTN_EDIT_PILE_CAP_Click(a As Object, b As EventArgs) Handles EditPileCapButton.Click
        Try
            Dim thisDS As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, SelectedLoadCase)
            ' With no footings, the user is asked first; No stops here. Otherwise FRM_PileCapWiz
            ' must return True from GetVals before mode 1 is stored and DeepModeToggle1 shown
            ' pressed.
            If CountryLookup.Project3D.DesignSections(thisDS).Footings.Count = 0 Then
                Dim ret As MsgBoxResult = MsgBox("The DesignSection has no pile cap." & vbNewLine & "Does it have one?", MsgBoxStyle.YesNo, AppTitle & ": DeepPier Analysis Mode")
                If ret = MsgBoxResult.No Then Exit Sub
                Dim IG As Boolean = True
                Dim GF As New FRM_PileCapWiz(thisDS, IG, 0)
                If GF.GetVals = False Then Exit Sub
                CountryLookup.Project3D.DesignSections(thisDS).DeepFNDanalysisMode = 1
                Me.DeepModeToggle1.Pressed = True
            End If

            ' Reached when footings exist or the wizard was accepted. The editor gets the
            ' GetMyDSparent section but the selected load case's current stage.
            Dim PileGroupCapEditor As New FootingDesignForm(1, 0, 0, CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage, False, 0, 0, 0, thisDS)
            refreshViews()
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Runs the wizard first. Only after GetVals returns True is the footing editor constructed,
    ''' mode 1 stored and DeepModeToggle1 pressed.
    ''' </summary>
    Private Sub BTN_PILE_CAP_WIZ_Click(a As Object, b As EventArgs) Handles PileCapWizardButton.Click
        Try
            Dim thisDS As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, SelectedLoadCase)
            Dim IG As Boolean = True
            Dim GF As New FRM_PileCapWiz(thisDS, IG, 0)
            If GF.GetVals = False Then Exit Sub
            Dim PileGroupCapEditor As New FootingDesignForm(1, 0, 0, CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage, False, 0, 0, 0, thisDS)
            CountryLookup.Project3D.DesignSections(thisDS).DeepFNDanalysisMode = 1
            refreshViews()
            Me.DeepModeToggle1.Pressed = True
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Rebuilds ProfileComboBox from the PileAnalysisProfiles names in order and selects the first;
    ''' when the collection is Nothing, the list stays empty. Selecting index 0 needs at least one
    ''' profile in a non-Nothing collection.
    ''' </summary>
    Private Sub UpdatePileAnalysisProfileList()
        ProfileComboBox.Items.Clear()
        If MOD_PIleAnalysisProfile.PileAnalysisProfiles Is Nothing = False Then

            For i As Integer = 0 To MOD_PIleAnalysisProfile.PileAnalysisProfiles.Count - 1
                ProfileComboBox.Items.Add(MOD_PIleAnalysisProfile.PileAnalysisProfiles(i).Name)
            Next
            ProfileComboBox.SelectedIndex = 0
        End If
    End Sub

    Private Sub BTN_EditPileAnalysisProfile_Click(a As Object, b As EventArgs) Handles EditProfileButton.Click
        Dim index As Integer = ProfileComboBox.SelectedIndex
        ' Max maps no selection (-1) to 0, so the first profile's H is edited; -1 is passed as is
        ' for the other two arguments.
        index = Max(index, 0)
        Dim SettingsWindow As New FRM_HelicalAnalysisSettings(MOD_PIleAnalysisProfile.PileAnalysisProfiles(index).H, -1, -1)
        If SettingsWindow.GetValues Then
            ' On acceptance, SummaryTableBuilder.ResetALLDesignSections runs on the design
            ' sections; the redraw below runs either way.
            SummaryTableBuilder.ResetALLDesignSections(CountryLookup.DesignSections)
        End If
        refreshViews()
    End Sub

End Class
