<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BearingConnectionForm
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ButtonsGroup = New System.Windows.Forms.GroupBox()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.MainGroup = New System.Windows.Forms.GroupBox()
        Me.BearingLineGroup = New System.Windows.Forms.GroupBox()
        Me.EditBearingsButton = New System.Windows.Forms.Button()
        Me.DoubleBearingRadio = New System.Windows.Forms.RadioButton()
        Me.SingleBearingRadio = New System.Windows.Forms.RadioButton()
        Me.BearingTabsGroup = New System.Windows.Forms.GroupBox()
        Me.BearingTabs = New System.Windows.Forms.TabControl()
        Me.SingleTabPage = New System.Windows.Forms.TabPage()
        Me.SingleBearingGroup = New System.Windows.Forms.GroupBox()
        Me.SingleFieldsGroup = New System.Windows.Forms.GroupBox()
        Me.BearingLabel = New System.Windows.Forms.Label()
        Me.SyLabel = New System.Windows.Forms.Label()
        Me.SyTextBox = New System.Windows.Forms.TextBox()
        Me.SingleBearingCombo = New System.Windows.Forms.ComboBox()
        Me.UnitsLabel = New System.Windows.Forms.Label()
        Me.SxTextBox = New System.Windows.Forms.TextBox()
        Me.NyLabel = New System.Windows.Forms.Label()
        Me.NyTextBox = New System.Windows.Forms.TextBox()
        Me.NxLabel = New System.Windows.Forms.Label()
        Me.NxTextBox = New System.Windows.Forms.TextBox()
        Me.SingleMonolithicCheckBox = New System.Windows.Forms.CheckBox()
        Me.SingleMonolithicLabel = New System.Windows.Forms.Label()
        Me.DoubleTabPage = New System.Windows.Forms.TabPage()
        Me.RightSideGroup = New System.Windows.Forms.GroupBox()
        Me.RightBearingGroup = New System.Windows.Forms.GroupBox()
        Me.RightBearingLabel = New System.Windows.Forms.Label()
        Me.RightSyLabel = New System.Windows.Forms.Label()
        Me.RightBearingCombo = New System.Windows.Forms.ComboBox()
        Me.RightSyTextBox = New System.Windows.Forms.TextBox()
        Me.RightUnitsLabel = New System.Windows.Forms.Label()
        Me.RightSxTextBox = New System.Windows.Forms.TextBox()
        Me.RightNyLabel = New System.Windows.Forms.Label()
        Me.RightNyTextBox = New System.Windows.Forms.TextBox()
        Me.RightNxLabel = New System.Windows.Forms.Label()
        Me.RightNxTextBox = New System.Windows.Forms.TextBox()
        Me.RightMonolithicCheckBox = New System.Windows.Forms.CheckBox()
        Me.RightMonolithicLabel = New System.Windows.Forms.Label()
        Me.LeftSideGroup = New System.Windows.Forms.GroupBox()
        Me.LeftBearingGroup = New System.Windows.Forms.GroupBox()
        Me.LeftBearingLabel = New System.Windows.Forms.Label()
        Me.LeftSyLabel = New System.Windows.Forms.Label()
        Me.LeftBearingCombo = New System.Windows.Forms.ComboBox()
        Me.LeftSyTextBox = New System.Windows.Forms.TextBox()
        Me.LeftUnitsLabel = New System.Windows.Forms.Label()
        Me.LeftSxTextBox = New System.Windows.Forms.TextBox()
        Me.LeftNyLabel = New System.Windows.Forms.Label()
        Me.LeftNyTextBox = New System.Windows.Forms.TextBox()
        Me.LeftNxLabel = New System.Windows.Forms.Label()
        Me.LeftNxTextBox = New System.Windows.Forms.TextBox()
        Me.LeftMonolithicCheckBox = New System.Windows.Forms.CheckBox()
        Me.LeftMonolithicLabel = New System.Windows.Forms.Label()
        Me.ButtonsGroup.SuspendLayout()
        Me.MainGroup.SuspendLayout()
        Me.BearingLineGroup.SuspendLayout()
        Me.BearingTabsGroup.SuspendLayout()
        Me.BearingTabs.SuspendLayout()
        Me.SingleTabPage.SuspendLayout()
        Me.SingleBearingGroup.SuspendLayout()
        Me.SingleFieldsGroup.SuspendLayout()
        Me.DoubleTabPage.SuspendLayout()
        Me.RightSideGroup.SuspendLayout()
        Me.RightBearingGroup.SuspendLayout()
        Me.LeftSideGroup.SuspendLayout()
        Me.LeftBearingGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonsGroup
        '
        Me.ButtonsGroup.Controls.Add(Me.CancelButton)
        Me.ButtonsGroup.Controls.Add(Me.OkButton)
        Me.ButtonsGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonsGroup.Location = New System.Drawing.Point(0, 1585)
        Me.ButtonsGroup.Name = "_GroupBox1"
        Me.ButtonsGroup.Size = New System.Drawing.Size(3294, 304)
        Me.ButtonsGroup.TabIndex = 25
        Me.ButtonsGroup.TabStop = False
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(1069, 70)
        Me.CancelButton.Name = "ehA"
        Me.CancelButton.Size = New System.Drawing.Size(379, 69)
        Me.CancelButton.TabIndex = 1
        Me.CancelButton.Text = "ehA"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(2101, 70)
        Me.OkButton.Name = "ehD"
        Me.OkButton.Size = New System.Drawing.Size(379, 69)
        Me.OkButton.TabIndex = 0
        Me.OkButton.Text = "ehD"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'MainGroup
        '
        Me.MainGroup.Controls.Add(Me.BearingLineGroup)
        Me.MainGroup.Controls.Add(Me.BearingTabsGroup)
        Me.MainGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainGroup.Location = New System.Drawing.Point(0, 0)
        Me.MainGroup.Name = "_GroupBox2"
        Me.MainGroup.Size = New System.Drawing.Size(3294, 1585)
        Me.MainGroup.TabIndex = 26
        Me.MainGroup.TabStop = False
        '
        'BearingLineGroup
        '
        Me.BearingLineGroup.Controls.Add(Me.EditBearingsButton)
        Me.BearingLineGroup.Controls.Add(Me.DoubleBearingRadio)
        Me.BearingLineGroup.Controls.Add(Me.SingleBearingRadio)
        Me.BearingLineGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BearingLineGroup.Location = New System.Drawing.Point(3, 16)
        Me.BearingLineGroup.Name = "_gboxtypeofbearing"
        Me.BearingLineGroup.Size = New System.Drawing.Size(3301, 312)
        Me.BearingLineGroup.TabIndex = 5
        Me.BearingLineGroup.TabStop = False
        '
        'EditBearingsButton
        '
        Me.EditBearingsButton.Location = New System.Drawing.Point(391, 74)
        Me.EditBearingsButton.Name = "ehB"
        Me.EditBearingsButton.Size = New System.Drawing.Size(322, 69)
        Me.EditBearingsButton.TabIndex = 2
        Me.EditBearingsButton.Text = "ehB"
        Me.EditBearingsButton.UseVisualStyleBackColor = True
        '
        'DoubleBearingRadio
        '
        Me.DoubleBearingRadio.AutoSize = True
        Me.DoubleBearingRadio.Location = New System.Drawing.Point(69, 172)
        Me.DoubleBearingRadio.Name = "_RBTN_doubleBearingline"
        Me.DoubleBearingRadio.Size = New System.Drawing.Size(319, 28)
        Me.DoubleBearingRadio.TabIndex = 16
        Me.DoubleBearingRadio.TabStop = True
        Me.DoubleBearingRadio.Text = "_RBTN_doubleBearingline"
        Me.DoubleBearingRadio.UseVisualStyleBackColor = True
        '
        'SingleBearingRadio
        '
        Me.SingleBearingRadio.AutoSize = True
        Me.SingleBearingRadio.Location = New System.Drawing.Point(69, 66)
        Me.SingleBearingRadio.Name = "_RBTN_singleBearingLine"
        Me.SingleBearingRadio.Size = New System.Drawing.Size(464, 28)
        Me.SingleBearingRadio.TabIndex = 26
        Me.SingleBearingRadio.TabStop = True
        Me.SingleBearingRadio.Text = "_RBTN_singleBearingLine"
        Me.SingleBearingRadio.UseVisualStyleBackColor = True
        '
        'BearingTabsGroup
        '
        Me.BearingTabsGroup.Controls.Add(Me.BearingTabs)
        Me.BearingTabsGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BearingTabsGroup.Location = New System.Drawing.Point(3, 350)
        Me.BearingTabsGroup.Name = "_GroupBox5"
        Me.BearingTabsGroup.Size = New System.Drawing.Size(3301, 1097)
        Me.BearingTabsGroup.TabIndex = 15
        Me.BearingTabsGroup.TabStop = False
        Me.BearingTabsGroup.Text = "_GroupBox5"
        '
        'BearingTabs
        '
        Me.BearingTabs.Controls.Add(Me.SingleTabPage)
        Me.BearingTabs.Controls.Add(Me.DoubleTabPage)
        Me.BearingTabs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BearingTabs.Location = New System.Drawing.Point(3, 16)
        Me.BearingTabs.Name = "_TabControl1"
        Me.BearingTabs.SelectedIndex = 0
        Me.BearingTabs.Size = New System.Drawing.Size(3297, 1546)
        Me.BearingTabs.TabIndex = 3
        '
        'SingleTabPage
        '
        Me.SingleTabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.SingleTabPage.Controls.Add(Me.SingleBearingGroup)
        Me.SingleTabPage.Location = New System.Drawing.Point(15, 68)
        Me.SingleTabPage.Name = "_TabPage1"
        Me.SingleTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.SingleTabPage.Size = New System.Drawing.Size(2629, 467)
        Me.SingleTabPage.TabIndex = 1
        Me.SingleTabPage.Text = "_TabPage1"
        '
        'SingleBearingGroup
        '
        Me.SingleBearingGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.SingleBearingGroup.Controls.Add(Me.SingleFieldsGroup)
        Me.SingleBearingGroup.Controls.Add(Me.SingleMonolithicCheckBox)
        Me.SingleBearingGroup.Controls.Add(Me.SingleMonolithicLabel)
        Me.SingleBearingGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SingleBearingGroup.Location = New System.Drawing.Point(3, 3)
        Me.SingleBearingGroup.Name = "_GroupBox3"
        Me.SingleBearingGroup.Size = New System.Drawing.Size(2224, 444)
        Me.SingleBearingGroup.TabIndex = 16
        Me.SingleBearingGroup.TabStop = False
        '
        'SingleFieldsGroup
        '
        Me.SingleFieldsGroup.Controls.Add(Me.BearingLabel)
        Me.SingleFieldsGroup.Controls.Add(Me.SyLabel)
        Me.SingleFieldsGroup.Controls.Add(Me.SyTextBox)
        Me.SingleFieldsGroup.Controls.Add(Me.SingleBearingCombo)
        Me.SingleFieldsGroup.Controls.Add(Me.UnitsLabel)
        Me.SingleFieldsGroup.Controls.Add(Me.SxTextBox)
        Me.SingleFieldsGroup.Controls.Add(Me.NyLabel)
        Me.SingleFieldsGroup.Controls.Add(Me.NyTextBox)
        Me.SingleFieldsGroup.Controls.Add(Me.NxLabel)
        Me.SingleFieldsGroup.Controls.Add(Me.NxTextBox)
        Me.SingleFieldsGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.SingleFieldsGroup.Location = New System.Drawing.Point(3, 263)
        Me.SingleFieldsGroup.Name = "_GroupBox4"
        Me.SingleFieldsGroup.Size = New System.Drawing.Size(2108, 464)
        Me.SingleFieldsGroup.TabIndex = 26
        Me.SingleFieldsGroup.TabStop = False
        Me.SingleFieldsGroup.Text = "_GroupBox4"
        '
        'BearingLabel
        '
        Me.BearingLabel.AutoSize = True
        Me.BearingLabel.Location = New System.Drawing.Point(379, 43)
        Me.BearingLabel.Name = "ehy"
        Me.BearingLabel.Size = New System.Drawing.Size(448, 24)
        Me.BearingLabel.TabIndex = 15
        Me.BearingLabel.Text = "ehy"
        Me.BearingLabel.UseWaitCursor = True
        '
        'SyLabel
        '
        Me.SyLabel.AutoSize = True
        Me.SyLabel.Location = New System.Drawing.Point(468, 334)
        Me.SyLabel.Name = "ehM"
        Me.SyLabel.Size = New System.Drawing.Size(69, 24)
        Me.SyLabel.TabIndex = 17
        Me.SyLabel.Text = "ehM"
        Me.SyLabel.UseWaitCursor = True
        '
        'SyTextBox
        '
        Me.SyTextBox.Location = New System.Drawing.Point(875, 358)
        Me.SyTextBox.Name = "_Sy"
        Me.SyTextBox.Size = New System.Drawing.Size(45, 42)
        Me.SyTextBox.TabIndex = 24
        '
        'SingleBearingCombo
        '
        Me.SingleBearingCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SingleBearingCombo.FormattingEnabled = True
        Me.SingleBearingCombo.Location = New System.Drawing.Point(875, 69)
        Me.SingleBearingCombo.Name = "_comboBoxbearingpile"
        Me.SingleBearingCombo.Size = New System.Drawing.Size(287, 67)
        Me.SingleBearingCombo.TabIndex = 3
        '
        'UnitsLabel
        '
        Me.UnitsLabel.AutoSize = True
        Me.UnitsLabel.Location = New System.Drawing.Point(468, 448)
        Me.UnitsLabel.Name = "ehO"
        Me.UnitsLabel.Size = New System.Drawing.Size(69, 24)
        Me.UnitsLabel.TabIndex = 18
        Me.UnitsLabel.Text = "ehO"
        Me.UnitsLabel.UseWaitCursor = True
        '
        'SxTextBox
        '
        Me.SxTextBox.Location = New System.Drawing.Point(875, 36)
        Me.SxTextBox.Name = "_Sx"
        Me.SxTextBox.Size = New System.Drawing.Size(45, 42)
        Me.SxTextBox.TabIndex = 23
        '
        'NyLabel
        '
        Me.NyLabel.AutoSize = True
        Me.NyLabel.Location = New System.Drawing.Point(468, 287)
        Me.NyLabel.Name = "ehC"
        Me.NyLabel.Size = New System.Drawing.Size(68, 24)
        Me.NyLabel.TabIndex = 19
        Me.NyLabel.Text = "ehC"
        Me.NyLabel.UseWaitCursor = True
        '
        'NyTextBox
        '
        Me.NyTextBox.Location = New System.Drawing.Point(875, 389)
        Me.NyTextBox.Name = "_Ny"
        Me.NyTextBox.Size = New System.Drawing.Size(45, 42)
        Me.NyTextBox.TabIndex = 22
        '
        'NxLabel
        '
        Me.NxLabel.AutoSize = True
        Me.NxLabel.Location = New System.Drawing.Point(468, 311)
        Me.NxLabel.Name = "ehx"
        Me.NxLabel.Size = New System.Drawing.Size(68, 24)
        Me.NxLabel.TabIndex = 20
        Me.NxLabel.Text = "ehx"
        Me.NxLabel.UseWaitCursor = True
        '
        'NxTextBox
        '
        Me.NxTextBox.Location = New System.Drawing.Point(875, 294)
        Me.NxTextBox.Name = "_Nx"
        Me.NxTextBox.Size = New System.Drawing.Size(45, 42)
        Me.NxTextBox.TabIndex = 21
        '
        'SingleMonolithicCheckBox
        '
        Me.SingleMonolithicCheckBox.AutoSize = True
        Me.SingleMonolithicCheckBox.Location = New System.Drawing.Point(446, 71)
        Me.SingleMonolithicCheckBox.Name = "CheckBox6"
        Me.SingleMonolithicCheckBox.Size = New System.Drawing.Size(26, 25)
        Me.SingleMonolithicCheckBox.TabIndex = 25
        Me.SingleMonolithicCheckBox.UseVisualStyleBackColor = True
        '
        'SingleMonolithicLabel
        '
        Me.SingleMonolithicLabel.AutoSize = True
        Me.SingleMonolithicLabel.Location = New System.Drawing.Point(21, 71)
        Me.SingleMonolithicLabel.Name = "_Label61"
        Me.SingleMonolithicLabel.Size = New System.Drawing.Size(360, 24)
        Me.SingleMonolithicLabel.TabIndex = 1
        Me.SingleMonolithicLabel.Text = "_Label61"
        Me.SingleMonolithicLabel.UseWaitCursor = True
        '
        'DoubleTabPage
        '
        Me.DoubleTabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.DoubleTabPage.Controls.Add(Me.RightSideGroup)
        Me.DoubleTabPage.Controls.Add(Me.LeftSideGroup)
        Me.DoubleTabPage.Location = New System.Drawing.Point(15, 68)
        Me.DoubleTabPage.Name = "_TabPage2"
        Me.DoubleTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.DoubleTabPage.Size = New System.Drawing.Size(2629, 467)
        Me.DoubleTabPage.TabIndex = 0
        Me.DoubleTabPage.Text = "_TabPage2"
        '
        'RightSideGroup
        '
        Me.RightSideGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.RightSideGroup.Controls.Add(Me.RightBearingGroup)
        Me.RightSideGroup.Controls.Add(Me.RightMonolithicCheckBox)
        Me.RightSideGroup.Controls.Add(Me.RightMonolithicLabel)
        Me.RightSideGroup.Dock = System.Windows.Forms.DockStyle.Left
        Me.RightSideGroup.Location = New System.Drawing.Point(464, 3)
        Me.RightSideGroup.Name = "_GroupBox7"
        Me.RightSideGroup.Size = New System.Drawing.Size(431, 444)
        Me.RightSideGroup.TabIndex = 14
        Me.RightSideGroup.TabStop = False
        Me.RightSideGroup.Text = "_GroupBox7"
        '
        'RightBearingGroup
        '
        Me.RightBearingGroup.Controls.Add(Me.RightBearingLabel)
        Me.RightBearingGroup.Controls.Add(Me.RightSyLabel)
        Me.RightBearingGroup.Controls.Add(Me.RightBearingCombo)
        Me.RightBearingGroup.Controls.Add(Me.RightSyTextBox)
        Me.RightBearingGroup.Controls.Add(Me.RightUnitsLabel)
        Me.RightBearingGroup.Controls.Add(Me.RightSxTextBox)
        Me.RightBearingGroup.Controls.Add(Me.RightNyLabel)
        Me.RightBearingGroup.Controls.Add(Me.RightNyTextBox)
        Me.RightBearingGroup.Controls.Add(Me.RightNxLabel)
        Me.RightBearingGroup.Controls.Add(Me.RightNxTextBox)
        Me.RightBearingGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.RightBearingGroup.Location = New System.Drawing.Point(3, 262)
        Me.RightBearingGroup.Name = "_GroupBox11"
        Me.RightBearingGroup.Size = New System.Drawing.Size(169, 1525)
        Me.RightBearingGroup.TabIndex = 14
        Me.RightBearingGroup.TabStop = False
        Me.RightBearingGroup.Text = "_GroupBox4"
        '
        'RightBearingLabel
        '
        Me.RightBearingLabel.AutoSize = True
        Me.RightBearingLabel.Location = New System.Drawing.Point(17, 16)
        Me.RightBearingLabel.Name = "ehQ"
        Me.RightBearingLabel.Size = New System.Drawing.Size(448, 24)
        Me.RightBearingLabel.TabIndex = 15
        Me.RightBearingLabel.Text = "ehy"
        Me.RightBearingLabel.UseWaitCursor = True
        '
        'RightSyLabel
        '
        Me.RightSyLabel.AutoSize = True
        Me.RightSyLabel.Location = New System.Drawing.Point(74, 304)
        Me.RightSyLabel.Name = "ehW"
        Me.RightSyLabel.Size = New System.Drawing.Size(69, 24)
        Me.RightSyLabel.TabIndex = 17
        Me.RightSyLabel.Text = "ehM"
        Me.RightSyLabel.UseWaitCursor = True
        '
        'RightBearingCombo
        '
        Me.RightBearingCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RightBearingCombo.FormattingEnabled = True
        Me.RightBearingCombo.Location = New System.Drawing.Point(287, 24)
        Me.RightBearingCombo.Name = "_comboboxBearingpiletype"
        Me.RightBearingCombo.Size = New System.Drawing.Size(298, 67)
        Me.RightBearingCombo.TabIndex = 3
        '
        'RightSyTextBox
        '
        Me.RightSyTextBox.Location = New System.Drawing.Point(396, 1582)
        Me.RightSyTextBox.Name = "_Syleft"
        Me.RightSyTextBox.Size = New System.Drawing.Size(45, 42)
        Me.RightSyTextBox.TabIndex = 24
        '
        'RightUnitsLabel
        '
        Me.RightUnitsLabel.AutoSize = True
        Me.RightUnitsLabel.Location = New System.Drawing.Point(74, 405)
        Me.RightUnitsLabel.Name = "ehO"
        Me.RightUnitsLabel.Size = New System.Drawing.Size(69, 24)
        Me.RightUnitsLabel.TabIndex = 18
        Me.RightUnitsLabel.Text = "ehO"
        Me.RightUnitsLabel.UseWaitCursor = True
        '
        'RightSxTextBox
        '
        Me.RightSxTextBox.Location = New System.Drawing.Point(396, 874)
        Me.RightSxTextBox.Name = "_Sxleft"
        Me.RightSxTextBox.Size = New System.Drawing.Size(45, 42)
        Me.RightSxTextBox.TabIndex = 23
        '
        'RightNyLabel
        '
        Me.RightNyLabel.AutoSize = True
        Me.RightNyLabel.Location = New System.Drawing.Point(74, 289)
        Me.RightNyLabel.Name = "ehC"
        Me.RightNyLabel.Size = New System.Drawing.Size(68, 24)
        Me.RightNyLabel.TabIndex = 19
        Me.RightNyLabel.Text = "ehC"
        Me.RightNyLabel.UseWaitCursor = True
        '
        'RightNyTextBox
        '
        Me.RightNyTextBox.Location = New System.Drawing.Point(396, 363)
        Me.RightNyTextBox.Name = "_Nyleft"
        Me.RightNyTextBox.Size = New System.Drawing.Size(45, 42)
        Me.RightNyTextBox.TabIndex = 22
        '
        'RightNxLabel
        '
        Me.RightNxLabel.AutoSize = True
        Me.RightNxLabel.Location = New System.Drawing.Point(74, 1517)
        Me.RightNxLabel.Name = "ehx"
        Me.RightNxLabel.Size = New System.Drawing.Size(68, 24)
        Me.RightNxLabel.TabIndex = 20
        Me.RightNxLabel.Text = "ehx"
        Me.RightNxLabel.UseWaitCursor = True
        '
        'RightNxTextBox
        '
        Me.RightNxTextBox.Location = New System.Drawing.Point(396, 261)
        Me.RightNxTextBox.Name = "_Nxleft"
        Me.RightNxTextBox.Size = New System.Drawing.Size(45, 42)
        Me.RightNxTextBox.TabIndex = 21
        '
        'RightMonolithicCheckBox
        '
        Me.RightMonolithicCheckBox.AutoSize = True
        Me.RightMonolithicCheckBox.Location = New System.Drawing.Point(882, 42)
        Me.RightMonolithicCheckBox.Name = "CheckBox1"
        Me.RightMonolithicCheckBox.Size = New System.Drawing.Size(26, 25)
        Me.RightMonolithicCheckBox.TabIndex = 16
        Me.RightMonolithicCheckBox.UseVisualStyleBackColor = True
        '
        'RightMonolithicLabel
        '
        Me.RightMonolithicLabel.AutoSize = True
        Me.RightMonolithicLabel.Location = New System.Drawing.Point(18, 42)
        Me.RightMonolithicLabel.Name = "_Label27"
        Me.RightMonolithicLabel.Size = New System.Drawing.Size(360, 24)
        Me.RightMonolithicLabel.TabIndex = 26
        Me.RightMonolithicLabel.Text = "_Label61"
        Me.RightMonolithicLabel.UseWaitCursor = True
        '
        'LeftSideGroup
        '
        Me.LeftSideGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.LeftSideGroup.Controls.Add(Me.LeftBearingGroup)
        Me.LeftSideGroup.Controls.Add(Me.LeftMonolithicCheckBox)
        Me.LeftSideGroup.Controls.Add(Me.LeftMonolithicLabel)
        Me.LeftSideGroup.Dock = System.Windows.Forms.DockStyle.Left
        Me.LeftSideGroup.Location = New System.Drawing.Point(3, 3)
        Me.LeftSideGroup.Name = "_GroupBox6"
        Me.LeftSideGroup.Size = New System.Drawing.Size(431, 444)
        Me.LeftSideGroup.TabIndex = 28
        Me.LeftSideGroup.TabStop = False
        Me.LeftSideGroup.Text = "_GroupBox6"
        '
        'LeftBearingGroup
        '
        Me.LeftBearingGroup.Controls.Add(Me.LeftBearingLabel)
        Me.LeftBearingGroup.Controls.Add(Me.LeftSyLabel)
        Me.LeftBearingGroup.Controls.Add(Me.LeftBearingCombo)
        Me.LeftBearingGroup.Controls.Add(Me.LeftSyTextBox)
        Me.LeftBearingGroup.Controls.Add(Me.LeftUnitsLabel)
        Me.LeftBearingGroup.Controls.Add(Me.LeftSxTextBox)
        Me.LeftBearingGroup.Controls.Add(Me.LeftNyLabel)
        Me.LeftBearingGroup.Controls.Add(Me.LeftNyTextBox)
        Me.LeftBearingGroup.Controls.Add(Me.LeftNxLabel)
        Me.LeftBearingGroup.Controls.Add(Me.LeftNxTextBox)
        Me.LeftBearingGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.LeftBearingGroup.Location = New System.Drawing.Point(3, 262)
        Me.LeftBearingGroup.Name = "_GroupBox8"
        Me.LeftBearingGroup.Size = New System.Drawing.Size(169, 1525)
        Me.LeftBearingGroup.TabIndex = 28
        Me.LeftBearingGroup.TabStop = False
        Me.LeftBearingGroup.Text = "_GroupBox4"
        '
        'LeftBearingLabel
        '
        Me.LeftBearingLabel.AutoSize = True
        Me.LeftBearingLabel.Location = New System.Drawing.Point(18, 16)
        Me.LeftBearingLabel.Name = "ehQ"
        Me.LeftBearingLabel.Size = New System.Drawing.Size(448, 24)
        Me.LeftBearingLabel.TabIndex = 15
        Me.LeftBearingLabel.Text = "ehy"
        Me.LeftBearingLabel.UseWaitCursor = True
        '
        'LeftSyLabel
        '
        Me.LeftSyLabel.AutoSize = True
        Me.LeftSyLabel.Location = New System.Drawing.Point(76, 261)
        Me.LeftSyLabel.Name = "ehW"
        Me.LeftSyLabel.Size = New System.Drawing.Size(69, 24)
        Me.LeftSyLabel.TabIndex = 17
        Me.LeftSyLabel.Text = "ehM"
        Me.LeftSyLabel.UseWaitCursor = True
        '
        'LeftBearingCombo
        '
        Me.LeftBearingCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LeftBearingCombo.FormattingEnabled = True
        Me.LeftBearingCombo.Location = New System.Drawing.Point(1102, 24)
        Me.LeftBearingCombo.Name = "_comboboxbearingleft"
        Me.LeftBearingCombo.Size = New System.Drawing.Size(298, 67)
        Me.LeftBearingCombo.TabIndex = 3
        '
        'LeftSyTextBox
        '
        Me.LeftSyTextBox.Location = New System.Drawing.Point(405, 829)
        Me.LeftSyTextBox.Name = "_Syright"
        Me.LeftSyTextBox.Size = New System.Drawing.Size(45, 42)
        Me.LeftSyTextBox.TabIndex = 24
        '
        'LeftUnitsLabel
        '
        Me.LeftUnitsLabel.AutoSize = True
        Me.LeftUnitsLabel.Location = New System.Drawing.Point(76, 285)
        Me.LeftUnitsLabel.Name = "ehO"
        Me.LeftUnitsLabel.Size = New System.Drawing.Size(69, 24)
        Me.LeftUnitsLabel.TabIndex = 18
        Me.LeftUnitsLabel.Text = "ehO"
        Me.LeftUnitsLabel.UseWaitCursor = True
        '
        'LeftSxTextBox
        '
        Me.LeftSxTextBox.Location = New System.Drawing.Point(405, 1087)
        Me.LeftSxTextBox.Name = "_Sxright"
        Me.LeftSxTextBox.Size = New System.Drawing.Size(45, 42)
        Me.LeftSxTextBox.TabIndex = 23
        '
        'LeftNyLabel
        '
        Me.LeftNyLabel.AutoSize = True
        Me.LeftNyLabel.Location = New System.Drawing.Point(76, 871)
        Me.LeftNyLabel.Name = "ehC"
        Me.LeftNyLabel.Size = New System.Drawing.Size(68, 24)
        Me.LeftNyLabel.TabIndex = 19
        Me.LeftNyLabel.Text = "ehC"
        Me.LeftNyLabel.UseWaitCursor = True
        '
        'LeftNyTextBox
        '
        Me.LeftNyTextBox.Location = New System.Drawing.Point(405, 332)
        Me.LeftNyTextBox.Name = "_Nyright"
        Me.LeftNyTextBox.Size = New System.Drawing.Size(45, 42)
        Me.LeftNyTextBox.TabIndex = 22
        '
        'LeftNxLabel
        '
        Me.LeftNxLabel.AutoSize = True
        Me.LeftNxLabel.Location = New System.Drawing.Point(76, 893)
        Me.LeftNxLabel.Name = "ehx"
        Me.LeftNxLabel.Size = New System.Drawing.Size(68, 24)
        Me.LeftNxLabel.TabIndex = 20
        Me.LeftNxLabel.Text = "ehx"
        Me.LeftNxLabel.UseWaitCursor = True
        '
        'LeftNxTextBox
        '
        Me.LeftNxTextBox.Location = New System.Drawing.Point(405, 39)
        Me.LeftNxTextBox.Name = "_Nxright"
        Me.LeftNxTextBox.Size = New System.Drawing.Size(45, 42)
        Me.LeftNxTextBox.TabIndex = 21
        '
        'LeftMonolithicCheckBox
        '
        Me.LeftMonolithicCheckBox.AutoSize = True
        Me.LeftMonolithicCheckBox.Location = New System.Drawing.Point(446, 42)
        Me.LeftMonolithicCheckBox.Name = "CheckBox2"
        Me.LeftMonolithicCheckBox.Size = New System.Drawing.Size(26, 25)
        Me.LeftMonolithicCheckBox.TabIndex = 16
        Me.LeftMonolithicCheckBox.UseVisualStyleBackColor = True
        '
        'LeftMonolithicLabel
        '
        Me.LeftMonolithicLabel.AutoSize = True
        Me.LeftMonolithicLabel.Location = New System.Drawing.Point(21, 42)
        Me.LeftMonolithicLabel.Name = "_Label31"
        Me.LeftMonolithicLabel.Size = New System.Drawing.Size(360, 24)
        Me.LeftMonolithicLabel.TabIndex = 26
        Me.LeftMonolithicLabel.Text = "_Label61"
        Me.LeftMonolithicLabel.UseWaitCursor = True
        '
        'BearingConnectionForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(3294, 2150)
        Me.Controls.Add(Me.MainGroup)
        Me.Controls.Add(Me.ButtonsGroup)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "_"
        Me.ShowIcon = False
        Me.Text = "DETAILEDITOR"
        Me.ButtonsGroup.ResumeLayout(False)
        Me.MainGroup.ResumeLayout(False)
        Me.BearingLineGroup.ResumeLayout(False)
        Me.BearingLineGroup.PerformLayout()
        Me.BearingTabsGroup.ResumeLayout(False)
        Me.BearingTabs.ResumeLayout(False)
        Me.SingleTabPage.ResumeLayout(False)
        Me.SingleBearingGroup.ResumeLayout(False)
        Me.SingleBearingGroup.PerformLayout()
        Me.SingleFieldsGroup.ResumeLayout(False)
        Me.SingleFieldsGroup.PerformLayout()
        Me.DoubleTabPage.ResumeLayout(False)
        Me.RightSideGroup.ResumeLayout(False)
        Me.RightSideGroup.PerformLayout()
        Me.RightBearingGroup.ResumeLayout(False)
        Me.RightBearingGroup.PerformLayout()
        Me.LeftSideGroup.ResumeLayout(False)
        Me.LeftSideGroup.PerformLayout()
        Me.LeftBearingGroup.ResumeLayout(False)
        Me.LeftBearingGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ButtonsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents MainGroup As System.Windows.Forms.GroupBox
    Friend WithEvents BearingTabsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents EditBearingsButton As System.Windows.Forms.Button
    Friend WithEvents BearingTabs As System.Windows.Forms.TabControl
    Friend WithEvents SingleTabPage As System.Windows.Forms.TabPage
    Friend WithEvents SingleBearingGroup As System.Windows.Forms.GroupBox
    Friend WithEvents SyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SxTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NxTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NxLabel As System.Windows.Forms.Label
    Friend WithEvents NyLabel As System.Windows.Forms.Label
    Friend WithEvents BearingLabel As System.Windows.Forms.Label
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents SingleBearingCombo As System.Windows.Forms.ComboBox
    Friend WithEvents SyLabel As System.Windows.Forms.Label
    Friend WithEvents DoubleTabPage As System.Windows.Forms.TabPage
    Friend WithEvents RightSideGroup As System.Windows.Forms.GroupBox
    Friend WithEvents RightSyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RightSxTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RightNyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RightNxTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RightNxLabel As System.Windows.Forms.Label
    Friend WithEvents RightNyLabel As System.Windows.Forms.Label
    Friend WithEvents RightBearingLabel As System.Windows.Forms.Label
    Friend WithEvents RightUnitsLabel As System.Windows.Forms.Label
    Friend WithEvents RightBearingCombo As System.Windows.Forms.ComboBox
    Friend WithEvents RightSyLabel As System.Windows.Forms.Label
    Friend WithEvents LeftSideGroup As System.Windows.Forms.GroupBox
    Friend WithEvents LeftSyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LeftSxTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LeftNyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LeftNxTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LeftNxLabel As System.Windows.Forms.Label
    Friend WithEvents LeftNyLabel As System.Windows.Forms.Label
    Friend WithEvents LeftBearingLabel As System.Windows.Forms.Label
    Friend WithEvents LeftUnitsLabel As System.Windows.Forms.Label
    Friend WithEvents LeftBearingCombo As System.Windows.Forms.ComboBox
    Friend WithEvents LeftSyLabel As System.Windows.Forms.Label
    Friend WithEvents BearingLineGroup As System.Windows.Forms.GroupBox
    Friend WithEvents DoubleBearingRadio As System.Windows.Forms.RadioButton
    Friend WithEvents SingleBearingRadio As System.Windows.Forms.RadioButton
    Friend WithEvents SingleMonolithicCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SingleMonolithicLabel As System.Windows.Forms.Label
    Friend WithEvents RightMonolithicCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents RightMonolithicLabel As System.Windows.Forms.Label
    Friend WithEvents LeftMonolithicCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents LeftMonolithicLabel As System.Windows.Forms.Label
    Friend WithEvents SingleFieldsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents RightBearingGroup As System.Windows.Forms.GroupBox
    Friend WithEvents LeftBearingGroup As System.Windows.Forms.GroupBox
End Class
