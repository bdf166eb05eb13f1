''' <summary>
''' A modal dialog for editing a list of segmental joints, working on copies in L until the user
''' confirms. The constructor clones each caller's joint into L, lists the names in JointList in the
''' same order, picks the start selection, then blocks in ShowDialog. Selecting an entry loads that
''' joint into the controls through UpdateFRM, and each Validated, commit or click handler writes
''' one control's value back to L at JointList.SelectedIndex, swallowing any exception. Add, Clone
''' and Delete change L and JointList together so the two stay index-aligned. Only when OK set
''' GetVals does the constructor replace the caller's list with clones of L.
''' </summary>
Public Class FRM_SegmentalJoint
    ''' <summary>
    ''' Set to True only by the OK handler and read by the constructor after ShowDialog returns, so
    ''' Cancel or closing the window leaves the caller's list untouched.
    ''' </summary>
    Public GetVals As Boolean
    ''' <summary>
    ''' Working copies of the joints being edited; entry i always belongs to JointList item i.
    ''' </summary>
    Private L As New List(Of SegmentalJointTools.SegmentalJoint)
    ''' <summary>
    ''' arg is changed in place only on OK; index picks the entry selected at start, and a negative
    ''' value falls back to the first entry.
    ''' </summary>
    Friend Sub New(ByRef arg As List(Of SegmentalJointTools.SegmentalJoint), ByRef index As Integer)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        For Each SJv In arg
            ' Clones are edited so that nothing reaches the caller's objects until OK is pressed.
            L.Add(SJv.Clone(True))
        Next
        For Each SJv In arg
            ' Names are added in the same order as L so a list index can be used directly on L.
            JointList.Items.Add(SJv.Name)
        Next
        If index >= 0 Then
            ' The index is clamped to the last item, e.g. index 5 with 3 joints selects item 2;
            ' setting SelectedIndex raises SelectedIndexChanged, which loads that joint into the
            ' controls.
            JointList.SelectedIndex = Math.Min(index, JointList.Items.Count - 1)
            DeleteButton.Enabled = True
            CloneButton.Enabled = True
        Else
            ' With no requested index the first joint is selected when one exists; an empty list
            ' leaves nothing selected.
            If JointList.Items.Count > 0 Then JointList.SelectedIndex = 0
        End If

        ' Runs after the selection above, so the joint values are already loaded when the unit
        ' labels are filled.
        UpdateMyUnits(CountryLookup.Project3D.GeneralInfo)
        PropertiesGroup.Visible = True
        ' Blocks until OK or Cancel calls Hide, which ends the modal loop and lets the code below
        ' run.
        ShowDialog()
        If GetVals Then
            ' The caller's list is cleared and refilled with clones of L, so it takes the dialog's
            ' count and order, including added and deleted joints.
            arg.Clear()
            For Each SJv In L
                arg.Add(SJv.Clone(True))
            Next
        End If
    End Sub


    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        ' Must be set before Hide, because Hide lets ShowDialog return to the constructor, which
        ' then reads this flag.
        GetVals = True
        Hide()
    End Sub
    Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Hide()
    End Sub
    ''' <summary>
    ''' Every unit label gets the same GI.Finish text.
    ''' </summary>
    Private Sub UpdateMyUnits(ByRef GI As ProjectInfoHelper.ProjectInfo2)
        InternalTLabel.Text = GI.Finish
        InternalHrTitleLabel.Text = GI.Finish
        InternalSlantLabel.Text = GI.Finish
        ExternalTLabel.Text = GI.Finish
        ExternalHrLabel.Text = GI.Finish
        ExternalSlantInLabel.Text = GI.Finish
        ExternalSlantOutLabel.Text = GI.Finish
        ExternalHstLabel.Text = GI.Finish
        JointLLabel.Text = GI.Finish
        ExternalTOutLabel.Text = GI.Finish
        InternalChamferLabel.Text = GI.Finish
        InternalChamferOffsetLabel.Text = GI.Finish
        ExternalHInsertLabel.Text = GI.Finish
        ExternalTInsertLabel.Text = GI.Finish
        ExternalChamferLabel.Text = GI.Finish
        ConvexLabel.Text = GI.Finish
    End Sub
    Private Sub LST_SelectedIndexChanged(sender As Object, e As EventArgs) Handles JointList.SelectedIndexChanged
        ' SelectedIndex is -1 when nothing is selected, for example after the last joint is
        ' deleted.
        Dim items = JointList.SelectedIndex
        If items < 0 Then
            PropertiesGroup.Enabled = False
            CloneButton.Enabled = False
            DeleteButton.Enabled = False
            Exit Sub
        End If
        PropertiesGroup.Enabled = True
        ' UpdateFRM sets control values in code; combo box SelectionChangeCommitted and check box
        ' Click do not fire for such changes, so loading does not write back through those
        ' handlers.
        UpdateFRM(L(items))
        CloneButton.Enabled = True
        DeleteButton.Enabled = True
    End Sub
    Private Sub BTN_ADD_Click(sender As Object, e As EventArgs) Handles AddButton.Click
        Dim tmp As New SegmentalJointTools.SegmentalJoint(False)
        ' A new joint copies the values of the last joint when one exists; otherwise it comes from
        ' the constructor with False.
        If L.Count > 0 Then tmp = L(L.Count - 1).Clone(False)
        tmp.TAG = SegmentalJointTools.SegmentalJoint.GetNextTag()
        ' The name comes from the count, so with three joints the new one is "Section_4"; it is
        ' not checked against existing names.
        tmp.Name = "Section_" & (L.Count + 1)
        L.Add(tmp)
        JointList.Items.Add(tmp.Name)
        ' Selecting the new entry raises SelectedIndexChanged and loads it into the controls.
        JointList.SelectedIndex = JointList.Items.Count - 1
        DeleteButton.Enabled = True
        CloneButton.Enabled = True
    End Sub
    Private Sub BTN_DELETE_Click(sender As Object, e As EventArgs) Handles DeleteButton.Click
        Dim items = JointList.SelectedIndex
        If items < 0 Then Exit Sub
        ' Removing at the same index from both L and JointList keeps them aligned.
        L.RemoveAt(items)
        JointList.Items.RemoveAt(items)
        If JointList.Items.Count > 0 Then
            ' The previous entry is selected, or the new first one: deleting item 2 of 3 selects
            ' 1, deleting item 0 of 3 selects 0.
            JointList.SelectedIndex = Math.Max(items - 1, 0)
        Else
            DeleteButton.Enabled = False
            CloneButton.Enabled = False
            JointList.Enabled = False
            PropertiesGroup.Enabled = False
        End If
    End Sub
    Private Sub BTN_Clone_Click(sender As Object, e As EventArgs) Handles CloneButton.Click
        Dim items = JointList.SelectedIndex
        If items < 0 Then Exit Sub
        If L.Count = 0 Then Exit Sub
        Dim tmp As New SegmentalJointTools.SegmentalJoint(False)
        ' The selected joint's values are copied with Clone(False), as in Add.
        tmp = L(items).Clone(False)
        ' The tag here comes from Panel2.GetNextTag, while Add uses SegmentalJoint.GetNextTag.
        tmp.TAG = SegmentalJointTools.Panel2.GetNextTag()
        tmp.Name = "Section_" & (L.Count + 1)
        L.Add(tmp)
        JointList.Items.Add(tmp.Name)
        ' Selecting the clone raises SelectedIndexChanged and loads it into the controls.
        JointList.SelectedIndex = JointList.Items.Count - 1
    End Sub
    Private Sub CHK_ExternalJointIsInternal_CheckedChanged(sender As Object, e As EventArgs) Handles ExternalJointIsInternalCheckBox.CheckedChanged
        ' The external dimensions panel is shown only while the box is checked.
        ExternalDimensionsPanel.Visible = ExternalJointIsInternalCheckBox.Checked
    End Sub
    ''' <summary>
    ''' This handler is wired to CheckedChanged, not Click, so it also runs when UpdateFRM sets
    ''' Checked and writes the loaded value straight back.
    ''' </summary>
    Private Sub CHK_ExternalJointIsInternal_Click(sender As Object, e As EventArgs) Handles ExternalJointIsInternalCheckBox.CheckedChanged
        Dim items = JointList.SelectedIndex
        If items < 0 Then Exit Sub
        L(items).External_JointIsInternal = ExternalJointIsInternalCheckBox.Checked
    End Sub
    ''' <summary>
    ''' Values are converted implicitly to the Text and SelectedIndex types; a stored TYPE or
    ''' InternalJointType outside the combo box range raises ArgumentOutOfRangeException.
    ''' </summary>
    Private Sub UpdateFRM(ByRef arg As SegmentalJointTools.SegmentalJoint)
        ExternalHrTextBox.Text = arg.External_hr
        ExternalHstTextBox.Text = arg.External_hst
        ExternalSlantInTextBox.Text = arg.External_slantIn
        ExternalSlantOutTextBox.Text = arg.External_slantOut
        ExternalTTextBox.Text = arg.External_t
        InternalHrTextBox.Text = arg.Internal_hr
        InternalSlantTextBox.Text = arg.Internal_slant
        InternalTTextBox.Text = arg.Internal_t
        NameTextBox.Text = arg.Name
        ' Setting the index raises TypeComboBox.SelectedIndexChanged, which shows the groups for
        ' this type.
        TypeComboBox.SelectedIndex = arg.TYPE
        ExternalJointIsInternalCheckBox.Checked = arg.External_JointIsInternal
        JointLTextBox.Text = arg.Joint_L
        ExternalTOutTextBox.Text = arg.External_tOUT
        InternalChamferTextBox.Text = arg.Internal_Chamfer
        InternalChamferOffsetTextBox.Text = arg.Internal_ChamferT
        InternalJointTypeComboBox.SelectedIndex = arg.InternalJointType
        ExternalHInsertTextBox.Text = arg.External_hInsert
        ExternalTInsertTextBox.Text = arg.External_tInsert
        ExternalChamferTextBox.Text = arg.External_Chamfer
        ExternalHasChamferCheckBox.Checked = arg.External_HasChamfer
        ConvexTextBox.Text = arg.rConvex
    End Sub
    ''' <summary>
    ''' Validated fires after focus leaves the box; any error from the index being -1 is swallowed
    ''' by the empty Catch.
    ''' </summary>
    Private Sub TXT_Name_Validated(sender As Object, e As EventArgs) Handles NameTextBox.Validated
        ValidationErrorProvider.SetError(sender, "")
        Try
            Dim tmp As String
            Dim item = JointList.SelectedIndex
            If NameTextBox.Text <> "" Then
                tmp = NameTextBox.Text
                L(item).Name = tmp
            Else
                ' An empty name is stored as "_EmptyName" so the list entry never shows blank.
                L(item).Name = "_EmptyName"
            End If
            ' The list entry text is updated so JointList keeps matching L.
            JointList.Items.Item(item) = L(item).Name
        Catch ex As Exception
        End Try
    End Sub
    Private Sub TXT_External_hr_Validated(sender As Object, e As EventArgs) Handles ExternalHrTextBox.Validated
        ValidationErrorProvider.SetError(sender, "")
        Try
            Dim item = JointList.SelectedIndex
            ' sender.Text is read late-bound and converted to the property's type; if conversion
            ' fails the exception is swallowed, L keeps the old value and the box still shows the
            ' typed text.
            L(item).External_hr = sender.Text
        Catch ex As Exception
        End Try
    End Sub
    Private Sub TXT_L_Validated(sender As Object, e As EventArgs) Handles JointLTextBox.Validated
        ValidationErrorProvider.SetError(sender, "")
        Try
            Dim item = JointList.SelectedIndex
            L(item).Joint_L = sender.Text
        Catch ex As Exception
        End Try
    End Sub
    Private Sub TXT_External_hst_Validated(sender As Object, e As EventArgs) Handles ExternalHstTextBox.Validated
        ValidationErrorProvider.SetError(sender, "")
        Try
            Dim item = JointList.SelectedIndex
            L(item).External_hst = sender.Text
        Catch ex As Exception
        End Try
    End Sub
    Private Sub TXT_External_SlantIn_Validated(sender As Object, e As EventArgs) Handles ExternalSlantInTextBox.Validated
        ValidationErrorProvider.SetError(sender, "")
        Try
            Dim item = JointList.SelectedIndex
            L(item).External_slantIn = sender.Text
        Catch ex As Exception
        End Try
    End Sub
    Private Sub TXT_External_SlantOut_Validated(sender As Object, e As EventArgs) Handles ExternalSlantOutTextBox.Validated
        ValidationErrorProvider.SetError(sender, "")
        Try
            Dim item = JointList.SelectedIndex
            L(item).External_slantOut = sender.Text
        Catch ex As Exception
        End Try
    End Sub
    Private Sub TXT_External_t_Validated(sender As Object, e As EventArgs) Handles ExternalTTextBox.Validated
        ValidationErrorProvider.SetError(sender, "")
        Try
            Dim item = JointList.SelectedIndex
            L(item).External_t = sender.Text
        Catch ex As Exception
        End Try
    End Sub
    Private Sub TXT_External_tOUT_Validated(sender As Object, e As EventArgs) Handles ExternalTOutTextBox.Validated
        ValidationErrorProvider.SetError(sender, "")
        Try
            Dim item = JointList.SelectedIndex
            L(item).External_tOUT = sender.Text
        Catch ex As Exception
        End Try
    End Sub
    Private Sub TXT_hr_Validated(sender As Object, e As EventArgs) Handles InternalHrTextBox.Validated
        ValidationErrorProvider.SetError(sender, "")
        Try
            Dim item = JointList.SelectedIndex
            L(item).Internal_hr = sender.Text
        Catch ex As Exception
        End Try
    End Sub
    Private Sub TXT_Internal_t_Validated(sender As Object, e As EventArgs) Handles InternalTTextBox.Validated
        ValidationErrorProvider.SetError(sender, "")
        Try
            Dim item = JointList.SelectedIndex
            L(item).Internal_t = sender.Text
        Catch ex As Exception
        End Try
    End Sub
    Private Sub TXT_Internal_Slant_Validated(sender As Object, e As EventArgs) Handles InternalSlantTextBox.Validated
        ValidationErrorProvider.SetError(sender, "")
        Try
            Dim item = JointList.SelectedIndex
            L(item).Internal_slant = sender.Text
        Catch ex As Exception
        End Try
    End Sub
    Private Sub CBX_TYPE_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TypeComboBox.SelectedIndexChanged
        ' Index 0 shows internal and external groups, 1 and 2 internal only, 3 convex only; any
        ' other index, such as -1, leaves visibility unchanged.
        Select Case TypeComboBox.SelectedIndex
            Case 0
                InternalGroup.Visible = True
                ExternalGroup.Visible = True
                ConvexGroup.Visible = False
            Case 1
                InternalGroup.Visible = True
                ExternalGroup.Visible = False
                ConvexGroup.Visible = False
            Case 2
                InternalGroup.Visible = True
                ExternalGroup.Visible = False
                ConvexGroup.Visible = False
            Case 3
                InternalGroup.Visible = False
                ExternalGroup.Visible = False
                ConvexGroup.Visible = True
        End Select
    End Sub
    ''' <summary>
    ''' SelectionChangeCommitted fires only for user choices, so the stored TYPE changes only when
    ''' the user picks a type.
    ''' </summary>
    Private Sub CBX_TYPE_SelectedValChanged(sender As Object, e As EventArgs) Handles TypeComboBox.SelectionChangeCommitted
        Try
            Dim item = JointList.SelectedIndex
            L(item).TYPE = TypeComboBox.SelectedIndex
        Catch ex As Exception
        End Try
    End Sub
    '['Box type', 'Triangular type']
    Private Sub CBX_InternalJointType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles InternalJointTypeComboBox.SelectedIndexChanged
        ' Only index 1 shows the internal chamfer panel; every other index hides it.
        Select Case InternalJointTypeComboBox.SelectedIndex
            Case 1
                InternalChamferPanel.Visible = True
            Case Else
                InternalChamferPanel.Visible = False
        End Select
    End Sub
    ''' <summary>
    ''' As with the type box, only a user choice is stored, never the value set by UpdateFRM.
    ''' </summary>
    Private Sub CBX_InternalJointType_Selection(sender As Object, e As EventArgs) Handles InternalJointTypeComboBox.SelectionChangeCommitted
        Try
            Dim item = JointList.SelectedIndex
            L(item).InternalJointType = InternalJointTypeComboBox.SelectedIndex
        Catch ex As Exception
        End Try
    End Sub
    Private Sub TXT_Internal_Chamfer_Validated(sender As Object, e As EventArgs) Handles InternalChamferTextBox.Validated
        ValidationErrorProvider.SetError(sender, "")
        Try
            Dim item = JointList.SelectedIndex
            L(item).Internal_Chamfer = sender.Text
        Catch ex As Exception
        End Try
    End Sub
    Private Sub TXT_Internal_ChamferOffset_Validated(sender As Object, e As EventArgs) Handles InternalChamferOffsetTextBox.Validated
        ValidationErrorProvider.SetError(sender, "")
        Try
            Dim item = JointList.SelectedIndex
            L(item).Internal_ChamferT = sender.Text
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TXT_External_Hinsert_Validated(sender As Object, e As EventArgs) Handles ExternalHInsertTextBox.Validated
        ValidationErrorProvider.SetError(sender, "")
        Try
            Dim item = JointList.SelectedIndex
            L(item).External_hInsert = sender.Text
        Catch ex As Exception
        End Try
    End Sub
    Private Sub TXT_External_Tinsert_Validated(sender As Object, e As EventArgs) Handles ExternalTInsertTextBox.Validated
        ValidationErrorProvider.SetError(sender, "")
        Try
            Dim item = JointList.SelectedIndex
            L(item).External_tInsert = sender.Text
        Catch ex As Exception
        End Try
    End Sub
    Private Sub CHK_External_HasChamfer_CheckedChanged(sender As Object, e As EventArgs) Handles ExternalHasChamferCheckBox.CheckedChanged
        ' The chamfer panel is enabled or disabled rather than hidden, so its values stay visible
        ' when the box is cleared.
        ExternalChamferPanel.Enabled = ExternalHasChamferCheckBox.Checked
    End Sub
    ''' <summary>
    ''' Wired to Click, so only a user toggle is stored; Checked already holds the new state when
    ''' Click is raised.
    ''' </summary>
    Private Sub CHK_External_HasChamfer_Click(sender As Object, e As EventArgs) Handles ExternalHasChamferCheckBox.Click
        Try
            Dim item = JointList.SelectedIndex
            L(item).External_HasChamfer = ExternalHasChamferCheckBox.Checked
        Catch ex As Exception
        End Try
    End Sub
    Private Sub TXT_External_Chamfer_Validated(sender As Object, e As EventArgs) Handles ExternalChamferTextBox.Validated
        ValidationErrorProvider.SetError(sender, "")
        Try
            Dim item = JointList.SelectedIndex
            L(item).External_Chamfer = sender.Text
        Catch ex As Exception
        End Try
    End Sub
    Private Sub TXT_rConvex_Validated(sender As Object, e As EventArgs) Handles ConvexTextBox.Validated
        ValidationErrorProvider.SetError(sender, "")
        Try
            Dim item = JointList.SelectedIndex
            ' Stored only for the convex type's field; the value stays in L whatever type is
            ' selected.
            L(item).rConvex = sender.Text
        Catch ex As Exception
        End Try
    End Sub
End Class
