<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PierEditorForm
    Inherits System.Windows.Forms.Form

    'Forme remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ButtonPanel = New System.Windows.Forms.GroupBox
        Me.CancelButton = New Elegant.Ui.Button
        Me.OkButton = New Elegant.Ui.Button
        Me.DetailsPanel = New System.Windows.Forms.GroupBox
        Me.SectionNamePanel = New System.Windows.Forms.GroupBox
        Me.SectionNameLabel = New System.Windows.Forms.Label
        Me.SectionNameBox = New System.Windows.Forms.TextBox
        Me.HeightLabel = New System.Windows.Forms.Label
        Me.DeckOffsetBox = New System.Windows.Forms.TextBox
        Me.AlignWithDeckCheck = New System.Windows.Forms.CheckBox
        Me.DeckOffsetLabel = New System.Windows.Forms.Label
        Me.CapBeamPanel = New System.Windows.Forms.GroupBox
        Me.EditCapBeamButton = New Elegant.Ui.Button
        Me.CapBeamLabel = New System.Windows.Forms.Label
        Me.HasCapBeamCheck = New System.Windows.Forms.CheckBox
        Me.CommonFoundationPanel = New System.Windows.Forms.GroupBox
        Me.FoundationHeaderLabel = New System.Windows.Forms.Label
        Me.FixedFoundationCheck = New System.Windows.Forms.CheckBox
        Me.EditCommonFoundationButton = New Elegant.Ui.Button
        Me.FoundationLabel = New System.Windows.Forms.Label
        Me.FoundationCombo = New System.Windows.Forms.ComboBox
        Me.CommonFoundationLabel = New System.Windows.Forms.Label
        Me.CommonFoundationCheck = New System.Windows.Forms.CheckBox
        Me.PierConnectionPanel = New System.Windows.Forms.GroupBox
        Me.PierConnectionLabel = New System.Windows.Forms.Label
        Me.EditPierDeckConnButton = New Elegant.Ui.Button
        Me.SettingsPanel = New System.Windows.Forms.GroupBox
        Me.TabHostPanel = New System.Windows.Forms.GroupBox
        Me.PierTabs = New System.Windows.Forms.TabControl
        Me.PierTab = New System.Windows.Forms.TabPage
        Me.TableButtonPanel = New System.Windows.Forms.GroupBox
        Me.DeleteColumnButton = New Elegant.Ui.Button
        Me.AddColumnButton = New Elegant.Ui.Button
        Me.ColumnsGrid = New System.Windows.Forms.DataGridView
        Me.DeleteSectionButton = New System.Windows.Forms.Button
        Me.AddSectionButton = New System.Windows.Forms.Button
        Me.SectionList = New System.Windows.Forms.ListBox
        Me.SectionListPanel = New System.Windows.Forms.GroupBox
        Me.AddPierCopyButton = New System.Windows.Forms.Button
        Me.ImagePanel = New System.Windows.Forms.GroupBox
        Me.PierImage = New System.Windows.Forms.PictureBox
        Me.CoordinateColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.EditPierColumn = New System.Windows.Forms.DataGridViewButtonColumn
        Me.EditFootingColumn = New System.Windows.Forms.DataGridViewButtonColumn
        Me.ButtonPanel.SuspendLayout()
        Me.DetailsPanel.SuspendLayout()
        Me.SectionNamePanel.SuspendLayout()
        Me.CapBeamPanel.SuspendLayout()
        Me.CommonFoundationPanel.SuspendLayout()
        Me.PierConnectionPanel.SuspendLayout()
        Me.SettingsPanel.SuspendLayout()
        Me.TabHostPanel.SuspendLayout()
        Me.PierTabs.SuspendLayout()
        Me.PierTab.SuspendLayout()
        Me.TableButtonPanel.SuspendLayout()
        CType(Me.ColumnsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SectionListPanel.SuspendLayout()
        Me.ImagePanel.SuspendLayout()
        CType(Me.PierImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ButtonPanel
        '
        Me.ButtonPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ButtonPanel.Controls.Add(Me.CancelButton)
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 1369)
        Me.ButtonPanel.Name = "ButtonPanel"
        Me.ButtonPanel.Size = New System.Drawing.Size(3289, 304)
        Me.ButtonPanel.TabIndex = 16
        Me.ButtonPanel.TabStop = False
        '
        'CancelButton
        '
        Me.CancelButton.Id = ""
        Me.CancelButton.Location = New System.Drawing.Point(3290, 16)
        Me.CancelButton.Name = ""
        Me.CancelButton.Size = New System.Drawing.Size(379, 69)
        Me.CancelButton.TabIndex = 261
        Me.CancelButton.Text = ""
        '
        'OkButton
        '
        Me.OkButton.Id = ""
        Me.OkButton.Location = New System.Drawing.Point(3291, 16)
        Me.OkButton.Name = ""
        Me.OkButton.Size = New System.Drawing.Size(379, 69)
        Me.OkButton.TabIndex = 173
        Me.OkButton.Text = ""
        '
        'DetailsPanel
        '
        Me.DetailsPanel.Controls.Add(Me.SectionNamePanel)
        Me.DetailsPanel.Controls.Add(Me.CapBeamPanel)
        Me.DetailsPanel.Controls.Add(Me.CommonFoundationPanel)
        Me.DetailsPanel.Controls.Add(Me.PierConnectionPanel)
        Me.DetailsPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.DetailsPanel.Location = New System.Drawing.Point(3, 16)
        Me.DetailsPanel.Name = "DetailsPanel"
        Me.DetailsPanel.Size = New System.Drawing.Size(1535, 3292)
        Me.DetailsPanel.TabIndex = 24
        Me.DetailsPanel.TabStop = False
        '
        'SectionNamePanel
        '
        Me.SectionNamePanel.Controls.Add(Me.SectionNameLabel)
        Me.SectionNamePanel.Controls.Add(Me.SectionNameBox)
        Me.SectionNamePanel.Controls.Add(Me.HeightLabel)
        Me.SectionNamePanel.Controls.Add(Me.DeckOffsetBox)
        Me.SectionNamePanel.Controls.Add(Me.AlignWithDeckCheck)
        Me.SectionNamePanel.Controls.Add(Me.DeckOffsetLabel)
        Me.SectionNamePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SectionNamePanel.Location = New System.Drawing.Point(3, 16)
        Me.SectionNamePanel.Name = "SectionNamePanel"
        Me.SectionNamePanel.Size = New System.Drawing.Size(873, 309)
        Me.SectionNamePanel.TabIndex = 68
        Me.SectionNamePanel.TabStop = False
        Me.SectionNamePanel.Text = "General info"
        '
        'SectionNameLabel
        '
        Me.SectionNameLabel.AutoSize = True
        Me.SectionNameLabel.Location = New System.Drawing.Point(28, 16)
        Me.SectionNameLabel.Name = "SectionNameLabel"
        Me.SectionNameLabel.Size = New System.Drawing.Size(342, 72)
        Me.SectionNameLabel.TabIndex = 69
        Me.SectionNameLabel.Text = "Name"
        Me.SectionNameLabel.UseWaitCursor = True
        '
        'SectionNameBox
        '
        Me.SectionNameBox.Location = New System.Drawing.Point(830, 68)
        Me.SectionNameBox.Name = "SectionNameBox"
        Me.SectionNameBox.Size = New System.Drawing.Size(1105, 42)
        Me.SectionNameBox.TabIndex = 68
        '
        'HeightLabel
        '
        Me.HeightLabel.AutoSize = True
        Me.HeightLabel.Location = New System.Drawing.Point(28, 301)
        Me.HeightLabel.Name = "HeightLabel"
        Me.HeightLabel.Size = New System.Drawing.Size(404, 24)
        Me.HeightLabel.TabIndex = 67
        Me.HeightLabel.Text = "Capbeam Thickness"
        Me.HeightLabel.UseWaitCursor = True
        '
        'DeckOffsetBox
        '
        Me.DeckOffsetBox.Location = New System.Drawing.Point(586, 376)
        Me.DeckOffsetBox.Name = "DeckOffsetBox"
        Me.DeckOffsetBox.Size = New System.Drawing.Size(295, 42)
        Me.DeckOffsetBox.TabIndex = 14
        '
        'AlignWithDeckCheck
        '
        Me.AlignWithDeckCheck.AutoSize = True
        Me.AlignWithDeckCheck.Location = New System.Drawing.Point(453, 304)
        Me.AlignWithDeckCheck.Name = "AlignWithDeckCheck"
        Me.AlignWithDeckCheck.Size = New System.Drawing.Size(26, 25)
        Me.AlignWithDeckCheck.TabIndex = 42
        Me.AlignWithDeckCheck.UseVisualStyleBackColor = True
        '
        'DeckOffsetLabel
        '
        Me.DeckOffsetLabel.AutoSize = True
        Me.DeckOffsetLabel.Location = New System.Drawing.Point(68, 405)
        Me.DeckOffsetLabel.Name = "DeckOffsetLabel"
        Me.DeckOffsetLabel.Size = New System.Drawing.Size(350, 24)
        Me.DeckOffsetLabel.TabIndex = 66
        Me.DeckOffsetLabel.Text = "Align With Deck  Z offset"
        Me.DeckOffsetLabel.UseWaitCursor = True
        '
        'CapBeamPanel
        '
        Me.CapBeamPanel.Controls.Add(Me.EditCapBeamButton)
        Me.CapBeamPanel.Controls.Add(Me.CapBeamLabel)
        Me.CapBeamPanel.Controls.Add(Me.HasCapBeamCheck)
        Me.CapBeamPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CapBeamPanel.Location = New System.Drawing.Point(3, 1582)
        Me.CapBeamPanel.Name = "CapBeamPanel"
        Me.CapBeamPanel.Size = New System.Drawing.Size(873, 1089)
        Me.CapBeamPanel.TabIndex = 28
        Me.CapBeamPanel.TabStop = False
        Me.CapBeamPanel.Text = "Capbeam"
        '
        'EditCapBeamButton
        '
        Me.EditCapBeamButton.Id = ""
        Me.EditCapBeamButton.Location = New System.Drawing.Point(321, 293)
        Me.EditCapBeamButton.Name = ""
        Me.EditCapBeamButton.Size = New System.Drawing.Size(289, 69)
        Me.EditCapBeamButton.TabIndex = 54
        Me.EditCapBeamButton.Text = "Edit"
        '
        'CapBeamLabel
        '
        Me.CapBeamLabel.AutoSize = True
        Me.CapBeamLabel.Location = New System.Drawing.Point(332, 73)
        Me.CapBeamLabel.Name = "CapBeamLabel"
        Me.CapBeamLabel.Size = New System.Drawing.Size(364, 24)
        Me.CapBeamLabel.TabIndex = 17
        Me.CapBeamLabel.Text = "Create  Capbeam"
        Me.CapBeamLabel.UseWaitCursor = True
        '
        'HasCapBeamCheck
        '
        Me.HasCapBeamCheck.AutoSize = True
        Me.HasCapBeamCheck.Location = New System.Drawing.Point(61, 73)
        Me.HasCapBeamCheck.Name = "HasCapBeamCheck"
        Me.HasCapBeamCheck.Size = New System.Drawing.Size(26, 25)
        Me.HasCapBeamCheck.TabIndex = 5
        Me.HasCapBeamCheck.UseVisualStyleBackColor = True
        '
        'CommonFoundationPanel
        '
        Me.CommonFoundationPanel.Controls.Add(Me.FoundationHeaderLabel)
        Me.CommonFoundationPanel.Controls.Add(Me.FixedFoundationCheck)
        Me.CommonFoundationPanel.Controls.Add(Me.EditCommonFoundationButton)
        Me.CommonFoundationPanel.Controls.Add(Me.FoundationLabel)
        Me.CommonFoundationPanel.Controls.Add(Me.FoundationCombo)
        Me.CommonFoundationPanel.Controls.Add(Me.CommonFoundationLabel)
        Me.CommonFoundationPanel.Controls.Add(Me.CommonFoundationCheck)
        Me.CommonFoundationPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CommonFoundationPanel.Location = New System.Drawing.Point(3, 440)
        Me.CommonFoundationPanel.Name = "CommonFoundationPanel"
        Me.CommonFoundationPanel.Size = New System.Drawing.Size(873, 31)
        Me.CommonFoundationPanel.TabIndex = 16
        Me.CommonFoundationPanel.TabStop = False
        Me.CommonFoundationPanel.Text = "Common Foundation"
        '
        'FoundationHeaderLabel
        '
        Me.FoundationHeaderLabel.AutoSize = True
        Me.FoundationHeaderLabel.Location = New System.Drawing.Point(72, 39)
        Me.FoundationHeaderLabel.Name = "FoundationHeaderLabel"
        Me.FoundationHeaderLabel.Size = New System.Drawing.Size(871, 24)
        Me.FoundationHeaderLabel.TabIndex = 263
        Me.FoundationHeaderLabel.Text = "Cut Piers below Common foundation"
        Me.FoundationHeaderLabel.UseWaitCursor = True
        '
        'FixedFoundationCheck
        '
        Me.FixedFoundationCheck.AutoSize = True
        Me.FixedFoundationCheck.Location = New System.Drawing.Point(31, 37)
        Me.FixedFoundationCheck.Name = "FixedFoundationCheck"
        Me.FixedFoundationCheck.Size = New System.Drawing.Size(26, 25)
        Me.FixedFoundationCheck.TabIndex = 54
        Me.FixedFoundationCheck.UseVisualStyleBackColor = True
        '
        'EditCommonFoundationButton
        '
        Me.EditCommonFoundationButton.Id = ""
        Me.EditCommonFoundationButton.Location = New System.Drawing.Point(321, 892)
        Me.EditCommonFoundationButton.Name = ""
        Me.EditCommonFoundationButton.Size = New System.Drawing.Size(289, 69)
        Me.EditCommonFoundationButton.TabIndex = 262
        Me.EditCommonFoundationButton.Text = "Edit"
        '
        'FoundationLabel
        '
        Me.FoundationLabel.AutoSize = True
        Me.FoundationLabel.Location = New System.Drawing.Point(28, 433)
        Me.FoundationLabel.Name = "FoundationLabel"
        Me.FoundationLabel.Size = New System.Drawing.Size(1082, 24)
        Me.FoundationLabel.TabIndex = 19
        Me.FoundationLabel.Text = "Common Foundation Depth TOB(ground minus)"
        Me.FoundationLabel.UseWaitCursor = True
        '
        'FoundationCombo
        '
        Me.FoundationCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FoundationCombo.FormattingEnabled = True
        Me.FoundationCombo.Location = New System.Drawing.Point(882, 895)
        Me.FoundationCombo.Name = "FoundationCombo"
        Me.FoundationCombo.Size = New System.Drawing.Size(843, 67)
        Me.FoundationCombo.TabIndex = 18
        '
        'CommonFoundationLabel
        '
        Me.CommonFoundationLabel.AutoSize = True
        Me.CommonFoundationLabel.Location = New System.Drawing.Point(28, 331)
        Me.CommonFoundationLabel.Name = "CommonFoundationLabel"
        Me.CommonFoundationLabel.Size = New System.Drawing.Size(586, 72)
        Me.CommonFoundationLabel.TabIndex = 17
        Me.CommonFoundationLabel.Text = "Create Common Foundation"
        Me.CommonFoundationLabel.UseWaitCursor = True
        '
        'CommonFoundationCheck
        '
        Me.CommonFoundationCheck.AutoSize = True
        Me.CommonFoundationCheck.Location = New System.Drawing.Point(31, 331)
        Me.CommonFoundationCheck.Name = "CommonFoundationCheck"
        Me.CommonFoundationCheck.Size = New System.Drawing.Size(26, 25)
        Me.CommonFoundationCheck.TabIndex = 5
        Me.CommonFoundationCheck.UseVisualStyleBackColor = True
        '
        'PierConnectionPanel
        '
        Me.PierConnectionPanel.Controls.Add(Me.PierConnectionLabel)
        Me.PierConnectionPanel.Controls.Add(Me.EditPierDeckConnButton)
        Me.PierConnectionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PierConnectionPanel.Location = New System.Drawing.Point(3, 2648)
        Me.PierConnectionPanel.Name = "PierConnectionPanel"
        Me.PierConnectionPanel.Size = New System.Drawing.Size(873, 376)
        Me.PierConnectionPanel.TabIndex = 25
        Me.PierConnectionPanel.TabStop = False
        Me.PierConnectionPanel.Text = "Export Geometry"
        '
        'PierConnectionLabel
        '
        Me.PierConnectionLabel.AutoSize = True
        Me.PierConnectionLabel.Location = New System.Drawing.Point(28, 79)
        Me.PierConnectionLabel.Name = "PierConnectionLabel"
        Me.PierConnectionLabel.Size = New System.Drawing.Size(34, 24)
        Me.PierConnectionLabel.TabIndex = 262
        Me.PierConnectionLabel.Text = "Z: "
        Me.PierConnectionLabel.UseWaitCursor = True
        '
        'EditPierDeckConnButton
        '
        Me.EditPierDeckConnButton.Id = ""
        Me.EditPierDeckConnButton.Location = New System.Drawing.Point(900, 75)
        Me.EditPierDeckConnButton.Name = ""
        Me.EditPierDeckConnButton.Size = New System.Drawing.Size(390, 69)
        Me.EditPierDeckConnButton.TabIndex = 174
        Me.EditPierDeckConnButton.Text = "edit Pier-Deck connection"
        '
        'SettingsPanel
        '
        Me.SettingsPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.SettingsPanel.Controls.Add(Me.TabHostPanel)
        Me.SettingsPanel.Controls.Add(Me.DetailsPanel)
        Me.SettingsPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.SettingsPanel.Location = New System.Drawing.Point(468, 0)
        Me.SettingsPanel.Name = "SettingsPanel"
        Me.SettingsPanel.Size = New System.Drawing.Size(366, 1369)
        Me.SettingsPanel.TabIndex = 28
        Me.SettingsPanel.TabStop = False
        '
        'TabHostPanel
        '
        Me.TabHostPanel.Controls.Add(Me.PierTabs)
        Me.TabHostPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.TabHostPanel.Location = New System.Drawing.Point(327, 16)
        Me.TabHostPanel.Name = "TabHostPanel"
        Me.TabHostPanel.Size = New System.Drawing.Size(1559, 3292)
        Me.TabHostPanel.TabIndex = 25
        Me.TabHostPanel.TabStop = False
        Me.TabHostPanel.Text = "Geometry Optimization"
        '
        'PierTabs
        '
        Me.PierTabs.Controls.Add(Me.PierTab)
        Me.PierTabs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PierTabs.Location = New System.Drawing.Point(3, 16)
        Me.PierTabs.Name = "PierTabs"
        Me.PierTabs.SelectedIndex = 0
        Me.PierTabs.Size = New System.Drawing.Size(801, 820)
        Me.PierTabs.TabIndex = 3
        '
        'PierTab
        '
        Me.PierTab.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.PierTab.Controls.Add(Me.TableButtonPanel)
        Me.PierTab.Controls.Add(Me.ColumnsGrid)
        Me.PierTab.Location = New System.Drawing.Point(15, 68)
        Me.PierTab.Name = "PierTab"
        Me.PierTab.Padding = New System.Windows.Forms.Padding(3)
        Me.PierTab.Size = New System.Drawing.Size(1552, 1583)
        Me.PierTab.TabIndex = 0
        Me.PierTab.Text = "Coords"
        '
        'TableButtonPanel
        '
        Me.TableButtonPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.TableButtonPanel.Controls.Add(Me.DeleteColumnButton)
        Me.TableButtonPanel.Controls.Add(Me.AddColumnButton)
        Me.TableButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TableButtonPanel.Location = New System.Drawing.Point(3, 1575)
        Me.TableButtonPanel.Name = "TableButtonPanel"
        Me.TableButtonPanel.Size = New System.Drawing.Size(455, 293)
        Me.TableButtonPanel.TabIndex = 2
        Me.TableButtonPanel.TabStop = False
        '
        'DeleteColumnButton
        '
        Me.DeleteColumnButton.Id = ""
        Me.DeleteColumnButton.Location = New System.Drawing.Point(447, 16)
        Me.DeleteColumnButton.Name = ""
        Me.DeleteColumnButton.Size = New System.Drawing.Size(289, 69)
        Me.DeleteColumnButton.TabIndex = 290
        Me.DeleteColumnButton.Text = "Delete"
        '
        'AddColumnButton
        '
        Me.AddColumnButton.Id = ""
        Me.AddColumnButton.Location = New System.Drawing.Point(80, 16)
        Me.AddColumnButton.Name = ""
        Me.AddColumnButton.Size = New System.Drawing.Size(289, 69)
        Me.AddColumnButton.TabIndex = 294
        Me.AddColumnButton.Text = "Add"
        '
        'ColumnsGrid
        '
        Me.ColumnsGrid.AllowUserToAddRows = False
        Me.ColumnsGrid.AllowUserToDeleteRows = False
        Me.ColumnsGrid.AllowUserToResizeColumns = False
        Me.ColumnsGrid.AllowUserToResizeRows = False
        Me.ColumnsGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.ColumnsGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ColumnsGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CoordinateColumn, Me.EditPierColumn, Me.EditFootingColumn})
        Me.ColumnsGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ColumnsGrid.Location = New System.Drawing.Point(3, 3)
        Me.ColumnsGrid.Name = "ColumnsGrid"
        Me.ColumnsGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.ColumnsGrid.Size = New System.Drawing.Size(455, 2649)
        Me.ColumnsGrid.TabIndex = 2
        '
        'DeleteSectionButton
        '
        Me.DeleteSectionButton.Location = New System.Drawing.Point(23, 793)
        Me.DeleteSectionButton.Name = "DeleteSectionButton"
        Me.DeleteSectionButton.Size = New System.Drawing.Size(1082, 69)
        Me.DeleteSectionButton.TabIndex = 15
        Me.DeleteSectionButton.Text = "Delete Section"
        Me.DeleteSectionButton.UseVisualStyleBackColor = True
        '
        'AddSectionButton
        '
        Me.AddSectionButton.Location = New System.Drawing.Point(23, 2224)
        Me.AddSectionButton.Name = "AddSectionButton"
        Me.AddSectionButton.Size = New System.Drawing.Size(1082, 69)
        Me.AddSectionButton.TabIndex = 3
        Me.AddSectionButton.Text = "Add Section"
        Me.AddSectionButton.UseVisualStyleBackColor = True
        '
        'SectionList
        '
        Me.SectionList.Dock = System.Windows.Forms.DockStyle.Top
        Me.SectionList.FormattingEnabled = True
        Me.SectionList.Location = New System.Drawing.Point(3, 16)
        Me.SectionList.Name = "SectionList"
        Me.SectionList.Size = New System.Drawing.Size(313, 2100)
        Me.SectionList.TabIndex = 0
        '
        'SectionListPanel
        '
        Me.SectionListPanel.Controls.Add(Me.AddPierCopyButton)
        Me.SectionListPanel.Controls.Add(Me.DeleteSectionButton)
        Me.SectionListPanel.Controls.Add(Me.AddSectionButton)
        Me.SectionListPanel.Controls.Add(Me.SectionList)
        Me.SectionListPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.SectionListPanel.Location = New System.Drawing.Point(0, 0)
        Me.SectionListPanel.Name = "SectionListPanel"
        Me.SectionListPanel.Size = New System.Drawing.Size(468, 1369)
        Me.SectionListPanel.TabIndex = 14
        Me.SectionListPanel.TabStop = False
        Me.SectionListPanel.Text = "Pier library"
        '
        'AddPierCopyButton
        '
        Me.AddPierCopyButton.Location = New System.Drawing.Point(23, 810)
        Me.AddPierCopyButton.Name = "AddPierCopyButton"
        Me.AddPierCopyButton.Size = New System.Drawing.Size(1082, 69)
        Me.AddPierCopyButton.TabIndex = 5
        Me.AddPierCopyButton.Text = "Insert Copy section"
        Me.AddPierCopyButton.UseVisualStyleBackColor = True
        '
        'ImagePanel
        '
        Me.ImagePanel.Controls.Add(Me.PierImage)
        Me.ImagePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ImagePanel.Location = New System.Drawing.Point(356, 0)
        Me.ImagePanel.Name = "ImagePanel"
        Me.ImagePanel.Size = New System.Drawing.Size(2075, 1369)
        Me.ImagePanel.TabIndex = 72
        Me.ImagePanel.TabStop = False
        Me.ImagePanel.Text = "PIER ELEVATION 2D"
        '
        'PierImage
        '
        Me.PierImage.BackColor = System.Drawing.Color.FromArgb(CType(CType(169, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(169, Byte), Integer))
        Me.PierImage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PierImage.Location = New System.Drawing.Point(3, 16)
        Me.PierImage.Name = "PierImage"
        Me.PierImage.Size = New System.Drawing.Size(804, 3292)
        Me.PierImage.TabIndex = 0
        Me.PierImage.TabStop = False
        '
        'CoordinateColumn
        '
        Me.CoordinateColumn.HeaderText = "Z"
        Me.CoordinateColumn.Name = "CoordinateColumn"
        '
        'EditPierColumn
        '
        Me.EditPierColumn.HeaderText = "For BFE"
        Me.EditPierColumn.Name = "EditPierColumn"
        Me.EditPierColumn.Text = "Edit"
        '
        'EditFootingColumn
        '
        Me.EditFootingColumn.HeaderText = "Insert Column"
        Me.EditFootingColumn.Name = "EditFootingColumn"
        Me.EditFootingColumn.Text = "Edit"
        '
        'PierEditorForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(3289, 1694)
        Me.Controls.Add(Me.ImagePanel)
        Me.Controls.Add(Me.SettingsPanel)
        Me.Controls.Add(Me.SectionListPanel)
        Me.Controls.Add(Me.ButtonPanel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PierEditorForm"
        Me.ShowIcon = False
        Me.Text = "PierEditorForm"
        Me.ButtonPanel.ResumeLayout(False)
        Me.DetailsPanel.ResumeLayout(False)
        Me.SectionNamePanel.ResumeLayout(False)
        Me.SectionNamePanel.PerformLayout()
        Me.CapBeamPanel.ResumeLayout(False)
        Me.CapBeamPanel.PerformLayout()
        Me.CommonFoundationPanel.ResumeLayout(False)
        Me.CommonFoundationPanel.PerformLayout()
        Me.PierConnectionPanel.ResumeLayout(False)
        Me.PierConnectionPanel.PerformLayout()
        Me.SettingsPanel.ResumeLayout(False)
        Me.TabHostPanel.ResumeLayout(False)
        Me.PierTabs.ResumeLayout(False)
        Me.PierTab.ResumeLayout(False)
        Me.TableButtonPanel.ResumeLayout(False)
        CType(Me.ColumnsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SectionListPanel.ResumeLayout(False)
        Me.ImagePanel.ResumeLayout(False)
        CType(Me.PierImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonPanel As System.Windows.Forms.GroupBox
    Friend WithEvents DetailsPanel As System.Windows.Forms.GroupBox
    Friend WithEvents CommonFoundationPanel As System.Windows.Forms.GroupBox
    Friend WithEvents CommonFoundationLabel As System.Windows.Forms.Label
    Friend WithEvents CommonFoundationCheck As System.Windows.Forms.CheckBox
    Friend WithEvents PierConnectionPanel As System.Windows.Forms.GroupBox
    Friend WithEvents SettingsPanel As System.Windows.Forms.GroupBox
    Friend WithEvents TabHostPanel As System.Windows.Forms.GroupBox
    Friend WithEvents PierTabs As System.Windows.Forms.TabControl
    Friend WithEvents PierTab As System.Windows.Forms.TabPage
    Friend WithEvents TableButtonPanel As System.Windows.Forms.GroupBox
    Friend WithEvents ColumnsGrid As System.Windows.Forms.DataGridView
    Friend WithEvents CapBeamPanel As System.Windows.Forms.GroupBox
    Friend WithEvents CapBeamLabel As System.Windows.Forms.Label
    Friend WithEvents HasCapBeamCheck As System.Windows.Forms.CheckBox
    Friend WithEvents SectionNamePanel As System.Windows.Forms.GroupBox
    Friend WithEvents HeightLabel As System.Windows.Forms.Label
    Friend WithEvents DeckOffsetBox As System.Windows.Forms.TextBox
    Friend WithEvents AlignWithDeckCheck As System.Windows.Forms.CheckBox
    Friend WithEvents DeckOffsetLabel As System.Windows.Forms.Label
    Friend WithEvents FoundationLabel As System.Windows.Forms.Label
    Friend WithEvents FoundationCombo As System.Windows.Forms.ComboBox
    Friend WithEvents DeleteColumnButton As Elegant.Ui.Button
    Friend WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents EditCapBeamButton As Elegant.Ui.Button
    Friend WithEvents EditCommonFoundationButton As Elegant.Ui.Button
    Friend WithEvents EditPierDeckConnButton As Elegant.Ui.Button
    Friend WithEvents PierConnectionLabel As System.Windows.Forms.Label
    Friend WithEvents DeleteSectionButton As System.Windows.Forms.Button
    Friend WithEvents AddSectionButton As System.Windows.Forms.Button
    Friend WithEvents SectionList As System.Windows.Forms.ListBox
    Friend WithEvents SectionListPanel As System.Windows.Forms.GroupBox
    Friend WithEvents ImagePanel As System.Windows.Forms.GroupBox
    Friend WithEvents PierImage As System.Windows.Forms.PictureBox
    Friend WithEvents FoundationHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents FixedFoundationCheck As System.Windows.Forms.CheckBox
    Friend WithEvents SectionNameLabel As System.Windows.Forms.Label
    Friend WithEvents SectionNameBox As System.Windows.Forms.TextBox
    Friend WithEvents AddColumnButton As Elegant.Ui.Button
    Friend WithEvents AddPierCopyButton As System.Windows.Forms.Button
    Friend WithEvents CoordinateColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents EditPierColumn As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents EditFootingColumn As System.Windows.Forms.DataGridViewButtonColumn

End Class
