' Modal dialog that edits the flood analysis settings of one stage and, on OK, copies them to a
' chosen set of stages. The constructor fills the unit labels and stage combos, loads the given
' stage's settings into the controls, shows the dialog and waits. The SelectedIndexChanged
' handlers only show or hide panels to match the chosen modes. After OK, GetForm writes every
' field to the selected stages of the first wall, GetFRMbase writes location and risk category to
' the same stages of the design, and water elevations for floods are then recomputed.
Imports Elegant.Ui
Public Class FRM_FloodAnalysisSettings
    ''' <summary>
    ''' Set to True only by the OK button; it stays False on Cancel or when the window is closed,
    ''' and then nothing is written back.
    ''' </summary>
    Public GetVals As Boolean
    Friend Sub New(ByRef design As SummaryTableBuilder.DesignSection,
                  ByRef settingIndex As Integer,
                  ByRef stageIndex As Integer)
        InitializeComponent()
        UpdateUnits(design.ProjectInfo)
        StageListHelpers.UpdateStageListComboBox(design.Stages, SingleStageCombo)
        StageListHelpers.UpdateStageListComboBox(design.Stages, StartStageCombo)
        StageListHelpers.UpdateStageListComboBox(design.Stages, EndStageCombo)
        ' stageIndex must be a valid index into design.Stages. Setting the combo indexes here
        ' raises their SelectedIndexChanged handlers, so the panels already match the loaded modes
        ' when the dialog opens.
        UpdateFRM(design.Stages(stageIndex).FloodSettings)
        ' The one item is selected and the combo hidden, so the user never sees or changes it.
        StageSelectCombo.Items.Add("Use these settings also when importing from excel as default.")
        StageSelectCombo.SelectedIndex = 0
        StageSelectCombo.Visible = False
        ' Starts the dialog in single-stage scope on the stage whose settings were just loaded.
        SingleStageCombo.SelectedIndex = stageIndex
        SingleRadio.Checked = True
        ' Blocks until OK or Cancel hides the form, which ends the modal loop and lets the
        ' constructor carry on with the results.
        ShowDialog()

        If GetVals Then
            ' With the one item selected this gives 0 - 1 = -1.
            Dim AlllistSelectedIndex1 As Integer = StageSelectCombo.SelectedIndex - 1
            GetForm(design, AlllistSelectedIndex1)
            Dim L = 0
            ' L is 1 before the Until test, so the body runs once.
            Do
                Dim I As Integer = 0
                ' When neither radio is checked, the range runs from 0 to the value
                ' GetNumberOfStages returns.
                Dim J As Integer = design.GetNumberOfStages()
                If SingleRadio.Checked Then
                    I = SingleStageCombo.SelectedIndex
                    J = I
                End If
                If RangeRadio.Checked Then
                    I = StartStageCombo.SelectedIndex
                    J = EndStageCombo.SelectedIndex
                End If

                ' Example: Range from stage 1 to stage 3 updates stages 1, 2 and 3. If the start
                ' is after the end, the loop runs zero times.
                For K As Integer = I To J
                    GetFRMbase(design.Stages(K).FloodSettings)
                Next
                L += 1
            Loop Until L > 0
            ' Runs after all stages are written, so it sees the new settings.
            design.SetWaterElevationsForFloods()
        End If
    End Sub
    ''' <summary>
    ''' Puts unit text into the unit labels, using info.Material for some and info.Panel for others.
    ''' The dimension label shows Material/Material and the velocity label shows Panel followed by
    ''' "/$sec$".
    ''' </summary>
    Private Sub UpdateUnits(ByRef info As ProjectInfoHelper.ProjectInfo2)
        DebrisHeightAutoLabel.Text = info.Material
        SwelLabel.Text = info.Panel
        CmriSecondLabel.Text = info.Panel
        CmriFirstLabel.Text = info.Panel
        HoverGwtAutoLabel.Text = info.Panel
        DebrisHeightAutoCaption.Text = info.Panel
        DebrisDimensionAutoLabel.Text = info.Material + "/" + info.Material
        UserVelocityLabel.Text = info.Panel + "/$sec$"
        DebrisDistributionAutoLabel.Text = info.Panel
    End Sub
    ''' <summary>
    ''' Mirror of GetFRM: each combo index and text box is loaded from the matching settings field,
    ''' so a field added to one method must also be added to the other.
    ''' </summary>
    Private Sub UpdateFRM(ByRef settings As DebrisLoadModule.FloodAnalysisSettings)
        CalcModeCombo.SelectedIndex        = settings.CalculationMode
        CmriModeCombo.SelectedIndex        = settings.CMRI_MODE
        DebrisDamningClosureCombo.SelectedIndex        = settings.DebrisDamningClosureMode
        DebrisDamningHeightModeCombo.SelectedIndex        = settings.DebrisDamningHeightMode
        DebrisImpactModeCombo.SelectedIndex        = settings.DebrisImpactMode
        DragCoefficientModeCombo.SelectedIndex        = settings.DragCoefficientMode
        LocationTypeCombo.SelectedIndex        = settings.LocationType
        RiskCategoryCombo.SelectedIndex        = settings.RiskCategory
        WallSideModeCombo.SelectedIndex        = settings.WallSideMode
        VelocityDistributionCombo.SelectedIndex        = settings.WaterVelocityDistribution
        CcxUserTextBox.Text = settings.Ccx_User
        CdTextBox.Text = settings.DragCoefficient
        CmriTextBox.Text = settings.Cmri
        DslrTextBox.Text = settings.Dslr
        KeDebrisTextBox.Text = settings.Ke_debris
        Swel100TextBox.Text = settings.SWEL100
        VbasePercentTextBox.Text = settings.VbasePercent
        UserVelocityTextBox.Text = settings.Vuser
        WdebrisTextBox.Text = settings.Wdebris
        ZdatumTextBox.Text = settings.Zdatum
        DebrisHeightUserTextBox.Text = settings.DebrisHeightUser
        HoverGwtTextBox.Text = settings.HoverGWTtoApply
        WaterElModeCombo.SelectedIndex        = settings.WaterElevationMode
        DebrisAsceTypeCombo.SelectedIndex        = settings.DebrisASCETYPE
        DebrisDistributionWidthTextBox.Text = settings.DebrisDistributionWidth
        DebrisImpactDistributionCombo.SelectedIndex        = settings.DebrisImpactDistribution
    End Sub
    ''' <summary>
    ''' Index 0 disables and hides the main options. Index 1 enables them and shows the CMRI
    ''' options. Index 2 enables them and shows the user velocity panel. Any other index, such as
    ''' -1, leaves Enabled as it was and hides both of those panels.
    ''' </summary>
    Private Sub CBX_CalcMode_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CalcModeCombo.SelectedIndexChanged
        Dim USERINPUT As Boolean = False
        Dim FLOODFORCEANAL As Boolean = False
        Select Case CalcModeCombo.SelectedIndex
            Case 0
                MainOptionsGroup.Enabled = False
            Case 1
                MainOptionsGroup.Enabled = True
                FLOODFORCEANAL = True
            Case 2
                MainOptionsGroup.Enabled = True
                USERINPUT = True
        End Select
        CalcModeDetailPanel.Visible = MainOptionsGroup.Enabled
        UserVelocityPanel.Visible = USERINPUT
        CmriOptionsGroup.Visible = FLOODFORCEANAL
    End Sub
    Private Sub CBX_WaterVelocityDistribution_SelectedIndexChanged(sender As Object, e As EventArgs) Handles VelocityDistributionCombo.SelectedIndexChanged
        If VelocityDistributionCombo.SelectedIndex = 2 Then
            VbasePercentPanel.Visible = False
        Else
            VbasePercentPanel.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' The CMRI value panel is shown only for index 0.
    ''' </summary>
    Private Sub CBX_CMRI_MODE_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmriModeCombo.SelectedIndexChanged
        If CmriModeCombo.SelectedIndex = 0 Then
            CmriPanel.Visible = True
        Else
            CmriPanel.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' The drag coefficient entry is shown only for index 0.
    ''' </summary>
    Private Sub CBX_DragCoefficientMode_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DragCoefficientModeCombo.SelectedIndexChanged
        If DragCoefficientModeCombo.SelectedIndex = 0 Then
            DragCoefficientPanel.Visible = True
        Else
            DragCoefficientPanel.Visible = False
        End If
    End Sub
    Private Sub CBX_DebrisImpactMode_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DebrisImpactModeCombo.SelectedIndexChanged
        ' Estimate Debris Deflected Depth     
        ' Custom CMRI (Impact Mitigation)     
        ' ASCE 7-22 Guidlines     
        ' Use Selected ASCE Tributary Area for Member
        If DebrisImpactModeCombo.SelectedIndex = 0 Then
            DebrisPanel.Visible = False

        Else
            DebrisPanel.Visible = True
            If DebrisImpactModeCombo.SelectedIndex = 3 Then
                DebrisDimensionPanel.Visible = True
            Else
                DebrisDimensionPanel.Visible = False
            End If
            If DebrisImpactModeCombo.SelectedIndex = 2 Then
                DebrisImpactDetailPanel.Visible = True
            Else
                DebrisImpactDetailPanel.Visible = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Index 0 hides both panels and index 2 shows both. Any other index, including 1 and -1, shows
    ''' only the height panel.
    ''' </summary>
    Private Sub CBX_DebrisDamningClosure_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DebrisDamningClosureCombo.SelectedIndexChanged
        Dim USERINPUT As Boolean = True
        Select Case DebrisDamningClosureCombo.SelectedIndex
            Case 0

                USERINPUT = False
                DebrisDamningHeightPanel.Visible = False
            Case 2
                USERINPUT = True
                DebrisDamningHeightPanel.Visible = True
            Case Else

                USERINPUT = False
                DebrisDamningHeightPanel.Visible = True
        End Select
        DebrisDamningClosurePanel.Visible = USERINPUT
    End Sub
    ''' <summary>
    ''' GetVals must be set before Hide, because the constructor tests it as soon as ShowDialog
    ''' returns.
    ''' </summary>
    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        GetVals = True
        Hide()
    End Sub
    Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Hide()
    End Sub
    Private Sub GetForm(ByRef design As SummaryTableBuilder.DesignSection,
                        ByRef selectedIndex As Integer)
        GetForm(design.Walls(0))
    End Sub
    ''' <summary>
    ''' The scope rule matches the constructor's. Single gives one stage, Range gives start to end,
    ''' and otherwise all stages from 0 to Count - 1 are used. Stage K here is taken from
    ''' wall.Stages, not from design.Stages.
    ''' </summary>
    Private Sub GetForm(ByRef wall As StageHelpers.WallModel)
        Dim I As Integer = 0
        Dim J As Integer = wall.Stages.Count - 1
        If SingleRadio.Checked Then
            I = SingleStageCombo.SelectedIndex
            J = I
        End If
        If RangeRadio.Checked Then
            I = StartStageCombo.SelectedIndex
            J = EndStageCombo.SelectedIndex
        End If

        For K As Integer = I To J
            GetFRM(wall.Stages(K).FloodSettings)
        Next
    End Sub
    ''' <summary>
    ''' Writes every control back into settings. Combo fields get the SelectedIndex, which is -1 if
    ''' nothing is selected. Text fields get the raw text box contents.
    ''' </summary>
    Private Sub GetFRM(ByRef settings As DebrisLoadModule.FloodAnalysisSettings)
        settings.CalculationMode = CalcModeCombo.SelectedIndex
        settings.CMRI_MODE = CmriModeCombo.SelectedIndex
        settings.DebrisDamningClosureMode = DebrisDamningClosureCombo.SelectedIndex
        settings.DebrisDamningHeightMode = DebrisDamningHeightModeCombo.SelectedIndex
        settings.DebrisImpactMode = DebrisImpactModeCombo.SelectedIndex
        settings.DragCoefficientMode = DragCoefficientModeCombo.SelectedIndex
        settings.LocationType = LocationTypeCombo.SelectedIndex
        settings.RiskCategory = RiskCategoryCombo.SelectedIndex
        settings.WallSideMode = WallSideModeCombo.SelectedIndex
        settings.WaterVelocityDistribution = VelocityDistributionCombo.SelectedIndex
        settings.Ccx_User = CcxUserTextBox.Text
        settings.DragCoefficient = CdTextBox.Text
        settings.Cmri = CmriTextBox.Text
        settings.Dslr = DslrTextBox.Text
        settings.Ke_debris = KeDebrisTextBox.Text
        settings.SWEL100 = Swel100TextBox.Text
        settings.VbasePercent = VbasePercentTextBox.Text
        settings.Vuser = UserVelocityTextBox.Text
        settings.Wdebris = WdebrisTextBox.Text
        settings.Zdatum = ZdatumTextBox.Text
        settings.DebrisHeightUser = DebrisHeightUserTextBox.Text
        settings.HoverGWTtoApply = HoverGwtTextBox.Text
        settings.WaterElevationMode = WaterElModeCombo.SelectedIndex
        settings.DebrisASCETYPE = DebrisAsceTypeCombo.SelectedIndex
        settings.DebrisDistributionWidth = DebrisDistributionWidthTextBox.Text
        settings.DebrisImpactDistribution = DebrisImpactDistributionCombo.SelectedIndex
    End Sub
    ''' <summary>
    ''' Only location type and risk category are written, leaving the other fields of the design's
    ''' stage settings untouched.
    ''' </summary>
    Private Sub GetFRMbase(ByRef settings As DebrisLoadModule.FloodAnalysisSettings)
        settings.LocationType = LocationTypeCombo.SelectedIndex
        settings.RiskCategory = RiskCategoryCombo.SelectedIndex
    End Sub
    Private Sub CBX_DebrisDamningHeightMode_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DebrisDamningHeightModeCombo.SelectedIndexChanged
        ' Indices other than 0 and 1 leave the height panel as it was.
        Select Case DebrisDamningHeightModeCombo.SelectedIndex
            Case 0
                DebrisHeightPanel.Visible = False
            Case 1
                DebrisHeightPanel.Visible = True
        End Select
    End Sub
    Private Sub CBX_WaterELMODE_SelectedIndexChanged(sender As Object, e As EventArgs) Handles WaterElModeCombo.SelectedIndexChanged
        ' Any selection above 0 shows the detail panel, while 0 or no selection (-1) hides it.
        If WaterElModeCombo.SelectedIndex > 0 Then
            CmriDetailPanel.Visible = True
        Else
            CmriDetailPanel.Visible = False
        End If
    End Sub
    Private Sub CBX_DebrisImpactDistribution_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DebrisImpactDistributionCombo.SelectedIndexChanged
        ' The distribution width entry is shown only for index 1.
        If DebrisImpactDistributionCombo.SelectedIndex = 1 Then
            DebrisDistributionPanel.Visible = True
        Else
            DebrisDistributionPanel.Visible = False
        End If
    End Sub
End Class
