<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_StoneColumnSections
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
        Me.ColumnListGroup = New System.Windows.Forms.GroupBox()
        Me.ColumnList = New System.Windows.Forms.ListBox()
        Me.BTNNew = New Elegant.Ui.Button()
        Me.BTNDelete = New Elegant.Ui.Button()
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.BTNOk = New Elegant.Ui.Button()
        Me.SpacerPanel = New System.Windows.Forms.Panel()
        Me.BTNCancel = New Elegant.Ui.Button()
        Me.DepthTextBox = New System.Windows.Forms.TextBox()
        Me.DepthLabel = New System.Windows.Forms.Label()
        Me.ProjectNameLabel = New System.Windows.Forms.Label()
        Me.DetailsGroup = New System.Windows.Forms.GroupBox()
        Me.JPanel = New System.Windows.Forms.Panel()
        Me.JTextBox = New System.Windows.Forms.TextBox()
        Me.JLabel = New System.Windows.Forms.Label()
        Me.JInfoLabel = New System.Windows.Forms.Label()
        Me.JModeLabel = New System.Windows.Forms.Label()
        Me.JModeComboBox = New System.Windows.Forms.ComboBox()
        Me.BTN_EDIT = New Elegant.Ui.Button()
        Me.GeosyntheticLabel = New System.Windows.Forms.Label()
        Me.GeosyntheticComboBox = New System.Windows.Forms.ComboBox()
        Me.SoilLabel = New System.Windows.Forms.Label()
        Me.SoilComboBox = New System.Windows.Forms.ComboBox()
        Me.NameLabel = New System.Windows.Forms.Label()
        Me.NameTextBox = New System.Windows.Forms.TextBox()
        Me.InputErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.StrengthLabel = New System.Windows.Forms.Label()
        Me.StrengthModeComboBox = New System.Windows.Forms.ComboBox()
        Me.ColumnListGroup.SuspendLayout()
        Me.ButtonPanel.SuspendLayout()
        Me.DetailsGroup.SuspendLayout()
        Me.JPanel.SuspendLayout()
        CType(Me.InputErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ColumnListGroup
        '
        Me.ColumnListGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(71, Byte), Integer), CType(CType(71, Byte), Integer), CType(CType(71, Byte), Integer))
        Me.ColumnListGroup.Controls.Add(Me.ColumnList)
        Me.ColumnListGroup.Controls.Add(Me.BTNNew)
        Me.ColumnListGroup.Controls.Add(Me.BTNDelete)
        Me.ColumnListGroup.Dock = System.Windows.Forms.DockStyle.Left
        Me.ColumnListGroup.Location = New System.Drawing.Point(0, 0)
        Me.ColumnListGroup.Margin = New System.Windows.Forms.Padding(17)
        Me.ColumnListGroup.Name = "ColumnListGroup"
        Me.ColumnListGroup.Padding = New System.Windows.Forms.Padding(17)
        Me.ColumnListGroup.Size = New System.Drawing.Size(1096, 1097)
        Me.ColumnListGroup.TabIndex = 458
        Me.ColumnListGroup.TabStop = False
        Me.ColumnListGroup.Text = "Soil Profile"
        '
        'ColumnList
        '
        Me.ColumnList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ColumnList.Location = New System.Drawing.Point(17, 66)
        Me.ColumnList.Margin = New System.Windows.Forms.Padding(17)
        Me.ColumnList.Name = "ColumnList"
        Me.ColumnList.Size = New System.Drawing.Size(1083, 62)
        Me.ColumnList.TabIndex = 5
        '
        'BTNNew
        '
        Me.BTNNew.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BTNNew.Id = "BTNNew"
        Me.BTNNew.Location = New System.Drawing.Point(17, 326)
        Me.BTNNew.Name = "BTNNew"
        Me.BTNNew.Size = New System.Drawing.Size(1083, 79)
        Me.BTNNew.TabIndex = 17
        Me.BTNNew.Text = "Create New Material"
        Me.BTNNew.WordWrap = True
        '
        'BTNDelete
        '
        Me.BTNDelete.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BTNDelete.Id = "BTNDelete"
        Me.BTNDelete.Location = New System.Drawing.Point(17, 467)
        Me.BTNDelete.Name = "BTNDelete"
        Me.BTNDelete.Size = New System.Drawing.Size(1083, 257)
        Me.BTNDelete.TabIndex = 18
        Me.BTNDelete.Text = "Delete Selected Material"
        Me.BTNDelete.WordWrap = True
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.BTNOk)
        Me.ButtonPanel.Controls.Add(Me.SpacerPanel)
        Me.ButtonPanel.Controls.Add(Me.BTNCancel)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 1097)
        Me.ButtonPanel.Name = "ButtonPanel"
        Me.ButtonPanel.Size = New System.Drawing.Size(355, 79)
        Me.ButtonPanel.TabIndex = 344
        '
        'BTNOk
        '
        Me.BTNOk.Dock = System.Windows.Forms.DockStyle.Right
        Me.BTNOk.Id = "BTNOk"
        Me.BTNOk.Location = New System.Drawing.Point(868, 0)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(379, 79)
        Me.BTNOk.TabIndex = 332
        Me.BTNOk.Text = "Ok"
        '
        'SpacerPanel
        '
        Me.SpacerPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.SpacerPanel.Location = New System.Drawing.Point(789, 0)
        Me.SpacerPanel.Name = "SpacerPanel"
        Me.SpacerPanel.Size = New System.Drawing.Size(66, 79)
        Me.SpacerPanel.TabIndex = 333
        '
        'BTNCancel
        '
        Me.BTNCancel.Dock = System.Windows.Forms.DockStyle.Right
        Me.BTNCancel.Id = "BTNCancel"
        Me.BTNCancel.Location = New System.Drawing.Point(800, 0)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(379, 79)
        Me.BTNCancel.TabIndex = 312
        Me.BTNCancel.Text = "CANCEL"
        '
        'DepthTextBox
        '
        Me.DepthTextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(169, Byte), Integer))
        Me.DepthTextBox.Location = New System.Drawing.Point(287, 172)
        Me.DepthTextBox.Name = "DepthTextBox"
        Me.DepthTextBox.Size = New System.Drawing.Size(37, 42)
        Me.DepthTextBox.TabIndex = 392
        Me.DepthTextBox.Text = "25"
        '
        'DepthLabel
        '
        Me.DepthLabel.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DepthLabel.Location = New System.Drawing.Point(82, 258)
        Me.DepthLabel.Name = "DepthLabel"
        Me.DepthLabel.Size = New System.Drawing.Size(405, 27)
        Me.DepthLabel.TabIndex = 358
        Me.DepthLabel.Text = "Column Diameter D"
        Me.DepthLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ProjectNameLabel
        '
        Me.ProjectNameLabel.Location = New System.Drawing.Point(299, 259)
        Me.ProjectNameLabel.Name = "ProjectNameLabel"
        Me.ProjectNameLabel.Size = New System.Drawing.Size(70, 27)
        Me.ProjectNameLabel.TabIndex = 311
        Me.ProjectNameLabel.Text = "JONES"
        '
        'DetailsGroup
        '
        Me.DetailsGroup.Controls.Add(Me.StrengthLabel)
        Me.DetailsGroup.Controls.Add(Me.StrengthModeComboBox)
        Me.DetailsGroup.Controls.Add(Me.JPanel)
        Me.DetailsGroup.Controls.Add(Me.JModeLabel)
        Me.DetailsGroup.Controls.Add(Me.JModeComboBox)
        Me.DetailsGroup.Controls.Add(Me.BTN_EDIT)
        Me.DetailsGroup.Controls.Add(Me.GeosyntheticLabel)
        Me.DetailsGroup.Controls.Add(Me.GeosyntheticComboBox)
        Me.DetailsGroup.Controls.Add(Me.SoilLabel)
        Me.DetailsGroup.Controls.Add(Me.SoilComboBox)
        Me.DetailsGroup.Controls.Add(Me.DepthTextBox)
        Me.DetailsGroup.Controls.Add(Me.DepthLabel)
        Me.DetailsGroup.Controls.Add(Me.NameLabel)
        Me.DetailsGroup.Controls.Add(Me.ProjectNameLabel)
        Me.DetailsGroup.Controls.Add(Me.NameTextBox)
        Me.DetailsGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetailsGroup.Enabled = False
        Me.DetailsGroup.Location = New System.Drawing.Point(1096, 0)
        Me.DetailsGroup.Name = "DetailsGroup"
        Me.DetailsGroup.Size = New System.Drawing.Size(810, 1097)
        Me.DetailsGroup.TabIndex = 410
        Me.DetailsGroup.TabStop = False
        Me.DetailsGroup.Text = "Sections Details"
        '
        'JPanel
        '
        Me.JPanel.Controls.Add(Me.JTextBox)
        Me.JPanel.Controls.Add(Me.JLabel)
        Me.JPanel.Controls.Add(Me.JInfoLabel)
        Me.JPanel.Location = New System.Drawing.Point(22, 1098)
        Me.JPanel.Name = "JPanel"
        Me.JPanel.Size = New System.Drawing.Size(788, 72)
        Me.JPanel.TabIndex = 302
        '
        'JTextBox
        '
        Me.JTextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(169, Byte), Integer))
        Me.JTextBox.Location = New System.Drawing.Point(1099, 3)
        Me.JTextBox.Name = "JTextBox"
        Me.JTextBox.Size = New System.Drawing.Size(321, 42)
        Me.JTextBox.TabIndex = 378
        Me.JTextBox.Text = "25"
        '
        'JLabel
        '
        Me.JLabel.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.JLabel.Location = New System.Drawing.Point(73, 4)
        Me.JLabel.Name = "JLabel"
        Me.JLabel.Size = New System.Drawing.Size(405, 27)
        Me.JLabel.TabIndex = 1100
        Me.JLabel.Text = "Jones Factor in Jones Ratio"
        Me.JLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JInfoLabel
        '
        Me.JInfoLabel.Location = New System.Drawing.Point(373, 5)
        Me.JInfoLabel.Name = "JInfoLabel"
        Me.JInfoLabel.Size = New System.Drawing.Size(70, 27)
        Me.JInfoLabel.TabIndex = 44
        Me.JInfoLabel.Text = "JONES"
        '
        'JModeLabel
        '
        Me.JModeLabel.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.JModeLabel.Location = New System.Drawing.Point(3, 1101)
        Me.JModeLabel.Name = "JModeLabel"
        Me.JModeLabel.Size = New System.Drawing.Size(36, 27)
        Me.JModeLabel.TabIndex = 61
        Me.JModeLabel.Text = "Jm"
        Me.JModeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JModeComboBox
        '
        Me.JModeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JModeComboBox.FormattingEnabled = True
        Me.JModeComboBox.Items.AddRange(New Object() {"JONES", "GENERAL"})
        Me.JModeComboBox.Location = New System.Drawing.Point(1102, 427)
        Me.JModeComboBox.Name = "JModeComboBox"
        Me.JModeComboBox.Size = New System.Drawing.Size(1103, 67)
        Me.JModeComboBox.TabIndex = 63
        '
        'BTN_EDIT
        '
        Me.BTN_EDIT.Id = "BTN_EDIT"
        Me.BTN_EDIT.Location = New System.Drawing.Point(1104, 289)
        Me.BTN_EDIT.Name = "BTN_EDIT"
        Me.BTN_EDIT.Size = New System.Drawing.Size(379, 67)
        Me.BTN_EDIT.TabIndex = 1068
        Me.BTN_EDIT.Text = "Details"
        '
        'GeosyntheticLabel
        '
        Me.GeosyntheticLabel.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GeosyntheticLabel.Location = New System.Drawing.Point(68, 871)
        Me.GeosyntheticLabel.Name = "GeosyntheticLabel"
        Me.GeosyntheticLabel.Size = New System.Drawing.Size(1089, 76)
        Me.GeosyntheticLabel.TabIndex = 894
        Me.GeosyntheticLabel.Text = "GEOTEXTILE"
        Me.GeosyntheticLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GeosyntheticComboBox
        '
        Me.GeosyntheticComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GeosyntheticComboBox.FormattingEnabled = True
        Me.GeosyntheticComboBox.Location = New System.Drawing.Point(287, 289)
        Me.GeosyntheticComboBox.Name = "GeosyntheticComboBox"
        Me.GeosyntheticComboBox.Size = New System.Drawing.Size(1103, 67)
        Me.GeosyntheticComboBox.TabIndex = 44
        '
        'SoilLabel
        '
        Me.SoilLabel.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SoilLabel.Location = New System.Drawing.Point(82, 376)
        Me.SoilLabel.Name = "SoilLabel"
        Me.SoilLabel.Size = New System.Drawing.Size(405, 27)
        Me.SoilLabel.TabIndex = 378
        Me.SoilLabel.Text = "SOIL MATERIAL"
        Me.SoilLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SoilComboBox
        '
        Me.SoilComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SoilComboBox.FormattingEnabled = True
        Me.SoilComboBox.Location = New System.Drawing.Point(1102, 285)
        Me.SoilComboBox.Name = "SoilComboBox"
        Me.SoilComboBox.Size = New System.Drawing.Size(1103, 67)
        Me.SoilComboBox.TabIndex = 1100
        '
        'NameLabel
        '
        Me.NameLabel.Location = New System.Drawing.Point(19, 14)
        Me.NameLabel.Name = "NameLabel"
        Me.NameLabel.Size = New System.Drawing.Size(908, 27)
        Me.NameLabel.TabIndex = 21
        Me.NameLabel.Text = "Section Name"
        Me.NameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'NameTextBox
        '
        Me.NameTextBox.Location = New System.Drawing.Point(287, 27)
        Me.NameTextBox.Name = "NameTextBox"
        Me.NameTextBox.Size = New System.Drawing.Size(456, 42)
        Me.NameTextBox.TabIndex = 20
        '
        'InputErrorProvider
        '
        Me.InputErrorProvider.ContainerControl = Me
        '
        'StrengthLabel
        '
        Me.StrengthLabel.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StrengthLabel.Location = New System.Drawing.Point(68, 30)
        Me.StrengthLabel.Name = "StrengthLabel"
        Me.StrengthLabel.Size = New System.Drawing.Size(1089, 76)
        Me.StrengthLabel.TabIndex = 447
        Me.StrengthLabel.Text = "Product Name"
        Me.StrengthLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'StrengthModeComboBox
        '
        Me.StrengthModeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.StrengthModeComboBox.FormattingEnabled = True
        Me.StrengthModeComboBox.Items.AddRange(New Object() {"GEOSYNTHETIC STRENGTH", "c-ø", "", ""})
        Me.StrengthModeComboBox.Location = New System.Drawing.Point(287, 428)
        Me.StrengthModeComboBox.Name = "StrengthModeComboBox"
        Me.StrengthModeComboBox.Size = New System.Drawing.Size(1103, 67)
        Me.StrengthModeComboBox.TabIndex = 1105
        '
        'FRM_StoneColumnSections
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(207, Byte), Integer), CType(CType(71, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(355, 353)
        Me.Controls.Add(Me.DetailsGroup)
        Me.Controls.Add(Me.ColumnListGroup)
        Me.Controls.Add(Me.ButtonPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_StoneColumnSections"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Edit Soil Properties Section Library"
        Me.ColumnListGroup.ResumeLayout(False)
        Me.ButtonPanel.ResumeLayout(False)
        Me.DetailsGroup.ResumeLayout(False)
        Me.DetailsGroup.PerformLayout()
        Me.JPanel.ResumeLayout(False)
        Me.JPanel.PerformLayout()
        CType(Me.InputErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ColumnListGroup As GroupBox
    Friend WithEvents ColumnList As ListBox
    Private WithEvents BTNNew As Elegant.Ui.Button
    Private WithEvents BTNDelete As Elegant.Ui.Button
    Friend WithEvents ButtonPanel As Panel
    Private WithEvents BTNOk As Elegant.Ui.Button
    Friend WithEvents SpacerPanel As Panel
    Private WithEvents BTNCancel As Elegant.Ui.Button
    Friend WithEvents DepthTextBox As TextBox
    Friend WithEvents DepthLabel As Label
    Friend WithEvents ProjectNameLabel As Label
    Friend WithEvents DetailsGroup As GroupBox
    Friend WithEvents NameLabel As Label
    Friend WithEvents NameTextBox As TextBox
    Private WithEvents BTN_EDIT As Elegant.Ui.Button
    Friend WithEvents GeosyntheticLabel As Label
    Friend WithEvents GeosyntheticComboBox As ComboBox
    Friend WithEvents SoilLabel As Label
    Friend WithEvents SoilComboBox As ComboBox
    Friend WithEvents JPanel As Panel
    Friend WithEvents JTextBox As TextBox
    Friend WithEvents JLabel As Label
    Friend WithEvents JInfoLabel As Label
    Friend WithEvents JModeLabel As Label
    Friend WithEvents JModeComboBox As ComboBox
    Friend WithEvents InputErrorProvider As ErrorProvider
    Friend WithEvents StrengthLabel As Label
    Friend WithEvents StrengthModeComboBox As ComboBox
End Class
