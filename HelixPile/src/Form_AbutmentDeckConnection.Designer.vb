<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_AbutmentDeckConnection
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
        Me.MainGroup = New System.Windows.Forms.GroupBox()
        Me.ContentGroup = New System.Windows.Forms.GroupBox()
        Me.DetailTabs = New System.Windows.Forms.TabControl()
        Me.GeneralTab = New System.Windows.Forms.TabPage()
        Me.ConnectionInputGroup = New System.Windows.Forms.GroupBox()
        Me.SelectBearingButton = New System.Windows.Forms.Button()
        Me.SyTextBox = New System.Windows.Forms.TextBox()
        Me.SxTextBox = New System.Windows.Forms.TextBox()
        Me.NyTextBox = New System.Windows.Forms.TextBox()
        Me.NxTextBox = New System.Windows.Forms.TextBox()
        Me.NxLabel = New System.Windows.Forms.Label()
        Me.NyLabel = New System.Windows.Forms.Label()
        Me.BearingSelectLabel = New System.Windows.Forms.Label()
        Me.GapLabel = New System.Windows.Forms.Label()
        Me.BearingComboBox = New System.Windows.Forms.ComboBox()
        Me.ConnectionNoteLabel = New System.Windows.Forms.Label()
        Me.SectionsTab = New System.Windows.Forms.TabPage()
        Me.SectionButtonsGroup = New System.Windows.Forms.GroupBox()
        Me.AddRowButton = New System.Windows.Forms.Button()
        Me.DeleteRowButton = New System.Windows.Forms.Button()
        Me.SectionsGrid = New System.Windows.Forms.DataGridView()
        Me.NameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TypeColumn = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ConnectionColumn = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.GapSettingsGroup = New System.Windows.Forms.GroupBox()
        Me.GapInputGroup = New System.Windows.Forms.GroupBox()
        Me.TransGapTextBox = New System.Windows.Forms.TextBox()
        Me.TransGapLabel = New System.Windows.Forms.Label()
        Me.HasTransGapCheckBox = New System.Windows.Forms.CheckBox()
        Me.LongGapTextBox = New System.Windows.Forms.TextBox()
        Me.LongGapLabel = New System.Windows.Forms.Label()
        Me.HasLongGapCheckBox = New System.Windows.Forms.CheckBox()
        Me.ConnectionTypeGroup = New System.Windows.Forms.GroupBox()
        Me.ConnectionTypeLabel = New System.Windows.Forms.Label()
        Me.ConnectionTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.ButtonPanel = New System.Windows.Forms.GroupBox()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.MainGroup.SuspendLayout()
        Me.ContentGroup.SuspendLayout()
        Me.DetailTabs.SuspendLayout()
        Me.GeneralTab.SuspendLayout()
        Me.ConnectionInputGroup.SuspendLayout()
        Me.SectionsTab.SuspendLayout()
        Me.SectionButtonsGroup.SuspendLayout()
        CType(Me.SectionsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GapSettingsGroup.SuspendLayout()
        Me.GapInputGroup.SuspendLayout()
        Me.ConnectionTypeGroup.SuspendLayout()
        Me.ButtonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainGroup
        '
        Me.MainGroup.Controls.Add(Me.ContentGroup)
        Me.MainGroup.Controls.Add(Me.GapSettingsGroup)
        Me.MainGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainGroup.Location = New System.Drawing.Point(0, 0)
        Me.MainGroup.Name = "MainGroup"
        Me.MainGroup.Size = New System.Drawing.Size(3273, 881)
        Me.MainGroup.TabIndex = 28
        Me.MainGroup.TabStop = False
        '
        'ContentGroup
        '
        Me.ContentGroup.Controls.Add(Me.DetailTabs)
        Me.ContentGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContentGroup.Location = New System.Drawing.Point(437, 27)
        Me.ContentGroup.Name = "ContentGroup"
        Me.ContentGroup.Size = New System.Drawing.Size(2076, 1073)
        Me.ContentGroup.TabIndex = 15
        Me.ContentGroup.TabStop = False
        Me.ContentGroup.Text = "Τιμές σύνδεσης"
        '
        'DetailTabs
        '
        Me.DetailTabs.Controls.Add(Me.GeneralTab)
        Me.DetailTabs.Controls.Add(Me.SectionsTab)
        Me.DetailTabs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetailTabs.Location = New System.Drawing.Point(3, 27)
        Me.DetailTabs.Name = "DetailTabs"
        Me.DetailTabs.SelectedIndex = 0
        Me.DetailTabs.Size = New System.Drawing.Size(2278, 3274)
        Me.DetailTabs.TabIndex = 3
        '
        'GeneralTab
        '
        Me.GeneralTab.BackColor = System.Drawing.SystemColors.Control
        Me.GeneralTab.Controls.Add(Me.ConnectionInputGroup)
        Me.GeneralTab.Location = New System.Drawing.Point(15, 68)
        Me.GeneralTab.Name = "GeneralTab"
        Me.GeneralTab.Padding = New System.Windows.Forms.Padding(3)
        Me.GeneralTab.Size = New System.Drawing.Size(842, 1552)
        Me.GeneralTab.TabIndex = 1
        Me.GeneralTab.Text = "Στοιχεία έδρασης"
        '
        'ConnectionInputGroup
        '
        Me.ConnectionInputGroup.Controls.Add(Me.SelectBearingButton)
        Me.ConnectionInputGroup.Controls.Add(Me.SyTextBox)
        Me.ConnectionInputGroup.Controls.Add(Me.SxTextBox)
        Me.ConnectionInputGroup.Controls.Add(Me.NyTextBox)
        Me.ConnectionInputGroup.Controls.Add(Me.NxTextBox)
        Me.ConnectionInputGroup.Controls.Add(Me.NxLabel)
        Me.ConnectionInputGroup.Controls.Add(Me.NyLabel)
        Me.ConnectionInputGroup.Controls.Add(Me.BearingSelectLabel)
        Me.ConnectionInputGroup.Controls.Add(Me.GapLabel)
        Me.ConnectionInputGroup.Controls.Add(Me.BearingComboBox)
        Me.ConnectionInputGroup.Controls.Add(Me.ConnectionNoteLabel)
        Me.ConnectionInputGroup.Dock = System.Windows.Forms.DockStyle.Left
        Me.ConnectionInputGroup.Location = New System.Drawing.Point(3, 3)
        Me.ConnectionInputGroup.Name = "ConnectionInputGroup"
        Me.ConnectionInputGroup.Size = New System.Drawing.Size(1073, 455)
        Me.ConnectionInputGroup.TabIndex = 27
        Me.ConnectionInputGroup.TabStop = False
        Me.ConnectionInputGroup.Text = "Στοιχεία σύνδεσης"
        '
        'SelectBearingButton
        '
        Me.SelectBearingButton.Location = New System.Drawing.Point(305, 405)
        Me.SelectBearingButton.Name = "SelectBearingButton"
        Me.SelectBearingButton.Size = New System.Drawing.Size(322, 69)
        Me.SelectBearingButton.TabIndex = 2
        Me.SelectBearingButton.Text = "Διαχείριση Εδράνων"
        Me.SelectBearingButton.UseVisualStyleBackColor = True
        '
        'SyTextBox
        '
        Me.SyTextBox.Location = New System.Drawing.Point(893, 811)
        Me.SyTextBox.Name = "SyTextBox"
        Me.SyTextBox.Size = New System.Drawing.Size(45, 42)
        Me.SyTextBox.TabIndex = 24
        '
        'SxTextBox
        '
        Me.SxTextBox.Location = New System.Drawing.Point(893, 423)
        Me.SxTextBox.Name = "SxTextBox"
        Me.SxTextBox.Size = New System.Drawing.Size(45, 42)
        Me.SxTextBox.TabIndex = 23
        '
        'NyTextBox
        '
        Me.NyTextBox.Location = New System.Drawing.Point(893, 61)
        Me.NyTextBox.Name = "NyTextBox"
        Me.NyTextBox.Size = New System.Drawing.Size(45, 42)
        Me.NyTextBox.TabIndex = 22
        '
        'NxTextBox
        '
        Me.NxTextBox.Location = New System.Drawing.Point(893, 424)
        Me.NxTextBox.Name = "NxTextBox"
        Me.NxTextBox.Size = New System.Drawing.Size(45, 42)
        Me.NxTextBox.TabIndex = 21
        '
        'NxLabel
        '
        Me.NxLabel.AutoSize = True
        Me.NxLabel.Location = New System.Drawing.Point(364, 398)
        Me.NxLabel.Name = "NxLabel"
        Me.NxLabel.Size = New System.Drawing.Size(68, 24)
        Me.NxLabel.TabIndex = 20
        Me.NxLabel.Text = "Kx [kN/m]"
        Me.NxLabel.UseWaitCursor = True
        '
        'NyLabel
        '
        Me.NyLabel.AutoSize = True
        Me.NyLabel.Location = New System.Drawing.Point(364, 441)
        Me.NyLabel.Name = "NyLabel"
        Me.NyLabel.Size = New System.Drawing.Size(68, 24)
        Me.NyLabel.TabIndex = 19
        Me.NyLabel.Text = "Ky [kN/m]"
        Me.NyLabel.UseWaitCursor = True
        '
        'BearingSelectLabel
        '
        Me.BearingSelectLabel.AutoSize = True
        Me.BearingSelectLabel.Location = New System.Drawing.Point(72, 261)
        Me.BearingSelectLabel.Name = "BearingSelectLabel"
        Me.BearingSelectLabel.Size = New System.Drawing.Size(448, 24)
        Me.BearingSelectLabel.TabIndex = 15
        Me.BearingSelectLabel.Text = "Τύπος έδρασης (Προσδιορίστε την έδραση σας από την 'Διαχείριση εδράνων')"
        Me.BearingSelectLabel.UseWaitCursor = True
        '
        'GapLabel
        '
        Me.GapLabel.AutoSize = True
        Me.GapLabel.Location = New System.Drawing.Point(364, 352)
        Me.GapLabel.Name = "GapLabel"
        Me.GapLabel.Size = New System.Drawing.Size(69, 24)
        Me.GapLabel.TabIndex = 18
        Me.GapLabel.Text = "Kz [kN/m]"
        Me.GapLabel.UseWaitCursor = True
        '
        'BearingComboBox
        '
        Me.BearingComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.BearingComboBox.FormattingEnabled = True
        Me.BearingComboBox.Location = New System.Drawing.Point(468, 257)
        Me.BearingComboBox.Name = "BearingComboBox"
        Me.BearingComboBox.Size = New System.Drawing.Size(287, 67)
        Me.BearingComboBox.TabIndex = 3
        '
        'ConnectionNoteLabel
        '
        Me.ConnectionNoteLabel.AutoSize = True
        Me.ConnectionNoteLabel.Location = New System.Drawing.Point(364, 900)
        Me.ConnectionNoteLabel.Name = "ConnectionNoteLabel"
        Me.ConnectionNoteLabel.Size = New System.Drawing.Size(69, 24)
        Me.ConnectionNoteLabel.TabIndex = 17
        Me.ConnectionNoteLabel.Text = "Mz [kN/m]"
        Me.ConnectionNoteLabel.UseWaitCursor = True
        '
        'SectionsTab
        '
        Me.SectionsTab.Controls.Add(Me.SectionButtonsGroup)
        Me.SectionsTab.Controls.Add(Me.SectionsGrid)
        Me.SectionsTab.Location = New System.Drawing.Point(15, 68)
        Me.SectionsTab.Name = "SectionsTab"
        Me.SectionsTab.Padding = New System.Windows.Forms.Padding(3)
        Me.SectionsTab.Size = New System.Drawing.Size(842, 1552)
        Me.SectionsTab.TabIndex = 0
        Me.SectionsTab.Text = "Τιμές έδρασης"
        Me.SectionsTab.UseVisualStyleBackColor = True
        '
        'SectionButtonsGroup
        '
        Me.SectionButtonsGroup.BackColor = System.Drawing.SystemColors.Control
        Me.SectionButtonsGroup.Controls.Add(Me.AddRowButton)
        Me.SectionButtonsGroup.Controls.Add(Me.DeleteRowButton)
        Me.SectionButtonsGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.SectionButtonsGroup.Location = New System.Drawing.Point(3, 320)
        Me.SectionButtonsGroup.Name = "SectionButtonsGroup"
        Me.SectionButtonsGroup.Size = New System.Drawing.Size(1572, 298)
        Me.SectionButtonsGroup.TabIndex = 3
        Me.SectionButtonsGroup.TabStop = False
        '
        'AddRowButton
        '
        Me.AddRowButton.Location = New System.Drawing.Point(456, 28)
        Me.AddRowButton.Name = "AddRowButton"
        Me.AddRowButton.Size = New System.Drawing.Size(310, 69)
        Me.AddRowButton.TabIndex = 3
        Me.AddRowButton.Text = "Προσθήκη γραμμής"
        Me.AddRowButton.UseVisualStyleBackColor = True
        '
        'DeleteRowButton
        '
        Me.DeleteRowButton.Location = New System.Drawing.Point(305, 28)
        Me.DeleteRowButton.Name = "DeleteRowButton"
        Me.DeleteRowButton.Size = New System.Drawing.Size(310, 69)
        Me.DeleteRowButton.TabIndex = 2
        Me.DeleteRowButton.Text = "Διαγραφή γραμμής"
        Me.DeleteRowButton.UseVisualStyleBackColor = True
        '
        'SectionsGrid
        '
        Me.SectionsGrid.AllowUserToAddRows = False
        Me.SectionsGrid.AllowUserToDeleteRows = False
        Me.SectionsGrid.AllowUserToResizeColumns = False
        Me.SectionsGrid.AllowUserToResizeRows = False
        Me.SectionsGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.SectionsGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SectionsGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.NameColumn, Me.TypeColumn, Me.ConnectionColumn})
        Me.SectionsGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SectionsGrid.Location = New System.Drawing.Point(3, 3)
        Me.SectionsGrid.Name = "SectionsGrid"
        Me.SectionsGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.EnableResizing
        Me.SectionsGrid.Size = New System.Drawing.Size(1572, 455)
        Me.SectionsGrid.TabIndex = 2
        '
        'NameColumn
        '
        Me.NameColumn.HeaderText = "Όνομα"
        Me.NameColumn.Name = "NameColumn"
        '
        'TypeColumn
        '
        Me.TypeColumn.HeaderText = "Δύναμη"
        Me.TypeColumn.Name = "TypeColumn"
        '
        'ConnectionColumn
        '
        Me.ConnectionColumn.HeaderText = "Επίπεδο"
        Me.ConnectionColumn.Name = "ConnectionColumn"
        '
        'GapSettingsGroup
        '
        Me.GapSettingsGroup.Controls.Add(Me.GapInputGroup)
        Me.GapSettingsGroup.Controls.Add(Me.ConnectionTypeGroup)
        Me.GapSettingsGroup.Dock = System.Windows.Forms.DockStyle.Left
        Me.GapSettingsGroup.Location = New System.Drawing.Point(3, 27)
        Me.GapSettingsGroup.Name = "GapSettingsGroup"
        Me.GapSettingsGroup.Size = New System.Drawing.Size(1377, 1073)
        Me.GapSettingsGroup.TabIndex = 24
        Me.GapSettingsGroup.TabStop = False
        '
        'GapInputGroup
        '
        Me.GapInputGroup.Controls.Add(Me.TransGapTextBox)
        Me.GapInputGroup.Controls.Add(Me.TransGapLabel)
        Me.GapInputGroup.Controls.Add(Me.HasTransGapCheckBox)
        Me.GapInputGroup.Controls.Add(Me.LongGapTextBox)
        Me.GapInputGroup.Controls.Add(Me.LongGapLabel)
        Me.GapInputGroup.Controls.Add(Me.HasLongGapCheckBox)
        Me.GapInputGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.GapInputGroup.Location = New System.Drawing.Point(3, 290)
        Me.GapInputGroup.Name = "GapInputGroup"
        Me.GapInputGroup.Size = New System.Drawing.Size(418, 450)
        Me.GapInputGroup.TabIndex = 27
        Me.GapInputGroup.TabStop = False
        '
        'TransGapTextBox
        '
        Me.TransGapTextBox.Enabled = False
        Me.TransGapTextBox.Location = New System.Drawing.Point(33, 313)
        Me.TransGapTextBox.Name = "TransGapTextBox"
        Me.TransGapTextBox.Size = New System.Drawing.Size(45, 42)
        Me.TransGapTextBox.TabIndex = 28
        '
        'TransGapLabel
        '
        Me.TransGapLabel.AutoSize = True
        Me.TransGapLabel.Location = New System.Drawing.Point(79, 38)
        Me.TransGapLabel.Name = "TransGapLabel"
        Me.TransGapLabel.Size = New System.Drawing.Size(294, 24)
        Me.TransGapLabel.TabIndex = 27
        Me.TransGapLabel.Text = "Διαμήκη επιτρεπτή μετατόπιση u"
        '
        'HasTransGapCheckBox
        '
        Me.HasTransGapCheckBox.AutoSize = True
        Me.HasTransGapCheckBox.Location = New System.Drawing.Point(66, 1088)
        Me.HasTransGapCheckBox.Name = "HasTransGapCheckBox"
        Me.HasTransGapCheckBox.Size = New System.Drawing.Size(586, 28)
        Me.HasTransGapCheckBox.TabIndex = 26
        Me.HasTransGapCheckBox.Text = "Επιτρέπεται εγκάρσια μετακίνηση του καταστρώματος"
        Me.HasTransGapCheckBox.UseVisualStyleBackColor = True
        '
        'LongGapTextBox
        '
        Me.LongGapTextBox.Enabled = False
        Me.LongGapTextBox.Location = New System.Drawing.Point(33, 263)
        Me.LongGapTextBox.Name = "LongGapTextBox"
        Me.LongGapTextBox.Size = New System.Drawing.Size(45, 42)
        Me.LongGapTextBox.TabIndex = 25
        '
        'LongGapLabel
        '
        Me.LongGapLabel.AutoSize = True
        Me.LongGapLabel.Location = New System.Drawing.Point(79, 301)
        Me.LongGapLabel.Name = "LongGapLabel"
        Me.LongGapLabel.Size = New System.Drawing.Size(294, 24)
        Me.LongGapLabel.TabIndex = 16
        Me.LongGapLabel.Text = "Εγκάρσια επιτρεπτή μετατόπιση u"
        '
        'HasLongGapCheckBox
        '
        Me.HasLongGapCheckBox.AutoSize = True
        Me.HasLongGapCheckBox.Location = New System.Drawing.Point(66, 74)
        Me.HasLongGapCheckBox.Name = "HasLongGapCheckBox"
        Me.HasLongGapCheckBox.Size = New System.Drawing.Size(586, 28)
        Me.HasLongGapCheckBox.TabIndex = 15
        Me.HasLongGapCheckBox.Text = "Χρειάζεται να επιβάλλεται μετατόπιση στην φορά του καταστρώματος"
        Me.HasLongGapCheckBox.UseVisualStyleBackColor = True
        '
        'ConnectionTypeGroup
        '
        Me.ConnectionTypeGroup.Controls.Add(Me.ConnectionTypeLabel)
        Me.ConnectionTypeGroup.Controls.Add(Me.ConnectionTypeComboBox)
        Me.ConnectionTypeGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.ConnectionTypeGroup.Location = New System.Drawing.Point(3, 27)
        Me.ConnectionTypeGroup.Name = "ConnectionTypeGroup"
        Me.ConnectionTypeGroup.Size = New System.Drawing.Size(418, 259)
        Me.ConnectionTypeGroup.TabIndex = 26
        Me.ConnectionTypeGroup.TabStop = False
        '
        'ConnectionTypeLabel
        '
        Me.ConnectionTypeLabel.AutoSize = True
        Me.ConnectionTypeLabel.Location = New System.Drawing.Point(79, 27)
        Me.ConnectionTypeLabel.Name = "ConnectionTypeLabel"
        Me.ConnectionTypeLabel.Size = New System.Drawing.Size(448, 24)
        Me.ConnectionTypeLabel.TabIndex = 0
        Me.ConnectionTypeLabel.Text = "Τύπος σύνδεσης καταστρώματος-κατωκατασκευής"
        Me.ConnectionTypeLabel.UseWaitCursor = True
        Me.ConnectionTypeLabel.Visible = False
        '
        'ConnectionTypeComboBox
        '
        Me.ConnectionTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ConnectionTypeComboBox.FormattingEnabled = True
        Me.ConnectionTypeComboBox.Items.AddRange(New Object() {"Αποσυνθεμένα", "Δεμένα δέδονται μόνο κατακόρυφα φορτία"})
        Me.ConnectionTypeComboBox.Location = New System.Drawing.Point(446, 24)
        Me.ConnectionTypeComboBox.Name = "ConnectionTypeComboBox"
        Me.ConnectionTypeComboBox.Size = New System.Drawing.Size(374, 67)
        Me.ConnectionTypeComboBox.TabIndex = 0
        Me.ConnectionTypeComboBox.Visible = False
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.CancelButton)
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 881)
        Me.ButtonPanel.Name = "ButtonPanel"
        Me.ButtonPanel.Size = New System.Drawing.Size(3273, 304)
        Me.ButtonPanel.TabIndex = 27
        Me.ButtonPanel.TabStop = False
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(896, 14)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(379, 69)
        Me.CancelButton.TabIndex = 1
        Me.CancelButton.Text = "Ακύρωση"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(2144, 66)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(379, 69)
        Me.OkButton.TabIndex = 0
        Me.OkButton.Text = "Αποθήκευση"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'Form_AbutmentDeckConnection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(11.0!, 24.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(3273, 2085)
        Me.Controls.Add(Me.MainGroup)
        Me.Controls.Add(Me.ButtonPanel)
        Me.Name = "Form_AbutmentDeckConnection"
        Me.Text = "Σύνδεση καταστρώματος με την έδραση"
        Me.MainGroup.ResumeLayout(False)
        Me.ContentGroup.ResumeLayout(False)
        Me.DetailTabs.ResumeLayout(False)
        Me.GeneralTab.ResumeLayout(False)
        Me.ConnectionInputGroup.ResumeLayout(False)
        Me.ConnectionInputGroup.PerformLayout()
        Me.SectionsTab.ResumeLayout(False)
        Me.SectionButtonsGroup.ResumeLayout(False)
        CType(Me.SectionsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GapSettingsGroup.ResumeLayout(False)
        Me.GapInputGroup.ResumeLayout(False)
        Me.GapInputGroup.PerformLayout()
        Me.ConnectionTypeGroup.ResumeLayout(False)
        Me.ConnectionTypeGroup.PerformLayout()
        Me.ButtonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents MainGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ContentGroup As System.Windows.Forms.GroupBox
    Friend WithEvents DetailTabs As System.Windows.Forms.TabControl
    Friend WithEvents GeneralTab As System.Windows.Forms.TabPage
    Friend WithEvents ConnectionInputGroup As System.Windows.Forms.GroupBox
    Friend WithEvents SelectBearingButton As System.Windows.Forms.Button
    Friend WithEvents SyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SxTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NxTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NxLabel As System.Windows.Forms.Label
    Friend WithEvents NyLabel As System.Windows.Forms.Label
    Friend WithEvents BearingSelectLabel As System.Windows.Forms.Label
    Friend WithEvents GapLabel As System.Windows.Forms.Label
    Friend WithEvents BearingComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ConnectionNoteLabel As System.Windows.Forms.Label
    Friend WithEvents SectionsTab As System.Windows.Forms.TabPage
    Friend WithEvents SectionButtonsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents AddRowButton As System.Windows.Forms.Button
    Friend WithEvents DeleteRowButton As System.Windows.Forms.Button
    Friend WithEvents SectionsGrid As System.Windows.Forms.DataGridView
    Friend WithEvents NameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TypeColumn As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ConnectionColumn As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents GapSettingsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ConnectionTypeGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ConnectionTypeLabel As System.Windows.Forms.Label
    Friend WithEvents ConnectionTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonPanel As System.Windows.Forms.GroupBox
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents GapInputGroup As System.Windows.Forms.GroupBox
    Friend WithEvents TransGapTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TransGapLabel As System.Windows.Forms.Label
    Friend WithEvents HasTransGapCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents LongGapTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LongGapLabel As System.Windows.Forms.Label
    Friend WithEvents HasLongGapCheckBox As System.Windows.Forms.CheckBox
End Class
