Partial Public Class FRM_ModSupport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks the strut angle against limits read from NumericConstants. When _isDirty is set, a
    ''' different lower limit applies and the wall and plausibility checks further down are skipped.
    ''' Every rejection and every Cancel answer throws. The catch then sets Cancel, so focus stays
    ''' in the box until the value is changed.
    ''' </summary>
    Private Sub TXT_Angle_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles AngleTextBox.Validating
        Dim myInput As Double

        Dim MinPermissibleAngle As Double = NumericConstants.GetDouble2(718)
        Dim MaxPermissibleAngle As Double = NumericConstants.GetDouble2(719)

        If _isDirty Then
            MinPermissibleAngle = NumericConstants.GetDouble2(720)
        End If

        Try
            ValidateNumber(sender)
            ' The Text string is implicitly converted to Double. A text that cannot be converted
            ' lands in the catch.
            myInput = sender.Text

            ' Both limits are inclusive: a value equal to the minimum or the maximum passes.
            If myInput < MinPermissibleAngle Or myInput > MaxPermissibleAngle Then
                Dim mymessage As String = "The angle must be in the range " & MinPermissibleAngle & " and " & MaxPermissibleAngle & " degree"
                MsgBox(mymessage, 0 + 0, UnitConversions.AppTitle & " Information")
                Throw New System.Exception(mymessage)
            End If

            If _isDirty = False Then
                ' Looks up the wall of the current support through its WallIndex. When that wall's
                ' UseRT_Wall is False, three specific angles are refused. The test is exact Double
                ' equality, so only inputs that convert to exactly those constants match.
                If CountryLookup.Project3D.DesignSections(Me._sectionIndex).MyWall(CountryLookup.Project3D.DesignSections(Me._sectionIndex).Supports2(Me._supportIndex).WallIndex).UseRT_Wall = False Then
                    If (myInput = NumericConstants.GetDouble2(198) Or myInput = NumericConstants.GetDouble2(721) Or myInput = NumericConstants.GetDouble2(197)) Then
                        Dim mymessage As String = "The wall type at the current support row requires a strut angle in the range plus/minus 0°-10° for plaxis (therefore the strut is more or less horizontal). The angle range for sofistik models at this row is -50°-50°."
                        MsgBox(mymessage, 0 + 0, UnitConversions.AppTitle & " Information")
                        Throw New System.Exception(mymessage)
                    End If
                End If

                ' Each of the three ranges is open at both ends and tested on its own. A value
                ' inside a range needs an OK to pass, and a value that lies in several ranges is
                ' asked about once per range.
                If myInput < NumericConstants.GetDouble2(88) And myInput > NumericConstants.GetDouble2(324) Then
                    Dim mymessage As String = "Attention: Are you sure about this angle?"
                    If MsgBox(mymessage, MsgBoxStyle.OkCancel, UnitConversions.AppTitle & " Warning") <> MsgBoxResult.Ok Then
                        Throw New System.Exception("you pressed no")
                    End If
                End If

                If myInput < NumericConstants.GetDouble2(479) And myInput > NumericConstants.GetDouble2(722) Then
                    Dim mymessage As String = "Attention: Are you sure about this angle?"
                    If MsgBox(mymessage, MsgBoxStyle.OkCancel, UnitConversions.AppTitle & " Warning") <> MsgBoxResult.Ok Then
                        Throw New System.Exception("you pressed no")
                    End If
                End If

                If myInput < NumericConstants.GetDouble2(723) And myInput > NumericConstants.GetDouble2(724) Then
                    Dim mymessage As String = "Attention: Are you sure about this angle?"
                    If MsgBox(mymessage, MsgBoxStyle.OkCancel, UnitConversions.AppTitle & " Warning") <> MsgBoxResult.Ok Then
                        Throw New System.Exception("you pressed no")
                    End If
                End If
            End If

        Catch ex As Exception
            ' Unlike the handlers in the general region, Cancel is set here, so the user cannot
            ' tab away from an invalid or refused angle.
            e.Cancel = True
            ErrorNotifier.SetError(sender, ex.Message)
        End Try
    End Sub


#Region "Rfix"


    'Rfix
    Private Sub TXT_Rfix_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles RfixTextBox.Validated
        ErrorNotifier.SetError(sender, "")
    End Sub

    'Rfix
    Private Sub TXT_Rfix_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles RfixTextBox.Validating
        ' Checks the fixation depth against three limits read from NumericConstants. Below the
        ' first limit the entry is refused outright. Above the maximum, or below the pile minimum,
        ' the user may accept a replacement value. Both later tests use the original myInput, so
        ' replacing the text does not change which prompts appear.
        Dim myInput As Double

        Dim MinPermissibleDistance As Double = NumericConstants.GetDouble2(8)
        Dim MinPermissibleDistance_Pile As Double = NumericConstants.GetDouble2(288)
        Dim MaxPermissibleDistance As Double = NumericConstants.GetDouble2(88)

        Try
            ValidateNumber(sender)
            ' The implicit String to Double conversion throws on non-numeric text. The catch then
            ' keeps focus through Cancel = True.
            myInput = sender.Text

            If myInput < MinPermissibleDistance Then
                Dim mymessage As String = "Your input is less than the fixation depth which is minimum " & CStr(MinPermissibleDistance) & " m "
                MsgBox(mymessage, 0 + 0, "Helix-Pile Warning")
                Throw New System.Exception(mymessage)
            End If


            If myInput > MaxPermissibleDistance Then
                Dim mymessage As String = vbCrLf & " Do you want to change the input from " & MinPermissibleDistance_Pile & " m to a value " & MaxPermissibleDistance & " m? "
                Dim myResult As DialogResult = MsgBox(mymessage & vbCrLf & vbCrLf & " Pressing yes will change the input to " & MaxPermissibleDistance & " m ", MsgBoxStyle.YesNo, "Helix-Pile Fixation Depth Problem")

                ' MsgBox returns a MsgBoxResult, which is stored as a DialogResult. Yes has the
                ' same value in both enums, so the comparison with vbYes works.
                If myResult = vbYes Then
                    sender.text = MaxPermissibleDistance
                End If
            End If

            If myInput < MinPermissibleDistance_Pile Then
                Dim mymessage As String = vbCrLf & " Do you want to change the input from " & MinPermissibleDistance_Pile & " m to a value " & MaxPermissibleDistance & " m? "
                Dim myResult As DialogResult = MsgBox(mymessage & vbCrLf & vbCrLf & " Pressing yes will change the input to " & MinPermissibleDistance_Pile & " m ", MsgBoxStyle.YesNo, "Helix-Pile Fixation Depth Problem")

                If myResult = vbYes Then
                    sender.text = MinPermissibleDistance_Pile
                End If
            End If

        Catch ex As Exception
            e.Cancel = True
            ErrorNotifier.SetError(sender, ex.Message)
        End Try
    End Sub

#End Region

#Region "wL_e"
    ''' <summary>
    ''' Shared by PrestressTextBox and ThermalTextBox. It clears whatever error their Validating
    ''' handlers set.
    ''' </summary>
    Private Sub TXT_wL_e_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrestressTextBox.Validated,
        ThermalTextBox.Validated
        ErrorNotifier.SetError(sender, "")
    End Sub

#End Region

#Region "Thermal"

    ''' <summary>
    ''' Only requires a number. Conversion errors keep focus in the box because Cancel is set.
    ''' </summary>
    Private Sub TXT_wL_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles PrestressTextBox.Validating
        Try
            ValidateNumber(sender)
            Dim myInputthermal As Double = sender.Text
        Catch ex As Exception
            e.Cancel = True
            ErrorNotifier.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same numeric-only check for the thermal input.
    ''' </summary>
    Private Sub TXT_thermal_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ThermalTextBox.Validating
        Try
            ValidateNumber(sender)
            Dim mythermal As Double = sender.Text
        Catch ex As Exception
            e.Cancel = True
            ErrorNotifier.SetError(sender, ex.Message)
        End Try
    End Sub


#End Region

#Region "chk_Active"
    ''' <summary>
    ''' Checking enables the active group except in ModeSelector mode 4. Unchecking disables it and
    ''' clears AdjustPrestressCheckBox. That change in turn runs its CheckedChanged handler, which
    ''' disables PrestressTextBox2.
    ''' </summary>
    Private Sub CHK_Active_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ActiveCheckBox.CheckedChanged
        If ActiveCheckBox.Checked Then
            If ModeSelector.SelectedIndex <> 4 Then
                ActiveGroupBox.Enabled = True
                ActiveGroupBox.Enabled = True
            End If
        Else
            ActiveGroupBox.Enabled = False
            ActiveGroupBox.Enabled = False
            AdjustPrestressCheckBox.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Keeps PrestressTextBox2 usable only while the adjustment box is ticked.
    ''' </summary>
    Private Sub CHK_AdjustPrestress_CheckedChanged_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles AdjustPrestressCheckBox.CheckedChanged
        If AdjustPrestressCheckBox.Checked Then
            PrestressTextBox2.Enabled = True
        Else
            PrestressTextBox2.Enabled = False
        End If
    End Sub

#End Region

#Region "Section or Row has changed"

    ''' <summary>
    ''' Called with the tieback option's checked state rather than through Handles. When checked, it
    ''' refills IndexComboBox, restores the previous selection and sets control states. The source
    ''' list is Slots when the pile check is off. When it is on, the source is ExtraSettings if
    ''' IsHelicalCheckBox is ticked, and Slots otherwise.
    ''' </summary>
    Private Sub RB_Tieback_CheckedChanged(isChecked As Boolean)

        If isChecked Then
            Dim NrBraceStrutTable As Integer
            Dim MySectionIndex As Integer = _sectionIndex
            ' A negative section index falls back to section 0 for every lookup in this procedure.
            If MySectionIndex < 0 Then MySectionIndex = 0

            AdjustGroupBox.Visible = False
            IndexComboBox.Items.Clear()

            If CountryLookup.Project3D.DesignSections(MySectionIndex).ShapeType = 3 Then
                AdjustPanel.Visible = True
            End If

            If CodeTables.IsPileCheckEnabled Then
                IsHelicalCheckBox.Enabled = True
            Else
                IsHelicalCheckBox.Enabled = False
            End If

            ShowStrutSlabBoxes(True, True, True, True)           '/// displays the hide/show results box and hide/show load box
            SectionGroup11.Visible = True

            Try
                If Not CodeTables.IsPileCheckEnabled Then
                    ' GetUpperBound(0) is the last valid index, or -1 for an empty array. In that
                    ' case nothing is added, the fallback SelectedIndex = 0 throws, and the empty
                    ' Catch skips every remaining assignment in the block.
                    NrBraceStrutTable = CountryLookup.Project3D.Slots.GetUpperBound(0)
                    For i As Integer = 0 To NrBraceStrutTable
                        Me.IndexComboBox.Items.Add(CountryLookup.Project3D.Slots(i).Name)
                    Next
                Else
                    If IsHelicalCheckBox.Checked Then
                        NrBraceStrutTable = CountryLookup.Project3D.ExtraSettings.GetUpperBound(0)
                        For i As Integer = 0 To NrBraceStrutTable
                            Me.IndexComboBox.Items.Add(CountryLookup.Project3D.ExtraSettings(i).Name)
                        Next
                    Else
                        NrBraceStrutTable = CountryLookup.Project3D.Slots.GetUpperBound(0)
                        For i As Integer = 0 To NrBraceStrutTable
                            ' Writes a default name into the project's Slots entry itself, so it
                            ' persists beyond this list. For example, an unnamed slot 3 becomes
                            ' "Table", two tabs, then "3".
                            If CountryLookup.Project3D.Slots(i).Name = "" Then CountryLookup.Project3D.Slots(i).Name = "Table" & vbTab & vbTab & i

                            Me.IndexComboBox.Items.Add(CountryLookup.Project3D.Slots(i).Name)
                        Next
                    End If

                    IsHelicalCheckBox.Visible = True
                End If

                '/// Assign last selected row
                If _modeIndex <= NrBraceStrutTable Then
                    ' The stored index is reused only if it does not exceed the list's upper
                    ' bound. For example, with an upper bound of 4 and _modeIndex 6, the selection
                    ' falls back to 0.
                    Me.IndexComboBox.SelectedIndex = _modeIndex
                Else
                    Me.IndexComboBox.SelectedIndex = 0
                End If

                EnableGRBoxes(True)

                If Me._currentSettings.WallIndex >= 0 Then
                    ' Shows the sum of the wall's X and its WallWidth(). This is skipped when the
                    ' support has no wall, meaning a negative WallIndex.
                    Me.RtWallBox.Text = CountryLookup.Project3D.DesignSections(MySectionIndex).Walls(Me._currentSettings.WallIndex).MyWall.X + CountryLookup.Project3D.DesignSections(MySectionIndex).Walls(Me._currentSettings.WallIndex).MyWall.WallWidth()
                End If
                Me.LfixTextBox.Enabled = True
                Me.LeftOffsetTextBox.Enabled = True
                Me.IndexComboBox.Enabled = True
                Me.NonLinearCheckBox.Enabled = False
                Me.AngleTextBox.Enabled = True
                Me.PrestressTextBox.Enabled = False
                Me.PositionGroupBox.Enabled = False
                Me.ForceCheckBox.Checked = False
                Me.ForceCheckBox.Enabled = False
                Me.PrestressTextBox.Enabled = False
                Me.KeyInputOne.Enabled = False
                Me.EditButton.Enabled = True
                Me.ActiveGroupBox.Enabled = True

                ' The spring panel appears for sections that use springs or FE.
                If CountryLookup.Project3D.DesignSections(MySectionIndex).UseSprings Or CountryLookup.Project3D.DesignSections(MySectionIndex).UseFE() Then
                    Me.SpringPanel.Visible = True
                Else
                    Me.SpringPanel.Visible = False
                End If

            Catch ex As Exception
            End Try

            ' These steps run even if the Try block failed partway.
            FixedCheckBox.Enabled = False
            ModGroup.Enabled = False

            If (CountryLookup.Project3D.DesignSections(MySectionIndex).UseSprings Or CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).UseFE()) AndAlso CountryLookup.Project3D.DesignSections(MySectionIndex).UseRightWall Then
                ' For right-wall sections, the spring panel is hidden only when the support spans
                ' two different walls. For example, WallIndex 0 with WallIndexEnd 1 hides it,
                ' while equal indices or a negative WallIndexEnd show it.
                If (Me._currentSettings.WallIndexEnd < 0) = False And (Me._currentSettings.WallIndex < 0) = False And (Me._currentSettings.WallIndex = Me._currentSettings.WallIndexEnd) = False Then
                    SpringPanel.Visible = False
                Else
                    SpringPanel.Visible = True
                End If
            End If

            DepthNumericUpDown.Enabled = False
            ' ModeDropDown follows DepthNumericUpDown's Enabled state, so the depth control must
            ' be set first.
            ModeDropDown.Enabled = DepthNumericUpDown.Enabled
            ' Code 0 selects the tieback case in DisableNotApplicableItemsForTwoWalls. That call
            ' can re-enable or disable AngleTextBox and LeftOffsetTextBox for right-wall sections,
            ' overriding the settings above.
            DisableNotApplicableItemsForTwoWalls(0, Me._currentSettings)
            ElementPanel.Visible = CountryLookup.Project3D.DesignSections(MySectionIndex).UseSprings
            If CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).UseFE() Then
                ElementPanel.Visible = False
            End If
        Else
            ' Leaving tieback mode hides the helical option and the section type selector.
            IsHelicalCheckBox.Enabled = False
            IsHelicalCheckBox.Visible = False
            SectionTypeCombo.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Called with the strut option's checked state. SectionTypeCombo chooses the list: index 0
    ''' uses Corners, 1 uses Hangers and 2 uses Stiffeners. Any other index adds no items, and
    ''' NrBraceStrutTable then stays 0.
    ''' </summary>
    Private Sub RB_Strut_CheckedChanged(isChecked As Boolean)
        Dim NrBraceStrutTable As Integer

        If isChecked = True Then
            PinCheckBox.Visible = True
            SectionGroup11.Visible = True

            Dim MySectionIndex2 As Integer = _sectionIndex
            If MySectionIndex2 < 0 Then MySectionIndex2 = 0
            ShowStrutSlabBoxes(True, False, True, False) '// displays the hide/show results box and hide/show load box
            If CountryLookup.Project3D.DesignSections(MySectionIndex2).ShapeType = 3 Then AdjustPanel.Visible = True

            AdjustGroupBox.Visible = True
            IndexComboBox.Items.Clear()
            Try
                SectionTypeCombo.Visible = True
                Select Case SectionTypeCombo.SelectedIndex
                    Case 0
                        ' Count - 1 is the last index, so an empty collection gives -1 and the
                        ' loop adds nothing.
                        NrBraceStrutTable = CountryLookup.Project3D.Corners.Count - 1
                        For i As Integer = 0 To NrBraceStrutTable
                            IndexComboBox.Items.Add(CountryLookup.Project3D.Corners(i).name)
                        Next

                    Case 2
                        NrBraceStrutTable = CountryLookup.Project3D.Stiffeners.Count - 1
                        For i As Integer = 0 To NrBraceStrutTable
                            IndexComboBox.Items.Add(CountryLookup.Project3D.Stiffeners(i).Name)
                        Next

                    Case 1
                        NrBraceStrutTable = CountryLookup.Project3D.Hangers.Count - 1
                        For i As Integer = 0 To NrBraceStrutTable
                            IndexComboBox.Items.Add(CountryLookup.Project3D.Hangers(i).Name)
                        Next

                End Select

                If _modeIndex <= NrBraceStrutTable Then
                    IndexComboBox.SelectedIndex = _modeIndex
                Else
                    IndexComboBox.SelectedIndex = 0
                End If

                EnableGRBoxes(True)
                ' Unlike the tieback case, WallIndex is not checked here. An invalid index throws
                ' into the empty Catch, and the remaining control settings are skipped.
                RtWallBox.Text = CountryLookup.Project3D.DesignSections(MySectionIndex2).Walls(Me._currentSettings.WallIndex).MyWall.X + CountryLookup.Project3D.DesignSections(MySectionIndex2).Walls(Me._currentSettings.WallIndex).MyWall.WallWidth()

                LfixTextBox.Enabled = False
                LeftOffsetTextBox.Enabled = True
                IndexComboBox.Enabled = True
                NonLinearCheckBox.Enabled = False
                AngleTextBox.Enabled = False
                PrestressTextBox.Enabled = False
                PositionGroupBox.Enabled = True
                LuHLabel.Visible = True
                LuHTextBox.Visible = True
                DetailLabel05.Visible = True
                ForceCheckBox.Enabled = True
                PrestressTextBox.Enabled = False
                KeyInputOne.Enabled = False
                EditButton.Enabled = True
                ActiveGroupBox.Enabled = True
                FixedCheckBox.Visible = True
                ModGroup.Enabled = False

                ' When a right-wall section's support joins two different walls, the fixed option
                ' is hidden. The spring-related ModGroup is then enabled if the section uses
                ' springs, overriding the False set just above.
                If CountryLookup.Project3D.DesignSections(MySectionIndex2).UseRightWall AndAlso ((Me._currentSettings.WallIndexEnd < 0) = False And (Me._currentSettings.WallIndex < 0) = False And (Me._currentSettings.WallIndex = Me._currentSettings.WallIndexEnd) = False) Then
                    FixedCheckBox.Visible = False
                    If CountryLookup.Project3D.DesignSections(MySectionIndex2).UseSprings Then
                        ModGroup.Enabled = True
                    End If
                End If

                SpringPanel.Visible = False
                DepthNumericUpDown.Enabled = False
                ModeDropDown.Enabled = DepthNumericUpDown.Enabled
                ' Code 1 selects the strut case in DisableNotApplicableItemsForTwoWalls.
                DisableNotApplicableItemsForTwoWalls(1, Me._currentSettings)
                ElementPanel.Visible = CountryLookup.Project3D.DesignSections(MySectionIndex2).UseSprings
                SectionTypeCombo.Visible = True
            Catch ex As Exception
            End Try

            ' Placed after the Try, so the angle box ends disabled even when the block above
            ' failed.
            AngleTextBox.Enabled = False
        Else
            PinCheckBox.Visible = False
        End If

        ' Follows isChecked in both branches.
        ActiveLabel.Visible = isChecked

    End Sub

#End Region

End Class
