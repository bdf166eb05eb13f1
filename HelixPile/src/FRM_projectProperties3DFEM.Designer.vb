<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_projectProperties3DFEM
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_projectProperties3DFEM))
        Me.MeshGroup = New System.Windows.Forms.GroupBox()
        Me.MeshLabel = New System.Windows.Forms.Label()
        Me.HardeningSolutionCombo = New System.Windows.Forms.ComboBox()
        Me.K0Group = New System.Windows.Forms.GroupBox()
        Me.EnableK0Check = New System.Windows.Forms.CheckBox()
        Me.K0Label = New System.Windows.Forms.Label()
        Me.K0Combo = New System.Windows.Forms.ComboBox()
        Me.ButtonsGroup = New System.Windows.Forms.GroupBox()
        Me.CancelActionButton = New System.Windows.Forms.Button()
        Me.OkActionButton = New System.Windows.Forms.Button()
        Me.SoilMeshPanel = New System.Windows.Forms.Panel()
        Me.SoilMeshLabel = New System.Windows.Forms.Label()
        Me.SoilMeshTextBox = New System.Windows.Forms.TextBox()
        Me.SoilMeshUnitLabel = New System.Windows.Forms.Label()
        Me.MeshSettingsGroup = New System.Windows.Forms.GroupBox()
        Me.UserDefinedMeshCheck = New System.Windows.Forms.CheckBox()
        Me.MeshDiscretizationLabel = New System.Windows.Forms.Label()
        Me.MeshDiscretizationCombo = New System.Windows.Forms.ComboBox()
        Me.BoundsGroup = New System.Windows.Forms.GroupBox()
        Me.ZMinLabel = New System.Windows.Forms.Label()
        Me.ZMinTextBox = New System.Windows.Forms.TextBox()
        Me.ZMinUnitLabel = New System.Windows.Forms.Label()
        Me.YMaxLabel = New System.Windows.Forms.Label()
        Me.YMaxTextBox = New System.Windows.Forms.TextBox()
        Me.YMaxUnitLabel = New System.Windows.Forms.Label()
        Me.YMinLabel = New System.Windows.Forms.Label()
        Me.YMinTextBox = New System.Windows.Forms.TextBox()
        Me.YMinUnitLabel = New System.Windows.Forms.Label()
        Me.XMaxLabel = New System.Windows.Forms.Label()
        Me.XMaxTextBox = New System.Windows.Forms.TextBox()
        Me.XMaxUnitLabel = New System.Windows.Forms.Label()
        Me.XMinLabel = New System.Windows.Forms.Label()
        Me.XMinTextBox = New System.Windows.Forms.TextBox()
        Me.XMinUnitLabel = New System.Windows.Forms.Label()
        Me.CohesionGroup = New System.Windows.Forms.GroupBox()
        Me.CohesionUnitLabel = New Elegant.Ui.Label()
        Me.MinCohesionTextBox = New Elegant.Ui.TextBox()
        Me.MinCohesionLabel = New Elegant.Ui.Label()
        Me.UseMinCohesionCheck = New System.Windows.Forms.CheckBox()
        Me.CohesionPanel = New System.Windows.Forms.Panel()
        Me.WallSegmentsPanel = New System.Windows.Forms.Panel()
        Me.WallSegmentsSingleCheck = New System.Windows.Forms.CheckBox()
        Me.MeshGroup.SuspendLayout()
        Me.K0Group.SuspendLayout()
        Me.ButtonsGroup.SuspendLayout()
        Me.SoilMeshPanel.SuspendLayout()
        Me.MeshSettingsGroup.SuspendLayout()
        Me.BoundsGroup.SuspendLayout()
        Me.CohesionGroup.SuspendLayout()
        Me.CohesionPanel.SuspendLayout()
        Me.WallSegmentsPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'MeshGroup
        '
        Me.MeshGroup.Controls.Add(Me.MeshLabel)
        Me.MeshGroup.Controls.Add(Me.HardeningSolutionCombo)
        Me.MeshGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.MeshGroup.Location = New System.Drawing.Point(1, 1541)
        Me.MeshGroup.Name = "GroupBox2"
        Me.MeshGroup.Size = New System.Drawing.Size(1574, 1087)
        Me.MeshGroup.TabIndex = 20
        Me.MeshGroup.TabStop = False
        Me.MeshGroup.Text = "3D FEM hardening soil model"
        '
        'MeshLabel
        '
        Me.MeshLabel.Dock = System.Windows.Forms.DockStyle.Right
        Me.MeshLabel.Location = New System.Drawing.Point(2, 262)
        Me.MeshLabel.Name = "lblsolutionalgorithm"
        Me.MeshLabel.Size = New System.Drawing.Size(3316, 258)
        Me.MeshLabel.TabIndex = 0
        Me.MeshLabel.Text = "Selection of solution algorithm"
        '
        'HardeningSolutionCombo
        '
        Me.HardeningSolutionCombo.BackColor = System.Drawing.Color.FromArgb(318, 319, 320)
        Me.HardeningSolutionCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HardeningSolutionCombo.Items.AddRange(New Object() {"Load control", "time control", "arc-length control"})
        Me.HardeningSolutionCombo.Location = New System.Drawing.Point(14, 66)
        Me.HardeningSolutionCombo.Name = "cmb_Algorithm"
        Me.HardeningSolutionCombo.Size = New System.Drawing.Size(2320, 67)
        Me.HardeningSolutionCombo.TabIndex = 1
        '
        'K0Group
        '
        Me.K0Group.Controls.Add(Me.EnableK0Check)
        Me.K0Group.Controls.Add(Me.K0Label)
        Me.K0Group.Controls.Add(Me.K0Combo)
        Me.K0Group.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.K0Group.Location = New System.Drawing.Point(1, 1532)
        Me.K0Group.Name = "GroupBox1"
        Me.K0Group.Size = New System.Drawing.Size(1574, 304)
        Me.K0Group.TabIndex = 17
        Me.K0Group.TabStop = False
        Me.K0Group.Text = "Material identification (3D FEM)"
        '
        'EnableK0Check
        '
        Me.EnableK0Check.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.EnableK0Check.Location = New System.Drawing.Point(2, 27)
        Me.EnableK0Check.Name = "CHK_k0Conditions"
        Me.EnableK0Check.Size = New System.Drawing.Size(3316, 43)
        Me.EnableK0Check.TabIndex = 16
        Me.EnableK0Check.Text = "enable k0 conditions for initial lateral earth presure calculations"
        Me.EnableK0Check.UseVisualStyleBackColor = False
        '
        'K0Label
        '
        Me.K0Label.Location = New System.Drawing.Point(16, 333)
        Me.K0Label.Name = "Label10"
        Me.K0Label.Size = New System.Drawing.Size(1520, 67)
        Me.K0Label.TabIndex = 15
        Me.K0Label.Text = "Selection of consistency algorithm"
        Me.K0Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.K0Label.Visible = False
        '
        'K0Combo
        '
        Me.K0Combo.BackColor = System.Drawing.Color.FromArgb(318, 319, 320)
        Me.K0Combo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.K0Combo.Items.AddRange(New Object() {"explicit second order", "backward Euler", "Cranck-Nicholson"})
        Me.K0Combo.Location = New System.Drawing.Point(397, 333)
        Me.K0Combo.Name = "CMB_consistences"
        Me.K0Combo.Size = New System.Drawing.Size(381, 67)
        Me.K0Combo.TabIndex = 1
        Me.K0Combo.Visible = False
        '
        'ButtonsGroup
        '
        Me.ButtonsGroup.BackColor = System.Drawing.Color.FromArgb(318, 319, 320)
        Me.ButtonsGroup.Controls.Add(Me.CancelActionButton)
        Me.ButtonsGroup.Controls.Add(Me.OkActionButton)
        Me.ButtonsGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonsGroup.Location = New System.Drawing.Point(1, 818)
        Me.ButtonsGroup.Name = "GroupBox3"
        Me.ButtonsGroup.Size = New System.Drawing.Size(1574, 172)
        Me.ButtonsGroup.TabIndex = 18
        Me.ButtonsGroup.TabStop = False
        '
        'CancelActionButton
        '
        Me.CancelActionButton.BackColor = System.Drawing.Color.FromArgb(318, 319, 320)
        Me.CancelActionButton.Location = New System.Drawing.Point(1558, 27)
        Me.CancelActionButton.Name = "BTN_Cancel"
        Me.CancelActionButton.Size = New System.Drawing.Size(379, 69)
        Me.CancelActionButton.TabIndex = 0
        Me.CancelActionButton.Text = "Cancel"
        Me.CancelActionButton.UseVisualStyleBackColor = False
        '
        'OkActionButton
        '
        Me.OkActionButton.BackColor = System.Drawing.Color.FromArgb(318, 319, 320)
        Me.OkActionButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.OkActionButton.Location = New System.Drawing.Point(2224, 27)
        Me.OkActionButton.Name = "BTN_ok"
        Me.OkActionButton.Size = New System.Drawing.Size(379, 69)
        Me.OkActionButton.TabIndex = 1
        Me.OkActionButton.Text = "OK"
        Me.OkActionButton.UseVisualStyleBackColor = False
        '
        'SoilMeshPanel
        '
        Me.SoilMeshPanel.Controls.Add(Me.SoilMeshLabel)
        Me.SoilMeshPanel.Controls.Add(Me.SoilMeshTextBox)
        Me.SoilMeshPanel.Controls.Add(Me.SoilMeshUnitLabel)
        Me.SoilMeshPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.SoilMeshPanel.Enabled = False
        Me.SoilMeshPanel.Location = New System.Drawing.Point(2, 291)
        Me.SoilMeshPanel.Name = "Panel1"
        Me.SoilMeshPanel.Size = New System.Drawing.Size(3316, 261)
        Me.SoilMeshPanel.TabIndex = 17
        '
        'SoilMeshLabel
        '
        Me.SoilMeshLabel.Font = New System.Drawing.Font("Trebuchet MS", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.SoilMeshLabel.Location = New System.Drawing.Point(2, 25)
        Me.SoilMeshLabel.Name = "Label3"
        Me.SoilMeshLabel.Size = New System.Drawing.Size(322, 27)
        Me.SoilMeshLabel.TabIndex = 301
        Me.SoilMeshLabel.Text = "minimum mesh size"
        Me.SoilMeshLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SoilMeshTextBox
        '
        Me.SoilMeshTextBox.BackColor = System.Drawing.Color.FromArgb(444, 444, 169)
        Me.SoilMeshTextBox.Location = New System.Drawing.Point(441, 24)
        Me.SoilMeshTextBox.Name = "txt_finemesh"
        Me.SoilMeshTextBox.Size = New System.Drawing.Size(37, 42)
        Me.SoilMeshTextBox.TabIndex = 173
        Me.SoilMeshTextBox.Text = "1"
        '
        'SoilMeshUnitLabel
        '
        Me.SoilMeshUnitLabel.Location = New System.Drawing.Point(1085, 25)
        Me.SoilMeshUnitLabel.Name = "Label9"
        Me.SoilMeshUnitLabel.Size = New System.Drawing.Size(174, 27)
        Me.SoilMeshUnitLabel.TabIndex = 261
        Me.SoilMeshUnitLabel.Text = "m"
        Me.SoilMeshUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MeshSettingsGroup
        '
        Me.MeshSettingsGroup.Controls.Add(Me.UserDefinedMeshCheck)
        Me.MeshSettingsGroup.Controls.Add(Me.SoilMeshPanel)
        Me.MeshSettingsGroup.Controls.Add(Me.MeshDiscretizationLabel)
        Me.MeshSettingsGroup.Controls.Add(Me.MeshDiscretizationCombo)
        Me.MeshSettingsGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.MeshSettingsGroup.Location = New System.Drawing.Point(1, 35)
        Me.MeshSettingsGroup.Name = "GroupBox4"
        Me.MeshSettingsGroup.Size = New System.Drawing.Size(1574, 360)
        Me.MeshSettingsGroup.TabIndex = 19
        Me.MeshSettingsGroup.TabStop = False
        Me.MeshSettingsGroup.Text = "Mesh discritization (3D FEM)"
        '
        'UserDefinedMeshCheck
        '
        Me.UserDefinedMeshCheck.AutoSize = False
        Me.UserDefinedMeshCheck.Location = New System.Drawing.Point(17, 258)
        Me.UserDefinedMeshCheck.Name = "chk_userdefinedmesh"
        Me.UserDefinedMeshCheck.Size = New System.Drawing.Size(360, 28)
        Me.UserDefinedMeshCheck.TabIndex = 18
        Me.UserDefinedMeshCheck.Text = "user-defined mesh generation"
        Me.UserDefinedMeshCheck.UseVisualStyleBackColor = False
        '
        'MeshDiscretizationLabel
        '
        Me.MeshDiscretizationLabel.Location = New System.Drawing.Point(26, 42)
        Me.MeshDiscretizationLabel.Name = "Label8"
        Me.MeshDiscretizationLabel.Size = New System.Drawing.Size(397, 42)
        Me.MeshDiscretizationLabel.TabIndex = 15
        Me.MeshDiscretizationLabel.Text = "mesh discritization:"
        Me.MeshDiscretizationLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MeshDiscretizationCombo
        '
        Me.MeshDiscretizationCombo.BackColor = System.Drawing.Color.FromArgb(318, 319, 320)
        Me.MeshDiscretizationCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MeshDiscretizationCombo.Items.AddRange(New Object() {"very rough", "rough", "moderate", "fine", "very fine"})
        Me.MeshDiscretizationCombo.Location = New System.Drawing.Point(431, 66)
        Me.MeshDiscretizationCombo.Name = "cmb_FEA3Dmeshdiscritization"
        Me.MeshDiscretizationCombo.Size = New System.Drawing.Size(381, 67)
        Me.MeshDiscretizationCombo.TabIndex = 1
        '
        'BoundsGroup
        '
        Me.BoundsGroup.Controls.Add(Me.ZMinLabel)
        Me.BoundsGroup.Controls.Add(Me.ZMinTextBox)
        Me.BoundsGroup.Controls.Add(Me.ZMinUnitLabel)
        Me.BoundsGroup.Controls.Add(Me.YMaxLabel)
        Me.BoundsGroup.Controls.Add(Me.YMaxTextBox)
        Me.BoundsGroup.Controls.Add(Me.YMaxUnitLabel)
        Me.BoundsGroup.Controls.Add(Me.YMinLabel)
        Me.BoundsGroup.Controls.Add(Me.YMinTextBox)
        Me.BoundsGroup.Controls.Add(Me.YMinUnitLabel)
        Me.BoundsGroup.Controls.Add(Me.XMaxLabel)
        Me.BoundsGroup.Controls.Add(Me.XMaxTextBox)
        Me.BoundsGroup.Controls.Add(Me.XMaxUnitLabel)
        Me.BoundsGroup.Controls.Add(Me.XMinLabel)
        Me.BoundsGroup.Controls.Add(Me.XMinTextBox)
        Me.BoundsGroup.Controls.Add(Me.XMinUnitLabel)
        Me.BoundsGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BoundsGroup.Location = New System.Drawing.Point(1, 1)
        Me.BoundsGroup.Name = "GroupBox5"
        Me.BoundsGroup.Size = New System.Drawing.Size(1574, 35)
        Me.BoundsGroup.TabIndex = 21
        Me.BoundsGroup.TabStop = False
        Me.BoundsGroup.Text = "Model Boundaries"
        '
        'ZMinLabel
        '
        Me.ZMinLabel.Font = New System.Drawing.Font("Trebuchet MS", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.ZMinLabel.Location = New System.Drawing.Point(70, 396)
        Me.ZMinLabel.Name = "Label6"
        Me.ZMinLabel.Size = New System.Drawing.Size(262, 42)
        Me.ZMinLabel.TabIndex = 312
        Me.ZMinLabel.Text = "bottom limit (z)"
        Me.ZMinLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ZMinTextBox
        '
        Me.ZMinTextBox.BackColor = System.Drawing.Color.FromArgb(444, 444, 169)
        Me.ZMinTextBox.Location = New System.Drawing.Point(405, 396)
        Me.ZMinTextBox.Name = "txt_zmin"
        Me.ZMinTextBox.Size = New System.Drawing.Size(37, 42)
        Me.ZMinTextBox.TabIndex = 292
        Me.ZMinTextBox.Text = "1"
        '
        'ZMinUnitLabel
        '
        Me.ZMinUnitLabel.Location = New System.Drawing.Point(468, 1086)
        Me.ZMinUnitLabel.Name = "Label7"
        Me.ZMinUnitLabel.Size = New System.Drawing.Size(174, 27)
        Me.ZMinUnitLabel.TabIndex = 332
        Me.ZMinUnitLabel.Text = "m"
        Me.ZMinUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'YMaxLabel
        '
        Me.YMaxLabel.Font = New System.Drawing.Font("Trebuchet MS", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.YMaxLabel.Location = New System.Drawing.Point(428, 263)
        Me.YMaxLabel.Name = "Label12"
        Me.YMaxLabel.Size = New System.Drawing.Size(262, 42)
        Me.YMaxLabel.TabIndex = 321
        Me.YMaxLabel.Text = "north limit (Y)"
        Me.YMaxLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'YMaxTextBox
        '
        Me.YMaxTextBox.BackColor = System.Drawing.Color.FromArgb(444, 444, 169)
        Me.YMaxTextBox.Location = New System.Drawing.Point(431, 263)
        Me.YMaxTextBox.Name = "txt_ymax"
        Me.YMaxTextBox.Size = New System.Drawing.Size(37, 42)
        Me.YMaxTextBox.TabIndex = 291
        Me.YMaxTextBox.Text = "1"
        '
        'YMaxUnitLabel
        '
        Me.YMaxUnitLabel.Location = New System.Drawing.Point(320, 306)
        Me.YMaxUnitLabel.Name = "Label11"
        Me.YMaxUnitLabel.Size = New System.Drawing.Size(174, 27)
        Me.YMaxUnitLabel.TabIndex = 334
        Me.YMaxUnitLabel.Text = "m"
        Me.YMaxUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'YMinLabel
        '
        Me.YMinLabel.Font = New System.Drawing.Font("Trebuchet MS", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.YMinLabel.Location = New System.Drawing.Point(70, 263)
        Me.YMinLabel.Name = "Label5"
        Me.YMinLabel.Size = New System.Drawing.Size(262, 42)
        Me.YMinLabel.TabIndex = 286
        Me.YMinLabel.Text = "South limit (y)"
        Me.YMinLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'YMinTextBox
        '
        Me.YMinTextBox.BackColor = System.Drawing.Color.FromArgb(444, 444, 169)
        Me.YMinTextBox.Location = New System.Drawing.Point(405, 263)
        Me.YMinTextBox.Name = "txt_ymin"
        Me.YMinTextBox.Size = New System.Drawing.Size(37, 42)
        Me.YMinTextBox.TabIndex = 342
        Me.YMinTextBox.Text = "1"
        '
        'YMinUnitLabel
        '
        Me.YMinUnitLabel.Location = New System.Drawing.Point(468, 306)
        Me.YMinUnitLabel.Name = "Label14"
        Me.YMinUnitLabel.Size = New System.Drawing.Size(174, 27)
        Me.YMinUnitLabel.TabIndex = 288
        Me.YMinUnitLabel.Text = "m"
        Me.YMinUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'XMaxLabel
        '
        Me.XMaxLabel.Font = New System.Drawing.Font("Trebuchet MS", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.XMaxLabel.Location = New System.Drawing.Point(428, 72)
        Me.XMaxLabel.Name = "Label13"
        Me.XMaxLabel.Size = New System.Drawing.Size(262, 42)
        Me.XMaxLabel.TabIndex = 290
        Me.XMaxLabel.Text = "east limit (x)"
        Me.XMaxLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'XMaxTextBox
        '
        Me.XMaxTextBox.BackColor = System.Drawing.Color.FromArgb(444, 444, 169)
        Me.XMaxTextBox.Location = New System.Drawing.Point(431, 72)
        Me.XMaxTextBox.Name = "txt_xmax"
        Me.XMaxTextBox.Size = New System.Drawing.Size(37, 42)
        Me.XMaxTextBox.TabIndex = 296
        Me.XMaxTextBox.Text = "1"
        '
        'XMaxUnitLabel
        '
        Me.XMaxUnitLabel.Location = New System.Drawing.Point(320, 73)
        Me.XMaxUnitLabel.Name = "Label17"
        Me.XMaxUnitLabel.Size = New System.Drawing.Size(174, 27)
        Me.XMaxUnitLabel.TabIndex = 294
        Me.XMaxUnitLabel.Text = "m"
        Me.XMaxUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'XMinLabel
        '
        Me.XMinLabel.Font = New System.Drawing.Font("Trebuchet MS", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.XMinLabel.Location = New System.Drawing.Point(70, 70)
        Me.XMinLabel.Name = "Label16"
        Me.XMinLabel.Size = New System.Drawing.Size(262, 42)
        Me.XMinLabel.TabIndex = 298
        Me.XMinLabel.Text = "west limit (x)"
        Me.XMinLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'XMinTextBox
        '
        Me.XMinTextBox.BackColor = System.Drawing.Color.FromArgb(444, 444, 169)
        Me.XMinTextBox.Location = New System.Drawing.Point(405, 72)
        Me.XMinTextBox.Name = "txt_xmin"
        Me.XMinTextBox.Size = New System.Drawing.Size(37, 42)
        Me.XMinTextBox.TabIndex = 293
        Me.XMinTextBox.Text = "1"
        '
        'XMinUnitLabel
        '
        Me.XMinUnitLabel.Location = New System.Drawing.Point(468, 73)
        Me.XMinUnitLabel.Name = "Label15"
        Me.XMinUnitLabel.Size = New System.Drawing.Size(174, 27)
        Me.XMinUnitLabel.TabIndex = 390
        Me.XMinUnitLabel.Text = "m"
        Me.XMinUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CohesionGroup
        '
        Me.CohesionGroup.Controls.Add(Me.CohesionUnitLabel)
        Me.CohesionGroup.Controls.Add(Me.MinCohesionTextBox)
        Me.CohesionGroup.Controls.Add(Me.MinCohesionLabel)
        Me.CohesionGroup.Dock = System.Windows.Forms.DockStyle.Right
        Me.CohesionGroup.Location = New System.Drawing.Point(1528, 1)
        Me.CohesionGroup.Name = "FormGroupBox19"
        Me.CohesionGroup.Size = New System.Drawing.Size(391, 261)
        Me.CohesionGroup.TabIndex = 80
        Me.CohesionGroup.TabStop = False
        Me.CohesionGroup.Text = "Cohesion and soil suction"
        Me.CohesionGroup.Visible = False
        '
        'CohesionUnitLabel
        '
        Me.CohesionUnitLabel.Location = New System.Drawing.Point(397, 69)
        Me.CohesionUnitLabel.Name = "FormLabel61"
        Me.CohesionUnitLabel.Size = New System.Drawing.Size(77, 14)
        Me.CohesionUnitLabel.TabIndex = 70
        Me.CohesionUnitLabel.Text = "kN/m2"
        Me.CohesionUnitLabel.TextAlignment = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MinCohesionTextBox
        '
        Me.MinCohesionTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.MinCohesionTextBox.Id = "11768"
        Me.MinCohesionTextBox.Location = New System.Drawing.Point(309, 68)
        Me.MinCohesionTextBox.Name = "txt_cmin"
        Me.MinCohesionTextBox.Size = New System.Drawing.Size(390, 67)
        Me.MinCohesionTextBox.TabIndex = 69
        Me.MinCohesionTextBox.TextEditorWidth = 54
        '
        'MinCohesionLabel
        '
        Me.MinCohesionLabel.Location = New System.Drawing.Point(24, 68)
        Me.MinCohesionLabel.Name = "FormLabel55"
        Me.MinCohesionLabel.Size = New System.Drawing.Size(1087, 14)
        Me.MinCohesionLabel.TabIndex = 68
        Me.MinCohesionLabel.Text = "minimum cohesion"
        Me.MinCohesionLabel.TextAlignment = System.Drawing.ContentAlignment.MiddleLeft
        '
        'UseMinCohesionCheck
        '
        Me.UseMinCohesionCheck.BackColor = System.Drawing.Color.Transparent
        Me.UseMinCohesionCheck.Dock = System.Windows.Forms.DockStyle.Left
        Me.UseMinCohesionCheck.Location = New System.Drawing.Point(1, 1)
        Me.UseMinCohesionCheck.Name = "CHK_UseMinC"
        Me.UseMinCohesionCheck.Size = New System.Drawing.Size(1103, 261)
        Me.UseMinCohesionCheck.TabIndex = 79
        Me.UseMinCohesionCheck.Text = "Use minimum cohesion during analyses"
        Me.UseMinCohesionCheck.UseVisualStyleBackColor = False
        '
        'CohesionPanel
        '
        Me.CohesionPanel.Controls.Add(Me.UseMinCohesionCheck)
        Me.CohesionPanel.Controls.Add(Me.CohesionGroup)
        Me.CohesionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CohesionPanel.Location = New System.Drawing.Point(1, 2278)
        Me.CohesionPanel.Name = "Panel2"
        Me.CohesionPanel.Size = New System.Drawing.Size(1574, 261)
        Me.CohesionPanel.TabIndex = 81
        '
        'WallSegmentsPanel
        '
        Me.WallSegmentsPanel.Controls.Add(Me.WallSegmentsSingleCheck)
        Me.WallSegmentsPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.WallSegmentsPanel.Location = New System.Drawing.Point(1, 2085)
        Me.WallSegmentsPanel.Name = "Panel3"
        Me.WallSegmentsPanel.Size = New System.Drawing.Size(1574, 82)
        Me.WallSegmentsPanel.TabIndex = 82
        '
        'WallSegmentsSingleCheck
        '
        Me.WallSegmentsSingleCheck.AutoSize = False
        Me.WallSegmentsSingleCheck.Location = New System.Drawing.Point(17, 17)
        Me.WallSegmentsSingleCheck.Name = "ChkModelWallsAsSingleItem"
        Me.WallSegmentsSingleCheck.Size = New System.Drawing.Size(1593, 28)
        Me.WallSegmentsSingleCheck.TabIndex = 1
        Me.WallSegmentsSingleCheck.Text = "model wall segments as continious items"
        Me.WallSegmentsSingleCheck.UseVisualStyleBackColor = False
        '
        'FRM_projectProperties3DFEM
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(318, 319, 320)
        Me.ClientSize = New System.Drawing.Size(1574, 2145)
        Me.Controls.Add(Me.WallSegmentsPanel)
        Me.Controls.Add(Me.CohesionPanel)
        Me.Controls.Add(Me.MeshGroup)
        Me.Controls.Add(Me.K0Group)
        Me.Controls.Add(Me.ButtonsGroup)
        Me.Controls.Add(Me.MeshSettingsGroup)
        Me.Controls.Add(Me.BoundsGroup)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.Name = "FRM_projectProperties3DFEM"
        Me.ShowIcon = True
        Me.Text = "Project Properties"
        Me.MeshGroup.ResumeLayout(False)
        Me.K0Group.ResumeLayout(False)
        Me.ButtonsGroup.ResumeLayout(False)
        Me.SoilMeshPanel.ResumeLayout(False)
        Me.SoilMeshPanel.PerformLayout()
        Me.MeshSettingsGroup.ResumeLayout(False)
        Me.MeshSettingsGroup.PerformLayout()
        Me.BoundsGroup.ResumeLayout(False)
        Me.BoundsGroup.PerformLayout()
        Me.CohesionGroup.ResumeLayout(False)
        Me.CohesionGroup.PerformLayout()
        Me.CohesionPanel.ResumeLayout(False)
        Me.WallSegmentsPanel.ResumeLayout(False)
        Me.WallSegmentsPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MeshGroup As GroupBox
    Friend WithEvents MeshLabel As Label
    Friend WithEvents HardeningSolutionCombo As ComboBox
    Friend WithEvents K0Group As GroupBox
    Friend WithEvents EnableK0Check As CheckBox
    Friend WithEvents K0Label As Label
    Friend WithEvents K0Combo As ComboBox
    Friend WithEvents ButtonsGroup As GroupBox
    Friend WithEvents CancelActionButton As Button
    Friend WithEvents OkActionButton As Button
    Friend WithEvents SoilMeshPanel As Panel
    Friend WithEvents SoilMeshLabel As Label
    Friend WithEvents SoilMeshTextBox As TextBox
    Friend WithEvents SoilMeshUnitLabel As Label
    Friend WithEvents MeshSettingsGroup As GroupBox
    Friend WithEvents UserDefinedMeshCheck As CheckBox
    Friend WithEvents MeshDiscretizationLabel As Label
    Friend WithEvents MeshDiscretizationCombo As ComboBox
    Friend WithEvents BoundsGroup As GroupBox
    Friend WithEvents ZMinLabel As Label
    Friend WithEvents ZMinTextBox As TextBox
    Friend WithEvents ZMinUnitLabel As Label
    Friend WithEvents YMaxLabel As Label
    Friend WithEvents YMaxTextBox As TextBox
    Friend WithEvents YMaxUnitLabel As Label
    Friend WithEvents YMinLabel As Label
    Friend WithEvents YMinTextBox As TextBox
    Friend WithEvents YMinUnitLabel As Label
    Friend WithEvents XMaxLabel As Label
    Friend WithEvents XMaxTextBox As TextBox
    Friend WithEvents XMaxUnitLabel As Label
    Friend WithEvents XMinLabel As Label
    Friend WithEvents XMinTextBox As TextBox
    Friend WithEvents XMinUnitLabel As Label
    Friend WithEvents CohesionGroup As GroupBox
    Friend WithEvents CohesionUnitLabel As Elegant.Ui.Label
    Friend WithEvents MinCohesionTextBox As Elegant.Ui.TextBox
    Friend WithEvents MinCohesionLabel As Elegant.Ui.Label
    Friend WithEvents UseMinCohesionCheck As CheckBox
    Friend WithEvents CohesionPanel As Panel
    Friend WithEvents WallSegmentsPanel As Panel
    Friend WithEvents WallSegmentsSingleCheck As CheckBox
End Class
