Partial Class WaterData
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

    Friend WithEvents UserRadio As System.Windows.Forms.RadioButton
    Friend WithEvents UserNewButton As Elegant.Ui.Button
    Friend WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents FrameSkinner As Elegant.Ui.FormFrameSkinner
    Friend WithEvents LiningOptionsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents UseLiningCheck As Elegant.Ui.CheckBox
    Friend WithEvents RightWallGroup As System.Windows.Forms.GroupBox
    Friend WithEvents DepthUnitLabel As System.Windows.Forms.Label
    Friend WithEvents DepthTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DepthLabel As System.Windows.Forms.Label
    Friend WithEvents RightWallButton As Elegant.Ui.Button
    Friend WithEvents RightWallCheck As Elegant.Ui.CheckBox
    Friend WithEvents WallLabel As System.Windows.Forms.Label
    Friend WithEvents WallTextBox As System.Windows.Forms.TextBox
    Friend WithEvents WallNoteLabel As System.Windows.Forms.Label
    Friend WithEvents SpringsCheck As Elegant.Ui.CheckBox
    Friend WithEvents UpdatePressuresCheck As Elegant.Ui.CheckBox
    Friend WithEvents ConstantHeadCheck As Elegant.Ui.CheckBox
    Friend WithEvents RightWallPanel As System.Windows.Forms.Panel
    Friend WithEvents DepthPanel As System.Windows.Forms.Panel
    Friend WithEvents WallPanel As System.Windows.Forms.Panel
    Friend WithEvents DepthGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents ButtonSpacerPanel As System.Windows.Forms.Panel
    Friend WithEvents ContentPanel As System.Windows.Forms.Panel
    Friend WithEvents WaterDepthGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ModeGroup As System.Windows.Forms.GroupBox
    Friend WithEvents NoneModeRadio As System.Windows.Forms.RadioButton
    Friend WithEvents HydrostaticTextBox As System.Windows.Forms.TextBox
    Friend WithEvents HydrostaticLabel As System.Windows.Forms.Label
    Friend WithEvents HeaderLabel As System.Windows.Forms.Label
    Friend WithEvents DepthCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents PartialModeRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FullModeRadio As System.Windows.Forms.RadioButton
    Friend WithEvents GatewayTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ValidationErrors As System.Windows.Forms.ErrorProvider
    Friend WithEvents ToolTipHints As System.Windows.Forms.ToolTip
    Friend WithEvents HelpLinks As System.Windows.Forms.HelpProvider
    Friend WithEvents SubgradeGroup As System.Windows.Forms.GroupBox
    Friend WithEvents SubgradeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DewaterRadio As System.Windows.Forms.RadioButton
    Friend WithEvents GeneralGwtRadio As System.Windows.Forms.RadioButton
    Friend WithEvents GroundwaterTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SubgradeRadio As System.Windows.Forms.RadioButton
    Friend WithEvents NoteGroup As System.Windows.Forms.GroupBox
    Friend WithEvents NoteLabel As System.Windows.Forms.Label
    Friend WithEvents PressureRangeGroup As System.Windows.Forms.GroupBox
    Friend WithEvents RangeRadio As System.Windows.Forms.RadioButton
    Friend WithEvents MaxStageTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MinStageTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AllStagesRadio As System.Windows.Forms.RadioButton
    Friend WithEvents CustomRangeRadio As System.Windows.Forms.RadioButton
    Friend WithEvents UnitLabel As System.Windows.Forms.Label
    Friend WithEvents HydrostaticUnitLabel As System.Windows.Forms.Label
    Friend WithEvents GroundwaterUnitLabel As System.Windows.Forms.Label
    Friend WithEvents SubgradeUnitLabel As System.Windows.Forms.Label

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WaterData))
        Me.WaterDepthGroup = New System.Windows.Forms.GroupBox()
        Me.HydrostaticUnitLabel = New System.Windows.Forms.Label()
        Me.HydrostaticTextBox = New System.Windows.Forms.TextBox()
        Me.HydrostaticLabel = New System.Windows.Forms.Label()
        Me.GatewayTextBox = New System.Windows.Forms.TextBox()
        Me.DepthCaptionLabel = New System.Windows.Forms.Label()
        Me.HeaderLabel = New System.Windows.Forms.Label()
        Me.UnitLabel = New System.Windows.Forms.Label()
        Me.ModeGroup = New System.Windows.Forms.GroupBox()
        Me.ConstantHeadCheck = New Elegant.Ui.CheckBox()
        Me.UserNewButton = New Elegant.Ui.Button()
        Me.UserRadio = New System.Windows.Forms.RadioButton()
        Me.FullModeRadio = New System.Windows.Forms.RadioButton()
        Me.PartialModeRadio = New System.Windows.Forms.RadioButton()
        Me.NoneModeRadio = New System.Windows.Forms.RadioButton()
        Me.ValidationErrors = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.ToolTipHints = New System.Windows.Forms.ToolTip(Me.components)
        Me.SubgradeTextBox = New System.Windows.Forms.TextBox()
        Me.GroundwaterTextBox = New System.Windows.Forms.TextBox()
        Me.UseLiningCheck = New Elegant.Ui.CheckBox()
        Me.DepthTextBox = New System.Windows.Forms.TextBox()
        Me.RightWallCheck = New Elegant.Ui.CheckBox()
        Me.WallTextBox = New System.Windows.Forms.TextBox()
        Me.UpdatePressuresCheck = New Elegant.Ui.CheckBox()
        Me.SpringsCheck = New Elegant.Ui.CheckBox()
        Me.HelpLinks = New System.Windows.Forms.HelpProvider()
        Me.SubgradeGroup = New System.Windows.Forms.GroupBox()
        Me.SubgradeRadio = New System.Windows.Forms.RadioButton()
        Me.GroundwaterUnitLabel = New System.Windows.Forms.Label()
        Me.DewaterRadio = New System.Windows.Forms.RadioButton()
        Me.GeneralGwtRadio = New System.Windows.Forms.RadioButton()
        Me.SubgradeUnitLabel = New System.Windows.Forms.Label()
        Me.NoteGroup = New System.Windows.Forms.GroupBox()
        Me.NoteLabel = New System.Windows.Forms.Label()
        Me.PressureRangeGroup = New System.Windows.Forms.GroupBox()
        Me.RangeRadio = New System.Windows.Forms.RadioButton()
        Me.MaxStageTextBox = New System.Windows.Forms.TextBox()
        Me.MinStageTextBox = New System.Windows.Forms.TextBox()
        Me.AllStagesRadio = New System.Windows.Forms.RadioButton()
        Me.CustomRangeRadio = New System.Windows.Forms.RadioButton()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.OkButton = New Elegant.Ui.Button()
        Me.FrameSkinner = New Elegant.Ui.FormFrameSkinner()
        Me.LiningOptionsGroup = New System.Windows.Forms.GroupBox()
        Me.RightWallGroup = New System.Windows.Forms.GroupBox()
        Me.RightWallPanel = New System.Windows.Forms.Panel()
        Me.DepthPanel = New System.Windows.Forms.Panel()
        Me.DepthLabel = New System.Windows.Forms.Label()
        Me.DepthUnitLabel = New System.Windows.Forms.Label()
        Me.WallPanel = New System.Windows.Forms.Panel()
        Me.WallNoteLabel = New System.Windows.Forms.Label()
        Me.WallLabel = New System.Windows.Forms.Label()
        Me.RightWallButton = New Elegant.Ui.Button()
        Me.DepthGroup = New System.Windows.Forms.GroupBox()
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.ButtonSpacerPanel = New System.Windows.Forms.Panel()
        Me.ContentPanel = New System.Windows.Forms.Panel()
        Me.WaterDepthGroup.SuspendLayout()
        Me.ModeGroup.SuspendLayout()
        CType(Me.ValidationErrors, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SubgradeGroup.SuspendLayout()
        Me.NoteGroup.SuspendLayout()
        Me.PressureRangeGroup.SuspendLayout()
        Me.LiningOptionsGroup.SuspendLayout()
        Me.RightWallGroup.SuspendLayout()
        Me.RightWallPanel.SuspendLayout()
        Me.DepthPanel.SuspendLayout()
        Me.WallPanel.SuspendLayout()
        Me.DepthGroup.SuspendLayout()
        Me.ButtonPanel.SuspendLayout()
        Me.ContentPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'WaterDepthGroup
        '
        Me.WaterDepthGroup.Controls.Add(Me.HydrostaticUnitLabel)
        Me.WaterDepthGroup.Controls.Add(Me.HydrostaticTextBox)
        Me.WaterDepthGroup.Controls.Add(Me.HydrostaticLabel)
        Me.WaterDepthGroup.Location = New System.Drawing.Point(BinaryResources.GetInt(19), BinaryResources.GetInt(17))
        Me.WaterDepthGroup.Name = "WaterDepthGroup"
        Me.WaterDepthGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(1068), BinaryResources.GetInt(296))
        Me.WaterDepthGroup.TabIndex = 0
        Me.WaterDepthGroup.TabStop = False
        Me.WaterDepthGroup.Text = ""
        '
        'HydrostaticUnitLabel
        '
        Me.HydrostaticUnitLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(360), BinaryResources.GetInt(72))
        Me.HydrostaticUnitLabel.Name = "HydrostaticUnitLabel"
        Me.HydrostaticUnitLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(27), BinaryResources.GetInt(70))
        Me.HydrostaticUnitLabel.TabIndex = 2
        Me.HydrostaticUnitLabel.Text = ""
        Me.HydrostaticUnitLabel.TextAlign = CType(BinaryResources.GetInt(27), System.Drawing.ContentAlignment)
        '
        'HydrostaticTextBox
        '
        Me.HydrostaticTextBox.Location = New System.Drawing.Point(BinaryResources.GetInt(290), BinaryResources.GetInt(74))
        Me.HydrostaticTextBox.Name = "HydrostaticTextBox"
        Me.HydrostaticTextBox.Size = New System.Drawing.Size(BinaryResources.GetInt(174), BinaryResources.GetInt(42))
        Me.HydrostaticTextBox.TabIndex = 0
        Me.HydrostaticTextBox.Text = ""
        Me.ToolTipHints.SetToolTip(Me.HydrostaticTextBox, "")
        '
        'HydrostaticLabel
        '
        Me.HydrostaticLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(22), BinaryResources.GetInt(76))
        Me.HydrostaticLabel.Name = "HydrostaticLabel"
        Me.HydrostaticLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(174), BinaryResources.GetInt(27))
        Me.HydrostaticLabel.TabIndex = 1
        Me.HydrostaticLabel.Text = ""
        Me.HydrostaticLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'GatewayTextBox
        '
        Me.GatewayTextBox.Location = New System.Drawing.Point(BinaryResources.GetInt(294), BinaryResources.GetInt(24))
        Me.GatewayTextBox.Name = "GatewayTextBox"
        Me.GatewayTextBox.Size = New System.Drawing.Size(BinaryResources.GetInt(174), BinaryResources.GetInt(42))
        Me.GatewayTextBox.TabIndex = 3
        Me.GatewayTextBox.Text = ""
        Me.ToolTipHints.SetToolTip(Me.GatewayTextBox, "")
        '
        'DepthCaptionLabel
        '
        Me.DepthCaptionLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(258), BinaryResources.GetInt(67))
        Me.DepthCaptionLabel.Name = "DepthCaptionLabel"
        Me.DepthCaptionLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(70), BinaryResources.GetInt(27))
        Me.DepthCaptionLabel.TabIndex = BinaryResources.GetInt(17)
        Me.DepthCaptionLabel.Text = ""
        '
        'HeaderLabel
        '
        Me.HeaderLabel.Font = New System.Drawing.Font("", BinaryResources.GetFloat(9), System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HeaderLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(77), BinaryResources.GetInt(25))
        Me.HeaderLabel.Name = "HeaderLabel"
        Me.HeaderLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(27), BinaryResources.GetInt(27))
        Me.HeaderLabel.TabIndex = BinaryResources.GetInt(16)
        Me.HeaderLabel.Text = ""
        '
        'UnitLabel
        '
        Me.UnitLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(897), BinaryResources.GetInt(24))
        Me.UnitLabel.Name = "UnitLabel"
        Me.UnitLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(37), BinaryResources.GetInt(70))
        Me.UnitLabel.TabIndex = 4
        Me.UnitLabel.Text = ""
        Me.UnitLabel.TextAlign = CType(BinaryResources.GetInt(27), System.Drawing.ContentAlignment)
        '
        'ModeGroup
        '
        Me.ModeGroup.Controls.Add(Me.ConstantHeadCheck)
        Me.ModeGroup.Controls.Add(Me.UserNewButton)
        Me.ModeGroup.Controls.Add(Me.UserRadio)
        Me.ModeGroup.Controls.Add(Me.FullModeRadio)
        Me.ModeGroup.Controls.Add(Me.PartialModeRadio)
        Me.ModeGroup.Controls.Add(Me.NoneModeRadio)
        Me.ModeGroup.Dock = System.Windows.Forms.DockStyle.Right
        Me.ModeGroup.Location = New System.Drawing.Point(BinaryResources.GetInt(1101), 0)
        Me.ModeGroup.Name = "ModeGroup"
        Me.ModeGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(398), BinaryResources.GetInt(1532))
        Me.ModeGroup.TabIndex = 1
        Me.ModeGroup.TabStop = False
        Me.ModeGroup.Text = ""
        '
        'ConstantHeadCheck
        '
        Me.ConstantHeadCheck.Id = ""
        Me.ConstantHeadCheck.Location = New System.Drawing.Point(3, BinaryResources.GetInt(586))
        Me.ConstantHeadCheck.Name = "ConstantHeadCheck"
        Me.ConstantHeadCheck.Size = New System.Drawing.Size(BinaryResources.GetInt(309), BinaryResources.GetInt(72))
        Me.ConstantHeadCheck.TabIndex = BinaryResources.GetInt(260)
        Me.ConstantHeadCheck.Text = ""
        Me.ToolTipHints.SetToolTip(Me.ConstantHeadCheck, "")
        Me.ConstantHeadCheck.Visible = False
        Me.ConstantHeadCheck.WordWrap = True
        '
        'UserNewButton
        '
        Me.UserNewButton.Enabled = False
        Me.UserNewButton.Id = ""
        Me.UserNewButton.Location = New System.Drawing.Point(BinaryResources.GetInt(258), BinaryResources.GetInt(294))
        Me.UserNewButton.Name = "UserNewButton"
        Me.UserNewButton.Size = New System.Drawing.Size(BinaryResources.GetInt(322), BinaryResources.GetInt(69))
        Me.UserNewButton.TabIndex = BinaryResources.GetInt(259)
        Me.UserNewButton.Text = ""
        Me.UserNewButton.Visible = False
        '
        'UserRadio
        '
        Me.UserRadio.Dock = System.Windows.Forms.DockStyle.Top
        Me.UserRadio.Location = New System.Drawing.Point(3, BinaryResources.GetInt(77))
        Me.UserRadio.Name = "UserRadio"
        Me.UserRadio.Size = New System.Drawing.Size(BinaryResources.GetInt(408), BinaryResources.GetInt(70))
        Me.UserRadio.TabIndex = 4
        Me.UserRadio.Text = ""
        '
        'FullModeRadio
        '
        Me.FullModeRadio.Location = New System.Drawing.Point(BinaryResources.GetInt(17), BinaryResources.GetInt(1082))
        Me.FullModeRadio.Name = "FullModeRadio"
        Me.FullModeRadio.Size = New System.Drawing.Size(BinaryResources.GetInt(882), BinaryResources.GetInt(27))
        Me.FullModeRadio.TabIndex = 3
        Me.FullModeRadio.Text = ""
        Me.FullModeRadio.Visible = False
        '
        'PartialModeRadio
        '
        Me.PartialModeRadio.Location = New System.Drawing.Point(BinaryResources.GetInt(17), BinaryResources.GetInt(359))
        Me.PartialModeRadio.Name = "PartialModeRadio"
        Me.PartialModeRadio.Size = New System.Drawing.Size(BinaryResources.GetInt(32), BinaryResources.GetInt(27))
        Me.PartialModeRadio.TabIndex = 2
        Me.PartialModeRadio.Text = ""
        Me.PartialModeRadio.Visible = False
        '
        'NoneModeRadio
        '
        Me.NoneModeRadio.Checked = True
        Me.NoneModeRadio.Dock = System.Windows.Forms.DockStyle.Top
        Me.NoneModeRadio.Location = New System.Drawing.Point(3, BinaryResources.GetInt(27))
        Me.NoneModeRadio.Name = "NoneModeRadio"
        Me.NoneModeRadio.Size = New System.Drawing.Size(BinaryResources.GetInt(408), BinaryResources.GetInt(27))
        Me.NoneModeRadio.TabIndex = 1
        Me.NoneModeRadio.TabStop = True
        Me.NoneModeRadio.Text = ""
        '
        'ValidationErrors
        '
        Me.ValidationErrors.ContainerControl = Me
        Me.ValidationErrors.DataMember = ""
        '
        'SubgradeTextBox
        '
        Me.SubgradeTextBox.Enabled = False
        Me.SubgradeTextBox.Location = New System.Drawing.Point(BinaryResources.GetInt(34), BinaryResources.GetInt(364))
        Me.SubgradeTextBox.Name = "SubgradeTextBox"
        Me.SubgradeTextBox.Size = New System.Drawing.Size(BinaryResources.GetInt(174), BinaryResources.GetInt(42))
        Me.SubgradeTextBox.TabIndex = 0
        Me.SubgradeTextBox.Text = ""
        Me.ToolTipHints.SetToolTip(Me.SubgradeTextBox, "")
        '
        'GroundwaterTextBox
        '
        Me.GroundwaterTextBox.Enabled = False
        Me.GroundwaterTextBox.Location = New System.Drawing.Point(BinaryResources.GetInt(34), BinaryResources.GetInt(174))
        Me.GroundwaterTextBox.Name = "GroundwaterTextBox"
        Me.GroundwaterTextBox.Size = New System.Drawing.Size(BinaryResources.GetInt(174), BinaryResources.GetInt(42))
        Me.GroundwaterTextBox.TabIndex = BinaryResources.GetInt(16)
        Me.GroundwaterTextBox.Text = ""
        Me.ToolTipHints.SetToolTip(Me.GroundwaterTextBox, "")
        '
        'UseLiningCheck
        '
        Me.UseLiningCheck.Dock = System.Windows.Forms.DockStyle.Top
        Me.UseLiningCheck.Id = ""
        Me.UseLiningCheck.Location = New System.Drawing.Point(3, BinaryResources.GetInt(27))
        Me.UseLiningCheck.Name = "UseLiningCheck"
        Me.UseLiningCheck.Size = New System.Drawing.Size(BinaryResources.GetInt(431), BinaryResources.GetInt(72))
        Me.UseLiningCheck.TabIndex = 0
        Me.UseLiningCheck.Text = ""
        Me.ToolTipHints.SetToolTip(Me.UseLiningCheck, "")
        Me.UseLiningCheck.WordWrap = True
        '
        'DepthTextBox
        '
        Me.DepthTextBox.Location = New System.Drawing.Point(BinaryResources.GetInt(298), BinaryResources.GetInt(66))
        Me.DepthTextBox.Name = "DepthTextBox"
        Me.DepthTextBox.Size = New System.Drawing.Size(BinaryResources.GetInt(174), BinaryResources.GetInt(42))
        Me.DepthTextBox.TabIndex = 0
        Me.DepthTextBox.Text = ""
        Me.ToolTipHints.SetToolTip(Me.DepthTextBox, "")
        '
        'RightWallCheck
        '
        Me.RightWallCheck.Dock = System.Windows.Forms.DockStyle.Top
        Me.RightWallCheck.Id = ""
        Me.RightWallCheck.Location = New System.Drawing.Point(3, BinaryResources.GetInt(27))
        Me.RightWallCheck.Name = "RightWallCheck"
        Me.RightWallCheck.Size = New System.Drawing.Size(BinaryResources.GetInt(386), BinaryResources.GetInt(172))
        Me.RightWallCheck.TabIndex = BinaryResources.GetInt(173)
        Me.RightWallCheck.Text = ""
        Me.ToolTipHints.SetToolTip(Me.RightWallCheck, "")
        '
        'WallTextBox
        '
        Me.WallTextBox.Location = New System.Drawing.Point(BinaryResources.GetInt(363), BinaryResources.GetInt(67))
        Me.WallTextBox.Name = "WallTextBox"
        Me.WallTextBox.Size = New System.Drawing.Size(BinaryResources.GetInt(174), BinaryResources.GetInt(42))
        Me.WallTextBox.TabIndex = BinaryResources.GetInt(261)
        Me.WallTextBox.Text = ""
        Me.ToolTipHints.SetToolTip(Me.WallTextBox, "")
        Me.WallTextBox.Visible = False
        '
        'UpdatePressuresCheck
        '
        Me.UpdatePressuresCheck.Dock = System.Windows.Forms.DockStyle.Top
        Me.UpdatePressuresCheck.Id = ""
        Me.UpdatePressuresCheck.Location = New System.Drawing.Point(3, BinaryResources.GetInt(172))
        Me.UpdatePressuresCheck.Name = "UpdatePressuresCheck"
        Me.UpdatePressuresCheck.Size = New System.Drawing.Size(BinaryResources.GetInt(431), BinaryResources.GetInt(72))
        Me.UpdatePressuresCheck.TabIndex = 1
        Me.UpdatePressuresCheck.Text = ""
        Me.ToolTipHints.SetToolTip(Me.UpdatePressuresCheck, "")
        Me.UpdatePressuresCheck.WordWrap = True
        '
        'SpringsCheck
        '
        Me.SpringsCheck.Id = ""
        Me.SpringsCheck.Location = New System.Drawing.Point(BinaryResources.GetInt(18), BinaryResources.GetInt(1102))
        Me.SpringsCheck.Name = "SpringsCheck"
        Me.SpringsCheck.Size = New System.Drawing.Size(BinaryResources.GetInt(352), BinaryResources.GetInt(67))
        Me.SpringsCheck.TabIndex = BinaryResources.GetInt(54)
        Me.SpringsCheck.Text = ""
        Me.ToolTipHints.SetToolTip(Me.SpringsCheck, "")
        '
        'SubgradeGroup
        '
        Me.SubgradeGroup.Controls.Add(Me.SubgradeTextBox)
        Me.SubgradeGroup.Controls.Add(Me.SubgradeRadio)
        Me.SubgradeGroup.Controls.Add(Me.GroundwaterUnitLabel)
        Me.SubgradeGroup.Controls.Add(Me.GroundwaterTextBox)
        Me.SubgradeGroup.Controls.Add(Me.DewaterRadio)
        Me.SubgradeGroup.Controls.Add(Me.GeneralGwtRadio)
        Me.SubgradeGroup.Controls.Add(Me.SubgradeUnitLabel)
        Me.SubgradeGroup.Location = New System.Drawing.Point(BinaryResources.GetInt(805), BinaryResources.GetInt(308))
        Me.SubgradeGroup.Name = "SubgradeGroup"
        Me.SubgradeGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(870), BinaryResources.GetInt(35))
        Me.SubgradeGroup.TabIndex = BinaryResources.GetInt(19)
        Me.SubgradeGroup.TabStop = False
        Me.SubgradeGroup.Text = ""
        '
        'SubgradeRadio
        '
        Me.SubgradeRadio.Checked = True
        Me.SubgradeRadio.Location = New System.Drawing.Point(BinaryResources.GetInt(19), BinaryResources.GetInt(27))
        Me.SubgradeRadio.Name = "SubgradeRadio"
        Me.SubgradeRadio.Size = New System.Drawing.Size(BinaryResources.GetInt(882), BinaryResources.GetInt(70))
        Me.SubgradeRadio.TabIndex = BinaryResources.GetInt(19)
        Me.SubgradeRadio.TabStop = True
        Me.SubgradeRadio.Text = ""
        '
        'GroundwaterUnitLabel
        '
        Me.GroundwaterUnitLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(435), BinaryResources.GetInt(174))
        Me.GroundwaterUnitLabel.Name = "GroundwaterUnitLabel"
        Me.GroundwaterUnitLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(27), BinaryResources.GetInt(70))
        Me.GroundwaterUnitLabel.TabIndex = BinaryResources.GetInt(18)
        Me.GroundwaterUnitLabel.Text = ""
        Me.GroundwaterUnitLabel.TextAlign = CType(BinaryResources.GetInt(27), System.Drawing.ContentAlignment)
        '
        'DewaterRadio
        '
        Me.DewaterRadio.Location = New System.Drawing.Point(BinaryResources.GetInt(19), BinaryResources.GetInt(37))
        Me.DewaterRadio.Name = "DewaterRadio"
        Me.DewaterRadio.Size = New System.Drawing.Size(BinaryResources.GetInt(38), BinaryResources.GetInt(77))
        Me.DewaterRadio.TabIndex = 4
        Me.DewaterRadio.Text = ""
        '
        'GeneralGwtRadio
        '
        Me.GeneralGwtRadio.Location = New System.Drawing.Point(BinaryResources.GetInt(19), BinaryResources.GetInt(364))
        Me.GeneralGwtRadio.Name = "GeneralGwtRadio"
        Me.GeneralGwtRadio.Size = New System.Drawing.Size(BinaryResources.GetInt(403), BinaryResources.GetInt(66))
        Me.GeneralGwtRadio.TabIndex = 3
        Me.GeneralGwtRadio.Text = ""
        '
        'SubgradeUnitLabel
        '
        Me.SubgradeUnitLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(435), BinaryResources.GetInt(364))
        Me.SubgradeUnitLabel.Name = "SubgradeUnitLabel"
        Me.SubgradeUnitLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(27), BinaryResources.GetInt(70))
        Me.SubgradeUnitLabel.TabIndex = 2
        Me.SubgradeUnitLabel.Text = ""
        Me.SubgradeUnitLabel.TextAlign = CType(BinaryResources.GetInt(27), System.Drawing.ContentAlignment)
        '
        'NoteGroup
        '
        Me.NoteGroup.Controls.Add(Me.NoteLabel)
        Me.NoteGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.NoteGroup.Location = New System.Drawing.Point(0, BinaryResources.GetInt(404))
        Me.NoteGroup.Name = "NoteGroup"
        Me.NoteGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(804), BinaryResources.GetInt(172))
        Me.NoteGroup.TabIndex = BinaryResources.GetInt(20)
        Me.NoteGroup.TabStop = False
        Me.NoteGroup.Text = ""
        '
        'NoteLabel
        '
        Me.NoteLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.NoteLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(19), BinaryResources.GetInt(27))
        Me.NoteLabel.Name = "NoteLabel"
        Me.NoteLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(32), BinaryResources.GetInt(27))
        Me.NoteLabel.TabIndex = 1
        '
        'PressureRangeGroup
        '
        Me.PressureRangeGroup.Controls.Add(Me.RangeRadio)
        Me.PressureRangeGroup.Controls.Add(Me.MaxStageTextBox)
        Me.PressureRangeGroup.Controls.Add(Me.MinStageTextBox)
        Me.PressureRangeGroup.Controls.Add(Me.AllStagesRadio)
        Me.PressureRangeGroup.Controls.Add(Me.CustomRangeRadio)
        Me.PressureRangeGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PressureRangeGroup.Location = New System.Drawing.Point(0, BinaryResources.GetInt(1532))
        Me.PressureRangeGroup.Name = "PressureRangeGroup"
        Me.PressureRangeGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(804), BinaryResources.GetInt(331))
        Me.PressureRangeGroup.TabIndex = BinaryResources.GetInt(73)
        Me.PressureRangeGroup.TabStop = False
        Me.PressureRangeGroup.Text = ""
        '
        'RangeRadio
        '
        Me.RangeRadio.Location = New System.Drawing.Point(BinaryResources.GetInt(19), BinaryResources.GetInt(27))
        Me.RangeRadio.Name = "RangeRadio"
        Me.RangeRadio.Size = New System.Drawing.Size(BinaryResources.GetInt(45), BinaryResources.GetInt(27))
        Me.RangeRadio.TabIndex = 4
        Me.RangeRadio.Text = ""
        '
        'MaxStageTextBox
        '
        Me.MaxStageTextBox.Location = New System.Drawing.Point(BinaryResources.GetInt(358), BinaryResources.GetInt(174))
        Me.MaxStageTextBox.Name = "MaxStageTextBox"
        Me.MaxStageTextBox.Size = New System.Drawing.Size(BinaryResources.GetInt(77), BinaryResources.GetInt(42))
        Me.MaxStageTextBox.TabIndex = 3
        '
        'MinStageTextBox
        '
        Me.MinStageTextBox.Location = New System.Drawing.Point(BinaryResources.GetInt(305), BinaryResources.GetInt(174))
        Me.MinStageTextBox.Name = "MinStageTextBox"
        Me.MinStageTextBox.Size = New System.Drawing.Size(BinaryResources.GetInt(77), BinaryResources.GetInt(42))
        Me.MinStageTextBox.TabIndex = 2
        Me.MinStageTextBox.Text = ""
        '
        'AllStagesRadio
        '
        Me.AllStagesRadio.Checked = True
        Me.AllStagesRadio.Location = New System.Drawing.Point(BinaryResources.GetInt(19), BinaryResources.GetInt(77))
        Me.AllStagesRadio.Name = "AllStagesRadio"
        Me.AllStagesRadio.Size = New System.Drawing.Size(BinaryResources.GetInt(38), BinaryResources.GetInt(27))
        Me.AllStagesRadio.TabIndex = 1
        Me.AllStagesRadio.TabStop = True
        Me.AllStagesRadio.Text = ""
        '
        'CustomRangeRadio
        '
        Me.CustomRangeRadio.Location = New System.Drawing.Point(BinaryResources.GetInt(19), BinaryResources.GetInt(174))
        Me.CustomRangeRadio.Name = "CustomRangeRadio"
        Me.CustomRangeRadio.Size = New System.Drawing.Size(BinaryResources.GetInt(450), BinaryResources.GetInt(14))
        Me.CustomRangeRadio.TabIndex = 0
        Me.CustomRangeRadio.Text = ""
        '
        'CancelButton
        '
        Me.CancelButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.CancelButton.Id = ""
        Me.CancelButton.Location = New System.Drawing.Point(BinaryResources.GetInt(1601), 0)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(BinaryResources.GetInt(379), BinaryResources.GetInt(73))
        Me.CancelButton.TabIndex = BinaryResources.GetInt(259)
        Me.CancelButton.Text = ""
        '
        'OkButton
        '
        Me.OkButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.OkButton.Id = ""
        Me.OkButton.Location = New System.Drawing.Point(BinaryResources.GetInt(318), 0)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(BinaryResources.GetInt(379), BinaryResources.GetInt(73))
        Me.OkButton.TabIndex = BinaryResources.GetInt(258)
        Me.OkButton.Text = ""
        '
        'FrameSkinner
        '
        Me.FrameSkinner.Form = Me
        '
        'LiningOptionsGroup
        '
        Me.LiningOptionsGroup.Controls.Add(Me.UpdatePressuresCheck)
        Me.LiningOptionsGroup.Controls.Add(Me.UseLiningCheck)
        Me.LiningOptionsGroup.Location = New System.Drawing.Point(BinaryResources.GetInt(395), BinaryResources.GetInt(440))
        Me.LiningOptionsGroup.Name = "LiningOptionsGroup"
        Me.LiningOptionsGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(870), BinaryResources.GetInt(332))
        Me.LiningOptionsGroup.TabIndex = BinaryResources.GetInt(260)
        Me.LiningOptionsGroup.TabStop = False
        Me.LiningOptionsGroup.Text = ""
        '
        'RightWallGroup
        '
        Me.RightWallGroup.Controls.Add(Me.RightWallPanel)
        Me.RightWallGroup.Controls.Add(Me.RightWallButton)
        Me.RightWallGroup.Controls.Add(Me.SpringsCheck)
        Me.RightWallGroup.Controls.Add(Me.RightWallCheck)
        Me.RightWallGroup.Location = New System.Drawing.Point(BinaryResources.GetInt(842), 2)
        Me.RightWallGroup.Name = "RightWallGroup"
        Me.RightWallGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(1545), BinaryResources.GetInt(373))
        Me.RightWallGroup.TabIndex = BinaryResources.GetInt(173)
        Me.RightWallGroup.TabStop = False
        Me.RightWallGroup.Text = ""
        Me.RightWallGroup.Visible = False
        '
        'RightWallPanel
        '
        Me.RightWallPanel.Controls.Add(Me.DepthPanel)
        Me.RightWallPanel.Controls.Add(Me.WallPanel)
        Me.RightWallPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.RightWallPanel.Location = New System.Drawing.Point(3, BinaryResources.GetInt(296))
        Me.RightWallPanel.Name = "RightWallPanel"
        Me.RightWallPanel.Size = New System.Drawing.Size(BinaryResources.GetInt(386), BinaryResources.GetInt(258))
        Me.RightWallPanel.TabIndex = BinaryResources.GetInt(263)
        '
        'DepthPanel
        '
        Me.DepthPanel.Controls.Add(Me.DepthTextBox)
        Me.DepthPanel.Controls.Add(Me.DepthLabel)
        Me.DepthPanel.Controls.Add(Me.DepthUnitLabel)
        Me.DepthPanel.Dock = CType(BinaryResources.GetInt(16), System.Windows.Forms.DockStyle)
        Me.DepthPanel.Location = New System.Drawing.Point(BinaryResources.GetInt(358), 0)
        Me.DepthPanel.Name = "DepthPanel"
        Me.DepthPanel.Size = New System.Drawing.Size(BinaryResources.GetInt(32), BinaryResources.GetInt(258))
        Me.DepthPanel.TabIndex = 0
        '
        'DepthLabel
        '
        Me.DepthLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(17), BinaryResources.GetInt(68))
        Me.DepthLabel.Name = "DepthLabel"
        Me.DepthLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(260), BinaryResources.GetInt(28))
        Me.DepthLabel.TabIndex = 1
        Me.DepthLabel.Text = ""
        Me.DepthLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'DepthUnitLabel
        '
        Me.DepthUnitLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(289), BinaryResources.GetInt(28))
        Me.DepthUnitLabel.Name = "DepthUnitLabel"
        Me.DepthUnitLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(27), BinaryResources.GetInt(70))
        Me.DepthUnitLabel.TabIndex = 2
        Me.DepthUnitLabel.Text = ""
        Me.DepthUnitLabel.TextAlign = CType(BinaryResources.GetInt(27), System.Drawing.ContentAlignment)
        '
        'WallPanel
        '
        Me.WallPanel.Controls.Add(Me.WallNoteLabel)
        Me.WallPanel.Controls.Add(Me.WallTextBox)
        Me.WallPanel.Controls.Add(Me.WallLabel)
        Me.WallPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.WallPanel.Location = New System.Drawing.Point(0, 0)
        Me.WallPanel.Name = "WallPanel"
        Me.WallPanel.Size = New System.Drawing.Size(BinaryResources.GetInt(358), BinaryResources.GetInt(258))
        Me.WallPanel.TabIndex = 1
        Me.WallPanel.Visible = False
        '
        'WallNoteLabel
        '
        Me.WallNoteLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me.WallNoteLabel.Location = New System.Drawing.Point(0, 0)
        Me.WallNoteLabel.Name = "WallNoteLabel"
        Me.WallNoteLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(331), BinaryResources.GetInt(258))
        Me.WallNoteLabel.TabIndex = BinaryResources.GetInt(174)
        Me.WallNoteLabel.Text = ""
        Me.WallNoteLabel.TextAlign = CType(BinaryResources.GetInt(2112), System.Drawing.ContentAlignment)
        Me.WallNoteLabel.Visible = False
        '
        'WallLabel
        '
        Me.WallLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(468), BinaryResources.GetInt(66))
        Me.WallLabel.Name = "WallLabel"
        Me.WallLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(27), BinaryResources.GetInt(70))
        Me.WallLabel.TabIndex = BinaryResources.GetInt(262)
        Me.WallLabel.Text = ""
        Me.WallLabel.TextAlign = CType(BinaryResources.GetInt(27), System.Drawing.ContentAlignment)
        Me.WallLabel.Visible = False
        '
        'RightWallButton
        '
        Me.RightWallButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.RightWallButton.Enabled = False
        Me.RightWallButton.Id = ""
        Me.RightWallButton.Location = New System.Drawing.Point(3, BinaryResources.GetInt(428))
        Me.RightWallButton.Name = "RightWallButton"
        Me.RightWallButton.Size = New System.Drawing.Size(BinaryResources.GetInt(386), BinaryResources.GetInt(79))
        Me.RightWallButton.TabIndex = BinaryResources.GetInt(260)
        Me.RightWallButton.Text = ""
        Me.RightWallButton.WordWrap = True
        '
        'DepthGroup
        '
        Me.DepthGroup.Controls.Add(Me.GatewayTextBox)
        Me.DepthGroup.Controls.Add(Me.UnitLabel)
        Me.DepthGroup.Controls.Add(Me.DepthCaptionLabel)
        Me.DepthGroup.Controls.Add(Me.HeaderLabel)
        Me.DepthGroup.Location = New System.Drawing.Point(BinaryResources.GetInt(19), BinaryResources.GetInt(295))
        Me.DepthGroup.Name = "DepthGroup"
        Me.DepthGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(1068), BinaryResources.GetInt(39))
        Me.DepthGroup.TabIndex = BinaryResources.GetInt(261)
        Me.DepthGroup.TabStop = False
        Me.DepthGroup.Text = ""
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Controls.Add(Me.ButtonSpacerPanel)
        Me.ButtonPanel.Controls.Add(Me.CancelButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, BinaryResources.GetInt(455))
        Me.ButtonPanel.Name = "ButtonPanel"
        Me.ButtonPanel.Size = New System.Drawing.Size(BinaryResources.GetInt(804), BinaryResources.GetInt(73))
        Me.ButtonPanel.TabIndex = BinaryResources.GetInt(174)
        '
        'ButtonSpacerPanel
        '
        Me.ButtonSpacerPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.ButtonSpacerPanel.Location = New System.Drawing.Point(BinaryResources.GetInt(888), 0)
        Me.ButtonSpacerPanel.Name = "ButtonSpacerPanel"
        Me.ButtonSpacerPanel.Size = New System.Drawing.Size(BinaryResources.GetInt(73), BinaryResources.GetInt(73))
        Me.ButtonSpacerPanel.TabIndex = BinaryResources.GetInt(260)
        '
        'ContentPanel
        '
        Me.ContentPanel.Controls.Add(Me.WaterDepthGroup)
        Me.ContentPanel.Controls.Add(Me.DepthGroup)
        Me.ContentPanel.Controls.Add(Me.ModeGroup)
        Me.ContentPanel.Dock = CType(BinaryResources.GetInt(16), System.Windows.Forms.DockStyle)
        Me.ContentPanel.Location = New System.Drawing.Point(0, 0)
        Me.ContentPanel.Name = "ContentPanel"
        Me.ContentPanel.Size = New System.Drawing.Size(BinaryResources.GetInt(804), BinaryResources.GetInt(1532))
        Me.ContentPanel.TabIndex = BinaryResources.GetInt(262)
        '
        'WaterData
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(BinaryResources.GetInt(16), BinaryResources.GetInt(24))
        Me.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.ClientSize = New System.Drawing.Size(BinaryResources.GetInt(804), BinaryResources.GetInt(1592))
        Me.Controls.Add(Me.NoteGroup)
        Me.Controls.Add(Me.ContentPanel)
        Me.Controls.Add(Me.PressureRangeGroup)
        Me.Controls.Add(Me.ButtonPanel)
        Me.Controls.Add(Me.RightWallGroup)
        Me.Controls.Add(Me.LiningOptionsGroup)
        Me.Controls.Add(Me.SubgradeGroup)
        Me.ForeColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(67), BinaryResources.GetInt(321), BinaryResources.GetInt(322))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject(""), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "WaterData"
        Me.ShowInTaskbar = False
        Me.Text = ""
        Me.WaterDepthGroup.ResumeLayout(False)
        Me.WaterDepthGroup.PerformLayout()
        Me.ModeGroup.ResumeLayout(False)
        CType(Me.ValidationErrors, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SubgradeGroup.ResumeLayout(False)
        Me.SubgradeGroup.PerformLayout()
        Me.NoteGroup.ResumeLayout(False)
        Me.PressureRangeGroup.ResumeLayout(False)
        Me.PressureRangeGroup.PerformLayout()
        Me.LiningOptionsGroup.ResumeLayout(False)
        Me.RightWallGroup.ResumeLayout(False)
        Me.RightWallPanel.ResumeLayout(False)
        Me.DepthPanel.ResumeLayout(False)
        Me.DepthPanel.PerformLayout()
        Me.WallPanel.ResumeLayout(False)
        Me.WallPanel.PerformLayout()
        Me.DepthGroup.ResumeLayout(False)
        Me.DepthGroup.PerformLayout()
        Me.ButtonPanel.ResumeLayout(False)
        Me.ContentPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub
End Class
