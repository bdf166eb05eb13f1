<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_RiskSettings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_RiskSettings))
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.FillerPanel = New Elegant.Ui.Panel()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.TestMethodGroup = New System.Windows.Forms.GroupBox()
        Me.TestingMethodCombo = New System.Windows.Forms.ComboBox()
        Me.TestingMethodLabel = New System.Windows.Forms.Label()
        Me.AllStagesCheckBox = New System.Windows.Forms.CheckBox()
        Me.TestingDetailsPanel = New System.Windows.Forms.Panel()
        Me.RiskRatingGroup = New System.Windows.Forms.GroupBox()
        Me.NoteLabel = New System.Windows.Forms.Label()
        Me.ComplexityBox = New System.Windows.Forms.TextBox()
        Me.SummaryLabel = New System.Windows.Forms.Label()
        Me.InvestigationBox = New System.Windows.Forms.TextBox()
        Me.InvestigationLabel = New System.Windows.Forms.Label()
        Me.GeotechDataBox = New System.Windows.Forms.TextBox()
        Me.GeotechDataLabel = New System.Windows.Forms.Label()
        Me.ExperienceBox = New System.Windows.Forms.TextBox()
        Me.ExperienceLabel = New System.Windows.Forms.Label()
        Me.GeotechMethodBox = New System.Windows.Forms.TextBox()
        Me.GeotechMethodLabel = New System.Windows.Forms.Label()
        Me.DesignMethodBox = New System.Windows.Forms.TextBox()
        Me.DesignMethodLabel = New System.Windows.Forms.Label()
        Me.InSituBox = New System.Windows.Forms.TextBox()
        Me.InSituLabel = New System.Windows.Forms.Label()
        Me.ConstructionControlBox = New System.Windows.Forms.TextBox()
        Me.ConstructionControlLabel = New System.Windows.Forms.Label()
        Me.MonitoringBox = New System.Windows.Forms.TextBox()
        Me.MonitoringLabel = New System.Windows.Forms.Label()
        Me.PercentPilesBox = New System.Windows.Forms.TextBox()
        Me.PercentPilesLabel = New System.Windows.Forms.Label()
        Me.PercentSignLabel = New System.Windows.Forms.Label()
        Me.HighRedundancyCheck = New System.Windows.Forms.CheckBox()
        Me.DetailsTabs = New System.Windows.Forms.TabControl()
        Me.ImageTab = New System.Windows.Forms.TabPage()
        Me.ScrollTab = New System.Windows.Forms.TabPage()
        Me.ReferenceTab = New System.Windows.Forms.TabPage()
        Me.ScrollPanel = New System.Windows.Forms.Panel()
        Me.ButtonPanel.SuspendLayout()
        Me.TestMethodGroup.SuspendLayout()
        Me.TestingDetailsPanel.SuspendLayout()
        Me.RiskRatingGroup.SuspendLayout()
        Me.DetailsTabs.SuspendLayout()
        Me.ScrollTab.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.AllStagesCheckBox)
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Controls.Add(Me.FillerPanel)
        Me.ButtonPanel.Controls.Add(Me.CancelButton)
        Me.ButtonPanel.Dock = CType(BinaryResources.GetInt(3), System.Windows.Forms.DockStyle)
        Me.ButtonPanel.Location = New System.Drawing.Point(BinaryResources.GetInt(1), BinaryResources.GetInt(3226))
        Me.ButtonPanel.Name = ""
        Me.ButtonPanel.Size = New System.Drawing.Size(BinaryResources.GetInt(2160), BinaryResources.GetInt(77))
        Me.ButtonPanel.TabIndex = BinaryResources.GetInt(304)
        '
        'OkButton
        '
        Me.OkButton.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.OkButton.Dock = CType(BinaryResources.GetInt(15), System.Windows.Forms.DockStyle)
        Me.OkButton.Location = New System.Drawing.Point(BinaryResources.GetInt(3227), BinaryResources.GetInt(1))
        Me.OkButton.Name = ""
        Me.OkButton.Size = New System.Drawing.Size(BinaryResources.GetInt(379), BinaryResources.GetInt(77))
        Me.OkButton.TabIndex = BinaryResources.GetInt(260)
        Me.OkButton.Text = ""
        Me.OkButton.UseVisualStyleBackColor = BinaryResources.GetInt(1) <> 0
        '
        'FillerPanel
        '
        Me.FillerPanel.Dock = CType(BinaryResources.GetInt(15), System.Windows.Forms.DockStyle)
        Me.FillerPanel.Location = New System.Drawing.Point(BinaryResources.GetInt(3228), BinaryResources.GetInt(1))
        Me.FillerPanel.Name = ""
        Me.FillerPanel.Size = New System.Drawing.Size(BinaryResources.GetInt(66), BinaryResources.GetInt(77))
        Me.FillerPanel.TabIndex = BinaryResources.GetInt(259)
        Me.FillerPanel.Text = ""
        '
        'CancelButton
        '
        Me.CancelButton.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.CancelButton.Dock = CType(BinaryResources.GetInt(15), System.Windows.Forms.DockStyle)
        Me.CancelButton.Location = New System.Drawing.Point(BinaryResources.GetInt(3229), BinaryResources.GetInt(1))
        Me.CancelButton.Name = ""
        Me.CancelButton.Size = New System.Drawing.Size(BinaryResources.GetInt(379), BinaryResources.GetInt(77))
        Me.CancelButton.TabIndex = BinaryResources.GetInt(173)
        Me.CancelButton.Text = ""
        Me.CancelButton.UseVisualStyleBackColor = BinaryResources.GetInt(1) <> 0
        '
        'TestMethodGroup
        '
        Me.TestMethodGroup.Controls.Add(Me.TestingDetailsPanel)
        Me.TestMethodGroup.Controls.Add(Me.TestingMethodLabel)
        Me.TestMethodGroup.Controls.Add(Me.TestingMethodCombo)
        Me.TestMethodGroup.Dock = CType(BinaryResources.GetInt(0), System.Windows.Forms.DockStyle)
        Me.TestMethodGroup.Location = New System.Drawing.Point(BinaryResources.GetInt(1), BinaryResources.GetInt(1))
        Me.TestMethodGroup.Name = ""
        Me.TestMethodGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(2160), BinaryResources.GetInt(263))
        Me.TestMethodGroup.TabIndex = BinaryResources.GetInt(301)
        Me.TestMethodGroup.TabStop = BinaryResources.GetInt(1) <> 0
        Me.TestMethodGroup.Text = ""
        '
        'TestingMethodCombo
        '
        Me.TestingMethodCombo.DropDownStyle = CType(BinaryResources.GetInt(3), System.Windows.Forms.ComboBoxStyle)
        Me.TestingMethodCombo.FormattingEnabled = BinaryResources.GetInt(0) <> 0
        Me.TestingMethodCombo.Location = New System.Drawing.Point(BinaryResources.GetInt(446), BinaryResources.GetInt(66))
        Me.TestingMethodCombo.Name = ""
        Me.TestingMethodCombo.Size = New System.Drawing.Size(BinaryResources.GetInt(872), BinaryResources.GetInt(67))
        Me.TestingMethodCombo.TabIndex = BinaryResources.GetInt(1)
        '
        'TestingMethodLabel
        '
        Me.TestingMethodLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(1), BinaryResources.GetInt(28))
        Me.TestingMethodLabel.Name = ""
        Me.TestingMethodLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(446), BinaryResources.GetInt(68))
        Me.TestingMethodLabel.TabIndex = BinaryResources.GetInt(0)
        Me.TestingMethodLabel.Text = ""
        Me.TestingMethodLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'AllStagesCheckBox
        '
        Me.AllStagesCheckBox.AutoSize = BinaryResources.GetInt(0) <> 0
        Me.AllStagesCheckBox.Checked = BinaryResources.GetInt(0) <> 0
        Me.AllStagesCheckBox.CheckState = CType(BinaryResources.GetInt(0), System.Windows.Forms.CheckState)
        Me.AllStagesCheckBox.Location = New System.Drawing.Point(BinaryResources.GetInt(19), BinaryResources.GetInt(20))
        Me.AllStagesCheckBox.Name = ""
        Me.AllStagesCheckBox.Size = New System.Drawing.Size(BinaryResources.GetInt(360), BinaryResources.GetInt(28))
        Me.AllStagesCheckBox.TabIndex = BinaryResources.GetInt(261)
        Me.AllStagesCheckBox.Text = ""
        Me.AllStagesCheckBox.UseVisualStyleBackColor = BinaryResources.GetInt(0) <> 0
        '
        'TestingDetailsPanel
        '
        Me.TestingDetailsPanel.Controls.Add(Me.PercentSignLabel)
        Me.TestingDetailsPanel.Controls.Add(Me.PercentPilesBox)
        Me.TestingDetailsPanel.Controls.Add(Me.PercentPilesLabel)
        Me.TestingDetailsPanel.Dock = CType(BinaryResources.GetInt(15), System.Windows.Forms.DockStyle)
        Me.TestingDetailsPanel.Location = New System.Drawing.Point(BinaryResources.GetInt(3230), BinaryResources.GetInt(27))
        Me.TestingDetailsPanel.Name = ""
        Me.TestingDetailsPanel.Size = New System.Drawing.Size(BinaryResources.GetInt(1586), BinaryResources.GetInt(77))
        Me.TestingDetailsPanel.TabIndex = BinaryResources.GetInt(3)
        Me.TestingDetailsPanel.Visible = BinaryResources.GetInt(1) <> 0
        '
        'RiskRatingGroup
        '
        Me.RiskRatingGroup.Controls.Add(Me.DetailsTabs)
        Me.RiskRatingGroup.Controls.Add(Me.HighRedundancyCheck)
        Me.RiskRatingGroup.Controls.Add(Me.MonitoringBox)
        Me.RiskRatingGroup.Controls.Add(Me.MonitoringLabel)
        Me.RiskRatingGroup.Controls.Add(Me.ConstructionControlBox)
        Me.RiskRatingGroup.Controls.Add(Me.ConstructionControlLabel)
        Me.RiskRatingGroup.Controls.Add(Me.InSituBox)
        Me.RiskRatingGroup.Controls.Add(Me.InSituLabel)
        Me.RiskRatingGroup.Controls.Add(Me.DesignMethodBox)
        Me.RiskRatingGroup.Controls.Add(Me.DesignMethodLabel)
        Me.RiskRatingGroup.Controls.Add(Me.GeotechMethodBox)
        Me.RiskRatingGroup.Controls.Add(Me.GeotechMethodLabel)
        Me.RiskRatingGroup.Controls.Add(Me.ExperienceBox)
        Me.RiskRatingGroup.Controls.Add(Me.ExperienceLabel)
        Me.RiskRatingGroup.Controls.Add(Me.GeotechDataBox)
        Me.RiskRatingGroup.Controls.Add(Me.GeotechDataLabel)
        Me.RiskRatingGroup.Controls.Add(Me.InvestigationBox)
        Me.RiskRatingGroup.Controls.Add(Me.InvestigationLabel)
        Me.RiskRatingGroup.Controls.Add(Me.SummaryLabel)
        Me.RiskRatingGroup.Controls.Add(Me.ComplexityBox)
        Me.RiskRatingGroup.Controls.Add(Me.NoteLabel)
        Me.RiskRatingGroup.Dock = CType(BinaryResources.GetInt(16), System.Windows.Forms.DockStyle)
        Me.RiskRatingGroup.Location = New System.Drawing.Point(BinaryResources.GetInt(1), BinaryResources.GetInt(263))
        Me.RiskRatingGroup.Name = ""
        Me.RiskRatingGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(2160), BinaryResources.GetInt(3231))
        Me.RiskRatingGroup.TabIndex = BinaryResources.GetInt(293)
        Me.RiskRatingGroup.TabStop = BinaryResources.GetInt(1) <> 0
        Me.RiskRatingGroup.Text = ""
        '
        'NoteLabel
        '
        Me.NoteLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(17), BinaryResources.GetInt(82))
        Me.NoteLabel.Name = ""
        Me.NoteLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(1529), BinaryResources.GetInt(67))
        Me.NoteLabel.TabIndex = BinaryResources.GetInt(1)
        Me.NoteLabel.Text = ""
        Me.NoteLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'ComplexityBox
        '
        Me.ComplexityBox.Location = New System.Drawing.Point(BinaryResources.GetInt(1350), BinaryResources.GetInt(256))
        Me.ComplexityBox.Name = ""
        Me.ComplexityBox.Size = New System.Drawing.Size(BinaryResources.GetInt(292), BinaryResources.GetInt(42))
        Me.ComplexityBox.TabIndex = BinaryResources.GetInt(0)
        '
        'SummaryLabel
        '
        Me.SummaryLabel.Dock = CType(BinaryResources.GetInt(0), System.Windows.Forms.DockStyle)
        Me.SummaryLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(2), BinaryResources.GetInt(27))
        Me.SummaryLabel.Name = ""
        Me.SummaryLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(3232), BinaryResources.GetInt(24))
        Me.SummaryLabel.TabIndex = BinaryResources.GetInt(3)
        Me.SummaryLabel.Text = ""
        '
        'InvestigationBox
        '
        Me.InvestigationBox.Location = New System.Drawing.Point(BinaryResources.GetInt(1350), BinaryResources.GetInt(291))
        Me.InvestigationBox.Name = ""
        Me.InvestigationBox.Size = New System.Drawing.Size(BinaryResources.GetInt(292), BinaryResources.GetInt(42))
        Me.InvestigationBox.TabIndex = BinaryResources.GetInt(15)
        '
        'InvestigationLabel
        '
        Me.InvestigationLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(17), BinaryResources.GetInt(286))
        Me.InvestigationLabel.Name = ""
        Me.InvestigationLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(1529), BinaryResources.GetInt(67))
        Me.InvestigationLabel.TabIndex = BinaryResources.GetInt(2)
        Me.InvestigationLabel.Text = ""
        Me.InvestigationLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'GeotechDataBox
        '
        Me.GeotechDataBox.Location = New System.Drawing.Point(BinaryResources.GetInt(1350), BinaryResources.GetInt(362))
        Me.GeotechDataBox.Name = ""
        Me.GeotechDataBox.Size = New System.Drawing.Size(BinaryResources.GetInt(292), BinaryResources.GetInt(42))
        Me.GeotechDataBox.TabIndex = BinaryResources.GetInt(17)
        '
        'GeotechDataLabel
        '
        Me.GeotechDataLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(17), BinaryResources.GetInt(830))
        Me.GeotechDataLabel.Name = ""
        Me.GeotechDataLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(1529), BinaryResources.GetInt(67))
        Me.GeotechDataLabel.TabIndex = BinaryResources.GetInt(16)
        Me.GeotechDataLabel.Text = ""
        Me.GeotechDataLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'ExperienceBox
        '
        Me.ExperienceBox.Location = New System.Drawing.Point(BinaryResources.GetInt(1350), BinaryResources.GetInt(309))
        Me.ExperienceBox.Name = ""
        Me.ExperienceBox.Size = New System.Drawing.Size(BinaryResources.GetInt(292), BinaryResources.GetInt(42))
        Me.ExperienceBox.TabIndex = BinaryResources.GetInt(19)
        '
        'ExperienceLabel
        '
        Me.ExperienceLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(17), BinaryResources.GetInt(415))
        Me.ExperienceLabel.Name = ""
        Me.ExperienceLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(1529), BinaryResources.GetInt(67))
        Me.ExperienceLabel.TabIndex = BinaryResources.GetInt(18)
        Me.ExperienceLabel.Text = ""
        Me.ExperienceLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'GeotechMethodBox
        '
        Me.GeotechMethodBox.Location = New System.Drawing.Point(BinaryResources.GetInt(1350), BinaryResources.GetInt(1096))
        Me.GeotechMethodBox.Name = ""
        Me.GeotechMethodBox.Size = New System.Drawing.Size(BinaryResources.GetInt(292), BinaryResources.GetInt(42))
        Me.GeotechMethodBox.TabIndex = BinaryResources.GetInt(21)
        '
        'GeotechMethodLabel
        '
        Me.GeotechMethodLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(17), BinaryResources.GetInt(30))
        Me.GeotechMethodLabel.Name = ""
        Me.GeotechMethodLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(1529), BinaryResources.GetInt(76))
        Me.GeotechMethodLabel.TabIndex = BinaryResources.GetInt(20)
        Me.GeotechMethodLabel.Text = ""
        Me.GeotechMethodLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'DesignMethodBox
        '
        Me.DesignMethodBox.Location = New System.Drawing.Point(BinaryResources.GetInt(1350), BinaryResources.GetInt(450))
        Me.DesignMethodBox.Name = ""
        Me.DesignMethodBox.Size = New System.Drawing.Size(BinaryResources.GetInt(292), BinaryResources.GetInt(42))
        Me.DesignMethodBox.TabIndex = BinaryResources.GetInt(23)
        '
        'DesignMethodLabel
        '
        Me.DesignMethodLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(17), BinaryResources.GetInt(445))
        Me.DesignMethodLabel.Name = ""
        Me.DesignMethodLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(1529), BinaryResources.GetInt(67))
        Me.DesignMethodLabel.TabIndex = BinaryResources.GetInt(22)
        Me.DesignMethodLabel.Text = ""
        Me.DesignMethodLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'InSituBox
        '
        Me.InSituBox.Location = New System.Drawing.Point(BinaryResources.GetInt(1350), BinaryResources.GetInt(1103))
        Me.InSituBox.Name = ""
        Me.InSituBox.Size = New System.Drawing.Size(BinaryResources.GetInt(292), BinaryResources.GetInt(42))
        Me.InSituBox.TabIndex = BinaryResources.GetInt(25)
        '
        'InSituLabel
        '
        Me.InSituLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(17), BinaryResources.GetInt(1360))
        Me.InSituLabel.Name = ""
        Me.InSituLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(1529), BinaryResources.GetInt(75))
        Me.InSituLabel.TabIndex = BinaryResources.GetInt(24)
        Me.InSituLabel.Text = ""
        Me.InSituLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'ConstructionControlBox
        '
        Me.ConstructionControlBox.Location = New System.Drawing.Point(BinaryResources.GetInt(1350), BinaryResources.GetInt(326))
        Me.ConstructionControlBox.Name = ""
        Me.ConstructionControlBox.Size = New System.Drawing.Size(BinaryResources.GetInt(292), BinaryResources.GetInt(42))
        Me.ConstructionControlBox.TabIndex = BinaryResources.GetInt(27)
        '
        'ConstructionControlLabel
        '
        Me.ConstructionControlLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(17), BinaryResources.GetInt(1532))
        Me.ConstructionControlLabel.Name = ""
        Me.ConstructionControlLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(1529), BinaryResources.GetInt(75))
        Me.ConstructionControlLabel.TabIndex = BinaryResources.GetInt(26)
        Me.ConstructionControlLabel.Text = ""
        Me.ConstructionControlLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'MonitoringBox
        '
        Me.MonitoringBox.Location = New System.Drawing.Point(BinaryResources.GetInt(1350), BinaryResources.GetInt(1084))
        Me.MonitoringBox.Name = ""
        Me.MonitoringBox.Size = New System.Drawing.Size(BinaryResources.GetInt(292), BinaryResources.GetInt(42))
        Me.MonitoringBox.TabIndex = BinaryResources.GetInt(14)
        '
        'MonitoringLabel
        '
        Me.MonitoringLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(17), BinaryResources.GetInt(2097))
        Me.MonitoringLabel.Name = ""
        Me.MonitoringLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(1529), BinaryResources.GetInt(75))
        Me.MonitoringLabel.TabIndex = BinaryResources.GetInt(28)
        Me.MonitoringLabel.Text = ""
        Me.MonitoringLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'PercentPilesBox
        '
        Me.PercentPilesBox.Location = New System.Drawing.Point(BinaryResources.GetInt(31), BinaryResources.GetInt(18))
        Me.PercentPilesBox.Name = ""
        Me.PercentPilesBox.Size = New System.Drawing.Size(BinaryResources.GetInt(292), BinaryResources.GetInt(42))
        Me.PercentPilesBox.TabIndex = BinaryResources.GetInt(2)
        '
        'PercentPilesLabel
        '
        Me.PercentPilesLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(69), BinaryResources.GetInt(17))
        Me.PercentPilesLabel.Name = ""
        Me.PercentPilesLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(284), BinaryResources.GetInt(67))
        Me.PercentPilesLabel.TabIndex = BinaryResources.GetInt(3)
        Me.PercentPilesLabel.Text = ""
        Me.PercentPilesLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'PercentSignLabel
        '
        Me.PercentSignLabel.AutoSize = BinaryResources.GetInt(0) <> 0
        Me.PercentSignLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(886), BinaryResources.GetInt(20))
        Me.PercentSignLabel.Name = ""
        Me.PercentSignLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(26), BinaryResources.GetInt(24))
        Me.PercentSignLabel.TabIndex = BinaryResources.GetInt(15)
        Me.PercentSignLabel.Text = ""
        '
        'HighRedundancyCheck
        '
        Me.HighRedundancyCheck.Location = New System.Drawing.Point(BinaryResources.GetInt(20), BinaryResources.GetInt(1548))
        Me.HighRedundancyCheck.Name = ""
        Me.HighRedundancyCheck.Size = New System.Drawing.Size(BinaryResources.GetInt(872), BinaryResources.GetInt(306))
        Me.HighRedundancyCheck.TabIndex = BinaryResources.GetInt(66)
        Me.HighRedundancyCheck.Text = ""
        Me.HighRedundancyCheck.UseVisualStyleBackColor = BinaryResources.GetInt(0) <> 0
        '
        'DetailsTabs
        '
        Me.DetailsTabs.Controls.Add(Me.ImageTab)
        Me.DetailsTabs.Controls.Add(Me.ScrollTab)
        Me.DetailsTabs.Controls.Add(Me.ReferenceTab)
        Me.DetailsTabs.Dock = CType(BinaryResources.GetInt(15), System.Windows.Forms.DockStyle)
        Me.DetailsTabs.Location = New System.Drawing.Point(BinaryResources.GetInt(459), BinaryResources.GetInt(75))
        Me.DetailsTabs.Name = ""
        Me.DetailsTabs.SelectedIndex = BinaryResources.GetInt(1)
        Me.DetailsTabs.Size = New System.Drawing.Size(BinaryResources.GetInt(3233), BinaryResources.GetInt(2157))
        Me.DetailsTabs.TabIndex = BinaryResources.GetInt(42)
        '
        'ImageTab
        '
        Me.ImageTab.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(811), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.ImageTab.BackgroundImage = CType(resources.GetObject(""), System.Drawing.Image)
        Me.ImageTab.BackgroundImageLayout = CType(BinaryResources.GetInt(1), System.Windows.Forms.ImageLayout)
        Me.ImageTab.Location = New System.Drawing.Point(BinaryResources.GetInt(15), BinaryResources.GetInt(68))
        Me.ImageTab.Name = ""
        Me.ImageTab.Padding = New System.Windows.Forms.Padding(BinaryResources.GetInt(2))
        Me.ImageTab.Size = New System.Drawing.Size(BinaryResources.GetInt(3234), BinaryResources.GetInt(2629))
        Me.ImageTab.TabIndex = BinaryResources.GetInt(1)
        Me.ImageTab.Text = ""
        '
        'ScrollTab
        '
        Me.ScrollTab.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(811), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.ScrollTab.Controls.Add(Me.ScrollPanel)
        Me.ScrollTab.Location = New System.Drawing.Point(BinaryResources.GetInt(15), BinaryResources.GetInt(68))
        Me.ScrollTab.Name = ""
        Me.ScrollTab.Padding = New System.Windows.Forms.Padding(BinaryResources.GetInt(2))
        Me.ScrollTab.Size = New System.Drawing.Size(BinaryResources.GetInt(3234), BinaryResources.GetInt(2629))
        Me.ScrollTab.TabIndex = BinaryResources.GetInt(0)
        Me.ScrollTab.Text = ""
        '
        'ReferenceTab
        '
        Me.ReferenceTab.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(811), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.ReferenceTab.BackgroundImage = CType(resources.GetObject(""), System.Drawing.Image)
        Me.ReferenceTab.BackgroundImageLayout = CType(BinaryResources.GetInt(1), System.Windows.Forms.ImageLayout)
        Me.ReferenceTab.Location = New System.Drawing.Point(BinaryResources.GetInt(15), BinaryResources.GetInt(68))
        Me.ReferenceTab.Name = ""
        Me.ReferenceTab.Size = New System.Drawing.Size(BinaryResources.GetInt(3234), BinaryResources.GetInt(2629))
        Me.ReferenceTab.TabIndex = BinaryResources.GetInt(3)
        Me.ReferenceTab.Text = ""
        '
        'ScrollPanel
        '
        Me.ScrollPanel.AutoScroll = BinaryResources.GetInt(0) <> 0
        Me.ScrollPanel.BackgroundImage = CType(resources.GetObject(""), System.Drawing.Image)
        Me.ScrollPanel.BackgroundImageLayout = CType(BinaryResources.GetInt(1), System.Windows.Forms.ImageLayout)
        Me.ScrollPanel.Dock = CType(BinaryResources.GetInt(16), System.Windows.Forms.DockStyle)
        Me.ScrollPanel.Location = New System.Drawing.Point(BinaryResources.GetInt(2), BinaryResources.GetInt(2))
        Me.ScrollPanel.Name = ""
        Me.ScrollPanel.Size = New System.Drawing.Size(BinaryResources.GetInt(795), BinaryResources.GetInt(2224))
        Me.ScrollPanel.TabIndex = BinaryResources.GetInt(1)
        '
        'FRM_RiskSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(BinaryResources.GetFloat(4), BinaryResources.GetFloat(11))
        Me.AutoScaleMode = CType(BinaryResources.GetInt(0), System.Windows.Forms.AutoScaleMode)
        Me.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(811), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.ClientSize = New System.Drawing.Size(BinaryResources.GetInt(2160), BinaryResources.GetInt(3235))
        Me.Controls.Add(Me.RiskRatingGroup)
        Me.Controls.Add(Me.TestMethodGroup)
        Me.Controls.Add(Me.ButtonPanel)
        Me.MaximizeBox = BinaryResources.GetInt(1) <> 0
        Me.MinimizeBox = BinaryResources.GetInt(1) <> 0
        Me.Name = ""
        Me.ShowIcon = BinaryResources.GetInt(1) <> 0
        Me.ShowInTaskbar = BinaryResources.GetInt(1) <> 0
        Me.Text = ""
        Me.ButtonPanel.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        Me.ButtonPanel.PerformLayout()
        Me.TestMethodGroup.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        Me.TestingDetailsPanel.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        Me.TestingDetailsPanel.PerformLayout()
        Me.RiskRatingGroup.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        Me.RiskRatingGroup.PerformLayout()
        Me.DetailsTabs.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        Me.ScrollTab.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        Me.ResumeLayout(BinaryResources.GetInt(1) <> 0)

    End Sub

    Friend WithEvents ButtonPanel As Windows.Forms.Panel
    Friend WithEvents OkButton As Windows.Forms.Button
    Friend WithEvents FillerPanel As Elegant.Ui.Panel
    Friend WithEvents CancelButton As Windows.Forms.Button
    Friend WithEvents TestMethodGroup As Windows.Forms.GroupBox
    Friend WithEvents TestingMethodCombo As Windows.Forms.ComboBox
    Friend WithEvents TestingMethodLabel As Windows.Forms.Label
    Friend WithEvents AllStagesCheckBox As Windows.Forms.CheckBox
    Friend WithEvents TestingDetailsPanel As Windows.Forms.Panel
    Friend WithEvents RiskRatingGroup As Windows.Forms.GroupBox
    Friend WithEvents NoteLabel As Windows.Forms.Label
    Friend WithEvents GeotechMethodBox As Windows.Forms.TextBox
    Friend WithEvents GeotechMethodLabel As Windows.Forms.Label
    Friend WithEvents ExperienceBox As Windows.Forms.TextBox
    Friend WithEvents ExperienceLabel As Windows.Forms.Label
    Friend WithEvents GeotechDataBox As Windows.Forms.TextBox
    Friend WithEvents GeotechDataLabel As Windows.Forms.Label
    Friend WithEvents InvestigationBox As Windows.Forms.TextBox
    Friend WithEvents InvestigationLabel As Windows.Forms.Label
    Friend WithEvents SummaryLabel As Windows.Forms.Label
    Friend WithEvents ComplexityBox As Windows.Forms.TextBox
    Friend WithEvents InSituBox As Windows.Forms.TextBox
    Friend WithEvents InSituLabel As Windows.Forms.Label
    Friend WithEvents DesignMethodBox As Windows.Forms.TextBox
    Friend WithEvents DesignMethodLabel As Windows.Forms.Label
    Friend WithEvents MonitoringBox As Windows.Forms.TextBox
    Friend WithEvents MonitoringLabel As Windows.Forms.Label
    Friend WithEvents ConstructionControlBox As Windows.Forms.TextBox
    Friend WithEvents ConstructionControlLabel As Windows.Forms.Label
    Friend WithEvents PercentSignLabel As Windows.Forms.Label
    Friend WithEvents PercentPilesBox As Windows.Forms.TextBox
    Friend WithEvents PercentPilesLabel As Windows.Forms.Label
    Friend WithEvents HighRedundancyCheck As Windows.Forms.CheckBox
    Friend WithEvents DetailsTabs As Windows.Forms.TabControl
    Friend WithEvents ImageTab As Windows.Forms.TabPage
    Friend WithEvents ScrollTab As Windows.Forms.TabPage
    Friend WithEvents ReferenceTab As Windows.Forms.TabPage
    Friend WithEvents ScrollPanel As Windows.Forms.Panel
End Class
