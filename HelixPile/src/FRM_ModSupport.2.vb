Partial Public Class FRM_ModSupport
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer



    Public Sub New(ByRef MyCurrentSP As Integer, ByVal MyStage As Integer, ByVal nSectionCur1 As Integer, ByRef ValuesAreChangedB As Boolean)

        ' This call is required by the designer.
        Elegant.Ui.RibbonLicenser.LicenseKey = Elegant.Ui.RibbonLicenser.LicenseKey
        InitializeComponent()
        ' InitFormLocale runs right after InitializeComponent, so the designer's controls exist
        ' before it touches them.
        InitFormLocale()
        ' Add any initialization after the InitializeComponent() call.
        _stage = MyStage
        _sectionIndex = nSectionCur1

        ' The index is replaced by its parent design section. From here on, every lookup of
        ' supports, walls and anchors reads from that parent.
        _sectionIndex = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, _sectionIndex)
        UpdateMyUnits(CountryLookup.Project3D.DesignSections(_sectionIndex).ProjectInfo)
        ' _currentSettings is the support at position MyCurrentSP in the parent section.
        ' MyCurrentSP is also kept in _supportIndex, and the same position is written back after
        ' the dialog closes.
        _currentSettings = CountryLookup.Project3D.DesignSections(_sectionIndex).Supports2(MyCurrentSP)
        _supportIndex = MyCurrentSP
        If ModMain.LangNumber = 1 Then
            DepthNumericUpDown.LabelText = GR(57961)
            ChangeTypeComboBox.Items(0) = GR(57955)
            ChangeTypeComboBox.Items(1) = GR(57956)
            FirstOptionCheckBox.Text = GR(57824)
        End If
        Me.Text = Me.Text & GR(51578) & CStr(MyStage)
        If Not CountryLookup.Project3D.DesignSections(_sectionIndex).UseSprings Then DetailLabel06.Visible = False
        RfixTextBox.Visible = True : BottomLabel.Visible = True : RfixLabel.Visible = True
        SpringPanel.Visible = True
        ProjectInfoLabel.Text = MOD_3D_Project.Project3D.GeneralInfo.SectionsUnit & ": " & MOD_3D_Project.Project3D.GeneralInfo.MominalTopSectionNumber & GR(57695)
        Dim myHelixIndex As Integer
        PileTypeCombo.Items.Clear()
        ' The combo is filled starting at entry 2 of LookupStrings. Combo index k therefore shows
        ' LookupStrings(k + 2), which matters wherever PileTypeCombo.SelectedIndex is set or read.
        For myHelixIndex = 2 To LookupStrings.GetUpperBound(0)
            PileTypeCombo.Items.Add(LookupStrings(myHelixIndex))
        Next
        'Shared walls 

        ElementPanel.Visible = True : AdjustStiffnessCheck.Visible = True
        ' Fills ExtraComboBox from the section's whole support list. The support's
        ' SharedSupportIndex is later mapped onto this list.
        UpdateSharedSupList(CountryLookup.Project3D.DesignSections(_sectionIndex).Supports2, ExtraComboBox)

        ' The caption uses the stored wall indices before the clamping below. A WallIndex of -1 is
        ' therefore shown as -1, even though 0 or 1 is used afterwards.
        IndexLabel.Text = IndexLabel.Text & GR(57836) & _currentSettings.WallIndex & GR(60331) & _currentSettings.WallIndexEnd
        ' WallIndex is capped at GetNumberOfWalls(), so the Walls(...) lookups that follow stay
        ' within the section's wall count.
        If _currentSettings.WallIndex > CountryLookup.Project3D.DesignSections(_sectionIndex).GetNumberOfWalls() Then
            _currentSettings.WallIndex = CountryLookup.Project3D.DesignSections(_sectionIndex).GetNumberOfWalls()
        End If
        ' A negative WallIndex defaults to wall 0. It becomes wall 1 only when a right wall is
        ' used and BaseOffset lies within that wall's span. For example, with X = 10 and WallWidth
        ' = 0.5, a BaseOffset of 10.3 selects wall 1 and a BaseOffset of 11 stays on wall 0.
        If _currentSettings.WallIndex < 0 Then
            _currentSettings.WallIndex = 0
            If CountryLookup.Project3D.DesignSections(_sectionIndex).UseRightWall AndAlso (_currentSettings.BaseOffset >= CountryLookup.Project3D.DesignSections(_sectionIndex).Walls(1).MyWall.X) = True And (_currentSettings.BaseOffset <= CountryLookup.Project3D.DesignSections(_sectionIndex).Walls(1).MyWall.X + CountryLookup.Project3D.DesignSections(_sectionIndex).Walls(1).MyWall.WallWidth()) = True Then
                _currentSettings.WallIndex = 1
            End If
        End If
        _matIndex = _currentSettings.MatIndex
        _matType = _currentSettings.MatType
        ' The vertical limits start from the chosen wall. If Top = 0 and L = 12, the range is 0
        ' down to -12.
        _topLimit = CountryLookup.Project3D.DesignSections(_sectionIndex).Walls(_currentSettings.WallIndex).MyWall.Top
        _bottomLimit = _topLimit - CountryLookup.Project3D.DesignSections(_sectionIndex).Walls(_currentSettings.WallIndex).MyWall.L
        Try
            ' When anchors exist, the limits are widened by the wall element's top and bottom for
            ' this stage as reported by the first anchor. Any exception leaves the wall-only
            ' limits unchanged.
            If CountryLookup.Project3D.DesignSections(_sectionIndex).Anchors.Count = 0 Then
            Else
                _topLimit = System.Math.Max(_topLimit, CountryLookup.Project3D.DesignSections(_sectionIndex).Anchors(0).WallElementTopCurrentStage(MyStage, CountryLookup.Project3D.DesignSections(_sectionIndex).Walls(_currentSettings.WallIndex), CountryLookup.Project3D.DesignSections(_sectionIndex).Anchors, _currentSettings.WallIndex))
                _bottomLimit = System.Math.Min(_bottomLimit, CountryLookup.Project3D.DesignSections(_sectionIndex).Anchors(0).WallElementBottomCurrentStage(MyStage, CountryLookup.Project3D.DesignSections(_sectionIndex).Walls(_currentSettings.WallIndex), CountryLookup.Project3D.DesignSections(_sectionIndex).Anchors, _currentSettings.WallIndex))
            End If


        Catch ex As Exception

        End Try
        Try

            CorrelationPicker.YAxisTitle = CorrelationPicker.YAxisTitle & " (" & MOD_3D_Project.Project3D.GeneralInfo.SectionsUnit & GR(57862)
            CorrelationPicker.XAxisTitle = CorrelationPicker.XAxisTitle & " (" & MOD_3D_Project.Project3D.GeneralInfo.HorizontalUnit & GR(57862)
            CorrelationPicker.showPanel(False)

            ModGrid.Enabled = False
            ' The correlation picker is enabled only for support type 3, and only when both this
            ' stage and the whole section are calculated. In every other case the picker is
            ' disabled and DetailLabel07 is shown. An exception while filling the picker is
            ' ignored.
            If CountryLookup.Project3D.DesignSections(_sectionIndex).Supports2(MyCurrentSP).Type = 3 And CountryLookup.Project3D.DesignSections(_sectionIndex).Stages(MyStage).IsCalculated And CountryLookup.Project3D.DesignSections(_sectionIndex).IsCalculated Then
                CorrelationPicker.Visible = True
                CorrelationPicker.Enabled = True
                DetailLabel07.Visible = False
                UpdateMomentEnv(CountryLookup.Project3D.Slabs(CountryLookup.Project3D.DesignSections(_sectionIndex).Supports2(MyCurrentSP).Index), CountryLookup.Project3D.DesignSections(_sectionIndex).Supports2(MyCurrentSP).Index,
                                CountryLookup.Project3D.DesignSections(_sectionIndex).Supports2(MyCurrentSP).AxialForces, CountryLookup.Project3D.DesignSections(_sectionIndex).Supports2(MyCurrentSP).MomentsPrimary, CountryLookup.Project3D.DesignSections(_sectionIndex).Supports2(MyCurrentSP).Spacing, CountryLookup.Project3D.DesignSections(_sectionIndex).Supports2(MyCurrentSP).FS_ULT(MyStage))
            Else
                DetailLabel07.Visible = True
                CorrelationPicker.Enabled = False
            End If
        Catch ex As Exception

        End Try

        UpdateHeelBlocks(CountryLookup.Project3D.DesignSections(_sectionIndex))


        ' The support's values are loaded into the controls before the type-dependent disabling.
        ' The call order matters because DisableNotApplicableItemsForTwoWalls acts on controls the
        ' load has just set.
        UpdateSupportForm(_currentSettings, MyStage)
        UpdateResults(CountryLookup.Project3D.DesignSections(nSectionCur1).Supports2(MyCurrentSP), MyStage)

        ' _modeIndex keeps the support's Index as it was when the dialog opened.
        _modeIndex = _currentSettings.Index
        DisableNotApplicableItemsForTwoWalls(_currentSettings.Type, _currentSettings)
        _matIndex = _currentSettings.MatIndex : _matType = _currentSettings.MatType

        If ModMain.LangNumber = 1 Then
            ConfirmButton.Text = GR(59999)
            CloseButton.Text = GR(60940)
            PrimaryMenuItem.Text = GR(63407)
            Right0DegAltMenuItem.Text = GR(60027)
        End If

        If CountryLookup.Project3D.DesignSections(_sectionIndex).Walls(_currentSettings.WallIndex).MyWall.UseRT_Wall Then
            RtWallBox.Enabled = True
        End If
        If _currentSettings.Type = 3 AndAlso CountryLookup.Project3D.DesignSections(_sectionIndex).ConcCodeIndex > 1 Then ConcreteCodeLabel.Visible = True
        ' Checking and then unchecking fires CheckedChanged twice whatever the starting state.
        ' This runs any handler on it and leaves the box unchecked.
        ChangeTypeCheckBox.Checked = True
        ChangeTypeCheckBox.Checked = False
        If ModMain.LangNumber = 1 Then
            ChangeTypeCheckBox.Text = GR(60210)
        End If
        ' ShowDialog blocks until the user closes the form. Everything below runs afterwards, and
        ' the support is written back only when GetValues is True.
        ShowDialog()
        ValuesAreChangedB = False

        If GetValues = True Then
            ValuesAreChangedB = True
            ' GetSupport copies the control values for this stage into the support at MyCurrentSP.
            ' Its lengths are then rechecked against the section's other supports and wall 0's
            ' stages.
            GetSupport(CountryLookup.Project3D.DesignSections(_sectionIndex).Supports2(MyCurrentSP), MyStage)

            Recheck_SupportLengths(CountryLookup.Project3D.DesignSections(_sectionIndex).Supports2, CountryLookup.Project3D.DesignSections(_sectionIndex).Walls(0).Stages, CountryLookup.Project3D.DesignSections(_sectionIndex).ProjectInfo, CountryLookup.Project3D.DesignSections(_sectionIndex), CountryLookup.Project3D)
            ' If the written-back support still has a negative WallIndex, it takes the clamped
            ' index chosen before the dialog opened.
            If CountryLookup.Project3D.DesignSections(_sectionIndex).Supports2(MyCurrentSP).WallIndex < 0 Then CountryLookup.Project3D.DesignSections(_sectionIndex).Supports2(MyCurrentSP).WallIndex = _currentSettings.WallIndex

            Try
                If CountryLookup.Project3D.DesignSections(_sectionIndex).Beams.Count = 0 Then
                Else
                    ' Each beam whose Supportindex equals the edited support receives new
                    ' coordinates for this stage. Any failure while doing so is ignored.
                    For mySSI As Integer = 0 To CountryLookup.Project3D.DesignSections(_sectionIndex).Beams.Count - 1
                        If CountryLookup.Project3D.DesignSections(_sectionIndex).Beams(mySSI).Supportindex = MyCurrentSP Then
                            CountryLookup.Project3D.DesignSections(_sectionIndex).Beams(mySSI).PassSupportCoordinates(CountryLookup.Project3D.DesignSections(_sectionIndex), MyStage, CountryLookup.Project3D.DesignLoads, mySSI, CountryLookup.Project3D.Connectors2, CountryLookup.Project3D.Bearings, CountryLookup.Project3D)
                        End If
                    Next
                End If
            Catch ex As Exception

            End Try
            Try
                ' DepthNumericUpDown is loaded from MomentEffective in UpdateSupportForm. Here its
                ' value is stored back, and a failure leaves the old value in place.
                Dim tempDbl As Double = DepthNumericUpDown.Value
                CountryLookup.Project3D.DesignSections(_sectionIndex).Supports2(MyCurrentSP).MomentEffective = tempDbl
            Catch ex As Exception

            End Try


            ' The section-wide steep-support adjustment runs only when the edited support is
            ' steep. The links of all sections are then re-examined.
            If CountryLookup.Project3D.DesignSections(_sectionIndex).Supports2(MyCurrentSP).SupportIsSteep Then CountryLookup.Project3D.DesignSections(_sectionIndex).AdjustForSteepSupportWithAsk()
            SummaryTableBuilder.ExamineAllLinks(_sectionIndex, CountryLookup.Project3D.DesignSections)
        End If

        ' The form disposes itself inside its constructor. Creating it therefore runs the whole
        ' edit, and nothing remains to show afterwards.
        MyBase.Dispose()
    End Sub

End Class
