' Provides a modal dialog for editing the load and resistance factors of one soil code case and,
' in the set-based constructor, the set's pile resistance cases. Each constructor fills the
' controls, then opens the dialog itself with ShowDialog and blocks until it is hidden; only when
' the OK handler has set GetVals does it write the edited values back through GetFRM. Pile
' resistance and reinforcement entries are cloned into the form's own lists, so edits reach the
' set only when the pile list is cleared and refilled after OK. The many CheckedChanged handlers
' each show or enable one panel from one check box, and some panels hold further check boxes that
' reveal nested panels. InitializeLoadFactorLists must run before the grids are filled, because it
' builds the load type lists they read.
Partial Public Class FRM_UserLoadComb
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox73 As System.Windows.Forms.TextBox
    Friend WithEvents Label74 As System.Windows.Forms.Label
    Friend WithEvents TextBox74 As System.Windows.Forms.TextBox
    Friend WithEvents Label75 As System.Windows.Forms.Label
    Friend WithEvents Label76 As System.Windows.Forms.Label
    Friend WithEvents TextBox75 As System.Windows.Forms.TextBox
    Friend WithEvents Label77 As System.Windows.Forms.Label
    Friend WithEvents TextBox76 As System.Windows.Forms.TextBox
    Friend WithEvents TabPage10 As System.Windows.Forms.TabPage
    Friend WithEvents Panel46 As System.Windows.Forms.Panel
    Friend WithEvents Label78 As System.Windows.Forms.Label
    Friend WithEvents Label79 As System.Windows.Forms.Label
    Friend WithEvents Label80 As System.Windows.Forms.Label
    Friend WithEvents Label81 As System.Windows.Forms.Label
    Friend WithEvents Label82 As System.Windows.Forms.Label
    Friend WithEvents Label83 As System.Windows.Forms.Label
    Friend WithEvents Label84 As System.Windows.Forms.Label
    Friend WithEvents Label85 As System.Windows.Forms.Label
    Friend WithEvents Label86 As System.Windows.Forms.Label
    Friend WithEvents Label87 As System.Windows.Forms.Label
    Friend WithEvents Label88 As System.Windows.Forms.Label
    Friend WithEvents Label89 As System.Windows.Forms.Label
    Friend WithEvents Label90 As System.Windows.Forms.Label
    Friend WithEvents Label91 As System.Windows.Forms.Label
    Friend WithEvents Label92 As System.Windows.Forms.Label
    Friend WithEvents Label93 As System.Windows.Forms.Label

#Region "Override Shtuff"

    ''' <summary>
    ''' Takes a single case, so no pile or reinforcement lists are shown or written back. Because
    ''' ShowDialog runs inside the constructor, the form is fully used by the time New returns, and
    ''' soilCase has already been updated if OK was pressed.
    ''' </summary>
    Friend Sub New(ByRef soilCase As SoilCodeDefaults.SoilCodeCase)
        'depracating old call because a user cannot form resistance factors for an old code
        ' This call is required by the designer.
        InitializeComponent()
        InitializeLoadFactorLists()
        UpdateFRM(soilCase)
        Me.ShowDialog()
        If GetVals Then
            GetFRM(soilCase)
        End If
    End Sub


    ''' <summary>
    ''' StoreAt selects which entry of App.Cases is displayed and later overwritten by GetFRM.
    ''' </summary>
    Friend Sub New(ByRef App As SoilCodeDefaults.SoilCodeSet, ByRef StoreAt As Integer)

        ' This call is required by the designer.
        InitializeComponent()
        InitializeLoadFactorLists()
        UpdateFRM(App.Cases(StoreAt))

        ' The dialog edits _pileFactors, not App's list, so App.PileResistanceCases stays as it
        ' was until the OK branch below refills it.
        For Each valtoCheck In App.PileResistanceCases
            _pileFactors.Add(valtoCheck.Clone)
        Next

        UpdateLstPiler(_pileFactors)

        Me.GroupBoxOne.Visible = BinaryResources.GetInt(0) <> 0

        ' Reinforcement clones are only displayed; the OK branch writes back the selected case and
        ' the pile resistance list, not these.
        For Each valtoCheck In App.Reinforcements

            _aashtoPiles.Add(valtoCheck.Clone)

        Next
        UpdateLstPileAASHTO(_aashtoPiles)
        Me.ShowDialog()

        If GetVals Then
            GetFRM(App.Cases(StoreAt))
            ' The set's list is cleared and rebuilt from the form's list, so entries removed in
            ' the dialog also disappear from App.
            App.PileResistanceCases.Clear()
            For Each valtoCheck In _pileFactors
                App.PileResistanceCases.Add(valtoCheck.Clone)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Builds three integer ranges of load type codes, each with a start value, a step and an
    ''' inclusive upper bound taken from resources. With a hypothetical start of 10, step of 5 and
    ''' bound of 20, the list would receive 10, 15 and 20.
    ''' </summary>
    Private Sub InitializeLoadFactorLists()
        Dim val As Integer = BinaryResources.GetInt(1)
        ' Do ... Loop While tests after the body, so the start value is always added even if it
        ' already exceeds the bound.
        Do
            AASHTOlist.Add(val)
            val += BinaryResources.GetInt(0)
        Loop While val <= BinaryResources.GetInt(72)
        ' Appended after the loop, so this code is added regardless of whether it falls inside the
        ' range.
        AASHTOlist.Add(BinaryResources.GetInt(39))
        Dim val2 As Integer = BinaryResources.GetInt(73)
        Do
            BS6349.Add(val2)
            val2 += BinaryResources.GetInt(0)
        Loop While val2 <= BinaryResources.GetInt(81)
        Dim val3 As Integer = BinaryResources.GetInt(82)
        Do
            OtherLoads1.Add(val3)
            val3 += BinaryResources.GetInt(0)
        Loop While val3 <= BinaryResources.GetInt(39)
    End Sub

#End Region

    ''' <summary>
    ''' Unlike the other handlers, this one enables or disables SecondPanel rather than hiding it,
    ''' so its controls stay visible while unchecked.
    ''' </summary>
    Private Sub CHK_UseWallFS_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseWallFsCheckBox.CheckedChanged
        SecondPanel.Enabled = UseWallFsCheckBox.Checked
    End Sub

    Private Sub CHK_UseCustomFS_DriveActive_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseCustomFsDriveActiveCheckBox.CheckedChanged
        CustomPanel.Visible = UseCustomFsDriveActiveCheckBox.Checked
    End Sub

    Private Sub CheckBox1FS_DriveAtRest_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DriveAtRestCheckBox.CheckedChanged
        RestPanel.Visible = DriveAtRestCheckBox.Checked
    End Sub

    Private Sub CHK_UseFS_STR_SoinNailFacing_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFsStrSoinNailFacing.CheckedChanged
        PanelGroup1.Visible = UseFsStrSoinNailFacing.Checked
    End Sub

    Private Sub CHK_UseSlopeFactorForTiebackShear_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseSlopeFactorForTiebackShear.CheckedChanged
        PanelGroup2.Visible = UseSlopeFactorForTiebackShear.Checked
    End Sub

    Private Sub CHK_HasFSslopeRequirements_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HasFsSlopeRequirements.CheckedChanged
        PanelGroup3.Visible = HasFsSlopeRequirements.Checked
    End Sub

    Private Sub CHK_HasFSrecommendations_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HasFsRecommendations.CheckedChanged
        PanelGroup4.Visible = HasFsRecommendations.Checked
    End Sub

    Private Sub CHK_FS_Toe_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FsToe.CheckedChanged
        PanelGroup6.Visible = FsToe.Checked
    End Sub

    Private Sub CHK_FS_Toe_Length_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FsToeLength.CheckedChanged
        PanelGroup8.Visible = FsToeLength.Checked
    End Sub

    Private Sub CHK_FS_Toe_Rotation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FsToeRotation.CheckedChanged
        PanelGroup10.Visible = FsToeRotation.Checked
    End Sub

    Private Sub CHK_FS_toe_Passive_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FsToePassive.CheckedChanged
        PanelGroup12.Visible = FsToePassive.Checked
    End Sub

    Private Sub CHK_FS_toe_Cantilever_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FsToeCantilever.CheckedChanged
        PanelGroup14.Visible = FsToeCantilever.Checked
    End Sub

    Private Sub CHK_FS_toe_Cantilever_L_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FsToeCantileverL.CheckedChanged
        PanelGroup16.Visible = FsToeCantileverL.Checked
    End Sub

    Private Sub CHK_FS_toe_Circular_Pressed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FsToeCircular.CheckedChanged
        PanelGroup18.Visible = FsToeCircular.Checked
    End Sub

    ''' <summary>
    ''' The basal panels form a chain: each check box reveals the panel holding the next one. Hiding
    ''' an outer panel does not uncheck the inner boxes, so their panels keep their own Visible
    ''' state.
    ''' </summary>
    Private Sub CHK_FS_Basal_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FsBasal.CheckedChanged
        BasalPrandtlPanel.Visible = FsBasal.Checked
    End Sub

    Private Sub CHK_FS_Basal_Prandtl_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BasalPrandtlCheckBox.CheckedChanged
        PrandtlCNPanel.Visible = BasalPrandtlCheckBox.Checked
    End Sub

    Private Sub CHK_FS_Basal_PrandtlCN_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrandtlCNCheckBox.CheckedChanged
        CircularPanel.Visible = PrandtlCNCheckBox.Checked
    End Sub

    Private Sub CHK_FS_Basal_Circular_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CircularCheckBox.CheckedChanged
        CircularOptionPanel.Visible = CircularCheckBox.Checked
    End Sub

    Private Sub CHK_UseCustomGravityWallFactors_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseCustomGravityWallFactorsCheckBox.CheckedChanged
        GravityWallPanel.Visible = UseCustomGravityWallFactorsCheckBox.Checked
    End Sub

    Private Sub CHK_UseFS_STR_Nails_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFSSTRNailsCheckBox.CheckedChanged
        NailPanel.Visible = UseFSSTRNailsCheckBox.Checked
    End Sub

    Private Sub CHK_UseSoilReinf_FS_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseSoilReinfFSCheckBox.CheckedChanged
        SoilReinfPanel.Visible = UseSoilReinfFSCheckBox.Checked
    End Sub

    Private Sub CHK_UseSoilReinf_FS_GEO_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseSoilReinfFSGeoCheckBox.CheckedChanged
        SoilReinfGeoPanel.Visible = UseSoilReinfFSGeoCheckBox.Checked
    End Sub

    Private Sub BTNOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        ' Evaluates the comparison 0 = 0, so GetVals becomes True.
        GetVals = 0 = 0
        ' Hiding a form shown with ShowDialog ends the modal loop, which returns control to the
        ' constructor that opened it so it can read the values back.
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Rebuilds DGV from scratch, one row per entry in LoadList, in list order.
    ''' </summary>
    Private Sub UpdateDGVAASHTOTYPE(ByRef LoadList As List(Of Integer), ByRef DGV As DataGridView, ByRef AppSetting As SoilCodeDefaults.SoilCodeCase)
        DGV.Rows.Clear()
        ' Starts below the first row so the first increment points at the row just added.
        Dim index = -1
        For Each loadtype In LoadList

            index += BinaryResources.GetInt(0)
            DGV.Rows.Add()
            DGV.Item(BinaryResources.GetInt(1), index).Value = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(loadtype)
            ' Both locals start from the same resource default and are passed to
            ' SetSoilCaseLoadFactors with two flag arguments. Whatever values they hold afterwards
            ' go into the row's factor columns, so if the call leaves a value unchanged, the grid
            ' shows this default.
            Dim loadfactor As Double = BinaryResources.GetDouble(8)
            Dim resistancefactor As Double = BinaryResources.GetDouble(8)
            SoilCodeDefaults.SetSoilCaseLoadFactors(loadtype, AppSetting, loadfactor, resistancefactor, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0)
            DGV.Item(BinaryResources.GetInt(0), index).Value = loadfactor
            DGV.Item(BinaryResources.GetInt(3), index).Value = resistancefactor
        Next
    End Sub


End Class
