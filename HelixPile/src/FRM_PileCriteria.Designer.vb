<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_PileCriteria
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
        Me.PileGroupBox = New System.Windows.Forms.GroupBox()
        Me.PileListPanel = New System.Windows.Forms.Panel()
        Me.PileListBox = New System.Windows.Forms.ListBox()
        Me.NewPileButton = New Elegant.Ui.Button()
        Me.DeletePileButton = New Elegant.Ui.Button()
        Me.ButtonsPanel = New System.Windows.Forms.Panel()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.ButtonsSpacerPanel = New Elegant.Ui.Panel()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.CriteriaGroupBox = New System.Windows.Forms.GroupBox()
        Me.SettingsGroupBox = New System.Windows.Forms.GroupBox()
        Me.SetElasticButtonD = New System.Windows.Forms.Button()
        Me.MaxNetPanel = New System.Windows.Forms.Panel()
        Me.MaxNetHeaderLabel = New System.Windows.Forms.Label()
        Me.MaxNetTextBox = New System.Windows.Forms.TextBox()
        Me.MaxNetLabelA = New System.Windows.Forms.Label()
        Me.MaxNetLabelB = New System.Windows.Forms.Label()
        Me.MaxNetLabelC = New System.Windows.Forms.Label()
        Me.HasMaxNetCheckBox = New Elegant.Ui.CheckBox()
        Me.DplateTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.SetElasticButtonA = New System.Windows.Forms.Button()
        Me.SetElasticButtonB = New System.Windows.Forms.Button()
        Me.SetElasticButtonC = New System.Windows.Forms.Button()
        Me.UltimateCheckBox = New Elegant.Ui.CheckBox()
        Me.DetermineLoadCheckBox = New Elegant.Ui.CheckBox()
        Me.ValueUnitLabelA = New System.Windows.Forms.Label()
        Me.ValueUnitLabelB = New System.Windows.Forms.Label()
        Me.BoldLabelA = New System.Windows.Forms.Label()
        Me.ValueLabelA = New System.Windows.Forms.Label()
        Me.BoldLabelB = New System.Windows.Forms.Label()
        Me.ValueLabelB = New System.Windows.Forms.Label()
        Me.ElTextBox = New System.Windows.Forms.TextBox()
        Me.ElHeaderLabel = New System.Windows.Forms.Label()
        Me.BsHeaderLabel = New System.Windows.Forms.Label()
        Me.BsBoldLabel = New System.Windows.Forms.Label()
        Me.BsTextBox = New System.Windows.Forms.TextBox()
        Me.AHeaderLabel = New System.Windows.Forms.Label()
        Me.BsUnitLabel = New System.Windows.Forms.Label()
        Me.AValueLabel = New System.Windows.Forms.Label()
        Me.BpTextBox = New System.Windows.Forms.TextBox()
        Me.ATextBox = New System.Windows.Forms.TextBox()
        Me.NameHeaderLabel = New System.Windows.Forms.Label()
        Me.BpHeaderLabel = New System.Windows.Forms.Label()
        Me.BpUnitLabel = New System.Windows.Forms.Label()
        Me.FlagsGroupBox = New System.Windows.Forms.GroupBox()
        Me.VisibleCheckBox = New Elegant.Ui.CheckBox()
        Me.ActiveCheckBox = New Elegant.Ui.CheckBox()
        Me.NameGroupBox = New System.Windows.Forms.GroupBox()
        Me.NameTextBox = New System.Windows.Forms.TextBox()
        Me.ColorButton = New System.Windows.Forms.Button()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.SlopeGroupPanel = New System.Windows.Forms.Panel()
        Me.UseSlopeCheckBox = New Elegant.Ui.CheckBox()
        Me.SlopePanel = New System.Windows.Forms.Panel()
        Me.SlopeHeaderLabel = New System.Windows.Forms.Label()
        Me.SlopeTextBox = New System.Windows.Forms.TextBox()
        Me.SlopeBoldLabel = New System.Windows.Forms.Label()
        Me.SlopeLabelA = New System.Windows.Forms.Label()
        Me.SlopeLabelB = New System.Windows.Forms.Label()
        Me.SetElasticButtonE = New System.Windows.Forms.Button()
        Me.PileGroupBox.SuspendLayout()
        Me.PileListPanel.SuspendLayout()
        Me.ButtonsPanel.SuspendLayout()
        Me.CriteriaGroupBox.SuspendLayout()
        Me.SettingsGroupBox.SuspendLayout()
        Me.MaxNetPanel.SuspendLayout()
        Me.FlagsGroupBox.SuspendLayout()
        Me.NameGroupBox.SuspendLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SlopeGroupPanel.SuspendLayout()
        Me.SlopePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'PileGroupBox
        '
        Me.PileGroupBox.Controls.Add(Me.PileListPanel)
        Me.PileGroupBox.Controls.Add(Me.NewPileButton)
        Me.PileGroupBox.Controls.Add(Me.DeletePileButton)
        Me.PileGroupBox.Dock = System.Windows.Forms.DockStyle.Left
        Me.PileGroupBox.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.PileGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.PileGroupBox.Name = "PileGroupBox"
        Me.PileGroupBox.Size = New System.Drawing.Size(434, 3141)
        Me.PileGroupBox.TabIndex = 259
        Me.PileGroupBox.TabStop = False
        Me.PileGroupBox.Text = "Criteria"
        '
        'PileListPanel
        '
        Me.PileListPanel.Controls.Add(Me.PileListBox)
        Me.PileListPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.PileListPanel.Location = New System.Drawing.Point(3, 32)
        Me.PileListPanel.Name = "PileListPanel"
        Me.PileListPanel.Size = New System.Drawing.Size(445, 1597)
        Me.PileListPanel.TabIndex = 67
        '
        'PileListBox
        '
        Me.PileListBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PileListBox.FormattingEnabled = True
        Me.PileListBox.Location = New System.Drawing.Point(0, 0)
        Me.PileListBox.Name = "PileListBox"
        Me.PileListBox.Size = New System.Drawing.Size(445, 1597)
        Me.PileListBox.TabIndex = 28
        '
        'NewPileButton
        '
        Me.NewPileButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.NewPileButton.Id = ""
        Me.NewPileButton.Location = New System.Drawing.Point(3, 2087)
        Me.NewPileButton.Name = "NewPileButton"
        Me.NewPileButton.Size = New System.Drawing.Size(445, 258)
        Me.NewPileButton.TabIndex = 66
        Me.NewPileButton.Text = "NEW"
        Me.NewPileButton.WordWrap = True
        '
        'DeletePileButton
        '
        Me.DeletePileButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DeletePileButton.Id = ""
        Me.DeletePileButton.Location = New System.Drawing.Point(3, 2113)
        Me.DeletePileButton.Name = "DeletePileButton"
        Me.DeletePileButton.Size = New System.Drawing.Size(445, 258)
        Me.DeletePileButton.TabIndex = 42
        Me.DeletePileButton.Text = "DELETE"
        Me.DeletePileButton.WordWrap = True
        '
        'ButtonsPanel
        '
        Me.ButtonsPanel.Controls.Add(Me.OkButton)
        Me.ButtonsPanel.Controls.Add(Me.ButtonsSpacerPanel)
        Me.ButtonsPanel.Controls.Add(Me.CancelButton)
        Me.ButtonsPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonsPanel.Location = New System.Drawing.Point(0, 3141)
        Me.ButtonsPanel.Name = "ButtonsPanel"
        Me.ButtonsPanel.Size = New System.Drawing.Size(2074, 77)
        Me.ButtonsPanel.TabIndex = 260
        '
        'OkButton
        '
        Me.OkButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.OkButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.OkButton.Location = New System.Drawing.Point(1575, 0)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(379, 77)
        Me.OkButton.TabIndex = 260
        Me.OkButton.Text = "OK"
        Me.OkButton.UseVisualStyleBackColor = False
        '
        'ButtonsSpacerPanel
        '
        Me.ButtonsSpacerPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.ButtonsSpacerPanel.Location = New System.Drawing.Point(812, 0)
        Me.ButtonsSpacerPanel.Name = "Panel1"
        Me.ButtonsSpacerPanel.Size = New System.Drawing.Size(66, 77)
        Me.ButtonsSpacerPanel.TabIndex = 259
        Me.ButtonsSpacerPanel.Text = "Panel1"
        '
        'CancelButton
        '
        Me.CancelButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.CancelButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.CancelButton.Location = New System.Drawing.Point(1363, 0)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(379, 77)
        Me.CancelButton.TabIndex = 173
        Me.CancelButton.Text = "CANCEL"
        Me.CancelButton.UseVisualStyleBackColor = False
        '
        'CriteriaGroupBox
        '
        Me.CriteriaGroupBox.Controls.Add(Me.SettingsGroupBox)
        Me.CriteriaGroupBox.Controls.Add(Me.FlagsGroupBox)
        Me.CriteriaGroupBox.Controls.Add(Me.NameGroupBox)
        Me.CriteriaGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CriteriaGroupBox.Enabled = False
        Me.CriteriaGroupBox.Location = New System.Drawing.Point(434, 0)
        Me.CriteriaGroupBox.Name = "CriteriaGroupBox"
        Me.CriteriaGroupBox.Size = New System.Drawing.Size(799, 3141)
        Me.CriteriaGroupBox.TabIndex = 173
        Me.CriteriaGroupBox.TabStop = False
        Me.CriteriaGroupBox.Text = "Criterion"
        '
        'SettingsGroupBox
        '
        Me.SettingsGroupBox.Controls.Add(Me.SetElasticButtonE)
        Me.SettingsGroupBox.Controls.Add(Me.SlopePanel)
        Me.SettingsGroupBox.Controls.Add(Me.UseSlopeCheckBox)
        Me.SettingsGroupBox.Controls.Add(Me.SetElasticButtonD)
        Me.SettingsGroupBox.Controls.Add(Me.MaxNetPanel)
        Me.SettingsGroupBox.Controls.Add(Me.HasMaxNetCheckBox)
        Me.SettingsGroupBox.Controls.Add(Me.SetElasticButtonA)
        Me.SettingsGroupBox.Controls.Add(Me.SetElasticButtonB)
        Me.SettingsGroupBox.Controls.Add(Me.SetElasticButtonC)
        Me.SettingsGroupBox.Controls.Add(Me.UltimateCheckBox)
        Me.SettingsGroupBox.Controls.Add(Me.DetermineLoadCheckBox)
        Me.SettingsGroupBox.Controls.Add(Me.SlopeGroupPanel)
        Me.SettingsGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SettingsGroupBox.Location = New System.Drawing.Point(3, 1083)
        Me.SettingsGroupBox.Name = "SettingsGroupBox"
        Me.SettingsGroupBox.Size = New System.Drawing.Size(2272, 1553)
        Me.SettingsGroupBox.TabIndex = 261
        Me.SettingsGroupBox.TabStop = False
        Me.SettingsGroupBox.Text = "Plate"
        '
        'SetElasticButtonD
        '
        Me.SetElasticButtonD.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.SetElasticButtonD.Location = New System.Drawing.Point(375, 437)
        Me.SetElasticButtonD.Name = "SetElasticButtonD"
        Me.SetElasticButtonD.Size = New System.Drawing.Size(375, 72)
        Me.SetElasticButtonD.TabIndex = 306
        Me.SetElasticButtonD.Tag = "1"
        Me.SetElasticButtonD.Text = "SET MODULUS"
        Me.SetElasticButtonD.UseVisualStyleBackColor = False
        '
        'MaxNetPanel
        '
        Me.MaxNetPanel.Controls.Add(Me.MaxNetHeaderLabel)
        Me.MaxNetPanel.Controls.Add(Me.MaxNetTextBox)
        Me.MaxNetPanel.Controls.Add(Me.MaxNetLabelA)
        Me.MaxNetPanel.Controls.Add(Me.MaxNetLabelB)
        Me.MaxNetPanel.Controls.Add(Me.MaxNetLabelC)
        Me.MaxNetPanel.Location = New System.Drawing.Point(381, 34)
        Me.MaxNetPanel.Name = "MaxNetPanel"
        Me.MaxNetPanel.Size = New System.Drawing.Size(1101, 256)
        Me.MaxNetPanel.TabIndex = 263
        Me.MaxNetPanel.Visible = False
        '
        'MaxNetHeaderLabel
        '
        Me.MaxNetHeaderLabel.Location = New System.Drawing.Point(289, 15)
        Me.MaxNetHeaderLabel.Name = "MaxNetHeaderLabel"
        Me.MaxNetHeaderLabel.Size = New System.Drawing.Size(342, 66)
        Me.MaxNetHeaderLabel.TabIndex = 66
        Me.MaxNetHeaderLabel.Text = "t/m2"
        Me.MaxNetHeaderLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'MaxNetTextBox
        '
        Me.MaxNetTextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.MaxNetTextBox.Location = New System.Drawing.Point(331, 15)
        Me.MaxNetTextBox.Name = "MaxNetTextBox"
        Me.MaxNetTextBox.Size = New System.Drawing.Size(81, 42)
        Me.MaxNetTextBox.TabIndex = 14
        '
        'MaxNetLabelA
        '
        Me.MaxNetLabelA.Font = New System.Drawing.Font("Consolas", 27.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaxNetLabelA.Location = New System.Drawing.Point(24, 32)
        Me.MaxNetLabelA.Name = "MaxNetLabelA"
        Me.MaxNetLabelA.Size = New System.Drawing.Size(262, 26)
        Me.MaxNetLabelA.TabIndex = 32
        Me.MaxNetLabelA.Text = "Yield" & Global.Microsoft.VisualBasic.ChrW(8804) & "Net Settlement"
        '
        'MaxNetLabelB
        '
        Me.MaxNetLabelB.Location = New System.Drawing.Point(3, 3)
        Me.MaxNetLabelB.Name = "MaxNetLabelB"
        Me.MaxNetLabelB.Size = New System.Drawing.Size(67, 66)
        Me.MaxNetLabelB.TabIndex = 26
        Me.MaxNetLabelB.Text = "mm"
        Me.MaxNetLabelB.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'MaxNetLabelC
        '
        Me.MaxNetLabelC.Location = New System.Drawing.Point(43, 15)
        Me.MaxNetLabelC.Name = "MaxNetLabelC"
        Me.MaxNetLabelC.Size = New System.Drawing.Size(257, 28)
        Me.MaxNetLabelC.TabIndex = 28
        Me.MaxNetLabelC.Text = "Diameter"
        Me.MaxNetLabelC.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'HasMaxNetCheckBox
        '
        Me.HasMaxNetCheckBox.Id = ""
        Me.HasMaxNetCheckBox.Location = New System.Drawing.Point(3, 309)
        Me.HasMaxNetCheckBox.Name = "HasMaxNetCheckBox"
        Me.HasMaxNetCheckBox.Size = New System.Drawing.Size(314, 72)
        Me.HasMaxNetCheckBox.TabIndex = 54
        Me.HasMaxNetCheckBox.Text = "MAX Net Settlement"
        '
        'DplateTypeComboBox
        '
        Me.DplateTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DplateTypeComboBox.FormattingEnabled = True
        Me.DplateTypeComboBox.Items.AddRange(New Object() {"BORED", "DRIVEN", "NOT DETERMINED"})
        Me.DplateTypeComboBox.Location = New System.Drawing.Point(24, 295)
        Me.DplateTypeComboBox.Name = "DplateTypeComboBox"
        Me.DplateTypeComboBox.Size = New System.Drawing.Size(450, 67)
        Me.DplateTypeComboBox.TabIndex = 262
        '
        'SetElasticButtonA
        '
        Me.SetElasticButtonA.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.SetElasticButtonA.Location = New System.Drawing.Point(351, 419)
        Me.SetElasticButtonA.Name = "SetElasticButtonA"
        Me.SetElasticButtonA.Size = New System.Drawing.Size(1102, 77)
        Me.SetElasticButtonA.TabIndex = 174
        Me.SetElasticButtonA.Tag = "0"
        Me.SetElasticButtonA.Text = "SET ELASTIC MODULUS"
        Me.SetElasticButtonA.UseVisualStyleBackColor = False
        '
        'SetElasticButtonB
        '
        Me.SetElasticButtonB.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.SetElasticButtonB.Location = New System.Drawing.Point(375, 419)
        Me.SetElasticButtonB.Name = "SetElasticButtonB"
        Me.SetElasticButtonB.Size = New System.Drawing.Size(375, 77)
        Me.SetElasticButtonB.TabIndex = 261
        Me.SetElasticButtonB.Tag = "1"
        Me.SetElasticButtonB.Text = "SET MODULUS"
        Me.SetElasticButtonB.UseVisualStyleBackColor = False
        '
        'SetElasticButtonC
        '
        Me.SetElasticButtonC.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.SetElasticButtonC.Location = New System.Drawing.Point(-1, 419)
        Me.SetElasticButtonC.Name = "SetElasticButtonC"
        Me.SetElasticButtonC.Size = New System.Drawing.Size(371, 77)
        Me.SetElasticButtonC.TabIndex = 173
        Me.SetElasticButtonC.Tag = "2"
        Me.SetElasticButtonC.Text = "SET ELASTIC LENGTH"
        Me.SetElasticButtonC.UseVisualStyleBackColor = False
        '
        'UltimateCheckBox
        '
        Me.UltimateCheckBox.Id = ""
        Me.UltimateCheckBox.Location = New System.Drawing.Point(3, 44)
        Me.UltimateCheckBox.Name = "UltimateCheckBox"
        Me.UltimateCheckBox.Size = New System.Drawing.Size(2088, 72)
        Me.UltimateCheckBox.TabIndex = 67
        Me.UltimateCheckBox.Text = "Use as ULTIMATE Criterion"
        '
        'DetermineLoadCheckBox
        '
        Me.DetermineLoadCheckBox.Id = ""
        Me.DetermineLoadCheckBox.Location = New System.Drawing.Point(3, 1521)
        Me.DetermineLoadCheckBox.Name = "DetermineLoadCheckBox"
        Me.DetermineLoadCheckBox.Size = New System.Drawing.Size(459, 72)
        Me.DetermineLoadCheckBox.TabIndex = 66
        Me.DetermineLoadCheckBox.Text = "Determine Load from Criterion"
        '
        'ValueUnitLabelA
        '
        Me.ValueUnitLabelA.Location = New System.Drawing.Point(408, 257)
        Me.ValueUnitLabelA.Name = "ValueUnitLabelA"
        Me.ValueUnitLabelA.Size = New System.Drawing.Size(377, 66)
        Me.ValueUnitLabelA.TabIndex = 14
        Me.ValueUnitLabelA.Text = "Dp"
        Me.ValueUnitLabelA.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ValueUnitLabelB
        '
        Me.ValueUnitLabelB.Location = New System.Drawing.Point(257, 257)
        Me.ValueUnitLabelB.Name = "ValueUnitLabelB"
        Me.ValueUnitLabelB.Size = New System.Drawing.Size(377, 66)
        Me.ValueUnitLabelB.TabIndex = 28
        Me.ValueUnitLabelB.Text = "qp"
        Me.ValueUnitLabelB.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BoldLabelA
        '
        Me.BoldLabelA.Font = New System.Drawing.Font("Consolas", 27.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BoldLabelA.Location = New System.Drawing.Point(1360, 306)
        Me.BoldLabelA.Name = "BoldLabelA"
        Me.BoldLabelA.Size = New System.Drawing.Size(67, 26)
        Me.BoldLabelA.TabIndex = 32
        Me.BoldLabelA.Text = "MPa"
        '
        'ValueLabelA
        '
        Me.ValueLabelA.Location = New System.Drawing.Point(373, 257)
        Me.ValueLabelA.Name = "ValueLabelA"
        Me.ValueLabelA.Size = New System.Drawing.Size(67, 66)
        Me.ValueLabelA.TabIndex = 26
        Me.ValueLabelA.Text = "mm"
        Me.ValueLabelA.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BoldLabelB
        '
        Me.BoldLabelB.Font = New System.Drawing.Font("Consolas", 27.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BoldLabelB.Location = New System.Drawing.Point(42, 306)
        Me.BoldLabelB.Name = "BoldLabelB"
        Me.BoldLabelB.Size = New System.Drawing.Size(67, 26)
        Me.BoldLabelB.TabIndex = 25
        Me.BoldLabelB.Text = "MPa"
        '
        'ValueLabelB
        '
        Me.ValueLabelB.Location = New System.Drawing.Point(21, 257)
        Me.ValueLabelB.Name = "ValueLabelB"
        Me.ValueLabelB.Size = New System.Drawing.Size(67, 66)
        Me.ValueLabelB.TabIndex = 24
        Me.ValueLabelB.Text = "mm"
        Me.ValueLabelB.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ElTextBox
        '
        Me.ElTextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ElTextBox.Location = New System.Drawing.Point(444, 18)
        Me.ElTextBox.Name = "ElTextBox"
        Me.ElTextBox.Size = New System.Drawing.Size(81, 42)
        Me.ElTextBox.TabIndex = 23
        '
        'ElHeaderLabel
        '
        Me.ElHeaderLabel.Location = New System.Drawing.Point(329, 18)
        Me.ElHeaderLabel.Name = "ElHeaderLabel"
        Me.ElHeaderLabel.Size = New System.Drawing.Size(67, 66)
        Me.ElHeaderLabel.TabIndex = 22
        Me.ElHeaderLabel.Text = "t/m2"
        Me.ElHeaderLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BsHeaderLabel
        '
        Me.BsHeaderLabel.Location = New System.Drawing.Point(426, 19)
        Me.BsHeaderLabel.Name = "BsHeaderLabel"
        Me.BsHeaderLabel.Size = New System.Drawing.Size(333, 66)
        Me.BsHeaderLabel.TabIndex = 21
        Me.BsHeaderLabel.Text = "Maximum Perimeter Load"
        Me.BsHeaderLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BsBoldLabel
        '
        Me.BsBoldLabel.Font = New System.Drawing.Font("Consolas", 27.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BsBoldLabel.Location = New System.Drawing.Point(1532, 42)
        Me.BsBoldLabel.Name = "BsBoldLabel"
        Me.BsBoldLabel.Size = New System.Drawing.Size(67, 26)
        Me.BsBoldLabel.TabIndex = 20
        Me.BsBoldLabel.Text = "MPa"
        '
        'BsTextBox
        '
        Me.BsTextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BsTextBox.Location = New System.Drawing.Point(1519, 18)
        Me.BsTextBox.Name = "BsTextBox"
        Me.BsTextBox.Size = New System.Drawing.Size(54, 42)
        Me.BsTextBox.TabIndex = 18
        '
        'AHeaderLabel
        '
        Me.AHeaderLabel.Location = New System.Drawing.Point(44, 18)
        Me.AHeaderLabel.Name = "AHeaderLabel"
        Me.AHeaderLabel.Size = New System.Drawing.Size(67, 66)
        Me.AHeaderLabel.TabIndex = 17
        Me.AHeaderLabel.Text = "t/m2"
        Me.AHeaderLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BsUnitLabel
        '
        Me.BsUnitLabel.Location = New System.Drawing.Point(1527, 18)
        Me.BsUnitLabel.Name = "BsUnitLabel"
        Me.BsUnitLabel.Size = New System.Drawing.Size(67, 66)
        Me.BsUnitLabel.TabIndex = 19
        Me.BsUnitLabel.Text = "mm"
        Me.BsUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'AValueLabel
        '
        Me.AValueLabel.Font = New System.Drawing.Font("Consolas", 27.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AValueLabel.Location = New System.Drawing.Point(30, 42)
        Me.AValueLabel.Name = "AValueLabel"
        Me.AValueLabel.Size = New System.Drawing.Size(67, 26)
        Me.AValueLabel.TabIndex = 5
        Me.AValueLabel.Text = "MPa"
        '
        'BpTextBox
        '
        Me.BpTextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BpTextBox.Location = New System.Drawing.Point(786, 18)
        Me.BpTextBox.Name = "BpTextBox"
        Me.BpTextBox.Size = New System.Drawing.Size(81, 42)
        Me.BpTextBox.TabIndex = 3
        '
        'ATextBox
        '
        Me.ATextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ATextBox.Location = New System.Drawing.Point(39, 17)
        Me.ATextBox.Name = "ATextBox"
        Me.ATextBox.Size = New System.Drawing.Size(81, 42)
        Me.ATextBox.TabIndex = 1
        '
        'NameHeaderLabel
        '
        Me.NameHeaderLabel.Location = New System.Drawing.Point(0, 18)
        Me.NameHeaderLabel.Name = "NameHeaderLabel"
        Me.NameHeaderLabel.Size = New System.Drawing.Size(257, 28)
        Me.NameHeaderLabel.TabIndex = 0
        Me.NameHeaderLabel.Text = "Area"
        Me.NameHeaderLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BpHeaderLabel
        '
        Me.BpHeaderLabel.Location = New System.Drawing.Point(363, 18)
        Me.BpHeaderLabel.Name = "BpHeaderLabel"
        Me.BpHeaderLabel.Size = New System.Drawing.Size(67, 66)
        Me.BpHeaderLabel.TabIndex = 2
        Me.BpHeaderLabel.Text = "t/m2"
        Me.BpHeaderLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BpUnitLabel
        '
        Me.BpUnitLabel.Location = New System.Drawing.Point(424, 18)
        Me.BpUnitLabel.Name = "BpUnitLabel"
        Me.BpUnitLabel.Size = New System.Drawing.Size(67, 66)
        Me.BpUnitLabel.TabIndex = 4
        Me.BpUnitLabel.Text = "mm"
        Me.BpUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FlagsGroupBox
        '
        Me.FlagsGroupBox.Controls.Add(Me.VisibleCheckBox)
        Me.FlagsGroupBox.Controls.Add(Me.ActiveCheckBox)
        Me.FlagsGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.FlagsGroupBox.Location = New System.Drawing.Point(3, 294)
        Me.FlagsGroupBox.Name = "FlagsGroupBox"
        Me.FlagsGroupBox.Size = New System.Drawing.Size(2272, 333)
        Me.FlagsGroupBox.TabIndex = 173
        Me.FlagsGroupBox.TabStop = False
        Me.FlagsGroupBox.Text = "Options"
        '
        'VisibleCheckBox
        '
        Me.VisibleCheckBox.Id = ""
        Me.VisibleCheckBox.Location = New System.Drawing.Point(3, 172)
        Me.VisibleCheckBox.Name = "VisibleCheckBox"
        Me.VisibleCheckBox.Size = New System.Drawing.Size(391, 72)
        Me.VisibleCheckBox.TabIndex = 18
        Me.VisibleCheckBox.Text = "Is visible"
        '
        'ActiveCheckBox
        '
        Me.ActiveCheckBox.Id = ""
        Me.ActiveCheckBox.Location = New System.Drawing.Point(3, 32)
        Me.ActiveCheckBox.Name = "ActiveCheckBox"
        Me.ActiveCheckBox.Size = New System.Drawing.Size(386, 72)
        Me.ActiveCheckBox.TabIndex = 17
        Me.ActiveCheckBox.Text = "Is active"
        '
        'NameGroupBox
        '
        Me.NameGroupBox.Controls.Add(Me.NameTextBox)
        Me.NameGroupBox.Controls.Add(Me.ColorButton)
        Me.NameGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.NameGroupBox.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.NameGroupBox.Location = New System.Drawing.Point(3, 32)
        Me.NameGroupBox.Name = "NameGroupBox"
        Me.NameGroupBox.Size = New System.Drawing.Size(2272, 258)
        Me.NameGroupBox.TabIndex = 260
        Me.NameGroupBox.TabStop = False
        Me.NameGroupBox.Text = "Name, color"
        '
        'NameTextBox
        '
        Me.NameTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NameTextBox.Location = New System.Drawing.Point(3, 32)
        Me.NameTextBox.Name = "NameTextBox"
        Me.NameTextBox.Size = New System.Drawing.Size(1069, 42)
        Me.NameTextBox.TabIndex = 0
        '
        'ColorButton
        '
        Me.ColorButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ColorButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.ColorButton.Location = New System.Drawing.Point(1541, 32)
        Me.ColorButton.Name = "ColorButton"
        Me.ColorButton.Size = New System.Drawing.Size(350, 70)
        Me.ColorButton.TabIndex = 68
        Me.ColorButton.Text = "Pick Color"
        Me.ColorButton.UseVisualStyleBackColor = False
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'SlopeGroupPanel
        '
        Me.SlopeGroupPanel.Controls.Add(Me.DplateTypeComboBox)
        Me.SlopeGroupPanel.Controls.Add(Me.ValueUnitLabelA)
        Me.SlopeGroupPanel.Controls.Add(Me.ValueUnitLabelB)
        Me.SlopeGroupPanel.Controls.Add(Me.BoldLabelA)
        Me.SlopeGroupPanel.Controls.Add(Me.ValueLabelA)
        Me.SlopeGroupPanel.Controls.Add(Me.BoldLabelB)
        Me.SlopeGroupPanel.Controls.Add(Me.ValueLabelB)
        Me.SlopeGroupPanel.Controls.Add(Me.ElTextBox)
        Me.SlopeGroupPanel.Controls.Add(Me.BsHeaderLabel)
        Me.SlopeGroupPanel.Controls.Add(Me.ElHeaderLabel)
        Me.SlopeGroupPanel.Controls.Add(Me.BsBoldLabel)
        Me.SlopeGroupPanel.Controls.Add(Me.BsTextBox)
        Me.SlopeGroupPanel.Controls.Add(Me.AHeaderLabel)
        Me.SlopeGroupPanel.Controls.Add(Me.BsUnitLabel)
        Me.SlopeGroupPanel.Controls.Add(Me.AValueLabel)
        Me.SlopeGroupPanel.Controls.Add(Me.BpTextBox)
        Me.SlopeGroupPanel.Controls.Add(Me.ATextBox)
        Me.SlopeGroupPanel.Controls.Add(Me.NameHeaderLabel)
        Me.SlopeGroupPanel.Controls.Add(Me.BpHeaderLabel)
        Me.SlopeGroupPanel.Controls.Add(Me.BpUnitLabel)
        Me.SlopeGroupPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SlopeGroupPanel.Location = New System.Drawing.Point(3, 32)
        Me.SlopeGroupPanel.Name = "SlopeGroupPanel"
        Me.SlopeGroupPanel.Size = New System.Drawing.Size(2147, 374)
        Me.SlopeGroupPanel.TabIndex = 304
        '
        'UseSlopeCheckBox
        '
        Me.UseSlopeCheckBox.Id = ""
        Me.UseSlopeCheckBox.Location = New System.Drawing.Point(3, 1098)
        Me.UseSlopeCheckBox.Name = "UseSlopeCheckBox"
        Me.UseSlopeCheckBox.Size = New System.Drawing.Size(423, 72)
        Me.UseSlopeCheckBox.TabIndex = 301
        Me.UseSlopeCheckBox.Text = "Define from Slope"
        '
        'SlopePanel
        '
        Me.SlopePanel.Controls.Add(Me.SlopeHeaderLabel)
        Me.SlopePanel.Controls.Add(Me.SlopeTextBox)
        Me.SlopePanel.Controls.Add(Me.SlopeBoldLabel)
        Me.SlopePanel.Controls.Add(Me.SlopeLabelA)
        Me.SlopePanel.Controls.Add(Me.SlopeLabelB)
        Me.SlopePanel.Location = New System.Drawing.Point(423, 1524)
        Me.SlopePanel.Name = "SlopePanel"
        Me.SlopePanel.Size = New System.Drawing.Size(1101, 256)
        Me.SlopePanel.TabIndex = 293
        Me.SlopePanel.Visible = False
        '
        'SlopeHeaderLabel
        '
        Me.SlopeHeaderLabel.Location = New System.Drawing.Point(289, 15)
        Me.SlopeHeaderLabel.Name = "SlopeHeaderLabel"
        Me.SlopeHeaderLabel.Size = New System.Drawing.Size(342, 66)
        Me.SlopeHeaderLabel.TabIndex = 66
        Me.SlopeHeaderLabel.Text = "t/m2"
        Me.SlopeHeaderLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SlopeTextBox
        '
        Me.SlopeTextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.SlopeTextBox.Location = New System.Drawing.Point(294, 15)
        Me.SlopeTextBox.Name = "SlopeTextBox"
        Me.SlopeTextBox.Size = New System.Drawing.Size(262, 42)
        Me.SlopeTextBox.TabIndex = 14
        '
        'SlopeBoldLabel
        '
        Me.SlopeBoldLabel.Font = New System.Drawing.Font("Consolas", 27.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SlopeBoldLabel.Location = New System.Drawing.Point(24, 32)
        Me.SlopeBoldLabel.Name = "SlopeBoldLabel"
        Me.SlopeBoldLabel.Size = New System.Drawing.Size(262, 26)
        Me.SlopeBoldLabel.TabIndex = 32
        Me.SlopeBoldLabel.Text = "Slope Criterion"
        '
        'SlopeLabelA
        '
        Me.SlopeLabelA.Location = New System.Drawing.Point(3, 3)
        Me.SlopeLabelA.Name = "SlopeLabelA"
        Me.SlopeLabelA.Size = New System.Drawing.Size(67, 66)
        Me.SlopeLabelA.TabIndex = 26
        Me.SlopeLabelA.Text = "[-]"
        Me.SlopeLabelA.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SlopeLabelB
        '
        Me.SlopeLabelB.Location = New System.Drawing.Point(26, 15)
        Me.SlopeLabelB.Name = "SlopeLabelB"
        Me.SlopeLabelB.Size = New System.Drawing.Size(257, 28)
        Me.SlopeLabelB.TabIndex = 28
        Me.SlopeLabelB.Text = "Diameter"
        Me.SlopeLabelB.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SetElasticButtonE
        '
        Me.SetElasticButtonE.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.SetElasticButtonE.Location = New System.Drawing.Point(176, 437)
        Me.SetElasticButtonE.Name = "SetElasticButtonE"
        Me.SetElasticButtonE.Size = New System.Drawing.Size(375, 72)
        Me.SetElasticButtonE.TabIndex = 390
        Me.SetElasticButtonE.Tag = "0"
        Me.SetElasticButtonE.Text = "SET DIAMETER"
        Me.SetElasticButtonE.UseVisualStyleBackColor = False
        '
        'FRM_PilesCriteria
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(2074, 865)
        Me.Controls.Add(Me.CriteriaGroupBox)
        Me.Controls.Add(Me.PileGroupBox)
        Me.Controls.Add(Me.ButtonsPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_PilesCriteria"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Pile criteria"
        Me.PileGroupBox.ResumeLayout(False)
        Me.PileListPanel.ResumeLayout(False)
        Me.ButtonsPanel.ResumeLayout(False)
        Me.CriteriaGroupBox.ResumeLayout(False)
        Me.SettingsGroupBox.ResumeLayout(False)
        Me.MaxNetPanel.ResumeLayout(False)
        Me.MaxNetPanel.PerformLayout()
        Me.FlagsGroupBox.ResumeLayout(False)
        Me.NameGroupBox.ResumeLayout(False)
        Me.NameGroupBox.PerformLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SlopeGroupPanel.ResumeLayout(False)
        Me.SlopeGroupPanel.PerformLayout()
        Me.SlopePanel.ResumeLayout(False)
        Me.SlopePanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PileGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents PileListPanel As System.Windows.Forms.Panel
    Friend WithEvents PileListBox As System.Windows.Forms.ListBox
    Friend WithEvents NewPileButton As Elegant.Ui.Button
    Friend WithEvents DeletePileButton As Elegant.Ui.Button
    Friend WithEvents ButtonsPanel As System.Windows.Forms.Panel
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents ButtonsSpacerPanel As Elegant.Ui.Panel
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents CriteriaGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents NameGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents NameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FlagsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents VisibleCheckBox As Elegant.Ui.CheckBox
    Friend WithEvents ActiveCheckBox As Elegant.Ui.CheckBox
    Friend WithEvents SettingsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents NameHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents BsHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents BsBoldLabel As System.Windows.Forms.Label
    Friend WithEvents BsTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents BsUnitLabel As System.Windows.Forms.Label
    Friend WithEvents AValueLabel As System.Windows.Forms.Label
    Friend WithEvents BpTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ATextBox As System.Windows.Forms.TextBox
    Friend WithEvents BpHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents BpUnitLabel As System.Windows.Forms.Label
    Friend WithEvents ElTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ElHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents ValueUnitLabelA As System.Windows.Forms.Label
    Friend WithEvents ValueUnitLabelB As System.Windows.Forms.Label
    Friend WithEvents BoldLabelA As System.Windows.Forms.Label
    Friend WithEvents ValueLabelA As System.Windows.Forms.Label
    Friend WithEvents BoldLabelB As System.Windows.Forms.Label
    Friend WithEvents ValueLabelB As System.Windows.Forms.Label
    Friend WithEvents DetermineLoadCheckBox As Elegant.Ui.CheckBox
    Friend WithEvents ColorButton As System.Windows.Forms.Button
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents UltimateCheckBox As Elegant.Ui.CheckBox
    Friend WithEvents SetElasticButtonA As System.Windows.Forms.Button
    Friend WithEvents SetElasticButtonB As System.Windows.Forms.Button
    Friend WithEvents SetElasticButtonC As System.Windows.Forms.Button
    Friend WithEvents DplateTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents MaxNetPanel As System.Windows.Forms.Panel
    Friend WithEvents MaxNetHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents MaxNetTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MaxNetLabelA As System.Windows.Forms.Label
    Friend WithEvents MaxNetLabelB As System.Windows.Forms.Label
    Friend WithEvents MaxNetLabelC As System.Windows.Forms.Label
    Friend WithEvents HasMaxNetCheckBox As Elegant.Ui.CheckBox
    Friend WithEvents SetElasticButtonD As System.Windows.Forms.Button
    Friend WithEvents SlopePanel As System.Windows.Forms.Panel
    Friend WithEvents SlopeHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents SlopeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SlopeBoldLabel As System.Windows.Forms.Label
    Friend WithEvents SlopeLabelA As System.Windows.Forms.Label
    Friend WithEvents SlopeLabelB As System.Windows.Forms.Label
    Friend WithEvents UseSlopeCheckBox As Elegant.Ui.CheckBox
    Friend WithEvents SlopeGroupPanel As System.Windows.Forms.Panel
    Friend WithEvents SetElasticButtonE As System.Windows.Forms.Button
End Class
