<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_FloodAnalysisSettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ModeGroup = New System.Windows.Forms.GroupBox()
        Me.StageSelectCombo = New System.Windows.Forms.ComboBox()
        Me.SingleStageCombo = New System.Windows.Forms.ComboBox()
        Me.StageRangePanel = New System.Windows.Forms.Panel()
        Me.EndStageLabel = New System.Windows.Forms.Label()
        Me.StartStageLabel = New System.Windows.Forms.Label()
        Me.EndStageCombo = New System.Windows.Forms.ComboBox()
        Me.StartStageCombo = New System.Windows.Forms.ComboBox()
        Me.RangeRadio = New System.Windows.Forms.RadioButton()
        Me.SingleRadio = New System.Windows.Forms.RadioButton()
        Me.AllStagesRadio = New System.Windows.Forms.RadioButton()
        Me.BottomPanel = New Elegant.Ui.Panel()
        Me.OkButton = New Elegant.Ui.Button()
        Me.BottomSpacerPanel = New System.Windows.Forms.Panel()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.CalcModePanel = New System.Windows.Forms.Panel()
        Me.CalcModeDetailPanel = New System.Windows.Forms.Panel()
        Me.WallSideLabel = New System.Windows.Forms.Label()
        Me.WallSideModeCombo = New System.Windows.Forms.ComboBox()
        Me.CalcModeLabel = New System.Windows.Forms.Label()
        Me.CalcModeCombo = New System.Windows.Forms.ComboBox()
        Me.MainOptionsGroup = New System.Windows.Forms.GroupBox()
        Me.CmriOptionsGroup = New System.Windows.Forms.GroupBox()
        Me.CmriDetailPanel = New System.Windows.Forms.Panel()
        Me.CmriFirstLabel = New System.Windows.Forms.Label()
        Me.CmriHeadingLabel = New System.Windows.Forms.Label()
        Me.DslrTextBox = New System.Windows.Forms.TextBox()
        Me.CmriSecondLabel = New System.Windows.Forms.Label()
        Me.SwelHeadingLabel = New System.Windows.Forms.Label()
        Me.Swel100TextBox = New System.Windows.Forms.TextBox()
        Me.SwelLabel = New System.Windows.Forms.Label()
        Me.ZdatumHeadingLabel = New System.Windows.Forms.Label()
        Me.ZdatumTextBox = New System.Windows.Forms.TextBox()
        Me.WaterElModeLabel = New System.Windows.Forms.Label()
        Me.WaterElModeCombo = New System.Windows.Forms.ComboBox()
        Me.CmriPanel = New System.Windows.Forms.Panel()
        Me.CmriPanelLabel = New System.Windows.Forms.Label()
        Me.CmriTextBox = New System.Windows.Forms.TextBox()
        Me.CmriModeLabel = New System.Windows.Forms.Label()
        Me.CmriModeCombo = New System.Windows.Forms.ComboBox()
        Me.RiskCategoryLabel = New System.Windows.Forms.Label()
        Me.RiskCategoryCombo = New System.Windows.Forms.ComboBox()
        Me.LocationTypeGroup = New System.Windows.Forms.GroupBox()
        Me.LocationTypeCombo = New System.Windows.Forms.ComboBox()
        Me.LocationTypeLabel = New System.Windows.Forms.Label()
        Me.OptionsPanel = New System.Windows.Forms.Panel()
        Me.DebrisGroup = New System.Windows.Forms.GroupBox()
        Me.DebrisPanel = New System.Windows.Forms.Panel()
        Me.DebrisDamningHeightPanel = New System.Windows.Forms.Panel()
        Me.DebrisHeightPanel = New System.Windows.Forms.Panel()
        Me.DebrisHeightAutoCaption = New System.Windows.Forms.Label()
        Me.DebrisHeightCaption = New System.Windows.Forms.Label()
        Me.DebrisHeightUserTextBox = New System.Windows.Forms.TextBox()
        Me.DebrisDamningHeightModePanel = New System.Windows.Forms.Panel()
        Me.DebrisDamningHeightLabel = New System.Windows.Forms.Label()
        Me.DebrisDamningHeightModeCombo = New System.Windows.Forms.ComboBox()
        Me.DebrisDamningClosurePanel = New System.Windows.Forms.Panel()
        Me.DebrisDamningClosureLabel = New System.Windows.Forms.Label()
        Me.CcxUserTextBox = New System.Windows.Forms.TextBox()
        Me.DebrisDamningPanel = New System.Windows.Forms.Panel()
        Me.DebrisDamningLabel = New System.Windows.Forms.Label()
        Me.DebrisDamningClosureCombo = New System.Windows.Forms.ComboBox()
        Me.DebrisDimensionPanel = New System.Windows.Forms.Panel()
        Me.DebrisDimensionAutoLabel = New System.Windows.Forms.Label()
        Me.DebrisWidthLabel = New System.Windows.Forms.Label()
        Me.KeDebrisTextBox = New System.Windows.Forms.TextBox()
        Me.DebrisHeightAutoLabel = New System.Windows.Forms.Label()
        Me.DebrisHeightLabel = New System.Windows.Forms.Label()
        Me.WdebrisTextBox = New System.Windows.Forms.TextBox()
        Me.HoverGwtPanel = New System.Windows.Forms.Panel()
        Me.HoverGwtAutoLabel = New System.Windows.Forms.Label()
        Me.HoverGwtLabel = New System.Windows.Forms.Label()
        Me.HoverGwtTextBox = New System.Windows.Forms.TextBox()
        Me.DebrisImpactDetailPanel = New System.Windows.Forms.Panel()
        Me.DebrisImpactDetailLabel = New System.Windows.Forms.Label()
        Me.DebrisAsceTypeCombo = New System.Windows.Forms.ComboBox()
        Me.DebrisImpactPanel = New System.Windows.Forms.Panel()
        Me.DebrisImpactLabel = New System.Windows.Forms.Label()
        Me.DebrisImpactModeCombo = New System.Windows.Forms.ComboBox()
        Me.VelocityOptionsGroup = New System.Windows.Forms.GroupBox()
        Me.DragCoefficientPanel = New System.Windows.Forms.Panel()
        Me.CdUnitLabel = New System.Windows.Forms.Label()
        Me.CdLabel = New System.Windows.Forms.Label()
        Me.CdTextBox = New System.Windows.Forms.TextBox()
        Me.DragPanel = New System.Windows.Forms.Panel()
        Me.DragCoefficientLabel = New System.Windows.Forms.Label()
        Me.DragCoefficientModeCombo = New System.Windows.Forms.ComboBox()
        Me.VbasePercentPanel = New System.Windows.Forms.Panel()
        Me.VbasePercentCaption = New System.Windows.Forms.Label()
        Me.VbasePercentLabel = New System.Windows.Forms.Label()
        Me.VbasePercentTextBox = New System.Windows.Forms.TextBox()
        Me.VelocityDistributionPanel = New System.Windows.Forms.Panel()
        Me.VelocityDistributionLabel = New System.Windows.Forms.Label()
        Me.VelocityDistributionCombo = New System.Windows.Forms.ComboBox()
        Me.UserVelocityPanel = New System.Windows.Forms.Panel()
        Me.UserVelocityLabel = New System.Windows.Forms.Label()
        Me.VelocityLabel = New System.Windows.Forms.Label()
        Me.UserVelocityTextBox = New System.Windows.Forms.TextBox()
        Me.DebrisImpactDistributionPanel = New System.Windows.Forms.Panel()
        Me.DebrisImpactDistributionLabel = New System.Windows.Forms.Label()
        Me.DebrisImpactDistributionCombo = New System.Windows.Forms.ComboBox()
        Me.DebrisDistributionPanel = New System.Windows.Forms.Panel()
        Me.DebrisDistributionAutoLabel = New System.Windows.Forms.Label()
        Me.DebrisDistributionLabel = New System.Windows.Forms.Label()
        Me.DebrisDistributionWidthTextBox = New System.Windows.Forms.TextBox()
        Me.ModeGroup.SuspendLayout()
        Me.StageRangePanel.SuspendLayout()
        Me.BottomPanel.SuspendLayout()
        Me.CalcModePanel.SuspendLayout()
        Me.CalcModeDetailPanel.SuspendLayout()
        Me.MainOptionsGroup.SuspendLayout()
        Me.CmriOptionsGroup.SuspendLayout()
        Me.CmriDetailPanel.SuspendLayout()
        Me.CmriPanel.SuspendLayout()
        Me.LocationTypeGroup.SuspendLayout()
        Me.OptionsPanel.SuspendLayout()
        Me.DebrisGroup.SuspendLayout()
        Me.DebrisPanel.SuspendLayout()
        Me.DebrisDamningHeightPanel.SuspendLayout()
        Me.DebrisHeightPanel.SuspendLayout()
        Me.DebrisDamningHeightModePanel.SuspendLayout()
        Me.DebrisDamningClosurePanel.SuspendLayout()
        Me.DebrisDamningPanel.SuspendLayout()
        Me.DebrisDimensionPanel.SuspendLayout()
        Me.HoverGwtPanel.SuspendLayout()
        Me.DebrisImpactDetailPanel.SuspendLayout()
        Me.DebrisImpactPanel.SuspendLayout()
        Me.VelocityOptionsGroup.SuspendLayout()
        Me.DragCoefficientPanel.SuspendLayout()
        Me.DragPanel.SuspendLayout()
        Me.VbasePercentPanel.SuspendLayout()
        Me.VelocityDistributionPanel.SuspendLayout()
        Me.UserVelocityPanel.SuspendLayout()
        Me.DebrisImpactDistributionPanel.SuspendLayout()
        Me.DebrisDistributionPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ModeGroup
        '
        Me.ModeGroup.Controls.Add(Me.StageSelectCombo)
        Me.ModeGroup.Controls.Add(Me.SingleStageCombo)
        Me.ModeGroup.Controls.Add(Me.StageRangePanel)
        Me.ModeGroup.Controls.Add(Me.RangeRadio)
        Me.ModeGroup.Controls.Add(Me.SingleRadio)
        Me.ModeGroup.Controls.Add(Me.AllStagesRadio)
        Me.ModeGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ModeGroup.Location = New System.Drawing.Point(0, 2276)
        Me.ModeGroup.Name = "exq"
        Me.ModeGroup.Size = New System.Drawing.Size(3826, 1087)
        Me.ModeGroup.TabIndex = 33
        Me.ModeGroup.TabStop = False
        Me.ModeGroup.Text = "Change settings:"
        '
        'StageSelectCombo
        '
        Me.StageSelectCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.StageSelectCombo.Enabled = False
        Me.StageSelectCombo.FormattingEnabled = True
        Me.StageSelectCombo.Location = New System.Drawing.Point(1078, 66)
        Me.StageSelectCombo.Name = "exr"
        Me.StageSelectCombo.Size = New System.Drawing.Size(889, 67)
        Me.StageSelectCombo.TabIndex = 5
        '
        'SingleStageCombo
        '
        Me.SingleStageCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SingleStageCombo.Enabled = False
        Me.SingleStageCombo.FormattingEnabled = True
        Me.SingleStageCombo.Location = New System.Drawing.Point(307, 257)
        Me.SingleStageCombo.Name = "exs"
        Me.SingleStageCombo.Size = New System.Drawing.Size(872, 67)
        Me.SingleStageCombo.TabIndex = 4
        '
        'StageRangePanel
        '
        Me.StageRangePanel.Controls.Add(Me.EndStageLabel)
        Me.StageRangePanel.Controls.Add(Me.StartStageLabel)
        Me.StageRangePanel.Controls.Add(Me.EndStageCombo)
        Me.StageRangePanel.Controls.Add(Me.StartStageCombo)
        Me.StageRangePanel.Enabled = False
        Me.StageRangePanel.Location = New System.Drawing.Point(287, 286)
        Me.StageRangePanel.Name = "ext"
        Me.StageRangePanel.Size = New System.Drawing.Size(1366, 78)
        Me.StageRangePanel.TabIndex = 3
        '
        'EndStageLabel
        '
        Me.EndStageLabel.Location = New System.Drawing.Point(1601, 3)
        Me.EndStageLabel.Name = "exu"
        Me.EndStageLabel.Size = New System.Drawing.Size(344, 66)
        Me.EndStageLabel.TabIndex = 19
        Me.EndStageLabel.Text = "to"
        Me.EndStageLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'StartStageLabel
        '
        Me.StartStageLabel.Location = New System.Drawing.Point(3, 3)
        Me.StartStageLabel.Name = "exv"
        Me.StartStageLabel.Size = New System.Drawing.Size(344, 66)
        Me.StartStageLabel.TabIndex = 7
        Me.StartStageLabel.Text = "From"
        Me.StartStageLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'EndStageCombo
        '
        Me.EndStageCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.EndStageCombo.FormattingEnabled = True
        Me.EndStageCombo.Location = New System.Drawing.Point(2077, 3)
        Me.EndStageCombo.Name = "exw"
        Me.EndStageCombo.Size = New System.Drawing.Size(1529, 67)
        Me.EndStageCombo.TabIndex = 6
        '
        'StartStageCombo
        '
        Me.StartStageCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.StartStageCombo.FormattingEnabled = True
        Me.StartStageCombo.Location = New System.Drawing.Point(830, 3)
        Me.StartStageCombo.Name = "exx"
        Me.StartStageCombo.Size = New System.Drawing.Size(1530, 67)
        Me.StartStageCombo.TabIndex = 5
        '
        'RangeRadio
        '
        Me.RangeRadio.Location = New System.Drawing.Point(6, 288)
        Me.RangeRadio.Name = "exy"
        Me.RangeRadio.Size = New System.Drawing.Size(380, 42)
        Me.RangeRadio.TabIndex = 2
        Me.RangeRadio.Text = "For Multiple Stages (From Stage:   to Stage: )"
        Me.RangeRadio.UseVisualStyleBackColor = True
        '
        'SingleRadio
        '
        Me.SingleRadio.Location = New System.Drawing.Point(6, 82)
        Me.SingleRadio.Name = "exz"
        Me.SingleRadio.Size = New System.Drawing.Size(380, 67)
        Me.SingleRadio.TabIndex = 1
        Me.SingleRadio.Text = "Change Load settings for  stage:"
        Me.SingleRadio.UseVisualStyleBackColor = True
        '
        'AllStagesRadio
        '
        Me.AllStagesRadio.AutoSize = True
        Me.AllStagesRadio.Checked = True
        Me.AllStagesRadio.Location = New System.Drawing.Point(6, 66)
        Me.AllStagesRadio.Name = "eya"
        Me.AllStagesRadio.Size = New System.Drawing.Size(35, 28)
        Me.AllStagesRadio.TabIndex = 0
        Me.AllStagesRadio.TabStop = True
        Me.AllStagesRadio.Text = "Override previous"
        Me.AllStagesRadio.UseVisualStyleBackColor = True
        '
        'BottomPanel
        '
        Me.BottomPanel.Controls.Add(Me.OkButton)
        Me.BottomPanel.Controls.Add(Me.BottomSpacerPanel)
        Me.BottomPanel.Controls.Add(Me.CancelButton)
        Me.BottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BottomPanel.Location = New System.Drawing.Point(0, 3827)
        Me.BottomPanel.Name = "eyb"
        Me.BottomPanel.Size = New System.Drawing.Size(3826, 75)
        Me.BottomPanel.TabIndex = 461
        Me.BottomPanel.Text = "Panel3"
        '
        'OkButton
        '
        Me.OkButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.OkButton.Id = "20051021-bba3-4ff4-9126-6363533e11b9"
        Me.OkButton.Location = New System.Drawing.Point(2103, 0)
        Me.OkButton.Name = "eyd"
        Me.OkButton.Size = New System.Drawing.Size(379, 75)
        Me.OkButton.TabIndex = 258
        Me.OkButton.Text = "OK"
        '
        'BottomSpacerPanel
        '
        Me.BottomSpacerPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.BottomSpacerPanel.Location = New System.Drawing.Point(3828, 0)
        Me.BottomSpacerPanel.Name = "fbg"
        Me.BottomSpacerPanel.Size = New System.Drawing.Size(28, 75)
        Me.BottomSpacerPanel.TabIndex = 260
        '
        'CancelButton
        '
        Me.CancelButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.CancelButton.Id = "20041025-bba3-4ff4-9126-6363533e11b9"
        Me.CancelButton.Location = New System.Drawing.Point(1606, 0)
        Me.CancelButton.Name = "eyc"
        Me.CancelButton.Size = New System.Drawing.Size(379, 75)
        Me.CancelButton.TabIndex = 259
        Me.CancelButton.Text = "CANCEL"
        '
        'CalcModePanel
        '
        Me.CalcModePanel.Controls.Add(Me.CalcModeDetailPanel)
        Me.CalcModePanel.Controls.Add(Me.CalcModeLabel)
        Me.CalcModePanel.Controls.Add(Me.CalcModeCombo)
        Me.CalcModePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.CalcModePanel.Location = New System.Drawing.Point(0, 0)
        Me.CalcModePanel.Name = "eye"
        Me.CalcModePanel.Size = New System.Drawing.Size(3826, 77)
        Me.CalcModePanel.TabIndex = 45
        '
        'CalcModeDetailPanel
        '
        Me.CalcModeDetailPanel.Controls.Add(Me.WallSideLabel)
        Me.CalcModeDetailPanel.Controls.Add(Me.WallSideModeCombo)
        Me.CalcModeDetailPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.CalcModeDetailPanel.Location = New System.Drawing.Point(3140, 0)
        Me.CalcModeDetailPanel.Name = "eyf"
        Me.CalcModeDetailPanel.Size = New System.Drawing.Size(3144, 77)
        Me.CalcModeDetailPanel.TabIndex = 2
        Me.CalcModeDetailPanel.Visible = False
        '
        'WallSideLabel
        '
        Me.WallSideLabel.Font = New System.Drawing.Font("Swis721 Cn BT", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WallSideLabel.Location = New System.Drawing.Point(81, 4)
        Me.WallSideLabel.Name = "eyg"
        Me.WallSideLabel.Size = New System.Drawing.Size(45, 42)
        Me.WallSideLabel.TabIndex = 301
        Me.WallSideLabel.Text = "by"
        Me.WallSideLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'WallSideModeCombo
        '
        Me.WallSideModeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.WallSideModeCombo.FormattingEnabled = True
        Me.WallSideModeCombo.Items.AddRange(New Object() {"Base Pile Design on Computed Shear, Moment and Axial Load", "Base 'B' Pile Design on ASCE 1.4D (Max Compression)", "Base 'B' Pile Design on ASCE 0.6D (Max Tension)"})
        Me.WallSideModeCombo.Location = New System.Drawing.Point(1096, 5)
        Me.WallSideModeCombo.Name = "eyh"
        Me.WallSideModeCombo.Size = New System.Drawing.Size(319, 67)
        Me.WallSideModeCombo.TabIndex = 1
        '
        'CalcModeLabel
        '
        Me.CalcModeLabel.Font = New System.Drawing.Font("Swis721 Cn BT", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CalcModeLabel.Location = New System.Drawing.Point(21, 2)
        Me.CalcModeLabel.Name = "eyi"
        Me.CalcModeLabel.Size = New System.Drawing.Size(310, 68)
        Me.CalcModeLabel.TabIndex = 1
        Me.CalcModeLabel.Text = "Calculation  Mode :"
        Me.CalcModeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CalcModeCombo
        '
        Me.CalcModeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CalcModeCombo.FormattingEnabled = True
        Me.CalcModeCombo.Items.AddRange(New Object() {"Step-by-Step Flood Force Analysis (Scaled Section)", "Ultimate Load Based on Flood Demands", "Flood Demands"})
        Me.CalcModeCombo.Location = New System.Drawing.Point(309, 3)
        Me.CalcModeCombo.Name = "eyj"
        Me.CalcModeCombo.Size = New System.Drawing.Size(386, 67)
        Me.CalcModeCombo.TabIndex = 0
        '
        'MainOptionsGroup
        '
        Me.MainOptionsGroup.Controls.Add(Me.DebrisGroup)
        Me.MainOptionsGroup.Controls.Add(Me.LocationTypeGroup)
        Me.MainOptionsGroup.Controls.Add(Me.OptionsPanel)
        Me.MainOptionsGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainOptionsGroup.Enabled = False
        Me.MainOptionsGroup.Location = New System.Drawing.Point(0, 77)
        Me.MainOptionsGroup.Name = "eyk"
        Me.MainOptionsGroup.Size = New System.Drawing.Size(3826, 883)
        Me.MainOptionsGroup.TabIndex = 874
        Me.MainOptionsGroup.TabStop = False
        Me.MainOptionsGroup.Text = "CALCULATE"
        '
        'CmriOptionsGroup
        '
        Me.CmriOptionsGroup.Controls.Add(Me.CmriDetailPanel)
        Me.CmriOptionsGroup.Controls.Add(Me.WaterElModeLabel)
        Me.CmriOptionsGroup.Controls.Add(Me.WaterElModeCombo)
        Me.CmriOptionsGroup.Controls.Add(Me.CmriPanel)
        Me.CmriOptionsGroup.Controls.Add(Me.CmriModeLabel)
        Me.CmriOptionsGroup.Controls.Add(Me.CmriModeCombo)
        Me.CmriOptionsGroup.Controls.Add(Me.RiskCategoryLabel)
        Me.CmriOptionsGroup.Controls.Add(Me.RiskCategoryCombo)
        Me.CmriOptionsGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CmriOptionsGroup.Location = New System.Drawing.Point(0, 447)
        Me.CmriOptionsGroup.Name = "eyx"
        Me.CmriOptionsGroup.Size = New System.Drawing.Size(1693, 2097)
        Me.CmriOptionsGroup.TabIndex = 0
        Me.CmriOptionsGroup.TabStop = False
        Me.CmriOptionsGroup.Text = "Change settings :"
        Me.CmriOptionsGroup.Visible = False
        '
        'CmriDetailPanel
        '
        Me.CmriDetailPanel.Controls.Add(Me.CmriFirstLabel)
        Me.CmriDetailPanel.Controls.Add(Me.CmriHeadingLabel)
        Me.CmriDetailPanel.Controls.Add(Me.DslrTextBox)
        Me.CmriDetailPanel.Controls.Add(Me.CmriSecondLabel)
        Me.CmriDetailPanel.Controls.Add(Me.SwelHeadingLabel)
        Me.CmriDetailPanel.Controls.Add(Me.Swel100TextBox)
        Me.CmriDetailPanel.Controls.Add(Me.SwelLabel)
        Me.CmriDetailPanel.Controls.Add(Me.ZdatumHeadingLabel)
        Me.CmriDetailPanel.Controls.Add(Me.ZdatumTextBox)
        Me.CmriDetailPanel.Location = New System.Drawing.Point(7, 363)
        Me.CmriDetailPanel.Name = "fbd"
        Me.CmriDetailPanel.Size = New System.Drawing.Size(357, 362)
        Me.CmriDetailPanel.TabIndex = 295
        Me.CmriDetailPanel.Visible = False
        '
        'CmriFirstLabel
        '
        Me.CmriFirstLabel.AutoSize = True
        Me.CmriFirstLabel.Location = New System.Drawing.Point(387, 288)
        Me.CmriFirstLabel.Name = "ezc"
        Me.CmriFirstLabel.Size = New System.Drawing.Size(257, 24)
        Me.CmriFirstLabel.TabIndex = 291
        Me.CmriFirstLabel.Text = "ft"
        '
        'CmriHeadingLabel
        '
        Me.CmriHeadingLabel.Font = New System.Drawing.Font("Swis721 Cn BT", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmriHeadingLabel.Location = New System.Drawing.Point(23, 294)
        Me.CmriHeadingLabel.Name = "ezd"
        Me.CmriHeadingLabel.Size = New System.Drawing.Size(30, 42)
        Me.CmriHeadingLabel.TabIndex = 286
        Me.CmriHeadingLabel.Text = "DL ="
        Me.CmriHeadingLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DslrTextBox
        '
        Me.DslrTextBox.Location = New System.Drawing.Point(302, 294)
        Me.DslrTextBox.Name = "eze"
        Me.DslrTextBox.Size = New System.Drawing.Size(843, 42)
        Me.DslrTextBox.TabIndex = 288
        '
        'CmriSecondLabel
        '
        Me.CmriSecondLabel.AutoSize = True
        Me.CmriSecondLabel.Location = New System.Drawing.Point(387, 81)
        Me.CmriSecondLabel.Name = "ezf"
        Me.CmriSecondLabel.Size = New System.Drawing.Size(257, 24)
        Me.CmriSecondLabel.TabIndex = 342
        Me.CmriSecondLabel.Text = "ft"
        '
        'SwelHeadingLabel
        '
        Me.SwelHeadingLabel.Font = New System.Drawing.Font("Swis721 Cn BT", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SwelHeadingLabel.Location = New System.Drawing.Point(0, 78)
        Me.SwelHeadingLabel.Name = "ezg"
        Me.SwelHeadingLabel.Size = New System.Drawing.Size(378, 42)
        Me.SwelHeadingLabel.TabIndex = 290
        Me.SwelHeadingLabel.Text = "CMRI Factor (Impact Mitigation Factor)"
        Me.SwelHeadingLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Swel100TextBox
        '
        Me.Swel100TextBox.Location = New System.Drawing.Point(302, 78)
        Me.Swel100TextBox.Name = "ezh"
        Me.Swel100TextBox.Size = New System.Drawing.Size(843, 42)
        Me.Swel100TextBox.TabIndex = 294
        '
        'SwelLabel
        '
        Me.SwelLabel.AutoSize = True
        Me.SwelLabel.Location = New System.Drawing.Point(387, 21)
        Me.SwelLabel.Name = "ezi"
        Me.SwelLabel.Size = New System.Drawing.Size(257, 24)
        Me.SwelLabel.TabIndex = 301
        Me.SwelLabel.Text = "ft"
        '
        'ZdatumHeadingLabel
        '
        Me.ZdatumHeadingLabel.Font = New System.Drawing.Font("Swis721 Cn BT", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ZdatumHeadingLabel.Location = New System.Drawing.Point(20, 7)
        Me.ZdatumHeadingLabel.Name = "ezj"
        Me.ZdatumHeadingLabel.Size = New System.Drawing.Size(307, 42)
        Me.ZdatumHeadingLabel.TabIndex = 304
        Me.ZdatumHeadingLabel.Text = "SWEL 100-Year Stillwater Elevation ="
        Me.ZdatumHeadingLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ZdatumTextBox
        '
        Me.ZdatumTextBox.Location = New System.Drawing.Point(302, 7)
        Me.ZdatumTextBox.Name = "ezk"
        Me.ZdatumTextBox.Size = New System.Drawing.Size(843, 42)
        Me.ZdatumTextBox.TabIndex = 306
        '
        'WaterElModeLabel
        '
        Me.WaterElModeLabel.Font = New System.Drawing.Font("Swis721 Cn BT", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WaterElModeLabel.Location = New System.Drawing.Point(2623, 262)
        Me.WaterElModeLabel.Name = "fbe"
        Me.WaterElModeLabel.Size = New System.Drawing.Size(29, 42)
        Me.WaterElModeLabel.TabIndex = 312
        Me.WaterElModeLabel.Text = "ft"
        Me.WaterElModeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'WaterElModeCombo
        '
        Me.WaterElModeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.WaterElModeCombo.FormattingEnabled = True
        Me.WaterElModeCombo.Items.AddRange(New Object() {"BFE+2ft Data used.", "BFE+1ft + 20-yr hoverGWT to apply (avg Daily River Flow Diff / 500)", "BFE + 20-Year River Flow Elevation", "BFE + 100-Year River Flow Elevation "})
        Me.WaterElModeCombo.Location = New System.Drawing.Point(29, 174)
        Me.WaterElModeCombo.Name = "fbf"
        Me.WaterElModeCombo.Size = New System.Drawing.Size(469, 67)
        Me.WaterElModeCombo.TabIndex = 332
        '
        'CmriPanel
        '
        Me.CmriPanel.Controls.Add(Me.CmriPanelLabel)
        Me.CmriPanel.Controls.Add(Me.CmriTextBox)
        Me.CmriPanel.Location = New System.Drawing.Point(4, 441)
        Me.CmriPanel.Name = "ezl"
        Me.CmriPanel.Size = New System.Drawing.Size(2159, 69)
        Me.CmriPanel.TabIndex = 292
        Me.CmriPanel.Visible = False
        '
        'CmriPanelLabel
        '
        Me.CmriPanelLabel.Font = New System.Drawing.Font("Swis721 Cn BT", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmriPanelLabel.Location = New System.Drawing.Point(20, 1)
        Me.CmriPanelLabel.Name = "ezm"
        Me.CmriPanelLabel.Size = New System.Drawing.Size(392, 42)
        Me.CmriPanelLabel.TabIndex = 304
        Me.CmriPanelLabel.Text = "Custom CMRI (Impact Mitigation):"
        Me.CmriPanelLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CmriTextBox
        '
        Me.CmriTextBox.Location = New System.Drawing.Point(352, 3)
        Me.CmriTextBox.Name = "ezn"
        Me.CmriTextBox.Size = New System.Drawing.Size(843, 42)
        Me.CmriTextBox.TabIndex = 306
        '
        'CmriModeLabel
        '
        Me.CmriModeLabel.Font = New System.Drawing.Font("Swis721 Cn BT", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmriModeLabel.Location = New System.Drawing.Point(2623, 1520)
        Me.CmriModeLabel.Name = "ezo"
        Me.CmriModeLabel.Size = New System.Drawing.Size(29, 42)
        Me.CmriModeLabel.TabIndex = 321
        Me.CmriModeLabel.Text = "%"
        Me.CmriModeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CmriModeCombo
        '
        Me.CmriModeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmriModeCombo.FormattingEnabled = True
        Me.CmriModeCombo.Items.AddRange(New Object() {"Custom CMRI (Impact Mitigation)", "Calculated Debris Deflected Depth"})
        Me.CmriModeCombo.Location = New System.Drawing.Point(29, 445)
        Me.CmriModeCombo.Name = "ezp"
        Me.CmriModeCombo.Size = New System.Drawing.Size(469, 67)
        Me.CmriModeCombo.TabIndex = 334
        '
        'RiskCategoryLabel
        '
        Me.RiskCategoryLabel.Font = New System.Drawing.Font("Swis721 Cn BT", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RiskCategoryLabel.Location = New System.Drawing.Point(2623, 42)
        Me.RiskCategoryLabel.Name = "eza"
        Me.RiskCategoryLabel.Size = New System.Drawing.Size(29, 42)
        Me.RiskCategoryLabel.TabIndex = 390
        Me.RiskCategoryLabel.Text = "%"
        Me.RiskCategoryLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RiskCategoryCombo
        '
        Me.RiskCategoryCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RiskCategoryCombo.FormattingEnabled = True
        Me.RiskCategoryCombo.Items.AddRange(New Object() {"Return Event Category 1 (Design/Operating Basis Earthquake)", "Return Event Category 2 (Design Eq below Operating Basis Eq)", "Return Event Category 3 (Max. Considered Eq)", "Return Event Category 4 (Residual Risk Earthquake)"})
        Me.RiskCategoryCombo.Location = New System.Drawing.Point(29, 66)
        Me.RiskCategoryCombo.Name = "ezb"
        Me.RiskCategoryCombo.Size = New System.Drawing.Size(469, 67)
        Me.RiskCategoryCombo.TabIndex = 293
        '
        'LocationTypeGroup
        '
        Me.LocationTypeGroup.Controls.Add(Me.LocationTypeCombo)
        Me.LocationTypeGroup.Controls.Add(Me.LocationTypeLabel)
        Me.LocationTypeGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.LocationTypeGroup.Location = New System.Drawing.Point(3141, 27)
        Me.LocationTypeGroup.Name = "fbc"
        Me.LocationTypeGroup.Size = New System.Drawing.Size(414, 306)
        Me.LocationTypeGroup.TabIndex = 3
        Me.LocationTypeGroup.TabStop = False
        Me.LocationTypeGroup.Text = "Select Problem Type:"
        '
        'LocationTypeCombo
        '
        Me.LocationTypeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LocationTypeCombo.FormattingEnabled = True
        Me.LocationTypeCombo.Items.AddRange(New Object() {"No Scour Protection Location", "Bridge Scour Protection Location", "Levee Scour Protection Location", "Lock and Dam Scour Protection Location"})
        Me.LocationTypeCombo.Location = New System.Drawing.Point(29, 27)
        Me.LocationTypeCombo.Name = "eyz"
        Me.LocationTypeCombo.Size = New System.Drawing.Size(41, 67)
        Me.LocationTypeCombo.TabIndex = 298
        '
        'LocationTypeLabel
        '
        Me.LocationTypeLabel.Font = New System.Drawing.Font("Swis721 Cn BT", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LocationTypeLabel.Location = New System.Drawing.Point(72, 28)
        Me.LocationTypeLabel.Name = "eyy"
        Me.LocationTypeLabel.Size = New System.Drawing.Size(1083, 42)
        Me.LocationTypeLabel.TabIndex = 296
        Me.LocationTypeLabel.Text = "Pile Color Risk Category:"
        Me.LocationTypeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'OptionsPanel
        '
        Me.OptionsPanel.Controls.Add(Me.CmriOptionsGroup)
        Me.OptionsPanel.Controls.Add(Me.VelocityOptionsGroup)
        Me.OptionsPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.OptionsPanel.Location = New System.Drawing.Point(3, 27)
        Me.OptionsPanel.Name = "ezq"
        Me.OptionsPanel.Size = New System.Drawing.Size(1693, 2224)
        Me.OptionsPanel.TabIndex = 2
        '
        'DebrisGroup
        '
        Me.DebrisGroup.Controls.Add(Me.DebrisPanel)
        Me.DebrisGroup.Controls.Add(Me.DebrisImpactPanel)
        Me.DebrisGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DebrisGroup.Location = New System.Drawing.Point(3141, 332)
        Me.DebrisGroup.Name = "ezr"
        Me.DebrisGroup.Size = New System.Drawing.Size(414, 1572)
        Me.DebrisGroup.TabIndex = 0
        Me.DebrisGroup.TabStop = False
        Me.DebrisGroup.Text = "COLUMN A"
        '
        'DebrisPanel
        '
        Me.DebrisPanel.Controls.Add(Me.DebrisDistributionPanel)
        Me.DebrisPanel.Controls.Add(Me.DebrisImpactDistributionPanel)
        Me.DebrisPanel.Controls.Add(Me.DebrisDamningHeightPanel)
        Me.DebrisPanel.Controls.Add(Me.DebrisDamningPanel)
        Me.DebrisPanel.Controls.Add(Me.DebrisDimensionPanel)
        Me.DebrisPanel.Controls.Add(Me.HoverGwtPanel)
        Me.DebrisPanel.Controls.Add(Me.DebrisImpactDetailPanel)
        Me.DebrisPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DebrisPanel.Location = New System.Drawing.Point(3, 259)
        Me.DebrisPanel.Name = "fag"
        Me.DebrisPanel.Size = New System.Drawing.Size(361, 3829)
        Me.DebrisPanel.TabIndex = 19
        Me.DebrisPanel.Visible = False
        '
        'DebrisDamningHeightPanel
        '
        Me.DebrisDamningHeightPanel.Controls.Add(Me.DebrisHeightPanel)
        Me.DebrisDamningHeightPanel.Controls.Add(Me.DebrisDamningHeightModePanel)
        Me.DebrisDamningHeightPanel.Controls.Add(Me.DebrisDamningClosurePanel)
        Me.DebrisDamningHeightPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DebrisDamningHeightPanel.Location = New System.Drawing.Point(0, 1083)
        Me.DebrisDamningHeightPanel.Name = "fau"
        Me.DebrisDamningHeightPanel.Size = New System.Drawing.Size(361, 363)
        Me.DebrisDamningHeightPanel.TabIndex = 23
        Me.DebrisDamningHeightPanel.Visible = False
        '
        'DebrisHeightPanel
        '
        Me.DebrisHeightPanel.Controls.Add(Me.DebrisHeightAutoCaption)
        Me.DebrisHeightPanel.Controls.Add(Me.DebrisHeightCaption)
        Me.DebrisHeightPanel.Controls.Add(Me.DebrisHeightUserTextBox)
        Me.DebrisHeightPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DebrisHeightPanel.Location = New System.Drawing.Point(0, 263)
        Me.DebrisHeightPanel.Name = "fav"
        Me.DebrisHeightPanel.Size = New System.Drawing.Size(361, 69)
        Me.DebrisHeightPanel.TabIndex = 24
        Me.DebrisHeightPanel.Visible = False
        '
        'DebrisHeightAutoCaption
        '
        Me.DebrisHeightAutoCaption.AutoSize = True
        Me.DebrisHeightAutoCaption.Location = New System.Drawing.Point(443, 5)
        Me.DebrisHeightAutoCaption.Name = "faw"
        Me.DebrisHeightAutoCaption.Size = New System.Drawing.Size(257, 24)
        Me.DebrisHeightAutoCaption.TabIndex = 301
        Me.DebrisHeightAutoCaption.Text = "ft"
        '
        'DebrisHeightCaption
        '
        Me.DebrisHeightCaption.Font = New System.Drawing.Font("Swis721 Cn BT", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DebrisHeightCaption.Location = New System.Drawing.Point(20, 1)
        Me.DebrisHeightCaption.Name = "fax"
        Me.DebrisHeightCaption.Size = New System.Drawing.Size(392, 42)
        Me.DebrisHeightCaption.TabIndex = 304
        Me.DebrisHeightCaption.Text = "Specify Debris Depth:"
        Me.DebrisHeightCaption.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DebrisHeightUserTextBox
        '
        Me.DebrisHeightUserTextBox.Location = New System.Drawing.Point(352, 2)
        Me.DebrisHeightUserTextBox.Name = "fay"
        Me.DebrisHeightUserTextBox.Size = New System.Drawing.Size(843, 42)
        Me.DebrisHeightUserTextBox.TabIndex = 306
        '
        'DebrisDamningHeightModePanel
        '
        Me.DebrisDamningHeightModePanel.Controls.Add(Me.DebrisDamningHeightLabel)
        Me.DebrisDamningHeightModePanel.Controls.Add(Me.DebrisDamningHeightModeCombo)
        Me.DebrisDamningHeightModePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DebrisDamningHeightModePanel.Location = New System.Drawing.Point(0, 69)
        Me.DebrisDamningHeightModePanel.Name = "faz"
        Me.DebrisDamningHeightModePanel.Size = New System.Drawing.Size(361, 74)
        Me.DebrisDamningHeightModePanel.TabIndex = 23
        '
        'DebrisDamningHeightLabel
        '
        Me.DebrisDamningHeightLabel.Font = New System.Drawing.Font("Swis721 Cn BT", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DebrisDamningHeightLabel.Location = New System.Drawing.Point(4, 4)
        Me.DebrisDamningHeightLabel.Name = "fba"
        Me.DebrisDamningHeightLabel.Size = New System.Drawing.Size(894, 28)
        Me.DebrisDamningHeightLabel.TabIndex = 3
        Me.DebrisDamningHeightLabel.Text = "Debris Damning Height:"
        Me.DebrisDamningHeightLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DebrisDamningHeightModeCombo
        '
        Me.DebrisDamningHeightModeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DebrisDamningHeightModeCombo.FormattingEnabled = True
        Me.DebrisDamningHeightModeCombo.Items.AddRange(New Object() {"Specify Debris Depth     ", "Calculate Debris Depth From Nominal Opening     "})
        Me.DebrisDamningHeightModeCombo.Location = New System.Drawing.Point(352, 2)
        Me.DebrisDamningHeightModeCombo.Name = "fbb"
        Me.DebrisDamningHeightModeCombo.Size = New System.Drawing.Size(41, 67)
        Me.DebrisDamningHeightModeCombo.TabIndex = 2
        '
        'DebrisDamningClosurePanel
        '
        Me.DebrisDamningClosurePanel.Controls.Add(Me.DebrisDamningClosureLabel)
        Me.DebrisDamningClosurePanel.Controls.Add(Me.CcxUserTextBox)
        Me.DebrisDamningClosurePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DebrisDamningClosurePanel.Location = New System.Drawing.Point(0, 0)
        Me.DebrisDamningClosurePanel.Name = "far"
        Me.DebrisDamningClosurePanel.Size = New System.Drawing.Size(361, 69)
        Me.DebrisDamningClosurePanel.TabIndex = 22
        Me.DebrisDamningClosurePanel.Visible = False
        '
        'DebrisDamningClosureLabel
        '
        Me.DebrisDamningClosureLabel.Font = New System.Drawing.Font("Swis721 Cn BT", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DebrisDamningClosureLabel.Location = New System.Drawing.Point(20, 1)
        Me.DebrisDamningClosureLabel.Name = "fas"
        Me.DebrisDamningClosureLabel.Size = New System.Drawing.Size(392, 42)
        Me.DebrisDamningClosureLabel.TabIndex = 304
        Me.DebrisDamningClosureLabel.Text = "Stillwater Elevation (SWEL)"
        Me.DebrisDamningClosureLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CcxUserTextBox
        '
        Me.CcxUserTextBox.Location = New System.Drawing.Point(352, 2)
        Me.CcxUserTextBox.Name = "fat"
        Me.CcxUserTextBox.Size = New System.Drawing.Size(843, 42)
        Me.CcxUserTextBox.TabIndex = 306
        '
        'DebrisDamningPanel
        '
        Me.DebrisDamningPanel.Controls.Add(Me.DebrisDamningLabel)
        Me.DebrisDamningPanel.Controls.Add(Me.DebrisDamningClosureCombo)
        Me.DebrisDamningPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DebrisDamningPanel.Location = New System.Drawing.Point(0, 310)
        Me.DebrisDamningPanel.Name = "fao"
        Me.DebrisDamningPanel.Size = New System.Drawing.Size(361, 74)
        Me.DebrisDamningPanel.TabIndex = 21
        '
        'DebrisDamningLabel
        '
        Me.DebrisDamningLabel.Font = New System.Drawing.Font("Swis721 Cn BT", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DebrisDamningLabel.Location = New System.Drawing.Point(4, 4)
        Me.DebrisDamningLabel.Name = "fap"
        Me.DebrisDamningLabel.Size = New System.Drawing.Size(894, 28)
        Me.DebrisDamningLabel.TabIndex = 3
        Me.DebrisDamningLabel.Text = "Debris Damning Closure: "
        Me.DebrisDamningLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DebrisDamningClosureCombo
        '
        Me.DebrisDamningClosureCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DebrisDamningClosureCombo.FormattingEnabled = True
        Me.DebrisDamningClosureCombo.Items.AddRange(New Object() {"Percent Closure of Pier Face     ", "Percent Closure of Opening     ", "Use Selected ASCE Tributary Area for Member"})
        Me.DebrisDamningClosureCombo.Location = New System.Drawing.Point(352, 2)
        Me.DebrisDamningClosureCombo.Name = "faq"
        Me.DebrisDamningClosureCombo.Size = New System.Drawing.Size(41, 67)
        Me.DebrisDamningClosureCombo.TabIndex = 2
        '
        'DebrisDimensionPanel
        '
        Me.DebrisDimensionPanel.Controls.Add(Me.DebrisDimensionAutoLabel)
        Me.DebrisDimensionPanel.Controls.Add(Me.DebrisWidthLabel)
        Me.DebrisDimensionPanel.Controls.Add(Me.KeDebrisTextBox)
        Me.DebrisDimensionPanel.Controls.Add(Me.DebrisHeightAutoLabel)
        Me.DebrisDimensionPanel.Controls.Add(Me.DebrisHeightLabel)
        Me.DebrisDimensionPanel.Controls.Add(Me.WdebrisTextBox)
        Me.DebrisDimensionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DebrisDimensionPanel.Location = New System.Drawing.Point(0, 263)
        Me.DebrisDimensionPanel.Name = "fah"
        Me.DebrisDimensionPanel.Size = New System.Drawing.Size(361, 263)
        Me.DebrisDimensionPanel.TabIndex = 20
        Me.DebrisDimensionPanel.Visible = False
        '
        'DebrisDimensionAutoLabel
        '
        Me.DebrisDimensionAutoLabel.AutoSize = True
        Me.DebrisDimensionAutoLabel.Location = New System.Drawing.Point(1536, 74)
        Me.DebrisDimensionAutoLabel.Name = "fai"
        Me.DebrisDimensionAutoLabel.Size = New System.Drawing.Size(257, 24)
        Me.DebrisDimensionAutoLabel.TabIndex = 298
        Me.DebrisDimensionAutoLabel.Text = "ft"
        '
        'DebrisWidthLabel
        '
        Me.DebrisWidthLabel.Font = New System.Drawing.Font("Swis721 Cn BT", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DebrisWidthLabel.Location = New System.Drawing.Point(21, 70)
        Me.DebrisWidthLabel.Name = "faj"
        Me.DebrisWidthLabel.Size = New System.Drawing.Size(392, 42)
        Me.DebrisWidthLabel.TabIndex = 390
        Me.DebrisWidthLabel.Text = "%"
        Me.DebrisWidthLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'KeDebrisTextBox
        '
        Me.KeDebrisTextBox.Location = New System.Drawing.Point(352, 71)
        Me.KeDebrisTextBox.Name = "fak"
        Me.KeDebrisTextBox.Size = New System.Drawing.Size(843, 42)
        Me.KeDebrisTextBox.TabIndex = 293
        '
        'DebrisHeightAutoLabel
        '
        Me.DebrisHeightAutoLabel.AutoSize = True
        Me.DebrisHeightAutoLabel.Location = New System.Drawing.Point(443, 5)
        Me.DebrisHeightAutoLabel.Name = "fal"
        Me.DebrisHeightAutoLabel.Size = New System.Drawing.Size(257, 24)
        Me.DebrisHeightAutoLabel.TabIndex = 301
        Me.DebrisHeightAutoLabel.Text = "ft"
        '
        'DebrisHeightLabel
        '
        Me.DebrisHeightLabel.Font = New System.Drawing.Font("Swis721 Cn BT", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DebrisHeightLabel.Location = New System.Drawing.Point(20, 1)
        Me.DebrisHeightLabel.Name = "fam"
        Me.DebrisHeightLabel.Size = New System.Drawing.Size(392, 42)
        Me.DebrisHeightLabel.TabIndex = 304
        Me.DebrisHeightLabel.Text = "Debris Width:"
        Me.DebrisHeightLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'WdebrisTextBox
        '
        Me.WdebrisTextBox.Location = New System.Drawing.Point(352, 2)
        Me.WdebrisTextBox.Name = "fan"
        Me.WdebrisTextBox.Size = New System.Drawing.Size(843, 42)
        Me.WdebrisTextBox.TabIndex = 306
        '
        'HoverGwtPanel
        '
        Me.HoverGwtPanel.Controls.Add(Me.HoverGwtAutoLabel)
        Me.HoverGwtPanel.Controls.Add(Me.HoverGwtLabel)
        Me.HoverGwtPanel.Controls.Add(Me.HoverGwtTextBox)
        Me.HoverGwtPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.HoverGwtPanel.Location = New System.Drawing.Point(0, 74)
        Me.HoverGwtPanel.Name = "fac"
        Me.HoverGwtPanel.Size = New System.Drawing.Size(361, 69)
        Me.HoverGwtPanel.TabIndex = 19
        '
        'HoverGwtAutoLabel
        '
        Me.HoverGwtAutoLabel.AutoSize = True
        Me.HoverGwtAutoLabel.Location = New System.Drawing.Point(443, 5)
        Me.HoverGwtAutoLabel.Name = "fad"
        Me.HoverGwtAutoLabel.Size = New System.Drawing.Size(257, 24)
        Me.HoverGwtAutoLabel.TabIndex = 301
        Me.HoverGwtAutoLabel.Text = "ft"
        '
        'HoverGwtLabel
        '
        Me.HoverGwtLabel.Font = New System.Drawing.Font("Swis721 Cn BT", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HoverGwtLabel.Location = New System.Drawing.Point(20, 1)
        Me.HoverGwtLabel.Name = "fae"
        Me.HoverGwtLabel.Size = New System.Drawing.Size(392, 42)
        Me.HoverGwtLabel.TabIndex = 304
        Me.HoverGwtLabel.Text = "Debris Depth:"
        Me.HoverGwtLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'HoverGwtTextBox
        '
        Me.HoverGwtTextBox.Location = New System.Drawing.Point(352, 2)
        Me.HoverGwtTextBox.Name = "faf"
        Me.HoverGwtTextBox.Size = New System.Drawing.Size(843, 42)
        Me.HoverGwtTextBox.TabIndex = 306
        '
        'DebrisImpactDetailPanel
        '
        Me.DebrisImpactDetailPanel.Controls.Add(Me.DebrisImpactDetailLabel)
        Me.DebrisImpactDetailPanel.Controls.Add(Me.DebrisAsceTypeCombo)
        Me.DebrisImpactDetailPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DebrisImpactDetailPanel.Location = New System.Drawing.Point(0, 0)
        Me.DebrisImpactDetailPanel.Name = "fbh"
        Me.DebrisImpactDetailPanel.Size = New System.Drawing.Size(361, 74)
        Me.DebrisImpactDetailPanel.TabIndex = 24
        Me.DebrisImpactDetailPanel.Visible = False
        '
        'DebrisImpactDetailLabel
        '
        Me.DebrisImpactDetailLabel.Font = New System.Drawing.Font("Swis721 Cn BT", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DebrisImpactDetailLabel.Location = New System.Drawing.Point(4, 4)
        Me.DebrisImpactDetailLabel.Name = "fbi"
        Me.DebrisImpactDetailLabel.Size = New System.Drawing.Size(894, 28)
        Me.DebrisImpactDetailLabel.TabIndex = 3
        Me.DebrisImpactDetailLabel.Text = "ASCE Debris Type"
        Me.DebrisImpactDetailLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DebrisAsceTypeCombo
        '
        Me.DebrisAsceTypeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DebrisAsceTypeCombo.FormattingEnabled = True
        Me.DebrisAsceTypeCombo.Items.AddRange(New Object() {"Piers with less than 5 widely spaced piles", "Closely spaced piles plus floating ice", "Piers with greater than 4 closely spaced piles", "Piers with floating ice with vertical or curved (ogive) leading edge", "Large structures or clustered small structures behind the bridge", "Solid wall of woody debris with trash", "Woody debris, ice and trash lodged between bridges"})
        Me.DebrisAsceTypeCombo.Location = New System.Drawing.Point(352, 2)
        Me.DebrisAsceTypeCombo.Name = "fbj"
        Me.DebrisAsceTypeCombo.Size = New System.Drawing.Size(41, 67)
        Me.DebrisAsceTypeCombo.TabIndex = 2
        '
        'DebrisImpactPanel
        '
        Me.DebrisImpactPanel.Controls.Add(Me.DebrisImpactLabel)
        Me.DebrisImpactPanel.Controls.Add(Me.DebrisImpactModeCombo)
        Me.DebrisImpactPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DebrisImpactPanel.Location = New System.Drawing.Point(3, 27)
        Me.DebrisImpactPanel.Name = "ezz"
        Me.DebrisImpactPanel.Size = New System.Drawing.Size(361, 74)
        Me.DebrisImpactPanel.TabIndex = 7
        '
        'DebrisImpactLabel
        '
        Me.DebrisImpactLabel.Font = New System.Drawing.Font("Swis721 Cn BT", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DebrisImpactLabel.Location = New System.Drawing.Point(4, 4)
        Me.DebrisImpactLabel.Name = "faa"
        Me.DebrisImpactLabel.Size = New System.Drawing.Size(894, 28)
        Me.DebrisImpactLabel.TabIndex = 3
        Me.DebrisImpactLabel.Text = "Debris Impact Mode:"
        Me.DebrisImpactLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DebrisImpactModeCombo
        '
        Me.DebrisImpactModeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DebrisImpactModeCombo.FormattingEnabled = True
        Me.DebrisImpactModeCombo.Items.AddRange(New Object() {"Estimate Debris Deflected Depth     ", "Custom CMRI (Impact Mitigation)     ", "ASCE 7-22 Guidlines     ", "Use Selected ASCE Tributary Area for Member"})
        Me.DebrisImpactModeCombo.Location = New System.Drawing.Point(352, 2)
        Me.DebrisImpactModeCombo.Name = "fab"
        Me.DebrisImpactModeCombo.Size = New System.Drawing.Size(41, 67)
        Me.DebrisImpactModeCombo.TabIndex = 2
        '
        'VelocityOptionsGroup
        '
        Me.VelocityOptionsGroup.Controls.Add(Me.DragCoefficientPanel)
        Me.VelocityOptionsGroup.Controls.Add(Me.DragPanel)
        Me.VelocityOptionsGroup.Controls.Add(Me.VbasePercentPanel)
        Me.VelocityOptionsGroup.Controls.Add(Me.VelocityDistributionPanel)
        Me.VelocityOptionsGroup.Controls.Add(Me.UserVelocityPanel)
        Me.VelocityOptionsGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.VelocityOptionsGroup.Location = New System.Drawing.Point(0, 0)
        Me.VelocityOptionsGroup.Name = "eyl"
        Me.VelocityOptionsGroup.Size = New System.Drawing.Size(1693, 447)
        Me.VelocityOptionsGroup.TabIndex = 1
        Me.VelocityOptionsGroup.TabStop = False
        Me.VelocityOptionsGroup.Text = "COLUMN B"
        '
        'DragCoefficientPanel
        '
        Me.DragCoefficientPanel.Controls.Add(Me.CdUnitLabel)
        Me.DragCoefficientPanel.Controls.Add(Me.CdLabel)
        Me.DragCoefficientPanel.Controls.Add(Me.CdTextBox)
        Me.DragCoefficientPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DragCoefficientPanel.Location = New System.Drawing.Point(3, 377)
        Me.DragCoefficientPanel.Name = "ezv"
        Me.DragCoefficientPanel.Size = New System.Drawing.Size(883, 69)
        Me.DragCoefficientPanel.TabIndex = 20
        Me.DragCoefficientPanel.Visible = False
        '
        'CdUnitLabel
        '
        Me.CdUnitLabel.AutoSize = True
        Me.CdUnitLabel.Location = New System.Drawing.Point(443, 5)
        Me.CdUnitLabel.Name = "ezy"
        Me.CdUnitLabel.Size = New System.Drawing.Size(312, 24)
        Me.CdUnitLabel.TabIndex = 293
        Me.CdUnitLabel.Text = "   deg"
        '
        'CdLabel
        '
        Me.CdLabel.Font = New System.Drawing.Font("Swis721 Cn BT", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CdLabel.Location = New System.Drawing.Point(20, 2)
        Me.CdLabel.Name = "ezw"
        Me.CdLabel.Size = New System.Drawing.Size(392, 42)
        Me.CdLabel.TabIndex = 304
        Me.CdLabel.Text = "Trapezoidal Debris Angle:"
        Me.CdLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CdTextBox
        '
        Me.CdTextBox.Location = New System.Drawing.Point(352, 3)
        Me.CdTextBox.Name = "ezx"
        Me.CdTextBox.Size = New System.Drawing.Size(843, 42)
        Me.CdTextBox.TabIndex = 306
        '
        'DragPanel
        '
        Me.DragPanel.Controls.Add(Me.DragCoefficientLabel)
        Me.DragPanel.Controls.Add(Me.DragCoefficientModeCombo)
        Me.DragPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DragPanel.Location = New System.Drawing.Point(3, 1087)
        Me.DragPanel.Name = "ezs"
        Me.DragPanel.Size = New System.Drawing.Size(883, 76)
        Me.DragPanel.TabIndex = 19
        '
        'DragCoefficientLabel
        '
        Me.DragCoefficientLabel.Font = New System.Drawing.Font("Swis721 Cn BT", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DragCoefficientLabel.Location = New System.Drawing.Point(4, 7)
        Me.DragCoefficientLabel.Name = "ezt"
        Me.DragCoefficientLabel.Size = New System.Drawing.Size(894, 28)
        Me.DragCoefficientLabel.TabIndex = 3
        Me.DragCoefficientLabel.Text = "Drag Coefficient - Rectangle/Trapezoid Shape - Cd:"
        Me.DragCoefficientLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DragCoefficientModeCombo
        '
        Me.DragCoefficientModeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DragCoefficientModeCombo.FormattingEnabled = True
        Me.DragCoefficientModeCombo.Items.AddRange(New Object() {"Custom Drag Coefficient     ", "ASCE Guidelines 7-22 Drag Coefficient     ", ""})
        Me.DragCoefficientModeCombo.Location = New System.Drawing.Point(352, 5)
        Me.DragCoefficientModeCombo.Name = "ezu"
        Me.DragCoefficientModeCombo.Size = New System.Drawing.Size(41, 67)
        Me.DragCoefficientModeCombo.TabIndex = 2
        '
        'VbasePercentPanel
        '
        Me.VbasePercentPanel.Controls.Add(Me.VbasePercentCaption)
        Me.VbasePercentPanel.Controls.Add(Me.VbasePercentLabel)
        Me.VbasePercentPanel.Controls.Add(Me.VbasePercentTextBox)
        Me.VbasePercentPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.VbasePercentPanel.Location = New System.Drawing.Point(3, 312)
        Me.VbasePercentPanel.Name = "eyt"
        Me.VbasePercentPanel.Size = New System.Drawing.Size(883, 72)
        Me.VbasePercentPanel.TabIndex = 7
        Me.VbasePercentPanel.Visible = False
        '
        'VbasePercentCaption
        '
        Me.VbasePercentCaption.AutoSize = True
        Me.VbasePercentCaption.Location = New System.Drawing.Point(443, 5)
        Me.VbasePercentCaption.Name = "eyu"
        Me.VbasePercentCaption.Size = New System.Drawing.Size(259, 24)
        Me.VbasePercentCaption.TabIndex = 301
        Me.VbasePercentCaption.Text = "ft/s"
        '
        'VbasePercentLabel
        '
        Me.VbasePercentLabel.Font = New System.Drawing.Font("Swis721 Cn BT", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VbasePercentLabel.Location = New System.Drawing.Point(74, 2)
        Me.VbasePercentLabel.Name = "eyv"
        Me.VbasePercentLabel.Size = New System.Drawing.Size(377, 42)
        Me.VbasePercentLabel.TabIndex = 304
        Me.VbasePercentLabel.Text = "Velocity:"
        Me.VbasePercentLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'VbasePercentTextBox
        '
        Me.VbasePercentTextBox.Location = New System.Drawing.Point(352, 3)
        Me.VbasePercentTextBox.Name = "eyw"
        Me.VbasePercentTextBox.Size = New System.Drawing.Size(843, 42)
        Me.VbasePercentTextBox.TabIndex = 306
        '
        'VelocityDistributionPanel
        '
        Me.VelocityDistributionPanel.Controls.Add(Me.VelocityDistributionLabel)
        Me.VelocityDistributionPanel.Controls.Add(Me.VelocityDistributionCombo)
        Me.VelocityDistributionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.VelocityDistributionPanel.Location = New System.Drawing.Point(3, 257)
        Me.VelocityDistributionPanel.Name = "eyq"
        Me.VelocityDistributionPanel.Size = New System.Drawing.Size(883, 76)
        Me.VelocityDistributionPanel.TabIndex = 6
        '
        'VelocityDistributionLabel
        '
        Me.VelocityDistributionLabel.Font = New System.Drawing.Font("Swis721 Cn BT", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VelocityDistributionLabel.Location = New System.Drawing.Point(4, 6)
        Me.VelocityDistributionLabel.Name = "eyr"
        Me.VelocityDistributionLabel.Size = New System.Drawing.Size(894, 28)
        Me.VelocityDistributionLabel.TabIndex = 3
        Me.VelocityDistributionLabel.Text = "Water Velocity Distibution:"
        Me.VelocityDistributionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'VelocityDistributionCombo
        '
        Me.VelocityDistributionCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.VelocityDistributionCombo.FormattingEnabled = True
        Me.VelocityDistributionCombo.Items.AddRange(New Object() {"Calculate Velocity Profile", "Assume Rectangular Velocity Profile", "Assume Triangular Velocity Profile"})
        Me.VelocityDistributionCombo.Location = New System.Drawing.Point(352, 5)
        Me.VelocityDistributionCombo.Name = "eys"
        Me.VelocityDistributionCombo.Size = New System.Drawing.Size(41, 67)
        Me.VelocityDistributionCombo.TabIndex = 2
        '
        'UserVelocityPanel
        '
        Me.UserVelocityPanel.Controls.Add(Me.UserVelocityLabel)
        Me.UserVelocityPanel.Controls.Add(Me.VelocityLabel)
        Me.UserVelocityPanel.Controls.Add(Me.UserVelocityTextBox)
        Me.UserVelocityPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.UserVelocityPanel.Location = New System.Drawing.Point(3, 27)
        Me.UserVelocityPanel.Name = "eym"
        Me.UserVelocityPanel.Size = New System.Drawing.Size(883, 69)
        Me.UserVelocityPanel.TabIndex = 5
        Me.UserVelocityPanel.Visible = False
        '
        'UserVelocityLabel
        '
        Me.UserVelocityLabel.AutoSize = True
        Me.UserVelocityLabel.Location = New System.Drawing.Point(443, 5)
        Me.UserVelocityLabel.Name = "eyn"
        Me.UserVelocityLabel.Size = New System.Drawing.Size(257, 24)
        Me.UserVelocityLabel.TabIndex = 301
        Me.UserVelocityLabel.Text = "ft"
        '
        'VelocityLabel
        '
        Me.VelocityLabel.Font = New System.Drawing.Font("Swis721 Cn BT", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VelocityLabel.Location = New System.Drawing.Point(20, 1)
        Me.VelocityLabel.Name = "eyo"
        Me.VelocityLabel.Size = New System.Drawing.Size(392, 42)
        Me.VelocityLabel.TabIndex = 304
        Me.VelocityLabel.Text = "User Input Velocity:"
        Me.VelocityLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'UserVelocityTextBox
        '
        Me.UserVelocityTextBox.Location = New System.Drawing.Point(352, 3)
        Me.UserVelocityTextBox.Name = "eyp"
        Me.UserVelocityTextBox.Size = New System.Drawing.Size(843, 42)
        Me.UserVelocityTextBox.TabIndex = 306
        '
        'DebrisImpactDistributionPanel
        '
        Me.DebrisImpactDistributionPanel.Controls.Add(Me.DebrisImpactDistributionLabel)
        Me.DebrisImpactDistributionPanel.Controls.Add(Me.DebrisImpactDistributionCombo)
        Me.DebrisImpactDistributionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DebrisImpactDistributionPanel.Location = New System.Drawing.Point(0, 870)
        Me.DebrisImpactDistributionPanel.Name = "fbo"
        Me.DebrisImpactDistributionPanel.Size = New System.Drawing.Size(361, 74)
        Me.DebrisImpactDistributionPanel.TabIndex = 25
        '
        'DebrisImpactDistributionLabel
        '
        Me.DebrisImpactDistributionLabel.Font = New System.Drawing.Font("Swis721 Cn BT", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DebrisImpactDistributionLabel.Location = New System.Drawing.Point(4, 4)
        Me.DebrisImpactDistributionLabel.Name = "fbp"
        Me.DebrisImpactDistributionLabel.Size = New System.Drawing.Size(894, 28)
        Me.DebrisImpactDistributionLabel.TabIndex = 3
        Me.DebrisImpactDistributionLabel.Text = "Debris Impact Distibution:"
        Me.DebrisImpactDistributionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DebrisImpactDistributionCombo
        '
        Me.DebrisImpactDistributionCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DebrisImpactDistributionCombo.FormattingEnabled = True
        Me.DebrisImpactDistributionCombo.Items.AddRange(New Object() {"Centric", "Full-Length High"})
        Me.DebrisImpactDistributionCombo.Location = New System.Drawing.Point(352, 2)
        Me.DebrisImpactDistributionCombo.Name = "fbq"
        Me.DebrisImpactDistributionCombo.Size = New System.Drawing.Size(41, 67)
        Me.DebrisImpactDistributionCombo.TabIndex = 2
        '
        'DebrisDistributionPanel
        '
        Me.DebrisDistributionPanel.Controls.Add(Me.DebrisDistributionAutoLabel)
        Me.DebrisDistributionPanel.Controls.Add(Me.DebrisDistributionLabel)
        Me.DebrisDistributionPanel.Controls.Add(Me.DebrisDistributionWidthTextBox)
        Me.DebrisDistributionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DebrisDistributionPanel.Location = New System.Drawing.Point(0, 1350)
        Me.DebrisDistributionPanel.Name = "fbk"
        Me.DebrisDistributionPanel.Size = New System.Drawing.Size(361, 69)
        Me.DebrisDistributionPanel.TabIndex = 26
        Me.DebrisDistributionPanel.Visible = False
        '
        'DebrisDistributionAutoLabel
        '
        Me.DebrisDistributionAutoLabel.AutoSize = True
        Me.DebrisDistributionAutoLabel.Location = New System.Drawing.Point(443, 5)
        Me.DebrisDistributionAutoLabel.Name = "fbl"
        Me.DebrisDistributionAutoLabel.Size = New System.Drawing.Size(257, 24)
        Me.DebrisDistributionAutoLabel.TabIndex = 301
        Me.DebrisDistributionAutoLabel.Text = "ft"
        '
        'DebrisDistributionLabel
        '
        Me.DebrisDistributionLabel.Font = New System.Drawing.Font("Swis721 Cn BT", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DebrisDistributionLabel.Location = New System.Drawing.Point(20, 1)
        Me.DebrisDistributionLabel.Name = "fbm"
        Me.DebrisDistributionLabel.Size = New System.Drawing.Size(392, 42)
        Me.DebrisDistributionLabel.TabIndex = 304
        Me.DebrisDistributionLabel.Text = "Debris Distribution Width:"
        Me.DebrisDistributionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DebrisDistributionWidthTextBox
        '
        Me.DebrisDistributionWidthTextBox.Location = New System.Drawing.Point(352, 2)
        Me.DebrisDistributionWidthTextBox.Name = "fbn"
        Me.DebrisDistributionWidthTextBox.Size = New System.Drawing.Size(843, 42)
        Me.DebrisDistributionWidthTextBox.TabIndex = 306
        '
        'FRM_FloodAnalysisSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.[Font]
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(202, Byte), Integer), CType(CType(71, Byte), Integer), CType(CType(79, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(3826, 2153)
        Me.Controls.Add(Me.MainOptionsGroup)
        Me.Controls.Add(Me.CalcModePanel)
        Me.Controls.Add(Me.ModeGroup)
        Me.Controls.Add(Me.BottomPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_FloodAnalysisSettings"
        Me.Text = "Flood Analysis"
        Me.ModeGroup.ResumeLayout(False)
        Me.ModeGroup.PerformLayout()
        Me.StageRangePanel.ResumeLayout(False)
        Me.BottomPanel.ResumeLayout(False)
        Me.CalcModePanel.ResumeLayout(False)
        Me.CalcModeDetailPanel.ResumeLayout(False)
        Me.MainOptionsGroup.ResumeLayout(False)
        Me.CmriOptionsGroup.ResumeLayout(False)
        Me.CmriDetailPanel.ResumeLayout(False)
        Me.CmriDetailPanel.PerformLayout()
        Me.CmriPanel.ResumeLayout(False)
        Me.CmriPanel.PerformLayout()
        Me.LocationTypeGroup.ResumeLayout(False)
        Me.OptionsPanel.ResumeLayout(False)
        Me.DebrisGroup.ResumeLayout(False)
        Me.DebrisPanel.ResumeLayout(False)
        Me.DebrisDamningHeightPanel.ResumeLayout(False)
        Me.DebrisHeightPanel.ResumeLayout(False)
        Me.DebrisHeightPanel.PerformLayout()
        Me.DebrisDamningHeightModePanel.ResumeLayout(False)
        Me.DebrisDamningClosurePanel.ResumeLayout(False)
        Me.DebrisDamningClosurePanel.PerformLayout()
        Me.DebrisDamningPanel.ResumeLayout(False)
        Me.DebrisDimensionPanel.ResumeLayout(False)
        Me.DebrisDimensionPanel.PerformLayout()
        Me.HoverGwtPanel.ResumeLayout(False)
        Me.HoverGwtPanel.PerformLayout()
        Me.DebrisImpactDetailPanel.ResumeLayout(False)
        Me.DebrisImpactPanel.ResumeLayout(False)
        Me.VelocityOptionsGroup.ResumeLayout(False)
        Me.DragCoefficientPanel.ResumeLayout(False)
        Me.DragCoefficientPanel.PerformLayout()
        Me.DragPanel.ResumeLayout(False)
        Me.VbasePercentPanel.ResumeLayout(False)
        Me.VbasePercentPanel.PerformLayout()
        Me.VelocityDistributionPanel.ResumeLayout(False)
        Me.UserVelocityPanel.ResumeLayout(False)
        Me.UserVelocityPanel.PerformLayout()
        Me.DebrisImpactDistributionPanel.ResumeLayout(False)
        Me.DebrisDistributionPanel.ResumeLayout(False)
        Me.DebrisDistributionPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ModeGroup As GroupBox
    Friend WithEvents StageSelectCombo As ComboBox
    Friend WithEvents SingleStageCombo As ComboBox
    Friend WithEvents StageRangePanel As Panel
    Friend WithEvents EndStageLabel As Label
    Friend WithEvents StartStageLabel As Label
    Friend WithEvents EndStageCombo As ComboBox
    Friend WithEvents StartStageCombo As ComboBox
    Friend WithEvents RangeRadio As RadioButton
    Friend WithEvents SingleRadio As RadioButton
    Friend WithEvents AllStagesRadio As RadioButton
    Friend WithEvents BottomPanel As Elegant.Ui.Panel
    Friend WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents CalcModePanel As Panel
    Friend WithEvents CalcModeDetailPanel As Panel
    Friend WithEvents WallSideLabel As Label
    Friend WithEvents WallSideModeCombo As ComboBox
    Friend WithEvents CalcModeLabel As Label
    Friend WithEvents CalcModeCombo As ComboBox
    Friend WithEvents MainOptionsGroup As GroupBox
    Friend WithEvents VelocityOptionsGroup As GroupBox
    Friend WithEvents UserVelocityPanel As Panel
    Friend WithEvents UserVelocityLabel As Label
    Friend WithEvents VelocityLabel As Label
    Friend WithEvents UserVelocityTextBox As TextBox
    Friend WithEvents VelocityDistributionPanel As Panel
    Friend WithEvents VelocityDistributionLabel As Label
    Friend WithEvents VelocityDistributionCombo As ComboBox
    Friend WithEvents VbasePercentPanel As Panel
    Friend WithEvents VbasePercentCaption As Label
    Friend WithEvents VbasePercentLabel As Label
    Friend WithEvents VbasePercentTextBox As TextBox
    Friend WithEvents CmriOptionsGroup As GroupBox
    Friend WithEvents LocationTypeLabel As Label
    Friend WithEvents LocationTypeCombo As ComboBox
    Friend WithEvents RiskCategoryLabel As Label
    Friend WithEvents RiskCategoryCombo As ComboBox
    Friend WithEvents CmriFirstLabel As Label
    Friend WithEvents CmriHeadingLabel As Label
    Friend WithEvents DslrTextBox As TextBox
    Friend WithEvents CmriSecondLabel As Label
    Friend WithEvents SwelHeadingLabel As Label
    Friend WithEvents Swel100TextBox As TextBox
    Friend WithEvents SwelLabel As Label
    Friend WithEvents ZdatumHeadingLabel As Label
    Friend WithEvents ZdatumTextBox As TextBox
    Friend WithEvents CmriPanel As Panel
    Friend WithEvents CmriPanelLabel As Label
    Friend WithEvents CmriTextBox As TextBox
    Friend WithEvents CmriModeLabel As Label
    Friend WithEvents CmriModeCombo As ComboBox
    Friend WithEvents OptionsPanel As Panel
    Friend WithEvents DebrisGroup As GroupBox
    Friend WithEvents DragPanel As Panel
    Friend WithEvents DragCoefficientLabel As Label
    Friend WithEvents DragCoefficientModeCombo As ComboBox
    Friend WithEvents DragCoefficientPanel As Panel
    Friend WithEvents CdLabel As Label
    Friend WithEvents CdTextBox As TextBox
    Friend WithEvents CdUnitLabel As Label
    Friend WithEvents DebrisImpactPanel As Panel
    Friend WithEvents DebrisImpactLabel As Label
    Friend WithEvents DebrisImpactModeCombo As ComboBox
    Friend WithEvents HoverGwtPanel As Panel
    Friend WithEvents HoverGwtAutoLabel As Label
    Friend WithEvents HoverGwtLabel As Label
    Friend WithEvents HoverGwtTextBox As TextBox
    Friend WithEvents DebrisPanel As Panel
    Friend WithEvents DebrisDimensionPanel As Panel
    Friend WithEvents DebrisDimensionAutoLabel As Label
    Friend WithEvents DebrisWidthLabel As Label
    Friend WithEvents KeDebrisTextBox As TextBox
    Friend WithEvents DebrisHeightAutoLabel As Label
    Friend WithEvents DebrisHeightLabel As Label
    Friend WithEvents WdebrisTextBox As TextBox
    Friend WithEvents DebrisDamningPanel As Panel
    Friend WithEvents DebrisDamningLabel As Label
    Friend WithEvents DebrisDamningClosureCombo As ComboBox
    Friend WithEvents DebrisDamningClosurePanel As Panel
    Friend WithEvents DebrisDamningClosureLabel As Label
    Friend WithEvents CcxUserTextBox As TextBox
    Friend WithEvents DebrisDamningHeightPanel As Panel
    Friend WithEvents DebrisHeightPanel As Panel
    Friend WithEvents DebrisHeightAutoCaption As Label
    Friend WithEvents DebrisHeightCaption As Label
    Friend WithEvents DebrisHeightUserTextBox As TextBox
    Friend WithEvents DebrisDamningHeightModePanel As Panel
    Friend WithEvents DebrisDamningHeightLabel As Label
    Friend WithEvents DebrisDamningHeightModeCombo As ComboBox
    Friend WithEvents LocationTypeGroup As GroupBox
    Friend WithEvents CmriDetailPanel As Panel
    Friend WithEvents WaterElModeLabel As Label
    Friend WithEvents WaterElModeCombo As ComboBox
    Friend WithEvents BottomSpacerPanel As Panel
    Friend WithEvents DebrisImpactDetailPanel As Panel
    Friend WithEvents DebrisImpactDetailLabel As Label
    Friend WithEvents DebrisAsceTypeCombo As ComboBox
    Friend WithEvents DebrisDistributionPanel As Panel
    Friend WithEvents DebrisDistributionAutoLabel As Label
    Friend WithEvents DebrisDistributionLabel As Label
    Friend WithEvents DebrisDistributionWidthTextBox As TextBox
    Friend WithEvents DebrisImpactDistributionPanel As Panel
    Friend WithEvents DebrisImpactDistributionLabel As Label
    Friend WithEvents DebrisImpactDistributionCombo As ComboBox
End Class
