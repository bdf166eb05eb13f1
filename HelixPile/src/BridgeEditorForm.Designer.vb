<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BridgeEditorForm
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
        Me.OkButton = New Elegant.Ui.Button()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.GirdersTab = New System.Windows.Forms.TabPage()
        Me.GirderGrid = New System.Windows.Forms.DataGridView()
        Me.GirderNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GirderEditColumn = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.GirderOptionsBox = New System.Windows.Forms.GroupBox()
        Me.GirderTypeBox = New System.Windows.Forms.GroupBox()
        Me.SingleGirderRadio = New System.Windows.Forms.RadioButton()
        Me.GirderCountBox = New System.Windows.Forms.TextBox()
        Me.GirderSpacingBox = New System.Windows.Forms.TextBox()
        Me.MultiGirderRadio = New System.Windows.Forms.RadioButton()
        Me.CustomGirderRadio = New System.Windows.Forms.RadioButton()
        Me.ShowOptionsBox = New System.Windows.Forms.GroupBox()
        Me.ShowLabelsCheck = New System.Windows.Forms.CheckBox()
        Me.AbutmentsTab = New System.Windows.Forms.TabPage()
        Me.AbutmentGrid = New System.Windows.Forms.DataGridView()
        Me.AbutmentNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AbutmentEditColumn = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.AbutmentsFooterBox = New System.Windows.Forms.GroupBox()
        Me.AbutmentsHintLabel = New System.Windows.Forms.Label()
        Me.SpansTab = New System.Windows.Forms.TabPage()
        Me.SpanGrid = New System.Windows.Forms.DataGridView()
        Me.SpanNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SpanEditColumn = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.SpansHintLabel = New System.Windows.Forms.Label()
        Me.SpansFooterBox = New System.Windows.Forms.GroupBox()
        Me.DeckTab = New System.Windows.Forms.TabPage()
        Me.VerticalPreviewBox = New System.Windows.Forms.GroupBox()
        Me.VerticalPreview = New System.Windows.Forms.PictureBox()
        Me.HorizontalPreviewBox = New System.Windows.Forms.GroupBox()
        Me.HorizontalPreview = New System.Windows.Forms.PictureBox()
        Me.DeckOptionsBox = New System.Windows.Forms.GroupBox()
        Me.RefreshDeckButton = New Elegant.Ui.Button()
        Me.DeckCheck = New System.Windows.Forms.CheckBox()
        Me.DeckHintLabel = New System.Windows.Forms.Label()
        Me.ElevationBox = New System.Windows.Forms.TextBox()
        Me.StationGroupBox = New System.Windows.Forms.GroupBox()
        Me.StationBox = New System.Windows.Forms.TextBox()
        Me.StationLabel = New System.Windows.Forms.Label()
        Me.StationSymbolLabel = New System.Windows.Forms.Label()
        Me.StationUnitLabel = New System.Windows.Forms.Label()
        Me.StationEndBox = New System.Windows.Forms.TextBox()
        Me.StationStartBox = New System.Windows.Forms.TextBox()
        Me.StationEndSymbolLabel = New System.Windows.Forms.Label()
        Me.StationEndUnitLabel = New System.Windows.Forms.Label()
        Me.StationStartUnitLabel = New System.Windows.Forms.Label()
        Me.StationStartSymbolLabel = New System.Windows.Forms.Label()
        Me.PierGroupBox = New System.Windows.Forms.GroupBox()
        Me.PierGrid = New System.Windows.Forms.DataGridView()
        Me.PierNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PierTypeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AddPierButton = New System.Windows.Forms.Button()
        Me.DeletePierButton = New System.Windows.Forms.Button()
        Me.DeckSettingsBox = New System.Windows.Forms.GroupBox()
        Me.SaveDeckButton = New Elegant.Ui.Button()
        Me.ShowGridCheck = New System.Windows.Forms.CheckBox()
        Me.DeckSettingsLabel = New System.Windows.Forms.Label()
        Me.LengthBox = New System.Windows.Forms.TextBox()
        Me.ElevationUnitLabel = New System.Windows.Forms.Label()
        Me.CurvatureBox = New System.Windows.Forms.TextBox()
        Me.DeckTitleLabel = New System.Windows.Forms.Label()
        Me.DeckNameBox = New System.Windows.Forms.TextBox()
        Me.MainTabControl = New System.Windows.Forms.TabControl()
        Me.PiersTab = New System.Windows.Forms.TabPage()
        Me.PiersGrid = New System.Windows.Forms.DataGridView()
        Me.PiersNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PiersEditColumn = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.PiersFooterBox = New System.Windows.Forms.GroupBox()
        Me.PiersHintLabel = New System.Windows.Forms.Label()
        Me.GirdersTab.SuspendLayout()
        CType(Me.GirderGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GirderOptionsBox.SuspendLayout()
        Me.GirderTypeBox.SuspendLayout()
        Me.ShowOptionsBox.SuspendLayout()
        Me.AbutmentsTab.SuspendLayout()
        CType(Me.AbutmentGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SpansTab.SuspendLayout()
        CType(Me.SpanGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DeckTab.SuspendLayout()
        Me.VerticalPreviewBox.SuspendLayout()
        CType(Me.VerticalPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.HorizontalPreviewBox.SuspendLayout()
        CType(Me.HorizontalPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DeckOptionsBox.SuspendLayout()
        Me.StationGroupBox.SuspendLayout()
        Me.PierGroupBox.SuspendLayout()
        CType(Me.PierGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DeckSettingsBox.SuspendLayout()
        Me.MainTabControl.SuspendLayout()
        Me.PiersTab.SuspendLayout()
        CType(Me.PiersGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OkButton
        '
        Me.OkButton.Id = "c5c8d66e-e681-4004-a46c-4c31cec5b81b"
        Me.OkButton.Location = New System.Drawing.Point(336, 3278)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(379, 69)
        Me.OkButton.TabIndex = 259
        Me.OkButton.Text = "Ok"
        '
        'CancelButton
        '
        Me.CancelButton.Id = "98c26269-3467-4695-b46a-a39b0836a8cf"
        Me.CancelButton.Location = New System.Drawing.Point(836, 3278)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(379, 69)
        Me.CancelButton.TabIndex = 260
        Me.CancelButton.Text = "Cancel"
        '
        'GirdersTab
        '
        Me.GirdersTab.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.GirdersTab.Controls.Add(Me.GirderGrid)
        Me.GirdersTab.Controls.Add(Me.GirderOptionsBox)
        Me.GirdersTab.Location = New System.Drawing.Point(15, 68)
        Me.GirdersTab.Name = "GirdersTab"
        Me.GirdersTab.Size = New System.Drawing.Size(3315, 3316)
        Me.GirdersTab.TabIndex = 15
        Me.GirdersTab.Text = "Abutment Type 1"
        '
        'GirderGrid
        '
        Me.GirderGrid.AllowUserToAddRows = True
        Me.GirderGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GirderGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.GirderNameColumn, Me.GirderEditColumn})
        Me.GirderGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GirderGrid.Location = New System.Drawing.Point(1, 1)
        Me.GirderGrid.Name = "GirderGrid"
        Me.GirderGrid.Size = New System.Drawing.Size(3315, 2090)
        Me.GirderGrid.TabIndex = 17
        '
        'GirderNameColumn
        '
        Me.GirderNameColumn.HeaderText = "Attribute"
        Me.GirderNameColumn.Name = "GirderNameColumn"
        Me.GirderNameColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.GirderNameColumn.Width = 38
        '
        'GirderEditColumn
        '
        Me.GirderEditColumn.HeaderText = "Edit"
        Me.GirderEditColumn.Name = "GirderEditColumn"
        Me.GirderEditColumn.Width = 38
        '
        'GirderOptionsBox
        '
        Me.GirderOptionsBox.Controls.Add(Me.GirderTypeBox)
        Me.GirderOptionsBox.Controls.Add(Me.ShowOptionsBox)
        Me.GirderOptionsBox.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GirderOptionsBox.Location = New System.Drawing.Point(1, 2090)
        Me.GirderOptionsBox.Name = "GirderOptionsBox"
        Me.GirderOptionsBox.Size = New System.Drawing.Size(3315, 377)
        Me.GirderOptionsBox.TabIndex = 16
        Me.GirderOptionsBox.TabStop = True
        Me.GirderOptionsBox.Text = "Cross-section"
        '
        'GirderTypeBox
        '
        Me.GirderTypeBox.Controls.Add(Me.SingleGirderRadio)
        Me.GirderTypeBox.Controls.Add(Me.GirderCountBox)
        Me.GirderTypeBox.Controls.Add(Me.GirderSpacingBox)
        Me.GirderTypeBox.Controls.Add(Me.MultiGirderRadio)
        Me.GirderTypeBox.Controls.Add(Me.CustomGirderRadio)
        Me.GirderTypeBox.ForeColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(67), BinaryResources.GetInt(321), BinaryResources.GetInt(322))
        Me.GirderTypeBox.Location = New System.Drawing.Point(343, 80)
        Me.GirderTypeBox.Name = "GirderTypeBox"
        Me.GirderTypeBox.Size = New System.Drawing.Size(1555, 312)
        Me.GirderTypeBox.TabIndex = 260
        Me.GirderTypeBox.TabStop = True
        Me.GirderTypeBox.Text = "Abutment Shape"
        '
        'SingleGirderRadio
        '
        Me.SingleGirderRadio.Checked = False
        Me.SingleGirderRadio.Location = New System.Drawing.Point(17, 66)
        Me.SingleGirderRadio.Name = "SingleGirderRadio"
        Me.SingleGirderRadio.Size = New System.Drawing.Size(897, 28)
        Me.SingleGirderRadio.TabIndex = 15
        Me.SingleGirderRadio.TabStop = False
        Me.SingleGirderRadio.Text = "Wall attached to a single column or pier"
        '
        'GirderCountBox
        '
        Me.GirderCountBox.Location = New System.Drawing.Point(359, 258)
        Me.GirderCountBox.Name = "GirderCountBox"
        Me.GirderCountBox.Size = New System.Drawing.Size(174, 42)
        Me.GirderCountBox.TabIndex = 3
        Me.GirderCountBox.Text = "lc"
        '
        'GirderSpacingBox
        '
        Me.GirderSpacingBox.Location = New System.Drawing.Point(343, 258)
        Me.GirderSpacingBox.Name = "GirderSpacingBox"
        Me.GirderSpacingBox.Size = New System.Drawing.Size(174, 42)
        Me.GirderSpacingBox.TabIndex = 2
        '
        'MultiGirderRadio
        '
        Me.MultiGirderRadio.Location = New System.Drawing.Point(375, 14)
        Me.MultiGirderRadio.Name = "MultiGirderRadio"
        Me.MultiGirderRadio.Size = New System.Drawing.Size(38, 14)
        Me.MultiGirderRadio.TabIndex = 1
        Me.MultiGirderRadio.Text = "T"
        Me.MultiGirderRadio.UseVisualStyleBackColor = True
        '
        'CustomGirderRadio
        '
        Me.CustomGirderRadio.Location = New System.Drawing.Point(16, 172)
        Me.CustomGirderRadio.Name = "CustomGirderRadio"
        Me.CustomGirderRadio.Size = New System.Drawing.Size(450, 68)
        Me.CustomGirderRadio.TabIndex = 0
        Me.CustomGirderRadio.Text = "Forked wall with rectangular cap"
        '
        'ShowOptionsBox
        '
        Me.ShowOptionsBox.Controls.Add(Me.ShowLabelsCheck)
        Me.ShowOptionsBox.ForeColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(67), BinaryResources.GetInt(321), BinaryResources.GetInt(322))
        Me.ShowOptionsBox.Location = New System.Drawing.Point(26, 80)
        Me.ShowOptionsBox.Name = "ShowOptionsBox"
        Me.ShowOptionsBox.Size = New System.Drawing.Size(30, 332)
        Me.ShowOptionsBox.TabIndex = 259
        Me.ShowOptionsBox.TabStop = True
        Me.ShowOptionsBox.Text = "Frames"
        '
        'ShowLabelsCheck
        '
        Me.ShowLabelsCheck.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShowLabelsCheck.Location = New System.Drawing.Point(2, 27)
        Me.ShowLabelsCheck.Name = "ShowLabelsCheck"
        Me.ShowLabelsCheck.Size = New System.Drawing.Size(446, 262)
        Me.ShowLabelsCheck.TabIndex = 1
        Me.ShowLabelsCheck.Text = "Frame"
        Me.ShowLabelsCheck.UseVisualStyleBackColor = True
        '
        'AbutmentsTab
        '
        Me.AbutmentsTab.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.AbutmentsTab.Controls.Add(Me.AbutmentGrid)
        Me.AbutmentsTab.Controls.Add(Me.AbutmentsFooterBox)
        Me.AbutmentsTab.Controls.Add(Me.AbutmentsHintLabel)
        Me.AbutmentsTab.Location = New System.Drawing.Point(15, 68)
        Me.AbutmentsTab.Name = "AbutmentsTab"
        Me.AbutmentsTab.Padding = New System.Windows.Forms.Padding(2)
        Me.AbutmentsTab.Size = New System.Drawing.Size(3315, 3316)
        Me.AbutmentsTab.TabIndex = 2
        Me.AbutmentsTab.Text = "Pile Caps"
        '
        'AbutmentGrid
        '
        Me.AbutmentGrid.AllowUserToAddRows = True
        Me.AbutmentGrid.AllowUserToDeleteRows = True
        Me.AbutmentGrid.AllowUserToResizeColumns = True
        Me.AbutmentGrid.AllowUserToResizeRows = True
        Me.AbutmentGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.AbutmentGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.AbutmentGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.AbutmentNameColumn, Me.AbutmentEditColumn})
        Me.AbutmentGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AbutmentGrid.Location = New System.Drawing.Point(2, 42)
        Me.AbutmentGrid.Name = "AbutmentGrid"
        Me.AbutmentGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.EnableResizing
        Me.AbutmentGrid.Size = New System.Drawing.Size(2107, 790)
        Me.AbutmentGrid.TabIndex = 16
        '
        'AbutmentNameColumn
        '
        Me.AbutmentNameColumn.HeaderText = "Attribute"
        Me.AbutmentNameColumn.Name = "AbutmentNameColumn"
        '
        'AbutmentEditColumn
        '
        Me.AbutmentEditColumn.HeaderText = "Edit"
        Me.AbutmentEditColumn.Name = "AbutmentEditColumn"
        '
        'AbutmentsFooterBox
        '
        Me.AbutmentsFooterBox.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.AbutmentsFooterBox.Location = New System.Drawing.Point(2, 2649)
        Me.AbutmentsFooterBox.Name = "AbutmentsFooterBox"
        Me.AbutmentsFooterBox.Size = New System.Drawing.Size(2107, 306)
        Me.AbutmentsFooterBox.TabIndex = 15
        Me.AbutmentsFooterBox.TabStop = True
        '
        'AbutmentsHintLabel
        '
        Me.AbutmentsHintLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.AbutmentsHintLabel.Location = New System.Drawing.Point(2, 2)
        Me.AbutmentsHintLabel.Name = "AbutmentsHintLabel"
        Me.AbutmentsHintLabel.Size = New System.Drawing.Size(2107, 28)
        Me.AbutmentsHintLabel.TabIndex = 2
        Me.AbutmentsHintLabel.Text = "This tab is not necessary for preliminary design of abutments. Please, go to 'pil" & _
    "e layout' form to introduce the design of the bridge foundation."
        '
        'SpansTab
        '
        Me.SpansTab.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.SpansTab.Controls.Add(Me.SpanGrid)
        Me.SpansTab.Controls.Add(Me.SpansHintLabel)
        Me.SpansTab.Controls.Add(Me.SpansFooterBox)
        Me.SpansTab.Location = New System.Drawing.Point(15, 68)
        Me.SpansTab.Name = "SpansTab"
        Me.SpansTab.Padding = New System.Windows.Forms.Padding(2)
        Me.SpansTab.Size = New System.Drawing.Size(3315, 3316)
        Me.SpansTab.TabIndex = 3
        Me.SpansTab.Text = "Piers"
        '
        'SpanGrid
        '
        Me.SpanGrid.AllowUserToAddRows = True
        Me.SpanGrid.AllowUserToDeleteRows = True
        Me.SpanGrid.AllowUserToResizeColumns = True
        Me.SpanGrid.AllowUserToResizeRows = True
        Me.SpanGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.SpanGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SpanGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SpanNameColumn, Me.SpanEditColumn})
        Me.SpanGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SpanGrid.Location = New System.Drawing.Point(2, 42)
        Me.SpanGrid.Name = "SpanGrid"
        Me.SpanGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.EnableResizing
        Me.SpanGrid.Size = New System.Drawing.Size(2107, 2648)
        Me.SpanGrid.TabIndex = 2
        '
        'SpanNameColumn
        '
        Me.SpanNameColumn.HeaderText = "Name"
        Me.SpanNameColumn.Name = "SpanNameColumn"
        '
        'SpanEditColumn
        '
        Me.SpanEditColumn.HeaderText = "Edit"
        Me.SpanEditColumn.Name = "SpanEditColumn"
        '
        'SpansHintLabel
        '
        Me.SpansHintLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SpansHintLabel.Location = New System.Drawing.Point(2, 2)
        Me.SpansHintLabel.Name = "SpansHintLabel"
        Me.SpansHintLabel.Size = New System.Drawing.Size(2107, 28)
        Me.SpansHintLabel.TabIndex = 3
        Me.SpansHintLabel.Text = "This tab is not necessary for preliminary design of abutments. Please, go to 'pil" & _
    "e layout' form to introduce the design of the bridge foundation."
        '
        'SpansFooterBox
        '
        Me.SpansFooterBox.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.SpansFooterBox.Location = New System.Drawing.Point(2, 2085)
        Me.SpansFooterBox.Name = "SpansFooterBox"
        Me.SpansFooterBox.Size = New System.Drawing.Size(2107, 290)
        Me.SpansFooterBox.TabIndex = 0
        Me.SpansFooterBox.TabStop = True
        '
        'DeckTab
        '
        Me.DeckTab.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.DeckTab.Controls.Add(Me.VerticalPreviewBox)
        Me.DeckTab.Controls.Add(Me.HorizontalPreviewBox)
        Me.DeckTab.Controls.Add(Me.DeckOptionsBox)
        Me.DeckTab.Controls.Add(Me.StationGroupBox)
        Me.DeckTab.Controls.Add(Me.PierGroupBox)
        Me.DeckTab.Controls.Add(Me.DeckSettingsBox)
        Me.DeckTab.Controls.Add(Me.DeckTitleLabel)
        Me.DeckTab.Controls.Add(Me.DeckNameBox)
        Me.DeckTab.Location = New System.Drawing.Point(15, 68)
        Me.DeckTab.Name = "DeckTab"
        Me.DeckTab.Padding = New System.Windows.Forms.Padding(2)
        Me.DeckTab.Size = New System.Drawing.Size(3315, 3316)
        Me.DeckTab.TabIndex = 1
        Me.DeckTab.Text = "General Characteristics"
        '
        'VerticalPreviewBox
        '
        Me.VerticalPreviewBox.Controls.Add(Me.VerticalPreview)
        Me.VerticalPreviewBox.Location = New System.Drawing.Point(2272, 309)
        Me.VerticalPreviewBox.Name = "VerticalPreviewBox"
        Me.VerticalPreviewBox.Size = New System.Drawing.Size(429, 468)
        Me.VerticalPreviewBox.TabIndex = 290
        Me.VerticalPreviewBox.TabStop = True
        Me.VerticalPreviewBox.Text = "Vertical section"
        '
        'VerticalPreview
        '
        Me.VerticalPreview.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(169), BinaryResources.GetInt(169), BinaryResources.GetInt(444))
        Me.VerticalPreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VerticalPreview.InitialImage = Nothing
        Me.VerticalPreview.Location = New System.Drawing.Point(2, 27)
        Me.VerticalPreview.Name = "VerticalPreview"
        Me.VerticalPreview.Size = New System.Drawing.Size(1090, 403)
        Me.VerticalPreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.VerticalPreview.TabIndex = 3
        Me.VerticalPreview.TabStop = True
        '
        'HorizontalPreviewBox
        '
        Me.HorizontalPreviewBox.Controls.Add(Me.HorizontalPreview)
        Me.HorizontalPreviewBox.Location = New System.Drawing.Point(23, 889)
        Me.HorizontalPreviewBox.Name = "HorizontalPreviewBox"
        Me.HorizontalPreviewBox.Size = New System.Drawing.Size(1093, 31)
        Me.HorizontalPreviewBox.TabIndex = 294
        Me.HorizontalPreviewBox.TabStop = True
        Me.HorizontalPreviewBox.Text = "Horizontal section"
        '
        'HorizontalPreview
        '
        Me.HorizontalPreview.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(169), BinaryResources.GetInt(169), BinaryResources.GetInt(444))
        Me.HorizontalPreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HorizontalPreview.InitialImage = Nothing
        Me.HorizontalPreview.Location = New System.Drawing.Point(2, 27)
        Me.HorizontalPreview.Name = "HorizontalPreview"
        Me.HorizontalPreview.Size = New System.Drawing.Size(1554, 302)
        Me.HorizontalPreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.HorizontalPreview.TabIndex = 3
        Me.HorizontalPreview.TabStop = True
        '
        'DeckOptionsBox
        '
        Me.DeckOptionsBox.Controls.Add(Me.RefreshDeckButton)
        Me.DeckOptionsBox.Controls.Add(Me.DeckCheck)
        Me.DeckOptionsBox.Controls.Add(Me.DeckHintLabel)
        Me.DeckOptionsBox.Controls.Add(Me.ElevationBox)
        Me.DeckOptionsBox.Location = New System.Drawing.Point(2272, 17)
        Me.DeckOptionsBox.Name = "DeckOptionsBox"
        Me.DeckOptionsBox.Size = New System.Drawing.Size(1602, 403)
        Me.DeckOptionsBox.TabIndex = 296
        Me.DeckOptionsBox.TabStop = True
        Me.DeckOptionsBox.Text = "Deck structural type"
        '
        'RefreshDeckButton
        '
        Me.RefreshDeckButton.Id = "62a013ec-abd4-4890-be9f-4b5be074504d"
        Me.RefreshDeckButton.Location = New System.Drawing.Point(17, 331)
        Me.RefreshDeckButton.Name = "RefreshDeckButton"
        Me.RefreshDeckButton.Size = New System.Drawing.Size(1533, 69)
        Me.RefreshDeckButton.TabIndex = 296
        Me.RefreshDeckButton.Text = "Steel girder"
        '
        'DeckCheck
        '
        Me.DeckCheck.AutoSize = False
        Me.DeckCheck.Location = New System.Drawing.Point(17, 261)
        Me.DeckCheck.Name = "DeckCheck"
        Me.DeckCheck.Size = New System.Drawing.Size(303, 28)
        Me.DeckCheck.TabIndex = 19
        Me.DeckCheck.Text = "Concrete/steel girder"
        Me.DeckCheck.UseVisualStyleBackColor = False
        '
        'DeckHintLabel
        '
        Me.DeckHintLabel.AutoSize = False
        Me.DeckHintLabel.Location = New System.Drawing.Point(14, 71)
        Me.DeckHintLabel.Name = "DeckHintLabel"
        Me.DeckHintLabel.Size = New System.Drawing.Size(375, 24)
        Me.DeckHintLabel.TabIndex = 15
        Me.DeckHintLabel.Text = "Deck girder elevation (m)"
        '
        'ElevationBox
        '
        Me.ElevationBox.Location = New System.Drawing.Point(302, 67)
        Me.ElevationBox.Name = "ElevationBox"
        Me.ElevationBox.Size = New System.Drawing.Size(350, 42)
        Me.ElevationBox.TabIndex = 17
        '
        'StationGroupBox
        '
        Me.StationGroupBox.Controls.Add(Me.StationBox)
        Me.StationGroupBox.Controls.Add(Me.StationLabel)
        Me.StationGroupBox.Controls.Add(Me.StationSymbolLabel)
        Me.StationGroupBox.Controls.Add(Me.StationUnitLabel)
        Me.StationGroupBox.Controls.Add(Me.StationEndBox)
        Me.StationGroupBox.Controls.Add(Me.StationStartBox)
        Me.StationGroupBox.Controls.Add(Me.StationEndSymbolLabel)
        Me.StationGroupBox.Controls.Add(Me.StationEndUnitLabel)
        Me.StationGroupBox.Controls.Add(Me.StationStartUnitLabel)
        Me.StationGroupBox.Controls.Add(Me.StationStartSymbolLabel)
        Me.StationGroupBox.Location = New System.Drawing.Point(17, 37)
        Me.StationGroupBox.Name = "StationGroupBox"
        Me.StationGroupBox.Size = New System.Drawing.Size(1602, 344)
        Me.StationGroupBox.TabIndex = 298
        Me.StationGroupBox.TabStop = True
        Me.StationGroupBox.Text = "Pier location"
        '
        'StationBox
        '
        Me.StationBox.Location = New System.Drawing.Point(68, 262)
        Me.StationBox.Name = "StationBox"
        Me.StationBox.Size = New System.Drawing.Size(174, 42)
        Me.StationBox.TabIndex = 26
        '
        'StationLabel
        '
        Me.StationLabel.AutoSize = False
        Me.StationLabel.Location = New System.Drawing.Point(18, 71)
        Me.StationLabel.Name = "StationLabel"
        Me.StationLabel.Size = New System.Drawing.Size(1374, 24)
        Me.StationLabel.TabIndex = 21
        Me.StationLabel.Text = "Pier location"
        '
        'StationSymbolLabel
        '
        Me.StationSymbolLabel.Location = New System.Drawing.Point(17, 262)
        Me.StationSymbolLabel.Name = "StationSymbolLabel"
        Me.StationSymbolLabel.Size = New System.Drawing.Size(27, 27)
        Me.StationSymbolLabel.TabIndex = 14
        Me.StationSymbolLabel.Text = "="
        Me.StationSymbolLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'StationUnitLabel
        '
        Me.StationUnitLabel.Location = New System.Drawing.Point(1101, 262)
        Me.StationUnitLabel.Name = "StationUnitLabel"
        Me.StationUnitLabel.Size = New System.Drawing.Size(77, 42)
        Me.StationUnitLabel.TabIndex = 67
        Me.StationUnitLabel.Text = "1.00"
        Me.StationUnitLabel.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'StationEndBox
        '
        Me.StationEndBox.Location = New System.Drawing.Point(424, 262)
        Me.StationEndBox.Name = "StationEndBox"
        Me.StationEndBox.Size = New System.Drawing.Size(174, 42)
        Me.StationEndBox.TabIndex = 27
        '
        'StationStartBox
        '
        Me.StationStartBox.Location = New System.Drawing.Point(407, 54)
        Me.StationStartBox.Name = "StationStartBox"
        Me.StationStartBox.Size = New System.Drawing.Size(174, 42)
        Me.StationStartBox.TabIndex = 28
        '
        'StationEndSymbolLabel
        '
        Me.StationEndSymbolLabel.Location = New System.Drawing.Point(1099, 262)
        Me.StationEndSymbolLabel.Name = "StationEndSymbolLabel"
        Me.StationEndSymbolLabel.Size = New System.Drawing.Size(27, 27)
        Me.StationEndSymbolLabel.TabIndex = 66
        Me.StationEndSymbolLabel.Text = "="
        Me.StationEndSymbolLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'StationEndUnitLabel
        '
        Me.StationEndUnitLabel.Location = New System.Drawing.Point(295, 262)
        Me.StationEndUnitLabel.Name = "StationEndUnitLabel"
        Me.StationEndUnitLabel.Size = New System.Drawing.Size(77, 42)
        Me.StationEndUnitLabel.TabIndex = 42
        Me.StationEndUnitLabel.Text = "0.00"
        Me.StationEndUnitLabel.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'StationStartUnitLabel
        '
        Me.StationStartUnitLabel.Location = New System.Drawing.Point(391, 54)
        Me.StationStartUnitLabel.Name = "StationStartUnitLabel"
        Me.StationStartUnitLabel.Size = New System.Drawing.Size(14, 42)
        Me.StationStartUnitLabel.TabIndex = 69
        Me.StationStartUnitLabel.Text = "0.00"
        Me.StationStartUnitLabel.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'StationStartSymbolLabel
        '
        Me.StationStartSymbolLabel.Location = New System.Drawing.Point(432, 54)
        Me.StationStartSymbolLabel.Name = "StationStartSymbolLabel"
        Me.StationStartSymbolLabel.Size = New System.Drawing.Size(27, 27)
        Me.StationStartSymbolLabel.TabIndex = 68
        Me.StationStartSymbolLabel.Text = "="
        Me.StationStartSymbolLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PierGroupBox
        '
        Me.PierGroupBox.Controls.Add(Me.PierGrid)
        Me.PierGroupBox.Controls.Add(Me.AddPierButton)
        Me.PierGroupBox.Controls.Add(Me.DeletePierButton)
        Me.PierGroupBox.Location = New System.Drawing.Point(2272, 349)
        Me.PierGroupBox.Name = "PierGroupBox"
        Me.PierGroupBox.Size = New System.Drawing.Size(429, 318)
        Me.PierGroupBox.TabIndex = 390
        Me.PierGroupBox.TabStop = True
        Me.PierGroupBox.Text = "Beams"
        '
        'PierGrid
        '
        Me.PierGrid.AllowUserToAddRows = True
        Me.PierGrid.AllowUserToResizeColumns = True
        Me.PierGrid.AllowUserToResizeRows = True
        Me.PierGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.PierGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PierGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PierNameColumn, Me.PierTypeColumn})
        Me.PierGrid.Location = New System.Drawing.Point(19, 66)
        Me.PierGrid.Name = "PierGrid"
        Me.PierGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.EnableResizing
        Me.PierGrid.Size = New System.Drawing.Size(1104, 378)
        Me.PierGrid.TabIndex = 3
        '
        'PierNameColumn
        '
        Me.PierNameColumn.HeaderText = "Name"
        Me.PierNameColumn.Name = "PierNameColumn"
        Me.PierNameColumn.ReadOnly = True
        '
        'PierTypeColumn
        '
        Me.PierTypeColumn.HeaderText = "Centroid Elevation"
        Me.PierTypeColumn.Name = "PierTypeColumn"
        '
        'AddPierButton
        '
        Me.AddPierButton.Location = New System.Drawing.Point(31, 434)
        Me.AddPierButton.Name = "AddPierButton"
        Me.AddPierButton.Size = New System.Drawing.Size(379, 69)
        Me.AddPierButton.TabIndex = 0
        Me.AddPierButton.Text = "Add location"
        Me.AddPierButton.UseVisualStyleBackColor = False
        '
        'DeletePierButton
        '
        Me.DeletePierButton.Location = New System.Drawing.Point(1089, 434)
        Me.DeletePierButton.Name = "DeletePierButton"
        Me.DeletePierButton.Size = New System.Drawing.Size(379, 69)
        Me.DeletePierButton.TabIndex = 1
        Me.DeletePierButton.Text = "Delete location"
        Me.DeletePierButton.UseVisualStyleBackColor = False
        '
        'DeckSettingsBox
        '
        Me.DeckSettingsBox.Controls.Add(Me.SaveDeckButton)
        Me.DeckSettingsBox.Controls.Add(Me.ShowGridCheck)
        Me.DeckSettingsBox.Controls.Add(Me.DeckSettingsLabel)
        Me.DeckSettingsBox.Controls.Add(Me.LengthBox)
        Me.DeckSettingsBox.Controls.Add(Me.ElevationUnitLabel)
        Me.DeckSettingsBox.Controls.Add(Me.CurvatureBox)
        Me.DeckSettingsBox.Location = New System.Drawing.Point(17, 893)
        Me.DeckSettingsBox.Name = "DeckSettingsBox"
        Me.DeckSettingsBox.Size = New System.Drawing.Size(1602, 1517)
        Me.DeckSettingsBox.TabIndex = 293
        Me.DeckSettingsBox.TabStop = True
        Me.DeckSettingsBox.Text = "Deck section and superstucture weight"
        '
        'SaveDeckButton
        '
        Me.SaveDeckButton.Id = "cd60959b-df37-42d1-896f-4d5bb2553b69"
        Me.SaveDeckButton.Location = New System.Drawing.Point(21, 874)
        Me.SaveDeckButton.Name = "SaveDeckButton"
        Me.SaveDeckButton.Size = New System.Drawing.Size(1533, 69)
        Me.SaveDeckButton.TabIndex = 296
        Me.SaveDeckButton.Text = "Deck weight without beams"
        '
        'ShowGridCheck
        '
        Me.ShowGridCheck.AutoSize = False
        Me.ShowGridCheck.Location = New System.Drawing.Point(21, 376)
        Me.ShowGridCheck.Name = "ShowGridCheck"
        Me.ShowGridCheck.Size = New System.Drawing.Size(423, 28)
        Me.ShowGridCheck.TabIndex = 19
        Me.ShowGridCheck.Text = "Uniformly distributed load (kN/m2 in capacity checks)"
        Me.ShowGridCheck.UseVisualStyleBackColor = False
        '
        'DeckSettingsLabel
        '
        Me.DeckSettingsLabel.AutoSize = False
        Me.DeckSettingsLabel.Location = New System.Drawing.Point(78, 71)
        Me.DeckSettingsLabel.Name = "DeckSettingsLabel"
        Me.DeckSettingsLabel.Size = New System.Drawing.Size(1082, 24)
        Me.DeckSettingsLabel.TabIndex = 2
        Me.DeckSettingsLabel.Text = "Deck unit weight (kN/(m2·m)) (excluding beams, beams weight estimated automatical" & _
    "ly)"
        '
        'LengthBox
        '
        Me.LengthBox.Location = New System.Drawing.Point(61, 68)
        Me.LengthBox.Name = "LengthBox"
        Me.LengthBox.Size = New System.Drawing.Size(350, 42)
        Me.LengthBox.TabIndex = 3
        '
        'ElevationUnitLabel
        '
        Me.ElevationUnitLabel.AutoSize = False
        Me.ElevationUnitLabel.Location = New System.Drawing.Point(2, 304)
        Me.ElevationUnitLabel.Name = "ElevationUnitLabel"
        Me.ElevationUnitLabel.Size = New System.Drawing.Size(284, 24)
        Me.ElevationUnitLabel.TabIndex = 0
        Me.ElevationUnitLabel.Text = "Deck thickness (m)"
        '
        'CurvatureBox
        '
        Me.CurvatureBox.Location = New System.Drawing.Point(61, 54)
        Me.CurvatureBox.Name = "CurvatureBox"
        Me.CurvatureBox.Size = New System.Drawing.Size(350, 42)
        Me.CurvatureBox.TabIndex = 16
        '
        'DeckTitleLabel
        '
        Me.DeckTitleLabel.Location = New System.Drawing.Point(17, 27)
        Me.DeckTitleLabel.Name = "DeckTitleLabel"
        Me.DeckTitleLabel.Size = New System.Drawing.Size(364, 27)
        Me.DeckTitleLabel.TabIndex = 72
        Me.DeckTitleLabel.Text = "Concrete deck strength (MPa)"
        Me.DeckTitleLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'DeckNameBox
        '
        Me.DeckNameBox.Location = New System.Drawing.Point(786, 25)
        Me.DeckNameBox.Name = "DeckNameBox"
        Me.DeckNameBox.Size = New System.Drawing.Size(1105, 42)
        Me.DeckNameBox.TabIndex = 0
        '
        'MainTabControl
        '
        Me.MainTabControl.Controls.Add(Me.DeckTab)
        Me.MainTabControl.Controls.Add(Me.SpansTab)
        Me.MainTabControl.Controls.Add(Me.PiersTab)
        Me.MainTabControl.Controls.Add(Me.AbutmentsTab)
        Me.MainTabControl.Controls.Add(Me.GirdersTab)
        Me.MainTabControl.Location = New System.Drawing.Point(23, 23)
        Me.MainTabControl.Name = "MainTabControl"
        Me.MainTabControl.SelectedIndex = 1
        Me.MainTabControl.Size = New System.Drawing.Size(369, 2650)
        Me.MainTabControl.TabIndex = 39
        '
        'PiersTab
        '
        Me.PiersTab.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.PiersTab.Controls.Add(Me.PiersGrid)
        Me.PiersTab.Controls.Add(Me.PiersFooterBox)
        Me.PiersTab.Controls.Add(Me.PiersHintLabel)
        Me.PiersTab.Location = New System.Drawing.Point(15, 68)
        Me.PiersTab.Name = "PiersTab"
        Me.PiersTab.Padding = New System.Windows.Forms.Padding(2)
        Me.PiersTab.Size = New System.Drawing.Size(3315, 3316)
        Me.PiersTab.TabIndex = 0
        Me.PiersTab.Text = "Interior Piers"
        '
        'PiersGrid
        '
        Me.PiersGrid.AllowUserToAddRows = True
        Me.PiersGrid.AllowUserToDeleteRows = True
        Me.PiersGrid.AllowUserToResizeColumns = True
        Me.PiersGrid.AllowUserToResizeRows = True
        Me.PiersGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.PiersGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PiersGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PiersNameColumn, Me.PiersEditColumn})
        Me.PiersGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PiersGrid.Location = New System.Drawing.Point(2, 42)
        Me.PiersGrid.Name = "PiersGrid"
        Me.PiersGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.EnableResizing
        Me.PiersGrid.Size = New System.Drawing.Size(2107, 2648)
        Me.PiersGrid.TabIndex = 16
        '
        'PiersNameColumn
        '
        Me.PiersNameColumn.HeaderText = "Name"
        Me.PiersNameColumn.Name = "PiersNameColumn"
        '
        'PiersEditColumn
        '
        Me.PiersEditColumn.HeaderText = "Edit"
        Me.PiersEditColumn.Name = "PiersEditColumn"
        '
        'PiersFooterBox
        '
        Me.PiersFooterBox.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PiersFooterBox.Location = New System.Drawing.Point(2, 2085)
        Me.PiersFooterBox.Name = "PiersFooterBox"
        Me.PiersFooterBox.Size = New System.Drawing.Size(2107, 290)
        Me.PiersFooterBox.TabIndex = 15
        Me.PiersFooterBox.TabStop = True
        '
        'PiersHintLabel
        '
        Me.PiersHintLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.PiersHintLabel.Location = New System.Drawing.Point(2, 2)
        Me.PiersHintLabel.Name = "PiersHintLabel"
        Me.PiersHintLabel.Size = New System.Drawing.Size(2107, 28)
        Me.PiersHintLabel.TabIndex = 2
        Me.PiersHintLabel.Text = "This tab is not necessary for preliminary design of abutments. Please, go to 'pil" & _
    "e layout' form to introduce the design of the bridge foundation."
        '
        'BridgeEditorForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.ClientSize = New System.Drawing.Size(1571, 798)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.MainTabControl)
        Me.ForeColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(67), BinaryResources.GetInt(321), BinaryResources.GetInt(322))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.Name = "BridgeEditorForm"
        Me.ShowIcon = True
        Me.ShowInTaskbar = True
        Me.Text = "Abutment Input Data"
        Me.GirdersTab.ResumeLayout(False)
        CType(Me.GirderGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GirderOptionsBox.ResumeLayout(False)
        Me.GirderTypeBox.ResumeLayout(False)
        Me.GirderTypeBox.PerformLayout()
        Me.ShowOptionsBox.ResumeLayout(False)
        Me.AbutmentsTab.ResumeLayout(False)
        CType(Me.AbutmentGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SpansTab.ResumeLayout(False)
        CType(Me.SpanGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DeckTab.ResumeLayout(False)
        Me.DeckTab.PerformLayout()
        Me.VerticalPreviewBox.ResumeLayout(False)
        CType(Me.VerticalPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.HorizontalPreviewBox.ResumeLayout(False)
        CType(Me.HorizontalPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DeckOptionsBox.ResumeLayout(False)
        Me.DeckOptionsBox.PerformLayout()
        Me.StationGroupBox.ResumeLayout(False)
        Me.StationGroupBox.PerformLayout()
        Me.PierGroupBox.ResumeLayout(False)
        CType(Me.PierGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DeckSettingsBox.ResumeLayout(False)
        Me.DeckSettingsBox.PerformLayout()
        Me.MainTabControl.ResumeLayout(False)
        Me.PiersTab.ResumeLayout(False)
        CType(Me.PiersGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents GirdersTab As System.Windows.Forms.TabPage
    Friend WithEvents GirderGrid As System.Windows.Forms.DataGridView
    Friend WithEvents GirderNameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GirderEditColumn As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents GirderOptionsBox As System.Windows.Forms.GroupBox
    Friend WithEvents AbutmentsTab As System.Windows.Forms.TabPage
    Friend WithEvents AbutmentsFooterBox As System.Windows.Forms.GroupBox
    Friend WithEvents AbutmentsHintLabel As System.Windows.Forms.Label
    Friend WithEvents SpansTab As System.Windows.Forms.TabPage
    Friend WithEvents DeckTab As System.Windows.Forms.TabPage
    Friend WithEvents DeckTitleLabel As System.Windows.Forms.Label
    Friend WithEvents DeckNameBox As System.Windows.Forms.TextBox
    Friend WithEvents MainTabControl As System.Windows.Forms.TabControl
    Friend WithEvents DeckSettingsBox As System.Windows.Forms.GroupBox
    Friend WithEvents DeckSettingsLabel As System.Windows.Forms.Label
    Friend WithEvents ElevationBox As System.Windows.Forms.TextBox
    Friend WithEvents ElevationUnitLabel As System.Windows.Forms.Label
    Friend WithEvents CurvatureBox As System.Windows.Forms.TextBox
    Friend WithEvents LengthBox As System.Windows.Forms.TextBox
    Friend WithEvents DeckHintLabel As System.Windows.Forms.Label
    Friend WithEvents PierGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents PierGrid As System.Windows.Forms.DataGridView
    Friend WithEvents PierNameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PierTypeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AddPierButton As System.Windows.Forms.Button
    Friend WithEvents DeletePierButton As System.Windows.Forms.Button
    Friend WithEvents SpansHintLabel As System.Windows.Forms.Label
    Friend WithEvents SpansFooterBox As System.Windows.Forms.GroupBox
    Friend WithEvents SpanGrid As System.Windows.Forms.DataGridView
    Friend WithEvents SpanNameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SpanEditColumn As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents PiersTab As System.Windows.Forms.TabPage
    Friend WithEvents PiersFooterBox As System.Windows.Forms.GroupBox
    Friend WithEvents PiersHintLabel As System.Windows.Forms.Label
    Friend WithEvents PiersGrid As System.Windows.Forms.DataGridView
    Friend WithEvents PiersNameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PiersEditColumn As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents AbutmentGrid As System.Windows.Forms.DataGridView
    Friend WithEvents AbutmentNameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AbutmentEditColumn As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents GirderTypeBox As System.Windows.Forms.GroupBox
    Friend WithEvents SingleGirderRadio As System.Windows.Forms.RadioButton
    Friend WithEvents GirderCountBox As System.Windows.Forms.TextBox
    Friend WithEvents GirderSpacingBox As System.Windows.Forms.TextBox
    Friend WithEvents MultiGirderRadio As System.Windows.Forms.RadioButton
    Friend WithEvents CustomGirderRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ShowOptionsBox As System.Windows.Forms.GroupBox
    Friend WithEvents ShowLabelsCheck As System.Windows.Forms.CheckBox
    Friend WithEvents ShowGridCheck As System.Windows.Forms.CheckBox
    Friend WithEvents StationLabel As System.Windows.Forms.Label
    Friend WithEvents StationGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents StationBox As System.Windows.Forms.TextBox
    Friend WithEvents StationSymbolLabel As System.Windows.Forms.Label
    Friend WithEvents StationUnitLabel As System.Windows.Forms.Label
    Friend WithEvents StationEndBox As System.Windows.Forms.TextBox
    Friend WithEvents StationStartBox As System.Windows.Forms.TextBox
    Friend WithEvents StationEndSymbolLabel As System.Windows.Forms.Label
    Friend WithEvents StationEndUnitLabel As System.Windows.Forms.Label
    Friend WithEvents StationStartUnitLabel As System.Windows.Forms.Label
    Friend WithEvents StationStartSymbolLabel As System.Windows.Forms.Label
    Friend WithEvents VerticalPreviewBox As System.Windows.Forms.GroupBox
    Friend WithEvents HorizontalPreviewBox As System.Windows.Forms.GroupBox
    Friend WithEvents DeckOptionsBox As System.Windows.Forms.GroupBox
    Friend WithEvents RefreshDeckButton As Elegant.Ui.Button
    Friend WithEvents DeckCheck As System.Windows.Forms.CheckBox
    Friend WithEvents SaveDeckButton As Elegant.Ui.Button
    Friend WithEvents VerticalPreview As System.Windows.Forms.PictureBox
    Friend WithEvents HorizontalPreview As System.Windows.Forms.PictureBox
End Class
