<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FRM_stageProperties3DfEM
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.DynaPanel = New System.Windows.Forms.Panel()
        Me.DynaDtLabel = New Elegant.Ui.Label()
        Me.DynaDtBox = New Elegant.Ui.TextBox()
        Me.DynaNLabel = New Elegant.Ui.Label()
        Me.DynaNBox = New Elegant.Ui.TextBox()
        Me.DynaTitleLabel = New Elegant.Ui.Label()
        Me.ConsDurationPanel = New System.Windows.Forms.Panel()
        Me.ConsDurationTitleLabel = New Elegant.Ui.Label()
        Me.ConsDurationBox = New Elegant.Ui.TextBox()
        Me.ConsDurationLabel = New Elegant.Ui.Label()
        Me.ArcLengthPanel = New System.Windows.Forms.Panel()
        Me.UseArcLengthCheck = New System.Windows.Forms.CheckBox()
        Me.SubstepPanel = New System.Windows.Forms.Panel()
        Me.OverRelaxationBox = New Elegant.Ui.TextBox()
        Me.OverRelaxationLabel = New Elegant.Ui.Label()
        Me.MaxIterationsBox = New Elegant.Ui.TextBox()
        Me.MaxIterationsLabel = New Elegant.Ui.Label()
        Me.DesiredMinIterationsBox = New Elegant.Ui.TextBox()
        Me.DesiredMinIterationsLabel = New Elegant.Ui.Label()
        Me.DesiredMaxIterationsBox = New Elegant.Ui.TextBox()
        Me.DesiredMaxIterationsLabel = New Elegant.Ui.Label()
        Me.SubstepMethodCombo = New System.Windows.Forms.ComboBox()
        Me.SubstepMethodLabel = New Elegant.Ui.Label()
        Me.CombineAlgosCheck = New System.Windows.Forms.CheckBox()
        Me.AlgorithmCombo = New System.Windows.Forms.ComboBox()
        Me.AlgorithmLabel = New Elegant.Ui.Label()
        Me.TolerancePanel = New System.Windows.Forms.Panel()
        Me.SubStepToleranceBox = New Elegant.Ui.TextBox()
        Me.SubStepToleranceLabel = New Elegant.Ui.Label()
        Me.IncrementPanel = New System.Windows.Forms.Panel()
        Me.InitialIncrementBox = New Elegant.Ui.TextBox()
        Me.InitialIncrementLabel = New Elegant.Ui.Label()
        Me.AnalysisTypePanel = New System.Windows.Forms.Panel()
        Me.AnalysisTypeLabel = New System.Windows.Forms.Label()
        Me.AnalysisTypeCombo = New System.Windows.Forms.ComboBox()
        Me.ApplyGroup = New System.Windows.Forms.GroupBox()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.ApplyToStageCombo = New System.Windows.Forms.ComboBox()
        Me.FromStageToStagePanel = New System.Windows.Forms.Panel()
        Me.ToStageLabel = New System.Windows.Forms.Label()
        Me.FromStageLabel = New System.Windows.Forms.Label()
        Me.FromStageToStageEndCombo = New System.Windows.Forms.ComboBox()
        Me.FromStageCombo = New System.Windows.Forms.ComboBox()
        Me.ApplyFromStageRadio = New System.Windows.Forms.RadioButton()
        Me.ApplyToStageRadio = New System.Windows.Forms.RadioButton()
        Me.ApplyCurrentStageRadio = New System.Windows.Forms.RadioButton()
        Me.ButtonsPanel = New System.Windows.Forms.Panel()
        Me.ButtonsSpacerPanel = New System.Windows.Forms.Panel()
        Me.UseMinCohesionCheck = New System.Windows.Forms.CheckBox()
        Me.MinCohesionGroup = New System.Windows.Forms.GroupBox()
        Me.ProjectInfoLabel = New Elegant.Ui.Label()
        Me.MinCohesionBox = New Elegant.Ui.TextBox()
        Me.MinCohesionLabel = New Elegant.Ui.Label()
        Me.DynaPanel.SuspendLayout()
        Me.ConsDurationPanel.SuspendLayout()
        Me.ArcLengthPanel.SuspendLayout()
        Me.SubstepPanel.SuspendLayout()
        Me.TolerancePanel.SuspendLayout()
        Me.IncrementPanel.SuspendLayout()
        Me.AnalysisTypePanel.SuspendLayout()
        Me.ApplyGroup.SuspendLayout()
        Me.FromStageToStagePanel.SuspendLayout()
        Me.ButtonsPanel.SuspendLayout()
        Me.MinCohesionGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'DynaPanel
        '
        Me.DynaPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.DynaPanel.Controls.Add(Me.DynaDtLabel)
        Me.DynaPanel.Controls.Add(Me.DynaDtBox)
        Me.DynaPanel.Controls.Add(Me.DynaNLabel)
        Me.DynaPanel.Controls.Add(Me.DynaNBox)
        Me.DynaPanel.Controls.Add(Me.DynaTitleLabel)
        Me.DynaPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DynaPanel.Location = New System.Drawing.Point(0, 2108)
        Me.DynaPanel.Name = "DynaPanel"
        Me.DynaPanel.Size = New System.Drawing.Size(2643, 260)
        Me.DynaPanel.TabIndex = 296
        '
        'DynaDtLabel
        '
        Me.DynaDtLabel.Location = New System.Drawing.Point(3138, 27)
        Me.DynaDtLabel.Name = "DynaDtLabel"
        Me.DynaDtLabel.Size = New System.Drawing.Size(68, 14)
        Me.DynaDtLabel.TabIndex = 67
        Me.DynaDtLabel.Text = "seconds"
        Me.DynaDtLabel.TextAlignment = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DynaDtBox
        '
        Me.DynaDtBox.BackColor = System.Drawing.SystemColors.Window
        Me.DynaDtBox.Id = "cbe396cf-92ba-44ea-9ed7-2c6f27d1edcf"
        Me.DynaDtBox.Location = New System.Drawing.Point(2242, 24)
        Me.DynaDtBox.Name = "DynaDtBox"
        Me.DynaDtBox.Size = New System.Drawing.Size(390, 67)
        Me.DynaDtBox.TabIndex = 42
        CType(Me.DynaDtBox, Elegant.Ui.InputControlWithLabel).TextEditorWidth = 54
        '
        'DynaNLabel
        '
        Me.DynaNLabel.Location = New System.Drawing.Point(1559, 27)
        Me.DynaNLabel.Name = "DynaNLabel"
        Me.DynaNLabel.Size = New System.Drawing.Size(1516, 14)
        Me.DynaNLabel.TabIndex = 66
        Me.DynaNLabel.Text = "("
        Me.DynaNLabel.TextAlignment = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DynaNBox
        '
        Me.DynaNBox.BackColor = System.Drawing.SystemColors.Window
        Me.DynaNBox.Id = "18b9a9d3-adf7-41d6-83db-8db4f4bbf955"
        Me.DynaNBox.Location = New System.Drawing.Point(1085, 24)
        Me.DynaNBox.Name = "DynaNBox"
        Me.DynaNBox.Size = New System.Drawing.Size(390, 67)
        Me.DynaNBox.TabIndex = 14
        CType(Me.DynaNBox, Elegant.Ui.InputControlWithLabel).TextEditorWidth = 54
        '
        'DynaTitleLabel
        '
        Me.DynaTitleLabel.Location = New System.Drawing.Point(261, 27)
        Me.DynaTitleLabel.Name = "DynaTitleLabel"
        Me.DynaTitleLabel.Size = New System.Drawing.Size(423, 14)
        Me.DynaTitleLabel.TabIndex = 28
        Me.DynaTitleLabel.Text = "sub time steps"
        Me.DynaTitleLabel.TextAlignment = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ConsDurationPanel
        '
        Me.ConsDurationPanel.BackColor = System.Drawing.Color.Transparent
        Me.ConsDurationPanel.Controls.Add(Me.ConsDurationTitleLabel)
        Me.ConsDurationPanel.Controls.Add(Me.ConsDurationBox)
        Me.ConsDurationPanel.Controls.Add(Me.ConsDurationLabel)
        Me.ConsDurationPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ConsDurationPanel.Location = New System.Drawing.Point(0, 2159)
        Me.ConsDurationPanel.Name = "ConsDurationPanel"
        Me.ConsDurationPanel.Size = New System.Drawing.Size(2643, 172)
        Me.ConsDurationPanel.TabIndex = 294
        '
        'ConsDurationTitleLabel
        '
        Me.ConsDurationTitleLabel.Location = New System.Drawing.Point(1550, 27)
        Me.ConsDurationTitleLabel.Name = "ConsDurationTitleLabel"
        Me.ConsDurationTitleLabel.Size = New System.Drawing.Size(77, 14)
        Me.ConsDurationTitleLabel.TabIndex = 67
        Me.ConsDurationTitleLabel.Text = "seconds"
        Me.ConsDurationTitleLabel.TextAlignment = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ConsDurationBox
        '
        Me.ConsDurationBox.BackColor = System.Drawing.SystemColors.Window
        Me.ConsDurationBox.Id = "b8299fde-d325-4ed6-80a7-fae86966144a"
        Me.ConsDurationBox.Location = New System.Drawing.Point(1085, 24)
        Me.ConsDurationBox.Name = "ConsDurationBox"
        Me.ConsDurationBox.Size = New System.Drawing.Size(390, 67)
        Me.ConsDurationBox.TabIndex = 42
        CType(Me.ConsDurationBox, Elegant.Ui.InputControlWithLabel).TextEditorWidth = 54
        '
        'ConsDurationLabel
        '
        Me.ConsDurationLabel.Location = New System.Drawing.Point(261, 27)
        Me.ConsDurationLabel.Name = "ConsDurationLabel"
        Me.ConsDurationLabel.Size = New System.Drawing.Size(423, 14)
        Me.ConsDurationLabel.TabIndex = 66
        Me.ConsDurationLabel.Text = "("
        Me.ConsDurationLabel.TextAlignment = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ArcLengthPanel
        '
        Me.ArcLengthPanel.BackColor = System.Drawing.Color.Transparent
        Me.ArcLengthPanel.Controls.Add(Me.UseArcLengthCheck)
        Me.ArcLengthPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ArcLengthPanel.Location = New System.Drawing.Point(0, 429)
        Me.ArcLengthPanel.Name = "ArcLengthPanel"
        Me.ArcLengthPanel.Size = New System.Drawing.Size(2643, 76)
        Me.ArcLengthPanel.TabIndex = 298
        '
        'UseArcLengthCheck
        '
        Me.UseArcLengthCheck.BackColor = System.Drawing.Color.Transparent
        Me.UseArcLengthCheck.Location = New System.Drawing.Point(908, 16)
        Me.UseArcLengthCheck.Name = "UseArcLengthCheck"
        Me.UseArcLengthCheck.Size = New System.Drawing.Size(423, 68)
        Me.UseArcLengthCheck.TabIndex = 0
        Me.UseArcLengthCheck.Text = "Use arclength control"
        Me.UseArcLengthCheck.UseVisualStyleBackColor = False
        '
        'SubstepPanel
        '
        Me.SubstepPanel.BackColor = System.Drawing.Color.Transparent
        Me.SubstepPanel.Controls.Add(Me.MinCohesionGroup)
        Me.SubstepPanel.Controls.Add(Me.UseMinCohesionCheck)
        Me.SubstepPanel.Controls.Add(Me.OverRelaxationBox)
        Me.SubstepPanel.Controls.Add(Me.OverRelaxationLabel)
        Me.SubstepPanel.Controls.Add(Me.MaxIterationsBox)
        Me.SubstepPanel.Controls.Add(Me.MaxIterationsLabel)
        Me.SubstepPanel.Controls.Add(Me.DesiredMinIterationsBox)
        Me.SubstepPanel.Controls.Add(Me.DesiredMinIterationsLabel)
        Me.SubstepPanel.Controls.Add(Me.DesiredMaxIterationsBox)
        Me.SubstepPanel.Controls.Add(Me.DesiredMaxIterationsLabel)
        Me.SubstepPanel.Controls.Add(Me.SubstepMethodCombo)
        Me.SubstepPanel.Controls.Add(Me.SubstepMethodLabel)
        Me.SubstepPanel.Controls.Add(Me.CombineAlgosCheck)
        Me.SubstepPanel.Controls.Add(Me.AlgorithmCombo)
        Me.SubstepPanel.Controls.Add(Me.AlgorithmLabel)
        Me.SubstepPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SubstepPanel.Location = New System.Drawing.Point(0, 35)
        Me.SubstepPanel.Name = "SubstepPanel"
        Me.SubstepPanel.Size = New System.Drawing.Size(2643, 388)
        Me.SubstepPanel.TabIndex = 290
        '
        'OverRelaxationBox
        '
        Me.OverRelaxationBox.BackColor = System.Drawing.SystemColors.Window
        Me.OverRelaxationBox.Id = "241108dc-cf51-4777-baeb-2d9e7d1bda36"
        Me.OverRelaxationBox.Location = New System.Drawing.Point(1085, 169)
        Me.OverRelaxationBox.Name = "OverRelaxationBox"
        Me.OverRelaxationBox.Size = New System.Drawing.Size(1086, 67)
        Me.OverRelaxationBox.TabIndex = 43
        CType(Me.OverRelaxationBox, Elegant.Ui.InputControlWithLabel).TextEditorWidth = 331
        '
        'OverRelaxationLabel
        '
        Me.OverRelaxationLabel.Location = New System.Drawing.Point(874, 169)
        Me.OverRelaxationLabel.Name = "OverRelaxationLabel"
        Me.OverRelaxationLabel.Size = New System.Drawing.Size(446, 14)
        Me.OverRelaxationLabel.TabIndex = 76
        Me.OverRelaxationLabel.Text = "relaxation over / under"
        Me.OverRelaxationLabel.TextAlignment = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MaxIterationsBox
        '
        Me.MaxIterationsBox.BackColor = System.Drawing.SystemColors.Window
        Me.MaxIterationsBox.Id = "524600cc-d802-48b2-9d29-4f2f8f0e031c"
        Me.MaxIterationsBox.Location = New System.Drawing.Point(1085, 892)
        Me.MaxIterationsBox.Name = "MaxIterationsBox"
        Me.MaxIterationsBox.Size = New System.Drawing.Size(1086, 67)
        Me.MaxIterationsBox.TabIndex = 75
        CType(Me.MaxIterationsBox, Elegant.Ui.InputControlWithLabel).TextEditorWidth = 331
        '
        'MaxIterationsLabel
        '
        Me.MaxIterationsLabel.Location = New System.Drawing.Point(295, 908)
        Me.MaxIterationsLabel.Name = "MaxIterationsLabel"
        Me.MaxIterationsLabel.Size = New System.Drawing.Size(29, 14)
        Me.MaxIterationsLabel.TabIndex = 74
        Me.MaxIterationsLabel.Text = "max"
        Me.MaxIterationsLabel.TextAlignment = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DesiredMinIterationsBox
        '
        Me.DesiredMinIterationsBox.BackColor = System.Drawing.SystemColors.Window
        Me.DesiredMinIterationsBox.Id = "b02ba894-19b8-4ad0-80ef-3e5ecab5a2f1"
        Me.DesiredMinIterationsBox.Location = New System.Drawing.Point(1085, 1520)
        Me.DesiredMinIterationsBox.Name = "DesiredMinIterationsBox"
        Me.DesiredMinIterationsBox.Size = New System.Drawing.Size(1086, 67)
        Me.DesiredMinIterationsBox.TabIndex = 73
        CType(Me.DesiredMinIterationsBox, Elegant.Ui.InputControlWithLabel).TextEditorWidth = 331
        '
        'DesiredMinIterationsLabel
        '
        Me.DesiredMinIterationsLabel.Location = New System.Drawing.Point(332, 1520)
        Me.DesiredMinIterationsLabel.Name = "DesiredMinIterationsLabel"
        Me.DesiredMinIterationsLabel.Size = New System.Drawing.Size(299, 14)
        Me.DesiredMinIterationsLabel.TabIndex = 72
        Me.DesiredMinIterationsLabel.Text = "desired number of iterations"
        Me.DesiredMinIterationsLabel.TextAlignment = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DesiredMaxIterationsBox
        '
        Me.DesiredMaxIterationsBox.BackColor = System.Drawing.SystemColors.Window
        Me.DesiredMaxIterationsBox.Id = "5b9a783a-ffdb-4108-98bd-de1f55ed07ed"
        Me.DesiredMaxIterationsBox.Location = New System.Drawing.Point(1085, 30)
        Me.DesiredMaxIterationsBox.Name = "DesiredMaxIterationsBox"
        Me.DesiredMaxIterationsBox.Size = New System.Drawing.Size(1086, 67)
        Me.DesiredMaxIterationsBox.TabIndex = 71
        CType(Me.DesiredMaxIterationsBox, Elegant.Ui.InputControlWithLabel).TextEditorWidth = 331
        '
        'DesiredMaxIterationsLabel
        '
        Me.DesiredMaxIterationsLabel.Location = New System.Drawing.Point(291, 322)
        Me.DesiredMaxIterationsLabel.Name = "DesiredMaxIterationsLabel"
        Me.DesiredMaxIterationsLabel.Size = New System.Drawing.Size(450, 14)
        Me.DesiredMaxIterationsLabel.TabIndex = 70
        Me.DesiredMaxIterationsLabel.Text = "how to find the equilibrium point"
        Me.DesiredMaxIterationsLabel.TextAlignment = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SubstepMethodCombo
        '
        Me.SubstepMethodCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SubstepMethodCombo.FormattingEnabled = True
        Me.SubstepMethodCombo.Items.AddRange(New Object() {"Line Search", "try everything", "only decrease"})
        Me.SubstepMethodCombo.Location = New System.Drawing.Point(1085, 1086)
        Me.SubstepMethodCombo.Name = "SubstepMethodCombo"
        Me.SubstepMethodCombo.Size = New System.Drawing.Size(827, 67)
        Me.SubstepMethodCombo.TabIndex = 69
        '
        'SubstepMethodLabel
        '
        Me.SubstepMethodLabel.Location = New System.Drawing.Point(45, 405)
        Me.SubstepMethodLabel.Name = "SubstepMethodLabel"
        Me.SubstepMethodLabel.Size = New System.Drawing.Size(424, 14)
        Me.SubstepMethodLabel.TabIndex = 68
        Me.SubstepMethodLabel.Text = "combine algos"
        Me.SubstepMethodLabel.TextAlignment = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CombineAlgosCheck
        '
        Me.CombineAlgosCheck.BackColor = System.Drawing.Color.Transparent
        Me.CombineAlgosCheck.Location = New System.Drawing.Point(874, 54)
        Me.CombineAlgosCheck.Name = "CombineAlgosCheck"
        Me.CombineAlgosCheck.Size = New System.Drawing.Size(423, 68)
        Me.CombineAlgosCheck.TabIndex = 67
        Me.CombineAlgosCheck.Text = "use max iteration as first step"
        Me.CombineAlgosCheck.UseVisualStyleBackColor = False
        '
        'AlgorithmCombo
        '
        Me.AlgorithmCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AlgorithmCombo.FormattingEnabled = True
        Me.AlgorithmCombo.Items.AddRange(New Object() {"Broyden", "standard", "BFGS"})
        Me.AlgorithmCombo.Location = New System.Drawing.Point(1085, 26)
        Me.AlgorithmCombo.Name = "AlgorithmCombo"
        Me.AlgorithmCombo.Size = New System.Drawing.Size(1361, 67)
        Me.AlgorithmCombo.TabIndex = 42
        '
        'AlgorithmLabel
        '
        Me.AlgorithmLabel.Location = New System.Drawing.Point(259, 27)
        Me.AlgorithmLabel.Name = "AlgorithmLabel"
        Me.AlgorithmLabel.Size = New System.Drawing.Size(423, 14)
        Me.AlgorithmLabel.TabIndex = 28
        Me.AlgorithmLabel.Text = "Algorithm"
        Me.AlgorithmLabel.TextAlignment = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TolerancePanel
        '
        Me.TolerancePanel.BackColor = System.Drawing.Color.Transparent
        Me.TolerancePanel.Controls.Add(Me.SubStepToleranceBox)
        Me.TolerancePanel.Controls.Add(Me.SubStepToleranceLabel)
        Me.TolerancePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TolerancePanel.Location = New System.Drawing.Point(0, 364)
        Me.TolerancePanel.Name = "TolerancePanel"
        Me.TolerancePanel.Size = New System.Drawing.Size(2643, 76)
        Me.TolerancePanel.TabIndex = 293
        '
        'SubStepToleranceBox
        '
        Me.SubStepToleranceBox.BackColor = System.Drawing.SystemColors.Window
        Me.SubStepToleranceBox.Id = "bc5d3cb1-46ad-4632-b4a4-022820da5fc7"
        Me.SubStepToleranceBox.Location = New System.Drawing.Point(1085, 15)
        Me.SubStepToleranceBox.Name = "SubStepToleranceBox"
        Me.SubStepToleranceBox.Size = New System.Drawing.Size(390, 67)
        Me.SubStepToleranceBox.TabIndex = 22
        CType(Me.SubStepToleranceBox, Elegant.Ui.InputControlWithLabel).TextEditorWidth = 54
        '
        'SubStepToleranceLabel
        '
        Me.SubStepToleranceLabel.Location = New System.Drawing.Point(21, 18)
        Me.SubStepToleranceLabel.Name = "SubStepToleranceLabel"
        Me.SubStepToleranceLabel.Size = New System.Drawing.Size(64, 27)
        Me.SubStepToleranceLabel.TabIndex = 21
        Me.SubStepToleranceLabel.Text = "substep"
        Me.SubStepToleranceLabel.TextAlignment = System.Drawing.ContentAlignment.MiddleLeft
        '
        'IncrementPanel
        '
        Me.IncrementPanel.BackColor = System.Drawing.Color.Transparent
        Me.IncrementPanel.Controls.Add(Me.InitialIncrementBox)
        Me.IncrementPanel.Controls.Add(Me.InitialIncrementLabel)
        Me.IncrementPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.IncrementPanel.Location = New System.Drawing.Point(0, 54)
        Me.IncrementPanel.Name = "IncrementPanel"
        Me.IncrementPanel.Size = New System.Drawing.Size(2643, 76)
        Me.IncrementPanel.TabIndex = 301
        '
        'InitialIncrementBox
        '
        Me.InitialIncrementBox.BackColor = System.Drawing.SystemColors.Window
        Me.InitialIncrementBox.Id = "02996038-efbb-4bf3-ae61-8dac561d3d4b"
        Me.InitialIncrementBox.Location = New System.Drawing.Point(1085, 15)
        Me.InitialIncrementBox.Name = "InitialIncrementBox"
        Me.InitialIncrementBox.Size = New System.Drawing.Size(390, 67)
        Me.InitialIncrementBox.TabIndex = 22
        CType(Me.InitialIncrementBox, Elegant.Ui.InputControlWithLabel).TextEditorWidth = 54
        '
        'InitialIncrementLabel
        '
        Me.InitialIncrementLabel.Location = New System.Drawing.Point(21, 18)
        Me.InitialIncrementLabel.Name = "InitialIncrementLabel"
        Me.InitialIncrementLabel.Size = New System.Drawing.Size(64, 27)
        Me.InitialIncrementLabel.TabIndex = 21
        Me.InitialIncrementLabel.Text = "delta_t0"
        Me.InitialIncrementLabel.TextAlignment = System.Drawing.ContentAlignment.MiddleLeft
        '
        'AnalysisTypePanel
        '
        Me.AnalysisTypePanel.Controls.Add(Me.AnalysisTypeLabel)
        Me.AnalysisTypePanel.Controls.Add(Me.AnalysisTypeCombo)
        Me.AnalysisTypePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.AnalysisTypePanel.Location = New System.Drawing.Point(0, 0)
        Me.AnalysisTypePanel.Name = "AnalysisTypePanel"
        Me.AnalysisTypePanel.Size = New System.Drawing.Size(2643, 54)
        Me.AnalysisTypePanel.TabIndex = 390
        '
        'AnalysisTypeLabel
        '
        Me.AnalysisTypeLabel.AutoSize = True
        Me.AnalysisTypeLabel.Location = New System.Drawing.Point(22, 0)
        Me.AnalysisTypeLabel.Name = "AnalysisTypeLabel"
        Me.AnalysisTypeLabel.Size = New System.Drawing.Size(871, 24)
        Me.AnalysisTypeLabel.TabIndex = 17
        Me.AnalysisTypeLabel.Text = "reporting status on nearest results of failed substeps"
        '
        'AnalysisTypeCombo
        '
        Me.AnalysisTypeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AnalysisTypeCombo.FormattingEnabled = True
        Me.AnalysisTypeCombo.Items.AddRange(New Object() {"LOBO", "elastoplastic", "dynamic", "linear"})
        Me.AnalysisTypeCombo.Location = New System.Drawing.Point(20, 66)
        Me.AnalysisTypeCombo.Name = "AnalysisTypeCombo"
        Me.AnalysisTypeCombo.Size = New System.Drawing.Size(838, 67)
        Me.AnalysisTypeCombo.TabIndex = 16
        '
        'ApplyGroup
        '
        Me.ApplyGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ApplyGroup.Controls.Add(Me.ApplyToStageCombo)
        Me.ApplyGroup.Controls.Add(Me.FromStageToStagePanel)
        Me.ApplyGroup.Controls.Add(Me.ApplyFromStageRadio)
        Me.ApplyGroup.Controls.Add(Me.ApplyToStageRadio)
        Me.ApplyGroup.Controls.Add(Me.ApplyCurrentStageRadio)
        Me.ApplyGroup.Controls.Add(Me.ButtonsPanel)
        Me.ApplyGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ApplyGroup.Location = New System.Drawing.Point(0, 3268)
        Me.ApplyGroup.Name = "ApplyGroup"
        Me.ApplyGroup.Size = New System.Drawing.Size(2643, 299)
        Me.ApplyGroup.TabIndex = 342
        Me.ApplyGroup.TabStop = False
        Me.ApplyGroup.Text = "apply to stage(s)"
        '
        'CancelButton
        '
        Me.CancelButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.CancelButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.CancelButton.Location = New System.Drawing.Point(2616, 0)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(379, 256)
        Me.CancelButton.TabIndex = 17
        Me.CancelButton.Text = "cancel"
        Me.CancelButton.UseVisualStyleBackColor = False
        '
        'OkButton
        '
        Me.OkButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.OkButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.OkButton.Location = New System.Drawing.Point(1583, 0)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(379, 256)
        Me.OkButton.TabIndex = 16
        Me.OkButton.Text = "apply"
        Me.OkButton.UseVisualStyleBackColor = False
        '
        'ApplyToStageCombo
        '
        Me.ApplyToStageCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ApplyToStageCombo.Enabled = False
        Me.ApplyToStageCombo.FormattingEnabled = True
        Me.ApplyToStageCombo.Location = New System.Drawing.Point(307, 37)
        Me.ApplyToStageCombo.Name = "ApplyToStageCombo"
        Me.ApplyToStageCombo.Size = New System.Drawing.Size(872, 67)
        Me.ApplyToStageCombo.TabIndex = 15
        '
        'FromStageToStagePanel
        '
        Me.FromStageToStagePanel.Controls.Add(Me.ToStageLabel)
        Me.FromStageToStagePanel.Controls.Add(Me.FromStageLabel)
        Me.FromStageToStagePanel.Controls.Add(Me.FromStageToStageEndCombo)
        Me.FromStageToStagePanel.Controls.Add(Me.FromStageCombo)
        Me.FromStageToStagePanel.Enabled = False
        Me.FromStageToStagePanel.Location = New System.Drawing.Point(287, 292)
        Me.FromStageToStagePanel.Name = "FromStageToStagePanel"
        Me.FromStageToStagePanel.Size = New System.Drawing.Size(788, 54)
        Me.FromStageToStagePanel.TabIndex = 3
        '
        'ToStageLabel
        '
        Me.ToStageLabel.Location = New System.Drawing.Point(3, 76)
        Me.ToStageLabel.Name = "ToStageLabel"
        Me.ToStageLabel.Size = New System.Drawing.Size(344, 66)
        Me.ToStageLabel.TabIndex = 19
        Me.ToStageLabel.Text = "to stage"
        Me.ToStageLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FromStageLabel
        '
        Me.FromStageLabel.Location = New System.Drawing.Point(3, 3)
        Me.FromStageLabel.Name = "FromStageLabel"
        Me.FromStageLabel.Size = New System.Drawing.Size(344, 66)
        Me.FromStageLabel.TabIndex = 18
        Me.FromStageLabel.Text = "from stage"
        Me.FromStageLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FromStageToStageEndCombo
        '
        Me.FromStageToStageEndCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FromStageToStageEndCombo.FormattingEnabled = True
        Me.FromStageToStageEndCombo.Location = New System.Drawing.Point(830, 76)
        Me.FromStageToStageEndCombo.Name = "FromStageToStageEndCombo"
        Me.FromStageToStageEndCombo.Size = New System.Drawing.Size(1529, 67)
        Me.FromStageToStageEndCombo.TabIndex = 17
        '
        'FromStageCombo
        '
        Me.FromStageCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FromStageCombo.FormattingEnabled = True
        Me.FromStageCombo.Location = New System.Drawing.Point(830, 3)
        Me.FromStageCombo.Name = "FromStageCombo"
        Me.FromStageCombo.Size = New System.Drawing.Size(1530, 67)
        Me.FromStageCombo.TabIndex = 16
        '
        'ApplyFromStageRadio
        '
        Me.ApplyFromStageRadio.Location = New System.Drawing.Point(17, 292)
        Me.ApplyFromStageRadio.Name = "ApplyFromStageRadio"
        Me.ApplyFromStageRadio.Size = New System.Drawing.Size(380, 42)
        Me.ApplyFromStageRadio.TabIndex = 2
        Me.ApplyFromStageRadio.Text = "from stage X to stage Y"
        Me.ApplyFromStageRadio.UseVisualStyleBackColor = True
        '
        'ApplyToStageRadio
        '
        Me.ApplyToStageRadio.Checked = True
        Me.ApplyToStageRadio.Location = New System.Drawing.Point(17, 257)
        Me.ApplyToStageRadio.Name = "ApplyToStageRadio"
        Me.ApplyToStageRadio.Size = New System.Drawing.Size(380, 67)
        Me.ApplyToStageRadio.TabIndex = 1
        Me.ApplyToStageRadio.TabStop = True
        Me.ApplyToStageRadio.Text = "only to one stage"
        Me.ApplyToStageRadio.UseVisualStyleBackColor = True
        '
        'ApplyCurrentStageRadio
        '
        Me.ApplyCurrentStageRadio.AutoSize = True
        Me.ApplyCurrentStageRadio.Location = New System.Drawing.Point(17, 66)
        Me.ApplyCurrentStageRadio.Name = "ApplyCurrentStageRadio"
        Me.ApplyCurrentStageRadio.Size = New System.Drawing.Size(35, 28)
        Me.ApplyCurrentStageRadio.TabIndex = 0
        Me.ApplyCurrentStageRadio.Text = "to"
        Me.ApplyCurrentStageRadio.UseVisualStyleBackColor = True
        '
        'ButtonsPanel
        '
        Me.ButtonsPanel.Controls.Add(Me.OkButton)
        Me.ButtonsPanel.Controls.Add(Me.ButtonsSpacerPanel)
        Me.ButtonsPanel.Controls.Add(Me.CancelButton)
        Me.ButtonsPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonsPanel.Location = New System.Drawing.Point(3, 468)
        Me.ButtonsPanel.Name = "ButtonsPanel"
        Me.ButtonsPanel.Size = New System.Drawing.Size(3233, 256)
        Me.ButtonsPanel.TabIndex = 18
        '
        'ButtonsSpacerPanel
        '
        Me.ButtonsSpacerPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.ButtonsSpacerPanel.Location = New System.Drawing.Point(2650, 0)
        Me.ButtonsSpacerPanel.Name = "ButtonsSpacerPanel"
        Me.ButtonsSpacerPanel.Size = New System.Drawing.Size(14, 256)
        Me.ButtonsSpacerPanel.TabIndex = 18
        '
        'UseMinCohesionCheck
        '
        Me.UseMinCohesionCheck.BackColor = System.Drawing.Color.Transparent
        Me.UseMinCohesionCheck.Location = New System.Drawing.Point(3144, 403)
        Me.UseMinCohesionCheck.Name = "UseMinCohesionCheck"
        Me.UseMinCohesionCheck.Size = New System.Drawing.Size(802, 76)
        Me.UseMinCohesionCheck.TabIndex = 77
        Me.UseMinCohesionCheck.Text = "Use minimum cohesion"
        Me.UseMinCohesionCheck.UseVisualStyleBackColor = False
        '
        'MinCohesionGroup
        '
        Me.MinCohesionGroup.Controls.Add(Me.ProjectInfoLabel)
        Me.MinCohesionGroup.Controls.Add(Me.MinCohesionBox)
        Me.MinCohesionGroup.Controls.Add(Me.MinCohesionLabel)
        Me.MinCohesionGroup.Location = New System.Drawing.Point(3144, 307)
        Me.MinCohesionGroup.Name = "MinCohesionGroup"
        Me.MinCohesionGroup.Size = New System.Drawing.Size(469, 312)
        Me.MinCohesionGroup.TabIndex = 78
        Me.MinCohesionGroup.TabStop = False
        Me.MinCohesionGroup.Text = "y"
        Me.MinCohesionGroup.Visible = False
        '
        'ProjectInfoLabel
        '
        Me.ProjectInfoLabel.Location = New System.Drawing.Point(433, 74)
        Me.ProjectInfoLabel.Name = "ProjectInfoLabel"
        Me.ProjectInfoLabel.Size = New System.Drawing.Size(77, 14)
        Me.ProjectInfoLabel.TabIndex = 70
        Me.ProjectInfoLabel.Text = "seconds"
        Me.ProjectInfoLabel.TextAlignment = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MinCohesionBox
        '
        Me.MinCohesionBox.BackColor = System.Drawing.SystemColors.Window
        Me.MinCohesionBox.Id = "f43829bd-09fb-44f7-b8c7-9cd054c27c9e"
        Me.MinCohesionBox.Location = New System.Drawing.Point(364, 73)
        Me.MinCohesionBox.Name = "MinCohesionBox"
        Me.MinCohesionBox.Size = New System.Drawing.Size(390, 67)
        Me.MinCohesionBox.TabIndex = 69
        CType(Me.MinCohesionBox, Elegant.Ui.InputControlWithLabel).TextEditorWidth = 54
        '
        'MinCohesionLabel
        '
        Me.MinCohesionLabel.Location = New System.Drawing.Point(4543, 73)
        Me.MinCohesionLabel.Name = "MinCohesionLabel"
        Me.MinCohesionLabel.Size = New System.Drawing.Size(1087, 14)
        Me.MinCohesionLabel.TabIndex = 68
        Me.MinCohesionLabel.Text = "seconds"
        Me.MinCohesionLabel.TextAlignment = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FRM_stageProperties3DfEM
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 22.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(2643, 2617)
        Me.Controls.Add(Me.DynaPanel)
        Me.Controls.Add(Me.ConsDurationPanel)
        Me.Controls.Add(Me.ArcLengthPanel)
        Me.Controls.Add(Me.SubstepPanel)
        Me.Controls.Add(Me.TolerancePanel)
        Me.Controls.Add(Me.IncrementPanel)
        Me.Controls.Add(Me.AnalysisTypePanel)
        Me.Controls.Add(Me.ApplyGroup)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_stageProperties3DfEM"
        Me.ShowIcon = False
        Me.Text = "3D - solver options"
        Me.DynaPanel.ResumeLayout(False)
        Me.DynaPanel.PerformLayout()
        Me.ConsDurationPanel.ResumeLayout(False)
        Me.ConsDurationPanel.PerformLayout()
        Me.ArcLengthPanel.ResumeLayout(False)
        Me.SubstepPanel.ResumeLayout(False)
        Me.SubstepPanel.PerformLayout()
        Me.TolerancePanel.ResumeLayout(False)
        Me.TolerancePanel.PerformLayout()
        Me.IncrementPanel.ResumeLayout(False)
        Me.IncrementPanel.PerformLayout()
        Me.AnalysisTypePanel.ResumeLayout(False)
        Me.AnalysisTypePanel.PerformLayout()
        Me.ApplyGroup.ResumeLayout(False)
        Me.ApplyGroup.PerformLayout()
        Me.FromStageToStagePanel.ResumeLayout(False)
        Me.ButtonsPanel.ResumeLayout(False)
        Me.MinCohesionGroup.ResumeLayout(False)
        Me.MinCohesionGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DynaPanel As Panel
    Friend WithEvents DynaDtLabel As Elegant.Ui.Label
    Friend WithEvents DynaDtBox As Elegant.Ui.TextBox
    Friend WithEvents DynaNLabel As Elegant.Ui.Label
    Friend WithEvents DynaNBox As Elegant.Ui.TextBox
    Friend WithEvents DynaTitleLabel As Elegant.Ui.Label
    Friend WithEvents ConsDurationPanel As Panel
    Friend WithEvents ConsDurationTitleLabel As Elegant.Ui.Label
    Friend WithEvents ConsDurationBox As Elegant.Ui.TextBox
    Friend WithEvents ConsDurationLabel As Elegant.Ui.Label
    Friend WithEvents ArcLengthPanel As Panel
    Friend WithEvents UseArcLengthCheck As CheckBox
    Friend WithEvents SubstepPanel As Panel
    Friend WithEvents OverRelaxationBox As Elegant.Ui.TextBox
    Friend WithEvents OverRelaxationLabel As Elegant.Ui.Label
    Friend WithEvents MaxIterationsBox As Elegant.Ui.TextBox
    Friend WithEvents MaxIterationsLabel As Elegant.Ui.Label
    Friend WithEvents DesiredMinIterationsBox As Elegant.Ui.TextBox
    Friend WithEvents DesiredMinIterationsLabel As Elegant.Ui.Label
    Friend WithEvents DesiredMaxIterationsBox As Elegant.Ui.TextBox
    Friend WithEvents DesiredMaxIterationsLabel As Elegant.Ui.Label
    Friend WithEvents SubstepMethodCombo As ComboBox
    Friend WithEvents SubstepMethodLabel As Elegant.Ui.Label
    Friend WithEvents CombineAlgosCheck As CheckBox
    Friend WithEvents AlgorithmCombo As ComboBox
    Friend WithEvents AlgorithmLabel As Elegant.Ui.Label
    Friend WithEvents TolerancePanel As Panel
    Friend WithEvents SubStepToleranceBox As Elegant.Ui.TextBox
    Friend WithEvents SubStepToleranceLabel As Elegant.Ui.Label
    Friend WithEvents IncrementPanel As Panel
    Friend WithEvents InitialIncrementBox As Elegant.Ui.TextBox
    Friend WithEvents InitialIncrementLabel As Elegant.Ui.Label
    Friend WithEvents AnalysisTypePanel As Panel
    Friend WithEvents AnalysisTypeLabel As Label
    Friend WithEvents AnalysisTypeCombo As ComboBox
    Friend WithEvents ApplyGroup As GroupBox
    Friend WithEvents ApplyToStageCombo As ComboBox
    Friend WithEvents FromStageToStagePanel As Panel
    Friend WithEvents ToStageLabel As Label
    Friend WithEvents FromStageLabel As Label
    Friend WithEvents FromStageToStageEndCombo As ComboBox
    Friend WithEvents FromStageCombo As ComboBox
    Friend WithEvents ApplyFromStageRadio As RadioButton
    Friend WithEvents ApplyToStageRadio As RadioButton
    Friend WithEvents ApplyCurrentStageRadio As RadioButton
    Friend WithEvents CancelButton As Button
    Friend WithEvents OkButton As Button
    Friend WithEvents MinCohesionGroup As GroupBox
    Friend WithEvents ProjectInfoLabel As Elegant.Ui.Label
    Friend WithEvents MinCohesionBox As Elegant.Ui.TextBox
    Friend WithEvents MinCohesionLabel As Elegant.Ui.Label
    Friend WithEvents UseMinCohesionCheck As CheckBox
    Friend WithEvents ButtonsPanel As Panel
    Friend WithEvents ButtonsSpacerPanel As Panel
End Class
