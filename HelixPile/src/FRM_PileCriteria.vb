''' <summary>
''' Lets the user edit a working copy of the shared pile settlement criteria table,
''' CodeTables.PileSettlementCriteria, one criterion at a time. The constructor copies the table
''' into ps, lists the criterion names, selects the first one and then shows the form modally, so
''' its last steps run only after the dialog is hidden. Picking a list entry loads that criterion
''' into the controls through UpdatePS, while each text box, checkbox, combo and button handler
''' writes its own value straight into ps at the selected list index. After OK, GET_PS rereads the
''' controls once more and the working copy is copied back over the shared table; Cancel leaves the
''' table as it was.
''' </summary>
Public Class FRM_PileCriteria

    ''' <summary>
    ''' Working copy of the criteria; every handler indexes it by PileListBox.SelectedIndex, so list
    ''' order must match array order, which UpdateLST restores after each add or delete.
    ''' </summary>
    Private ps() As FailureCriteria.CriterionSettings
    ''' <summary>
    ''' Set only by the OK button; the constructor tests it after ShowDialog returns to decide
    ''' whether the edits are saved.
    ''' </summary>
    Public GetVals As Boolean

#Region "Form Tasks"

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' Attached after InitializeComponent so designer setup does not raise them; Click and
        ' SelectionChangeCommitted fire on user action only, so UpdatePS setting Checked or
        ' SelectedIndex in code does not write back into ps.
        AddHandler PileListBox.SelectedIndexChanged, AddressOf LST_SelectedIndexChanged
        AddHandler VisibleCheckBox.Click, AddressOf CHK_Visible_Click
        AddHandler ActiveCheckBox.Click, AddressOf CHK_Active_Click
        AddHandler DetermineLoadCheckBox.Click, AddressOf CHK_DetermineLoad_Click
        AddHandler UltimateCheckBox.Click, AddressOf CHK_Ultimate_Click
        ' All five SetElastic buttons share one handler, which tells them apart by each button's
        ' Tag.
        AddHandler SetElasticButtonA.Click, AddressOf BTN_SetElastic_Click
        AddHandler SetElasticButtonB.Click, AddressOf BTN_SetElastic_Click
        AddHandler SetElasticButtonC.Click, AddressOf BTN_SetElastic_Click
        AddHandler DplateTypeComboBox.SelectionChangeCommitted, AddressOf CBX_Dplate_Type_SelectedValue
        AddHandler HasMaxNetCheckBox.Click, AddressOf CHK_HasMaxNetSettlement_Click
        AddHandler SetElasticButtonD.Click, AddressOf BTN_SetElastic_Click
        AddHandler SetElasticButtonE.Click, AddressOf BTN_SetElastic_Click
        ' OldData serves only as the object through which copy is called: this call fills ps from
        ' the shared table, and the one after OK writes ps back.
        Dim OldData As New FailureCriteria.CriterionSettings

        OldData.copy(CodeTables.PileSettlementCriteria, ps)
        UpdateLST(ps, PileListBox)
        EnableTabs(ps)
        ' Selecting index 0 raises SelectedIndexChanged, which loads the first criterion into the
        ' controls; with no criteria nothing is selected and EnableTabs has already disabled the
        ' editors.
        If Not ps Is Nothing Then PileListBox.SelectedIndex = 0

        MaxNetHeaderLabel.Text = CountryLookup.GeneralInfo.Fx
        ' The slope header shows the two unit symbols as a ratio, Fx / Cx.
        SlopeHeaderLabel.Text = CountryLookup.GeneralInfo.Fx & " / " & CountryLookup.GeneralInfo.Cx

        ' Blocks until OK or Cancel hides the form.
        Me.ShowDialog()

        If GetVals Then
            ' Rereads every control into the selected criterion so ps matches what is on screen
            ' before it is copied back.
            If PileListBox.SelectedIndex >= 0 Then
                GET_PS(ps(PileListBox.SelectedIndex))
            End If
            OldData.copy(ps, CodeTables.PileSettlementCriteria)
        End If

    End Sub
#End Region

#Region "PS Updates"
    ''' <summary>
    ''' Loads one criterion into the controls; DplateType is used directly as the combo index, so it
    ''' must be within the combo's item range.
    ''' </summary>
    Private Sub UpdatePS(ByRef a As FailureCriteria.CriterionSettings)
        NameTextBox.Text = a.Name
        ATextBox.Text = CStr(a.InterceptTerm)
        BpTextBox.Text = CStr(a.FirstCoefficient)

        BsTextBox.Text = CStr(a.SecondCoefficient)
        ElTextBox.Text = CStr(a.Modulus)
        ActiveCheckBox.Checked = a.IsActive
        DetermineLoadCheckBox.Checked = a.DetermineLoad
        VisibleCheckBox.Checked = a.IsVisible
        UltimateCheckBox.Checked = a.IsUltimateCriterion
        ColorButton.BackColor = a.MyColor
        DplateTypeComboBox.SelectedIndex = a.DplateType
        HasMaxNetCheckBox.Checked = a.HasMaxNetSettlement
        MaxNetTextBox.Text = CStr(a.MaxNetSettlement)
        UseSlopeCheckBox.Checked = a.DefineFromSlope
        SlopeTextBox.Text = CStr(a.mSlope)
    End Sub

    ''' <summary>
    ''' Reverse of UpdatePS for every field except the color, which the color button handler writes
    ''' into ps itself.
    ''' </summary>
    Private Sub GET_PS(ByRef a As FailureCriteria.CriterionSettings)
        a.Name = NameTextBox.Text
        a.InterceptTerm = CDbl(ATextBox.Text)
        a.FirstCoefficient = CDbl(BpTextBox.Text)
        a.SecondCoefficient = CDbl(BsTextBox.Text)
        a.Modulus = CDbl(ElTextBox.Text)
        a.IsActive = ActiveCheckBox.Checked
        a.DetermineLoad = DetermineLoadCheckBox.Checked
        a.IsVisible = VisibleCheckBox.Checked
        a.IsUltimateCriterion = UltimateCheckBox.Checked

        a.DplateType = DplateTypeComboBox.SelectedIndex
        a.HasMaxNetSettlement = HasMaxNetCheckBox.Checked
        a.MaxNetSettlement = CDbl(MaxNetTextBox.Text)
        a.DefineFromSlope = UseSlopeCheckBox.Checked
        a.mSlope = CDbl(SlopeTextBox.Text)
    End Sub

    ''' <summary>
    ''' Rebuilding the list clears its selection, so callers that need an entry selected set
    ''' SelectedIndex afterwards.
    ''' </summary>
    Private Sub UpdateLST(ByRef a() As FailureCriteria.CriterionSettings, ByRef b As ListBox)
        b.Items.Clear()
        If a Is Nothing Then
            b.Items.Clear()
            DeletePileButton.Enabled = False
        Else
            For i As Integer = 0 To a.GetUpperBound(0)
                b.Items.Add(a(i).Name)
            Next
        End If
    End Sub

    ''' <summary>
    ''' The list, delete button and criteria group are enabled only when ps is not Nothing.
    ''' </summary>
    Private Sub EnableTabs(ByRef a() As FailureCriteria.CriterionSettings)
        Dim lol As Boolean
        If a Is Nothing Then lol = False Else lol = True
        PileListBox.Enabled = lol
        DeletePileButton.Enabled = lol
        CriteriaGroupBox.Enabled = lol
    End Sub

#End Region

#Region "Top Tabpage-------------------------------------------------------------------"

    ''' <summary>
    ''' The dialog opens on the current color; if it is cancelled its Color keeps that value, so the
    ''' button and ps(i).MyColor end up unchanged.
    ''' </summary>
    Private Sub BTNColor_Click_1(ByVal a As System.Object, ByVal b As System.EventArgs) Handles ColorButton.Click

        Dim ColorDialog_v As New System.Windows.Forms.ColorDialog
        Dim i As Integer = PileListBox.SelectedIndex

        With ColorDialog_v
            .AnyColor = True 'Turn on Any color option
            .FullOpen = True 'Turn on the Open Dialog full open
            .AllowFullOpen = True 'Turn on the ability to open Dialog full
            .ShowHelp = True  'Turn on help button
            .Color = ColorButton.BackColor 'Set default button color to window
            .ShowDialog() 'Open dialog
            ColorButton.BackColor = ColorDialog_v.Color 'Set the window to the selected color
        End With
        ps(i).MyColor = ColorButton.BackColor
    End Sub

    ''' <summary>
    ''' Runs only after Validating accepted the text; clears the error, then writes unA into the
    ''' list item, the text box and ps at the selected index, reselecting the item after replacing
    ''' it. Any exception is shown through ErrorProvider.
    ''' </summary>
    Private Sub TXT_name_Validated(ByVal a As System.Object, ByVal b As System.EventArgs) Handles NameTextBox.Validated
        Me.ErrorProvider.SetError(a, "")
        Dim unA As String = a.Name
        Dim Name As String
        Dim o As Integer = PileListBox.SelectedIndex
        Try
            For i As Integer = 0 To PileListBox.Items.Count - 1
                If StrComp(unA, Name, CompareMethod.Text) = 0 Then Throw New Exception("The name of this Pile Criterion already exists.")
            Next i

            PileListBox.Items(o) = unA
            PileListBox.SelectedIndex = o
            NameTextBox.Text = unA
            ps(o).Name = unA
        Catch ex As Exception
            Me.ErrorProvider.SetError(a, ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Case-insensitive duplicate check: both sides are upper-cased and compared as text, and the
    ''' selected entry is skipped so a criterion may keep its own name. With "Pile A" selected at 0
    ''' and "pile b" at 1, the value "PILE B" matches item 1, cancels validation and keeps focus in
    ''' the box.
    ''' </summary>
    Private Sub TXT_name_Validating(ByVal a As System.Object, ByVal b As System.ComponentModel.CancelEventArgs) Handles NameTextBox.Validating
        Dim NumOfPSs As Integer = PileListBox.Items.Count
        Dim i As Integer
        Dim This As Integer = PileListBox.SelectedIndex

        Try
            Dim unA As String = a.Name
            Dim bef As String


            ' i runs 1 to the count and reads item i - 1, covering indexes 0 to count - 1.
            For i = 1 To NumOfPSs

                bef = CStr(PileListBox.Items(i - 1))
                If StrComp(unA.ToUpper, bef.ToUpper, CompareMethod.Text) = 0 And This <> i - 1 Then
                    Throw New Exception("The name of this Pile Criterion already exists.")
                End If
            Next

        Catch ex As Exception
            b.Cancel = True
            Me.ErrorProvider.SetError(a, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Hides rather than closes so the constructor, resuming after ShowDialog, can still read the
    ''' controls.
    ''' </summary>
    Private Sub BTNOk_Click(ByVal a As System.Object, ByVal b As System.EventArgs) Handles OkButton.Click
        GetVals = True
        Me.Hide()
    End Sub

#End Region

#Region "Tab Pages Buttons--------------------------------------------------------------"

#Region "Top Button Controls................................................................."

    ''' <summary>
    ''' Add appends a new criterion to ps, so the upper bound afterwards is its index; selecting it
    ''' loads it into the controls.
    ''' </summary>
    Private Sub RBTN_New1_Click(ByVal a As System.Object, ByVal b As System.EventArgs) Handles NewPileButton.Click
        Dim tmp As New FailureCriteria.CriterionSettings
        Call tmp.Add(ps)
        Dim k As Integer = ps.GetUpperBound(0)
        UpdateLST(ps, PileListBox)
        PileListBox.SelectedIndex = k
    End Sub

    ''' <summary>
    ''' Removes the selected entry through Delete and rebuilds the list, which leaves nothing
    ''' selected; EnableTabs then disables the editors if ps is Nothing.
    ''' </summary>
    Private Sub RBTN_Delete1_Click(ByVal a As System.Object, ByVal b As System.EventArgs) Handles DeletePileButton.Click
        Dim i As Integer = PileListBox.SelectedIndex

        If ps Is Nothing Then Exit Sub
        If i >= 0 Then
            Dim tempOv As New FailureCriteria.CriterionSettings
            Call tempOv.Delete(ps, i)
            UpdateLST(ps, PileListBox)
        End If
        EnableTabs(ps)
    End Sub

#End Region

#Region "Dimentions Controls.................................................................."

    ''' <summary>
    ''' Validated runs only when Validating was not cancelled, so CDbl here sees text that passed
    ''' ValidateNumber; the value goes to the criterion at the selected index.
    ''' </summary>
    Private Sub TXT_a_Validated(ByVal a As System.Object, ByVal b As System.EventArgs) Handles ATextBox.Validated
        Me.ErrorProvider.SetError(a, "")
        Dim i As Integer = PileListBox.SelectedIndex

        ps(i).InterceptTerm = CDbl(ATextBox.Text)
    End Sub

    ''' <summary>
    ''' ValidateNumber reports bad text by throwing; cancelling keeps focus in the box until the
    ''' text is corrected. The other numeric boxes below follow the same pair pattern.
    ''' </summary>
    Private Sub TXT_A_Validating(ByVal a As System.Object, ByVal b As System.ComponentModel.CancelEventArgs) Handles ATextBox.Validating
        Try
            Call UnitConversions.ValidateNumber(a)
        Catch ex As Exception
            b.Cancel = True
            Me.ErrorProvider.SetError(a, ex.Message)
        End Try
    End Sub
    Private Sub TXT_Bs_Validated(ByVal a As System.Object, ByVal b As System.EventArgs) Handles BsTextBox.Validated
        Me.ErrorProvider.SetError(a, "")
        Dim i As Integer = PileListBox.SelectedIndex

        ps(i).SecondCoefficient = CDbl(BsTextBox.Text)
    End Sub

    Private Sub TXT_bs_Validating(ByVal a As System.Object, ByVal b As System.ComponentModel.CancelEventArgs) Handles BsTextBox.Validating
        Try
            Call UnitConversions.ValidateNumber(a)
        Catch ex As Exception
            b.Cancel = True
            Me.ErrorProvider.SetError(a, ex.Message)
        End Try
    End Sub

    Private Sub TXT_bpl_Validated(ByVal a As System.Object, ByVal b As System.EventArgs) Handles BpTextBox.Validated
        Me.ErrorProvider.SetError(a, "")
        Dim i As Integer = PileListBox.SelectedIndex

        ps(i).FirstCoefficient = CDbl(BpTextBox.Text)
    End Sub

    Private Sub TXT_bpl_Validating(ByVal a As System.Object, ByVal b As System.ComponentModel.CancelEventArgs) Handles BpTextBox.Validating
        Try
            Call UnitConversions.ValidateNumber(a)
        Catch ex As Exception
            b.Cancel = True
            Me.ErrorProvider.SetError(a, ex.Message)
        End Try
    End Sub
  
    Private Sub TXT_mEL_Validated(ByVal a As System.Object, ByVal b As System.EventArgs) Handles ElTextBox.Validated
        Me.ErrorProvider.SetError(a, "")
        Dim i As Integer = PileListBox.SelectedIndex

        ps(i).Modulus = CDbl(ElTextBox.Text)
    End Sub

    Private Sub TXT_mEL_Validating(ByVal a As System.Object, ByVal b As System.ComponentModel.CancelEventArgs) Handles ElTextBox.Validating
        Try
            Call UnitConversions.ValidateNumber(a)
        Catch ex As Exception
            b.Cancel = True
            Me.ErrorProvider.SetError(a, ex.Message)
        End Try
    End Sub

#End Region

#Region "Max Net Settlement................................................"
    ''' <summary>
    ''' Leaves GetVals False, so the constructor skips the copy back and the edits made in ps are
    ''' discarded.
    ''' </summary>
    Private Sub BTNCancel_Click(ByVal a As System.Object, ByVal b As System.EventArgs) Handles CancelButton.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' CheckedChanged also fires when UpdatePS sets the box in code, so the panel follows the
    ''' loaded criterion; the flag itself is stored only by the Click handler below.
    ''' </summary>
    Private Sub CHK_HasMaxNetSettlement_CheckedChanged(ByVal a As System.Object, ByVal b As System.EventArgs) Handles HasMaxNetCheckBox.CheckedChanged
        MaxNetPanel.Visible = HasMaxNetCheckBox.Checked
    End Sub

    Private Sub TXT_MaxNetSettlement_Validated(ByVal a As System.Object, ByVal b As System.EventArgs) Handles MaxNetTextBox.Validated
        Me.ErrorProvider.SetError(a, "")
        Dim i As Integer = PileListBox.SelectedIndex

        ps(i).MaxNetSettlement = CDbl(MaxNetTextBox.Text)
    End Sub

    ''' <summary>
    ''' Uses ValidatePositiveNumber instead of ValidateNumber.
    ''' </summary>
    Private Sub TXT_maxnetsettlement_Validating(ByVal a As System.Object, ByVal b As System.ComponentModel.CancelEventArgs) Handles MaxNetTextBox.Validating
        Try
            Call UnitConversions.ValidatePositiveNumber(a)
        Catch ex As Exception
            b.Cancel = True
            Me.ErrorProvider.SetError(a, ex.Message)
        End Try
    End Sub
#End Region

#Region "Criterion Selection and Flags"
    Private Sub LST_SelectedIndexChanged(ByVal a As System.Object, ByVal b As System.EventArgs)
        Dim i As Integer = PileListBox.SelectedIndex
        ' The list reports -1 after it is cleared, and an index past the end of ps is ignored
        ' here.
        If ps Is Nothing OrElse i < 0 OrElse i > ps.GetUpperBound(0) Then Exit Sub
        UpdatePS(ps(i))
    End Sub

    ''' <summary>
    ''' Each flag handler stores one control value into the criterion at the selected index on a
    ''' user click.
    ''' </summary>
    Private Sub CHK_Visible_Click(ByVal a As System.Object, ByVal b As System.EventArgs)
        Dim i As Integer = PileListBox.SelectedIndex
        ps(i).IsVisible = VisibleCheckBox.Checked
    End Sub

    Private Sub CHK_Active_Click(ByVal a As System.Object, ByVal b As System.EventArgs)
        Dim i As Integer = PileListBox.SelectedIndex
        ps(i).IsActive = ActiveCheckBox.Checked
    End Sub

    Private Sub CHK_DetermineLoad_Click(ByVal a As System.Object, ByVal b As System.EventArgs)
        Dim i As Integer = PileListBox.SelectedIndex
        ps(i).DetermineLoad = DetermineLoadCheckBox.Checked
    End Sub

    Private Sub CHK_Ultimate_Click(ByVal a As System.Object, ByVal b As System.EventArgs)
        Dim i As Integer = PileListBox.SelectedIndex
        ps(i).IsUltimateCriterion = UltimateCheckBox.Checked
    End Sub

    ''' <summary>
    ''' SelectionChangeCommitted, so only a user choice is stored, as the combo's index.
    ''' </summary>
    Private Sub CBX_Dplate_Type_SelectedValue(ByVal a As System.Object, ByVal b As System.EventArgs)
        Dim i As Integer = PileListBox.SelectedIndex
        ps(i).DplateType = DplateTypeComboBox.SelectedIndex
    End Sub

    Private Sub CHK_HasMaxNetSettlement_Click(ByVal a As System.Object, ByVal b As System.EventArgs)
        Dim i As Integer = PileListBox.SelectedIndex
        ps(i).HasMaxNetSettlement = HasMaxNetCheckBox.Checked
    End Sub

    Private Sub BTN_SetElastic_Click(ByVal a As System.Object, ByVal b As System.EventArgs)
        Dim i As Integer = PileListBox.SelectedIndex
        If ps Is Nothing OrElse i < 0 OrElse i > ps.GetUpperBound(0) Then Exit Sub
        ' The button's Tag is converted with CInt, so each tag must hold integer text; the
        ' project's unit system is passed along with it.
        ps(i).SetCriteria(CInt(CType(a, Button).Tag), CountryLookup.Project3D.GeneralInfo.UnitSystem)
        ' Refreshes every control from the criterion so the screen shows whatever SetCriteria set.
        UpdatePS(ps(i))
    End Sub
#End Region

#Region "Slope Criterion"
    Private Sub CHK_UseSlope_CheckedChanged(ByVal a As System.Object, ByVal b As System.EventArgs) Handles UseSlopeCheckBox.CheckedChanged
        ' The slope panel and the slope group panel are shown alternately, so exactly one of them
        ' is visible; the flag is stored into ps only by GET_PS after OK.
        SlopePanel.Visible = UseSlopeCheckBox.Checked
        If UseSlopeCheckBox.Checked Then
            SlopeGroupPanel.Visible = False
        Else
            SlopeGroupPanel.Visible = True
        End If
    End Sub
#End Region

#End Region

End Class
