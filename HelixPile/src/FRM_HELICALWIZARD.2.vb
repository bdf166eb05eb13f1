Partial Public Class FRM_HelicalWizard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the temporary pile that SetTempHelicalPile fills from the wizard controls;
    ''' UpdatePileSecDrawing reads its lengths and grout settings to plot the preview.
    ''' </summary>
    Private _settingsSource As New MOD_PileClass.Pile
    ''' <summary>
    ''' Passed to WizardpileNH together with the pile whenever the first pile-type radio is checked
    ''' in SetTempHelicalPile.
    ''' </summary>
    Private _pendingItems As New List(Of Object)
    ''' <summary>
    ''' Checked only after the dialog closes with GetVals set; when True a chat form is created and
    ''' this form is activated again.
    ''' </summary>
    Private LatLongValuesPassed As Boolean = False

    ''' <summary>
    ''' Fills every list and default value, builds the temporary pile and its preview, then blocks
    ''' in ShowDialog; after the dialog closes, the wizard values are written into the selected
    ''' design section only when GetVals was set by pressing OK past the last tab. The order
    ''' matters: InitializeComponent must run before any control is touched, and SetTempHelicalPile
    ''' must run before UpdatePileSecDrawing, which plots the lengths it sets.
    ''' </summary>
    Public Sub New(ByRef OptUseStartUpType As Boolean)
        InitializeComponent()
        Dim groutDiameter As Double
        Dim unitsInfo As ProjectInfoHelper.ProjectInfo2 = CountryLookup.GeneralInfo()
        UpdateMyUnits(unitsInfo)
        UpdateInitialParametersWiz()
        iBoringIndex = CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).BoringIndex
        ' Fills _items from the catalog anchors and trims it to one entry; it must run before
        ' UpdateHelicalList, which lists the names of _items.
        SetInitialHelicals(_items)
        Update_BoringListElegant(CorrosionTypeCombo, CountryLookup.Project3D.Borings)
        Update_TorqueProfileListElegant(FactorCombo, CodeTables.TorqueFactorProfiles)
        ' Clamps the number of torque profiles (upper bound plus one) to the range 0 to 1. An
        ' empty array has upper bound -1, so index 0 is chosen; three profiles give 3, and Min(3,
        ' 1) selects index 1.
        FactorCombo.SelectedIndex = Math.Min(Math.Max(CodeTables.TorqueFactorProfiles.GetUpperBound(0) + 1, 0), 1)
        CorrosionTypeCombo.SelectedIndex = 0
        UpdateHelicalList(PileSectionComboBox, _items)
        SteelBeamXml.UpdatePipeListFromDB(StringResources.Decode2("", 61675), CmbPipeSections, CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).SizeStandard)
        Update_CPTListElegant(CmbCptList, CountryLookup.Project3D.CptRecords)
        CmbCptList.SelectedIndex = 0
        ' With warnings shown, the drilled panel replaces the content panel and the title and
        ' depth text are replaced; unit systems above 1 get a second depth text.
        If UnitConversions.ShowWarnings Then
            DrilledPanel.Visible = True
            ContentPanel.Visible = False
            Me.Text = StringResources.Decode2("", 62365)
            DepthUpDown.Text = StringResources.Decode2("", 58834)
            If CountryLookup.GeneralInfo().UnitSystem > 1 Then
                DepthUpDown.Text = StringResources.Decode2("", 63258)
            End If
            ProtectionValueTextBox.Text = 2
            ProtectionTextBox.Text = 2
        End If
        If UnitConversions.UseSecondaryMethod Then
            Me.Text = Me.Text & StringResources.Decode2("", 61132)
        End If
        PileSectionComboBox.SelectedIndex = 0
        FirstComboBox.SelectedIndex = 0
        ConeTypeCombo.SelectedIndex = 0
        FormulationCombo.SelectedIndex = 0
        SecondCheckBox.Checked = True
        CfaTypeCombo.SelectedIndex = 1
        ' The combo gets one fixed leading entry and then one entry per building-code standard, so
        ' each standard sits one place after its list index.
        PipeMaterialCombo.Items.Add(StringResources.Decode2("", 58494))
        If BuildingCodeTables.Standards.Count > 0 Then
            For i = 0 To BuildingCodeTables.Standards.Count - 1
                PipeMaterialCombo.Items.Add(BuildingCodeTables.Standards(i).CodeName)
            Next
        End If
        ' The +1 skips the leading entry: a stored code of -1 selects that entry, and code 0
        ' selects the first standard.
        PipeMaterialCombo.SelectedIndex = CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).Stages(0).GeneralInfo.PileSTRcode + 1
        ' For unit systems above 1, a different base value is scaled by Dx of material table entry
        ' 1 over Dx of entry UnitSystem - 1. UnitSystem 2 uses entry 1 for both, so the ratio is 1
        ' and the value is unchanged; UnitSystem 3 scales by Dx(1)/Dx(2).
        groutDiameter = NumericConstants.GetDouble2(92)
        If CountryLookup.GeneralInfo().UnitSystem > 1 Then
            groutDiameter = NumericConstants.GetDouble2(96)
            groutDiameter *= UnitConversions.MaterialTable(1).Dx / UnitConversions.MaterialTable(CountryLookup.GeneralInfo().UnitSystem - 1).Dx
        End If
        ' The same grout diameter also seeds the external pipe diameter box further down, scaled
        ' by a constant factor.
        SecondaryTextBox.Text = groutDiameter
        CmbSpts.SelectedIndex = 0
        CmbDcp.SelectedIndex = 0
        ' The profile store is reset to the project's unit system before its margins are set;
        ' SetTempHelicalPile later uses Right as the margin above and below the pile.
        ProjectInfoHelper.ResetProjectInfo(_profileStore, CountryLookup.Project3D.GeneralInfo.UnitSystem)
        _profileStore.Left = NumericConstants.GetDouble2(1653)
        _profileStore.Right = NumericConstants.GetDouble2(60)
        ' Without warnings the first pile-type radio is disabled. With warnings but logging off,
        ' the second radio is disabled and the first is forced. A stored start-up value of -1
        ' becomes 1, so the start-up selection below never picks the disabled second radio.
        If Not UnitConversions.ShowWarnings Then
            HelicalPileRadio1.Enabled = False
        End If
        If UnitConversions.ShowWarnings And UnitConversions.EnableLogging = False Then
            HelicalPileRadio2.Enabled = False
            HelicalPileRadio1.Checked = True
            If SettingsStore.Current.Value = -1 Then
                SettingsStore.Current.Value = 1
            End If
        End If
        ' These three boxes seed the external pipe diameter, thickness and length, which
        ' SetTempHelicalPile copies into the selected helical section and the pile.
        LengthTextBox.Text = groutDiameter * NumericConstants.GetDouble2(11)
        DiameterTextBox.Text = 1
        DescriptionTextBox.Text = NumericConstants.GetInt2(21)
        If CountryLookup.GeneralInfo().UnitSystem > 1 Then
            DescriptionTextBox.Text = NumericConstants.GetInt2(15)
        End If
        ' The uplift limit settings are read from design section 0, not from the selected load
        ' case.
        ChkLimitTension.Checked = CountryLookup.DesignSections(0).Stages(0).GeneralInfo.UseMaximumUpliftQultAsPercentageOfSVE
        RiskTextBox.Text = CountryLookup.DesignSections(0).Stages(0).GeneralInfo.PercentMaxUpliftSVE
        ' The pile gets a single-entry activity array marked active. Its external length is taken
        ' from the box just filled, so the pile has a value before SetTempHelicalPile runs.
        _settingsSource.MyPile.IsActive = New Boolean(0) {}
        _settingsSource.MyPile.IsActive(0) = True
        _settingsSource.MyPile.Lexternal = CDbl(DescriptionTextBox.Text)
        DrivenHTypeRadio2.Checked = True
        ' With the start-up option and warnings on, the stored value picks the type: -1 selects
        ' the second radio, and 1 to 6 select the first radio plus a driven-type radio, with 5 and
        ' 6 also ticking the CFA or DD box. Any other value keeps the default driven type. Without
        ' the start-up option, the first anchor of the selected section decides: helical selects
        ' the second radio, and otherwise the first.
        If OptUseStartUpType Then
            If UnitConversions.ShowWarnings Then
                If SettingsStore.Current.Value = -1 Then
                    HelicalPileRadio2.Checked = True
                Else
                    HelicalPileRadio1.Checked = True
                    Select Case SettingsStore.Current.Value
                        Case 1
                            DrivenHTypeRadio4.Checked = True
                        Case 2
                            DrivenHTypeRadio2.Checked = True
                        Case 3
                            DrivenHTypeRadio9.Checked = True
                        Case 4
                            DrivenHTypeRadio6.Checked = True
                        Case 5
                            DrivenHTypeRadio4.Checked = True
                            ChkIsCfa.Checked = True
                        Case 6
                            DrivenHTypeRadio4.Checked = True
                            ChkIsDd.Checked = True
                    End Select
                End If
            Else
                HelicalPileRadio2.Checked = True
            End If
        ElseIf CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).Anchors3(0).IsHelical() Then
            HelicalPileRadio2.Checked = True
        Else
            HelicalPileRadio1.Checked = True
        End If
        unitsInfo = CountryLookup.GeneralInfo()
        UpdateNH_Labels(unitsInfo)
        UpdateNHtypeInitialProp()
        ' The preview bitmap takes the picture box size at this moment and must exist before
        ' UpdatePileSecDrawing, which exits while it is Nothing.
        _previewImage = New Bitmap(FirstPictureBox.Width, FirstPictureBox.Height)
        unitsInfo = CountryLookup.GeneralInfo()
        UpdateProjectInfo(unitsInfo)
        SetTempHelicalPile()
        UpdatePileSecDrawing()
        CmbTxCone.SelectedIndex = 0
        ' Blocks until BTNOk_Click hides the form on its last tab or the form is closed.
        ShowDialog()
        If GetVals Then
            ' Applies the wizard values to the selected load case's design section before the
            ' optional risk, chat and calculation steps.
            SetWizardDesignSection(CountryLookup.DesignSections(UnitConversions.SelectedLoadCase))
            ' A risk settings form is built for the section only when a risk method other than
            ' index 0 is selected and the message box condition holds.
            If CmbRiskBased.SelectedIndex > 0 AndAlso MsgBox(StringResources.Decode2("", 61740), NumericConstants.GetInt2(15), UnitConversions.AppTitle & StringResources.Decode2("", 61673)) Then
                Dim riskForm As New FRM_RiskSettings(CountryLookup.DesignSections(UnitConversions.SelectedLoadCase), 0)
            End If
            If LatLongValuesPassed Then
                Dim chatForm As New FRM_AI_CHAT()
                Activate()
            End If
            ' Sets PerformCalcs, a flag that is read outside this form.
            If ThirdCheckBox.Checked Then
                PerformCalcs = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' When called with _items, as the constructor does, it copies the catalog anchors in, keeps
    ''' only element 0 and rebuilds that element's name from its summary string. It also replaces
    ''' its MAN, WEB and TEL text with catalog text and ticks the square-shaft radio for either
    ''' square shaft code.
    ''' </summary>
    Private Sub SetInitialHelicals(ByRef a() As MOD_Helical.Helical_Anchor)
        Dim Hel() As MOD_Helical.Helical_Anchor = CountryLookup.HelicalAnchors()
        MOD_Helical.Helical_Anchor.Copy(Hel, a)
        ' ReDim Preserve keeps element 0 and drops every later anchor.
        ReDim Preserve _items(0)
        _items(0).Name = _items(0).Return_HelixStringSummary(True)
        _items(0).MAN = DeepEx.HCCatalog.txt.TXT13
        _items(0).WEB = DeepEx.HCCatalog.txt.TXT14
        _items(0).TEL = DeepEx.HCCatalog.txt.TXT15
        If _items(0).SectionType = SteelSectionTypes.Pipe_Single_Helix Or _items(0).SectionType = SteelSectionTypes.Pipe_Single_Helix_Tapered Then TypeSquareShaftRadio.Checked = True
    End Sub

    ''' <summary>
    ''' Items are added in array order, so the combo's SelectedIndex indexes _items directly.
    ''' </summary>
    Private Sub UpdateHelicalList(ByRef a As ComboBox, ByRef b() As MOD_Helical.Helical_Anchor)
        a.Items.Clear()
        For i = 0 To b.GetUpperBound(0)
            a.Items.Add(b(i).Name)
        Next
    End Sub

    ''' <summary>Plots the selected helical section of the wizard's pile into the preview box, as the helical support form plots its section.</summary>
    Private Sub UpdatePileSecDrawing()
        ' Exits when the bitmap is missing, _items is Nothing, or the index is -1 (no selection)
        ' or past the end of _items.
        Dim nSEC As Integer = PileSectionComboBox.SelectedIndex
        If _previewImage Is Nothing OrElse _items Is Nothing OrElse nSEC < 0 OrElse nSEC > _items.GetUpperBound(0) Then Exit Sub
        Dim plotter As New SectionPlotter()
        ' Uses the free and fixed lengths set by SetTempHelicalPile, so that method must have run
        ' first for the plot to match the controls.
        plotter.addL(CSng(_settingsSource.MyPile.Lfree), CSng(_settingsSource.MyPile.Lfix), 1)
        ' The Graphics object is disposed after drawing, while the bitmap is kept and reassigned
        ' as the picture box image.
        Using g As Graphics = Graphics.FromImage(_previewImage)
            g.Clear(FirstPictureBox.BackColor)
            plotter.DrawSectionPlot(_items(nSEC), FirstPictureBox, g, _settingsSource.MyPile.ShaftIsGrouted, _settingsSource.MyPile.ShaftGroutLimitLength,
                                    CSng(_settingsSource.MyPile.ShaftGroutDiameter), CSng(_settingsSource.MyPile.ShaftGrout_Offset), CSng(_settingsSource.MyPile.Lfree), 0)
        End Using
        FirstPictureBox.Image = _previewImage
    End Sub

    Private Sub UpdateHelicalSectionData(ByRef a As MOD_Helical.Helical_Anchor)
        ' Shows the section's Qshaft rounded to the project's rounding digits.
        InputTextBox.Text = Math.Round(a.Qshaft, CountryLookup.Project3D.GeneralInfo.RoundingDigits)
    End Sub

    ''' <summary>
    ''' Each label receives one of three unit strings from the project info: Material, Panel or
    ''' Finish.
    ''' </summary>
    Private Sub UpdateMyUnits(ByRef a As ProjectInfoHelper.ProjectInfo2)
        'display units
        ExaminationLabel.Text = a.Material
        ExaminationUnitLabel.Text = a.Material
        NoteLabel.Text = a.Material
        LoadUnitLabel.Text = a.Material
        PipeNameLabel.Text = a.Panel
        MessageLabel.Text = a.Panel
        HintLabel.Text = a.Panel
        FifthLabel.Text = a.Panel
        SixthLabel.Text = a.Panel
        TenthLabel.Text = a.Panel
        EleventhLabel.Text = a.Panel
        PileNameLabel.Text = a.Panel
        SecondaryLabel.Text = a.Finish
        LengthLabel.Text = a.Finish
        DiameterLabel.Text = a.Finish
        CountLabel.Text = a.Finish
        DetailLabel.Text = a.Finish
        RangeLabel.Text = a.Panel
        DetailsUnitLabel.Text = a.Panel
        DetailsCaptionLabel.Text = a.Panel
        DetailsExtraLabel.Text = a.Panel
    End Sub

    ''' <summary>
    ''' Reads defaults from design section 0's first anchor and first stage, except the CPT and risk
    ''' settings, which come from the selected load case. The total anchor length (Lfix plus Lfree)
    ''' goes into the box that SetTempHelicalPile later reads as the intended depth in manual mode.
    ''' </summary>
    Private Sub UpdateInitialParametersWiz()
        '1) Analysis paramters
        PipeNameTextBox.Text = CountryLookup.DesignSections(0).Anchors3(0).Lfix() + CountryLookup.DesignSections(0).Anchors3(0).Lfree()
        DepthUpDown.Value = CountryLookup.DesignSections(0).Stages(0).GeneralInfo.MaxDepth
        WidthUpDown.Value = CountryLookup.DesignSections(0).Stages(0).GeneralInfo.DeltaDepth
        CodeCombo.SelectedIndex = 0
        ExamineCorrosionCheckBox.Checked = True
        CodeComboBox.SelectedIndex = 1
        ProtectTypeComboBox.SelectedIndex = 0
        ' Anchor Z minus pier Z, rounded to one decimal; for example, an anchor Z of -2.34 and a
        ' pier Z of 0 show -2.3.
        Dim ZResist As Double = CountryLookup.DesignSections(0).Anchors3(0).Z() - CountryLookup.DesignSections(0).Stages(0).Pier.Z
        ThirdTextBox.Text = Math.Round(ZResist, 1)

        'update to new design tables
        Update_SPTListElegant(CmbSpts, CountryLookup.Project3D.SptRecords)
        Update_DCP_ListElegant(CmbDcp, CountryLookup.Project3D.DCP_Records)
        '2) Geometry of loadings
        FourthTextBox.Text = 2 * DeepEx.DeepEx_Global.pi / 180.0
        SixthTextBox.Text = 0
        FifthTextBox.Text = 0
        If CountryLookup.GeneralInfo().UnitSystem > 1 Then
            FourthTextBox.Text = 30
            SixthTextBox.Text = 0
            FifthTextBox.Text = 0
        End If
        ' Grades are appended without clearing, and index 2 is then selected, so at least three
        ' items must exist by that point.
        If CountryLookup.Project3D.StructuralMaterials IsNot Nothing Then
            For i = 0 To CountryLookup.Project3D.StructuralMaterials.GetUpperBound(0)
                CmbTimberGrade.Items.Add(CountryLookup.Project3D.StructuralMaterials(i).Name)
            Next
        End If
        CmbTimberGrade.SelectedIndex = 2
        'update CPTi method
        CmbBm.SelectedIndex = CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).Stages(0).GeneralInfo.CPT_fsSideMethod
        CmbSecond.SelectedIndex = CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).Stages(0).GeneralInfo.CPT_TipMethod
        MainTextBox.Text = CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).Stages(0).GeneralInfo.CPT_fs_PercentToUpper
        '3) update risk settings
        CmbRiskBased.SelectedIndex = CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).Stages(0).GeneralInfo.RiskSettings.RiskMethod

        'gray out location tab 
        If UnitConversions.UseSecondaryMethod Then
            CmbCptList.Enabled = 0
            CmbSpts.Enabled = 0
        End If
        'load project data
        GeneralInfoAmBox.Text = CountryLookup.Project3D.GeneralInfo.Comments
        MapTextBox.Text = CountryLookup.Project3D.GeneralInfo.Remarks
        GeneralInfoAoBox.Text = CountryLookup.Project3D.GeneralInfo.Keywords
        GeneralInfoApBox.Text = CountryLookup.Project3D.GeneralInfo.Reference
    End Sub

    ''' <summary>
    ''' The fixed length is first set to the total intended depth (the depth box in auto mode, the
    ''' total-length box in manual mode). The free length then comes from its own box, and the fixed
    ''' length becomes Lfix() minus Lfree(). The text boxes convert implicitly to numbers, so
    ''' non-numeric text throws.
    ''' </summary>
    Private Sub SetTempHelicalPile()
        Dim nSEC As Integer = PileSectionComboBox.SelectedIndex
        If AutoDepthRadio.Checked Then
            'al pile modified by user (auto)
            _settingsSource.MyPile.Lfix = DepthUpDown.Text  'set initial intended depth
        Else
            'all pile modified by user, manual
            _settingsSource.MyPile.Lfix = PipeNameTextBox.Text 'set initial intended depth
        End If
        _settingsSource.MyPile.Lfree = SixthTextBox.Text 'free length
        _settingsSource.MyPile.Lfix = _settingsSource.Lfix() - _settingsSource.Lfree()

        ' The selected section index is stored on the pile; the helical branch below also uses it
        ' to index _items, so a selection must exist.
        _settingsSource.MyPile.Index = nSEC      'sel
        ' The first radio delegates pile building to WizardpileNH. Otherwise the pile gets general
        ' type 0 and grout settings from the controls, plate positions are generated for the
        ' selected helical section, and that section's external pipe is set or cleared.
        If HelicalPileRadio1.Checked Then
            WizardpileNH(_settingsSource.MyPile, _pendingItems, CountryLookup.DesignSections(UnitConversions.SelectedLoadCase))
        Else
            _settingsSource.MyPile.GeneralType = 0
            _settingsSource.MyPile.ShaftIsGrouted = SquareGroutedRadio.Checked
            _settingsSource.MyPile.ShaftGroutDiameter = SecondaryTextBox.Text
            _settingsSource.MyPile.ShaftGroutLimitLength = False
            _settingsSource.MyPile.ShaftGrout_Offset = FourthTextBox.Text
            _settingsSource.MyPile.GeneratePlatePositions(_items(nSEC), True)
            'check for external pile
            If PipeSquareGroutedRadio.Checked Then
                _items(nSEC).HasExternalPipe = True
                _items(nSEC).ExternalPipe.Dp = LengthTextBox.Text
                _items(nSEC).ExternalPipe.Tp = DiameterTextBox.Text
                _settingsSource.MyPile.Lexternal = DescriptionTextBox.Text
            Else
                _items(nSEC).HasExternalPipe = False
            End If
        End If

        ' The pile head is placed at Z = 0, and the design section spans from the margin above
        ' down to the same margin below the tip. With margin 2, free length 1 and fixed length 9,
        ' Top is 2 and Bottom is -12.
        _settingsSource.MyPile.Z = 0
        'define the design section from real coordinates
        _profileStore.Top = _profileStore.Right
        _profileStore.Bottom = -_settingsSource.Lfree() - _settingsSource.Lfix() - _profileStore.Right
    End Sub

    Private Sub RB_ANALYSIS_DEPTH_USER_CheckedChanged(sender As Object, e As EventArgs) Handles UserDepthRadio.CheckedChanged
        PipeSettingsPanel.Visible = UserDepthRadio.Checked
    End Sub

    Private Sub RB_ANALYSIS_DEPTH_AUTO_CheckedChanged(sender As Object, e As EventArgs) Handles AutoDepthRadio.CheckedChanged
        PipeDiagramPanel.Visible = AutoDepthRadio.Checked
    End Sub

    Private Sub CHK_ExamineCorrosion_CheckedChanged(sender As Object, e As EventArgs) Handles ExamineCorrosionCheckBox.CheckedChanged
        ShapeOptionsGroup.Visible = ExamineCorrosionCheckBox.Checked
    End Sub

    ''' <summary>
    ''' Moves forward one tab. On tab 2, when _idealSelected is not set: in auto depth mode, both
    ''' loads at zero stop with a message and focus on the compression box. With the second
    ''' pile-type radio, answering OK opens the helical editor and stays on the tab.
    ''' </summary>
    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        Dim nTab As Integer = WizardTabs.SelectedIndex
        If nTab = 2 And Not _idealSelected Then
            'verify diameters
            If AutoDepthRadio.Checked Then
                'auto analysis
                Dim dComp As Double = CDbl(ExaminationTextBox.Text)
                Dim dUplift As Double = CDbl(ExaminationValueTextBox.Text)
                If dComp = 0 And dUplift = 0 Then
                    Dim sMSG = DeepEx.HCCatalog.txt.TXT267
                    MsgBox(sMSG, vbExclamation, UnitConversions.AppTitle & DeepEx.HCCatalog.txt.TXT89)
                    ExaminationTextBox.Focus()
                    Exit Sub
                End If
            End If
            Dim sPrompt = DeepEx.HCCatalog.txt.TXT180
            If HelicalPileRadio2.Checked Then
                Dim iRes = MsgBox(sPrompt, MsgBoxStyle.OkCancel, UnitConversions.AppTitle & DeepEx.HCCatalog.txt.TXT89)
                If iRes = MsgBoxResult.Ok Then
                    LaunchHelicalEdit()
                    Exit Sub
                End If
            End If
        End If
        ' With 4 tabs, pressing on tab 2 moves to tab 3 and shows the final caption, because 3 + 1
        ' = 4. Pressing on tab 3 gives 4, which is not below 4, so GetVals is set and Hide returns
        ' control to the constructor after ShowDialog.
        nTab += 1
        If nTab + 1 = WizardTabs.TabCount Then
            OkButton.Text = DeepEx.HCCatalog.txt.TXT227
        Else
            OkButton.Text = DeepEx.HCCatalog.txt.TXT167
        End If

        If nTab < WizardTabs.TabCount Then
            WizardTabs.SelectedIndex = nTab
        Else
            GetVals = True
            Hide()
        End If
    End Sub

    ''' <summary>
    ''' Steps back one tab, never below tab 0, and restores the forward caption; the form stays
    ''' open.
    ''' </summary>
    Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Dim nxt As Integer = WizardTabs.SelectedIndex
        nxt -= 1

        nxt = Math.Max(nxt, 0)
        OkButton.Text = DeepEx.HCCatalog.txt.TXT226
        WizardTabs.SelectedTab = WizardTabs.TabPages(nxt)
    End Sub

    ''' <summary>
    ''' Opens the soil data editor modally for the selected load case; no wizard list is refreshed
    ''' afterwards.
    ''' </summary>
    Private Sub BTN_EDIT_SOIL_TYPES_Click(sender As Object, e As EventArgs) Handles EditSoilTypesButton.Click
        Dim myFRM As New SoilData(UnitConversions.SelectedLoadCase, 0, False)
        myFRM.ShowDialog()
    End Sub

    Private Sub BTN_BORINGS_Click(sender As Object, e As EventArgs) Handles BoringsButton.Click
        Dim myFRM As New LayerData(1, UnitConversions.SelectedLoadCase, True, True)
        ' The boring list is rebuilt and reset to its first item only when the layer form reports
        ' saved values.
        If myFRM.GetVals Then
            Update_BoringListElegant(CorrosionTypeCombo, CountryLookup.Project3D.Borings)
            CorrosionTypeCombo.SelectedIndex = 0
        End If
    End Sub

    Private Sub BTN_SPT_Click(sender As Object, e As EventArgs) Handles SptButton.Click
        Dim myFRM As New FRM_SPT(0, 0)
        If myFRM.GetValues Then
            Update_SPTListElegant(CmbSpts, CountryLookup.Project3D.SptRecords)
        End If
    End Sub

    ''' <summary>
    ''' The loop starts at 1, so boring 0 is never listed, and combo index k corresponds to boring k
    ''' + 1. Each entry is prefixed with its boring index. Selecting index 0 afterwards needs at
    ''' least two borings.
    ''' </summary>
    Private Sub Update_BoringListElegant(ByRef a As Elegant.Ui.ComboBox, ByRef b As List(Of BoringHelpers.Boring))
        a.Items.Clear()
        For i = 1 To b.Count - 1
            Dim sName As String = i & DeepEx.HCCatalog.txt.TXT16 & b(i).Name
            a.Items.Add(sName)
        Next
    End Sub

    ''' <summary>
    ''' A fixed first entry precedes the records, so combo index k above 0 maps to record k - 1. A
    ''' Nothing list leaves only that entry, which lets index 0 always be selected.
    ''' </summary>
    Private Sub Update_SPTListElegant(ByRef a As Elegant.Ui.ComboBox, ByRef b As List(Of SptAnalysis.BoringRecord))
        a.Items.Clear()
        a.Items.Add(DeepEx.HCCatalog.txt.TXT17)
        If b IsNot Nothing Then
            For i = 0 To b.Count - 1
                Dim sName As String = b(i).Name
                a.Items.Add(sName)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same layout as the SPT list: a fixed first entry, then one entry per DCP record, with record
    ''' k at combo index k + 1.
    ''' </summary>
    Private Sub Update_DCP_ListElegant(ByRef a As Elegant.Ui.ComboBox, ByRef b As List(Of MOD_DCP.DCP_Record))
        a.Items.Clear()
        a.Items.Add("No Dynamic Cone Penetration (DCP)")
        If b IsNot Nothing Then
            For i = 0 To b.Count - 1
                Dim sName As String = b(i).Name
                a.Items.Add(sName)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Opens the same helical editor that the OK prompt on tab 2 launches.
    ''' </summary>
    Private Sub BSEC_Click(sender As Object, e As EventArgs) Handles SectionButton.Click
        LaunchHelicalEdit()
    End Sub

    ' The shaft codes for which the square shaft option is shown: the two square codes of
    ' Helical_Anchor.SectionType that the square shaft and pipe buttons set and clear.
    Private Enum SteelSectionTypes
        Pipe_Single_Helix = MOD_Helical.Helical_Anchor.SectionType_SS
        Pipe_Single_Helix_Tapered = MOD_Helical.Helical_Anchor.SectionType_HollowSquare
    End Enum

End Class
