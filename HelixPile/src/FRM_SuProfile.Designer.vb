<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_SuProfile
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
        Me.FooterPanel = New Elegant.Ui.Panel()
        Me.OkButton = New Elegant.Ui.Button()
        Me.SeparatorPanel = New Elegant.Ui.Panel()
        Me.CloseButton = New Elegant.Ui.Button()
        Me.ProfileListGroup = New System.Windows.Forms.GroupBox()
        Me.ProfileListPanel = New System.Windows.Forms.Panel()
        Me.ProfileListBox = New System.Windows.Forms.ListBox()
        Me.NewProfileButton = New Elegant.Ui.Button()
        Me.DeleteProfileButton = New Elegant.Ui.Button()
        Me.ImportProfileButton = New Elegant.Ui.Button()
        Me.DetailsGroup = New System.Windows.Forms.GroupBox()
        Me.DetailsPanel = New System.Windows.Forms.Panel()
        Me.PointsGrid = New System.Windows.Forms.DataGridView()
        Me.ElevationColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SuColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OcrColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MovePanel = New System.Windows.Forms.Panel()
        Me.SoilPropertiesPanel = New System.Windows.Forms.Panel()
        Me.NameLabel = New System.Windows.Forms.Label()
        Me.NameTextBox = New System.Windows.Forms.TextBox()
        Me.SoilLabel = New System.Windows.Forms.Label()
        Me.SoilComboBox = New System.Windows.Forms.ComboBox()
        Me.MoveButton = New Elegant.Ui.Button()
        Me.MoveTextBox = New System.Windows.Forms.TextBox()
        Me.MoveLabel = New System.Windows.Forms.Label()
        Me.FooterPanel.SuspendLayout()
        Me.ProfileListGroup.SuspendLayout()
        Me.ProfileListPanel.SuspendLayout()
        Me.DetailsGroup.SuspendLayout()
        Me.DetailsPanel.SuspendLayout()
        CType(Me.PointsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MovePanel.SuspendLayout()
        Me.SoilPropertiesPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'FooterPanel
        '
        Me.FooterPanel.Controls.Add(Me.OkButton)
        Me.FooterPanel.Controls.Add(Me.SeparatorPanel)
        Me.FooterPanel.Controls.Add(Me.CloseButton)
        Me.FooterPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.FooterPanel.Location = New System.Drawing.Point(0, 861)
        Me.FooterPanel.Name = "Panel3"
        Me.FooterPanel.Size = New System.Drawing.Size(862, 77)
        Me.FooterPanel.TabIndex = 260
        Me.FooterPanel.Text = "Panel3"
        '
        'OkButton
        '
        Me.OkButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.OkButton.Id = "149fe0b0-4c12-47f7-bec9-2efe7c13e7af"
        Me.OkButton.Location = New System.Drawing.Point(863, 0)
        Me.OkButton.Name = "BTNOk"
        Me.OkButton.Size = New System.Drawing.Size(379, 77)
        Me.OkButton.TabIndex = 258
        Me.OkButton.Text = "Tamam"
        '
        'SeparatorPanel
        '
        Me.SeparatorPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.SeparatorPanel.Location = New System.Drawing.Point(864, 0)
        Me.SeparatorPanel.Name = "Panel2"
        Me.SeparatorPanel.Size = New System.Drawing.Size(27, 77)
        Me.SeparatorPanel.TabIndex = 260
        Me.SeparatorPanel.Text = "Panel2"
        '
        'CloseButton
        '
        Me.CloseButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.CloseButton.Id = "que0b5do-psq6-5rs0-slq7-366sqr52p145"
        Me.CloseButton.Location = New System.Drawing.Point(865, 0)
        Me.CloseButton.Name = "RBTN_Ok"
        Me.CloseButton.Size = New System.Drawing.Size(379, 77)
        Me.CloseButton.TabIndex = 259
        Me.CloseButton.Text = "İptal"
        '
        'ProfileListGroup
        '
        Me.ProfileListGroup.Controls.Add(Me.ProfileListPanel)
        Me.ProfileListGroup.Controls.Add(Me.NewProfileButton)
        Me.ProfileListGroup.Controls.Add(Me.DeleteProfileButton)
        Me.ProfileListGroup.Controls.Add(Me.ImportProfileButton)
        Me.ProfileListGroup.Dock = System.Windows.Forms.DockStyle.Left
        Me.ProfileListGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(106, Byte), Integer), CType(CType(193, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.ProfileListGroup.Location = New System.Drawing.Point(0, 0)
        Me.ProfileListGroup.Name = "GroupBox5"
        Me.ProfileListGroup.Size = New System.Drawing.Size(424, 861)
        Me.ProfileListGroup.TabIndex = 173
        Me.ProfileListGroup.TabStop = False
        Me.ProfileListGroup.Text = "Zemin Profili Seçenekleri"
        '
        'ProfileListPanel
        '
        Me.ProfileListPanel.Controls.Add(Me.ProfileListBox)
        Me.ProfileListPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProfileListPanel.Location = New System.Drawing.Point(3, 27)
        Me.ProfileListPanel.Name = "Panel13"
        Me.ProfileListPanel.Size = New System.Drawing.Size(287, 372)
        Me.ProfileListPanel.TabIndex = 67
        '
        'ProfileListBox
        '
        Me.ProfileListBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProfileListBox.FormattingEnabled = True
        Me.ProfileListBox.Location = New System.Drawing.Point(0, 0)
        Me.ProfileListBox.Name = "LST"
        Me.ProfileListBox.Size = New System.Drawing.Size(287, 372)
        Me.ProfileListBox.TabIndex = 28
        '
        'NewProfileButton
        '
        Me.NewProfileButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.NewProfileButton.Id = "yes0p5pg5owy5f-v1rz-4uy3-qv65-h20o0581qz30"
        Me.NewProfileButton.Location = New System.Drawing.Point(3, 804)
        Me.NewProfileButton.Name = "RBTN_New1"
        Me.NewProfileButton.Size = New System.Drawing.Size(287, 77)
        Me.NewProfileButton.TabIndex = 66
        Me.NewProfileButton.Text = "Profili Ekle"
        Me.NewProfileButton.WordWrap = True
        '
        'DeleteProfileButton
        '
        Me.DeleteProfileButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DeleteProfileButton.Id = "e0d0yy-v03x-256z-1r4n-y18q17x47577"
        Me.DeleteProfileButton.Location = New System.Drawing.Point(3, 866)
        Me.DeleteProfileButton.Name = "RBTN_Delete1"
        Me.DeleteProfileButton.Size = New System.Drawing.Size(287, 77)
        Me.DeleteProfileButton.TabIndex = 42
        Me.DeleteProfileButton.Text = "Profili Kaldır"
        Me.DeleteProfileButton.WordWrap = True
        '
        'ImportProfileButton
        '
        Me.ImportProfileButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ImportProfileButton.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ImportProfileButton.Id = "0u0sp5dc-00ew-32lo-0p6h-c11u0g407ape"
        Me.ImportProfileButton.Location = New System.Drawing.Point(3, 864)
        Me.ImportProfileButton.Name = "BTN_Import"
        Me.ImportProfileButton.Size = New System.Drawing.Size(287, 258)
        Me.ImportProfileButton.TabIndex = 54
        Me.ImportProfileButton.Text = "Seçili Profili İçeri Aktar           >"
        Me.ImportProfileButton.WordWrap = True
        '
        'DetailsGroup
        '
        Me.DetailsGroup.Controls.Add(Me.DetailsPanel)
        Me.DetailsGroup.Controls.Add(Me.SoilPropertiesPanel)
        Me.DetailsGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetailsGroup.Enabled = False
        Me.DetailsGroup.Location = New System.Drawing.Point(424, 0)
        Me.DetailsGroup.Name = "GR_Su"
        Me.DetailsGroup.Size = New System.Drawing.Size(867, 861)
        Me.DetailsGroup.TabIndex = 261
        Me.DetailsGroup.TabStop = False
        Me.DetailsGroup.Text = "Seçili Zemin Profili"
        '
        'DetailsPanel
        '
        Me.DetailsPanel.Controls.Add(Me.PointsGrid)
        Me.DetailsPanel.Controls.Add(Me.MovePanel)
        Me.DetailsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetailsPanel.Location = New System.Drawing.Point(3, 396)
        Me.DetailsPanel.Name = "Panel17"
        Me.DetailsPanel.Size = New System.Drawing.Size(868, 834)
        Me.DetailsPanel.TabIndex = 262
        '
        'PointsGrid
        '
        Me.PointsGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PointsGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ElevationColumn, Me.SuColumn, Me.OcrColumn})
        Me.PointsGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PointsGrid.Location = New System.Drawing.Point(0, 0)
        Me.PointsGrid.Name = "DGV_Su"
        Me.PointsGrid.Size = New System.Drawing.Size(868, 869)
        Me.PointsGrid.TabIndex = 1
        '
        'ElevationColumn
        '
        Me.ElevationColumn.HeaderText = "Kot [m]"
        Me.ElevationColumn.Name = "dgv_ce"
        Me.ElevationColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'SuColumn
        '
        Me.SuColumn.HeaderText = "Suc [t/m²]"
        Me.SuColumn.Name = "dgv_su"
        Me.SuColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'OcrColumn
        '
        Me.OcrColumn.HeaderText = "ÖKO [-]"
        Me.OcrColumn.Name = "dgv_ocr"
        Me.OcrColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'MovePanel
        '
        Me.MovePanel.Controls.Add(Me.MoveLabel)
        Me.MovePanel.Controls.Add(Me.MoveTextBox)
        Me.MovePanel.Controls.Add(Me.MoveButton)
        Me.MovePanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.MovePanel.Location = New System.Drawing.Point(0, 869)
        Me.MovePanel.Name = "Panel16"
        Me.MovePanel.Size = New System.Drawing.Size(868, 304)
        Me.MovePanel.TabIndex = 0
        '
        'SoilPropertiesPanel
        '
        Me.SoilPropertiesPanel.Controls.Add(Me.NameLabel)
        Me.SoilPropertiesPanel.Controls.Add(Me.NameTextBox)
        Me.SoilPropertiesPanel.Controls.Add(Me.SoilLabel)
        Me.SoilPropertiesPanel.Controls.Add(Me.SoilComboBox)
        Me.SoilPropertiesPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SoilPropertiesPanel.Location = New System.Drawing.Point(3, 27)
        Me.SoilPropertiesPanel.Name = "Panel15"
        Me.SoilPropertiesPanel.Size = New System.Drawing.Size(868, 342)
        Me.SoilPropertiesPanel.TabIndex = 174
        '
        'NameLabel
        '
        Me.NameLabel.Location = New System.Drawing.Point(3, 2)
        Me.NameLabel.Name = "Label6"
        Me.NameLabel.Size = New System.Drawing.Size(30, 67)
        Me.NameLabel.TabIndex = 261
        Me.NameLabel.Text = "Ad"
        Me.NameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'NameTextBox
        '
        Me.NameTextBox.Location = New System.Drawing.Point(311, 3)
        Me.NameTextBox.Name = "TXT_Name"
        Me.NameTextBox.Size = New System.Drawing.Size(337, 42)
        Me.NameTextBox.TabIndex = 173
        '
        'SoilLabel
        '
        Me.SoilLabel.Location = New System.Drawing.Point(68, 76)
        Me.SoilLabel.Name = "Label9"
        Me.SoilLabel.Size = New System.Drawing.Size(371, 67)
        Me.SoilLabel.TabIndex = 1
        Me.SoilLabel.Text = "Zemin Kesiti : "
        Me.SoilLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SoilComboBox
        '
        Me.SoilComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SoilComboBox.FormattingEnabled = True
        Me.SoilComboBox.Location = New System.Drawing.Point(311, 76)
        Me.SoilComboBox.Name = "CBX_SoiLIndx"
        Me.SoilComboBox.Size = New System.Drawing.Size(870, 67)
        Me.SoilComboBox.TabIndex = 0
        '
        'MoveButton
        '
        Me.MoveButton.Id = "98502x36-4535-z26y-t1x0-3yax0912po69"
        Me.MoveButton.Location = New System.Drawing.Point(17, 21)
        Me.MoveButton.Name = "BTN_MOVE"
        Me.MoveButton.Size = New System.Drawing.Size(871, 77)
        Me.MoveButton.TabIndex = 259
        Me.MoveButton.Text = "Profili Taşı"
        '
        'MoveTextBox
        '
        Me.MoveTextBox.Location = New System.Drawing.Point(311, 27)
        Me.MoveTextBox.Name = "TXT_Move"
        Me.MoveTextBox.Size = New System.Drawing.Size(448, 42)
        Me.MoveTextBox.TabIndex = 261
        Me.MoveTextBox.Text = "0"
        '
        'MoveLabel
        '
        Me.MoveLabel.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.MoveLabel.Location = New System.Drawing.Point(34, 27)
        Me.MoveLabel.Name = "Label3"
        Me.MoveLabel.Size = New System.Drawing.Size(73, 66)
        Me.MoveLabel.TabIndex = 174
        Me.MoveLabel.Text = "Z : "
        Me.MoveLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FRM_SuProfile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(193, Byte), Integer), CType(CType(199, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(862, 463)
        Me.Controls.Add(Me.DetailsGroup)
        Me.Controls.Add(Me.ProfileListGroup)
        Me.Controls.Add(Me.FooterPanel)
        Me.Name = "FRM_SuProfile"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Kil Profili Yönetimi"
        Me.FooterPanel.ResumeLayout(False)
        Me.ProfileListGroup.ResumeLayout(False)
        Me.ProfileListPanel.ResumeLayout(False)
        Me.DetailsGroup.ResumeLayout(False)
        Me.DetailsPanel.ResumeLayout(False)
        CType(Me.PointsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MovePanel.ResumeLayout(False)
        Me.MovePanel.PerformLayout()
        Me.SoilPropertiesPanel.ResumeLayout(False)
        Me.SoilPropertiesPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FooterPanel As Elegant.Ui.Panel
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents SeparatorPanel As Elegant.Ui.Panel
    Friend WithEvents CloseButton As Elegant.Ui.Button
    Friend WithEvents ProfileListGroup As GroupBox
    Friend WithEvents ProfileListPanel As Panel
    Friend WithEvents ProfileListBox As ListBox
    Friend WithEvents NewProfileButton As Elegant.Ui.Button
    Friend WithEvents DeleteProfileButton As Elegant.Ui.Button
    Friend WithEvents ImportProfileButton As Elegant.Ui.Button
    Friend WithEvents DetailsGroup As GroupBox
    Friend WithEvents SoilPropertiesPanel As Panel
    Friend WithEvents NameLabel As Label
    Friend WithEvents NameTextBox As TextBox
    Friend WithEvents SoilLabel As Label
    Friend WithEvents SoilComboBox As ComboBox
    Friend WithEvents DetailsPanel As Panel
    Friend WithEvents PointsGrid As DataGridView
    Friend WithEvents ElevationColumn As DataGridViewTextBoxColumn
    Friend WithEvents SuColumn As DataGridViewTextBoxColumn
    Friend WithEvents OcrColumn As DataGridViewTextBoxColumn
    Friend WithEvents MovePanel As Panel
    Friend WithEvents MoveButton As Elegant.Ui.Button
    Friend WithEvents MoveTextBox As TextBox
    Friend WithEvents MoveLabel As Label
End Class
