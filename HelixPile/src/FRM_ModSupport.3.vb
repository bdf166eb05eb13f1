Partial Public Class FRM_ModSupport
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' SP is late-bound and is edited directly. A negative nSectionCur1 means no design section is
    ''' involved: section-dependent steps are skipped and fixed default limits are used.
    ''' </summary>
    Public Sub New(ByRef SP As Object, MyStage As Integer, ByRef nSectionCur1 As Integer, ByRef ValuesAreChangedB As Boolean, OptEnableElev As Boolean, xMin As Double, xMax As Double, OptConsiderXlimits As Boolean, OptAllowAngleChangeSlabs As Boolean, ConnectionDescribe As String)
        Elegant.Ui.RibbonLicenser.LicenseKey = "YOUR-LICENSE-KEY"
        InitializeComponent()
        InitFormLocale()

        _stage = MyStage
        _sectionIndex = nSectionCur1
        ' The index is resolved to the parent design section only when it is 0 or greater. A
        ' negative index is passed through unchanged.
        If nSectionCur1 >= 0 Then _sectionIndex = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, _sectionIndex)
        ' Unit captions come from the project's GeneralInfo rather than from a section's
        ' ProjectInfo.
        UpdateMyUnits(CountryLookup.Project3D.GeneralInfo)
        _currentSettings = SP
        ' When UnitConversions.StageCount is 1, several captions are replaced with fixed English
        ' text. The same check recurs further down for the buttons, menu items and checkbox text.
        If UnitConversions.StageCount = 1 Then
            DepthNumericUpDown.LabelText = "Structure ID"
            Me.ChangeTypeComboBox.Items(0) = "Temporary"
            Me.ChangeTypeComboBox.Items(1) = "Permanent"
            Me.FirstOptionCheckBox.Text = "Apply to Selected set"
        End If
        Me.Text = Me.Text & " stage:" & CStr(MyStage)

        If _sectionIndex >= 0 Then
            If CountryLookup.Project3D.DesignSections(_sectionIndex).UseSprings = False Then
                DetailLabel06.Visible = False
            End If

        End If
        ' Same filling as the other constructor: combo index k shows LookupStrings(k + 2).
        PileTypeCombo.Items.Clear()

        For i As Integer = 2 To BuildingCodeTables.LookupStrings.GetUpperBound(0)
            PileTypeCombo.Items.Add(BuildingCodeTables.LookupStrings(i))
        Next

        Me.RfixTextBox.Visible = True
        Me.BottomLabel.Visible = True
        Me.RfixLabel.Visible = True
        Me.SpringPanel.Visible = True
        Me.ElementPanel.Visible = True
        Me.AdjustStiffnessCheck.Visible = True

        If _sectionIndex >= 0 Then
            UpdateSharedSupList(CountryLookup.Project3D.DesignSections(_sectionIndex).Supports2, Me.ExtraComboBox)
        End If
        ' The wall index caption is hidden, because this path does no wall lookup or clamping.
        Me.IndexLabel.Visible = False

        _matIndex = _currentSettings.MatIndex
        _matType = _currentSettings.MatType

        ' With a section, the vertical limits come from its ProjectInfo. Without one they fall
        ' back to 5 and -10.
        If _sectionIndex >= 0 Then
            _topLimit = CountryLookup.Project3D.DesignSections(_sectionIndex).ProjectInfo.Top
            _bottomLimit = CountryLookup.Project3D.DesignSections(_sectionIndex).ProjectInfo.Bottom
        Else
            _topLimit = 5
            _bottomLimit = -10
        End If


        Me.ChangeTypeCheckBox.Visible = False

        ' The horizontal limits and the flag for using them are stored for later use by the form.
        _considerXlimits = OptConsiderXlimits
        _xMin = xMin
        _xMax = xMax
        Try
            Me.CorrelationPicker.YAxisTitle = Me.CorrelationPicker.YAxisTitle & " (" & CountryLookup.Project3D.GeneralInfo.Material & ")"
            Me.CorrelationPicker.XAxisTitle = Me.CorrelationPicker.XAxisTitle & " (" & CountryLookup.Project3D.GeneralInfo.Packaging & ")"

            Me.CorrelationPicker.showPanel(False)
            Me.ModGrid.Enabled = False


            If _sectionIndex >= 0 Then

                ' The picker is enabled only for a calculated stage in a calculated section, and
                ' only when SP.Type matches the value returned by BinaryResources.GetInt(2). It is
                ' disabled when there is no section or when anything throws.
                If SP.Type = BinaryResources.GetInt(2) And CountryLookup.Project3D.DesignSections(_sectionIndex).Stages(MyStage).IsCalculated _
                    And CountryLookup.Project3D.DesignSections(_sectionIndex).IsCalculated Then

                    Me.CorrelationPicker.Visible = True
                    Me.CorrelationPicker.Enabled = True
                    Me.DetailLabel07.Visible = False
                    ' All of SP's members are late-bound here. A missing member raises an
                    ' exception, which the surrounding Try ignores.
                    UpdateMomentEnv(CountryLookup.Project3D.Slabs(SP.SlabIndex), SP.SlabIndex, SP.LiveLoads, SP.PY, SP.GammaInert, SP.FSP_CLS(MyStage))
                Else
                    Me.DetailLabel07.Visible = True
                    Me.CorrelationPicker.Enabled = False

                End If

            Else
                Me.DetailLabel07.Visible = True
                Me.CorrelationPicker.Enabled = False

            End If
        Catch ex As Exception
        End Try

        ' The controls are loaded from SP first, then the type-dependent disabling is applied, as
        ' in the other constructor.
        UpdateSupportForm(_currentSettings, MyStage)
        UpdateResults(_currentSettings, MyStage)
        _modeIndex = _currentSettings.Index

        Call DisableNotApplicableItemsForTwoWalls(_currentSettings.Type, _currentSettings)
        _matIndex = _currentSettings.MatIndex
        _matType = _currentSettings.MatType
        If UnitConversions.StageCount = 1 Then
            Me.ConfirmButton.Text = "Structural "
            Me.CloseButton.Text = "Geotechnical"

            Me.PrimaryMenuItem.Text = "Fixed length"
            Me.Right0DegAltMenuItem.Text = "Free length"
        End If
        ' ConcreteCodeLabel is shown only when all three hold: the support type matches, a section
        ' exists, and its ConcCodeIndex is above 1.
        If _currentSettings.Type = BinaryResources.GetInt(2) Then
            If _sectionIndex >= 0 Then
                If CountryLookup.Project3D.DesignSections(_sectionIndex).ConcCodeIndex > 1 Then
                    Me.ConcreteCodeLabel.Visible = True
                End If
            End If
        End If

        ' Checking and then unchecking fires CheckedChanged twice, leaving the box unchecked. The
        ' box is already hidden on this path.
        Me.ChangeTypeCheckBox.Checked = True
        Me.ChangeTypeCheckBox.Checked = False
        If UnitConversions.StageCount = 1 Then
            Me.ChangeTypeCheckBox.Text = "Wizard"
        End If
        Me.RtWallBox.Enabled = True

        ' Elevation editing follows OptEnableElev. The angle group and text box are enabled only
        ' on request, and they are never disabled here.
        Me.ZTextBox.Enabled = OptEnableElev
        If OptAllowAngleChangeSlabs = True Then
            Me.SecondOffsetGroup.Enabled = True
            Me.AngleTextBox.Enabled = True
        End If
        ' A non-empty ConnectionDescribe replaces DetailLabel06's text and shows it, even if the
        ' section does not use springs.
        If ConnectionDescribe <> "" Then
            DetailLabel06.Visible = True
            DetailLabel06.Text = ConnectionDescribe
        End If
        _isDirty = True
        ' Any negative section number is normalised to -1, so -3 and -1 are treated the same while
        ' the dialog runs.
        If nSectionCur1 < 0 Then
            _sectionIndex = -1
        End If

        ' Execution blocks here until the dialog closes. The edits apply only if GetValues is
        ' True.
        Me.ShowDialog()

        ValuesAreChangedB = False

        If GetValues = True Then
            ValuesAreChangedB = True


            ' GetSupport writes the control values for this stage into SP itself.
            GetSupport(SP, MyStage)
            If OptAllowAngleChangeSlabs = True Then
                ' When angle changes are allowed, the raw text of AngleTextBox is also stored in
                ' ConcreteConnection.
                SP.ConcreteConnection = Me.AngleTextBox.Text
            End If


            ' The steep-support adjustment runs only when SP uses material stiffness and a section
            ' was given. Link checking likewise needs a section.
            If SP.UseMaterialStiff Then
                If nSectionCur1 >= 0 Then CountryLookup.Project3D.DesignSections(_sectionIndex).AdjustForSteepSupportWithAsk()
            End If
            If nSectionCur1 >= 0 Then SummaryTableBuilder.ExamineAllLinks(_sectionIndex, CountryLookup.Project3D.DesignSections)
        End If

        ' As in the other constructor, the form is disposed before the constructor returns.
        MyBase.Dispose()

    End Sub

    ''' <summary>
    ''' changes units and labels on this form
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateMyUnits(ByVal a As ProjectInfoHelper.ProjectInfo2)
        ' The Packaging field is used as the force unit caption for the group of labels further
        ' down.
        Dim myDimForce As String = a.Packaging

        Me.HeaderLabel03.Text = a.Material & "/" & a.Finish

        ' HeaderLabel06 combines Material with a decoded suffix.
        Me.HeaderLabel06.Text = a.Material & TextDecoder.Decode("", 63142)
        Me.PrestressLabel.Text = a.Grade

        Me.FieldLabel46.Text = a.Pigment
        Me.FieldLabel43.Text = a.Pigment
        Me.DetailLabel51.Text = a.Grade

        ' All of these labels show the Material unit.
        Me.FieldLabel42.Text = a.Material
        Me.FieldLabel36.Text = a.Material
        Me.FieldLabel30.Text = a.Material
        Me.FieldLabel24.Text = a.Material
        Me.FieldLabel21.Text = a.Material
        Me.FieldLabel27.Text = a.Material
        Me.FieldLabel16.Text = a.Material
        Me.TypeLabel.Text = a.Material
        Me.FieldLabel49.Text = a.Material
        Me.HeaderLabel01.Text = a.Material
        Me.ElplLabel.Text = a.Material
        Me.DetailLabel40.Text = a.Material
        Me.DetailLabel38.Text = a.Material
        Me.DetailLabel43.Text = a.Material
        Me.DetailLabel34.Text = a.Material
        Me.DetailLabel32.Text = a.Material
        Me.DetailLabel28.Text = a.Material
        Me.HeelBlockInfoLabel.Text = a.Material
        Me.StiffnessValueLabel.Text = a.Material
        Me.StiffnessLabel.Text = a.Material


        Me.FieldLabel37.Text = myDimForce
        Me.FieldLabel15.Text = myDimForce
        Me.FieldLabel10.Text = myDimForce
        Me.FieldLabel09.Text = myDimForce
        Me.FieldLabel04.Text = myDimForce
        Me.DetailLabel12.Text = myDimForce
        Me.DetailLabel16.Text = myDimForce
        Me.DetailLabel22.Text = myDimForce
        Me.DetailLabel20.Text = myDimForce
        Me.DetailLabel25.Text = myDimForce
        Me.DetailLabel46.Text = myDimForce

        ' These labels show the Panel unit.
        Me.StatusLabel02.Text = a.Panel
        Me.StatusLabel01.Text = a.Panel
        Me.DetailLabel03.Text = a.Panel
        Me.DetailLabel02.Text = a.Panel
        Me.DetailLabel01.Text = a.Panel
        Me.DetailLabel05.Text = a.Panel
        Me.DetailLabel04.Text = a.Panel
        Me.PileOptionLabel.Text = a.Panel


        ' When UnitSystem is above 1, AdjustLabel is set to a percent sign. Otherwise it keeps its
        ' designer text.
        If a.UnitSystem > 1 Then
            Me.AdjustLabel.Text = "%"
        End If
        Me.FooterLabel.Text = a.Finish
        ' StrengthLabel shows the text "True" or "False". It is "True" exactly when Finish equals
        ' Material, because HeaderLabel03 was built as Material & "/" & Finish.
        Me.StrengthLabel.Text = CStr(CBool(Me.HeaderLabel03.Text = a.Material & "/" & a.Material))


        Me.NoteHintLabel.Text = a.Material
    End Sub

    ''' <summary>
    ''' Loads support a into the controls. Here b is the stage, and it is used to index every
    ''' per-stage array on the support, such as IsActive, LiveLoads, Prestress and AutoLength.
    ''' </summary>
    Private Sub UpdateSupportForm(ByVal a As SoilReinforcement.Support, ByVal b As Integer)

        Me.ActiveCheckBox.Checked = a.IsActive(b)

        Me.IsHelicalCheckBox.Visible = CodeTables.IsPileCheckEnabled
        Me.IsHelicalCheckBox.Enabled = CodeTables.IsPileCheckEnabled
        Me.PileCheckBox.Checked = a.ReleaseSlabVerticalEnds
        Me.PileOptionCheckBox.Checked = a.ReleaseEndReaction

        Me.IsHelicalCheckBox.Checked = a.IsHelicalAnchor
        Me.PinCheckBox.Checked = a.AllowTension
        Me.SlaveCheckBox.Checked = a.IsSlave
        Me.TreatAsBaseSlabCheck.Checked = a.TreatSlabAsPlug(b)

        Me.NonLinearCheckBox.Checked = a.UseElastoPlastic
        Me.SectionTypeCombo.SelectedIndex = a.StrutSectionType
        Me.ModeSelector.SelectedIndex = a.Type
        Me.AdjustNoteTextBox.Text = CStr(a.BetaTemp)
        Me.AdjustStiffnessCheck.Checked = a.AdjustStiffness

        Me.FooterTextBox.Text = CStr(a.MinEccentricity)
        Me.SuffixTextBox.Text = CStr(a.MinEccentricityY)

        Dim Usespg As Boolean
        Dim UseStdgeompg As Boolean
        Dim ShowPlug As Boolean
        Dim idx As Integer

        ' The support type decides which stiffness inputs and index controls are usable. Types 0
        ' to 3 and 7 turn on the element panel. Type 6 leaves KeyInputOne and NonLinearCheckBox in
        ' their previous state.
        Select Case a.Type
            Case 0
                KeyInputOne.Enabled = False
                Me.NonLinearCheckBox.Enabled = False
                Me.IndexComboBox.SelectedIndex = a.Index

                ' The spring panel can only be shown for type 0 with no end wall (WallIndexEnd <
                ' 0), and only when the section uses springs or FE. For every other type Usespg
                ' stays False.
                If a.WallIndexEnd < 0 Then
                    Usespg = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).UseSprings
                    If CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).UseFE() Then Usespg = True
                End If
                UseStdgeompg = True


            Case 1
                KeyInputOne.Enabled = False
                Me.NonLinearCheckBox.Enabled = False
                Me.IndexComboBox.SelectedIndex = a.Index
                UseStdgeompg = True
                Me.SectionTypeCombo.Visible = True

            Case 2
                KeyInputOne.Enabled = False
                Me.NonLinearCheckBox.Enabled = False
                Me.IndexComboBox.SelectedIndex = a.Index
                UseStdgeompg = True
                Me.SectionTypeCombo.Visible = True
            Case 3
                KeyInputOne.Enabled = False
                Me.NonLinearCheckBox.Enabled = False
                Me.IndexComboBox.SelectedIndex = a.Index
                UseStdgeompg = True
                ShowPlug = True

            Case 4
                KeyInputOne.Enabled = False
                Me.NonLinearCheckBox.Enabled = False
            Case 5
                KeyInputOne.Enabled = True
                Me.NonLinearCheckBox.Enabled = True
                ' If a.Index is outside the combo's items, the selection is cleared to -1 instead
                ' of failing.
                Try

                    Me.IndexComboBox.SelectedIndex = a.Index

                Catch
                    Me.IndexComboBox.SelectedIndex = -1
                End Try
                Me.SectionGroup08.Visible = True
            Case 6
                Me.IndexComboBox.SelectedIndex = a.Index
                ' Position is shifted by one, so a Position of -1 selects entry 0 and a Position
                ' of 2 selects entry 3.
                Me.SecondaryPyComboBox.SelectedIndex = a.Position + 1
                Me.ActionButton.Visible = True
            Case 7
                KeyInputOne.Enabled = False
                Me.NonLinearCheckBox.Enabled = False
                Me.IndexComboBox.SelectedIndex = a.Index
                UseStdgeompg = True
                Me.SectionTypeCombo.Visible = False
        End Select
        ' A section with neither springs nor FE hides both panels, whatever the type chose above.
        If CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).UseSprings = False And CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).UseFE() = False Then
            Usespg = False
            UseStdgeompg = False
        End If

        Me.ElementPanel.Visible = UseStdgeompg
        Me.SpringPanel.Visible = Usespg

        Me.MiddleTextBox.Text = CStr(a.StiffAdjustPercent)
        Me.KeyInputTwo.Text = CStr(a.kROT)
        Me.KeyInputOne.Text = CStr(a.TranslationalStiffness)

        Me.KUnitTextBox.Text = CStr(a.FSP_MAX)
        Me.ElplTextBox.Text = CStr(a.FSP_MIN)



        ' The plug checkbox is visible only for type 3, because ShowPlug is set nowhere else.
        Me.TreatAsBaseSlabCheck.Visible = ShowPlug

        ' This reads _currentSettings rather than a. In both constructors these hold the same
        ' support at this point.
        Me.ElplUseMaterialCheckBox.Checked = _currentSettings.UseMaterialStiff

        Me.KTextBox.Text = CStr(a.ELPL_stiff)

        Me.MatTypeComboBox.SelectedIndex = a.MatType
        Me.ElplMatIndexComboBox.SelectedIndex = a.MatIndex

        ' ChangeTypeComboBox entry 1 stands for permanent and entry 0 for temporary.
        If a.IsPermanent Then
            Me.ChangeTypeComboBox.SelectedIndex = 1
        Else
            Me.ChangeTypeComboBox.SelectedIndex = 0
        End If
        Me.LfixTextBox.Text = CStr(a.Lfix)
        Me.LeftOffsetTextBox.Text = CStr(a.Lfree)

        Me.RfixTextBox.Text = CStr(a.Rfix)
        Me.RtWallBox.Text = CStr(a.BaseOffset)
        Me.ZTextBox.Text = CStr(a.Elevation)
        Me.AngleTextBox.Text = CStr(a.Angle)
        Me.ValueTextBox.Text = CStr(a.AnglePlane)
        Me.STextBox.Text = CStr(a.Spacing)

        Me.FixedCheckBox.Checked = a.AutoLength(b)
        ' If LiveLoads is too short for stage b, it is resized to Nstages with its contents kept,
        ' and the box shows 0.
        Try
            Me.PrestressTextBox.Text = CStr(a.LiveLoads(b))
        Catch ex As Exception
            ReDim Preserve a.LiveLoads(CountryLookup.Project3D.DesignSections(_sectionIndex).Nstages)


            Me.PrestressTextBox.Text = "0"
        End Try


        Me.AdjustPrestressCheckBox.Checked = a.IsPrestressed(b)
        Me.PrestressTextBox2.Text = CStr(a.Prestress(b))
        ' The stage range is 1 to Nstages when a section exists. Without a section it is 0 to the
        ' upper bound of IsActive.
        If _sectionIndex >= 0 Then
            If CountryLookup.Project3D.DesignSections(_sectionIndex).Nstages >= 1 Then
                Me.MinStageBox.Text = CStr(1)
                Me.MaxStageBox.Text = CStr(CountryLookup.Project3D.DesignSections(_sectionIndex).Nstages)
            End If
        Else
            Me.MinStageBox.Text = CStr(0)
            Me.MaxStageBox.Text = CStr(_currentSettings.IsActive.GetUpperBound(0))
        End If

        ' The prestress flag controls whether PrestressTextBox2 is enabled. The two IsActive
        ' checks that follow then decide ActiveGroupBox: it ends up enabled when IsActive(b) is
        ' True and disabled otherwise.
        If a.IsPrestressed(b) = True Then
            Me.PrestressTextBox2.Enabled = True
            Me.ActiveGroupBox.Enabled = True
        Else
            Me.PrestressTextBox2.Enabled = False
            Me.ActiveGroupBox.Enabled = False
        End If
        If a.IsActive(b) = False Then
            Me.ActiveGroupBox.Enabled = False
            Me.ActiveGroupBox.Enabled = False
        End If

        If a.IsActive(b) = True Then
            Me.ActiveGroupBox.Enabled = True
            Me.ActiveGroupBox.Enabled = True
        End If


        ' The unbraced length boxes are editable only with a custom unbraced length. ForceCheckBox
        ' is only ever set to checked here, never cleared.
        If a.UseCustomUnbraced = True Then
            Me.ForceCheckBox.Checked = True
            Me.LuHTextBox.Enabled = True
            Me.LuVTextBox.Enabled = True
        Else
            Me.LuHTextBox.Enabled = False
            Me.LuVTextBox.Enabled = False
        End If


        Me.LuHTextBox.Text = CStr(a.LuH)
        Me.LuVTextBox.Text = CStr(a.LuV)



        ' Position and force controls are enabled for types 1 to 3 and disabled for 0, 4, 5 and 7.
        ' Type 6 keeps their earlier state.
        Select Case a.Type
            Case 0
                Me.PositionGroupBox.Enabled = False
                Me.ForceCheckBox.Enabled = False
            Case 1
                Me.PositionGroupBox.Enabled = True
                Me.ForceCheckBox.Enabled = True
            Case 2
                Me.PositionGroupBox.Enabled = True
                Me.ForceCheckBox.Enabled = True
            Case 3
                Me.PositionGroupBox.Enabled = True
                Me.ForceCheckBox.Enabled = True
            Case 4
                Me.PositionGroupBox.Enabled = False
                Me.ForceCheckBox.Enabled = False
            Case 5
                Me.PositionGroupBox.Enabled = False
                Me.ForceCheckBox.Enabled = False
            Case 7
                Me.PositionGroupBox.Enabled = False
                Me.ForceCheckBox.Enabled = False
        End Select
        ' If either per-stage thermal array is too short for b, the remaining boxes keep their
        ' previous text.
        Try
            Me.NameTextBox.Text = CStr(a.ThermalE(b))
            Me.AdjustTextBox.Text = CStr(a.Temperature(b))
        Catch ex As Exception

        End Try
        ' This is the counterpart of the write-back of DepthNumericUpDown to MomentEffective. A
        ' value outside the control's Minimum and Maximum throws here, and nothing in this method
        ' catches it.
        Me.DepthNumericUpDown.Value = CDec(_currentSettings.MomentEffective)

        ' An invalid heel-block index unchecks the connection and disables both heel-block
        ' controls.
        Try
            Me.ConnectToHeelBlockCheckBox.Checked = a.IsConnectedToHeelBlock
            Me.HeelBlockComboBox.SelectedIndex = a.HeelBlockConnectionIndex
        Catch ex As Exception
            Me.ConnectToHeelBlockCheckBox.Checked = False
            Me.ConnectToHeelBlockCheckBox.Enabled = False
            Me.HeelBlockComboBox.Enabled = False
        End Try
        Me.SecondaryPyCheck.Checked = a.IncludeSecondaryPY
        ' A type 0 support with no end wall that is connected to a heel block with an index of 0
        ' or more shows DetailPanel. It also hides the fixed-length input and its labels.
        If a.Type = 0 Then
            If a.WallIndexEnd < 0 AndAlso (a.IsConnectedToHeelBlock And (a.HeelBlockConnectionIndex < 0) = False) Then
                DetailPanel.Visible = True
                Me.LfixTextBox.Visible = False
                Me.LfreeLabel.Visible = False
                Me.DetailLabel02.Visible = False

            End If
        End If

        Me.StiffnessNoteTextBox.Text = CStr(a.PaccidentY(b))
        Me.StiffnessTextBox.Text = CStr(a.PaccidentH(b))
        Me.ShareLoadCheck.Checked = a.ShareReactionload
        ' SharedSupportIndex is shifted by one, so -1 selects entry 0. If the index is out of
        ' range, entry 0 is selected, but only when a section exists.
        Try
            Me.ExtraComboBox.SelectedIndex = a.SharedSupportIndex + 1
        Catch ex As Exception
            If _sectionIndex >= 0 Then Me.ExtraComboBox.SelectedIndex = 0
        End Try

        Me.SectionTypeCombo.SelectedIndex = a.StrutSectionType
        Me.BaseReactionCombo.SelectedIndex = a.BaseSpringMethod
        Me.NameTextBox2.Text = CStr(a.BaseSubgradeReaction)

        ' PileInstallMethod values 0 and 1 both select combo index 0, while 3 selects index 2.
        ' Because the list starts at entry 2, index 2 shows LookupStrings(4).
        With a.Footing.Element.MyPile
            idx = .PileInstallMethod
            idx = Math.Max(idx, 1)
            Me.PileTypeCombo.SelectedIndex = idx - 1
            Me.ReactionTypeCombo.SelectedIndex = .PrecastTypeDriven
            Me.ReactionCheckBox.Checked = .PileTipIsPlugged()
        End With
        ' AnchorLimit is written through UnitConversions.WriteTextBox rather than a plain CStr,
        ' unlike the neighbouring fields.
        UnitConversions.WriteTextBox(a.AnchorLimit, Me.PileTextBox, -8D, False)
        Me.StrengthNoteTextBox.Text = CStr(a.MSE_ConnectionPercent)
        Me.StrengthTextBox.Text = CStr(a.MSE_ConnectionStrengthUser)
        Me.ConnectStrengthTypeCombo.SelectedIndex = a.MSE_ConnectionStrengthType

    End Sub

End Class
