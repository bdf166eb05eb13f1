' Modal dialog that edits a private copy of a load group and writes it back only when OK is
' pressed. A constructor copies the caller's group into the copy, shows the form and, after OK,
' copies the loads back, sets every stage's pile-weight option from the combo and recalculates
' loads. The list box shows one line per load in the copy; selecting a line fills the text boxes
' and the per-stage grid for that load. Validated and click handlers then write edits straight
' into the copy at stage MyN. IsUpdating stops the type combo and the grid from writing back while
' the controls are being filled.
Partial Public Class FRM_LoadGroup
    ''' <summary>
    ''' Set only by the OK button. The constructors read it after ShowDialog returns, so Cancel or
    ''' closing the window leaves the caller's group unchanged.
    ''' </summary>
    Public GetVals As Boolean
    ''' <summary>
    ''' Working copy created in SetupBasicFrm. All handlers edit this copy, and GetBasicFRM copies
    ''' it back over the caller's group.
    ''' </summary>
    Private MyLOADGROUP As Loads.LoadGroup
    ''' <summary>
    ''' Stage index taken from PID. The text boxes and the IsActive check box read and write the
    ''' stage at this index.
    ''' </summary>
    Private MyN As Integer
    ''' <summary>
    ''' True only while LST_SelectedIndexChanged fills the controls, so changes made by code to the
    ''' type combo and the grid are not stored as user edits.
    ''' </summary>
    Private IsUpdating As Boolean
    ''' <summary>
    ''' Index into CountryLookup.DesignSections, read once from UnitConversions.SelectedLoadCase
    ''' when the form is created.
    ''' </summary>
    Private MyGeneralFemModel As Integer = UnitConversions.SelectedLoadCase 'the design section being edited

    Friend Sub New(ByRef MainLoadGroup As Loads.LoadGroup, ByRef PID As Integer)
        ' This call is required by the designer.
        InitializeComponent()
        ' None of these six handlers has a Handles clause, so without these lines new, delete,
        ' type, check box and grid edits would never reach the working copy.
        AddHandler RBTN_New1.Click, AddressOf RBTN_New1_Click
        AddHandler RBTN_Delete1.Click, AddressOf RBTN_Delete1_Click
        AddHandler CBX_Type.SelectedValueChanged, AddressOf CBX_Type_SelectedItemCommitted
        AddHandler CHK_ApplySameAllStages.Click, AddressOf CHK_ApplySameAllStages_Click
        AddHandler CHK_IsActive.Click, AddressOf CHK_IsActive_Click
        AddHandler DGR.CellValidated, AddressOf DGR_CellValidated
        ' The time-history combo must be filled before SetupBasicFrm selects the first load,
        ' because UdpateForm selects the stored multiplier only when its index is below the item
        ' count.
        updateTimeHistoriesCombo()

        SetupBasicFrm(MainLoadGroup, PID)

        PNL_Location.Visible = False
        ' Blocks until OK or Cancel hides the form. Hide ends the modal loop but keeps the
        ' controls readable for the code below.
        Me.ShowDialog()

        If GetVals = True Then
            GetBasicFRM(MainLoadGroup, PID)
            For i = 0 To CountryLookup.DesignSections(MyGeneralFemModel).Stages.Count - 1
                CountryLookup.DesignSections(MyGeneralFemModel).Stages(i).GeneralInfo.IncludePileWeight = CBX_PileWeight.SelectedIndex
            Next
            ' Loads are recalculated only after the pile-weight option is written to every stage,
            ' so the totals include the choice just made.
            CountryLookup.DesignSections(MyGeneralFemModel).CalculateAllLoads()
            SummaryTableBuilder.ExamineAllLinks(MyGeneralFemModel, CountryLookup.DesignSections())

            'applying the same loads to all sections
            If CHK_ApplyAllSections.Checked Then
                ' Covers every design section, the current one included. A missing group on the
                ' first anchor is created first so CopyTo has a target, and each section then
                ' recalculates its own loads.
                For i = 0 To CountryLookup.DesignSections.GetUpperBound(0)

                    If CountryLookup.DesignSections(i).Anchors3(0).MyLoads Is Nothing Then
                        CountryLookup.DesignSections(i).Anchors3(0).MyLoads = New Loads.LoadGroup
                    End If
                    MyLOADGROUP.CopyTo(CountryLookup.DesignSections(i).Anchors3(0).MyLoads)
                    For j = 0 To CountryLookup.DesignSections(i).Stages.Count - 1
                        CountryLookup.DesignSections(i).Stages(j).GeneralInfo.IncludePileWeight = CBX_PileWeight.SelectedIndex
                    Next
                    CountryLookup.DesignSections(i).CalculateAllLoads()

                Next

            End If

        End If
    End Sub
    Friend Sub New(ByRef MainLoadGroup As Loads.LoadGroup, ByRef PID As Integer, ByVal Mode As Boolean)
        ' This call is required by the designer.
        InitializeComponent()
        AddHandler RBTN_New1.Click, AddressOf RBTN_New1_Click
        AddHandler RBTN_Delete1.Click, AddressOf RBTN_Delete1_Click
        AddHandler CBX_Type.SelectedValueChanged, AddressOf CBX_Type_SelectedItemCommitted
        AddHandler CHK_ApplySameAllStages.Click, AddressOf CHK_ApplySameAllStages_Click
        AddHandler CHK_IsActive.Click, AddressOf CHK_IsActive_Click
        AddHandler DGR.CellValidated, AddressOf DGR_CellValidated
        updateTimeHistoriesCombo()

        SetupBasicFrm(MainLoadGroup, PID)

        ' SetupBasicFrm hides the offset panel, so this line must follow that call for Mode to
        ' take effect.
        PNL_Location.Visible = Mode

        ' This overload never copies loads to other sections, so the option is hidden.
        CHK_ApplyAllSections.Visible = False
        Me.ShowDialog()

        If GetVals = True Then
            GetBasicFRM(MainLoadGroup, PID)
            For i = 0 To CountryLookup.DesignSections(MyGeneralFemModel).Stages.Count - 1
                CountryLookup.DesignSections(MyGeneralFemModel).Stages(i).GeneralInfo.IncludePileWeight = CBX_PileWeight.SelectedIndex
            Next
            CountryLookup.DesignSections(MyGeneralFemModel).CalculateAllLoads()
            SummaryTableBuilder.ExamineAllLinks(MyGeneralFemModel, CountryLookup.DesignSections())
        End If
    End Sub
    ''' <summary>
    ''' The caller's group is copied into a new group so that a cancelled dialog discards all edits.
    ''' Selecting index 0 raises LST_SelectedIndexChanged, which loads the first load into the
    ''' controls. With no loads, nothing is selected.
    ''' </summary>
    Private Sub SetupBasicFrm(ByRef MY_LOADGROUP As Object, ByRef PID As Integer)
        MyLOADGROUP = New Loads.LoadGroup
        MY_LOADGROUP.CopyTo(MyLOADGROUP)

        MyN = PID

        UpdateLoadTypes(CBX_Type)
        UpdateLoadList(MyLOADGROUP, LST)

        If MyLOADGROUP.MyLoads IsNot Nothing Then
            If MyLOADGROUP.MyLoads.Count > 0 Then
                LST.SelectedIndex = 0
            End If
        End If

        ' Both constructors run this first, and only the overload with Mode sets the panel visible
        ' again afterwards.
        PNL_Location.Visible = False
        LBL_XUnit.Text = MOD_3D_Project.GeneralInfo.PAN
        LBL_YUnit.Text = MOD_3D_Project.GeneralInfo.PAN
        LBL_FxUnit.Text = MOD_3D_Project.GeneralInfo.B
        LBL_FzUnit.Text = MOD_3D_Project.GeneralInfo.B
        LBL_FyUnit.Text = MOD_3D_Project.GeneralInfo.B

        LBL_MyUnit.Text = MOD_3D_Project.GeneralInfo.R
        LBL_MxUnit.Text = MOD_3D_Project.GeneralInfo.R
        ' Appends the unit and a closing bracket to the designer header text. Because this runs
        ' once per form instance, each header gets the unit only once.
        COL_Fz.HeaderText = COL_Fz.HeaderText + "" + MOD_3D_Project.GeneralInfo.B + "]"
        COL_Fy.HeaderText = COL_Fy.HeaderText + "" + MOD_3D_Project.GeneralInfo.B + "]"
        COL_Fx.HeaderText = COL_Fx.HeaderText + "" + MOD_3D_Project.GeneralInfo.B + "]"
        COL_Mxx.HeaderText = COL_Mxx.HeaderText + "" + MOD_3D_Project.GeneralInfo.R + "]"
        COL_Myy.HeaderText = COL_Myy.HeaderText + "" + MOD_3D_Project.GeneralInfo.R + "]"

        ' The combo starts from the current stage's setting, but on OK the chosen index is written
        ' to every stage.
        CBX_PileWeight.SelectedIndex = CountryLookup.DesignSections(MyGeneralFemModel).Stages(CountryLookup.DesignSections(MyGeneralFemModel).CurrentStage).GeneralInfo.IncludePileWeight

    End Sub
    ''' <summary>
    ''' Stores the controls of the selected load with getForm. For each load marked
    ''' same-for-all-stages, it then reads the load's values at stage MyN and passes them to every
    ''' stage, before copying the working group over the caller's group.
    ''' </summary>
    Private Sub GetBasicFRM(ByRef MY_LOADGROUP As Object, ByRef PID As Integer)
        If MyLOADGROUP.MyLoads IsNot Nothing Then
            getForm(MyLOADGROUP.MyLoads(LST.SelectedIndex))

            For i = 0 To MyLOADGROUP.MyLoads.Count - 1
                If MyLOADGROUP.MyLoads(i).IsSameAllStages Then
                    Dim FX As Double = MyLOADGROUP.MyLoads(i).FX(MyN)
                    Dim FZ As Double = MyLOADGROUP.MyLoads(i).FZ(MyN)
                    Dim Mx As Double = MyLOADGROUP.MyLoads(i).Mx(MyN)

                    Dim FY As Double = MyLOADGROUP.MyLoads(i).FY(MyN)
                    Dim MY As Double = MyLOADGROUP.MyLoads(i).My(MyN)

                    ' MZ is never assigned, so it is passed as the Double default of zero.
                    Dim MZ As Double

                    Call MyLOADGROUP.MyLoads(i).PassSameLoadToAllStages(FX, FZ, Mx, FY, MY, MZ)

                End If
            Next

        End If

        'copy the results to the original LoadGroup
        MyLOADGROUP.CopyTo(MY_LOADGROUP)

        For i = 0 To CountryLookup.DesignSections(MyGeneralFemModel).Stages.Count - 1
            CountryLookup.DesignSections(MyGeneralFemModel).Stages(i).GeneralInfo.IncludePileWeight = CBX_PileWeight.SelectedIndex
        Next
    End Sub
    ''' <summary>
    ''' The combo position is the value stored in BasicLoad.Type, and Lname1 indexes
    ''' LoadTypeDescriptions with that same value, so both must use this array in this order.
    ''' </summary>
    Private Sub UpdateLoadTypes(ByRef cbxloadtype As ComboBox)
        cbxloadtype.Items.Clear()

        For i = 0 To LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions.GetUpperBound(0)
            cbxloadtype.Items.Add(LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(i))
        Next
    End Sub
    ''' <summary>
    ''' List position i always stands for MyLoads(i), and every handler relies on this. The list
    ''' must therefore be rebuilt after any load is added or removed.
    ''' </summary>
    Private Sub UpdateLoadList(ByRef A As Loads.LoadGroup, ByRef B As ListBox)
        B.Items.Clear()
        If A.MyLoads IsNot Nothing Then
            For i = 0 To A.MyLoads.Count - 1
                Dim ST As String = Lname1(A.MyLoads(i))
                B.Items.Add(ST)
            Next
        End If
    End Sub
    ''' <summary>
    ''' A load named L1 with Type 2 shows as "L1 , " followed by the third entry of
    ''' LoadTypeDescriptions.
    ''' </summary>
    Private Function Lname1(ByRef A As Loads.BasicLoad) As String
        Return A.Name + " , " + LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(A.Type)
    End Function

    ''' <summary>
    ''' Builds one row per entry in VAL, with columns IsActive, FZ, FX, FY, Mx and My.
    ''' DGR_CellValidated maps columns back in the same order. Row headers come from the stage
    ''' names, so row i must have a stage at index i.
    ''' </summary>
    Private Sub UpdateGrid(ByRef A As Loads.BasicLoad, ByRef B As DataGridView)
        B.Rows.Clear()
        If A.VAL IsNot Nothing Then
            For i = 0 To A.VAL.Count - 1
                B.Rows.Add()
                If A.IsActive(i) Then
                    ' Active is shown as 1 or 0. DGR_CellValidated reads it back with CBool, so
                    ' any non-zero value becomes True.
                    B.Item(0, i).Value = 1
                Else
                    B.Item(0, i).Value = 0
                End If

                B.Item(1, i).Value = A.FZ(i)
                B.Item(2, i).Value = A.FX(i)
                B.Item(3, i).Value = A.FY(i)
                B.Item(4, i).Value = A.Mx(i)
                B.Item(5, i).Value = A.My(i)

                B.Rows(i).HeaderCell.Value = CountryLookup.DesignSections(MyGeneralFemModel).Stages(i).Name

            Next
        End If
    End Sub

    ''' <summary>
    ''' Also raised when UdpateForm sets Checked, so the group boxes always match the selected
    ''' load's flag.
    ''' </summary>
    Private Sub CHK_ApplySameAllStages_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_ApplySameAllStages.CheckedChanged
        If CHK_ApplySameAllStages.Checked Then
            GRP_LoadAllStages.Visible = True
            GRP_LoadPerStage.Visible = False

        Else
            GRP_LoadAllStages.Visible = False
            GRP_LoadPerStage.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' A value of -1 comes from an empty or cleared list, and in that case data entry is disabled.
    ''' IsUpdating is set around UdpateForm so the type combo and the refilled grid do not write
    ''' back.
    ''' </summary>
    Private Sub LST_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LST.SelectedIndexChanged
        If LST.SelectedIndex >= 0 Then
            GRP_LoadData.Enabled = True

            IsUpdating = True
            UdpateForm(MyLOADGROUP.MyLoads(LST.SelectedIndex), MyN)

            IsUpdating = False
        Else
            GRP_LoadData.Enabled = False

        End If

    End Sub
    ''' <summary>
    ''' Runs only after Validating accepts the text. The value goes into stage MyN of the selected
    ''' load, and then all five boxes are spread to every stage if the load is same-for-all-stages.
    ''' </summary>
    Private Sub TXT_Fx_Validated(sender As Object, e As EventArgs) Handles TXT_Fx.Validated
        ErrorProvider1.SetError(sender, "")
        Dim MYSTRING As String = sender.Text
        Dim SelIndex As Integer = LST.SelectedIndex
        MyLOADGROUP.MyLoads(SelIndex).VAL(MyN).FX = MYSTRING
        PassSameLoadAllstages1(MyLOADGROUP.MyLoads(SelIndex))
    End Sub

    Private Sub TXT_Fyy_Validated(sender As Object, e As EventArgs) Handles TXT_Fyy.Validated
        ErrorProvider1.SetError(sender, "")
        Dim MYSTRING As String = sender.Text
        Dim SelIndex As Integer = LST.SelectedIndex
        MyLOADGROUP.MyLoads(SelIndex).VAL(MyN).FY = MYSTRING
        PassSameLoadAllstages1(MyLOADGROUP.MyLoads(SelIndex))
    End Sub

    Private Sub TXT_FZ_Validated(sender As Object, e As EventArgs) Handles TXT_FZ.Validated
        ErrorProvider1.SetError(sender, "")
        Dim MYSTRING As String = sender.Text
        Dim SelIndex As Integer = LST.SelectedIndex
        MyLOADGROUP.MyLoads(SelIndex).VAL(MyN).FZ = MYSTRING
        PassSameLoadAllstages1(MyLOADGROUP.MyLoads(SelIndex))
    End Sub
    ''' <summary>
    ''' Handles three of the text boxes. An exception from ValidateNumber cancels the focus change
    ''' and shows its message, and the matching Validated handler clears the error once a value is
    ''' accepted.
    ''' </summary>
    Private Sub TXT_F_Validating(sender As Object, e As ComponentModel.CancelEventArgs) Handles TXT_Fx.Validating, TXT_FZ.Validating, TXT_Mx.Validating
        Try

            UnitConversions.ValidateNumber(sender)

        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_Mx_Validated(sender As Object, e As EventArgs) Handles TXT_Mx.Validated
        ErrorProvider1.SetError(sender, "")
        Dim MYSTRING As String = sender.Text
        Dim SelIndex As Integer = LST.SelectedIndex
        MyLOADGROUP.MyLoads(SelIndex).VAL(MyN).Mxx = MYSTRING
        PassSameLoadAllstages1(MyLOADGROUP.MyLoads(SelIndex))
    End Sub

    Private Sub TXT_My_Validated(sender As Object, e As EventArgs) Handles TXT_My.Validated
        ErrorProvider1.SetError(sender, "")
        Dim MYSTRING As String = sender.Text
        Dim SelIndex As Integer = LST.SelectedIndex
        MyLOADGROUP.MyLoads(SelIndex).VAL(MyN).Myy = MYSTRING
        PassSameLoadAllstages1(MyLOADGROUP.MyLoads(SelIndex))
    End Sub
    ''' <summary>
    ''' Reads all five text boxes, not only the edited one, so each edit sends the full set of
    ''' values to every stage. Loads not marked same-for-all-stages are left as they are.
    ''' </summary>
    Private Sub PassSameLoadAllstages1(ByRef LOAD As Loads.BasicLoad)
        If LOAD.IsSameAllStages Then
            Dim FX As Double = TXT_Fx.Text
            Dim MX As Double = TXT_Mx.Text
            Dim FZ As Double = TXT_FZ.Text
            Dim FY As Double = TXT_Fyy.Text
            Dim MY As Double = TXT_My.Text
            Dim MZ As Double
            LOAD.PassSameLoadToAllStages(FX, FZ, MX, FY, MY, MZ)
        End If

    End Sub
    ''' <summary>
    ''' Runs only after TXT_name_Validating has accepted the name. Any exception shown here leaves
    ''' the load's stored name unchanged.
    ''' </summary>
    Private Sub TXT_name_Validated(sender As Object, e As EventArgs) Handles TXT_name.Validated
        ErrorProvider1.SetError(sender, "")

        Dim MYSTRING As String = sender.Text
        Dim SelIndex As Integer = LST.SelectedIndex

        Try
            Dim I As Integer
            For I = 0 To LST.Items.Count - 1
                Dim name1 As String


                name1 = MYSTRING
                Dim name2 As String
                If StrComp(name1, name2, CompareMethod.Text) = 0 Then
                    Throw New Exception("tne selected name is exist in the select section")

                End If
            Next

            LST.Items(SelIndex) = Lname1(MyLOADGROUP.MyLoads(SelIndex))
            LST.SelectedIndex = SelIndex
            TXT_name.Text = MYSTRING
            MyLOADGROUP.MyLoads(SelIndex).Name = MYSTRING

        Catch ex As Exception
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Compares the typed name, ignoring case, with every load in the working copy except the
    ''' selected one (NN), so keeping the current name passes. Example: with loads Dead and Live,
    ''' typing "dead" for Live matches index 0, and because NN is 1 the change is cancelled.
    ''' </summary>
    Private Sub TXT_name_Validating(sender As Object, e As ComponentModel.CancelEventArgs) Handles TXT_name.Validating
        Dim i As Integer


        Dim N As Integer = LST.Items.Count
        Dim NN As Integer = LST.SelectedIndex
        Try

            Dim NAME1 As String = sender.Text
            Dim NAME2 As String
            For i = 1 To N
                NAME2 = MyLOADGROUP.MyLoads(i - 1).Name

                If StrComp(NAME1.ToUpper, NAME2.ToUpper, CompareMethod.Text) = 0 And NN <> i - 1 Then
                    Throw New Exception("tne selected name is exist in the select section")
                End If
            Next

        Catch ex As Exception

            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles BTNOk.Click
        GetVals = True
        Me.Hide()
    End Sub
    Private Sub CBX_Type_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CBX_Type.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' GetVals stays False, so the constructor skips the whole commit step.
    ''' </summary>
    Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles BTNCancel.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' With no time histories defined, the editor dialog opens. If the user still defines none,
    ''' unchecking the box raises this handler again through its Else branch, which clears
    ''' isDynamicExcitation and hides the multiplier controls.
    ''' </summary>
    Private Sub CHBX_isdynamic_CheckedChanged(sender As Object, e As EventArgs) Handles CHBX_isdynamic.CheckedChanged
        If CHBX_isdynamic.Checked Then
            If TimeHistoryMultiplierStore.TimeHistoryMultipliers.Count = 0 Then
                MsgBox("no time histories in the model please define Them", MsgBoxStyle.Question)
                Dim frm As FRM_timeHistory = New FRM_timeHistory()
                frm.ShowDialog()
                If TimeHistoryMultiplierStore.TimeHistoryMultipliers.Count = 0 Then
                    CHBX_isdynamic.Checked = False
                    Exit Sub
                Else
                    updateTimeHistoriesCombo()
                    If CBX_dynamicMultipliers.SelectedIndex = -1 Then
                        ' Picks the first time history by default, which also stores id 0 on the
                        ' load through CBX_dynamicMultipliers_SelectedIndexChanged.
                        CBX_dynamicMultipliers.SelectedIndex = 0
                    End If
                End If

            End If
            MyLOADGROUP.MyLoads(LST.SelectedIndex).isDynamicExcitation = True
            LBL_Multipliers.Visible = True
            CBX_dynamicMultipliers.Visible = True
            BTN_editTimeHistory.Visible = True
        Else
            MyLOADGROUP.MyLoads(LST.SelectedIndex).isDynamicExcitation = False
            LBL_Multipliers.Visible = False
            CBX_dynamicMultipliers.Visible = False
            BTN_editTimeHistory.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Clearing and refilling the combo resets its selection to -1, which the selection handler
    ''' ignores, so the load keeps its stored multiplier id.
    ''' </summary>
    Private Sub BTN_editTimeHistory_Click(sender As Object, e As EventArgs) Handles BTN_editTimeHistory.Click
        Dim frmTH As FRM_timeHistory = New FRM_timeHistory()
        frmTH.ShowDialog()
        updateTimeHistoriesCombo()

    End Sub
    ''' <summary>
    ''' The combo position matches the index in TimeHistoryMultipliers and is stored as
    ''' excitationMultiplierId.
    ''' </summary>
    Public Sub updateTimeHistoriesCombo()
        CBX_dynamicMultipliers.Items.Clear()
        For i As Integer = 0 To TimeHistoryMultiplierStore.TimeHistoryMultipliers.Count - 1

            CBX_dynamicMultipliers.Items.Add(TimeHistoryMultiplierStore.TimeHistoryMultipliers(i).name)
        Next

    End Sub

    Private Sub CBX_dynamicMultipliers_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CBX_dynamicMultipliers.SelectedIndexChanged
        If CBX_dynamicMultipliers.SelectedIndex > -1 Then
            MyLOADGROUP.MyLoads(LST.SelectedIndex).excitationMultiplierId = CBX_dynamicMultipliers.SelectedIndex
        End If
    End Sub

    ''' <summary>
    ''' Text that cannot be converted is ignored, and the previous offset stays.
    ''' </summary>
    Private Sub TXT_X_Validated(sender As Object, e As EventArgs) Handles TXT_X.Validated
        If LST.SelectedIndex >= 0 Then
            Try
                MyLOADGROUP.MyLoads(LST.SelectedIndex).OffsetX = TXT_X.Text
            Catch ex As Exception

            End Try
        End If
    End Sub

    Private Sub TXT_Y_Validated(sender As Object, e As EventArgs) Handles TXT_Y.Validated
        If LST.SelectedIndex >= 0 Then
            Try
                MyLOADGROUP.MyLoads(LST.SelectedIndex).OffsetY = TXT_Y.Text
            Catch ex As Exception

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Setting these controls raises their change events. The type combo event is skipped because
    ''' IsUpdating is set, and the dynamic check box handler writes the same flag back and may
    ''' prompt for time histories.
    ''' </summary>
    Private Sub UdpateForm(ByRef A As Loads.BasicLoad, ByVal N As Integer)
        TXT_name.Text = A.Name
        CBX_Type.SelectedIndex = A.Type
        CHK_IsActive.Checked = A.IsActive(N)
        CHK_ApplySameAllStages.Checked = A.IsSameAllStages
        TXT_Fx.Text = A.FX(N) : TXT_Fyy.Text = A.FY(N) : TXT_FZ.Text = A.FZ(N)
        TXT_Mx.Text = A.Mx(N) : TXT_My.Text = A.My(N)
        TXT_X.Text = A.OffsetX : TXT_Y.Text = A.OffsetY
        CHBX_isdynamic.Checked = A.isDynamicExcitation
        ' Keeps a stored multiplier id that is past the end of the list from being selected.
        If A.isDynamicExcitation AndAlso A.excitationMultiplierId < CBX_dynamicMultipliers.Items.Count Then CBX_dynamicMultipliers.SelectedIndex = A.excitationMultiplierId
        UpdateGrid(A, DGR)
    End Sub
    ''' <summary>
    ''' Type is copied only when a type is chosen. SetIsPermanent runs after it so it can use the
    ''' new type.
    ''' </summary>
    Private Sub getForm(ByRef A As Loads.BasicLoad)
        A.Name = TXT_name.Text
        If CBX_Type.SelectedIndex >= 0 Then A.Type = CBX_Type.SelectedIndex
        A.SetIsPermanent()
        A.IsSameAllStages = CHK_ApplySameAllStages.Checked
        PassSameLoadAllstages1(A)
    End Sub
    Private Sub RBTN_New1_Click(sender As Object, e As EventArgs)
        ' AddLoad gets the index of the last stage. Selecting the new last line then fills the
        ' controls for it.
        MyLOADGROUP.AddLoad(CountryLookup.DesignSections(MyGeneralFemModel).Stages.Count - 1)
        UpdateLoadList(MyLOADGROUP, LST)
        LST.SelectedIndex = LST.Items.Count - 1
    End Sub
    Private Sub RBTN_Delete1_Click(sender As Object, e As EventArgs)
        Dim SelIndex As Integer = LST.SelectedIndex
        If SelIndex < 0 Then Exit Sub
        MyLOADGROUP.MyLoads.RemoveAt(SelIndex)
        UpdateLoadList(MyLOADGROUP, LST)
        ' Keeps the same position, or the one before it when the last line is removed. Example:
        ' with three loads, deleting index 2 selects Min(2, 1) = 1. Deleting the only load gives
        ' -1, which disables data entry.
        LST.SelectedIndex = Math.Min(SelIndex, LST.Items.Count - 1)
    End Sub
    ''' <summary>
    ''' Wired to SelectedValueChanged. It updates the stored type, the permanent flag and the list
    ''' line together so they stay in step.
    ''' </summary>
    Private Sub CBX_Type_SelectedItemCommitted(sender As Object, e As EventArgs)
        If IsUpdating OrElse LST.SelectedIndex < 0 OrElse CBX_Type.SelectedIndex < 0 Then Exit Sub
        Dim SelIndex As Integer = LST.SelectedIndex
        MyLOADGROUP.MyLoads(SelIndex).Type = CBX_Type.SelectedIndex
        MyLOADGROUP.MyLoads(SelIndex).SetIsPermanent()
        LST.Items(SelIndex) = Lname1(MyLOADGROUP.MyLoads(SelIndex))
    End Sub
    ''' <summary>
    ''' Click fires after Checked has toggled. The new flag is stored and the current text-box
    ''' values are spread to all stages, and the grid is redrawn to show them.
    ''' </summary>
    Private Sub CHK_ApplySameAllStages_Click(sender As Object, e As EventArgs)
        If LST.SelectedIndex < 0 Then Exit Sub
        MyLOADGROUP.MyLoads(LST.SelectedIndex).IsSameAllStages = CHK_ApplySameAllStages.Checked
        PassSameLoadAllstages1(MyLOADGROUP.MyLoads(LST.SelectedIndex))
        UpdateGrid(MyLOADGROUP.MyLoads(LST.SelectedIndex), DGR)
    End Sub
    ''' <summary>
    ''' Changes only stage MyN. The grid is redrawn so its first column matches.
    ''' </summary>
    Private Sub CHK_IsActive_Click(sender As Object, e As EventArgs)
        If LST.SelectedIndex < 0 Then Exit Sub
        MyLOADGROUP.MyLoads(LST.SelectedIndex).VAL(MyN).IsActive = CHK_IsActive.Checked
        UpdateGrid(MyLOADGROUP.MyLoads(LST.SelectedIndex), DGR)
    End Sub
    ''' <summary>
    ''' Writes one edited cell back to the matching stage row using the column order built in
    ''' UpdateGrid. Refills that happen while IsUpdating is set are ignored.
    ''' </summary>
    Private Sub DGR_CellValidated(sender As Object, e As DataGridViewCellEventArgs)
        If IsUpdating OrElse LST.SelectedIndex < 0 OrElse e.RowIndex < 0 Then Exit Sub
        Dim S As Loads.StagePointLoad = MyLOADGROUP.MyLoads(LST.SelectedIndex).VAL(e.RowIndex)
        Dim V As Object = DGR.Item(e.ColumnIndex, e.RowIndex).Value
        Select Case e.ColumnIndex
            Case 0 : S.IsActive = CBool(V)
            Case 1 : S.FZ = CDbl(V)
            Case 2 : S.FX = CDbl(V)
            Case 3 : S.FY = CDbl(V)
            Case 4 : S.Mxx = CDbl(V)
            Case 5 : S.Myy = CDbl(V)
        End Select
    End Sub
End Class
