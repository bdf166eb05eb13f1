Partial Public Class FRM_SeismicNew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Validates the inputs, runs one of two solver routines chosen by displacementType, and writes
    ''' the displacements and Ax. It then back-computes R as MomentDepth * S * g * MomentTop / Ax:
    ''' these are the same four boxes BTN_ComputeAx_Click multiplies, so R reproduces the solver's
    ''' Ax. Example: a product of 2.88 with Ax 1.44 puts 2 in OutputBox. Each failed check sets
    ''' errorString and focusField, then throws to the shared Catch.
    ''' </summary>
    Private Sub Calc_aX_Displacement(ByVal displacementType As Integer)
        Dim focusField As Integer = 1
        ' The caption is decoded before the Try, so the Catch can always use it.
        Dim errorCaption As String = StringResources.Decode("", 60425)
        Dim errorString As String

        Dim dx As Double
        Dim ddx As Double
        Dim axR As Double
        Dim g As Double
        Dim Ag As Double
        Dim S As Double
        Dim MomentDepth As Double
        Dim MomentTop As Double
        Dim hPressure As Double
        Dim depth As Double
        Try
            MomentDepth = CDbl(BaseValueBox.Text)
            S = CDbl(ParameterFourBox.Text)
            MomentTop = CDbl(ParameterThreeBox.Text)
            hPressure = CDbl(OutputBox.Text)
            g = CDbl(CoefficientBox.Text)
            Ag = CDbl(DxBox.Text)
            ' Each guard compares its input exactly against a value from NumericConstants. Ag is
            ' tested first and leaves focusField at its default of 1, which the Catch maps to
            ' DxBox.
            If Ag = NumericConstants.GetDouble(8) Then
                errorString = StringResources.Decode("", 60226)
                errorString += StringResources.Decode("", 61232)
                Throw New Exception
            End If
            If MomentDepth = NumericConstants.GetDouble(8) Then
                focusField = NumericConstants.GetInt(3)
                errorString = StringResources.Decode("", 60364)
                errorString += StringResources.Decode("", 61232)
                Throw New Exception
            End If
            If S = NumericConstants.GetDouble(8) Then
                focusField = NumericConstants.GetInt(2)
                errorString = StringResources.Decode("", 63455)
                errorString += StringResources.Decode("", 61232)
                Throw New Exception
            End If
            If hPressure = NumericConstants.GetDouble(8) Then
                focusField = NumericConstants.GetInt(15)
                errorString = StringResources.Decode("", 62193)
                errorString += StringResources.Decode("", 61232)
                Throw New Exception
            End If

            ' DepthBox is read only after all four guards pass. Unreadable depth text therefore
            ' reaches the Catch with focusField still 1 and an unset errorString.
            depth = CDbl(DepthBox.Text)
            ' Type 0 calls Ax_FromEC8_DxAllow and type 1 calls Ax_FromLiaoWhitman_DxAllow. Both
            ' get the same arguments, including dx and ddx, which are displayed after the call.
            Select Case displacementType
                Case 0
                    axR = SeismicCalculations.EquilibriumSolver.Ax_FromEC8_DxAllow(Ag, S, hPressure, g, MomentDepth, depth, dx, ddx, CountryLookup.Project3D.GeneralInfo.UnitSystem, MomentTop)
                Case 1
                    axR = SeismicCalculations.EquilibriumSolver.Ax_FromLiaoWhitman_DxAllow(Ag, S, hPressure, g, MomentDepth, depth, dx, ddx, CountryLookup.Project3D.GeneralInfo.UnitSystem, MomentTop)
            End Select

            ' Rounding uses the decimal count from NumericConstants.GetInt(2), the same lookup as
            ' the focus code for ParameterFourBox.
            DisplacementXTextBox.Text = Math.Round(dx, NumericConstants.GetInt(2))
            DisplacementYTextBox.Text = Math.Round(ddx, NumericConstants.GetInt(2))
            AxResultBox.Text = Math.Round(axR, NumericConstants.GetInt(2))

            ' hPressure is reused here for the back-computed value, not the input read earlier.
            ' The new value replaces the user's entry in OutputBox.
            hPressure = MomentDepth * S * g * MomentTop / axR

            hPressure = Math.Round(hPressure, NumericConstants.GetInt(2))
            OutputBox.Text = hPressure
        Catch MyEx As Exception

            ' The focus codes match those set in the Try: 1 for DxBox, GetInt(3) for BaseValueBox,
            ' GetInt(2) for ParameterFourBox and GetInt(15) for CoefficientBox.
            MsgBox(errorString, MsgBoxStyle.OkOnly, errorCaption)
            If focusField = 1 Then
                DxBox.Focus()
            End If
            If focusField = NumericConstants.GetInt(3) Then
                BaseValueBox.Focus()
            End If
            If focusField = NumericConstants.GetInt(2) Then
                ParameterFourBox.Focus()
            End If
            If focusField = NumericConstants.GetInt(15) Then
                CoefficientBox.Focus()
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds a combo's list for the selected code. The clear has its own Try so a failure there
    ''' does not stop the refill. Index 0 adds one entry, 1 adds six, and 2 or any other index
    ''' leaves the list empty. CurrentComboBox is typed Object, so Items resolves at run time.
    ''' </summary>
    Private Sub UpdateSoilTypeClassForCode(ByRef EC8Type As Integer, ByRef CurrentComboBox As Object)
        Try
            CurrentComboBox.Items.Clear()
        Catch ex As Exception

        End Try

        Try
            Select Case EC8Type
                Case 0
                    CurrentComboBox.Items.Add(StringResources.Decode("", 58740))

                Case 1
                    CurrentComboBox.Items.Add(StringResources.Decode("", 58740))
                    CurrentComboBox.Items.Add(StringResources.Decode("", 62663))
                    CurrentComboBox.Items.Add(StringResources.Decode("", 58418))
                    CurrentComboBox.Items.Add(StringResources.Decode("", 60850))
                    CurrentComboBox.Items.Add(StringResources.Decode("", 60812))
                    CurrentComboBox.Items.Add(StringResources.Decode("", 61506))
                Case 2
            End Select
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' The list is rebuilt first, then a fixed decoded placeholder is written as the combo text.
    ''' Code index 1 hides ActionGroup. Any other index shows it and moves a checked
    ''' BuildingCodeRadio over to UserDefinedRadio.
    ''' </summary>
    Private Sub LST_EQ_Code_SelectionChanged(sender As Object, e As EventArgs) Handles CodeSelectionCombo.SelectedValueChanged
        Try

            Dim EC8Type As Integer
            EC8Type = CodeSelectionCombo.SelectedIndex
            UpdateSoilTypeClassForCode(EC8Type, SoilClassCombo)
            SoilClassCombo.Text = StringResources.Decode("", 62243)

            Select Case EC8Type
                Case 1
                    ActionGroup.Visible = False
                Case Else
                    ActionGroup.Visible = True
                    If BuildingCodeRadio.Checked = True Then
                        UserDefinedRadio.Checked = True

                    End If
            End Select


            ' If no mode radio is checked, UserDefinedRadio becomes the default, so one mode is
            ' always active after a code change.
            If UserDefinedRadio.Checked = False And RichardsElmsRadio.Checked = False And LiaoWhitmanRadio.Checked = False And BuildingCodeRadio.Checked = False Then

                UserDefinedRadio.Checked = True
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same steps as the SelectedValueChanged handler but with a different placeholder text, and
    ''' without the fallback that checks UserDefinedRadio.
    ''' </summary>
    Private Sub LST_EQ_Code_SelectionValueChanged(sender As Object, e As EventArgs) Handles CodeSelectionCombo.ValueMemberChanged
        Try
            Dim EC8Type As Integer
            EC8Type = CodeSelectionCombo.SelectedIndex
            UpdateSoilTypeClassForCode(EC8Type, SoilClassCombo)
            SoilClassCombo.Text = StringResources.Decode("", 62795)
            Select Case EC8Type
                Case 1
                    ActionGroup.Visible = False
                Case Else
                    ActionGroup.Visible = True
                    If BuildingCodeRadio.Checked = True Then
                        UserDefinedRadio.Checked = True

                    End If
            End Select
        Catch ex As Exception

        End Try
    End Sub


    Private Sub CHK_EQ_UseCodeAx_CheckedChanged(sender As Object, e As EventArgs) Handles UseCodeCheck.CheckedChanged

        ' Both code combos follow the checkbox, so they are editable only while code-based input
        ' is on.
        CodeSelectionCombo.Enabled = UseCodeCheck.Checked
        SoilClassCombo.Enabled = UseCodeCheck.Checked


        Dim soil As Double = CDbl(CodeValueTextBox.Text)
        ' Turning the option on with code index 1 while CodeValueTextBox differs from the
        ' NumericConstants value shows a message and resets the box to 1. And evaluates every
        ' operand, so the conversion above runs in all cases.
        If UseCodeCheck.Checked And CodeSelectionCombo.SelectedIndex = 1 And (soil = NumericConstants.GetDouble(9)) = False Then
            Dim TXT As String = StringResources.Decode("", 58564)
            MsgBox(TXT, MsgBoxStyle.OkOnly, StringResources.Decode("", 62421))
            CodeValueTextBox.Text = 1
        End If

    End Sub


    Private Sub BTN_EQ_St_Click(sender As Object, e As EventArgs) Handles EqStateButton.Click
        Dim loc As Point
        Try
            ' Property values of the sender, and of a property it exposes, are read by name
            ' through CallByName. The result is offset by the two containers plus a gap from
            ' NumericConstants.GetInt(15), and AnchorContextMenu opens there.
            loc.X = AnchorGroup.Location.X + ColumnGroupInner.Location.X + CallByName(CallByName(sender, StringResources.Decode("", 62935), CallType.Get), StringResources.Decode("", 57492), CallType.Get) + CallByName(sender, StringResources.Decode("", 58449), CallType.Get) + NumericConstants.GetInt(15)
            loc.Y = AnchorGroup.Location.Y + ColumnGroupInner.Location.Y + CallByName(CallByName(sender, StringResources.Decode("", 57769), CallType.Get), StringResources.Decode("", 62049), CallType.Get)
            AnchorContextMenu.Show(Me, loc)
        Catch

        End Try
    End Sub

    Private Sub S_TopoA_Click(sender As Object, e As EventArgs) Handles TopoAItemOne.Click, TopoAItemTwo.Click, TopoAItemThree.Click, TopoAItemFour.Click
        Try

            Dim topoValue As Double
            ' TopoA is read from the sender at run time. An item without that member throws, and
            ' the empty Catch leaves ParameterThreeBox untouched.
            topoValue = sender.TopoA
            ParameterThreeBox.Text = topoValue

        Catch

        End Try
    End Sub

    ''' <summary>
    ''' The four mode radios exclude each other by hand: each one, when checked, unchecks the other
    ''' three. Those unchecks fire the others' CheckedChanged, which do nothing when Checked is
    ''' False. User-defined mode enables only CodeDetailsGroup.
    ''' </summary>
    Private Sub RB_R_User_CheckedChanged(sender As Object, e As EventArgs) Handles UserDefinedRadio.CheckedChanged
        If UserDefinedRadio.Checked = True Then
            CodeDetailsGroup.Enabled = True
            ActionGroup.Enabled = False

            ColumnGroupRight.Visible = False
            ActionGroup.Visible = False
            ColumnGroupRight.Visible = False

            RichardsElmsRadio.Checked = False
            LiaoWhitmanRadio.Checked = False
            BuildingCodeRadio.Checked = False

        End If
    End Sub

    ''' <summary>
    ''' Richards-Elms and Liao-Whitman set identical panel states and show ColumnGroupRight, which
    ''' holds the displacement inputs.
    ''' </summary>
    Private Sub RB_R_RichardsElms_CheckedChanged(sender As Object, e As EventArgs) Handles RichardsElmsRadio.CheckedChanged
        If RichardsElmsRadio.Checked = True Then
            CodeDetailsGroup.Enabled = False
            ColumnGroupRight.Enabled = True
            ActionGroup.Enabled = False

            ColumnGroupRight.Visible = True
            ActionGroup.Visible = False

            UserDefinedRadio.Checked = False
            LiaoWhitmanRadio.Checked = False
            BuildingCodeRadio.Checked = False

        End If
    End Sub

    Private Sub RB_R_LiaoWhitman_CheckedChanged(sender As Object, e As EventArgs) Handles LiaoWhitmanRadio.CheckedChanged
        If LiaoWhitmanRadio.Checked = True Then
            CodeDetailsGroup.Enabled = False
            ColumnGroupRight.Enabled = True
            ActionGroup.Enabled = False

            ColumnGroupRight.Visible = True
            ActionGroup.Visible = False

            UserDefinedRadio.Checked = False
            RichardsElmsRadio.Checked = False
            BuildingCodeRadio.Checked = False

        End If
    End Sub

    Private Sub RB_R_BuildingCode_CheckedChanged(sender As Object, e As EventArgs) Handles BuildingCodeRadio.CheckedChanged
        ' ActionGroup is moved onto ColumnGroupRight's location, so the two share one spot and
        ' only one is shown at a time.
        If BuildingCodeRadio.Checked = True Then

            ActionGroup.Location = ColumnGroupRight.Location

            Dim Enable1 As Boolean = False
            Dim Enable2 As Boolean = False
            Dim Enable3 As Boolean = False

            ' Nothing changes unless UseCodeCheck is on. In that case code index 0 or 2 enables
            ' CodeDetailsGroup, and index 1 enables ActionGroup and ManualTextBox. Enable2 is
            ' never set True, so ColumnGroupRight ends hidden.
            If UseCodeCheck.Checked = True Then
                UserDefinedRadio.Checked = False
                RichardsElmsRadio.Checked = False
                LiaoWhitmanRadio.Checked = False

                Try
                    Select Case CodeSelectionCombo.SelectedIndex
                        Case 0

                            Enable1 = True
                        Case 1

                            Enable3 = True
                        Case 2

                            Enable1 = True

                    End Select
                Catch ex As Exception

                End Try
                CodeDetailsGroup.Enabled = Enable1
                ColumnGroupRight.Enabled = Enable2
                ActionGroup.Enabled = Enable3
                ColumnGroupRight.Visible = Enable2
                ActionGroup.Visible = Enable3
                ManualTextBox.Enabled = Enable3
            End If
        End If
    End Sub
    ''' <summary>
    ''' Does the same as the CheckedChanged handler but without the UseCodeCheck gate. Setting
    ''' Checked True first may fire that handler, and the layout here then runs regardless.
    ''' </summary>
    Private Sub RB_R_BuildingCode_Click(sender As Object, e As EventArgs) Handles BuildingCodeRadio.Click
        BuildingCodeRadio.Checked = True
        RichardsElmsRadio.Checked = False
        LiaoWhitmanRadio.Checked = False
        UserDefinedRadio.Checked = False
        ActionGroup.Location = ColumnGroupRight.Location

        Dim Enable1 As Boolean = False
        Dim Enable2 As Boolean = False
        Dim Enable3 As Boolean = False

        UserDefinedRadio.Checked = False
        RichardsElmsRadio.Checked = False
        LiaoWhitmanRadio.Checked = False

        Try
            Select Case CodeSelectionCombo.SelectedIndex
                Case 0

                    Enable1 = True
                Case 1

                    Enable3 = True
                Case 2

                    Enable1 = True

            End Select
        Catch ex As Exception

        End Try
        CodeDetailsGroup.Enabled = Enable1
        ColumnGroupRight.Enabled = Enable2
        ActionGroup.Enabled = Enable3
        ColumnGroupRight.Visible = Enable2
        ActionGroup.Visible = Enable3
        ManualTextBox.Enabled = Enable3

    End Sub
    ''' <summary>
    ''' Handles both CheckedChanged and Click, so a click can run it twice; the steps give the same
    ''' result each time. A rigid wall forces R to 1 in OutputBox, matching BTN_ComputeAx_Click's R
    ''' = 1 when the wall is not flexible.
    ''' </summary>
    Private Sub RB_Wall_Rigid_CheckedChanged(sender As Object, e As EventArgs) Handles WallRigidRadio.CheckedChanged, WallRigidRadio.Click
        If WallRigidRadio.Checked = True Then
            OutputBox.Text = 1
            FlexibleDetailsGroup.Enabled = False
            FlexibleOptionsGroup.Enabled = False
            RigidPanel.Visible = True
            FirstPanel.Visible = False
            WallFlexibleRadio.Checked = False
            ResultsGroup.Enabled = True
            FirstOptionRadio.Enabled = True
            RigidOptionTwoRadio.Enabled = True
            AlluvialOption.Enabled = True
        End If
    End Sub
    Private Sub RB_Wall_Flexible_CheckedChanged(sender As Object, e As EventArgs) Handles WallFlexibleRadio.CheckedChanged, WallFlexibleRadio.Click
        If WallFlexibleRadio.Checked = True Then
            FlexibleDetailsGroup.Enabled = True
            FlexibleOptionsGroup.Enabled = True
            RigidPanel.Visible = False
            FirstPanel.Visible = True
            WallRigidRadio.Checked = False
            ' FactorComboBox index 0 re-enables the three option radios. The index from
            ' NumericConstants.GetInt(15) enables FlexibleWallGroup and disables both flexible
            ' groups. Other indexes leave those controls as they were.
            Select Case FactorComboBox.SelectedIndex
                Case 0
                    FirstOptionRadio.Enabled = True
                    RigidOptionTwoRadio.Enabled = True
                    AlluvialOption.Enabled = True

                Case NumericConstants.GetInt(15)
                    FlexibleWallGroup.Enabled = True
                    FlexibleOptionsGroup.Enabled = False
                    FlexibleDetailsGroup.Enabled = False

            End Select

        End If
    End Sub


    Private Sub CHK_ItaManual_CheckedChanged(sender As Object, e As EventArgs) Handles ItaManualCheck.CheckedChanged
        Try
            ' ItaManualTextBox is the liquid-limit input read by BTN_R_DM08_ITA_Calc_Clicked.
            ItaManualTextBox.Enabled = (ItaManualCheck.Checked)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub LST_EQ_Code_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CodeSelectionCombo.SelectedIndexChanged
        Dim EC8Type As Integer
        Dim noArgs As EventArgs = Nothing
        ' The building-code handler is called directly with Nothing args, which it does not use.
        ' The visibility Select runs after it, so its ActionGroup.Visible assignment wins.
        If UseCodeCheck.Checked = True Then
            Try

                EC8Type = CodeSelectionCombo.SelectedIndex
                RB_R_BuildingCode_CheckedChanged(sender, noArgs)
                Select Case EC8Type
                    Case 1
                        ActionGroup.Visible = False
                    Case Else
                        ActionGroup.Visible = True
                        If BuildingCodeRadio.Checked = True Then
                            UserDefinedRadio.Checked = True

                        End If
                End Select
                If UserDefinedRadio.Checked = False And RichardsElmsRadio.Checked = False And LiaoWhitmanRadio.Checked = False And BuildingCodeRadio.Checked = False Then

                    UserDefinedRadio.Checked = True
                End If
            Catch ex As Exception

            End Try
        End If
        ' Always called. When UseCodeCheck is off, EC8Type stays 0, so CodeOptionsChanged1 hides
        ' every code-dependent menu item.
        CodeOptionsChanged1(EC8Type)

    End Sub

End Class
