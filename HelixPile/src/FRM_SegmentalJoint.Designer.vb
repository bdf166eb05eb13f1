<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_SegmentalJoint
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
        Me.components = New System.ComponentModel.Container()
        Me.JointListGroup = New System.Windows.Forms.GroupBox()
        Me.JointList = New System.Windows.Forms.ListBox()
        Me.AddButton = New Elegant.Ui.Button()
        Me.DeleteButton = New Elegant.Ui.Button()
        Me.CloneButton = New Elegant.Ui.Button()
        Me.ButtonPanel = New Elegant.Ui.Panel()
        Me.OkButton = New Elegant.Ui.Button()
        Me.ButtonSpacerPanel = New Elegant.Ui.Panel()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.PropertiesGroup = New System.Windows.Forms.GroupBox()
        Me.ConvexGroup = New System.Windows.Forms.GroupBox()
        Me.ConvexLabel = New System.Windows.Forms.Label()
        Me.ConvexTextBox = New System.Windows.Forms.TextBox()
        Me.ConvexTitleLabel = New System.Windows.Forms.Label()
        Me.ExternalGroup = New System.Windows.Forms.GroupBox()
        Me.ExternalChamferPanel = New System.Windows.Forms.Panel()
        Me.ExternalChamferLabel = New System.Windows.Forms.Label()
        Me.ExternalChamferTextBox = New System.Windows.Forms.TextBox()
        Me.ExternalChamferTitleLabel = New System.Windows.Forms.Label()
        Me.ExternalHasChamferCheckBox = New System.Windows.Forms.CheckBox()
        Me.ExternalDimensionsPanel = New System.Windows.Forms.Panel()
        Me.ExternalTInsertLabel = New System.Windows.Forms.Label()
        Me.ExternalTInsertTextBox = New System.Windows.Forms.TextBox()
        Me.ExternalTInsertTitleLabel = New System.Windows.Forms.Label()
        Me.ExternalHInsertLabel = New System.Windows.Forms.Label()
        Me.ExternalHInsertTextBox = New System.Windows.Forms.TextBox()
        Me.ExternalHInsertTitleLabel = New System.Windows.Forms.Label()
        Me.ExternalTOutLabel = New System.Windows.Forms.Label()
        Me.ExternalTOutTextBox = New System.Windows.Forms.TextBox()
        Me.ExternalTOutTitleLabel = New System.Windows.Forms.Label()
        Me.ExternalHstLabel = New System.Windows.Forms.Label()
        Me.ExternalHstTextBox = New System.Windows.Forms.TextBox()
        Me.ExternalHstTitleLabel = New System.Windows.Forms.Label()
        Me.ExternalSlantOutLabel = New System.Windows.Forms.Label()
        Me.ExternalSlantOutTextBox = New System.Windows.Forms.TextBox()
        Me.ExternalSlantOutTitleLabel = New System.Windows.Forms.Label()
        Me.ExternalSlantInLabel = New System.Windows.Forms.Label()
        Me.ExternalSlantInTextBox = New System.Windows.Forms.TextBox()
        Me.ExternalSlantInTitleLabel = New System.Windows.Forms.Label()
        Me.ExternalHrLabel = New System.Windows.Forms.Label()
        Me.ExternalHrTextBox = New System.Windows.Forms.TextBox()
        Me.ExternalHrTitleLabel = New System.Windows.Forms.Label()
        Me.ExternalTLabel = New System.Windows.Forms.Label()
        Me.ExternalTTextBox = New System.Windows.Forms.TextBox()
        Me.ExternalTTitleLabel = New System.Windows.Forms.Label()
        Me.ExternalJointIsInternalCheckBox = New System.Windows.Forms.CheckBox()
        Me.InternalGroup = New System.Windows.Forms.GroupBox()
        Me.InternalChamferPanel = New System.Windows.Forms.Panel()
        Me.InternalChamferOffsetLabel = New System.Windows.Forms.Label()
        Me.InternalChamferOffsetTextBox = New System.Windows.Forms.TextBox()
        Me.InternalChamferOffsetTitleLabel = New System.Windows.Forms.Label()
        Me.InternalChamferLabel = New System.Windows.Forms.Label()
        Me.InternalChamferTextBox = New System.Windows.Forms.TextBox()
        Me.InternalChamferTitleLabel = New System.Windows.Forms.Label()
        Me.InternalJointTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.InternalSlantLabel = New System.Windows.Forms.Label()
        Me.InternalSlantTextBox = New System.Windows.Forms.TextBox()
        Me.InternalSlantTitleLabel = New System.Windows.Forms.Label()
        Me.InternalHrTitleLabel = New System.Windows.Forms.Label()
        Me.InternalHrTextBox = New System.Windows.Forms.TextBox()
        Me.InternalTitleLabel = New System.Windows.Forms.Label()
        Me.InternalTLabel = New System.Windows.Forms.Label()
        Me.InternalTTextBox = New System.Windows.Forms.TextBox()
        Me.InternalTTitleLabel = New System.Windows.Forms.Label()
        Me.GeneralPanel = New System.Windows.Forms.Panel()
        Me.JointLLabel = New System.Windows.Forms.Label()
        Me.JointLTextBox = New System.Windows.Forms.TextBox()
        Me.JointLTitleLabel = New System.Windows.Forms.Label()
        Me.TypeLabel = New System.Windows.Forms.Label()
        Me.TypeComboBox = New System.Windows.Forms.ComboBox()
        Me.NameLabel = New System.Windows.Forms.Label()
        Me.NameTextBox = New System.Windows.Forms.TextBox()
        Me.ValidationErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.JointListGroup.SuspendLayout()
        Me.ButtonPanel.SuspendLayout()
        Me.PropertiesGroup.SuspendLayout()
        Me.ConvexGroup.SuspendLayout()
        Me.ExternalGroup.SuspendLayout()
        Me.ExternalChamferPanel.SuspendLayout()
        Me.ExternalDimensionsPanel.SuspendLayout()
        Me.InternalGroup.SuspendLayout()
        Me.InternalChamferPanel.SuspendLayout()
        Me.GeneralPanel.SuspendLayout()
        CType(Me.ValidationErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'JointListGroup
        '
        Me.JointListGroup.Controls.Add(Me.JointList)
        Me.JointListGroup.Controls.Add(Me.AddButton)
        Me.JointListGroup.Controls.Add(Me.DeleteButton)
        Me.JointListGroup.Controls.Add(Me.CloneButton)
        Me.JointListGroup.Dock = System.Windows.Forms.DockStyle.Left
        Me.JointListGroup.Location = New System.Drawing.Point(0, 0)
        Me.JointListGroup.Name = "JointListGroup"
        Me.JointListGroup.Size = New System.Drawing.Size(433, 3140)
        Me.JointListGroup.TabIndex = 405
        Me.JointListGroup.TabStop = False
        Me.JointListGroup.Text = " "
        '
        'JointList
        '
        Me.JointList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.JointList.FormattingEnabled = True
        Me.JointList.Location = New System.Drawing.Point(3, 27)
        Me.JointList.Name = "JointList"
        Me.JointList.Size = New System.Drawing.Size(1517, 1587)
        Me.JointList.TabIndex = 0
        '
        'AddButton
        '
        Me.AddButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.AddButton.Id = "CONFIRM"
        Me.AddButton.Location = New System.Drawing.Point(3, 2275)
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Size = New System.Drawing.Size(1517, 75)
        Me.AddButton.TabIndex = 260
        Me.AddButton.Text = "&Add"
        '
        'DeleteButton
        '
        Me.DeleteButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DeleteButton.Enabled = False
        Me.DeleteButton.Id = "CONFIRM"
        Me.DeleteButton.Location = New System.Drawing.Point(3, 2110)
        Me.DeleteButton.Name = "DeleteButton"
        Me.DeleteButton.Size = New System.Drawing.Size(1517, 75)
        Me.DeleteButton.TabIndex = 259
        Me.DeleteButton.Text = "Delete"
        '
        'CloneButton
        '
        Me.CloneButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CloneButton.Enabled = False
        Me.CloneButton.Id = "CONFIRM"
        Me.CloneButton.Location = New System.Drawing.Point(3, 2138)
        Me.CloneButton.Name = "CloneButton"
        Me.CloneButton.Size = New System.Drawing.Size(1517, 75)
        Me.CloneButton.TabIndex = 173
        Me.CloneButton.Text = "Clone"
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Controls.Add(Me.ButtonSpacerPanel)
        Me.ButtonPanel.Controls.Add(Me.CancelButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 3140)
        Me.ButtonPanel.Name = "ButtonPanel"
        Me.ButtonPanel.Size = New System.Drawing.Size(317, 75)
        Me.ButtonPanel.TabIndex = 364
        Me.ButtonPanel.Text = "Panel1"
        '
        'OkButton
        '
        Me.OkButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.OkButton.Id = "NOICON"
        Me.OkButton.Location = New System.Drawing.Point(796, 0)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(379, 75)
        Me.OkButton.TabIndex = 258
        Me.OkButton.Text = "&Ok"
        '
        'ButtonSpacerPanel
        '
        Me.ButtonSpacerPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.ButtonSpacerPanel.Location = New System.Drawing.Point(3292, 0)
        Me.ButtonSpacerPanel.Name = "ButtonSpacerPanel"
        Me.ButtonSpacerPanel.Size = New System.Drawing.Size(72, 75)
        Me.ButtonSpacerPanel.TabIndex = 260
        Me.ButtonSpacerPanel.Text = "Panel1"
        '
        'CancelButton
        '
        Me.CancelButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.CancelButton.Id = "NOICON"
        Me.CancelButton.Location = New System.Drawing.Point(2098, 0)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(379, 75)
        Me.CancelButton.TabIndex = 259
        Me.CancelButton.Text = "&Cancel"
        '
        'PropertiesGroup
        '
        Me.PropertiesGroup.Controls.Add(Me.ConvexGroup)
        Me.PropertiesGroup.Controls.Add(Me.ExternalGroup)
        Me.PropertiesGroup.Controls.Add(Me.InternalGroup)
        Me.PropertiesGroup.Controls.Add(Me.GeneralPanel)
        Me.PropertiesGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PropertiesGroup.Enabled = False
        Me.PropertiesGroup.Location = New System.Drawing.Point(433, 0)
        Me.PropertiesGroup.Name = "PropertiesGroup"
        Me.PropertiesGroup.Size = New System.Drawing.Size(3141, 3140)
        Me.PropertiesGroup.TabIndex = 297
        Me.PropertiesGroup.TabStop = False
        Me.PropertiesGroup.Text = "SECTIONS DETAILS"
        '
        'ConvexGroup
        '
        Me.ConvexGroup.Controls.Add(Me.ConvexLabel)
        Me.ConvexGroup.Controls.Add(Me.ConvexTextBox)
        Me.ConvexGroup.Controls.Add(Me.ConvexTitleLabel)
        Me.ConvexGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.ConvexGroup.Location = New System.Drawing.Point(3, 898)
        Me.ConvexGroup.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.ConvexGroup.Name = "ConvexGroup"
        Me.ConvexGroup.Padding = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.ConvexGroup.Size = New System.Drawing.Size(3150, 72)
        Me.ConvexGroup.TabIndex = 350
        Me.ConvexGroup.TabStop = False
        Me.ConvexGroup.Text = "CORES"
        Me.ConvexGroup.Visible = False
        '
        'ConvexLabel
        '
        Me.ConvexLabel.Location = New System.Drawing.Point(2100, 15)
        Me.ConvexLabel.Name = "ConvexLabel"
        Me.ConvexLabel.Size = New System.Drawing.Size(262, 27)
        Me.ConvexLabel.TabIndex = 392
        Me.ConvexLabel.Text = "r-Convex:"
        Me.ConvexLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ConvexTextBox
        '
        Me.ConvexTextBox.Location = New System.Drawing.Point(831, 15)
        Me.ConvexTextBox.Name = "ConvexTextBox"
        Me.ConvexTextBox.Size = New System.Drawing.Size(1086, 42)
        Me.ConvexTextBox.TabIndex = 284
        '
        'ConvexTitleLabel
        '
        Me.ConvexTitleLabel.Location = New System.Drawing.Point(392, 15)
        Me.ConvexTitleLabel.Name = "ConvexTitleLabel"
        Me.ConvexTitleLabel.Size = New System.Drawing.Size(378, 27)
        Me.ConvexTitleLabel.TabIndex = 358
        Me.ConvexTitleLabel.Text = "                             [mm] or [m]"
        Me.ConvexTitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ExternalGroup
        '
        Me.ExternalGroup.Controls.Add(Me.ExternalChamferPanel)
        Me.ExternalGroup.Controls.Add(Me.ExternalHasChamferCheckBox)
        Me.ExternalGroup.Controls.Add(Me.ExternalDimensionsPanel)
        Me.ExternalGroup.Controls.Add(Me.ExternalSlantInLabel)
        Me.ExternalGroup.Controls.Add(Me.ExternalSlantInTextBox)
        Me.ExternalGroup.Controls.Add(Me.ExternalSlantInTitleLabel)
        Me.ExternalGroup.Controls.Add(Me.ExternalHrLabel)
        Me.ExternalGroup.Controls.Add(Me.ExternalHrTextBox)
        Me.ExternalGroup.Controls.Add(Me.ExternalHrTitleLabel)
        Me.ExternalGroup.Controls.Add(Me.ExternalTLabel)
        Me.ExternalGroup.Controls.Add(Me.ExternalTTextBox)
        Me.ExternalGroup.Controls.Add(Me.ExternalTTitleLabel)
        Me.ExternalGroup.Controls.Add(Me.ExternalJointIsInternalCheckBox)
        Me.ExternalGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.ExternalGroup.Location = New System.Drawing.Point(3, 41)
        Me.ExternalGroup.Name = "ExternalGroup"
        Me.ExternalGroup.Size = New System.Drawing.Size(3150, 325)
        Me.ExternalGroup.TabIndex = 410
        Me.ExternalGroup.TabStop = False
        Me.ExternalGroup.Text = "External SECTIONS DETAILS"
        Me.ExternalGroup.Visible = False
        '
        'ExternalChamferPanel
        '
        Me.ExternalChamferPanel.Controls.Add(Me.ExternalChamferLabel)
        Me.ExternalChamferPanel.Controls.Add(Me.ExternalChamferTextBox)
        Me.ExternalChamferPanel.Controls.Add(Me.ExternalChamferTitleLabel)
        Me.ExternalChamferPanel.Enabled = False
        Me.ExternalChamferPanel.Location = New System.Drawing.Point(424, 364)
        Me.ExternalChamferPanel.Name = "ExternalChamferPanel"
        Me.ExternalChamferPanel.Size = New System.Drawing.Size(803, 68)
        Me.ExternalChamferPanel.TabIndex = 30
        '
        'ExternalChamferLabel
        '
        Me.ExternalChamferLabel.Location = New System.Drawing.Point(324, 2)
        Me.ExternalChamferLabel.Name = "ExternalChamferLabel"
        Me.ExternalChamferLabel.Size = New System.Drawing.Size(262, 27)
        Me.ExternalChamferLabel.TabIndex = 882
        Me.ExternalChamferLabel.Text = "r-Convex:"
        Me.ExternalChamferLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ExternalChamferTextBox
        '
        Me.ExternalChamferTextBox.Location = New System.Drawing.Point(434, 1)
        Me.ExternalChamferTextBox.Name = "ExternalChamferTextBox"
        Me.ExternalChamferTextBox.Size = New System.Drawing.Size(1086, 42)
        Me.ExternalChamferTextBox.TabIndex = 424
        '
        'ExternalChamferTitleLabel
        '
        Me.ExternalChamferTitleLabel.Location = New System.Drawing.Point(371, 2)
        Me.ExternalChamferTitleLabel.Name = "ExternalChamferTitleLabel"
        Me.ExternalChamferTitleLabel.Size = New System.Drawing.Size(54, 27)
        Me.ExternalChamferTitleLabel.TabIndex = 829
        Me.ExternalChamferTitleLabel.Text = "[mm]"
        Me.ExternalChamferTitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ExternalHasChamferCheckBox
        '
        Me.ExternalHasChamferCheckBox.AutoSize = True
        Me.ExternalHasChamferCheckBox.Location = New System.Drawing.Point(21, 458)
        Me.ExternalHasChamferCheckBox.Name = "ExternalHasChamferCheckBox"
        Me.ExternalHasChamferCheckBox.Size = New System.Drawing.Size(389, 28)
        Me.ExternalHasChamferCheckBox.TabIndex = 32
        Me.ExternalHasChamferCheckBox.Text = "Chamfer                   [mm]"
        Me.ExternalHasChamferCheckBox.UseVisualStyleBackColor = True
        '
        'ExternalDimensionsPanel
        '
        Me.ExternalDimensionsPanel.Controls.Add(Me.ExternalTInsertLabel)
        Me.ExternalDimensionsPanel.Controls.Add(Me.ExternalTInsertTextBox)
        Me.ExternalDimensionsPanel.Controls.Add(Me.ExternalTInsertTitleLabel)
        Me.ExternalDimensionsPanel.Controls.Add(Me.ExternalHInsertLabel)
        Me.ExternalDimensionsPanel.Controls.Add(Me.ExternalHInsertTextBox)
        Me.ExternalDimensionsPanel.Controls.Add(Me.ExternalHInsertTitleLabel)
        Me.ExternalDimensionsPanel.Controls.Add(Me.ExternalTOutLabel)
        Me.ExternalDimensionsPanel.Controls.Add(Me.ExternalTOutTextBox)
        Me.ExternalDimensionsPanel.Controls.Add(Me.ExternalTOutTitleLabel)
        Me.ExternalDimensionsPanel.Controls.Add(Me.ExternalHstLabel)
        Me.ExternalDimensionsPanel.Controls.Add(Me.ExternalHstTextBox)
        Me.ExternalDimensionsPanel.Controls.Add(Me.ExternalHstTitleLabel)
        Me.ExternalDimensionsPanel.Controls.Add(Me.ExternalSlantOutLabel)
        Me.ExternalDimensionsPanel.Controls.Add(Me.ExternalSlantOutTextBox)
        Me.ExternalDimensionsPanel.Controls.Add(Me.ExternalSlantOutTitleLabel)
        Me.ExternalDimensionsPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ExternalDimensionsPanel.Location = New System.Drawing.Point(3, 310)
        Me.ExternalDimensionsPanel.Name = "ExternalDimensionsPanel"
        Me.ExternalDimensionsPanel.Size = New System.Drawing.Size(2138, 829)
        Me.ExternalDimensionsPanel.TabIndex = 1517
        Me.ExternalDimensionsPanel.Visible = False
        '
        'ExternalTInsertLabel
        '
        Me.ExternalTInsertLabel.Location = New System.Drawing.Point(2076, 1082)
        Me.ExternalTInsertLabel.Name = "ExternalTInsertLabel"
        Me.ExternalTInsertLabel.Size = New System.Drawing.Size(262, 27)
        Me.ExternalTInsertLabel.TabIndex = 378
        Me.ExternalTInsertLabel.Text = "hst (b1):"
        Me.ExternalTInsertLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ExternalTInsertTextBox
        '
        Me.ExternalTInsertTextBox.Location = New System.Drawing.Point(828, 403)
        Me.ExternalTInsertTextBox.Name = "ExternalTInsertTextBox"
        Me.ExternalTInsertTextBox.Size = New System.Drawing.Size(1086, 42)
        Me.ExternalTInsertTextBox.TabIndex = 1100
        '
        'ExternalTInsertTitleLabel
        '
        Me.ExternalTInsertTitleLabel.Location = New System.Drawing.Point(382, 892)
        Me.ExternalTInsertTitleLabel.Name = "ExternalTInsertTitleLabel"
        Me.ExternalTInsertTitleLabel.Size = New System.Drawing.Size(374, 27)
        Me.ExternalTInsertTitleLabel.TabIndex = 311
        Me.ExternalTInsertTitleLabel.Text = "                             [mm] or [m]"
        Me.ExternalTInsertTitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ExternalHInsertLabel
        '
        Me.ExternalHInsertLabel.Location = New System.Drawing.Point(2076, 458)
        Me.ExternalHInsertLabel.Name = "ExternalHInsertLabel"
        Me.ExternalHInsertLabel.Size = New System.Drawing.Size(262, 27)
        Me.ExternalHInsertLabel.TabIndex = 392
        Me.ExternalHInsertLabel.Text = "bsin:"
        Me.ExternalHInsertLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ExternalHInsertTextBox
        '
        Me.ExternalHInsertTextBox.Location = New System.Drawing.Point(828, 297)
        Me.ExternalHInsertTextBox.Name = "ExternalHInsertTextBox"
        Me.ExternalHInsertTextBox.Size = New System.Drawing.Size(1086, 42)
        Me.ExternalHInsertTextBox.TabIndex = 284
        '
        'ExternalHInsertTitleLabel
        '
        Me.ExternalHInsertTitleLabel.Location = New System.Drawing.Point(1100, 344)
        Me.ExternalHInsertTitleLabel.Name = "ExternalHInsertTitleLabel"
        Me.ExternalHInsertTitleLabel.Size = New System.Drawing.Size(358, 27)
        Me.ExternalHInsertTitleLabel.TabIndex = 358
        Me.ExternalHInsertTitleLabel.Text = "                   [mm] or [m]"
        Me.ExternalHInsertTitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ExternalTOutLabel
        '
        Me.ExternalTOutLabel.Location = New System.Drawing.Point(2076, 390)
        Me.ExternalTOutLabel.Name = "ExternalTOutLabel"
        Me.ExternalTOutLabel.Size = New System.Drawing.Size(262, 27)
        Me.ExternalTOutLabel.TabIndex = 428
        Me.ExternalTOutLabel.Text = "hst (a1):"
        Me.ExternalTOutLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ExternalTOutTextBox
        '
        Me.ExternalTOutTextBox.Location = New System.Drawing.Point(828, 293)
        Me.ExternalTOutTextBox.Name = "ExternalTOutTextBox"
        Me.ExternalTOutTextBox.Size = New System.Drawing.Size(1086, 42)
        Me.ExternalTOutTextBox.TabIndex = 1096
        '
        'ExternalTOutTitleLabel
        '
        Me.ExternalTOutTitleLabel.Location = New System.Drawing.Point(392, 298)
        Me.ExternalTOutTitleLabel.Name = "ExternalTOutTitleLabel"
        Me.ExternalTOutTitleLabel.Size = New System.Drawing.Size(392, 27)
        Me.ExternalTOutTitleLabel.TabIndex = 433
        Me.ExternalTOutTitleLabel.Text = "External Slant in J (a3:b3):"
        Me.ExternalTOutTitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ExternalHstLabel
        '
        Me.ExternalHstLabel.Location = New System.Drawing.Point(2076, 76)
        Me.ExternalHstLabel.Name = "ExternalHstLabel"
        Me.ExternalHstLabel.Size = New System.Drawing.Size(262, 27)
        Me.ExternalHstLabel.TabIndex = 307
        Me.ExternalHstLabel.Text = "hst (a2):"
        Me.ExternalHstLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ExternalHstTextBox
        '
        Me.ExternalHstTextBox.Location = New System.Drawing.Point(828, 75)
        Me.ExternalHstTextBox.Name = "ExternalHstTextBox"
        Me.ExternalHstTextBox.Size = New System.Drawing.Size(1086, 42)
        Me.ExternalHstTextBox.TabIndex = 322
        '
        'ExternalHstTitleLabel
        '
        Me.ExternalHstTitleLabel.Location = New System.Drawing.Point(291, 43)
        Me.ExternalHstTitleLabel.Name = "ExternalHstTitleLabel"
        Me.ExternalHstTitleLabel.Size = New System.Drawing.Size(319, 27)
        Me.ExternalHstTitleLabel.TabIndex = 895
        Me.ExternalHstTitleLabel.Text = "                   [mm] or [m]"
        Me.ExternalHstTitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ExternalSlantOutLabel
        '
        Me.ExternalSlantOutLabel.Location = New System.Drawing.Point(2076, 15)
        Me.ExternalSlantOutLabel.Name = "ExternalSlantOutLabel"
        Me.ExternalSlantOutLabel.Size = New System.Drawing.Size(262, 27)
        Me.ExternalSlantOutLabel.TabIndex = 30
        Me.ExternalSlantOutLabel.Text = "tout:"
        Me.ExternalSlantOutLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ExternalSlantOutTextBox
        '
        Me.ExternalSlantOutTextBox.Location = New System.Drawing.Point(828, 3)
        Me.ExternalSlantOutTextBox.Name = "ExternalSlantOutTextBox"
        Me.ExternalSlantOutTextBox.Size = New System.Drawing.Size(1086, 42)
        Me.ExternalSlantOutTextBox.TabIndex = 32
        '
        'ExternalSlantOutTitleLabel
        '
        Me.ExternalSlantOutTitleLabel.Location = New System.Drawing.Point(297, 16)
        Me.ExternalSlantOutTitleLabel.Name = "ExternalSlantOutTitleLabel"
        Me.ExternalSlantOutTitleLabel.Size = New System.Drawing.Size(314, 27)
        Me.ExternalSlantOutTitleLabel.TabIndex = 1517
        Me.ExternalSlantOutTitleLabel.Text = "                 [mm] or [m]"
        Me.ExternalSlantOutTitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ExternalSlantInLabel
        '
        Me.ExternalSlantInLabel.Location = New System.Drawing.Point(2100, 290)
        Me.ExternalSlantInLabel.Name = "ExternalSlantInLabel"
        Me.ExternalSlantInLabel.Size = New System.Drawing.Size(262, 27)
        Me.ExternalSlantInLabel.TabIndex = 1516
        Me.ExternalSlantInLabel.Text = "hr (b3):"
        Me.ExternalSlantInLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ExternalSlantInTextBox
        '
        Me.ExternalSlantInTextBox.Location = New System.Drawing.Point(831, 294)
        Me.ExternalSlantInTextBox.Name = "ExternalSlantInTextBox"
        Me.ExternalSlantInTextBox.Size = New System.Drawing.Size(1086, 42)
        Me.ExternalSlantInTextBox.TabIndex = 900
        '
        'ExternalSlantInTitleLabel
        '
        Me.ExternalSlantInTitleLabel.Location = New System.Drawing.Point(1516, 342)
        Me.ExternalSlantInTitleLabel.Name = "ExternalSlantInTitleLabel"
        Me.ExternalSlantInTitleLabel.Size = New System.Drawing.Size(430, 27)
        Me.ExternalSlantInTitleLabel.TabIndex = 1582
        Me.ExternalSlantInTitleLabel.Text = "                        [mm] or [m]"
        Me.ExternalSlantInTitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ExternalHrLabel
        '
        Me.ExternalHrLabel.Location = New System.Drawing.Point(1101, 258)
        Me.ExternalHrLabel.Name = "ExternalHrLabel"
        Me.ExternalHrLabel.Size = New System.Drawing.Size(262, 27)
        Me.ExternalHrLabel.TabIndex = 446
        Me.ExternalHrLabel.Text = "hr (a3):"
        Me.ExternalHrLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ExternalHrTextBox
        '
        Me.ExternalHrTextBox.Location = New System.Drawing.Point(1088, 81)
        Me.ExternalHrTextBox.Name = "ExternalHrTextBox"
        Me.ExternalHrTextBox.Size = New System.Drawing.Size(1086, 42)
        Me.ExternalHrTextBox.TabIndex = 1083
        '
        'ExternalHrTitleLabel
        '
        Me.ExternalHrTitleLabel.Location = New System.Drawing.Point(4401, 256)
        Me.ExternalHrTitleLabel.Name = "ExternalHrTitleLabel"
        Me.ExternalHrTitleLabel.Size = New System.Drawing.Size(908, 27)
        Me.ExternalHrTitleLabel.TabIndex = 893
        Me.ExternalHrTitleLabel.Text = "                        [mm] or [m]"
        Me.ExternalHrTitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ExternalTLabel
        '
        Me.ExternalTLabel.Location = New System.Drawing.Point(2100, 79)
        Me.ExternalTLabel.Name = "ExternalTLabel"
        Me.ExternalTLabel.Size = New System.Drawing.Size(262, 27)
        Me.ExternalTLabel.TabIndex = 882
        Me.ExternalTLabel.Text = "hr (b1):"
        Me.ExternalTLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ExternalTTextBox
        '
        Me.ExternalTTextBox.Location = New System.Drawing.Point(831, 78)
        Me.ExternalTTextBox.Name = "ExternalTTextBox"
        Me.ExternalTTextBox.Size = New System.Drawing.Size(1086, 42)
        Me.ExternalTTextBox.TabIndex = 424
        '
        'ExternalTTitleLabel
        '
        Me.ExternalTTitleLabel.Location = New System.Drawing.Point(345, 80)
        Me.ExternalTTitleLabel.Name = "ExternalTTitleLabel"
        Me.ExternalTTitleLabel.Size = New System.Drawing.Size(350, 27)
        Me.ExternalTTitleLabel.TabIndex = 829
        Me.ExternalTTitleLabel.Text = "                [mm] or [m]"
        Me.ExternalTTitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ExternalJointIsInternalCheckBox
        '
        Me.ExternalJointIsInternalCheckBox.AutoSize = True
        Me.ExternalJointIsInternalCheckBox.Location = New System.Drawing.Point(21, 66)
        Me.ExternalJointIsInternalCheckBox.Name = "ExternalJointIsInternalCheckBox"
        Me.ExternalJointIsInternalCheckBox.Size = New System.Drawing.Size(908, 28)
        Me.ExternalJointIsInternalCheckBox.TabIndex = 0
        Me.ExternalJointIsInternalCheckBox.Text = "Is the External Face an Internal Face"
        Me.ExternalJointIsInternalCheckBox.UseVisualStyleBackColor = True
        '
        'InternalGroup
        '
        Me.InternalGroup.Controls.Add(Me.InternalChamferPanel)
        Me.InternalGroup.Controls.Add(Me.InternalJointTypeComboBox)
        Me.InternalGroup.Controls.Add(Me.InternalSlantLabel)
        Me.InternalGroup.Controls.Add(Me.InternalSlantTextBox)
        Me.InternalGroup.Controls.Add(Me.InternalSlantTitleLabel)
        Me.InternalGroup.Controls.Add(Me.InternalHrTitleLabel)
        Me.InternalGroup.Controls.Add(Me.InternalHrTextBox)
        Me.InternalGroup.Controls.Add(Me.InternalTitleLabel)
        Me.InternalGroup.Controls.Add(Me.InternalTLabel)
        Me.InternalGroup.Controls.Add(Me.InternalTTextBox)
        Me.InternalGroup.Controls.Add(Me.InternalTTitleLabel)
        Me.InternalGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.InternalGroup.Location = New System.Drawing.Point(3, 1089)
        Me.InternalGroup.Name = "InternalGroup"
        Me.InternalGroup.Size = New System.Drawing.Size(3150, 897)
        Me.InternalGroup.TabIndex = 344
        Me.InternalGroup.TabStop = False
        Me.InternalGroup.Text = "Internal(s) SECTIONS DETAILS"
        Me.InternalGroup.Visible = False
        '
        'InternalChamferPanel
        '
        Me.InternalChamferPanel.Controls.Add(Me.InternalChamferOffsetLabel)
        Me.InternalChamferPanel.Controls.Add(Me.InternalChamferOffsetTextBox)
        Me.InternalChamferPanel.Controls.Add(Me.InternalChamferOffsetTitleLabel)
        Me.InternalChamferPanel.Controls.Add(Me.InternalChamferLabel)
        Me.InternalChamferPanel.Controls.Add(Me.InternalChamferTextBox)
        Me.InternalChamferPanel.Controls.Add(Me.InternalChamferTitleLabel)
        Me.InternalChamferPanel.Location = New System.Drawing.Point(438, 257)
        Me.InternalChamferPanel.Name = "InternalChamferPanel"
        Me.InternalChamferPanel.Size = New System.Drawing.Size(1523, 342)
        Me.InternalChamferPanel.TabIndex = 424
        Me.InternalChamferPanel.Visible = False
        '
        'InternalChamferOffsetLabel
        '
        Me.InternalChamferOffsetLabel.Location = New System.Drawing.Point(1517, 78)
        Me.InternalChamferOffsetLabel.Name = "InternalChamferOffsetLabel"
        Me.InternalChamferOffsetLabel.Size = New System.Drawing.Size(262, 27)
        Me.InternalChamferOffsetLabel.TabIndex = 882
        Me.InternalChamferOffsetLabel.Text = "h:"
        Me.InternalChamferOffsetLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'InternalChamferOffsetTextBox
        '
        Me.InternalChamferOffsetTextBox.Location = New System.Drawing.Point(301, 77)
        Me.InternalChamferOffsetTextBox.Name = "InternalChamferOffsetTextBox"
        Me.InternalChamferOffsetTextBox.Size = New System.Drawing.Size(1086, 42)
        Me.InternalChamferOffsetTextBox.TabIndex = 424
        '
        'InternalChamferOffsetTitleLabel
        '
        Me.InternalChamferOffsetTitleLabel.Location = New System.Drawing.Point(23, 79)
        Me.InternalChamferOffsetTitleLabel.Name = "InternalChamferOffsetTitleLabel"
        Me.InternalChamferOffsetTitleLabel.Size = New System.Drawing.Size(82, 27)
        Me.InternalChamferOffsetTitleLabel.TabIndex = 829
        Me.InternalChamferOffsetTitleLabel.Text = "[mm]"
        Me.InternalChamferOffsetTitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'InternalChamferLabel
        '
        Me.InternalChamferLabel.Location = New System.Drawing.Point(1517, 19)
        Me.InternalChamferLabel.Name = "InternalChamferLabel"
        Me.InternalChamferLabel.Size = New System.Drawing.Size(262, 27)
        Me.InternalChamferLabel.TabIndex = 377
        Me.InternalChamferLabel.Text = "L ="
        Me.InternalChamferLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'InternalChamferTextBox
        '
        Me.InternalChamferTextBox.Location = New System.Drawing.Point(301, 18)
        Me.InternalChamferTextBox.Name = "InternalChamferTextBox"
        Me.InternalChamferTextBox.Size = New System.Drawing.Size(1086, 42)
        Me.InternalChamferTextBox.TabIndex = 586
        '
        'InternalChamferTitleLabel
        '
        Me.InternalChamferTitleLabel.Location = New System.Drawing.Point(-1, 20)
        Me.InternalChamferTitleLabel.Name = "InternalChamferTitleLabel"
        Me.InternalChamferTitleLabel.Size = New System.Drawing.Size(54, 27)
        Me.InternalChamferTitleLabel.TabIndex = 468
        Me.InternalChamferTitleLabel.Text = "[mm]"
        Me.InternalChamferTitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'InternalJointTypeComboBox
        '
        Me.InternalJointTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.InternalJointTypeComboBox.FormattingEnabled = True
        Me.InternalJointTypeComboBox.Items.AddRange(New Object() {"Box type", "Triangular type"})
        Me.InternalJointTypeComboBox.Location = New System.Drawing.Point(1534, 14)
        Me.InternalJointTypeComboBox.Name = "InternalJointTypeComboBox"
        Me.InternalJointTypeComboBox.Size = New System.Drawing.Size(423, 67)
        Me.InternalJointTypeComboBox.TabIndex = 829
        '
        'InternalSlantLabel
        '
        Me.InternalSlantLabel.Location = New System.Drawing.Point(1101, 331)
        Me.InternalSlantLabel.Name = "InternalSlantLabel"
        Me.InternalSlantLabel.Size = New System.Drawing.Size(262, 27)
        Me.InternalSlantLabel.TabIndex = 377
        Me.InternalSlantLabel.Text = "bsin/tan(45) ="
        Me.InternalSlantLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'InternalSlantTextBox
        '
        Me.InternalSlantTextBox.Location = New System.Drawing.Point(1088, 333)
        Me.InternalSlantTextBox.Name = "InternalSlantTextBox"
        Me.InternalSlantTextBox.Size = New System.Drawing.Size(1086, 42)
        Me.InternalSlantTextBox.TabIndex = 586
        '
        'InternalSlantTitleLabel
        '
        Me.InternalSlantTitleLabel.Location = New System.Drawing.Point(17, 285)
        Me.InternalSlantTitleLabel.Name = "InternalSlantTitleLabel"
        Me.InternalSlantTitleLabel.Size = New System.Drawing.Size(344, 27)
        Me.InternalSlantTitleLabel.TabIndex = 468
        Me.InternalSlantTitleLabel.Text = "                [mm] or [m]"
        Me.InternalSlantTitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'InternalHrTitleLabel
        '
        Me.InternalHrTitleLabel.Location = New System.Drawing.Point(1101, 173)
        Me.InternalHrTitleLabel.Name = "InternalHrTitleLabel"
        Me.InternalHrTitleLabel.Size = New System.Drawing.Size(262, 27)
        Me.InternalHrTitleLabel.TabIndex = 1102
        Me.InternalHrTitleLabel.Text = "Internal hr:"
        Me.InternalHrTitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'InternalHrTextBox
        '
        Me.InternalHrTextBox.Location = New System.Drawing.Point(1088, 260)
        Me.InternalHrTextBox.Name = "InternalHrTextBox"
        Me.InternalHrTextBox.Size = New System.Drawing.Size(1086, 42)
        Me.InternalHrTextBox.TabIndex = 287
        '
        'InternalTitleLabel
        '
        Me.InternalTitleLabel.Location = New System.Drawing.Point(17, 261)
        Me.InternalTitleLabel.Name = "InternalTitleLabel"
        Me.InternalTitleLabel.Size = New System.Drawing.Size(344, 27)
        Me.InternalTitleLabel.TabIndex = 38
        Me.InternalTitleLabel.Text = "hst -  Slant Length:"
        Me.InternalTitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'InternalTLabel
        '
        Me.InternalTLabel.Location = New System.Drawing.Point(1101, 42)
        Me.InternalTLabel.Name = "InternalTLabel"
        Me.InternalTLabel.Size = New System.Drawing.Size(262, 27)
        Me.InternalTLabel.TabIndex = 375
        Me.InternalTLabel.Text = "t:"
        Me.InternalTLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'InternalTTextBox
        '
        Me.InternalTTextBox.Location = New System.Drawing.Point(1088, 66)
        Me.InternalTTextBox.Name = "InternalTTextBox"
        Me.InternalTTextBox.Size = New System.Drawing.Size(1086, 42)
        Me.InternalTTextBox.TabIndex = 371
        '
        'InternalTTitleLabel
        '
        Me.InternalTTitleLabel.Location = New System.Drawing.Point(15, 67)
        Me.InternalTTitleLabel.Name = "InternalTTitleLabel"
        Me.InternalTTitleLabel.Size = New System.Drawing.Size(350, 27)
        Me.InternalTTitleLabel.TabIndex = 313
        Me.InternalTTitleLabel.Text = "                [mm] or [m]"
        Me.InternalTTitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GeneralPanel
        '
        Me.GeneralPanel.Controls.Add(Me.JointLLabel)
        Me.GeneralPanel.Controls.Add(Me.JointLTextBox)
        Me.GeneralPanel.Controls.Add(Me.JointLTitleLabel)
        Me.GeneralPanel.Controls.Add(Me.TypeLabel)
        Me.GeneralPanel.Controls.Add(Me.TypeComboBox)
        Me.GeneralPanel.Controls.Add(Me.NameLabel)
        Me.GeneralPanel.Controls.Add(Me.NameTextBox)
        Me.GeneralPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.GeneralPanel.Location = New System.Drawing.Point(3, 27)
        Me.GeneralPanel.Name = "GeneralPanel"
        Me.GeneralPanel.Size = New System.Drawing.Size(3150, 396)
        Me.GeneralPanel.TabIndex = 458
        '
        'JointLLabel
        '
        Me.JointLLabel.Location = New System.Drawing.Point(1587, 390)
        Me.JointLLabel.Name = "JointLLabel"
        Me.JointLLabel.Size = New System.Drawing.Size(262, 27)
        Me.JointLLabel.TabIndex = 1102
        Me.JointLLabel.Text = "L:"
        Me.JointLLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JointLTextBox
        '
        Me.JointLTextBox.Location = New System.Drawing.Point(391, 293)
        Me.JointLTextBox.Name = "JointLTextBox"
        Me.JointLTextBox.Size = New System.Drawing.Size(1086, 42)
        Me.JointLTextBox.TabIndex = 287
        '
        'JointLTitleLabel
        '
        Me.JointLTitleLabel.Location = New System.Drawing.Point(448, 298)
        Me.JointLTitleLabel.Name = "JointLTitleLabel"
        Me.JointLTitleLabel.Size = New System.Drawing.Size(1101, 27)
        Me.JointLTitleLabel.TabIndex = 38
        Me.JointLTitleLabel.Text = "         [mm] or [m]"
        Me.JointLTitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TypeLabel
        '
        Me.TypeLabel.Location = New System.Drawing.Point(18, 76)
        Me.TypeLabel.Name = "TypeLabel"
        Me.TypeLabel.Size = New System.Drawing.Size(405, 27)
        Me.TypeLabel.TabIndex = 297
        Me.TypeLabel.Text = "                  Internal Type:"
        Me.TypeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TypeComboBox
        '
        Me.TypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TypeComboBox.FormattingEnabled = True
        Me.TypeComboBox.Items.AddRange(New Object() {"Box type", "Snap type", "Lateral Snap-type", "Pre-cast type", "Embebbed"})
        Me.TypeComboBox.Location = New System.Drawing.Point(448, 74)
        Me.TypeComboBox.Name = "TypeComboBox"
        Me.TypeComboBox.Size = New System.Drawing.Size(443, 67)
        Me.TypeComboBox.TabIndex = 364
        '
        'NameLabel
        '
        Me.NameLabel.Location = New System.Drawing.Point(18, 15)
        Me.NameLabel.Name = "NameLabel"
        Me.NameLabel.Size = New System.Drawing.Size(405, 27)
        Me.NameLabel.TabIndex = 405
        Me.NameLabel.Text = "                  Name:"
        Me.NameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NameTextBox
        '
        Me.NameTextBox.Location = New System.Drawing.Point(448, 3)
        Me.NameTextBox.Name = "NameTextBox"
        Me.NameTextBox.Size = New System.Drawing.Size(1536, 42)
        Me.NameTextBox.TabIndex = 1086
        '
        'ValidationErrorProvider
        '
        Me.ValidationErrorProvider.ContainerControl = Me
        '
        'FRM_SegmentalJoint
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(5.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(79, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(317, 789)
        Me.Controls.Add(Me.PropertiesGroup)
        Me.Controls.Add(Me.JointListGroup)
        Me.Controls.Add(Me.ButtonPanel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_SegmentalJoint"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "SEGMENTAL JOINT DG"
        Me.JointListGroup.ResumeLayout(False)
        Me.ButtonPanel.ResumeLayout(False)
        Me.PropertiesGroup.ResumeLayout(False)
        Me.ConvexGroup.ResumeLayout(False)
        Me.ConvexGroup.PerformLayout()
        Me.ExternalGroup.ResumeLayout(False)
        Me.ExternalGroup.PerformLayout()
        Me.ExternalChamferPanel.ResumeLayout(False)
        Me.ExternalChamferPanel.PerformLayout()
        Me.ExternalDimensionsPanel.ResumeLayout(False)
        Me.ExternalDimensionsPanel.PerformLayout()
        Me.InternalGroup.ResumeLayout(False)
        Me.InternalGroup.PerformLayout()
        Me.InternalChamferPanel.ResumeLayout(False)
        Me.InternalChamferPanel.PerformLayout()
        Me.GeneralPanel.ResumeLayout(False)
        Me.GeneralPanel.PerformLayout()
        CType(Me.ValidationErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents JointListGroup As System.Windows.Forms.GroupBox
    Friend WithEvents JointList As System.Windows.Forms.ListBox
    Friend WithEvents AddButton As Elegant.Ui.Button
    Friend WithEvents DeleteButton As Elegant.Ui.Button
    Friend WithEvents CloneButton As Elegant.Ui.Button
    Friend WithEvents ButtonPanel As Elegant.Ui.Panel
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents ButtonSpacerPanel As Elegant.Ui.Panel
    Friend Shadows WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents PropertiesGroup As System.Windows.Forms.GroupBox
    Friend WithEvents TypeLabel As System.Windows.Forms.Label
    Friend WithEvents TypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents NameLabel As System.Windows.Forms.Label
    Friend WithEvents NameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents InternalGroup As System.Windows.Forms.GroupBox
    Friend WithEvents GeneralPanel As System.Windows.Forms.Panel
    Friend WithEvents InternalHrTitleLabel As System.Windows.Forms.Label
    Friend WithEvents InternalHrTextBox As System.Windows.Forms.TextBox
    Friend WithEvents InternalTitleLabel As System.Windows.Forms.Label
    Friend WithEvents InternalTLabel As System.Windows.Forms.Label
    Friend WithEvents InternalTTextBox As System.Windows.Forms.TextBox
    Friend WithEvents InternalTTitleLabel As System.Windows.Forms.Label
    Friend WithEvents InternalSlantLabel As System.Windows.Forms.Label
    Friend WithEvents InternalSlantTextBox As System.Windows.Forms.TextBox
    Friend WithEvents InternalSlantTitleLabel As System.Windows.Forms.Label
    Friend WithEvents ExternalGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ExternalDimensionsPanel As System.Windows.Forms.Panel
    Friend WithEvents ExternalHstLabel As System.Windows.Forms.Label
    Friend WithEvents ExternalHstTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ExternalHstTitleLabel As System.Windows.Forms.Label
    Friend WithEvents ExternalSlantOutLabel As System.Windows.Forms.Label
    Friend WithEvents ExternalSlantOutTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ExternalSlantOutTitleLabel As System.Windows.Forms.Label
    Friend WithEvents ExternalSlantInLabel As System.Windows.Forms.Label
    Friend WithEvents ExternalSlantInTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ExternalSlantInTitleLabel As System.Windows.Forms.Label
    Friend WithEvents ExternalHrLabel As System.Windows.Forms.Label
    Friend WithEvents ExternalHrTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ExternalHrTitleLabel As System.Windows.Forms.Label
    Friend WithEvents ExternalTLabel As System.Windows.Forms.Label
    Friend WithEvents ExternalTTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ExternalTTitleLabel As System.Windows.Forms.Label
    Friend WithEvents ExternalJointIsInternalCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ValidationErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents JointLLabel As System.Windows.Forms.Label
    Friend WithEvents JointLTextBox As System.Windows.Forms.TextBox
    Friend WithEvents JointLTitleLabel As System.Windows.Forms.Label
    Friend WithEvents ExternalTOutLabel As System.Windows.Forms.Label
    Friend WithEvents ExternalTOutTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ExternalTOutTitleLabel As System.Windows.Forms.Label
    Friend WithEvents InternalChamferPanel As System.Windows.Forms.Panel
    Friend WithEvents InternalChamferLabel As System.Windows.Forms.Label
    Friend WithEvents InternalChamferTextBox As System.Windows.Forms.TextBox
    Friend WithEvents InternalChamferTitleLabel As System.Windows.Forms.Label
    Friend WithEvents InternalJointTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents InternalChamferOffsetLabel As System.Windows.Forms.Label
    Friend WithEvents InternalChamferOffsetTextBox As System.Windows.Forms.TextBox
    Friend WithEvents InternalChamferOffsetTitleLabel As System.Windows.Forms.Label
    Friend WithEvents ExternalHInsertLabel As System.Windows.Forms.Label
    Friend WithEvents ExternalHInsertTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ExternalHInsertTitleLabel As System.Windows.Forms.Label
    Friend WithEvents ExternalTInsertLabel As System.Windows.Forms.Label
    Friend WithEvents ExternalTInsertTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ExternalTInsertTitleLabel As System.Windows.Forms.Label
    Friend WithEvents ExternalChamferPanel As System.Windows.Forms.Panel
    Friend WithEvents ExternalChamferLabel As System.Windows.Forms.Label
    Friend WithEvents ExternalChamferTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ExternalChamferTitleLabel As System.Windows.Forms.Label
    Friend WithEvents ExternalHasChamferCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ConvexGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ConvexLabel As System.Windows.Forms.Label
    Friend WithEvents ConvexTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ConvexTitleLabel As System.Windows.Forms.Label
End Class
