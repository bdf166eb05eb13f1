Partial Class FRM_EditSurfaceLoad
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_EditSurfaceLoad))
        Me.KeepBehindLabel = New System.Windows.Forms.Label()
        Me.KeepBehindUnitLabel = New System.Windows.Forms.Label()
        Me.KeepBehindTextBox = New System.Windows.Forms.TextBox()
        Me.KeepFromWallCheck = New System.Windows.Forms.CheckBox()
        Me.StageZUnitLabel = New System.Windows.Forms.Label()
        Me.ZUnitLabel = New System.Windows.Forms.Label()
        Me.StageZ1Label = New System.Windows.Forms.Label()
        Me.StageZ1TextBox = New System.Windows.Forms.TextBox()
        Me.StageX1Label = New System.Windows.Forms.Label()
        Me.StageX1TextBox = New System.Windows.Forms.TextBox()
        Me.Z1Label = New System.Windows.Forms.Label()
        Me.Z1TextBox = New System.Windows.Forms.TextBox()
        Me.X1Label = New System.Windows.Forms.Label()
        Me.X1TextBox = New System.Windows.Forms.TextBox()
        Me.IsActiveCheck = New System.Windows.Forms.CheckBox()
        Me.AllStagesRadio = New System.Windows.Forms.RadioButton()
        Me.ToStageTextBox = New System.Windows.Forms.TextBox()
        Me.FromStageTextBox = New System.Windows.Forms.TextBox()
        Me.CurrentStageRadio = New System.Windows.Forms.RadioButton()
        Me.RangeStagesRadio = New System.Windows.Forms.RadioButton()
        Me.SurfaceCheck = New System.Windows.Forms.CheckBox()
        Me.StageXEndUnitLabel = New System.Windows.Forms.Label()
        Me.StageXUnitLabel = New System.Windows.Forms.Label()
        Me.StageZ2Label = New System.Windows.Forms.Label()
        Me.StageZ2TextBox = New System.Windows.Forms.TextBox()
        Me.StageX2Label = New System.Windows.Forms.Label()
        Me.StageX2TextBox = New System.Windows.Forms.TextBox()
        Me.Z2Label = New System.Windows.Forms.Label()
        Me.Z2TextBox = New System.Windows.Forms.TextBox()
        Me.X2Label = New System.Windows.Forms.Label()
        Me.X2TextBox = New System.Windows.Forms.TextBox()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.WallInfoLabel = New System.Windows.Forms.Label()
        Me.ButtonPanel = New Elegant.Ui.Panel()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.FrameSkinner = New Elegant.Ui.FormFrameSkinner()
        Me.CoordinatesGroup = New System.Windows.Forms.GroupBox()
        Me.StageStartGroup = New System.Windows.Forms.GroupBox()
        Me.WallPositionGroup = New System.Windows.Forms.GroupBox()
        Me.KeepBehindGroup = New System.Windows.Forms.GroupBox()
        Me.StageEndGroup = New System.Windows.Forms.GroupBox()
        Me.StageEndValuesGroup = New System.Windows.Forms.GroupBox()
        Me.WallEndGroup = New System.Windows.Forms.GroupBox()
        Me.StageValuesGroup = New System.Windows.Forms.GroupBox()
        Me.FieldOptionsGroup = New System.Windows.Forms.GroupBox()
        Me.CutOffCheck = New System.Windows.Forms.CheckBox()
        Me.FieldSurchargeCheck = New System.Windows.Forms.CheckBox()
        Me.TemporaryRadio = New Elegant.Ui.RadioButton()
        Me.PermanentRadio = New Elegant.Ui.RadioButton()
        Me.SurfaceGroup = New System.Windows.Forms.GroupBox()
        Me.NameGroup = New System.Windows.Forms.GroupBox()
        Me.NameTextBox = New System.Windows.Forms.TextBox()
        Me.TypeGroup = New System.Windows.Forms.GroupBox()
        Me.LoadTypeCombo = New System.Windows.Forms.ComboBox()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ButtonPanel.SuspendLayout()
        Me.CoordinatesGroup.SuspendLayout()
        Me.StageStartGroup.SuspendLayout()
        Me.WallPositionGroup.SuspendLayout()
        Me.KeepBehindGroup.SuspendLayout()
        Me.StageEndGroup.SuspendLayout()
        Me.StageEndValuesGroup.SuspendLayout()
        Me.WallEndGroup.SuspendLayout()
        Me.StageValuesGroup.SuspendLayout()
        Me.FieldOptionsGroup.SuspendLayout()
        Me.SurfaceGroup.SuspendLayout()
        Me.NameGroup.SuspendLayout()
        Me.TypeGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'KeepBehindLabel
        '
        Me.KeepBehindLabel.Location = New System.Drawing.Point(343, 66)
        Me.KeepBehindLabel.Name = "Label33"
        Me.KeepBehindLabel.Size = New System.Drawing.Size(331, 27)
        Me.KeepBehindLabel.TabIndex = 17
        Me.KeepBehindLabel.Text = "Not permitted on wall"
        '
        'KeepBehindUnitLabel
        '
        Me.KeepBehindUnitLabel.Location = New System.Drawing.Point(1096, 66)
        Me.KeepBehindUnitLabel.Name = "Label32"
        Me.KeepBehindUnitLabel.Size = New System.Drawing.Size(37, 27)
        Me.KeepBehindUnitLabel.TabIndex = 16
        Me.KeepBehindUnitLabel.Text = "m"
        '
        'KeepBehindTextBox
        '
        Me.KeepBehindTextBox.Location = New System.Drawing.Point(389, 66)
        Me.KeepBehindTextBox.Name = "TXTkeepBack"
        Me.KeepBehindTextBox.Size = New System.Drawing.Size(174, 42)
        Me.KeepBehindTextBox.TabIndex = 15
        '
        'KeepFromWallCheck
        '
        Me.KeepFromWallCheck.Location = New System.Drawing.Point(17, 66)
        Me.KeepFromWallCheck.Name = "CHKkeepInFrontOfTheWall"
        Me.KeepFromWallCheck.Size = New System.Drawing.Size(351, 14)
        Me.KeepFromWallCheck.TabIndex = 1
        Me.KeepFromWallCheck.Text = "Keep in front of the wall"
        '
        'StageZUnitLabel
        '
        Me.StageZUnitLabel.Location = New System.Drawing.Point(403, 258)
        Me.StageZUnitLabel.Name = "Label42"
        Me.StageZUnitLabel.Size = New System.Drawing.Size(76, 27)
        Me.StageZUnitLabel.TabIndex = 16
        Me.StageZUnitLabel.Text = "kN/m"
        Me.StageZUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ZUnitLabel
        '
        Me.ZUnitLabel.Location = New System.Drawing.Point(403, 66)
        Me.ZUnitLabel.Name = "Label41"
        Me.ZUnitLabel.Size = New System.Drawing.Size(76, 27)
        Me.ZUnitLabel.TabIndex = 15
        Me.ZUnitLabel.Text = "kN/m"
        Me.ZUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'StageZ1Label
        '
        Me.StageZ1Label.Location = New System.Drawing.Point(19, 258)
        Me.StageZ1Label.Name = "Label43"
        Me.StageZ1Label.Size = New System.Drawing.Size(70, 27)
        Me.StageZ1Label.TabIndex = 2
        Me.StageZ1Label.Text = "Pz : "
        Me.StageZ1Label.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'StageZ1TextBox
        '
        Me.StageZ1TextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.StageZ1TextBox.Location = New System.Drawing.Point(77, 258)
        Me.StageZ1TextBox.Name = "TXTPz"
        Me.StageZ1TextBox.Size = New System.Drawing.Size(331, 42)
        Me.StageZ1TextBox.TabIndex = 3
        '
        'StageX1Label
        '
        Me.StageX1Label.Location = New System.Drawing.Point(19, 66)
        Me.StageX1Label.Name = "Label44"
        Me.StageX1Label.Size = New System.Drawing.Size(70, 27)
        Me.StageX1Label.TabIndex = 0
        Me.StageX1Label.Text = "Px : "
        Me.StageX1Label.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'StageX1TextBox
        '
        Me.StageX1TextBox.Location = New System.Drawing.Point(77, 66)
        Me.StageX1TextBox.Name = "TXTPx"
        Me.StageX1TextBox.Size = New System.Drawing.Size(331, 42)
        Me.StageX1TextBox.TabIndex = 1
        '
        'Z1Label
        '
        Me.Z1Label.Location = New System.Drawing.Point(19, 37)
        Me.Z1Label.Name = "Label45"
        Me.Z1Label.Size = New System.Drawing.Size(70, 27)
        Me.Z1Label.TabIndex = 2
        Me.Z1Label.Text = "Z : "
        Me.Z1Label.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Z1TextBox
        '
        Me.Z1TextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Z1TextBox.Location = New System.Drawing.Point(77, 37)
        Me.Z1TextBox.Name = "TXTZ"
        Me.Z1TextBox.Size = New System.Drawing.Size(331, 42)
        Me.Z1TextBox.TabIndex = 3
        '
        'X1Label
        '
        Me.X1Label.Location = New System.Drawing.Point(19, 27)
        Me.X1Label.Name = "Label46"
        Me.X1Label.Size = New System.Drawing.Size(70, 27)
        Me.X1Label.TabIndex = 0
        Me.X1Label.Text = "X : "
        Me.X1Label.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'X1TextBox
        '
        Me.X1TextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.X1TextBox.Location = New System.Drawing.Point(77, 66)
        Me.X1TextBox.Name = "TXTX"
        Me.X1TextBox.Size = New System.Drawing.Size(331, 42)
        Me.X1TextBox.TabIndex = 1
        '
        'IsActiveCheck
        '
        Me.IsActiveCheck.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(1, Byte))
        Me.IsActiveCheck.Location = New System.Drawing.Point(17, 25)
        Me.IsActiveCheck.Name = "CHK_Active"
        Me.IsActiveCheck.Size = New System.Drawing.Size(801, 14)
        Me.IsActiveCheck.TabIndex = 69
        Me.IsActiveCheck.Text = "Active stage"
        '
        'AllStagesRadio
        '
        Me.AllStagesRadio.Checked = False
        Me.AllStagesRadio.Location = New System.Drawing.Point(17, 66)
        Me.AllStagesRadio.Name = "RadioButtonAll"
        Me.AllStagesRadio.Size = New System.Drawing.Size(364, 14)
        Me.AllStagesRadio.TabIndex = 15
        Me.AllStagesRadio.TabStop = False
        Me.AllStagesRadio.Text = "Apply to all stages"
        '
        'ToStageTextBox
        '
        Me.ToStageTextBox.Location = New System.Drawing.Point(343, 80)
        Me.ToStageTextBox.Name = "TextPrestressToValue"
        Me.ToStageTextBox.Size = New System.Drawing.Size(174, 42)
        Me.ToStageTextBox.TabIndex = 2
        '
        'FromStageTextBox
        '
        Me.FromStageTextBox.Enabled = False
        Me.FromStageTextBox.Location = New System.Drawing.Point(389, 80)
        Me.FromStageTextBox.Name = "TextPrestressFromValue"
        Me.FromStageTextBox.Size = New System.Drawing.Size(174, 42)
        Me.FromStageTextBox.TabIndex = 3
        Me.FromStageTextBox.Text = "1"
        '
        'CurrentStageRadio
        '
        Me.CurrentStageRadio.Location = New System.Drawing.Point(389, 14)
        Me.CurrentStageRadio.Name = "RB_CurrentStage"
        Me.CurrentStageRadio.Size = New System.Drawing.Size(1068, 14)
        Me.CurrentStageRadio.TabIndex = 1
        Me.CurrentStageRadio.Text = "Only current stage"
        '
        'RangeStagesRadio
        '
        Me.RangeStagesRadio.Location = New System.Drawing.Point(17, 81)
        Me.RangeStagesRadio.Name = "RB_PrestFromTo"
        Me.RangeStagesRadio.Size = New System.Drawing.Size(450, 14)
        Me.RangeStagesRadio.TabIndex = 0
        Me.RangeStagesRadio.Text = "Some stages (from-to):"
        '
        'SurfaceCheck
        '
        Me.SurfaceCheck.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(1, Byte))
        Me.SurfaceCheck.Location = New System.Drawing.Point(21, 14)
        Me.SurfaceCheck.Name = "CHKSurface"
        Me.SurfaceCheck.Size = New System.Drawing.Size(299, 14)
        Me.SurfaceCheck.TabIndex = 76
        Me.SurfaceCheck.Text = "Surface"
        '
        'StageXEndUnitLabel
        '
        Me.StageXEndUnitLabel.Location = New System.Drawing.Point(35, 172)
        Me.StageXEndUnitLabel.Name = "Label26"
        Me.StageXEndUnitLabel.Size = New System.Drawing.Size(76, 27)
        Me.StageXEndUnitLabel.TabIndex = 16
        Me.StageXEndUnitLabel.Text = "kN/m"
        Me.StageXEndUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'StageXUnitLabel
        '
        Me.StageXUnitLabel.Location = New System.Drawing.Point(35, 14)
        Me.StageXUnitLabel.Name = "Label27"
        Me.StageXUnitLabel.Size = New System.Drawing.Size(76, 27)
        Me.StageXUnitLabel.TabIndex = 15
        Me.StageXUnitLabel.Text = "kN/m"
        Me.StageXUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'StageZ2Label
        '
        Me.StageZ2Label.Location = New System.Drawing.Point(25, 172)
        Me.StageZ2Label.Name = "Label28"
        Me.StageZ2Label.Size = New System.Drawing.Size(70, 27)
        Me.StageZ2Label.TabIndex = 2
        Me.StageZ2Label.Text = "pz1 : "
        Me.StageZ2Label.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'StageZ2TextBox
        '
        Me.StageZ2TextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.StageZ2TextBox.Location = New System.Drawing.Point(256, 172)
        Me.StageZ2TextBox.Name = "TXTpz2"
        Me.StageZ2TextBox.Size = New System.Drawing.Size(331, 42)
        Me.StageZ2TextBox.TabIndex = 3
        '
        'StageX2Label
        '
        Me.StageX2Label.Location = New System.Drawing.Point(25, 14)
        Me.StageX2Label.Name = "Label29"
        Me.StageX2Label.Size = New System.Drawing.Size(70, 27)
        Me.StageX2Label.TabIndex = 0
        Me.StageX2Label.Text = "px1 : "
        Me.StageX2Label.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'StageX2TextBox
        '
        Me.StageX2TextBox.Location = New System.Drawing.Point(256, 14)
        Me.StageX2TextBox.Name = "TXTpx2"
        Me.StageX2TextBox.Size = New System.Drawing.Size(331, 42)
        Me.StageX2TextBox.TabIndex = 1
        '
        'Z2Label
        '
        Me.Z2Label.Location = New System.Drawing.Point(25, 37)
        Me.Z2Label.Name = "Label30"
        Me.Z2Label.Size = New System.Drawing.Size(70, 27)
        Me.Z2Label.TabIndex = 2
        Me.Z2Label.Text = "z2 : "
        Me.Z2Label.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Z2TextBox
        '
        Me.Z2TextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Z2TextBox.Location = New System.Drawing.Point(256, 37)
        Me.Z2TextBox.Name = "TXTz2"
        Me.Z2TextBox.Size = New System.Drawing.Size(331, 42)
        Me.Z2TextBox.TabIndex = 3
        '
        'X2Label
        '
        Me.X2Label.Location = New System.Drawing.Point(25, 27)
        Me.X2Label.Name = "Label31"
        Me.X2Label.Size = New System.Drawing.Size(70, 27)
        Me.X2Label.TabIndex = 0
        Me.X2Label.Text = "x2 : "
        Me.X2Label.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'X2TextBox
        '
        Me.X2TextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.X2TextBox.Location = New System.Drawing.Point(256, 27)
        Me.X2TextBox.Name = "TXTx2"
        Me.X2TextBox.Size = New System.Drawing.Size(331, 42)
        Me.X2TextBox.TabIndex = 1
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'WallInfoLabel
        '
        Me.WallInfoLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.WallInfoLabel.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.WallInfoLabel.Location = New System.Drawing.Point(21, 2)
        Me.WallInfoLabel.Name = "WallInfoLabel"
        Me.WallInfoLabel.Size = New System.Drawing.Size(893, 69)
        Me.WallInfoLabel.TabIndex = 78
        Me.WallInfoLabel.Text = "Translated: active stage="
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.CancelButton)
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Controls.Add(Me.WallInfoLabel)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(1, 2117)
        Me.ButtonPanel.Name = "Panel1"
        Me.ButtonPanel.Size = New System.Drawing.Size(353, 77)
        Me.ButtonPanel.TabIndex = 259
        Me.ButtonPanel.Text = "Panel1"
        '
        'CancelButton
        '
        Me.CancelButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.CancelButton.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.CancelButton.Location = New System.Drawing.Point(438, 2)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(379, 69)
        Me.CancelButton.TabIndex = 173
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'OkButton
        '
        Me.OkButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.OkButton.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.OkButton.Location = New System.Drawing.Point(1520, 2)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(379, 69)
        Me.OkButton.TabIndex = 260
        Me.OkButton.Text = "OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'FrameSkinner
        '
        Me.FrameSkinner.Form = Me
        '
        'CoordinatesGroup
        '
        Me.CoordinatesGroup.Controls.Add(Me.StageStartGroup)
        Me.CoordinatesGroup.Controls.Add(Me.WallPositionGroup)
        Me.CoordinatesGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.CoordinatesGroup.Location = New System.Drawing.Point(15, 1086)
        Me.CoordinatesGroup.Name = "CoordinatesGroup"
        Me.CoordinatesGroup.Size = New System.Drawing.Size(352, 44)
        Me.CoordinatesGroup.TabIndex = 260
        Me.CoordinatesGroup.TabStop = True
        Me.CoordinatesGroup.Text = "Load uppper left corner (qZ1, qX1)"
        '
        'StageStartGroup
        '
        Me.StageStartGroup.Controls.Add(Me.StageX1TextBox)
        Me.StageStartGroup.Controls.Add(Me.StageZUnitLabel)
        Me.StageStartGroup.Controls.Add(Me.StageX1Label)
        Me.StageStartGroup.Controls.Add(Me.StageZ1Label)
        Me.StageStartGroup.Controls.Add(Me.ZUnitLabel)
        Me.StageStartGroup.Controls.Add(Me.StageZ1TextBox)
        Me.StageStartGroup.Dock = System.Windows.Forms.DockStyle.Left
        Me.StageStartGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.StageStartGroup.Location = New System.Drawing.Point(2, 364)
        Me.StageStartGroup.Name = "StageStartGroup"
        Me.StageStartGroup.Size = New System.Drawing.Size(63, 292)
        Me.StageStartGroup.TabIndex = 261
        Me.StageStartGroup.TabStop = True
        Me.StageStartGroup.Text = "qZ1"
        '
        'WallPositionGroup
        '
        Me.WallPositionGroup.Controls.Add(Me.X1TextBox)
        Me.WallPositionGroup.Controls.Add(Me.Z1Label)
        Me.WallPositionGroup.Controls.Add(Me.Z1TextBox)
        Me.WallPositionGroup.Controls.Add(Me.X1Label)
        Me.WallPositionGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WallPositionGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.WallPositionGroup.Location = New System.Drawing.Point(2, 27)
        Me.WallPositionGroup.Name = "WallPositionGroup"
        Me.WallPositionGroup.Size = New System.Drawing.Size(63, 291)
        Me.WallPositionGroup.TabIndex = 173
        Me.WallPositionGroup.TabStop = True
        Me.WallPositionGroup.Text = "qX1"
        '
        'KeepBehindGroup
        '
        Me.KeepBehindGroup.Controls.Add(Me.KeepBehindLabel)
        Me.KeepBehindGroup.Controls.Add(Me.KeepBehindTextBox)
        Me.KeepBehindGroup.Controls.Add(Me.KeepBehindUnitLabel)
        Me.KeepBehindGroup.Controls.Add(Me.KeepFromWallCheck)
        Me.KeepBehindGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.KeepBehindGroup.Location = New System.Drawing.Point(3274, 1539)
        Me.KeepBehindGroup.Name = "KeepBehindGroup"
        Me.KeepBehindGroup.Size = New System.Drawing.Size(2091, 172)
        Me.KeepBehindGroup.TabIndex = 173
        Me.KeepBehindGroup.TabStop = True
        Me.KeepBehindGroup.Text = "Keep in front of the wall"
        Me.KeepBehindGroup.Visible = True
        '
        'StageEndGroup
        '
        Me.StageEndGroup.Controls.Add(Me.StageEndValuesGroup)
        Me.StageEndGroup.Controls.Add(Me.WallEndGroup)
        Me.StageEndGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.StageEndGroup.Location = New System.Drawing.Point(1520, 1086)
        Me.StageEndGroup.Name = "StageEndGroup"
        Me.StageEndGroup.Size = New System.Drawing.Size(435, 44)
        Me.StageEndGroup.TabIndex = 261
        Me.StageEndGroup.TabStop = True
        Me.StageEndGroup.Text = "Load lower right end (qZ2, qX2)"
        '
        'StageEndValuesGroup
        '
        Me.StageEndValuesGroup.Controls.Add(Me.StageXEndUnitLabel)
        Me.StageEndValuesGroup.Controls.Add(Me.StageX2TextBox)
        Me.StageEndValuesGroup.Controls.Add(Me.StageX2Label)
        Me.StageEndValuesGroup.Controls.Add(Me.StageZ2TextBox)
        Me.StageEndValuesGroup.Controls.Add(Me.StageXUnitLabel)
        Me.StageEndValuesGroup.Controls.Add(Me.StageZ2Label)
        Me.StageEndValuesGroup.Dock = System.Windows.Forms.DockStyle.Left
        Me.StageEndValuesGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.StageEndValuesGroup.Location = New System.Drawing.Point(2, 364)
        Me.StageEndValuesGroup.Name = "StageEndValuesGroup"
        Me.StageEndValuesGroup.Size = New System.Drawing.Size(61, 292)
        Me.StageEndValuesGroup.TabIndex = 261
        Me.StageEndValuesGroup.TabStop = True
        Me.StageEndValuesGroup.Text = "qZ1"
        '
        'WallEndGroup
        '
        Me.WallEndGroup.Controls.Add(Me.Z2Label)
        Me.WallEndGroup.Controls.Add(Me.X2TextBox)
        Me.WallEndGroup.Controls.Add(Me.X2Label)
        Me.WallEndGroup.Controls.Add(Me.Z2TextBox)
        Me.WallEndGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WallEndGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.WallEndGroup.Location = New System.Drawing.Point(2, 27)
        Me.WallEndGroup.Name = "WallEndGroup"
        Me.WallEndGroup.Size = New System.Drawing.Size(61, 291)
        Me.WallEndGroup.TabIndex = 173
        Me.WallEndGroup.TabStop = True
        Me.WallEndGroup.Text = "qX1"
        '
        'StageValuesGroup
        '
        Me.StageValuesGroup.Controls.Add(Me.FromStageTextBox)
        Me.StageValuesGroup.Controls.Add(Me.AllStagesRadio)
        Me.StageValuesGroup.Controls.Add(Me.CurrentStageRadio)
        Me.StageValuesGroup.Controls.Add(Me.ToStageTextBox)
        Me.StageValuesGroup.Controls.Add(Me.RangeStagesRadio)
        Me.StageValuesGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.StageValuesGroup.Location = New System.Drawing.Point(15, 1558)
        Me.StageValuesGroup.Name = "StageValuesGroup"
        Me.StageValuesGroup.Size = New System.Drawing.Size(2091, 342)
        Me.StageValuesGroup.TabIndex = 174
        Me.StageValuesGroup.TabStop = True
        Me.StageValuesGroup.Text = "Prestress"
        '
        'FieldOptionsGroup
        '
        Me.FieldOptionsGroup.Controls.Add(Me.CutOffCheck)
        Me.FieldOptionsGroup.Controls.Add(Me.FieldSurchargeCheck)
        Me.FieldOptionsGroup.Controls.Add(Me.TemporaryRadio)
        Me.FieldOptionsGroup.Controls.Add(Me.PermanentRadio)
        Me.FieldOptionsGroup.Controls.Add(Me.SurfaceCheck)
        Me.FieldOptionsGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.FieldOptionsGroup.Location = New System.Drawing.Point(15, 891)
        Me.FieldOptionsGroup.Name = "FieldOptionsGroup"
        Me.FieldOptionsGroup.Size = New System.Drawing.Size(2091, 1086)
        Me.FieldOptionsGroup.TabIndex = 262
        Me.FieldOptionsGroup.TabStop = True
        Me.FieldOptionsGroup.Text = "Type"
        '
        'CutOffCheck
        '
        Me.CutOffCheck.Location = New System.Drawing.Point(21, 293)
        Me.CutOffCheck.Name = "CutOffCheck"
        Me.CutOffCheck.Size = New System.Drawing.Size(456, 42)
        Me.CutOffCheck.TabIndex = 82
        Me.CutOffCheck.Text = "Cut surcharge above existing terrain"
        '
        'FieldSurchargeCheck
        '
        Me.FieldSurchargeCheck.Enabled = True
        Me.FieldSurchargeCheck.Location = New System.Drawing.Point(21, 81)
        Me.FieldSurchargeCheck.Name = "FieldSurchargeCheck"
        Me.FieldSurchargeCheck.Size = New System.Drawing.Size(1100, 28)
        Me.FieldSurchargeCheck.TabIndex = 81
        Me.FieldSurchargeCheck.Text = "Apply as a field surcharge (stays live while following loads)"
        '
        'TemporaryRadio
        '
        Me.TemporaryRadio.Checked = False
        Me.TemporaryRadio.Id = "TXTslide"
        Me.TemporaryRadio.Location = New System.Drawing.Point(404, 80)
        Me.TemporaryRadio.Name = "TemporaryRadio"
        Me.TemporaryRadio.RadioGroupName = "RadioGroupScroll"
        Me.TemporaryRadio.Size = New System.Drawing.Size(30, 28)
        Me.TemporaryRadio.TabIndex = 80
        Me.TemporaryRadio.Text = "RadioButton5"
        Me.TemporaryRadio.WordWrap = False
        '
        'PermanentRadio
        '
        Me.PermanentRadio.Id = "Label39"
        Me.PermanentRadio.Location = New System.Drawing.Point(404, 25)
        Me.PermanentRadio.Name = "PermanentRadio"
        Me.PermanentRadio.RadioGroupName = "RadioGroupScroll"
        Me.PermanentRadio.Size = New System.Drawing.Size(1517, 66)
        Me.PermanentRadio.TabIndex = 79
        Me.PermanentRadio.Text = "Regular point loads (vertical and horizontal)"
        Me.PermanentRadio.WordWrap = False
        '
        'SurfaceGroup
        '
        Me.SurfaceGroup.Controls.Add(Me.IsActiveCheck)
        Me.SurfaceGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.SurfaceGroup.Location = New System.Drawing.Point(15, 1575)
        Me.SurfaceGroup.Name = "SurfaceGroup"
        Me.SurfaceGroup.Size = New System.Drawing.Size(2091, 78)
        Me.SurfaceGroup.TabIndex = 54
        Me.SurfaceGroup.TabStop = True
        Me.SurfaceGroup.Text = "Active phase"
        '
        'NameGroup
        '
        Me.NameGroup.Controls.Add(Me.NameTextBox)
        Me.NameGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.NameGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.NameGroup.Location = New System.Drawing.Point(1, 1)
        Me.NameGroup.Name = "NameGroup"
        Me.NameGroup.Size = New System.Drawing.Size(353, 78)
        Me.NameGroup.TabIndex = 263
        Me.NameGroup.TabStop = True
        Me.NameGroup.Text = "Name"
        '
        'NameTextBox
        '
        Me.NameTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NameTextBox.Location = New System.Drawing.Point(2, 27)
        Me.NameTextBox.Name = "NameTextBox"
        Me.NameTextBox.Size = New System.Drawing.Size(1598, 42)
        Me.NameTextBox.TabIndex = 0
        '
        'TypeGroup
        '
        Me.TypeGroup.Controls.Add(Me.LoadTypeCombo)
        Me.TypeGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.TypeGroup.Location = New System.Drawing.Point(1, 78)
        Me.TypeGroup.Name = "TypeGroup"
        Me.TypeGroup.Size = New System.Drawing.Size(353, 257)
        Me.TypeGroup.TabIndex = 306
        Me.TypeGroup.TabStop = True
        Me.TypeGroup.Text = "Type"
        '
        'LoadTypeCombo
        '
        Me.LoadTypeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LoadTypeCombo.FormattingEnabled = False
        Me.LoadTypeCombo.Location = New System.Drawing.Point(37, 25)
        Me.LoadTypeCombo.Name = "LoadTypeCombo"
        Me.LoadTypeCombo.Size = New System.Drawing.Size(1531, 67)
        Me.LoadTypeCombo.TabIndex = 1
        '
        'FRM_EditSurfaceLoad
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(16, 24)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(353, 3141)
        Me.Controls.Add(Me.TypeGroup)
        Me.Controls.Add(Me.NameGroup)
        Me.Controls.Add(Me.SurfaceGroup)
        Me.Controls.Add(Me.FieldOptionsGroup)
        Me.Controls.Add(Me.StageValuesGroup)
        Me.Controls.Add(Me.StageEndGroup)
        Me.Controls.Add(Me.KeepBehindGroup)
        Me.Controls.Add(Me.CoordinatesGroup)
        Me.Controls.Add(Me.ButtonPanel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.Name = "FRM_EditSurfaceLoad"
        Me.ShowInTaskbar = True
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "x2 : "
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ButtonPanel.ResumeLayout(True)
        Me.CoordinatesGroup.ResumeLayout(True)
        Me.StageStartGroup.ResumeLayout(True)
        Me.StageStartGroup.PerformLayout()
        Me.WallPositionGroup.ResumeLayout(True)
        Me.WallPositionGroup.PerformLayout()
        Me.KeepBehindGroup.ResumeLayout(True)
        Me.KeepBehindGroup.PerformLayout()
        Me.StageEndGroup.ResumeLayout(True)
        Me.StageEndValuesGroup.ResumeLayout(True)
        Me.StageEndValuesGroup.PerformLayout()
        Me.WallEndGroup.ResumeLayout(True)
        Me.WallEndGroup.PerformLayout()
        Me.StageValuesGroup.ResumeLayout(True)
        Me.StageValuesGroup.PerformLayout()
        Me.FieldOptionsGroup.ResumeLayout(True)
        Me.SurfaceGroup.ResumeLayout(True)
        Me.NameGroup.ResumeLayout(True)
        Me.NameGroup.PerformLayout()
        Me.TypeGroup.ResumeLayout(True)
        Me.ResumeLayout(True)

    End Sub

    Friend WithEvents WallInfoLabel As System.Windows.Forms.Label
    Friend WithEvents ButtonPanel As Elegant.Ui.Panel
    Friend WithEvents FrameSkinner As Elegant.Ui.FormFrameSkinner
    Friend WithEvents KeepBehindGroup As System.Windows.Forms.GroupBox
    Friend WithEvents CoordinatesGroup As System.Windows.Forms.GroupBox
    Friend WithEvents StageStartGroup As System.Windows.Forms.GroupBox
    Friend WithEvents WallPositionGroup As System.Windows.Forms.GroupBox
    Friend WithEvents FieldOptionsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents StageValuesGroup As System.Windows.Forms.GroupBox
    Friend WithEvents StageEndGroup As System.Windows.Forms.GroupBox
    Friend WithEvents StageEndValuesGroup As System.Windows.Forms.GroupBox
    Friend WithEvents WallEndGroup As System.Windows.Forms.GroupBox
    Friend WithEvents SurfaceGroup As System.Windows.Forms.GroupBox
    Friend WithEvents TemporaryRadio As Elegant.Ui.RadioButton
    Friend WithEvents PermanentRadio As Elegant.Ui.RadioButton
    Friend WithEvents FieldSurchargeCheck As System.Windows.Forms.CheckBox
    Friend WithEvents CutOffCheck As System.Windows.Forms.CheckBox
    Friend WithEvents NameGroup As System.Windows.Forms.GroupBox
    Friend WithEvents NameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents TypeGroup As System.Windows.Forms.GroupBox
    Friend WithEvents LoadTypeCombo As System.Windows.Forms.ComboBox
    Friend WithEvents KeepBehindTextBox As System.Windows.Forms.TextBox
    Friend WithEvents KeepFromWallCheck As System.Windows.Forms.CheckBox
    Friend WithEvents StageZ1Label As System.Windows.Forms.Label
    Friend WithEvents StageZ1TextBox As System.Windows.Forms.TextBox
    Friend WithEvents StageX1Label As System.Windows.Forms.Label
    Friend WithEvents StageX1TextBox As System.Windows.Forms.TextBox
    Friend WithEvents Z1Label As System.Windows.Forms.Label
    Friend WithEvents Z1TextBox As System.Windows.Forms.TextBox
    Friend WithEvents X1Label As System.Windows.Forms.Label
    Friend WithEvents X1TextBox As System.Windows.Forms.TextBox
    Friend WithEvents IsActiveCheck As System.Windows.Forms.CheckBox
    Friend WithEvents AllStagesRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ToStageTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FromStageTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CurrentStageRadio As System.Windows.Forms.RadioButton
    Friend WithEvents RangeStagesRadio As System.Windows.Forms.RadioButton
    Friend WithEvents SurfaceCheck As System.Windows.Forms.CheckBox
    Friend WithEvents StageZ2Label As System.Windows.Forms.Label
    Friend WithEvents StageX2Label As System.Windows.Forms.Label
    Friend WithEvents Z2Label As System.Windows.Forms.Label
    Friend WithEvents X2Label As System.Windows.Forms.Label
    Friend WithEvents StageZ2TextBox As System.Windows.Forms.TextBox
    Friend WithEvents StageX2TextBox As System.Windows.Forms.TextBox
    Friend WithEvents Z2TextBox As System.Windows.Forms.TextBox
    Friend WithEvents X2TextBox As System.Windows.Forms.TextBox
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents StageZUnitLabel As System.Windows.Forms.Label
    Friend WithEvents ZUnitLabel As System.Windows.Forms.Label
    Friend WithEvents StageXEndUnitLabel As System.Windows.Forms.Label
    Friend WithEvents StageXUnitLabel As System.Windows.Forms.Label
    Friend WithEvents KeepBehindUnitLabel As System.Windows.Forms.Label
    Friend WithEvents KeepBehindLabel As System.Windows.Forms.Label
End Class
