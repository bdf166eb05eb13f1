''' <summary>
''' Edits a pile's bearing connection layout in a modal dialog, using a working copy, and writes it
''' back to the caller's pile only when OK is pressed. The constructor fills the three bearing
''' combos from AppState.bearingList, then pushes the copy's values into the controls while
''' isLoading is set. After that, each checkbox change, text box validation and combo validation
''' calls loadBearingConnectiontoModel, which rewrites the copy from whichever layout the radio
''' buttons select. The radio buttons choose between one primary connection and a left/right pair,
''' and switch the hidden tab page to match. Cancel closes without copying anything back.
''' </summary>
Class BearingConnectionForm
    ''' <summary>
    ''' The caller's pile. It is written only in Ok_Click, but its bearid values are read when the
    ''' form is filled.
    ''' </summary>
    Dim originalPile As Pile
    ''' <summary>
    ''' The object returned by copyMe. Every edit made in the dialog lands here until OK copies it
    ''' into originalPile.
    ''' </summary>
    Dim tempCopy As Pile
    ''' <summary>
    ''' Set only around the initial form fill. Setting checkboxes there raises CheckedChanged, and
    ''' without this flag those handlers would write half-filled controls back into tempCopy.
    ''' </summary>
    Dim isLoading As Boolean
    Public Sub New(ByRef sourcePile As Pile)
        'the pile is passed by reference
        ' This call is required by the designer.
        InitializeComponent()
        originalPile = sourcePile
        ' The copy is taken before any control is filled, so events raised during loading and
        ' later edits never reach the caller's pile directly.
        tempCopy = sourcePile.copyMe
        ' Add any initialization after the InitializeComponent() call.

        BearingTabs.ItemSize = New System.Drawing.Size(0, 1)
        BearingTabs.SizeMode = TabSizeMode.Fixed
        BearingTabs.SelectTab(0)


        Dim k As Integer
        ' Bearings are added in list order to all three combos. This keeps a combo index equal to
        ' the bearing's position in AppState.bearingList.bearings, and that index is what bearid
        ' stores.
        For k = 0 To AppState.bearingList.bearings.Count - 1
            SingleBearingCombo.Items.Add(AppState.bearingList.bearings.Item(k).Name)
            LeftBearingCombo.Items.Add(AppState.bearingList.bearings.Item(k).Name)
            RightBearingCombo.Items.Add(AppState.bearingList.bearings.Item(k).Name)
        Next
        'Erst wenn die bearings eingetragen sind, kann der Item Index in das Dialogfenster übertragen werden
        isLoading = True
        loadBearingConnectiontoForm(tempCopy)
        isLoading = False

    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Copies the working state into the pile the caller passed in. Closing without this call, as
    ''' Cancel does, discards every edit.
    ''' </summary>
    Private Sub Ok_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        originalPile.copyFromExisting(tempCopy)
        Me.Close()
    End Sub

    ''' <summary>
    ''' This handler and the double-line handler are identical. Toggling one radio button unchecks
    ''' the other, so both fire, and each reads the current state, which means the last one to run
    ''' picks the right tab. Neither writes to the model, so HasPrimaryConnection in tempCopy
    ''' changes only when a later checkbox, text or combo handler runs.
    ''' </summary>
    Private Sub RBTN_singleBearingLine_CheckedChanged(sender As Object, e As EventArgs) Handles SingleBearingRadio.CheckedChanged
        If SingleBearingRadio.Checked = True Then
            BearingTabs.SelectTab(0)
        ElseIf DoubleBearingRadio.Checked = True Then
            BearingTabs.SelectTab(1)
        End If

    End Sub

    Private Sub RBTN_doubleBearingLine_CheckedChanged(sender As Object, e As EventArgs) Handles DoubleBearingRadio.CheckedChanged
        If SingleBearingRadio.Checked = True Then
            BearingTabs.SelectTab(0)
        ElseIf DoubleBearingRadio.Checked = True Then
            BearingTabs.SelectTab(1)
        End If

    End Sub

    ''' <summary>
    ''' Opens the bearing section editor modally and, once it closes, refills only
    ''' SingleBearingCombo from the possibly changed list. The left and right combos keep the items
    ''' they were given in the constructor.
    ''' </summary>
    Private Sub BTN_editBearings_Click(sender As Object, e As EventArgs) Handles EditBearingsButton.Click
        Dim x As New HelixPile.Form_BearingSections
        x.ShowDialog()
        Me.SingleBearingCombo.Items.Clear()

        For k = 0 To AppState.bearingList.bearings.Count - 1
            SingleBearingCombo.Items.Add(AppState.bearingList.bearings.Item(k).Name)
        Next
        ' The single-line selection goes back to the first bearing whatever was chosen before.
        ' Setting SelectedIndex does not reach the model, because the combo handlers listen to
        ' Validated.
        Me.SingleBearingCombo.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' A checked monolithic box disables the single-line fields. The model then records
    ''' IsContinuousDeck and leaves the stored spacing and grid values as they were.
    ''' </summary>
    Private Sub CHB_monolithic_CheckedChanged(sender As Object, e As EventArgs) Handles SingleMonolithicCheckBox.CheckedChanged
        If SingleMonolithicCheckBox.Checked Then
            SingleFieldsGroup.Enabled = False
        Else
            SingleFieldsGroup.Enabled = True
        End If
        loadBearingConnectiontoModel(tempCopy)
    End Sub

    ''' <summary>
    ''' Same pattern for the left side: checked sets IsLeftDisabled and greys out its group. The
    ''' model call also rewrites the right side from its controls.
    ''' </summary>
    Private Sub CHB_monolithicLeft_CheckedChanged(sender As Object, e As EventArgs) Handles LeftMonolithicCheckBox.CheckedChanged
        If LeftMonolithicCheckBox.Checked Then
            LeftBearingGroup.Enabled = False
        Else
            LeftBearingGroup.Enabled = True
        End If
        loadBearingConnectiontoModel(tempCopy)
    End Sub

    ''' <summary>
    ''' Mirror of the left handler for the right side. The right values are written only when the
    ''' right checkbox is unchecked.
    ''' </summary>
    Private Sub CHB_monolithicRight_CheckedChanged(sender As Object, e As EventArgs) Handles RightMonolithicCheckBox.CheckedChanged
        If RightMonolithicCheckBox.Checked = True Then
            RightBearingGroup.Enabled = False
        Else
            RightBearingGroup.Enabled = True
        End If
        loadBearingConnectiontoModel(tempCopy)

    End Sub

    ''' <summary>
    ''' Fills the controls from pileData. Only the active layout's fields are set, and a field
    ''' inside a checked (disabled) branch keeps its designer default. Combo selections come from
    ''' originalPile's bearid rather than from pileData. Numbers go into Text through implicit
    ''' conversion.
    ''' </summary>
    Sub loadBearingConnectiontoForm(ByRef pileData As Pile)
        'For RBTN_checking how the loading Bearing is Modelled
        If pileData.HasPrimaryConnection = True Then
            ' Setting the radio button raises its CheckedChanged handler, which selects tab page 0
            ' for this layout.
            SingleBearingRadio.Checked = True
            If pileData.IsContinuousDeck = True Then
                ' The checkbox handler also toggles the group's Enabled state, since isLoading
                ' stops only the model write. That happens only if the value actually changes from
                ' the designer default.
                SingleMonolithicCheckBox.Checked = True
            Else

                SingleMonolithicCheckBox.Checked = False


                'GROUPBOX_pile RIGHT or at Line
                SxTextBox.Text = pileData.PrimaryConnection.SpacingX
                SyTextBox.Text = pileData.PrimaryConnection.SpacingY
                NxTextBox.Text = pileData.PrimaryConnection.GridCountX
                NyTextBox.Text = pileData.PrimaryConnection.GridCountY
                SingleBearingCombo.SelectedIndex = originalPile.PrimaryConnection.bearid
            End If

        Else
            DoubleBearingRadio.Checked = True
            If pileData.IsLeftDisabled = True Then
                LeftMonolithicCheckBox.Checked = True
            Else
                LeftMonolithicCheckBox.Checked = False
                'Groupbox Pile Leftat Linetop generell
                LeftSxTextBox.Text = pileData.LeftConnection.SpacingX
                LeftSyTextBox.Text = pileData.LeftConnection.SpacingY
                LeftNxTextBox.Text = pileData.LeftConnection.GridCountX
                LeftNyTextBox.Text = pileData.LeftConnection.GridCountY
                LeftBearingCombo.SelectedIndex = originalPile.LeftConnection.bearid
            End If

            If pileData.IsRightDisabled = True Then
                RightMonolithicCheckBox.Checked = True
            Else
                RightMonolithicCheckBox.Checked = False
                'GROUPBOX_pile0 RIGHT or at Line
                RightSxTextBox.Text = pileData.RightConnection.SpacingX
                RightSyTextBox.Text = pileData.RightConnection.SpacingY
                RightNxTextBox.Text = pileData.RightConnection.GridCountX
                RightNyTextBox.Text = pileData.RightConnection.GridCountY
                RightBearingCombo.SelectedIndex = originalPile.RightConnection.bearid
            End If



        End If

    End Sub

    ''' <summary>
    ''' Reverse of loadBearingConnectiontoForm. Text is assigned to the connection properties
    ''' through implicit conversion, which is why the validation handlers replace bad text before
    ''' calling here. Only the branch the radio buttons select is written, so the other layout's
    ''' data in the copy is left untouched.
    ''' </summary>
    Sub loadBearingConnectiontoModel(ByRef pileData As Pile)
        ' Returns at once during the constructor's fill, so control events raised there do not
        ' overwrite tempCopy.
        If isLoading Then Exit Sub
        If SingleBearingRadio.Checked = True Then
            pileData.HasPrimaryConnection = True
            If SingleMonolithicCheckBox.Checked = True Then
                pileData.IsContinuousDeck = True
            Else
                pileData.IsContinuousDeck = False

                'GROUPBOX_pile
                'GROUPBOX_pile RIGHT or at Line
                pileData.PrimaryConnection.SpacingX = SxTextBox.Text
                pileData.PrimaryConnection.SpacingY = SyTextBox.Text
                pileData.PrimaryConnection.GridCountX = NxTextBox.Text
                pileData.PrimaryConnection.GridCountY = NyTextBox.Text
                ' SelectedIndex is -1 when nothing is selected, and that value is stored as-is.
                pileData.PrimaryConnection.bearid = SingleBearingCombo.SelectedIndex

            End If


        ElseIf DoubleBearingRadio.Checked = True Then
            pileData.HasPrimaryConnection = False
            If LeftMonolithicCheckBox.Checked = True Then
                pileData.IsLeftDisabled = True
            Else
                pileData.IsLeftDisabled = False
                'Groupbox Pile Leftat Line

                pileData.LeftConnection.SpacingX = LeftSxTextBox.Text
                pileData.LeftConnection.SpacingY = LeftSyTextBox.Text
                pileData.LeftConnection.GridCountX = LeftNxTextBox.Text
                pileData.LeftConnection.GridCountY = LeftNyTextBox.Text
                ' Stores the left combo's index, which matches the bearing list position only
                ' while that combo's items still follow the list order.
                pileData.LeftConnection.bearid = LeftBearingCombo.SelectedIndex
            End If

            If RightMonolithicCheckBox.Checked = True Then
                pileData.IsRightDisabled = True
            Else
                pileData.IsRightDisabled = False
                'GROUPBOX_pile RIGHT or at Line

                pileData.RightConnection.SpacingX = RightSxTextBox.Text
                pileData.RightConnection.SpacingY = RightSyTextBox.Text
                pileData.RightConnection.GridCountX = RightNxTextBox.Text
                pileData.RightConnection.GridCountY = RightNyTextBox.Text
                pileData.RightConnection.bearid = RightBearingCombo.SelectedIndex
            End If

        End If
    End Sub

    ''' <summary>
    ''' Runs after the text box loses focus. Non-numeric text fails IsNumeric, and numeric text is
    ''' compared as a number. For example, "abc", "0" and "-3" each show the message and reset the
    ''' box to 2, while "0.5" passes unchanged. The model is rewritten either way.
    ''' </summary>
    Private Sub Nx_Validated(sender As Object, e As EventArgs) Handles NxTextBox.Validated

        If IsNumeric(NxTextBox.Text) Then
            If NxTextBox.Text <= 0.000001 Then
                MsgBox("Nx must be a number greater than zero.", vbOKOnly Or vbCritical)
                NxTextBox.Text = 2
            End If
        Else
            MsgBox("Nx must be a number greater than zero.", vbOKOnly Or vbCritical)
            NxTextBox.Text = 2
        End If
        loadBearingConnectiontoModel(tempCopy)
    End Sub

    ''' <summary>
    ''' Same check and reset to 2 for the single-line Ny grid count.
    ''' </summary>
    Private Sub Ny_Validated(sender As Object, e As EventArgs) Handles NyTextBox.Validated
        If IsNumeric(NyTextBox.Text) Then
            If NyTextBox.Text <= 0.000001 Then
                MsgBox("Ny must be a number greater than zero.", vbOKOnly Or vbCritical)
                NyTextBox.Text = 2
            End If
        Else
            MsgBox("Ny must be a number greater than zero.", vbOKOnly Or vbCritical)
            NyTextBox.Text = 2
        End If
        loadBearingConnectiontoModel(tempCopy)
    End Sub
    ''' <summary>
    ''' Same check for the left-side Nx. The value reaches the model only while the double layout is
    ''' selected and the left side is not disabled.
    ''' </summary>
    Private Sub Nxleft_Validated(sender As Object, e As EventArgs) Handles LeftNxTextBox.Validated
        If IsNumeric(LeftNxTextBox.Text) Then
            If LeftNxTextBox.Text <= 0.000001 Then
                MsgBox("Nx (left) must be a number greater than zero.", vbOKOnly Or vbCritical)
                LeftNxTextBox.Text = 2
            End If
        Else
            MsgBox("Nx (left) must be a number greater than zero.", vbOKOnly Or vbCritical)
            LeftNxTextBox.Text = 2
        End If
        loadBearingConnectiontoModel(tempCopy)
    End Sub
    Private Sub Nyleft_Validated(sender As Object, e As EventArgs) Handles LeftNyTextBox.Validated
        If IsNumeric(LeftNyTextBox.Text) Then
            If LeftNyTextBox.Text <= 0.000001 Then
                MsgBox("Ny (left) must be a number greater than zero.", vbOKOnly Or vbCritical)
                LeftNyTextBox.Text = 2
            End If
        Else
            MsgBox("Ny (left) must be a number greater than zero.", vbOKOnly Or vbCritical)
            LeftNyTextBox.Text = 2
        End If
        loadBearingConnectiontoModel(tempCopy)
    End Sub
    ''' <summary>
    ''' Right-side counterpart of the left Nx check. It writes to RightConnection only when the
    ''' right checkbox is unchecked.
    ''' </summary>
    Private Sub Nxright_Validated(sender As Object, e As EventArgs) Handles RightNxTextBox.Validated
        If IsNumeric(RightNxTextBox.Text) Then
            If RightNxTextBox.Text <= 0.000001 Then
                MsgBox("Nx (right) must be a number greater than zero.", vbOKOnly Or vbCritical)
                RightNxTextBox.Text = 2
            End If
        Else
            MsgBox("Nx (right) must be a number greater than zero.", vbOKOnly Or vbCritical)
            RightNxTextBox.Text = 2
        End If
        loadBearingConnectiontoModel(tempCopy)
    End Sub
    Private Sub Nyright_Validated(sender As Object, e As EventArgs) Handles RightNyTextBox.Validated
        If IsNumeric(RightNyTextBox.Text) Then
            If RightNyTextBox.Text <= 0.000001 Then
                MsgBox("Ny (right) must be a number greater than zero.", vbOKOnly Or vbCritical)
                RightNyTextBox.Text = 2
            End If
        Else
            MsgBox("Ny (right) must be a number greater than zero.", vbOKOnly Or vbCritical)
            RightNyTextBox.Text = 2
        End If
        loadBearingConnectiontoModel(tempCopy)
    End Sub
    ''' <summary>
    ''' Spacing fields use the same rule as the grid counts: any value up to 0.000001, including
    ''' zero, is replaced with 2.
    ''' </summary>
    Private Sub Sx_Validated(sender As Object, e As EventArgs) Handles SxTextBox.Validated
        If IsNumeric(SxTextBox.Text) Then
            If SxTextBox.Text <= 0.000001 Then
                MsgBox("Sx must be a number greater than zero.", vbOKOnly Or vbCritical)
                SxTextBox.Text = 2
            End If
        Else
            MsgBox("Sx must be a number greater than zero.", vbOKOnly Or vbCritical)
            SxTextBox.Text = 2
        End If
        loadBearingConnectiontoModel(tempCopy)
    End Sub

    Private Sub Sy_Validated(sender As Object, e As EventArgs) Handles SyTextBox.Validated
        If IsNumeric(SyTextBox.Text) Then
            If SyTextBox.Text <= 0.000001 Then
                MsgBox("Sy must be a number greater than zero.", vbOKOnly Or vbCritical)
                SyTextBox.Text = 2
            End If
        Else
            MsgBox("Sy must be a number greater than zero.", vbOKOnly Or vbCritical)
            SyTextBox.Text = 2
        End If
        loadBearingConnectiontoModel(tempCopy)
    End Sub
    ''' <summary>
    ''' Left-side spacing check. As with every validation handler here, the whole active layout is
    ''' written back, not just this field.
    ''' </summary>
    Private Sub Sxleft_Validated(sender As Object, e As EventArgs) Handles LeftSxTextBox.Validated
        If IsNumeric(LeftSxTextBox.Text) Then
            If LeftSxTextBox.Text <= 0.000001 Then
                MsgBox("Sx (left) must be a number greater than zero.", vbOKOnly Or vbCritical)
                LeftSxTextBox.Text = 2
            End If
        Else
            MsgBox("Sx (left) must be a number greater than zero.", vbOKOnly Or vbCritical)
            LeftSxTextBox.Text = 2
        End If
        loadBearingConnectiontoModel(tempCopy)
    End Sub
    Private Sub Syleft_Validated(sender As Object, e As EventArgs) Handles LeftSyTextBox.Validated
        If IsNumeric(LeftSyTextBox.Text) Then
            If LeftSyTextBox.Text <= 0.000001 Then
                MsgBox("Sy (left) must be a number greater than zero.", vbOKOnly Or vbCritical)
                LeftSyTextBox.Text = 2
            End If
        Else
            MsgBox("Sy (left) must be a number greater than zero.", vbOKOnly Or vbCritical)
            LeftSyTextBox.Text = 2
        End If
        loadBearingConnectiontoModel(tempCopy)
    End Sub
    ''' <summary>
    ''' Right-side spacing check, with the same threshold and reset value.
    ''' </summary>
    Private Sub Sxright_Validated(sender As Object, e As EventArgs) Handles RightSxTextBox.Validated
        If IsNumeric(RightSxTextBox.Text) Then
            If RightSxTextBox.Text <= 0.000001 Then
                MsgBox("Sx (right) must be a number greater than zero.", vbOKOnly Or vbCritical)
                RightSxTextBox.Text = 2
            End If
        Else
            MsgBox("Sx (right) must be a number greater than zero.", vbOKOnly Or vbCritical)
            RightSxTextBox.Text = 2
        End If
        loadBearingConnectiontoModel(tempCopy)
    End Sub
    Private Sub Syright_Validated(sender As Object, e As EventArgs) Handles RightSyTextBox.Validated
        If IsNumeric(RightSyTextBox.Text) Then
            If RightSyTextBox.Text <= 0.000001 Then
                MsgBox("Sy (right) must be a number greater than zero.", vbOKOnly Or vbCritical)
                RightSyTextBox.Text = 2
            End If
        Else
            MsgBox("Sy (right) must be a number greater than zero.", vbOKOnly Or vbCritical)
            RightSyTextBox.Text = 2
        End If
        loadBearingConnectiontoModel(tempCopy)
    End Sub

    ''' <summary>
    ''' Despite its name, this runs on Validated, so a new bearing choice in the right or single
    ''' combo reaches the copy only when the combo loses focus.
    ''' </summary>
    Private Sub CBX_bearingsright_SelectedIndexChanged(sender As Object, e As EventArgs) Handles RightBearingCombo.Validated, SingleBearingCombo.Validated
        loadBearingConnectiontoModel(tempCopy)
    End Sub


    ''' <summary>
    ''' Left combo counterpart. The selection is stored as bearid only when the double layout is
    ''' selected and the left side is enabled.
    ''' </summary>
    Private Sub CBX_bearingsLeft_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LeftBearingCombo.Validated
        loadBearingConnectiontoModel(tempCopy)
    End Sub
End Class
