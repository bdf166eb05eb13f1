<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_Settings
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_Settings))
        Me.FrameSkinner = New Elegant.Ui.FormFrameSkinner()
        Me.ApplyButton = New Elegant.Ui.Button()
        Me.ApplyEngineerButton = New Elegant.Ui.Button()
        Me.SaveOnExitCheck = New Elegant.Ui.CheckBox()
        Me.UnitSystemGroup = New System.Windows.Forms.GroupBox()
        Me.UnitRadioSeventeen = New Elegant.Ui.RadioButton()
        Me.UnitRadioSixteen = New Elegant.Ui.RadioButton()
        Me.UnitRadioFifteen = New Elegant.Ui.RadioButton()
        Me.UnitRadioTwo = New Elegant.Ui.RadioButton()
        Me.UnitRadioThree = New Elegant.Ui.RadioButton()
        Me.UnitRadioZero = New Elegant.Ui.RadioButton()
        Me.OptionsLabel = New Elegant.Ui.Label()
        Me.OptionsListBox = New System.Windows.Forms.ListBox()
        Me.EngineerLabel = New Elegant.Ui.Label()
        Me.EngineerTextBox = New Elegant.Ui.TextBox()
        Me.CompanyTextBox = New Elegant.Ui.TextBox()
        Me.CompanyLabel = New Elegant.Ui.Label()
        Me.OkButton = New Elegant.Ui.Button()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.SettingsTabControl = New System.Windows.Forms.TabControl()
        Me.GeneralTab = New System.Windows.Forms.TabPage()
        Me.NumericGroup = New System.Windows.Forms.GroupBox()
        Me.NumericInput = New Elegant.Ui.NumericUpDown()
        Me.EnableNumericCheck = New System.Windows.Forms.CheckBox()
        Me.CompanyGroup = New System.Windows.Forms.GroupBox()
        Me.LogoPictureBox = New System.Windows.Forms.PictureBox()
        Me.SelectLogoButton = New Elegant.Ui.Button()
        Me.AdvancedTab = New System.Windows.Forms.TabPage()
        Me.SaveGroup = New System.Windows.Forms.GroupBox()
        Me.SectionGroup = New System.Windows.Forms.GroupBox()
        Me.StackDiagramCombo = New Elegant.Ui.ComboBox()
        Me.ConcreteTypeCombo = New Elegant.Ui.ComboBox()
        Me.SectionTypeCombo = New Elegant.Ui.ComboBox()
        Me.DisplayOptionsGroup = New System.Windows.Forms.GroupBox()
        Me.DisplayOptionFive = New Elegant.Ui.CheckBox()
        Me.DisplayOptionFour = New Elegant.Ui.CheckBox()
        Me.DisplayOptionOne = New Elegant.Ui.CheckBox()
        Me.DisplayOptionTwo = New Elegant.Ui.CheckBox()
        Me.DisplayOptionThree = New Elegant.Ui.CheckBox()
        Me.FontsGroup = New System.Windows.Forms.GroupBox()
        Me.BoldToggle = New Elegant.Ui.ToggleButton()
        Me.TitleFontLabel = New Elegant.Ui.Label()
        Me.TitleFontSizeCombo = New Elegant.Ui.ComboBox()
        Me.HeadingFontLabel = New Elegant.Ui.Label()
        Me.HeadingFontSizeCombo = New Elegant.Ui.ComboBox()
        Me.FontFamilyTextBox = New Elegant.Ui.TextBox()
        Me.FontSizeCombo = New Elegant.Ui.ComboBox()
        Me.SelectFontsButton = New Elegant.Ui.Button()
        Me.FontPicker = New System.Windows.Forms.FontDialog()
        Me.FolderPicker = New System.Windows.Forms.FolderBrowserDialog()
        Me.UnitSystemGroup.SuspendLayout()
        Me.SettingsTabControl.SuspendLayout()
        Me.GeneralTab.SuspendLayout()
        Me.NumericGroup.SuspendLayout()
        CType(Me.NumericInput, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CompanyGroup.SuspendLayout()
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.AdvancedTab.SuspendLayout()
        Me.SaveGroup.SuspendLayout()
        Me.SectionGroup.SuspendLayout()
        Me.DisplayOptionsGroup.SuspendLayout()
        Me.FontsGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'FrameSkinner
        '
        Me.FrameSkinner.AllowGlass = NumericConstants.GetInt(1) <> 0
        Me.FrameSkinner.Form = Me
        '
        'ApplyButton
        '
        Me.ApplyButton.Id = "SaveSettingsbutton"
        Me.ApplyButton.Location = New System.Drawing.Point(NumericConstants.GetInt(20), NumericConstants.GetInt(2321))
        Me.ApplyButton.Name = "ApplyButton"
        Me.ApplyButton.Size = New System.Drawing.Size(NumericConstants.GetInt(450), NumericConstants.GetInt(69))
        Me.ApplyButton.TabIndex = NumericConstants.GetInt(22)
        Me.ApplyButton.Text = "Set as Default"
        Me.ApplyButton.WordWrap = NumericConstants.GetInt(0) <> 0
        '
        'ApplyEngineerButton
        '
        Me.ApplyEngineerButton.Id = "Button2"
        Me.ApplyEngineerButton.Location = New System.Drawing.Point(NumericConstants.GetInt(386), NumericConstants.GetInt(23))
        Me.ApplyEngineerButton.Name = "ApplyEngineerButton"
        Me.ApplyEngineerButton.Size = New System.Drawing.Size(NumericConstants.GetInt(296), NumericConstants.GetInt(342))
        Me.ApplyEngineerButton.TabIndex = NumericConstants.GetInt(21)
        Me.ApplyEngineerButton.Text = StringResources.Decode("", 58292)
        Me.ApplyEngineerButton.WordWrap = NumericConstants.GetInt(0) <> 0
        '
        'SaveOnExitCheck
        '
        Me.SaveOnExitCheck.Id = "chkOpenScren"
        Me.SaveOnExitCheck.Location = New System.Drawing.Point(NumericConstants.GetInt(18), NumericConstants.GetInt(27))
        Me.SaveOnExitCheck.Name = "SaveOnExitCheck"
        Me.SaveOnExitCheck.Size = New System.Drawing.Size(NumericConstants.GetInt(1084), NumericConstants.GetInt(27))
        Me.SaveOnExitCheck.TabIndex = NumericConstants.GetInt(20)
        Me.SaveOnExitCheck.Text = "Always Open the Welcome screen on Startup"
        Me.SaveOnExitCheck.WordWrap = NumericConstants.GetInt(0) <> 0
        '
        'UnitSystemGroup
        '
        Me.UnitSystemGroup.Controls.Add(Me.UnitRadioSeventeen)
        Me.UnitSystemGroup.Controls.Add(Me.UnitRadioSixteen)
        Me.UnitSystemGroup.Controls.Add(Me.UnitRadioFifteen)
        Me.UnitSystemGroup.Controls.Add(Me.UnitRadioTwo)
        Me.UnitSystemGroup.Controls.Add(Me.UnitRadioThree)
        Me.UnitSystemGroup.Controls.Add(Me.UnitRadioZero)
        Me.UnitSystemGroup.Dock = CType(NumericConstants.GetInt(0), System.Windows.Forms.DockStyle)
        Me.UnitSystemGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.UnitSystemGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(2), NumericConstants.GetInt(303))
        Me.UnitSystemGroup.Name = "UnitSystemGroup"
        Me.UnitSystemGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(2101), NumericConstants.GetInt(32))
        Me.UnitSystemGroup.TabIndex = NumericConstants.GetInt(17)
        Me.UnitSystemGroup.TabStop = NumericConstants.GetInt(1) <> 0
        Me.UnitSystemGroup.Text = "Unit System"
        '
        'UnitRadioSeventeen
        '
        Me.UnitRadioSeventeen.Id = "rbtnMetric1Micro"
        Me.UnitRadioSeventeen.Location = New System.Drawing.Point(NumericConstants.GetInt(18), NumericConstants.GetInt(1099))
        Me.UnitRadioSeventeen.Name = "UnitRadioSeventeen"
        Me.UnitRadioSeventeen.RadioGroupName = "rgMetrics"
        Me.UnitRadioSeventeen.Size = New System.Drawing.Size(NumericConstants.GetInt(1534), NumericConstants.GetInt(27))
        Me.UnitRadioSeventeen.TabIndex = NumericConstants.GetInt(16)
        Me.UnitRadioSeventeen.Text = "MKS (Meter, Kilogram, Second)"
        '
        'UnitRadioSixteen
        '
        Me.UnitRadioSixteen.Id = "rbtnMetric1Micro1"
        Me.UnitRadioSixteen.Location = New System.Drawing.Point(NumericConstants.GetInt(18), NumericConstants.GetInt(786))
        Me.UnitRadioSixteen.Name = "UnitRadioSixteen"
        Me.UnitRadioSixteen.RadioGroupName = "rgMetrics"
        Me.UnitRadioSixteen.Size = New System.Drawing.Size(NumericConstants.GetInt(1534), NumericConstants.GetInt(27))
        Me.UnitRadioSixteen.TabIndex = NumericConstants.GetInt(15)
        Me.UnitRadioSixteen.Text = "MKS (Centimeter, Kilogram, Second)"
        '
        'UnitRadioFifteen
        '
        Me.UnitRadioFifteen.Id = "rbtnMetric6Micro"
        Me.UnitRadioFifteen.Location = New System.Drawing.Point(NumericConstants.GetInt(18), NumericConstants.GetInt(285))
        Me.UnitRadioFifteen.Name = "UnitRadioFifteen"
        Me.UnitRadioFifteen.RadioGroupName = "rgMetrics"
        Me.UnitRadioFifteen.Size = New System.Drawing.Size(NumericConstants.GetInt(1534), NumericConstants.GetInt(27))
        Me.UnitRadioFifteen.TabIndex = NumericConstants.GetInt(2)
        Me.UnitRadioFifteen.Text = StringResources.Decode("", 62048)
        '
        'UnitRadioTwo
        '
        Me.UnitRadioTwo.Id = "rbtnEng4Micro"
        Me.UnitRadioTwo.Location = New System.Drawing.Point(NumericConstants.GetInt(18), NumericConstants.GetInt(301))
        Me.UnitRadioTwo.Name = StringResources.Decode("", 61990)
        Me.UnitRadioTwo.RadioGroupName = "rgMetrics"
        Me.UnitRadioTwo.Size = New System.Drawing.Size(NumericConstants.GetInt(1534), NumericConstants.GetInt(27))
        Me.UnitRadioTwo.TabIndex = NumericConstants.GetInt(3)
        Me.UnitRadioTwo.Text = "English (Lb, Ft, Fahrenheit)"
        '
        'UnitRadioThree
        '
        Me.UnitRadioThree.Id = "rbtnEng6Micro"
        Me.UnitRadioThree.Location = New System.Drawing.Point(NumericConstants.GetInt(18), NumericConstants.GetInt(80))
        Me.UnitRadioThree.Name = "UnitRadioThree"
        Me.UnitRadioThree.RadioGroupName = "rgMetrics"
        Me.UnitRadioThree.Size = New System.Drawing.Size(NumericConstants.GetInt(1534), NumericConstants.GetInt(27))
        Me.UnitRadioThree.TabIndex = NumericConstants.GetInt(0)
        Me.UnitRadioThree.Text = "English (Kip, Inch, Fahrenheit)"
        '
        'UnitRadioZero
        '
        Me.UnitRadioZero.Id = "rbtnEng5Micro"
        Me.UnitRadioZero.Location = New System.Drawing.Point(NumericConstants.GetInt(18), NumericConstants.GetInt(27))
        Me.UnitRadioZero.Name = "UnitRadioZero"
        Me.UnitRadioZero.RadioGroupName = "rgMetrics"
        Me.UnitRadioZero.Size = New System.Drawing.Size(NumericConstants.GetInt(1534), NumericConstants.GetInt(27))
        Me.UnitRadioZero.TabIndex = NumericConstants.GetInt(1)
        Me.UnitRadioZero.Text = StringResources.Decode("", 59519)
        '
        'OptionsLabel
        '
        Me.OptionsLabel.Id = "Label3"
        Me.OptionsLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(17), NumericConstants.GetInt(291))
        Me.OptionsLabel.Name = "OptionsLabel"
        Me.OptionsLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(379), NumericConstants.GetInt(24))
        Me.OptionsLabel.TabIndex = NumericConstants.GetInt(16)
        Me.OptionsLabel.Text = "Project Proffinal"
        Me.OptionsLabel.TextAlignment = CType(NumericConstants.GetInt(15), System.Drawing.ContentAlignment)
        '
        'OptionsListBox
        '
        Me.OptionsListBox.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(315), NumericConstants.GetInt(320), NumericConstants.GetInt(873))
        Me.OptionsListBox.BorderStyle = CType(NumericConstants.GetInt(0), System.Windows.Forms.BorderStyle)
        Me.OptionsListBox.Enabled = NumericConstants.GetInt(1) <> 0
        Me.OptionsListBox.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.OptionsListBox.FormattingEnabled = NumericConstants.GetInt(0) <> 0
        Me.OptionsListBox.Items.AddRange(New Object() {"None", "Form 1", "Form 2", "Form 3", "Form 4", "Form 5", "Form 6", "Form 7"})
        Me.OptionsListBox.Location = New System.Drawing.Point(NumericConstants.GetInt(359), NumericConstants.GetInt(290))
        Me.OptionsListBox.Name = "OptionsListBox"
        Me.OptionsListBox.Size = New System.Drawing.Size(NumericConstants.GetInt(35), NumericConstants.GetInt(39))
        Me.OptionsListBox.TabIndex = NumericConstants.GetInt(15)
        '
        'EngineerLabel
        '
        Me.EngineerLabel.Id = "Label1"
        Me.EngineerLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(17), NumericConstants.GetInt(37))
        Me.EngineerLabel.Name = "EngineerLabel"
        Me.EngineerLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(379), NumericConstants.GetInt(24))
        Me.EngineerLabel.TabIndex = NumericConstants.GetInt(2)
        Me.EngineerLabel.Text = "Project Name"
        Me.EngineerLabel.TextAlignment = CType(NumericConstants.GetInt(15), System.Drawing.ContentAlignment)
        '
        'EngineerTextBox
        '
        Me.EngineerTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.EngineerTextBox.Id = "txtProEng"
        Me.EngineerTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt(359), NumericConstants.GetInt(81))
        Me.EngineerTextBox.Name = "EngineerTextBox"
        Me.EngineerTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(308), NumericConstants.GetInt(67))
        Me.EngineerTextBox.TabIndex = NumericConstants.GetInt(3)
        Me.EngineerTextBox.TextEditorWidth = NumericConstants.GetInt(397)
        '
        'CompanyTextBox
        '
        Me.CompanyTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.CompanyTextBox.Id = "txtProPro"
        Me.CompanyTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt(359), NumericConstants.GetInt(23))
        Me.CompanyTextBox.Name = "CompanyTextBox"
        Me.CompanyTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(308), NumericConstants.GetInt(67))
        Me.CompanyTextBox.TabIndex = NumericConstants.GetInt(0)
        Me.CompanyTextBox.TextEditorWidth = NumericConstants.GetInt(397)
        '
        'CompanyLabel
        '
        Me.CompanyLabel.Id = "Label2"
        Me.CompanyLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(17), NumericConstants.GetInt(27))
        Me.CompanyLabel.Name = "CompanyLabel"
        Me.CompanyLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(379), NumericConstants.GetInt(24))
        Me.CompanyLabel.TabIndex = NumericConstants.GetInt(1)
        Me.CompanyLabel.Text = "Project Engineer"
        Me.CompanyLabel.TextAlignment = CType(NumericConstants.GetInt(15), System.Drawing.ContentAlignment)
        '
        'OkButton
        '
        Me.OkButton.Id = "Button31"
        Me.OkButton.Location = New System.Drawing.Point(NumericConstants.GetInt(345), NumericConstants.GetInt(1378))
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(NumericConstants.GetInt(379), NumericConstants.GetInt(69))
        Me.OkButton.TabIndex = NumericConstants.GetInt(20)
        Me.OkButton.Text = "OK"
        '
        'CancelButton
        '
        Me.CancelButton.Id = "Button32"
        Me.CancelButton.Location = New System.Drawing.Point(NumericConstants.GetInt(1547), NumericConstants.GetInt(1378))
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(NumericConstants.GetInt(379), NumericConstants.GetInt(69))
        Me.CancelButton.TabIndex = NumericConstants.GetInt(21)
        Me.CancelButton.Text = "Cancel"
        '
        'SettingsTabControl
        '
        Me.SettingsTabControl.Controls.Add(Me.GeneralTab)
        Me.SettingsTabControl.Controls.Add(Me.AdvancedTab)
        Me.SettingsTabControl.Location = New System.Drawing.Point(NumericConstants.GetInt(2), NumericConstants.GetInt(1))
        Me.SettingsTabControl.Name = "SettingsTabControl"
        Me.SettingsTabControl.SelectedIndex = NumericConstants.GetInt(1)
        Me.SettingsTabControl.Size = New System.Drawing.Size(NumericConstants.GetInt(3144), NumericConstants.GetInt(2250))
        Me.SettingsTabControl.TabIndex = NumericConstants.GetInt(22)
        '
        'GeneralTab
        '
        Me.GeneralTab.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.GeneralTab.Controls.Add(Me.NumericGroup)
        Me.GeneralTab.Controls.Add(Me.UnitSystemGroup)
        Me.GeneralTab.Controls.Add(Me.CompanyGroup)
        Me.GeneralTab.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.GeneralTab.Location = New System.Drawing.Point(NumericConstants.GetInt(15), NumericConstants.GetInt(68))
        Me.GeneralTab.Name = "GeneralTab"
        Me.GeneralTab.Padding = New System.Windows.Forms.Padding(NumericConstants.GetInt(2))
        Me.GeneralTab.Size = New System.Drawing.Size(NumericConstants.GetInt(2271), NumericConstants.GetInt(3143))
        Me.GeneralTab.TabIndex = NumericConstants.GetInt(1)
        Me.GeneralTab.Text = "General"
        '
        'NumericGroup
        '
        Me.NumericGroup.Controls.Add(Me.NumericInput)
        Me.NumericGroup.Controls.Add(Me.EnableNumericCheck)
        Me.NumericGroup.Dock = CType(NumericConstants.GetInt(0), System.Windows.Forms.DockStyle)
        Me.NumericGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.NumericGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(2), NumericConstants.GetInt(1554))
        Me.NumericGroup.Name = "NumericGroup"
        Me.NumericGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(2101), NumericConstants.GetInt(286))
        Me.NumericGroup.TabIndex = NumericConstants.GetInt(21)
        Me.NumericGroup.TabStop = NumericConstants.GetInt(1) <> 0
        Me.NumericGroup.Text = "Auto Save"
        '
        'NumericInput
        '
        Me.NumericInput.BackColor = System.Drawing.SystemColors.Window
        Me.NumericInput.BannerTextStyle = CType(NumericConstants.GetInt(1), System.Drawing.FontStyle)
        Me.NumericInput.EditorImage = Nothing
        Me.NumericInput.Id = "nmrAutoSave"
        Me.NumericInput.InformativenessFixedLevel = StringResources.Decode("", 58757)
        Me.NumericInput.LabelText = "Auto Save every"
        Me.NumericInput.Location = New System.Drawing.Point(NumericConstants.GetInt(786), NumericConstants.GetInt(80))
        Me.NumericInput.Maximum = New Decimal(New Integer() {NumericConstants.GetInt(5167), NumericConstants.GetInt(69), 0, 0})
        Me.NumericInput.Minimum = New Decimal(New Integer() {NumericConstants.GetInt(16), 0, 0, 0})
        Me.NumericInput.Name = "NumericInput"
        Me.NumericInput.Size = New System.Drawing.Size(NumericConstants.GetInt(1521), NumericConstants.GetInt(67))
        Me.NumericInput.TabIndex = NumericConstants.GetInt(2)
        Me.NumericInput.TextEditorWidth = NumericConstants.GetInt(293)
        Me.NumericInput.Value = New Decimal(New Integer() {NumericConstants.GetInt(16), 0, 0, 0})
        '
        'EnableNumericCheck
        '
        Me.EnableNumericCheck.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.EnableNumericCheck.Location = New System.Drawing.Point(NumericConstants.GetInt(19), NumericConstants.GetInt(27))
        Me.EnableNumericCheck.Name = "EnableNumericCheck"
        Me.EnableNumericCheck.Size = New System.Drawing.Size(NumericConstants.GetInt(424), NumericConstants.GetInt(28))
        Me.EnableNumericCheck.TabIndex = NumericConstants.GetInt(1)
        Me.EnableNumericCheck.Text = "Enable Auto-Save"
        Me.EnableNumericCheck.UseVisualStyleBackColor = NumericConstants.GetInt(0) <> 0
        '
        'CompanyGroup
        '
        Me.CompanyGroup.Controls.Add(Me.LogoPictureBox)
        Me.CompanyGroup.Controls.Add(Me.SelectLogoButton)
        Me.CompanyGroup.Controls.Add(Me.CompanyLabel)
        Me.CompanyGroup.Controls.Add(Me.ApplyEngineerButton)
        Me.CompanyGroup.Controls.Add(Me.OptionsLabel)
        Me.CompanyGroup.Controls.Add(Me.OptionsListBox)
        Me.CompanyGroup.Controls.Add(Me.CompanyTextBox)
        Me.CompanyGroup.Controls.Add(Me.EngineerLabel)
        Me.CompanyGroup.Controls.Add(Me.EngineerTextBox)
        Me.CompanyGroup.Dock = CType(NumericConstants.GetInt(0), System.Windows.Forms.DockStyle)
        Me.CompanyGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.CompanyGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(2), NumericConstants.GetInt(2))
        Me.CompanyGroup.Name = "CompanyGroup"
        Me.CompanyGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(2101), NumericConstants.GetInt(450))
        Me.CompanyGroup.TabIndex = NumericConstants.GetInt(20)
        Me.CompanyGroup.TabStop = NumericConstants.GetInt(1) <> 0
        Me.CompanyGroup.Text = "Project Information"
        '
        'LogoPictureBox
        '
        Me.LogoPictureBox.BorderStyle = CType(NumericConstants.GetInt(0), System.Windows.Forms.BorderStyle)
        Me.LogoPictureBox.Location = New System.Drawing.Point(NumericConstants.GetInt(19), NumericConstants.GetInt(892))
        Me.LogoPictureBox.Name = "LogoPictureBox"
        Me.LogoPictureBox.Size = New System.Drawing.Size(NumericConstants.GetInt(418), NumericConstants.GetInt(390))
        Me.LogoPictureBox.SizeMode = CType(NumericConstants.GetInt(15), System.Windows.Forms.PictureBoxSizeMode)
        Me.LogoPictureBox.TabIndex = NumericConstants.GetInt(23)
        Me.LogoPictureBox.TabStop = NumericConstants.GetInt(1) <> 0
        '
        'SelectLogoButton
        '
        Me.SelectLogoButton.Id = StringResources.Decode("", 57443)
        Me.SelectLogoButton.Location = New System.Drawing.Point(NumericConstants.GetInt(386), NumericConstants.GetInt(892))
        Me.SelectLogoButton.Name = "SelectLogoButton"
        Me.SelectLogoButton.Size = New System.Drawing.Size(NumericConstants.GetInt(296), NumericConstants.GetInt(174))
        Me.SelectLogoButton.TabIndex = NumericConstants.GetInt(22)
        Me.SelectLogoButton.Text = "Browse"
        Me.SelectLogoButton.WordWrap = NumericConstants.GetInt(0) <> 0
        '
        'AdvancedTab
        '
        Me.AdvancedTab.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.AdvancedTab.Controls.Add(Me.SaveGroup)
        Me.AdvancedTab.Controls.Add(Me.SectionGroup)
        Me.AdvancedTab.Controls.Add(Me.DisplayOptionsGroup)
        Me.AdvancedTab.Controls.Add(Me.FontsGroup)
        Me.AdvancedTab.Location = New System.Drawing.Point(NumericConstants.GetInt(15), NumericConstants.GetInt(68))
        Me.AdvancedTab.Name = "AdvancedTab"
        Me.AdvancedTab.Size = New System.Drawing.Size(NumericConstants.GetInt(2271), NumericConstants.GetInt(3143))
        Me.AdvancedTab.TabIndex = NumericConstants.GetInt(15)
        Me.AdvancedTab.Text = "Appearance"
        '
        'SaveGroup
        '
        Me.SaveGroup.Controls.Add(Me.SaveOnExitCheck)
        Me.SaveGroup.Dock = CType(NumericConstants.GetInt(0), System.Windows.Forms.DockStyle)
        Me.SaveGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.SaveGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(1), NumericConstants.GetInt(2272))
        Me.SaveGroup.Name = StringResources.Decode("", 61990)
        Me.SaveGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(2271), NumericConstants.GetInt(256))
        Me.SaveGroup.TabIndex = NumericConstants.GetInt(21)
        Me.SaveGroup.TabStop = NumericConstants.GetInt(1) <> 0
        Me.SaveGroup.Text = "Start"
        '
        'SectionGroup
        '
        Me.SectionGroup.Controls.Add(Me.StackDiagramCombo)
        Me.SectionGroup.Controls.Add(Me.ConcreteTypeCombo)
        Me.SectionGroup.Controls.Add(Me.SectionTypeCombo)
        Me.SectionGroup.Dock = CType(NumericConstants.GetInt(0), System.Windows.Forms.DockStyle)
        Me.SectionGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.SectionGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(1), NumericConstants.GetInt(329))
        Me.SectionGroup.Name = "SectionGroup"
        Me.SectionGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(2271), NumericConstants.GetInt(424))
        Me.SectionGroup.TabIndex = NumericConstants.GetInt(3)
        Me.SectionGroup.TabStop = NumericConstants.GetInt(1) <> 0
        Me.SectionGroup.Text = "Stack Diagrams"
        '
        'StackDiagramCombo
        '
        Me.StackDiagramCombo.BackColor = System.Drawing.SystemColors.Window
        Me.StackDiagramCombo.DrawMode = CType(NumericConstants.GetInt(1), System.Windows.Forms.DrawMode)
        Me.StackDiagramCombo.DroppedDown = NumericConstants.GetInt(1) <> 0
        Me.StackDiagramCombo.Editable = NumericConstants.GetInt(1) <> 0
        Me.StackDiagramCombo.FormatInfo = Nothing
        Me.StackDiagramCombo.FormatString = ""
        Me.StackDiagramCombo.FormattingEnabled = NumericConstants.GetInt(1) <> 0
        Me.StackDiagramCombo.Id = "cbbLongStack"
        Me.StackDiagramCombo.InformativenessFixedLevel = StringResources.Decode("", 62137)
        Me.StackDiagramCombo.Items.AddRange(New Object() {"Column Stack", "Backbone Stack", "Load Stack", "Brace or Gusset Stack", "Mixed Stack"})
        Me.StackDiagramCombo.LabelText = "Along Longitudinal Direction"
        Me.StackDiagramCombo.Location = New System.Drawing.Point(NumericConstants.GetInt(23), NumericConstants.GetInt(333))
        Me.StackDiagramCombo.Name = "StackDiagramCombo"
        Me.StackDiagramCombo.Size = New System.Drawing.Size(NumericConstants.GetInt(1586), NumericConstants.GetInt(67))
        Me.StackDiagramCombo.Sorted = NumericConstants.GetInt(1) <> 0
        Me.StackDiagramCombo.TabIndex = NumericConstants.GetInt(3)
        Me.StackDiagramCombo.TextEditorWidth = NumericConstants.GetInt(307)
        '
        'ConcreteTypeCombo
        '
        Me.ConcreteTypeCombo.BackColor = System.Drawing.SystemColors.Window
        Me.ConcreteTypeCombo.DrawMode = CType(NumericConstants.GetInt(1), System.Windows.Forms.DrawMode)
        Me.ConcreteTypeCombo.DroppedDown = NumericConstants.GetInt(1) <> 0
        Me.ConcreteTypeCombo.Editable = NumericConstants.GetInt(1) <> 0
        Me.ConcreteTypeCombo.FormatInfo = Nothing
        Me.ConcreteTypeCombo.FormatString = ""
        Me.ConcreteTypeCombo.FormattingEnabled = NumericConstants.GetInt(1) <> 0
        Me.ConcreteTypeCombo.Id = "cbbLatStack"
        Me.ConcreteTypeCombo.InformativenessFixedLevel = StringResources.Decode("", 62137)
        Me.ConcreteTypeCombo.Items.AddRange(New Object() {StringResources.Decode("", 59950), "Frame Stack", StringResources.Decode("", 60910), StringResources.Decode("", 57990)})
        Me.ConcreteTypeCombo.LabelText = "Along Lateral Direction"
        Me.ConcreteTypeCombo.Location = New System.Drawing.Point(NumericConstants.GetInt(23), NumericConstants.GetInt(260))
        Me.ConcreteTypeCombo.Name = "ConcreteTypeCombo"
        Me.ConcreteTypeCombo.Size = New System.Drawing.Size(NumericConstants.GetInt(1586), NumericConstants.GetInt(67))
        Me.ConcreteTypeCombo.Sorted = NumericConstants.GetInt(1) <> 0
        Me.ConcreteTypeCombo.TabIndex = NumericConstants.GetInt(0)
        Me.ConcreteTypeCombo.TextEditorWidth = NumericConstants.GetInt(307)
        '
        'SectionTypeCombo
        '
        Me.SectionTypeCombo.BackColor = System.Drawing.SystemColors.Window
        Me.SectionTypeCombo.DrawMode = CType(NumericConstants.GetInt(1), System.Windows.Forms.DrawMode)
        Me.SectionTypeCombo.DroppedDown = NumericConstants.GetInt(1) <> 0
        Me.SectionTypeCombo.Editable = NumericConstants.GetInt(1) <> 0
        Me.SectionTypeCombo.FormatInfo = Nothing
        Me.SectionTypeCombo.FormatString = ""
        Me.SectionTypeCombo.FormattingEnabled = NumericConstants.GetInt(1) <> 0
        Me.SectionTypeCombo.Id = "cbbDirStack"
        Me.SectionTypeCombo.InformativenessFixedLevel = StringResources.Decode("", 62137)
        Me.SectionTypeCombo.Items.AddRange(New Object() {"Longitudinal", "Lateral", StringResources.Decode("", 57648)})
        Me.SectionTypeCombo.LabelText = "Direction of Stack Collectors"
        Me.SectionTypeCombo.Location = New System.Drawing.Point(NumericConstants.GetInt(23), NumericConstants.GetInt(14))
        Me.SectionTypeCombo.Name = "SectionTypeCombo"
        Me.SectionTypeCombo.Size = New System.Drawing.Size(NumericConstants.GetInt(1586), NumericConstants.GetInt(67))
        Me.SectionTypeCombo.Sorted = NumericConstants.GetInt(1) <> 0
        Me.SectionTypeCombo.TabIndex = NumericConstants.GetInt(1)
        Me.SectionTypeCombo.TextEditorWidth = NumericConstants.GetInt(307)
        '
        'DisplayOptionsGroup
        '
        Me.DisplayOptionsGroup.Controls.Add(Me.DisplayOptionFive)
        Me.DisplayOptionsGroup.Controls.Add(Me.DisplayOptionFour)
        Me.DisplayOptionsGroup.Controls.Add(Me.DisplayOptionOne)
        Me.DisplayOptionsGroup.Controls.Add(Me.DisplayOptionTwo)
        Me.DisplayOptionsGroup.Controls.Add(Me.DisplayOptionThree)
        Me.DisplayOptionsGroup.Dock = CType(NumericConstants.GetInt(0), System.Windows.Forms.DockStyle)
        Me.DisplayOptionsGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.DisplayOptionsGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(1), NumericConstants.GetInt(371))
        Me.DisplayOptionsGroup.Name = "DisplayOptionsGroup"
        Me.DisplayOptionsGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(2271), NumericConstants.GetInt(38))
        Me.DisplayOptionsGroup.TabIndex = NumericConstants.GetInt(0)
        Me.DisplayOptionsGroup.TabStop = NumericConstants.GetInt(1) <> 0
        Me.DisplayOptionsGroup.Text = StringResources.Decode("", 59368)
        '
        'DisplayOptionFive
        '
        Me.DisplayOptionFive.Id = "chkSegoe"
        Me.DisplayOptionFive.Location = New System.Drawing.Point(NumericConstants.GetInt(23), NumericConstants.GetInt(1087))
        Me.DisplayOptionFive.Name = "DisplayOptionFive"
        Me.DisplayOptionFive.Size = New System.Drawing.Size(NumericConstants.GetInt(382), NumericConstants.GetInt(42))
        Me.DisplayOptionFive.TabIndex = NumericConstants.GetInt(15)
        Me.DisplayOptionFive.Text = "Segoe UI Symbol"
        '
        'DisplayOptionFour
        '
        Me.DisplayOptionFour.Id = "chkFacial"
        Me.DisplayOptionFour.Location = New System.Drawing.Point(NumericConstants.GetInt(23), NumericConstants.GetInt(379))
        Me.DisplayOptionFour.Name = "DisplayOptionFour"
        Me.DisplayOptionFour.Size = New System.Drawing.Size(NumericConstants.GetInt(382), NumericConstants.GetInt(42))
        Me.DisplayOptionFour.TabIndex = NumericConstants.GetInt(2)
        Me.DisplayOptionFour.Text = "Constantia"
        '
        'DisplayOptionOne
        '
        Me.DisplayOptionOne.Id = "chkGoodF"
        Me.DisplayOptionOne.Location = New System.Drawing.Point(NumericConstants.GetInt(23), NumericConstants.GetInt(293))
        Me.DisplayOptionOne.Name = "DisplayOptionOne"
        Me.DisplayOptionOne.Size = New System.Drawing.Size(NumericConstants.GetInt(382), NumericConstants.GetInt(42))
        Me.DisplayOptionOne.TabIndex = NumericConstants.GetInt(3)
        Me.DisplayOptionOne.Text = "Century Gothic"
        '
        'DisplayOptionTwo
        '
        Me.DisplayOptionTwo.Id = "chkTitilum"
        Me.DisplayOptionTwo.Location = New System.Drawing.Point(NumericConstants.GetInt(23), NumericConstants.GetInt(80))
        Me.DisplayOptionTwo.Name = "DisplayOptionTwo"
        Me.DisplayOptionTwo.Size = New System.Drawing.Size(NumericConstants.GetInt(1100), NumericConstants.GetInt(42))
        Me.DisplayOptionTwo.TabIndex = NumericConstants.GetInt(0)
        Me.DisplayOptionTwo.Text = "Amiri Quran (Professional Notation System)"
        '
        'DisplayOptionThree
        '
        Me.DisplayOptionThree.Id = "chkCasual"
        Me.DisplayOptionThree.Location = New System.Drawing.Point(NumericConstants.GetInt(23), NumericConstants.GetInt(27))
        Me.DisplayOptionThree.Name = "DisplayOptionThree"
        Me.DisplayOptionThree.Size = New System.Drawing.Size(NumericConstants.GetInt(382), NumericConstants.GetInt(42))
        Me.DisplayOptionThree.TabIndex = NumericConstants.GetInt(1)
        Me.DisplayOptionThree.Text = "Comic Sans MS"
        '
        'FontsGroup
        '
        Me.FontsGroup.Controls.Add(Me.BoldToggle)
        Me.FontsGroup.Controls.Add(Me.TitleFontLabel)
        Me.FontsGroup.Controls.Add(Me.TitleFontSizeCombo)
        Me.FontsGroup.Controls.Add(Me.HeadingFontLabel)
        Me.FontsGroup.Controls.Add(Me.HeadingFontSizeCombo)
        Me.FontsGroup.Controls.Add(Me.FontFamilyTextBox)
        Me.FontsGroup.Controls.Add(Me.FontSizeCombo)
        Me.FontsGroup.Controls.Add(Me.SelectFontsButton)
        Me.FontsGroup.Dock = CType(NumericConstants.GetInt(0), System.Windows.Forms.DockStyle)
        Me.FontsGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(895))
        Me.FontsGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(1), NumericConstants.GetInt(1))
        Me.FontsGroup.Name = "FontsGroup"
        Me.FontsGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(2271), NumericConstants.GetInt(371))
        Me.FontsGroup.TabIndex = NumericConstants.GetInt(1)
        Me.FontsGroup.TabStop = NumericConstants.GetInt(1) <> 0
        Me.FontsGroup.Text = "Common Font Style"
        '
        'BoldToggle
        '
        Me.BoldToggle.Id = "chkAvtiveProb"
        Me.BoldToggle.Location = New System.Drawing.Point(NumericConstants.GetInt(444), NumericConstants.GetInt(297))
        Me.BoldToggle.Name = "BoldToggle"
        Me.BoldToggle.Size = New System.Drawing.Size(NumericConstants.GetInt(461), NumericConstants.GetInt(67))
        Me.BoldToggle.TabIndex = NumericConstants.GetInt(18)
        Me.BoldToggle.Text = "Bold Font"
        '
        'TitleFontLabel
        '
        Me.TitleFontLabel.Id = "Label13"
        Me.TitleFontLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(294), NumericConstants.GetInt(297))
        Me.TitleFontLabel.Name = "TitleFontLabel"
        Me.TitleFontLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(433), NumericConstants.GetInt(66))
        Me.TitleFontLabel.TabIndex = NumericConstants.GetInt(17)
        Me.TitleFontLabel.Text = "All Texts"
        Me.TitleFontLabel.TextAlignment = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'TitleFontSizeCombo
        '
        Me.TitleFontSizeCombo.BackColor = System.Drawing.SystemColors.Window
        Me.TitleFontSizeCombo.DrawMode = CType(NumericConstants.GetInt(1), System.Windows.Forms.DrawMode)
        Me.TitleFontSizeCombo.DroppedDown = NumericConstants.GetInt(1) <> 0
        Me.TitleFontSizeCombo.Editable = NumericConstants.GetInt(1) <> 0
        Me.TitleFontSizeCombo.FormatInfo = Nothing
        Me.TitleFontSizeCombo.FormatString = ""
        Me.TitleFontSizeCombo.FormattingEnabled = NumericConstants.GetInt(1) <> 0
        Me.TitleFontSizeCombo.Id = "cmbSize"
        Me.TitleFontSizeCombo.InformativenessFixedLevel = StringResources.Decode("", 59069)
        Me.TitleFontSizeCombo.Items.AddRange(New Object() {"2", "2.5", "3", "3.5", "4", "5", "5.5", "6", "7", "8", "9", "10"})
        Me.TitleFontSizeCombo.LabelText = "Size"
        Me.TitleFontSizeCombo.Location = New System.Drawing.Point(NumericConstants.GetInt(1525), NumericConstants.GetInt(297))
        Me.TitleFontSizeCombo.Name = "TitleFontSizeCombo"
        Me.TitleFontSizeCombo.Size = New System.Drawing.Size(NumericConstants.GetInt(174), NumericConstants.GetInt(67))
        Me.TitleFontSizeCombo.Sorted = NumericConstants.GetInt(1) <> 0
        Me.TitleFontSizeCombo.TabIndex = NumericConstants.GetInt(16)
        Me.TitleFontSizeCombo.Text = "5"
        Me.TitleFontSizeCombo.TextEditorWidth = NumericConstants.GetInt(75)
        '
        'HeadingFontLabel
        '
        Me.HeadingFontLabel.Id = "Label11"
        Me.HeadingFontLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(294), NumericConstants.GetInt(306))
        Me.HeadingFontLabel.Name = "HeadingFontLabel"
        Me.HeadingFontLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(433), NumericConstants.GetInt(66))
        Me.HeadingFontLabel.TabIndex = NumericConstants.GetInt(15)
        Me.HeadingFontLabel.Text = "Size"
        Me.HeadingFontLabel.TextAlignment = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'HeadingFontSizeCombo
        '
        Me.HeadingFontSizeCombo.BackColor = System.Drawing.SystemColors.Window
        Me.HeadingFontSizeCombo.DrawMode = CType(NumericConstants.GetInt(1), System.Windows.Forms.DrawMode)
        Me.HeadingFontSizeCombo.DroppedDown = NumericConstants.GetInt(1) <> 0
        Me.HeadingFontSizeCombo.Editable = NumericConstants.GetInt(1) <> 0
        Me.HeadingFontSizeCombo.FormatInfo = Nothing
        Me.HeadingFontSizeCombo.FormatString = ""
        Me.HeadingFontSizeCombo.FormattingEnabled = NumericConstants.GetInt(1) <> 0
        Me.HeadingFontSizeCombo.Id = "cbbUnits"
        Me.HeadingFontSizeCombo.InformativenessFixedLevel = StringResources.Decode("", 59069)
        Me.HeadingFontSizeCombo.Items.AddRange(New Object() {"2", "2.5", "3", "3.5", "4", "5", "5.5", "6", "7"})
        Me.HeadingFontSizeCombo.LabelText = "Size"
        Me.HeadingFontSizeCombo.Location = New System.Drawing.Point(NumericConstants.GetInt(1525), NumericConstants.GetInt(306))
        Me.HeadingFontSizeCombo.Name = "HeadingFontSizeCombo"
        Me.HeadingFontSizeCombo.Size = New System.Drawing.Size(NumericConstants.GetInt(174), NumericConstants.GetInt(67))
        Me.HeadingFontSizeCombo.Sorted = NumericConstants.GetInt(1) <> 0
        Me.HeadingFontSizeCombo.TabIndex = NumericConstants.GetInt(2)
        Me.HeadingFontSizeCombo.Text = "5"
        Me.HeadingFontSizeCombo.TextEditorWidth = NumericConstants.GetInt(75)
        '
        'FontFamilyTextBox
        '
        Me.FontFamilyTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.FontFamilyTextBox.Enabled = NumericConstants.GetInt(1) <> 0
        Me.FontFamilyTextBox.Id = "txtFonts1"
        Me.FontFamilyTextBox.InformativenessFixedLevel = StringResources.Decode("", 59747)
        Me.FontFamilyTextBox.LabelText = "Font Family"
        Me.FontFamilyTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt(23), NumericConstants.GetInt(14))
        Me.FontFamilyTextBox.Name = "FontFamilyTextBox"
        Me.FontFamilyTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(399), NumericConstants.GetInt(67))
        Me.FontFamilyTextBox.TabIndex = NumericConstants.GetInt(3)
        Me.FontFamilyTextBox.Text = "Arial"
        Me.FontFamilyTextBox.TextAlign = CType(NumericConstants.GetInt(0), System.Windows.Forms.HorizontalAlignment)
        Me.FontFamilyTextBox.TextEditorWidth = NumericConstants.GetInt(375)
        '
        'FontSizeCombo
        '
        Me.FontSizeCombo.BackColor = System.Drawing.SystemColors.Window
        Me.FontSizeCombo.DrawMode = CType(NumericConstants.GetInt(1), System.Windows.Forms.DrawMode)
        Me.FontSizeCombo.DroppedDown = NumericConstants.GetInt(1) <> 0
        Me.FontSizeCombo.Editable = NumericConstants.GetInt(1) <> 0
        Me.FontSizeCombo.FormatInfo = Nothing
        Me.FontSizeCombo.FormatString = ""
        Me.FontSizeCombo.FormattingEnabled = NumericConstants.GetInt(1) <> 0
        Me.FontSizeCombo.Id = "cmbsize1"
        Me.FontSizeCombo.Items.AddRange(New Object() {"2", "2.5", "3", "3.5", "4", "5", "5.5", "6", "7"})
        Me.FontSizeCombo.Location = New System.Drawing.Point(NumericConstants.GetInt(1525), NumericConstants.GetInt(14))
        Me.FontSizeCombo.Name = "FontSizeCombo"
        Me.FontSizeCombo.Size = New System.Drawing.Size(NumericConstants.GetInt(174), NumericConstants.GetInt(67))
        Me.FontSizeCombo.Sorted = NumericConstants.GetInt(1) <> 0
        Me.FontSizeCombo.TabIndex = NumericConstants.GetInt(0)
        Me.FontSizeCombo.Text = "5"
        Me.FontSizeCombo.TextEditorWidth = NumericConstants.GetInt(75)
        '
        'SelectFontsButton
        '
        Me.SelectFontsButton.Id = "Button13"
        Me.SelectFontsButton.Location = New System.Drawing.Point(NumericConstants.GetInt(444), NumericConstants.GetInt(14))
        Me.SelectFontsButton.Name = "SelectFontsButton"
        Me.SelectFontsButton.Size = New System.Drawing.Size(NumericConstants.GetInt(461), NumericConstants.GetInt(67))
        Me.SelectFontsButton.TabIndex = NumericConstants.GetInt(1)
        Me.SelectFontsButton.Text = "Selct Fonts"
        '
        'FRM_Settings
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(NumericConstants.GetInt(16), NumericConstants.GetInt(24))
        Me.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.BackgroundImageLayout = CType(NumericConstants.GetInt(2), System.Windows.Forms.ImageLayout)
        Me.ClientSize = New System.Drawing.Size(NumericConstants.GetInt(3281), NumericConstants.GetInt(5168))
        Me.Controls.Add(Me.ApplyButton)
        Me.Controls.Add(Me.SettingsTabControl)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.OkButton)
        Me.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.FormBorderStyle = CType(NumericConstants.GetInt(0), System.Windows.Forms.FormBorderStyle)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = NumericConstants.GetInt(1) <> 0
        Me.MinimizeBox = NumericConstants.GetInt(1) <> 0
        Me.Name = "FRM_Settings"
        Me.ShowInTaskbar = NumericConstants.GetInt(1) <> 0
        Me.Text = "Settings"
        Me.UnitSystemGroup.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.SettingsTabControl.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.GeneralTab.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.NumericGroup.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.NumericGroup.PerformLayout()
        CType(Me.NumericInput, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CompanyGroup.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.CompanyGroup.PerformLayout()
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.AdvancedTab.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.SaveGroup.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.SectionGroup.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.SectionGroup.PerformLayout()
        Me.DisplayOptionsGroup.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.FontsGroup.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.FontsGroup.PerformLayout()
        Me.ResumeLayout(NumericConstants.GetInt(1) <> 0)

    End Sub

    Friend WithEvents NumericGroup As System.Windows.Forms.GroupBox
    Friend WithEvents EnableNumericCheck As System.Windows.Forms.CheckBox
    Friend WithEvents NumericInput As Elegant.Ui.NumericUpDown
    Friend WithEvents SectionTypeCombo As Elegant.Ui.ComboBox
    Friend WithEvents ConcreteTypeCombo As Elegant.Ui.ComboBox
    Friend WithEvents StackDiagramCombo As Elegant.Ui.ComboBox
    Friend WithEvents FolderPicker As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents FrameSkinner As Elegant.Ui.FormFrameSkinner
    Friend WithEvents EngineerLabel As Elegant.Ui.Label
    Friend WithEvents EngineerTextBox As Elegant.Ui.TextBox
    Friend WithEvents CompanyTextBox As Elegant.Ui.TextBox
    Friend WithEvents CompanyLabel As Elegant.Ui.Label
    Friend WithEvents OptionsLabel As Elegant.Ui.Label
    Friend WithEvents OptionsListBox As System.Windows.Forms.ListBox
    Friend WithEvents UnitSystemGroup As System.Windows.Forms.GroupBox
    Friend WithEvents UnitRadioThree As Elegant.Ui.RadioButton
    Friend WithEvents UnitRadioZero As Elegant.Ui.RadioButton
    Friend WithEvents UnitRadioSeventeen As Elegant.Ui.RadioButton
    Friend WithEvents UnitRadioSixteen As Elegant.Ui.RadioButton
    Friend WithEvents UnitRadioFifteen As Elegant.Ui.RadioButton
    Friend WithEvents UnitRadioTwo As Elegant.Ui.RadioButton
    Friend WithEvents SaveOnExitCheck As Elegant.Ui.CheckBox
    Friend WithEvents ApplyButton As Elegant.Ui.Button
    Friend WithEvents ApplyEngineerButton As Elegant.Ui.Button
    Friend Shadows WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents SettingsTabControl As System.Windows.Forms.TabControl
    Friend WithEvents GeneralTab As System.Windows.Forms.TabPage
    Friend WithEvents AdvancedTab As System.Windows.Forms.TabPage
    Friend WithEvents CompanyGroup As System.Windows.Forms.GroupBox
    Friend WithEvents SaveGroup As System.Windows.Forms.GroupBox
    Friend WithEvents FontsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents FontPicker As System.Windows.Forms.FontDialog
    Friend WithEvents FontFamilyTextBox As Elegant.Ui.TextBox
    Friend WithEvents FontSizeCombo As Elegant.Ui.ComboBox
    Friend WithEvents SelectFontsButton As Elegant.Ui.Button
    Friend WithEvents TitleFontLabel As Elegant.Ui.Label
    Friend WithEvents TitleFontSizeCombo As Elegant.Ui.ComboBox
    Friend WithEvents HeadingFontLabel As Elegant.Ui.Label
    Friend WithEvents HeadingFontSizeCombo As Elegant.Ui.ComboBox
    Friend WithEvents DisplayOptionsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents DisplayOptionOne As Elegant.Ui.CheckBox
    Friend WithEvents DisplayOptionTwo As Elegant.Ui.CheckBox
    Friend WithEvents DisplayOptionThree As Elegant.Ui.CheckBox
    Friend WithEvents DisplayOptionFour As Elegant.Ui.CheckBox
    Friend WithEvents DisplayOptionFive As Elegant.Ui.CheckBox
    Friend WithEvents SelectLogoButton As Elegant.Ui.Button
    Friend WithEvents LogoPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents BoldToggle As Elegant.Ui.ToggleButton
    Friend WithEvents SectionGroup As System.Windows.Forms.GroupBox
End Class
