Imports RenveVo
Imports netDxf
Imports System.Math
Imports MathNet.Numerics.LinearAlgebra
Imports MathNet.Numerics


Partial Public Class FRM_ModSupport
    Inherits Form


    ''' <summary>
    ''' Called with the raker option's checked state. When checked, it rebuilds IndexComboBox from
    ''' Corners, Hangers or Stiffeners using the same SectionTypeCombo mapping as the strut case (0,
    ''' 1, 2), then sets the controls. Every flag, loop bound and step is read from
    ''' BinaryResources.GetInt. Its Integer results convert implicitly to Boolean, with zero giving
    ''' False and any other value True, so the final layout depends on those stored entries.
    ''' </summary>
    Private Sub RB_Raker_CheckedChanged(ByVal a As Boolean)
        If a Then
            IndexComboBox.Items.Clear()
            AdjustGroupBox.Visible = BinaryResources.GetInt(0)

            Dim MySec = _sectionIndex
            ' The section index is raised to at least the table's lower bound before it is used.
            If MySec < BinaryResources.GetInt(1) Then MySec = BinaryResources.GetInt(1)

            If CountryLookup.Project3D.DesignSections(MySec).ShapeType = BinaryResources.GetInt(2) Then
                AdjustPanel.Visible = BinaryResources.GetInt(0)
            End If

            Try
                SectionTypeCombo.Visible = BinaryResources.GetInt(0)

                Dim i As Integer
                Dim TotalY As Integer

                Select Case SectionTypeCombo.SelectedIndex
                    Case 0
                        TotalY = CountryLookup.Project3D.Corners.Count - BinaryResources.GetInt(0)
                        For i = BinaryResources.GetInt(1) To TotalY Step BinaryResources.GetInt(0)
                            IndexComboBox.Items.Add(CountryLookup.Project3D.Corners(i).name)
                        Next
                    Case 2
                        TotalY = CountryLookup.Project3D.Stiffeners.Count - BinaryResources.GetInt(0)
                        For i = BinaryResources.GetInt(1) To TotalY Step BinaryResources.GetInt(0)
                            IndexComboBox.Items.Add(CountryLookup.Project3D.Stiffeners(i).Name)
                        Next

                    Case 1
                        TotalY = CountryLookup.Project3D.Hangers.Count - BinaryResources.GetInt(0)
                        For i = BinaryResources.GetInt(1) To TotalY Step BinaryResources.GetInt(0)
                            IndexComboBox.Items.Add(CountryLookup.Project3D.Hangers(i).Name)
                        Next
                End Select
                ' TotalY keeps its default value when SectionTypeCombo matches no case. The stored
                ' _modeIndex is reused only when it is within TotalY.
                If _modeIndex <= TotalY Then
                    IndexComboBox.SelectedIndex = _modeIndex
                Else
                    IndexComboBox.SelectedIndex = BinaryResources.GetInt(1)
                End If
                ShowStrutSlabBoxes(BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1))
                SectionGroup11.Visible = BinaryResources.GetInt(1)
                EnableGRBoxes(BinaryResources.GetInt(1))
                ' The wall index is not checked first. A failure here jumps to the empty Catch,
                ' and all assignments after it are skipped, so those controls keep their earlier
                ' state.
                RtWallBox.Text = CountryLookup.Project3D.DesignSections(MySec).Walls(_currentSettings.WallIndex).MyWall.X + CountryLookup.Project3D.DesignSections(MySec).Walls(_currentSettings.WallIndex).MyWall.WallWidth()
                LfixTextBox.Enabled = BinaryResources.GetInt(1)
                LeftOffsetTextBox.Enabled = BinaryResources.GetInt(0)
                IndexComboBox.Enabled = BinaryResources.GetInt(0)
                NonLinearCheckBox.Enabled = BinaryResources.GetInt(1)
                AngleTextBox.Enabled = BinaryResources.GetInt(0)
                PrestressTextBox.Enabled = BinaryResources.GetInt(1)
                PositionGroupBox.Enabled = BinaryResources.GetInt(0)
                LuHLabel.Visible = BinaryResources.GetInt(0)
                LuHTextBox.Visible = BinaryResources.GetInt(0)
                DetailLabel05.Visible = BinaryResources.GetInt(0)
                ForceCheckBox.Enabled = BinaryResources.GetInt(0)
                PrestressTextBox.Enabled = BinaryResources.GetInt(1)
                KeyInputOne.Enabled = BinaryResources.GetInt(1)
                EditButton.Enabled = BinaryResources.GetInt(0)
                ActiveGroupBox.Enabled = BinaryResources.GetInt(0)
                SpringPanel.Visible = BinaryResources.GetInt(1)
                ElementPanel.Visible = CountryLookup.Project3D.DesignSections(MySec).UseSprings
                DepthNumericUpDown.Enabled = BinaryResources.GetInt(1)
                ' Each time, ModeDropDown copies the Enabled state just given to
                ' DepthNumericUpDown.
                ModeDropDown.Enabled = DepthNumericUpDown.Enabled
                ModGroup.Enabled = BinaryResources.GetInt(1)
                ' The mode code passed to DisableNotApplicableItemsForTwoWalls also comes from the
                ' resource table.
                DisableNotApplicableItemsForTwoWalls(BinaryResources.GetInt(3), _currentSettings)
                PinCheckBox.Visible = BinaryResources.GetInt(0)
                FixedCheckBox.Visible = BinaryResources.GetInt(1)
                SectionTypeCombo.Visible = BinaryResources.GetInt(0)
            Catch ex As Exception

            End Try
            ' Set outside the Try so that it applies even when the block above failed. The Else
            ' branch resets it when the option is cleared.
            DetailPanel.Visible = BinaryResources.GetInt(0)
        Else

            DetailPanel.Visible = BinaryResources.GetInt(1)
        End If
    End Sub

    ''' <summary>
    ''' Called with the pile option's checked state. When checked, it lists every entry of
    ''' NonHelicalSections and restores the previous selection if it is in range. It then sets the
    ''' control states, including SupportPanel and BaseReactionPanel2. Several controls are assigned
    ''' more than once, and the last assignment is the one that stays.
    ''' </summary>
    Private Sub RB_Pile_CheckedChanged(ByVal a As Boolean)


        If a Then
            IndexComboBox.Items.Clear()
            AdjustGroupBox.Visible = BinaryResources.GetInt(1)

            Dim LastItem As Integer
            Dim SecH = _sectionIndex
            If SecH < BinaryResources.GetInt(1) Then SecH = BinaryResources.GetInt(1)

            If CountryLookup.Project3D.DesignSections(SecH).ShapeType = BinaryResources.GetInt(2) Then
                AdjustPanel.Visible = BinaryResources.GetInt(0)
            End If
            Try
                IndexComboBox.Visible = BinaryResources.GetInt(0)
                ShowStrutSlabBoxes(BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1))
                SectionGroup11.Visible = BinaryResources.GetInt(1)
                EnableGRBoxes(BinaryResources.GetInt(1))

                ' Items are typed as Object, so SectionName is read by late binding. An item
                ' without that member throws into the empty Catch.
                For Each st As Object In CountryLookup.Project3D.NonHelicalSections
                    IndexComboBox.Items.Add(st.SectionName)
                Next
                ' The upper limit for restoring _modeIndex is computed from the collection's Count
                ' and a table entry.
                LastItem = CountryLookup.Project3D.NonHelicalSections.Count - BinaryResources.GetInt(0)
                If _modeIndex <= LastItem Then
                    IndexComboBox.SelectedIndex = _modeIndex
                Else
                    IndexComboBox.SelectedIndex = BinaryResources.GetInt(1)
                End If

                RtWallBox.Text = CountryLookup.Project3D.DesignSections(SecH).Walls(_currentSettings.WallIndex).MyWall.X + CountryLookup.Project3D.DesignSections(SecH).Walls(_currentSettings.WallIndex).MyWall.WallWidth()
                LfixTextBox.Enabled = BinaryResources.GetInt(0)
                LeftOffsetTextBox.Enabled = BinaryResources.GetInt(0)
                IndexComboBox.Enabled = BinaryResources.GetInt(0)
                NonLinearCheckBox.Enabled = BinaryResources.GetInt(1)
                AngleTextBox.Enabled = BinaryResources.GetInt(0)
                PrestressTextBox.Enabled = BinaryResources.GetInt(1)
                PositionGroupBox.Enabled = BinaryResources.GetInt(0)
                LuHLabel.Visible = BinaryResources.GetInt(0)
                LuHTextBox.Visible = BinaryResources.GetInt(0)
                DetailLabel05.Visible = BinaryResources.GetInt(0)
                ForceCheckBox.Enabled = BinaryResources.GetInt(0)
                PrestressTextBox.Enabled = BinaryResources.GetInt(1)
                KeyInputOne.Enabled = BinaryResources.GetInt(1)
                EditButton.Enabled = BinaryResources.GetInt(0)
                ActiveGroupBox.Enabled = BinaryResources.GetInt(0)
                SpringPanel.Visible = BinaryResources.GetInt(1)
                ElementPanel.Visible = CountryLookup.Project3D.DesignSections(SecH).UseSprings
                DepthNumericUpDown.Enabled = BinaryResources.GetInt(1)
                ModeDropDown.Enabled = DepthNumericUpDown.Enabled
                ModGroup.Enabled = BinaryResources.GetInt(1)
                DisableNotApplicableItemsForTwoWalls(BinaryResources.GetInt(3), _currentSettings)
                PinCheckBox.Visible = BinaryResources.GetInt(0)
                FixedCheckBox.Visible = BinaryResources.GetInt(1)

                IndexComboBox.Visible = BinaryResources.GetInt(0)
                SupportPanel.Enabled = BinaryResources.GetInt(0)
                IndexComboBox.Enabled = BinaryResources.GetInt(0)
                EditButton.Enabled = BinaryResources.GetInt(0)
                SectionTypeCombo.Visible = BinaryResources.GetInt(1)
                BaseReactionPanel2.Visible = BinaryResources.GetInt(0)
            Catch ex As Exception

            End Try
            ' Repeated outside the Try so the selector's visibility is set even after an
            ' exception.
            SectionTypeCombo.Visible = BinaryResources.GetInt(1)
        Else

            ' Clearing the option only resets BaseReactionPanel2. The other controls keep the
            ' state set for pile mode until another mode's procedure runs.
            BaseReactionPanel2.Visible = BinaryResources.GetInt(1)
        End If
    End Sub

    ''' <summary>
    ''' Called with the slab option's checked state. When checked, it lists Slabs, restores the
    ''' selection and sets depth, active and fixed controls from the section's spring, FE and
    ''' right-wall settings and the support's wall indices. SlabTrue, decided inside the Try or in
    ''' the Else branch, controls three prestress controls at the end. If the Try fails before
    ''' SlabTrue is assigned, its initial table value is used.
    ''' </summary>
    Private Sub RB_Slab_CheckedChanged(ByVal a As Boolean)
        Dim i As Integer
        Dim LastItem As Integer
        Dim SlabTrue As Boolean = BinaryResources.GetInt(0)
        If a Then
            IndexComboBox.Items.Clear()
            TreatAsBaseSlabCheck.Enabled = BinaryResources.GetInt(0)
            TreatAsBaseSlabCheck.Visible = BinaryResources.GetInt(0)
            AdjustPanel.Visible = BinaryResources.GetInt(1)
            AdjustGroupBox.Visible = BinaryResources.GetInt(1)
            SectionGroup11.Visible = BinaryResources.GetInt(0)
            ' The base slab group follows whatever state TreatAsBaseSlabCheck has when this runs.
            BaseSlabGroup.Visible = TreatAsBaseSlabCheck.Checked
            Dim si = _sectionIndex
            If si < BinaryResources.GetInt(1) Then si = BinaryResources.GetInt(1)
            Try
                ' GetUpperBound takes the array dimension as its argument, here a table entry.
                LastItem = CountryLookup.Project3D.Slabs.GetUpperBound(BinaryResources.GetInt(1))
                For i = BinaryResources.GetInt(1) To LastItem Step BinaryResources.GetInt(0)
                    IndexComboBox.Items.Add(CountryLookup.Project3D.Slabs(i).Name)
                Next
                If _modeIndex <= LastItem Then
                    IndexComboBox.SelectedIndex = _modeIndex
                Else
                    IndexComboBox.SelectedIndex = BinaryResources.GetInt(1)
                End If
                ShowStrutSlabBoxes(BinaryResources.GetInt(0), BinaryResources.GetInt(0), BinaryResources.GetInt(0), BinaryResources.GetInt(1))
                EnableGRBoxes(BinaryResources.GetInt(1))

                RtWallBox.Text = CountryLookup.Project3D.DesignSections(si).Walls(_currentSettings.WallIndex).MyWall.X + CountryLookup.Project3D.DesignSections(si).Walls(_currentSettings.WallIndex).MyWall.WallWidth()
                LfixTextBox.Enabled = BinaryResources.GetInt(1)
                LeftOffsetTextBox.Enabled = BinaryResources.GetInt(0)
                IndexComboBox.Enabled = BinaryResources.GetInt(0)
                NonLinearCheckBox.Enabled = BinaryResources.GetInt(1)
                AngleTextBox.Enabled = BinaryResources.GetInt(1)
                PrestressTextBox.Enabled = BinaryResources.GetInt(0)
                PositionGroupBox.Enabled = BinaryResources.GetInt(0)
                LuHLabel.Visible = BinaryResources.GetInt(1)
                LuHTextBox.Visible = BinaryResources.GetInt(1)
                DetailLabel05.Visible = BinaryResources.GetInt(1)
                ForceCheckBox.Enabled = BinaryResources.GetInt(0)
                PrestressTextBox.Enabled = BinaryResources.GetInt(0)
                KeyInputOne.Enabled = BinaryResources.GetInt(1)
                EditButton.Enabled = BinaryResources.GetInt(0)
                DepthNumericUpDown.Enabled = BinaryResources.GetInt(1)
                ModeDropDown.Enabled = DepthNumericUpDown.Enabled

                ' Each wall-index test compares a Boolean with an Integer from the table, so which
                ' wall layouts pass depends on that entry. The branch sets the active group and,
                ' for spring or FE sections, the depth controls.
                If (_currentSettings.WallIndex < BinaryResources.GetInt(1)) = BinaryResources.GetInt(1) And (_currentSettings.WallIndexEnd < BinaryResources.GetInt(1)) = BinaryResources.GetInt(1) Then
                    ActiveGroupBox.Enabled = BinaryResources.GetInt(1)
                    If CountryLookup.Project3D.DesignSections(si).UseSprings Or CountryLookup.Project3D.DesignSections(si).UseFE Then
                        DepthNumericUpDown.Enabled = BinaryResources.GetInt(0)
                        ModeDropDown.Enabled = DepthNumericUpDown.Enabled
                        DepthNumericUpDown.Visible = BinaryResources.GetInt(0)
                        ModeDropDown.Visible = BinaryResources.GetInt(0)
                    Else
                        DepthNumericUpDown.Visible = BinaryResources.GetInt(1)
                        ModeDropDown.Visible = BinaryResources.GetInt(1)
                    End If
                Else
                    ActiveGroupBox.Enabled = BinaryResources.GetInt(0)


                End If
                ' Runs after the wall branch, so for FE sections it overrides the depth control
                ' settings chosen there.
                If CountryLookup.Project3D.DesignSections(si).UseFE Then
                    DepthNumericUpDown.Enabled = BinaryResources.GetInt(0)
                    ModeDropDown.Enabled = DepthNumericUpDown.Enabled
                    DepthNumericUpDown.Visible = BinaryResources.GetInt(0)
                    ModeDropDown.Visible = BinaryResources.GetInt(0)
                End If
                SpringPanel.Visible = BinaryResources.GetInt(1)

                ElementPanel.Visible = CountryLookup.Project3D.DesignSections(si).UseSprings

                DisableNotApplicableItemsForTwoWalls(BinaryResources.GetInt(2), _currentSettings)
                FixedCheckBox.Visible = BinaryResources.GetInt(0)
                ' Only right-wall sections can change the fixed option and ModGroup here, and only
                ' when all three wall-index tests match their table values.
                If CountryLookup.Project3D.DesignSections(si).UseRightWall Then
                    If (_currentSettings.WallIndexEnd < BinaryResources.GetInt(1)) = BinaryResources.GetInt(1) And (_currentSettings.WallIndex < BinaryResources.GetInt(1)) = BinaryResources.GetInt(1) And (_currentSettings.WallIndex = _currentSettings.WallIndexEnd) = BinaryResources.GetInt(1) Then
                        FixedCheckBox.Visible = BinaryResources.GetInt(1)
                        If (CountryLookup.Project3D.DesignSections(si).UseSprings) Then
                            ModGroup.Enabled = BinaryResources.GetInt(0)
                        End If
                    End If
                End If
                ' Reads WallIndexEnd from the support stored in the project at _supportIndex, not
                ' from _currentSettings.
                If CountryLookup.Project3D.DesignSections(si).Supports2(_supportIndex).WallIndexEnd < BinaryResources.GetInt(1) Then
                    SlabTrue = BinaryResources.GetInt(0)
                Else
                    SlabTrue = BinaryResources.GetInt(1)
                End If

            Catch ex As Exception

            End Try
            ' Applied after the Try, so it holds even when the block above threw.
            ChangeTypeComboBox.Visible = BinaryResources.GetInt(1)
            AngleTextBox.Enabled = BinaryResources.GetInt(1)
            TreatAsBaseSlabCheck.Visible = BinaryResources.GetInt(0)
            SectionTypeCombo.Visible = BinaryResources.GetInt(1)
        Else
            SlabTrue = BinaryResources.GetInt(0)
            ChangeTypeComboBox.Visible = BinaryResources.GetInt(0)
            TreatAsBaseSlabCheck.Visible = BinaryResources.GetInt(1)
            BaseSlabGroup.Visible = BinaryResources.GetInt(1)
        End If
        ' Runs in both branches, so the prestress checkbox, its text box and TypeLabel always
        ' share the same visibility.
        AdjustPrestressCheckBox.Visible = SlabTrue
        PrestressTextBox2.Visible = SlabTrue
        TypeLabel.Visible = SlabTrue
    End Sub

    ''' <summary>
    ''' Called with the fixed option's checked state. It has no Else branch, so clearing the option
    ''' leaves every control as set here. Nothing is wrapped in Try, so an invalid WallIndex throws
    ''' out of this procedure to its caller.
    ''' </summary>
    Private Sub RB_Fixed_CheckedChanged(ByVal a As Boolean)
        If a Then
            EnableGRBoxes(BinaryResources.GetInt(0))
            SectionGroup11.Visible = BinaryResources.GetInt(1)
            AdjustGroupBox.Visible = BinaryResources.GetInt(1)
            IndexComboBox.Enabled = BinaryResources.GetInt(1)
            IndexComboBox.Enabled = BinaryResources.GetInt(1)
            Dim SecH = _sectionIndex
            If SecH < BinaryResources.GetInt(1) Then SecH = BinaryResources.GetInt(1)
            ' Adds the wall's X to its WallWidth() divided by a table value. This differs from the
            ' modes that add the full width.
            RtWallBox.Text = CountryLookup.Project3D.DesignSections(SecH).Walls(_currentSettings.WallIndex).MyWall.X +
                    (CountryLookup.Project3D.DesignSections(SecH).Walls(_currentSettings.WallIndex).MyWall.WallWidth() / BinaryResources.GetDouble(11))
            AngleTextBox.Enabled = BinaryResources.GetInt(1)
            PrestressTextBox.Enabled = BinaryResources.GetInt(1)
            PositionGroupBox.Enabled = BinaryResources.GetInt(1)
            ForceCheckBox.Checked = BinaryResources.GetInt(1)
            ForceCheckBox.Enabled = BinaryResources.GetInt(1)
            PrestressTextBox.Enabled = BinaryResources.GetInt(1)
            ZTextBox.Enabled = BinaryResources.GetInt(0)
            EditButton.Enabled = BinaryResources.GetInt(1)
            ActiveGroupBox.Enabled = BinaryResources.GetInt(1)
            SpringPanel.Visible = BinaryResources.GetInt(1)
            DepthNumericUpDown.Enabled = BinaryResources.GetInt(1)
            ModeDropDown.Enabled = DepthNumericUpDown.Enabled
            FixedCheckBox.Visible = BinaryResources.GetInt(1)
            ModGroup.Enabled = BinaryResources.GetInt(1)
            ' The mode code comes from the table. The unchecked path of
            ' DisableNotApplicableItemsForTwoWalls may use it in its range case.
            DisableNotApplicableItemsForTwoWalls(BinaryResources.GetInt(15), _currentSettings)
            ShowStrutSlabBoxes(BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1))
            ElementPanel.Visible = BinaryResources.GetInt(1)
            AdjustPanel.Visible = BinaryResources.GetInt(1)
            SectionTypeCombo.Visible = BinaryResources.GetInt(1)
        End If
    End Sub

    ''' <summary>
    ''' Called with the spring option's checked state. IndexComboBox is cleared and left empty.
    ''' RowsCol, settled in either branch, sets the visibility of the K label, field labels,
    ''' material selectors, KTextBox and SectionGroup08 together at the end.
    ''' </summary>
    Private Sub RB_Spring_CheckedChanged(ByVal a As Boolean)
        Dim RowsCol As Boolean = BinaryResources.GetInt(1)

        If a Then
            EnableGRBoxes(BinaryResources.GetInt(0))
            AdjustGroupBox.Visible = BinaryResources.GetInt(1)
            Dim SecH = _sectionIndex
            If SecH < BinaryResources.GetInt(1) Then SecH = BinaryResources.GetInt(1)

            KeyInputOne.Enabled = BinaryResources.GetInt(0)
            NonLinearCheckBox.Enabled = BinaryResources.GetInt(0)
            Dim LastItem = UnitConversions.Springs.GetUpperBound(BinaryResources.GetInt(1))
            IndexComboBox.Items.Clear()
            DepthNumericUpDown.Enabled = BinaryResources.GetInt(1)
            ModeDropDown.Enabled = DepthNumericUpDown.Enabled
            SectionGroup11.Visible = BinaryResources.GetInt(1)
            Try
                RtWallBox.Text = CountryLookup.Project3D.DesignSections(SecH).Walls(_currentSettings.WallIndex).MyWall.X + (CountryLookup.Project3D.DesignSections(SecH).Walls(_currentSettings.WallIndex).MyWall.WallWidth() / BinaryResources.GetDouble(11))

                NonLinearCheckBox.Enabled = BinaryResources.GetInt(0)
                ' A nonlinear spring disables the linear stiffness inputs and enables KeyInputTwo.
                ' RowsCol then depends on whether material properties are used.
                If NonLinearCheckBox.Checked Then
                    KUnitTextBox.Enabled = BinaryResources.GetInt(0)
                    ElplTextBox.Enabled = BinaryResources.GetInt(0)
                    KeyInputTwo.Enabled = BinaryResources.GetInt(1)
                    If ElplUseMaterialCheckBox.Checked Then
                        RowsCol = BinaryResources.GetInt(0)
                    Else
                        RowsCol = BinaryResources.GetInt(1)
                    End If
                    ActiveGroupBox.Enabled = BinaryResources.GetInt(0)

                Else
                    KUnitTextBox.Enabled = BinaryResources.GetInt(1)
                    ElplTextBox.Enabled = BinaryResources.GetInt(1)
                    KeyInputTwo.Enabled = BinaryResources.GetInt(0)
                    RowsCol = BinaryResources.GetInt(1)
                    ActiveGroupBox.Enabled = BinaryResources.GetInt(1)
                End If

                ShowStrutSlabBoxes(BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(0))
                ModGroup.Enabled = BinaryResources.GetInt(1)
                LfixTextBox.Enabled = BinaryResources.GetInt(1)
                PrestressTextBox.Enabled = BinaryResources.GetInt(1)
                PositionGroupBox.Enabled = BinaryResources.GetInt(1)
                ForceCheckBox.Checked = BinaryResources.GetInt(1)
                ForceCheckBox.Enabled = BinaryResources.GetInt(1)
                PrestressTextBox.Enabled = BinaryResources.GetInt(1)
                EditButton.Enabled = BinaryResources.GetInt(1)
                SpringPanel.Visible = BinaryResources.GetInt(1)
                FixedCheckBox.Visible = BinaryResources.GetInt(1)
                NonLinearCheckBox.Visible = CountryLookup.Project3D.DesignSections(SecH).UseSprings
            Catch ex As Exception
                ' The Catch repeats the same RtWallBox assignment and then enables IndexComboBox
                ' from the table. An exception raised inside this Catch is not handled in this
                ' procedure.
                RtWallBox.Text = CountryLookup.Project3D.DesignSections(SecH).Walls(_currentSettings.WallIndex).MyWall.X + (CountryLookup.Project3D.DesignSections(SecH).Walls(_currentSettings.WallIndex).MyWall.WallWidth() / BinaryResources.GetDouble(11))
                IndexComboBox.Enabled = BinaryResources.GetInt(1)
            End Try
            ' Set after the Try, so these apply on both the normal and the exception path.
            AngleTextBox.Enabled = BinaryResources.GetInt(0)
            STextBox.Enabled = BinaryResources.GetInt(0)
            ActiveGroupBox.Enabled = BinaryResources.GetInt(0)
            ActiveGroupBox.Enabled = BinaryResources.GetInt(0)
            SectionTypeCombo.Visible = BinaryResources.GetInt(1)
            DisableNotApplicableItemsForTwoWalls(BinaryResources.GetInt(16), _currentSettings)
        Else
            NonLinearCheckBox.Enabled = BinaryResources.GetInt(1)
            NonLinearCheckBox.Visible = BinaryResources.GetInt(1)
            KeyInputTwo.Enabled = BinaryResources.GetInt(1)
            KUnitTextBox.Enabled = BinaryResources.GetInt(1)
            ElplTextBox.Enabled = BinaryResources.GetInt(1)
            RowsCol = BinaryResources.GetInt(1)
            SectionTypeCombo.Visible = BinaryResources.GetInt(1)
        End If
        ' Runs in both branches, so these eight controls always end with the same visibility.
        KLabel.Visible = RowsCol
        FieldLabel03.Visible = RowsCol
        FieldLabel01.Visible = RowsCol
        FieldLabel02.Visible = RowsCol
        ElplMatIndexComboBox.Visible = RowsCol
        MatTypeComboBox.Visible = RowsCol
        KTextBox.Visible = RowsCol
        SectionGroup08.Visible = RowsCol

    End Sub

    ''' <summary>
    ''' Called with the grid option's checked state and a type code b. b picks the list to show: the
    ''' table entry at 19 selects SteelStrips, one more selects Connections, and two more selects
    ''' GeoTextiles. Any other value adds nothing. There is no Try here, so any exception propagates
    ''' to the caller.
    ''' </summary>
    Private Sub RB_GRIDS_CheckedChanged(ByVal a As Boolean, ByRef b As Integer)
        Dim i As Integer

        If a Then
            AdjustGroupBox.Visible = BinaryResources.GetInt(1)
            IndexComboBox.Items.Clear()
            Dim LastItem As Integer
            Dim FistItem As Integer
            Dim SecH = _sectionIndex
            If SecH < BinaryResources.GetInt(1) Then SecH = BinaryResources.GetInt(1)
            If CountryLookup.Project3D.DesignSections(SecH).ShapeType = BinaryResources.GetInt(2) Then
                AdjustPanel.Visible = BinaryResources.GetInt(0)
            End If

            IsHelicalCheckBox.Enabled = BinaryResources.GetInt(1)
            IsHelicalCheckBox.Visible = BinaryResources.GetInt(1)


            ShowStrutSlabBoxes(BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1))
            SectionGroup11.Visible = BinaryResources.GetInt(1)
            ConnectionPanel.Visible = BinaryResources.GetInt(0)


            ' The Case expressions are evaluated in order when this runs. The first one equal to b
            ' wins.
            Select Case b

                Case BinaryResources.GetInt(19)

                    FistItem = CountryLookup.Project3D.SteelStrips.Count - BinaryResources.GetInt(0)
                    For i = BinaryResources.GetInt(1) To FistItem Step BinaryResources.GetInt(0)
                        IndexComboBox.Items.Add(CountryLookup.Project3D.SteelStrips(i).Name)
                    Next
                Case BinaryResources.GetInt(19) + 1

                    FistItem = CountryLookup.Project3D.Connections.Count - BinaryResources.GetInt(0)
                    For i = BinaryResources.GetInt(1) To FistItem Step BinaryResources.GetInt(0)
                        IndexComboBox.Items.Add(CountryLookup.Project3D.Connections(i).Name)
                    Next
                Case BinaryResources.GetInt(19) + 2

                    FistItem = CountryLookup.Project3D.GeoTextiles.Count - BinaryResources.GetInt(0)

                    For i = BinaryResources.GetInt(1) To FistItem Step BinaryResources.GetInt(0)
                        IndexComboBox.Items.Add(CountryLookup.Project3D.GeoTextiles(i).Name)
                    Next
            End Select


            ' Taken from the items actually added, so the restore check also covers the case where
            ' no list was chosen.
            LastItem = IndexComboBox.Items.Count - BinaryResources.GetInt(0)
            If _modeIndex <= LastItem Then
                IndexComboBox.SelectedIndex = _modeIndex
            Else
                IndexComboBox.SelectedIndex = BinaryResources.GetInt(1)
            End If


            EnableGRBoxes(BinaryResources.GetInt(1))

            RtWallBox.Text = CountryLookup.Project3D.DesignSections(SecH).Walls(_currentSettings.WallIndex).MyWall.X + CountryLookup.Project3D.DesignSections(SecH).Walls(_currentSettings.WallIndex).MyWall.WallWidth()


            LfixTextBox.Enabled = BinaryResources.GetInt(0)
            LeftOffsetTextBox.Enabled = BinaryResources.GetInt(0)
            IndexComboBox.Enabled = BinaryResources.GetInt(0)
            NonLinearCheckBox.Enabled = BinaryResources.GetInt(1)
            AngleTextBox.Enabled = BinaryResources.GetInt(0)
            PrestressTextBox.Enabled = BinaryResources.GetInt(1)
            PositionGroupBox.Enabled = BinaryResources.GetInt(1)
            ForceCheckBox.Checked = BinaryResources.GetInt(1)
            ForceCheckBox.Enabled = BinaryResources.GetInt(1)
            PrestressTextBox.Enabled = BinaryResources.GetInt(1)
            KeyInputOne.Enabled = BinaryResources.GetInt(1)
            EditButton.Enabled = BinaryResources.GetInt(0)
            ActiveGroupBox.Enabled = BinaryResources.GetInt(0)
            ' First chooses the spring panel's visibility from the spring and FE flags. The
            ' right-wall test below can then override it.
            If CountryLookup.Project3D.DesignSections(SecH).UseSprings Or CountryLookup.Project3D.DesignSections(SecH).UseFE Then
                SpringPanel.Visible = BinaryResources.GetInt(0)
            Else
                SpringPanel.Visible = BinaryResources.GetInt(1)
            End If
            FixedCheckBox.Enabled = BinaryResources.GetInt(1)
            ModGroup.Enabled = BinaryResources.GetInt(1)
            If CountryLookup.Project3D.DesignSections(SecH).UseSprings Or CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).UseFE Then
                If CountryLookup.Project3D.DesignSections(SecH).UseRightWall Then
                    If (_currentSettings.WallIndexEnd < BinaryResources.GetInt(1)) = BinaryResources.GetInt(1) And (_currentSettings.WallIndex < BinaryResources.GetInt(1)) = BinaryResources.GetInt(1) And (_currentSettings.WallIndex = _currentSettings.WallIndexEnd) = BinaryResources.GetInt(1) Then
                        SpringPanel.Visible = BinaryResources.GetInt(1)
                    Else
                        SpringPanel.Visible = BinaryResources.GetInt(0)
                    End If
                End If
            End If
            DepthNumericUpDown.Enabled = BinaryResources.GetInt(1)
            ModeDropDown.Enabled = DepthNumericUpDown.Enabled
            ' The mode code for this mode is the table entry at 1.
            DisableNotApplicableItemsForTwoWalls(BinaryResources.GetInt(1), _currentSettings)

            ElementPanel.Visible = CountryLookup.Project3D.DesignSections(SecH).UseSprings
            If CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).UseFE Then
                ElementPanel.Visible = BinaryResources.GetInt(0)
            End If

        Else
            IsHelicalCheckBox.Enabled = BinaryResources.GetInt(1)
            IsHelicalCheckBox.Visible = BinaryResources.GetInt(1)
            SectionTypeCombo.Visible = BinaryResources.GetInt(1)
        End If
    End Sub
    ''' <summary>
    ''' Sets the geometry group, second offset group, S box and active group from one flag. The flag
    ''' is one table value when a is True and another when a is False. A ModeSelector index equal to
    ''' a table entry then forces the second offset group to its own setting, and a True re-sets the
    ''' active group. Callers that assign ActiveGroupBox after this call override it.
    ''' </summary>
    Private Sub EnableGRBoxes(ByVal a As Boolean)
        Dim geo As Boolean = BinaryResources.GetInt(0)
        If a Then geo = BinaryResources.GetInt(1)
        IndexComboBox.Enabled = BinaryResources.GetInt(0)
        ' SectionGroup04 and ZTextBox are set inside a Try with an empty Catch, so a failure here
        ' does not stop the rest of the procedure.
        Try
            SectionGroup04.Enabled = BinaryResources.GetInt(0)
            ZTextBox.Enabled = BinaryResources.GetInt(0)
        Catch ex As Exception

        End Try

        SectionGroup05.Enabled = geo
        SecondOffsetGroup.Enabled = geo
        STextBox.Enabled = geo
        ActiveGroupBox.Enabled = geo
        If ModeSelector.SelectedIndex = BinaryResources.GetInt(16) Then
            SecondOffsetGroup.Enabled = BinaryResources.GetInt(0)
        End If
        If a Then
            ActiveGroupBox.Enabled = BinaryResources.GetInt(1)
        End If
        ' PyDetailPanel visibility depends only on whether ModeSelector's index equals the table
        ' entry, not on a.
        If ModeSelector.SelectedIndex = BinaryResources.GetInt(2) Then
            PyDetailPanel.Visible = BinaryResources.GetInt(0)
        Else
            PyDetailPanel.Visible = BinaryResources.GetInt(1)
        End If
    End Sub


    ''' <summary>
    ''' Each flag sets both Visible and Enabled of one group: unbraced to PositionGroupBox, load to
    ''' SectionGroup09, thermal to ModGroup, spring to SectionGroup08. Callers often change Enabled
    ''' afterwards. For example, the strut procedure passes True, False, True, False, showing
    ''' PositionGroupBox and ModGroup, then sets ModGroup.Enabled to False.
    ''' </summary>
    Sub ShowStrutSlabBoxes(ByVal ShowUnbracedB As Boolean, ByVal ShowLoadB As Boolean, ByVal ShowThermalB As Boolean, ByVal ShowSpringB As Boolean)
        PositionGroupBox.Visible = ShowUnbracedB
        SectionGroup09.Visible = ShowLoadB
        ModGroup.Visible = ShowThermalB
        SectionGroup08.Visible = ShowSpringB

        PositionGroupBox.Enabled = ShowUnbracedB
        SectionGroup09.Enabled = ShowLoadB
        ModGroup.Enabled = ShowThermalB
        SectionGroup08.Enabled = ShowSpringB
    End Sub
    ''' <summary>
    ''' The two unbraced length boxes are enabled or disabled together from the table values,
    ''' depending on whether ForceCheckBox is ticked.
    ''' </summary>
    Private Sub CHK_UserUnbraced_CheckedChanged(ByVal a As Object, ByVal b As System.EventArgs) Handles ForceCheckBox.CheckedChanged
        If ForceCheckBox.Checked Then
            LuHTextBox.Enabled = BinaryResources.GetInt(0)
            LuVTextBox.Enabled = BinaryResources.GetInt(0)
        Else
            LuHTextBox.Enabled = BinaryResources.GetInt(1)
            LuVTextBox.Enabled = BinaryResources.GetInt(1)
        End If
    End Sub


    ''' <summary>
    ''' Code a identifies the support mode: 0 for tieback, 1 for strut, or table values for the
    ''' other modes. b is the support being edited. The computed flag sets whether LfixTextBox,
    ''' LfreeLabel and DetailLabel02 are shown. For right-wall sections, the procedure also sets
    ''' whether AngleTextBox and LeftOffsetTextBox are enabled.
    ''' </summary>
    Private Sub DisableNotApplicableItemsForTwoWalls(ByVal a As Integer, ByVal b As SoilReinforcement.Support)
        Dim GroupBox15True As Boolean = BinaryResources.GetInt(0)
        ' Uses the same lower-bound clamp on the section index as the mode procedures.
        Dim Lowestof = Math.Max(_sectionIndex, BinaryResources.GetInt(1))
        If CountryLookup.Project3D.DesignSections(Lowestof).UseRightWall Then
            Dim CHK_CAL_KEYARG2True As Boolean = BinaryResources.GetInt(0)
            Dim CHK_CAL_KEYARG14True As Boolean = BinaryResources.GetInt(0)

            Select Case a

                ' In cases 0, 1 and 3, the flags change only when both wall-index comparisons
                ' match their table values.
                Case 0
                    If (b.WallIndexEnd < BinaryResources.GetInt(1)) = BinaryResources.GetInt(1) And (b.WallIndexEnd = b.WallIndex) = BinaryResources.GetInt(1) Then
                        CHK_CAL_KEYARG2True = BinaryResources.GetInt(1)
                        CHK_CAL_KEYARG14True = BinaryResources.GetInt(1)
                        GroupBox15True = BinaryResources.GetInt(1)
                    End If
                Case 1
                    If (b.WallIndexEnd < BinaryResources.GetInt(1)) = BinaryResources.GetInt(1) And (b.WallIndexEnd = b.WallIndex) = BinaryResources.GetInt(1) Then
                        CHK_CAL_KEYARG2True = BinaryResources.GetInt(1)
                        CHK_CAL_KEYARG14True = BinaryResources.GetInt(1)
                        GroupBox15True = BinaryResources.GetInt(1)
                    End If
                    ' This assignment follows the If unconditionally, so in case 1 the flag's
                    ' final value does not depend on the wall test.
                    GroupBox15True = BinaryResources.GetInt(1)
                Case 2
                    GroupBox15True = BinaryResources.GetInt(1)

                Case 3
                    GroupBox15True = BinaryResources.GetInt(1)
                    If (b.WallIndexEnd < BinaryResources.GetInt(1)) = BinaryResources.GetInt(1) And (b.WallIndexEnd = b.WallIndex) = BinaryResources.GetInt(1) Then
                        CHK_CAL_KEYARG2True = BinaryResources.GetInt(1)
                        CHK_CAL_KEYARG14True = BinaryResources.GetInt(1)
                    End If

                Case 4, 5, 6
                    GroupBox15True = BinaryResources.GetInt(1)
            End Select
            ' Angle and left offset are changed only in the right-wall branch. Otherwise they keep
            ' the state the caller set.
            AngleTextBox.Enabled = CHK_CAL_KEYARG14True
            LeftOffsetTextBox.Enabled = CHK_CAL_KEYARG2True
        Else
            Select Case a
                ' The case list is the table entry at 3 plus the range from entry 15 to entry 15
                ' plus entry 0. An a outside these values leaves the flag at its initial value.
                Case BinaryResources.GetInt(3), BinaryResources.GetInt(15) To BinaryResources.GetInt(15) + BinaryResources.GetInt(0)
                    GroupBox15True = BinaryResources.GetInt(1)
            End Select
        End If


        LfixTextBox.Visible = GroupBox15True
        LfreeLabel.Visible = GroupBox15True
        DetailLabel02.Visible = GroupBox15True

        ' Only supports of Type 0 can override the result. AndAlso skips the heel block check when
        ' the first comparison is False, but the inner And evaluates both of its operands.
        If b.Type = 0 Then
            If b.WallIndexEnd < BinaryResources.GetInt(1) AndAlso (b.IsConnectedToHeelBlock And (b.HeelBlockConnectionIndex < BinaryResources.GetInt(1)) = BinaryResources.GetInt(1)) Then
                DetailPanel.Visible = BinaryResources.GetInt(0)
                LfixTextBox.Visible = BinaryResources.GetInt(1)
                LfreeLabel.Visible = BinaryResources.GetInt(1)
                DetailLabel02.Visible = BinaryResources.GetInt(1)
            End If
        End If

    End Sub

End Class
