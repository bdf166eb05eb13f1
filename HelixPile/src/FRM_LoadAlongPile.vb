' Edits a working copy of a load group in a modal dialog and, only when the user confirms with OK,
' writes it back and recalculates section loads. Each constructor copies the passed object into
' L_edit, shows the dialog and blocks until OK or Cancel hides it; only OK sets GetVals, so only
' then do GetBasicFRM, the IncludePileWeight update and CalculateAllLoads run. While the dialog is
' open, picking a list entry loads one BasicLoad into the controls through UdpateForm, and each
' control's handler writes its change back to that load at stage MyN, or to all stages when
' IsSameAllStages is set. Option Compare Text makes string comparisons in this file
' case-insensitive.
Option Compare Text

Imports Loads

Partial Public Class FRM_LoadAlongPile
    ''' <summary>
    ''' Set to True only by the OK button; the constructors read it after ShowDialog returns to
    ''' decide whether anything is written back.
    ''' </summary>
    Public GetVals As Boolean

    ''' <summary>
    ''' Working copy filled in SetupBasicFrm; the caller's object is changed only when GetBasicFRM
    ''' copies this back, so Cancel discards every edit.
    ''' </summary>
    Dim L_edit As LoadGroup
    ''' <summary>
    ''' Stage index whose values the text boxes and IsActive check box show and edit.
    ''' </summary>
    Dim MyN As Integer

    ''' <summary>
    ''' True while UdpateForm fills the controls, so the type and grid handlers ignore changes that
    ''' come from code rather than the user.
    ''' </summary>
    Dim H1 As Boolean


    ''' <summary>
    ''' L is late bound and must support CopyTo with a LoadGroup in both directions; the handlers
    ''' are attached before SetupBasicFrm so that its selection of the first load already fills the
    ''' controls.
    ''' </summary>
    Sub New(ByRef L As Object, ByRef MyN1 As Integer)


        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        AddHandler BtnNewLoad.Click, AddressOf RBTN_New1_Click
        AddHandler BtnDeleteLoad.Click, AddressOf RBTN_Delete1_Click
        AddHandler CmbType.SelectedValueChanged, AddressOf CBX_Type_SelectedItemCommitted
        AddHandler ChkApplySameAllStages.Click, AddressOf CHK_ApplySameAllStages_Click
        AddHandler ChkIsActive.Click, AddressOf CHK_IsActive_Click
        AddHandler GridStages.CellValidated, AddressOf DGR_CellValidated
        ' Filled before SetupBasicFrm so that UdpateForm's check of excitationMultiplierId against
        ' the combo's item count sees the defined time histories.
        updateTimeHistoriesCombo()
        SetupBasicFrm(L, MyN1)
        PanelCoords.Visible = False
        ' Blocks until BtnOk or BtnCancel hides the form; code after this line runs once per
        ' dialog.
        Me.ShowDialog()
        If GetVals = True Then
            GetBasicFRM(L, MyN1)
            For i As Integer = 0 To CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).Stages.Count - 1
                CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).Stages(i).GeneralInfo.IncludePileWeight = CmbPileWeight.SelectedIndex
            Next
            CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).CalculateAllLoads()
            SummaryTableBuilder.ExamineAllLinks(UnitConversions.SelectedLoadCase, CountryLookup.DesignSections)
            ' Copies the confirmed group into the first anchor of every design section, sets each
            ' of their stages' pile weight option and recalculates each section.
            If Me.ChkCopyToAllSections.Checked Then
                For j As Integer = 0 To CountryLookup.DesignSections.GetUpperBound(0)
                    ' Creates the target group when it is absent so CopyTo has an object to fill.
                    If CountryLookup.DesignSections(j).Anchors3(0).MyLoads Is Nothing Then CountryLookup.DesignSections(j).Anchors3(0).MyLoads = New LoadGroup
                    Me.L_edit.CopyTo(CountryLookup.DesignSections(j).Anchors3(0).MyLoads)
                    For StageCounter As Integer = 0 To CountryLookup.DesignSections(j).Stages.Count - 1
                        CountryLookup.DesignSections(j).Stages(StageCounter).GeneralInfo.IncludePileWeight = CmbPileWeight.SelectedIndex
                    Next
                    CountryLookup.DesignSections(j).CalculateAllLoads()
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same flow as the first constructor, but the caller sets the coordinates panel visibility and
    ''' the copy-to-all-sections option is hidden, so confirmed edits reach only the selected
    ''' section.
    ''' </summary>
    Sub New(ByRef L As Object, ByRef MyN1 As Integer, ByRef CoordPanelVisible As Boolean)


        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        AddHandler BtnNewLoad.Click, AddressOf RBTN_New1_Click
        AddHandler BtnDeleteLoad.Click, AddressOf RBTN_Delete1_Click
        AddHandler CmbType.SelectedValueChanged, AddressOf CBX_Type_SelectedItemCommitted
        AddHandler ChkApplySameAllStages.Click, AddressOf CHK_ApplySameAllStages_Click
        AddHandler ChkIsActive.Click, AddressOf CHK_IsActive_Click
        AddHandler GridStages.CellValidated, AddressOf DGR_CellValidated
        updateTimeHistoriesCombo()
        SetupBasicFrm(L, MyN1)
        ' Must come after SetupBasicFrm, which always hides the panel.
        PanelCoords.Visible = CoordPanelVisible
        Me.ChkCopyToAllSections.Visible = False
        Me.ShowDialog()
        If GetVals = True Then
            GetBasicFRM(L, MyN1)
            For i As Integer = 0 To CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).Stages.Count - 1
                CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).Stages(i).GeneralInfo.IncludePileWeight = CmbPileWeight.SelectedIndex
            Next
            CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).CalculateAllLoads()
            SummaryTableBuilder.ExamineAllLinks(UnitConversions.SelectedLoadCase, CountryLookup.DesignSections)
        End If
    End Sub
    Private Sub SetupBasicFrm(ByRef a As Object, ByRef b As Integer)
        Me.L_edit = New LoadGroup
        a.CopyTo(Me.L_edit)
        MyN = b
        UpdateLoadTypes(Me.CmbType)
        UpdateLoadList(Me.L_edit, Me.ListLoads)
        ' Raises ListLoads.SelectedIndexChanged, which loads the first load into the detail
        ' controls.
        If L_edit.MyLoads Is Nothing = False Then Me.ListLoads.SelectedIndex = 0
        Me.PanelCoords.Visible = False
        Me.LblCoordCaption.Text = CountryLookup.GeneralInfo.pan
        Me.LblCoordUnitA.Text = CountryLookup.GeneralInfo.pan

        Me.LblUnitFx.Text = CountryLookup.GeneralInfo.b
        Me.LblFzCaption.Text = CountryLookup.GeneralInfo.b
        Me.LblMyCaption.Text = CountryLookup.GeneralInfo.b

        Me.LblMxUnit.Text = CountryLookup.GeneralInfo.r
        Me.LblFzUnitTop.Text = CountryLookup.GeneralInfo.r
        ' Each column header gets " Layer (unit)" appended, with the force unit for Fz, Fy and Fx
        ' and the moment unit for Mx and My.
        Me.ColFz.HeaderText = Me.ColFz.HeaderText + " Layer (" + CountryLookup.GeneralInfo.b + ")"
        Me.ColFy.HeaderText = Me.ColFy.HeaderText + " Layer (" + CountryLookup.GeneralInfo.b + ")"
        Me.ColFx.HeaderText = Me.ColFx.HeaderText + " Layer (" + CountryLookup.GeneralInfo.b + ")"
        Me.ColMx.HeaderText = Me.ColMx.HeaderText + " Layer (" + CountryLookup.GeneralInfo.r + ")"
        Me.ColMy.HeaderText = Me.ColMy.HeaderText + " Layer (" + CountryLookup.GeneralInfo.r + ")"

        ' The pile weight option is read from the current stage of the selected section and later
        ' written to all of its stages.
        Me.CmbPileWeight.SelectedIndex = CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).Stages(CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage).GeneralInfo.IncludePileWeight
    End Sub
    ''' <summary>
    ''' Stores the still-selected load's fields, spreads stage MyN values to all stages for each
    ''' load flagged IsSameAllStages, copies the working group back into a and applies the pile
    ''' weight option to every stage of the selected section.
    ''' </summary>
    Private Sub GetBasicFRM(ByRef a As Object, ByRef b As Integer)
        If L_edit.MyLoads Is Nothing = False Then
            getForm(L_edit.MyLoads(Me.ListLoads.SelectedIndex))
            For i As Integer = 0 To Me.L_edit.MyLoads.Count - 1
                If Me.L_edit.MyLoads(i).IsSameAllStages = True Then
                    Dim Fx As Double, Fz As Double, My As Double, Mx As Double, Myy As Double, Myx As Double
                    ' Values from stage MyN are passed in the order FX, FZ, Mx, FY, My, followed
                    ' by Myx, which stays at its default of zero; PassSameLoadAllstages1 uses the
                    ' same order.
                    Fx = Me.L_edit.MyLoads(i).FX(MyN) : Fz = Me.L_edit.MyLoads(i).FZ(MyN) : My = Me.L_edit.MyLoads(i).Mx(MyN)
                    Mx = Me.L_edit.MyLoads(i).FY(MyN) : Myy = Me.L_edit.MyLoads(i).My(MyN)
                    Me.L_edit.MyLoads(i).PassSameLoadToAllStages(Fx, Fz, My, Mx, Myy, Myx)
                End If
            Next
        End If
        Me.L_edit.CopyTo(a)
        For i As Integer = 0 To CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).Stages.Count - 1
            CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).Stages(i).GeneralInfo.IncludePileWeight = CmbPileWeight.SelectedIndex
        Next
    End Sub


    Private Sub UpdateLoadTypes(ByRef A As System.Windows.Forms.ComboBox)
        A.Items.Clear()
        ' The item position in the combo equals the load type code, which UdpateForm, getForm and
        ' Lname1 rely on.
        For i As Integer = 0 To LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions.GetUpperBound(0)
            A.Items.Add(LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(i))
        Next
    End Sub
    Private Sub UpdateLoadList(ByRef A As LoadGroup, ByRef b As System.Windows.Forms.ListBox)
        Dim Astr As String
        b.Items.Clear()
        If A.MyLoads Is Nothing = False Then
            For i As Integer = 0 To A.MyLoads.Count - 1
                Astr = Lname1(A.MyLoads(i))
                b.Items.Add(Astr)
            Next
        End If

    End Sub
    Private Function Lname1(ByRef a As BasicLoad) As String
        ' List text is the load name followed by the description at the load's Type index.
        Lname1 = a.Name & " (" & LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(a.Type)
    End Function
    ''' <summary>
    ''' One row per entry of VAL: column 0 holds 1 or 0 for IsActive, columns 1 to 5 hold FZ, FX,
    ''' FY, Mx and My, the same order DGR_CellValidated reads back.
    ''' </summary>
    Private Sub UpdateGrid(ByRef A As BasicLoad, ByRef b As System.Windows.Forms.DataGridView)
        Dim counter As Integer
        b.Rows.Clear()
        If A.VAL Is Nothing = False Then
            For counter = 0 To A.VAL.Count - 1
                b.Rows.Add()
                If A.IsActive(counter) Then
                    b.Item(0, counter).Value = 1
                Else
                    b.Item(0, counter).Value = 0
                End If
                b.Item(1, counter).Value = A.FZ(counter)
                b.Item(2, counter).Value = A.FX(counter)
                b.Item(3, counter).Value = A.FY(counter)
                b.Item(4, counter).Value = A.Mx(counter)
                b.Item(5, counter).Value = A.My(counter)
                ' Row headers take the stage names of the selected section by the same index, so
                ' VAL must not have more entries than that section has stages.
                b.Rows(counter).HeaderCell.Value = CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).Stages(counter).Name
            Next
        End If
    End Sub

    ''' <summary>
    ''' Shows the single set of force boxes when one load applies to all stages, otherwise the
    ''' per-stage grid.
    ''' </summary>
    Private Sub CHK_ApplySameAllStages_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkApplySameAllStages.CheckedChanged
        If Me.ChkApplySameAllStages.Checked Then
            Me.GroupForces.Visible = True
            Me.GroupLoadGrid.Visible = False
        Else
            Me.GroupForces.Visible = False
            Me.GroupLoadGrid.Visible = True
        End If
    End Sub

    Private Sub LST_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListLoads.SelectedIndexChanged
        If Me.ListLoads.SelectedIndex >= 0 Then
            GroupLoadDetails.Enabled = True
            ' H1 is raised around UdpateForm so setting CmbType and refilling the grid do not
            ' write back into the load.
            H1 = True
            UdpateForm(L_edit.MyLoads(Me.ListLoads.SelectedIndex), MyN)
            H1 = False
        Else
            GroupLoadDetails.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Validating has already checked the text; the string is converted on assignment to the stage
    ''' MyN value, then copied to all stages if the load is flagged.
    ''' </summary>
    Private Sub TXT_Fx_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtFx.Validated
        Me.ErrorProv.SetError(sender, "")
        Dim tmp1$ = sender.Text, tmp2%
        tmp2 = ListLoads.SelectedIndex
        Me.L_edit.MyLoads(tmp2).VAL(MyN).FX = tmp1
        PassSameLoadAllstages1(Me.L_edit.MyLoads(tmp2))
    End Sub
    Private Sub TXT_Fyy_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtFy.Validated
        Me.ErrorProv.SetError(sender, "")
        Dim tmp1$ = sender.Text, tmp2%
        tmp2 = ListLoads.SelectedIndex
        Me.L_edit.MyLoads(tmp2).VAL(MyN).FY = tmp1
        PassSameLoadAllstages1(Me.L_edit.MyLoads(tmp2))
    End Sub
    Private Sub TXT_FZ_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtFz.Validated
        Me.ErrorProv.SetError(sender, "")
        Dim tmp1$ = sender.Text, tmp2%
        tmp2 = ListLoads.SelectedIndex
        Me.L_edit.MyLoads(tmp2).VAL(MyN).FZ = tmp1
        PassSameLoadAllstages1(Me.L_edit.MyLoads(tmp2))
    End Sub
    ''' <summary>
    ''' Only TxtFx, TxtFz and TxtMx are checked here; an exception from ValidateNumber cancels the
    ''' focus change and shows its message beside the box.
    ''' </summary>
    Private Sub TXT_F_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TxtFx.Validating, TxtFz.Validating, TxtMx.Validating
        Try
            UnitConversions.ValidateNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            Me.ErrorProv.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_Mx_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtMx.Validated
        Me.ErrorProv.SetError(sender, "")
        Dim tmp1$ = sender.Text, tmp2%
        tmp2 = ListLoads.SelectedIndex
        Me.L_edit.MyLoads(tmp2).VAL(MyN).Mxx = tmp1
        PassSameLoadAllstages1(Me.L_edit.MyLoads(tmp2))
    End Sub
    Private Sub TXT_My_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtMy.Validated
        Me.ErrorProv.SetError(sender, "")
        Dim tmp1$ = sender.Text, tmp2%
        tmp2 = ListLoads.SelectedIndex
        Me.L_edit.MyLoads(tmp2).VAL(MyN).Myy = tmp1
        PassSameLoadAllstages1(Me.L_edit.MyLoads(tmp2))
    End Sub
    ''' <summary>
    ''' When the load is flagged IsSameAllStages, the five text box values are converted to Double
    ''' and pushed to every stage; otherwise nothing happens.
    ''' </summary>
    Private Sub PassSameLoadAllstages1(ByRef a As BasicLoad)
        If a.IsSameAllStages Then
            Dim Fx As Double, Fz As Double, My As Double, Mx As Double, Myy As Double, Myx As Double
            Fx = Me.TxtFx.Text : My = Me.TxtMx.Text : Fz = Me.TxtFz.Text
            Mx = Me.TxtFy.Text : Myy = Me.TxtMy.Text
            a.PassSameLoadToAllStages(Fx, Fz, My, Mx, Myy, Myx)
        End If
    End Sub
    ''' <summary>
    ''' Validated cannot cancel the focus change, so an exception here only shows its message
    ''' through the error provider.
    ''' </summary>
    Private Sub TXT_name_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtName.Validated
        Me.ErrorProv.SetError(sender, "")
        Dim tmp1$ = sender.Text, tmp2%
        tmp2 = ListLoads.SelectedIndex
        Dim tmp3 As String
        Try
            For j As Integer = 0 To ListLoads.Items.Count - 1

                If StrComp(tmp1, tmp3) = 0 Then Throw New System.Exception("Name Already Used")
            Next
            ListLoads.Items(tmp2) = Lname1(L_edit.MyLoads(tmp2))
            Me.ListLoads.SelectedIndex = tmp2
            Me.TxtName.Text = tmp1
            Me.L_edit.MyLoads(tmp2).Name = tmp1
        Catch ex As Exception
            Me.ErrorProv.SetError(sender, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Rejects a name already used by another load, skipping the selected load's own index; for
    ''' example, with loads Wind and Dead, renaming Dead (index 1) to "wind" matches index 0 and is
    ''' rejected, while keeping "Dead" is allowed.
    ''' </summary>
    Private Sub TXT_name_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TxtName.Validating
        Dim i%
        Dim tmp3 As String, tmp4% = ListLoads.Items.Count
        Dim tmp1%
        tmp1 = ListLoads.SelectedIndex
        Try
            Dim tmp2$ = sender.Text
            For i = 1 To tmp4
                tmp3 = L_edit.MyLoads(i - 1).Name
                ' The loop runs from 1 to the item count and reads index i - 1, so every load is
                ' checked once.
                If StrComp(tmp2.ToUpper(), tmp3.ToUpper()) = 0 And tmp1 <> i - 1 Then Throw New System.Exception("Name Already Used")
            Next
        Catch ex As Exception
            e.Cancel = True
            Me.ErrorProv.SetError(sender, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Hiding rather than closing lets ShowDialog return in the constructor with the form's
    ''' controls still readable by GetBasicFRM.
    ''' </summary>
    Private Sub BTNOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        GetVals = True
        Me.Hide()
    End Sub

    Private Sub CBX_Type_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbType.SelectedIndexChanged

    End Sub


    ''' <summary>
    ''' Leaves GetVals False, so the constructor skips every write back.
    ''' </summary>
    Private Sub BTNCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Turning dynamic on with no time history defined opens the time history editor; if still none
    ''' exists, the box is unchecked, which runs this handler again through the Else branch and
    ''' clears isDynamicExcitation.
    ''' </summary>
    Private Sub CHBX_isdynamic_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ChkDynamic.CheckedChanged
        If ChkDynamic.Checked Then
            If TimeHistoryMultiplierStore.TimeHistoryMultipliers.Count = 0 Then

                MsgBox("No time histories were found,...please define one!", vbCritical)
                Dim fD As New FRM_timeHistory
                fD.ShowDialog()
                If TimeHistoryMultiplierStore.TimeHistoryMultipliers.Count = 0 Then
                    ChkDynamic.Checked = False
                    Exit Sub
                Else
                    updateTimeHistoriesCombo()
                    ' Picks the first history when none is selected, which stores index 0 as the
                    ' load's multiplier id.
                    If CmbMultiplier.SelectedIndex = -1 Then CmbMultiplier.SelectedIndex = 0
                End If
            End If
            L_edit.MyLoads(ListLoads.SelectedIndex).isDynamicExcitation = True
            LblDynamicCaption.Visible = True
            CmbMultiplier.Visible = True
            BtnEditHistory.Visible = True
        Else
            L_edit.MyLoads(ListLoads.SelectedIndex).isDynamicExcitation = False
            LblDynamicCaption.Visible = False
            CmbMultiplier.Visible = False
            BtnEditHistory.Visible = False
        End If
    End Sub

    Private Sub BTN_editTimeHistory_Click(sender As Object, e As EventArgs) Handles BtnEditHistory.Click
        Dim fD As New FRM_timeHistory
        fD.ShowDialog()
        updateTimeHistoriesCombo()
    End Sub
    ''' <summary>
    ''' A history's position in the combo is the excitationMultiplierId stored on a load.
    ''' </summary>
    Public Sub updateTimeHistoriesCombo()
        CmbMultiplier.Items.Clear()
        For multiplierIndex As Integer = 0 To TimeHistoryMultiplierStore.TimeHistoryMultipliers.Count - 1 Step 1
            CmbMultiplier.Items.Add(TimeHistoryMultiplierStore.TimeHistoryMultipliers(multiplierIndex).name)
        Next
    End Sub

    ' the load list, detail and grid routines of the twin form FRM_LoadGroup, on this form's controls
    Private Sub UdpateForm(ByRef A As BasicLoad, ByVal N As Integer)
        ' Setting these controls raises their change events; H1 makes the type and grid handlers
        ' ignore them, while the same-all-stages and dynamic handlers still update panel
        ' visibility.
        TxtName.Text = A.Name
        CmbType.SelectedIndex = A.Type
        ChkIsActive.Checked = A.IsActive(N)
        ChkApplySameAllStages.Checked = A.IsSameAllStages
        TxtFx.Text = A.FX(N) : TxtFy.Text = A.FY(N) : TxtFz.Text = A.FZ(N)
        TxtMx.Text = A.Mx(N) : TxtMy.Text = A.My(N)
        ChkDynamic.Checked = A.isDynamicExcitation
        ' Only selects a multiplier that is present in the combo; an id past the last item leaves
        ' the current selection unchanged.
        If A.isDynamicExcitation AndAlso A.excitationMultiplierId < CmbMultiplier.Items.Count Then CmbMultiplier.SelectedIndex = A.excitationMultiplierId
        UpdateGrid(A, GridStages)
    End Sub
    ''' <summary>
    ''' Flushes name, type and the same-all-stages flag of the selected load; SetIsPermanent runs
    ''' after Type is assigned so it sees the new type.
    ''' </summary>
    Private Sub getForm(ByRef A As BasicLoad)
        A.Name = TxtName.Text
        If CmbType.SelectedIndex >= 0 Then A.Type = CmbType.SelectedIndex
        A.SetIsPermanent()
        A.IsSameAllStages = ChkApplySameAllStages.Checked
        PassSameLoadAllstages1(A)
    End Sub
    Private Sub RBTN_New1_Click(sender As Object, e As EventArgs)
        ' After AddLoad, the list is rebuilt and its last entry selected, which loads that entry
        ' into the detail controls.
        L_edit.AddLoad(CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).Stages.Count - 1)
        UpdateLoadList(L_edit, ListLoads)
        ListLoads.SelectedIndex = ListLoads.Items.Count - 1
    End Sub
    Private Sub RBTN_Delete1_Click(sender As Object, e As EventArgs)
        Dim SelIndex As Integer = ListLoads.SelectedIndex
        If SelIndex < 0 Then Exit Sub
        L_edit.MyLoads.RemoveAt(SelIndex)
        UpdateLoadList(L_edit, ListLoads)
        ' Keeps the selection at the same position or the new last item; deleting index 2 of 3
        ' loads selects index Min(2, 1) = 1, and deleting the only load gives -1, which disables
        ' the details group.
        ListLoads.SelectedIndex = Math.Min(SelIndex, ListLoads.Items.Count - 1)
    End Sub
    Private Sub CBX_Type_SelectedItemCommitted(sender As Object, e As EventArgs)
        ' Skips programmatic changes during UdpateForm and the times when no load or no type is
        ' selected.
        If H1 OrElse ListLoads.SelectedIndex < 0 OrElse CmbType.SelectedIndex < 0 Then Exit Sub
        Dim SelIndex As Integer = ListLoads.SelectedIndex
        L_edit.MyLoads(SelIndex).Type = CmbType.SelectedIndex
        L_edit.MyLoads(SelIndex).SetIsPermanent()
        ListLoads.Items(SelIndex) = Lname1(L_edit.MyLoads(SelIndex))
    End Sub
    Private Sub CHK_ApplySameAllStages_Click(sender As Object, e As EventArgs)
        If ListLoads.SelectedIndex < 0 Then Exit Sub
        L_edit.MyLoads(ListLoads.SelectedIndex).IsSameAllStages = ChkApplySameAllStages.Checked
        PassSameLoadAllstages1(L_edit.MyLoads(ListLoads.SelectedIndex))
        UpdateGrid(L_edit.MyLoads(ListLoads.SelectedIndex), GridStages)
    End Sub
    Private Sub CHK_IsActive_Click(sender As Object, e As EventArgs)
        If ListLoads.SelectedIndex < 0 Then Exit Sub
        ' Only stage MyN is switched; the grid is redrawn so its column 0 matches.
        L_edit.MyLoads(ListLoads.SelectedIndex).VAL(MyN).IsActive = ChkIsActive.Checked
        UpdateGrid(L_edit.MyLoads(ListLoads.SelectedIndex), GridStages)
    End Sub
    Private Sub DGR_CellValidated(sender As Object, e As DataGridViewCellEventArgs)
        If H1 OrElse ListLoads.SelectedIndex < 0 OrElse e.RowIndex < 0 Then Exit Sub
        Dim S As StagePointLoad = L_edit.MyLoads(ListLoads.SelectedIndex).VAL(e.RowIndex)
        Dim V As Object = GridStages.Item(e.ColumnIndex, e.RowIndex).Value
        ' Column order matches UpdateGrid: 0 IsActive, then FZ, FX, FY, Mxx and Myy.
        Select Case e.ColumnIndex
            Case 0 : S.IsActive = CBool(V)
            Case 1 : S.FZ = CDbl(V)
            Case 2 : S.FX = CDbl(V)
            Case 3 : S.FY = CDbl(V)
            Case 4 : S.Mxx = CDbl(V)
            Case 5 : S.Myy = CDbl(V)
        End Select
    End Sub

    Private Sub CBX_dynamicMultipliers_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbMultiplier.SelectedIndexChanged
        ' The combo reports -1 when it is cleared or nothing is selected; that must not overwrite
        ' the load's stored multiplier id.
        If CmbMultiplier.SelectedIndex <= -1 Then Exit Sub
        L_edit.MyLoads(Me.ListLoads.SelectedIndex).excitationMultiplierId = CmbMultiplier.SelectedIndex
    End Sub

End Class
