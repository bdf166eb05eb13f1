<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form_BearingSections
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.SectionGroup = New System.Windows.Forms.GroupBox()
        Me.SectionTypeBox = New System.Windows.Forms.ComboBox()
        Me.SectionTypeLabel = New System.Windows.Forms.Label()
        Me.SectionNameLabel = New System.Windows.Forms.Label()
        Me.SectionNameBox = New System.Windows.Forms.TextBox()
        Me.SectionListGroup = New System.Windows.Forms.GroupBox()
        Me.DeleteSectionButton = New System.Windows.Forms.Button()
        Me.AddSectionButton = New System.Windows.Forms.Button()
        Me.SectionListBox = New System.Windows.Forms.ListBox()
        Me.PropertiesGroup = New System.Windows.Forms.GroupBox()
        Me.SectionPicture = New System.Windows.Forms.PictureBox()
        Me.PropertyTabs = New System.Windows.Forms.TabControl()
        Me.ElasticTab = New System.Windows.Forms.TabPage()
        Me.PrimaryParamsGroup = New System.Windows.Forms.GroupBox()
        Me.PrimaryLabel1 = New System.Windows.Forms.Label()
        Me.ElasticKzBox = New System.Windows.Forms.TextBox()
        Me.PrimaryLabel2 = New System.Windows.Forms.Label()
        Me.ElasticKyBox = New System.Windows.Forms.TextBox()
        Me.PrimaryLabel3 = New System.Windows.Forms.Label()
        Me.ElasticKxBox = New System.Windows.Forms.TextBox()
        Me.SecondaryParamsGroup = New System.Windows.Forms.GroupBox()
        Me.SecondaryLabel1 = New System.Windows.Forms.Label()
        Me.ElasticParam1Box = New System.Windows.Forms.TextBox()
        Me.SecondaryLabel2 = New System.Windows.Forms.Label()
        Me.ElasticLxBox = New System.Windows.Forms.TextBox()
        Me.SecondaryLabel3 = New System.Windows.Forms.Label()
        Me.ElasticHBox = New System.Windows.Forms.TextBox()
        Me.SecondTab = New System.Windows.Forms.TabPage()
        Me.ThirdTab = New System.Windows.Forms.TabPage()
        Me.ButtonsGroup = New System.Windows.Forms.GroupBox()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.ThirdTabLabel1 = New System.Windows.Forms.Label()
        Me.ThirdTabTypeBox1 = New System.Windows.Forms.ComboBox()
        Me.ThirdTabLabel2 = New System.Windows.Forms.Label()
        Me.ThirdTabTypeBox2 = New System.Windows.Forms.ComboBox()
        Me.ThirdTabTextBox1 = New System.Windows.Forms.TextBox()
        Me.ThirdTabLabel3 = New System.Windows.Forms.Label()
        Me.ThirdTabTextBox2 = New System.Windows.Forms.TextBox()
        Me.ThirdTabLabel4 = New System.Windows.Forms.Label()
        Me.ThirdTabTextBox3 = New System.Windows.Forms.TextBox()
        Me.ThirdTabLabel5 = New System.Windows.Forms.Label()
        Me.ThirdTabTextBox4 = New System.Windows.Forms.TextBox()
        Me.ThirdTabLabel6 = New System.Windows.Forms.Label()
        Me.ThirdTabTextBox5 = New System.Windows.Forms.TextBox()
        Me.ThirdTabLabel7 = New System.Windows.Forms.Label()
        Me.ThirdTabTextBox6 = New System.Windows.Forms.TextBox()
        Me.ThirdTabLabel8 = New System.Windows.Forms.Label()
        Me.ThirdTabTextBox7 = New System.Windows.Forms.TextBox()
        Me.ThirdTabLabel9 = New System.Windows.Forms.Label()
        Me.SectionGroup.SuspendLayout()
        Me.SectionListGroup.SuspendLayout()
        Me.PropertiesGroup.SuspendLayout()
        CType(Me.SectionPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PropertyTabs.SuspendLayout()
        Me.ElasticTab.SuspendLayout()
        Me.PrimaryParamsGroup.SuspendLayout()
        Me.SecondaryParamsGroup.SuspendLayout()
        Me.ButtonsGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'SectionGroup
        '
        Me.SectionGroup.Controls.Add(Me.SectionTypeBox)
        Me.SectionGroup.Controls.Add(Me.SectionTypeLabel)
        Me.SectionGroup.Controls.Add(Me.SectionNameLabel)
        Me.SectionGroup.Controls.Add(Me.SectionNameBox)
        Me.SectionGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.SectionGroup.Location = New System.Drawing.Point(36, 0)
        Me.SectionGroup.Name = "SectionGroup"
        Me.SectionGroup.Size = New System.Drawing.Size(3275, 390)
        Me.SectionGroup.TabIndex = 21
        Me.SectionGroup.TabStop = False
        '
        'SectionTypeBox
        '
        Me.SectionTypeBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SectionTypeBox.FormattingEnabled = True
        Me.SectionTypeBox.Items.AddRange(New Object() {"Elastomeric Bearing"})
        Me.SectionTypeBox.Location = New System.Drawing.Point(1587, 69)
        Me.SectionTypeBox.Name = "SectionTypeBox"
        Me.SectionTypeBox.Size = New System.Drawing.Size(287, 67)
        Me.SectionTypeBox.TabIndex = 66
        '
        'SectionTypeLabel
        '
        Me.SectionTypeLabel.AutoSize = True
        Me.SectionTypeLabel.Location = New System.Drawing.Point(827, 72)
        Me.SectionTypeLabel.Name = "SectionTypeLabel"
        Me.SectionTypeLabel.Size = New System.Drawing.Size(285, 24)
        Me.SectionTypeLabel.TabIndex = 14
        Me.SectionTypeLabel.Text = "Bearing Type: "
        Me.SectionTypeLabel.UseWaitCursor = True
        '
        'SectionNameLabel
        '
        Me.SectionNameLabel.AutoSize = True
        Me.SectionNameLabel.Location = New System.Drawing.Point(20, 72)
        Me.SectionNameLabel.Name = "SectionNameLabel"
        Me.SectionNameLabel.Size = New System.Drawing.Size(396, 24)
        Me.SectionNameLabel.TabIndex = 27
        Me.SectionNameLabel.Text = "Machine Component Name: "
        Me.SectionNameLabel.UseWaitCursor = True
        '
        'SectionNameBox
        '
        Me.SectionNameBox.Location = New System.Drawing.Point(786, 69)
        Me.SectionNameBox.Name = "SectionNameBox"
        Me.SectionNameBox.Size = New System.Drawing.Size(299, 42)
        Me.SectionNameBox.TabIndex = 26
        '
        'SectionListGroup
        '
        Me.SectionListGroup.Controls.Add(Me.DeleteSectionButton)
        Me.SectionListGroup.Controls.Add(Me.AddSectionButton)
        Me.SectionListGroup.Controls.Add(Me.SectionListBox)
        Me.SectionListGroup.Dock = System.Windows.Forms.DockStyle.Left
        Me.SectionListGroup.Location = New System.Drawing.Point(0, 0)
        Me.SectionListGroup.Name = "SectionListGroup"
        Me.SectionListGroup.Size = New System.Drawing.Size(36, 2277)
        Me.SectionListGroup.TabIndex = 19
        Me.SectionListGroup.TabStop = False
        Me.SectionListGroup.Text = "cases"
        '
        'DeleteSectionButton
        '
        Me.DeleteSectionButton.Location = New System.Drawing.Point(3, 361)
        Me.DeleteSectionButton.Name = "DeleteSectionButton"
        Me.DeleteSectionButton.Size = New System.Drawing.Size(897, 69)
        Me.DeleteSectionButton.TabIndex = 2
        Me.DeleteSectionButton.Text = "-"
        Me.DeleteSectionButton.UseVisualStyleBackColor = True
        '
        'AddSectionButton
        '
        Me.AddSectionButton.Location = New System.Drawing.Point(3, 2114)
        Me.AddSectionButton.Name = "AddSectionButton"
        Me.AddSectionButton.Size = New System.Drawing.Size(897, 69)
        Me.AddSectionButton.TabIndex = 1
        Me.AddSectionButton.Text = "+"
        Me.AddSectionButton.UseVisualStyleBackColor = True
        '
        'SectionListBox
        '
        Me.SectionListBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.SectionListBox.FormattingEnabled = True
        Me.SectionListBox.Location = New System.Drawing.Point(3, 27)
        Me.SectionListBox.Name = "SectionListBox"
        Me.SectionListBox.Size = New System.Drawing.Size(897, 454)
        Me.SectionListBox.TabIndex = 0
        '
        'PropertiesGroup
        '
        Me.PropertiesGroup.Controls.Add(Me.SectionPicture)
        Me.PropertiesGroup.Controls.Add(Me.PropertyTabs)
        Me.PropertiesGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PropertiesGroup.Location = New System.Drawing.Point(36, 390)
        Me.PropertiesGroup.Name = "PropertiesGroup"
        Me.PropertiesGroup.Size = New System.Drawing.Size(3275, 2090)
        Me.PropertiesGroup.TabIndex = 22
        Me.PropertiesGroup.TabStop = False
        Me.PropertiesGroup.Text = "response"
        '
        'SectionPicture
        '
        Me.SectionPicture.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SectionPicture.Location = New System.Drawing.Point(2633, 27)
        Me.SectionPicture.Name = "SectionPicture"
        Me.SectionPicture.Size = New System.Drawing.Size(877, 1080)
        Me.SectionPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.SectionPicture.TabIndex = 18
        Me.SectionPicture.TabStop = False
        '
        'PropertyTabs
        '
        Me.PropertyTabs.Controls.Add(Me.ElasticTab)
        Me.PropertyTabs.Controls.Add(Me.SecondTab)
        Me.PropertyTabs.Controls.Add(Me.ThirdTab)
        Me.PropertyTabs.Dock = System.Windows.Forms.DockStyle.Left
        Me.PropertyTabs.Location = New System.Drawing.Point(3, 27)
        Me.PropertyTabs.Name = "PropertyTabs"
        Me.PropertyTabs.SelectedIndex = 0
        Me.PropertyTabs.Size = New System.Drawing.Size(868, 1080)
        Me.PropertyTabs.TabIndex = 15
        '
        'ElasticTab
        '
        Me.ElasticTab.BackColor = System.Drawing.SystemColors.Control
        Me.ElasticTab.Controls.Add(Me.PrimaryParamsGroup)
        Me.ElasticTab.Controls.Add(Me.SecondaryParamsGroup)
        Me.ElasticTab.Location = New System.Drawing.Point(15, 68)
        Me.ElasticTab.Name = "ElasticTab"
        Me.ElasticTab.Padding = New System.Windows.Forms.Padding(3)
        Me.ElasticTab.Size = New System.Drawing.Size(2108, 1557)
        Me.ElasticTab.TabIndex = 0
        Me.ElasticTab.Text = "Stiffness"
        '
        'PrimaryParamsGroup
        '
        Me.PrimaryParamsGroup.Controls.Add(Me.PrimaryLabel1)
        Me.PrimaryParamsGroup.Controls.Add(Me.ElasticKzBox)
        Me.PrimaryParamsGroup.Controls.Add(Me.PrimaryLabel2)
        Me.PrimaryParamsGroup.Controls.Add(Me.ElasticKyBox)
        Me.PrimaryParamsGroup.Controls.Add(Me.PrimaryLabel3)
        Me.PrimaryParamsGroup.Controls.Add(Me.ElasticKxBox)
        Me.PrimaryParamsGroup.Dock = System.Windows.Forms.DockStyle.Left
        Me.PrimaryParamsGroup.Location = New System.Drawing.Point(1103, 3)
        Me.PrimaryParamsGroup.Name = "PrimaryParamsGroup"
        Me.PrimaryParamsGroup.Size = New System.Drawing.Size(1361, 1097)
        Me.PrimaryParamsGroup.TabIndex = 72
        Me.PrimaryParamsGroup.TabStop = False
        Me.PrimaryParamsGroup.Text = "local axis rotations"
        '
        'PrimaryLabel1
        '
        Me.PrimaryLabel1.AutoSize = True
        Me.PrimaryLabel1.Location = New System.Drawing.Point(27, 344)
        Me.PrimaryLabel1.Name = "PrimaryLabel1"
        Me.PrimaryLabel1.Size = New System.Drawing.Size(172, 24)
        Me.PrimaryLabel1.TabIndex = 72
        Me.PrimaryLabel1.Text = "Stiffness z [kN/m]:"
        Me.PrimaryLabel1.UseWaitCursor = True
        '
        'ElasticKzBox
        '
        Me.ElasticKzBox.Location = New System.Drawing.Point(830, 364)
        Me.ElasticKzBox.Name = "ElasticKzBox"
        Me.ElasticKzBox.Size = New System.Drawing.Size(295, 42)
        Me.ElasticKzBox.TabIndex = 71
        '
        'PrimaryLabel2
        '
        Me.PrimaryLabel2.AutoSize = True
        Me.PrimaryLabel2.Location = New System.Drawing.Point(27, 298)
        Me.PrimaryLabel2.Name = "PrimaryLabel2"
        Me.PrimaryLabel2.Size = New System.Drawing.Size(172, 24)
        Me.PrimaryLabel2.TabIndex = 70
        Me.PrimaryLabel2.Text = "Stiffness y [kN/m]:"
        Me.PrimaryLabel2.UseWaitCursor = True
        '
        'ElasticKyBox
        '
        Me.ElasticKyBox.Location = New System.Drawing.Point(830, 301)
        Me.ElasticKyBox.Name = "ElasticKyBox"
        Me.ElasticKyBox.Size = New System.Drawing.Size(295, 42)
        Me.ElasticKyBox.TabIndex = 69
        '
        'PrimaryLabel3
        '
        Me.PrimaryLabel3.AutoSize = True
        Me.PrimaryLabel3.Location = New System.Drawing.Point(27, 74)
        Me.PrimaryLabel3.Name = "PrimaryLabel3"
        Me.PrimaryLabel3.Size = New System.Drawing.Size(172, 24)
        Me.PrimaryLabel3.TabIndex = 68
        Me.PrimaryLabel3.Text = "Stiffness x [kN/m]:"
        Me.PrimaryLabel3.UseWaitCursor = True
        '
        'ElasticKxBox
        '
        Me.ElasticKxBox.Location = New System.Drawing.Point(830, 71)
        Me.ElasticKxBox.Name = "ElasticKxBox"
        Me.ElasticKxBox.Size = New System.Drawing.Size(295, 42)
        Me.ElasticKxBox.TabIndex = 67
        '
        'SecondaryParamsGroup
        '
        Me.SecondaryParamsGroup.Controls.Add(Me.SecondaryLabel1)
        Me.SecondaryParamsGroup.Controls.Add(Me.ElasticParam1Box)
        Me.SecondaryParamsGroup.Controls.Add(Me.SecondaryLabel2)
        Me.SecondaryParamsGroup.Controls.Add(Me.ElasticLxBox)
        Me.SecondaryParamsGroup.Controls.Add(Me.SecondaryLabel3)
        Me.SecondaryParamsGroup.Controls.Add(Me.ElasticHBox)
        Me.SecondaryParamsGroup.Dock = System.Windows.Forms.DockStyle.Left
        Me.SecondaryParamsGroup.Location = New System.Drawing.Point(3, 3)
        Me.SecondaryParamsGroup.Name = "SecondaryParamsGroup"
        Me.SecondaryParamsGroup.Size = New System.Drawing.Size(1361, 1097)
        Me.SecondaryParamsGroup.TabIndex = 71
        Me.SecondaryParamsGroup.TabStop = False
        Me.SecondaryParamsGroup.Text = "general system settings"
        '
        'SecondaryLabel1
        '
        Me.SecondaryLabel1.AutoSize = True
        Me.SecondaryLabel1.Location = New System.Drawing.Point(25, 344)
        Me.SecondaryLabel1.Name = "SecondaryLabel1"
        Me.SecondaryLabel1.Size = New System.Drawing.Size(39, 24)
        Me.SecondaryLabel1.TabIndex = 42
        Me.SecondaryLabel1.Text = "LY"
        Me.SecondaryLabel1.UseWaitCursor = True
        '
        'ElasticParam1Box
        '
        Me.ElasticParam1Box.Location = New System.Drawing.Point(359, 364)
        Me.ElasticParam1Box.Name = "ElasticParam1Box"
        Me.ElasticParam1Box.Size = New System.Drawing.Size(295, 42)
        Me.ElasticParam1Box.TabIndex = 66
        '
        'SecondaryLabel2
        '
        Me.SecondaryLabel2.AutoSize = True
        Me.SecondaryLabel2.Location = New System.Drawing.Point(25, 298)
        Me.SecondaryLabel2.Name = "SecondaryLabel2"
        Me.SecondaryLabel2.Size = New System.Drawing.Size(39, 24)
        Me.SecondaryLabel2.TabIndex = 27
        Me.SecondaryLabel2.Text = "Ly"
        Me.SecondaryLabel2.UseWaitCursor = True
        '
        'ElasticLxBox
        '
        Me.ElasticLxBox.Location = New System.Drawing.Point(359, 301)
        Me.ElasticLxBox.Name = "ElasticLxBox"
        Me.ElasticLxBox.Size = New System.Drawing.Size(295, 42)
        Me.ElasticLxBox.TabIndex = 26
        '
        'SecondaryLabel3
        '
        Me.SecondaryLabel3.AutoSize = True
        Me.SecondaryLabel3.Location = New System.Drawing.Point(25, 74)
        Me.SecondaryLabel3.Name = "SecondaryLabel3"
        Me.SecondaryLabel3.Size = New System.Drawing.Size(256, 24)
        Me.SecondaryLabel3.TabIndex = 25
        Me.SecondaryLabel3.Text = "Total Height H [m]:"
        Me.SecondaryLabel3.UseWaitCursor = True
        '
        'ElasticHBox
        '
        Me.ElasticHBox.Location = New System.Drawing.Point(359, 71)
        Me.ElasticHBox.Name = "ElasticHBox"
        Me.ElasticHBox.Size = New System.Drawing.Size(295, 42)
        Me.ElasticHBox.TabIndex = 22
        '
        'SecondTab
        '
        Me.SecondTab.BackColor = System.Drawing.SystemColors.Control
        Me.SecondTab.Location = New System.Drawing.Point(15, 68)
        Me.SecondTab.Name = "SecondTab"
        Me.SecondTab.Padding = New System.Windows.Forms.Padding(3)
        Me.SecondTab.Size = New System.Drawing.Size(2108, 1557)
        Me.SecondTab.TabIndex = 1
        Me.SecondTab.Text = "Stiffness"
        '
        'ThirdTab
        '
        Me.ThirdTab.BackColor = System.Drawing.SystemColors.Control
        Me.ThirdTab.Location = New System.Drawing.Point(15, 68)
        Me.ThirdTab.Name = "ThirdTab"
        Me.ThirdTab.Padding = New System.Windows.Forms.Padding(3)
        Me.ThirdTab.Size = New System.Drawing.Size(2108, 1557)
        Me.ThirdTab.TabIndex = 2
        Me.ThirdTab.Text = "Material"
        '
        'ButtonsGroup
        '
        Me.ButtonsGroup.Controls.Add(Me.OkButton)
        Me.ButtonsGroup.Controls.Add(Me.CancelButton)
        Me.ButtonsGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonsGroup.Location = New System.Drawing.Point(0, 2277)
        Me.ButtonsGroup.Name = "ButtonsGroup"
        Me.ButtonsGroup.Size = New System.Drawing.Size(400, 285)
        Me.ButtonsGroup.TabIndex = 20
        Me.ButtonsGroup.TabStop = False
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(3276, 73)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(468, 79)
        Me.OkButton.TabIndex = 67
        Me.OkButton.Text = "OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(3277, 73)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(468, 79)
        Me.CancelButton.TabIndex = 68
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'ThirdTabLabel1
        '
        Me.ThirdTabLabel1.AutoSize = True
        Me.ThirdTabLabel1.Location = New System.Drawing.Point(14, 363)
        Me.ThirdTabLabel1.Name = "ThirdTabLabel1"
        Me.ThirdTabLabel1.Size = New System.Drawing.Size(363, 24)
        Me.ThirdTabLabel1.TabIndex = 68
        Me.ThirdTabLabel1.UseWaitCursor = True
        '
        'ThirdTabTypeBox1
        '
        Me.ThirdTabTypeBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ThirdTabTypeBox1.FormattingEnabled = True
        Me.ThirdTabTypeBox1.Items.AddRange(New Object() {"Point Bearing"})
        Me.ThirdTabTypeBox1.Location = New System.Drawing.Point(874, 333)
        Me.ThirdTabTypeBox1.Name = "ThirdTabTypeBox1"
        Me.ThirdTabTypeBox1.Size = New System.Drawing.Size(287, 67)
        Me.ThirdTabTypeBox1.TabIndex = 69
        '
        'ThirdTabLabel2
        '
        Me.ThirdTabLabel2.AutoSize = True
        Me.ThirdTabLabel2.Location = New System.Drawing.Point(2, 82)
        Me.ThirdTabLabel2.Name = "ThirdTabLabel2"
        Me.ThirdTabLabel2.Size = New System.Drawing.Size(1089, 24)
        Me.ThirdTabLabel2.TabIndex = 70
        Me.ThirdTabLabel2.UseWaitCursor = True
        '
        'ThirdTabTypeBox2
        '
        Me.ThirdTabTypeBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ThirdTabTypeBox2.FormattingEnabled = True
        Me.ThirdTabTypeBox2.Items.AddRange(New Object() {"Point Bearing"})
        Me.ThirdTabTypeBox2.Location = New System.Drawing.Point(874, 79)
        Me.ThirdTabTypeBox2.Name = "ThirdTabTypeBox2"
        Me.ThirdTabTypeBox2.Size = New System.Drawing.Size(287, 67)
        Me.ThirdTabTypeBox2.TabIndex = 71
        '
        'ThirdTabTextBox1
        '
        Me.ThirdTabTextBox1.Location = New System.Drawing.Point(359, 71)
        Me.ThirdTabTextBox1.Name = "ThirdTabTextBox1"
        Me.ThirdTabTextBox1.Size = New System.Drawing.Size(295, 42)
        Me.ThirdTabTextBox1.TabIndex = 22
        '
        'ThirdTabLabel3
        '
        Me.ThirdTabLabel3.AutoSize = True
        Me.ThirdTabLabel3.Location = New System.Drawing.Point(25, 74)
        Me.ThirdTabLabel3.Name = "ThirdTabLabel3"
        Me.ThirdTabLabel3.Size = New System.Drawing.Size(256, 24)
        Me.ThirdTabLabel3.TabIndex = 25
        Me.ThirdTabLabel3.UseWaitCursor = True
        '
        'ThirdTabTextBox2
        '
        Me.ThirdTabTextBox2.Location = New System.Drawing.Point(359, 350)
        Me.ThirdTabTextBox2.Name = "ThirdTabTextBox2"
        Me.ThirdTabTextBox2.Size = New System.Drawing.Size(295, 42)
        Me.ThirdTabTextBox2.TabIndex = 26
        '
        'ThirdTabLabel4
        '
        Me.ThirdTabLabel4.AutoSize = True
        Me.ThirdTabLabel4.Location = New System.Drawing.Point(25, 305)
        Me.ThirdTabLabel4.Name = "ThirdTabLabel4"
        Me.ThirdTabLabel4.Size = New System.Drawing.Size(172, 24)
        Me.ThirdTabLabel4.TabIndex = 27
        Me.ThirdTabLabel4.UseWaitCursor = True
        '
        'ThirdTabTextBox3
        '
        Me.ThirdTabTextBox3.Location = New System.Drawing.Point(359, 301)
        Me.ThirdTabTextBox3.Name = "ThirdTabTextBox3"
        Me.ThirdTabTextBox3.Size = New System.Drawing.Size(295, 42)
        Me.ThirdTabTextBox3.TabIndex = 28
        '
        'ThirdTabLabel5
        '
        Me.ThirdTabLabel5.AutoSize = True
        Me.ThirdTabLabel5.Location = New System.Drawing.Point(25, 298)
        Me.ThirdTabLabel5.Name = "ThirdTabLabel5"
        Me.ThirdTabLabel5.Size = New System.Drawing.Size(37, 24)
        Me.ThirdTabLabel5.TabIndex = 14
        Me.ThirdTabLabel5.UseWaitCursor = True
        '
        'ThirdTabTextBox4
        '
        Me.ThirdTabTextBox4.Location = New System.Drawing.Point(359, 71)
        Me.ThirdTabTextBox4.Name = "ThirdTabTextBox4"
        Me.ThirdTabTextBox4.Size = New System.Drawing.Size(295, 42)
        Me.ThirdTabTextBox4.TabIndex = 22
        '
        'ThirdTabLabel6
        '
        Me.ThirdTabLabel6.AutoSize = True
        Me.ThirdTabLabel6.Location = New System.Drawing.Point(25, 74)
        Me.ThirdTabLabel6.Name = "ThirdTabLabel6"
        Me.ThirdTabLabel6.Size = New System.Drawing.Size(261, 24)
        Me.ThirdTabLabel6.TabIndex = 25
        Me.ThirdTabLabel6.UseWaitCursor = True
        '
        'ThirdTabTextBox5
        '
        Me.ThirdTabTextBox5.Location = New System.Drawing.Point(359, 263)
        Me.ThirdTabTextBox5.Name = "ThirdTabTextBox5"
        Me.ThirdTabTextBox5.Size = New System.Drawing.Size(295, 42)
        Me.ThirdTabTextBox5.TabIndex = 74
        '
        'ThirdTabLabel7
        '
        Me.ThirdTabLabel7.AutoSize = True
        Me.ThirdTabLabel7.Location = New System.Drawing.Point(25, 301)
        Me.ThirdTabLabel7.Name = "ThirdTabLabel7"
        Me.ThirdTabLabel7.Size = New System.Drawing.Size(296, 24)
        Me.ThirdTabLabel7.TabIndex = 75
        Me.ThirdTabLabel7.UseWaitCursor = True
        '
        'ThirdTabTextBox6
        '
        Me.ThirdTabTextBox6.Location = New System.Drawing.Point(359, 35)
        Me.ThirdTabTextBox6.Name = "ThirdTabTextBox6"
        Me.ThirdTabTextBox6.Size = New System.Drawing.Size(295, 42)
        Me.ThirdTabTextBox6.TabIndex = 76
        '
        'ThirdTabLabel8
        '
        Me.ThirdTabLabel8.AutoSize = True
        Me.ThirdTabLabel8.Location = New System.Drawing.Point(25, 36)
        Me.ThirdTabLabel8.Name = "ThirdTabLabel8"
        Me.ThirdTabLabel8.Size = New System.Drawing.Size(82, 24)
        Me.ThirdTabLabel8.TabIndex = 43
        Me.ThirdTabLabel8.UseWaitCursor = True
        '
        'ThirdTabTextBox7
        '
        Me.ThirdTabTextBox7.Location = New System.Drawing.Point(359, 32)
        Me.ThirdTabTextBox7.Name = "ThirdTabTextBox7"
        Me.ThirdTabTextBox7.Size = New System.Drawing.Size(295, 42)
        Me.ThirdTabTextBox7.TabIndex = 77
        '
        'ThirdTabLabel9
        '
        Me.ThirdTabLabel9.AutoSize = True
        Me.ThirdTabLabel9.Location = New System.Drawing.Point(25, 322)
        Me.ThirdTabLabel9.Name = "ThirdTabLabel9"
        Me.ThirdTabLabel9.Size = New System.Drawing.Size(390, 24)
        Me.ThirdTabLabel9.TabIndex = 78
        Me.ThirdTabLabel9.UseWaitCursor = True
        '
        'Form_BearingSections
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(400, 3145)
        Me.Controls.Add(Me.PropertiesGroup)
        Me.Controls.Add(Me.SectionGroup)
        Me.Controls.Add(Me.SectionListGroup)
        Me.Controls.Add(Me.ButtonsGroup)
        Me.Name = "Form_BearingSections"
        Me.Text = "Form_BearingSections"
        Me.SectionGroup.ResumeLayout(False)
        Me.SectionGroup.PerformLayout()
        Me.SectionListGroup.ResumeLayout(False)
        Me.PropertiesGroup.ResumeLayout(False)
        CType(Me.SectionPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PropertyTabs.ResumeLayout(False)
        Me.ElasticTab.ResumeLayout(False)
        Me.PrimaryParamsGroup.ResumeLayout(False)
        Me.PrimaryParamsGroup.PerformLayout()
        Me.SecondaryParamsGroup.ResumeLayout(False)
        Me.SecondaryParamsGroup.PerformLayout()
        Me.ButtonsGroup.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SectionGroup As GroupBox
    Friend WithEvents SectionTypeBox As ComboBox
    Friend WithEvents SectionTypeLabel As Label
    Friend WithEvents SectionNameLabel As Label
    Friend WithEvents SectionNameBox As TextBox
    Friend WithEvents SectionListGroup As GroupBox
    Friend WithEvents DeleteSectionButton As Button
    Friend WithEvents AddSectionButton As Button
    Friend WithEvents SectionListBox As ListBox
    Friend WithEvents PropertiesGroup As GroupBox
    Friend WithEvents SectionPicture As PictureBox
    Friend WithEvents ButtonsGroup As GroupBox
    Friend WithEvents OkButton As Button
    Friend Shadows WithEvents CancelButton As Button
    Friend WithEvents PropertyTabs As TabControl
    Friend WithEvents ElasticTab As TabPage
    Friend WithEvents PrimaryParamsGroup As GroupBox
    Friend WithEvents PrimaryLabel1 As Label
    Friend WithEvents ElasticKzBox As TextBox
    Friend WithEvents PrimaryLabel2 As Label
    Friend WithEvents ElasticKyBox As TextBox
    Friend WithEvents PrimaryLabel3 As Label
    Friend WithEvents ElasticKxBox As TextBox
    Friend WithEvents SecondaryParamsGroup As GroupBox
    Friend WithEvents SecondaryLabel1 As Label
    Friend WithEvents ElasticParam1Box As TextBox
    Friend WithEvents SecondaryLabel2 As Label
    Friend WithEvents ElasticLxBox As TextBox
    Friend WithEvents SecondaryLabel3 As Label
    Friend WithEvents ElasticHBox As TextBox
    Friend WithEvents SecondTab As TabPage
    Friend WithEvents ThirdTab As TabPage
    Friend WithEvents ThirdTabLabel1 As Label
    Friend WithEvents ThirdTabTypeBox1 As ComboBox
    Friend WithEvents ThirdTabLabel2 As Label
    Friend WithEvents ThirdTabTypeBox2 As ComboBox
    Friend WithEvents ThirdTabTextBox1 As TextBox
    Friend WithEvents ThirdTabLabel3 As Label
    Friend WithEvents ThirdTabTextBox2 As TextBox
    Friend WithEvents ThirdTabLabel4 As Label
    Friend WithEvents ThirdTabTextBox3 As TextBox
    Friend WithEvents ThirdTabLabel5 As Label
    Friend WithEvents ThirdTabTextBox4 As TextBox
    Friend WithEvents ThirdTabLabel6 As Label
    Friend WithEvents ThirdTabTextBox5 As TextBox
    Friend WithEvents ThirdTabLabel7 As Label
    Friend WithEvents ThirdTabTextBox6 As TextBox
    Friend WithEvents ThirdTabLabel8 As Label
    Friend WithEvents ThirdTabTextBox7 As TextBox
    Friend WithEvents ThirdTabLabel9 As Label
End Class
