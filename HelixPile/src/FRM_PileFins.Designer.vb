<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_PileFins
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.BottomPanel = New System.Windows.Forms.Panel()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.ButtonSpacer = New Elegant.Ui.Panel()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.FinListGroup = New System.Windows.Forms.GroupBox()
        Me.FinListPanel = New System.Windows.Forms.Panel()
        Me.NewButton = New Elegant.Ui.Button()
        Me.ClearAllButton = New Elegant.Ui.Button()
        Me.DeleteButton = New Elegant.Ui.Button()
        Me.FinListBox = New System.Windows.Forms.ListBox()
        Me.DetailsGroup = New System.Windows.Forms.GroupBox()
        Me.PointsGroup = New System.Windows.Forms.GroupBox()
        Me.PointsGrid = New System.Windows.Forms.DataGridView()
        Me.PointXColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PointZColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DimensionsGroup = New System.Windows.Forms.GroupBox()
        Me.LengthTextBox = New System.Windows.Forms.TextBox()
        Me.LengthLabel = New System.Windows.Forms.Label()
        Me.LengthUnitLabel = New System.Windows.Forms.Label()
        Me.DiameterTextBox = New System.Windows.Forms.TextBox()
        Me.DiameterLabel = New System.Windows.Forms.Label()
        Me.HeightUnitLabel = New System.Windows.Forms.Label()
        Me.ProfilePanel = New System.Windows.Forms.Panel()
        Me.SectionPanel = New System.Windows.Forms.Panel()
        Me.WidthTextBox = New System.Windows.Forms.TextBox()
        Me.WidthLabel = New System.Windows.Forms.Label()
        Me.WidthUnitLabel = New System.Windows.Forms.Label()
        Me.SectionTypeLabel = New System.Windows.Forms.Label()
        Me.SectionTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.ProfileTypeLabel = New System.Windows.Forms.Label()
        Me.ProfileTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.PlatesLabel = New System.Windows.Forms.Label()
        Me.PlatesComboBox = New System.Windows.Forms.ComboBox()
        Me.ThicknessLabel = New System.Windows.Forms.Label()
        Me.NameLabel = New System.Windows.Forms.Label()
        Me.NameTextBox = New System.Windows.Forms.TextBox()
        Me.ThicknessTextBox = New System.Windows.Forms.TextBox()
        Me.DiameterUnitLabel = New System.Windows.Forms.Label()
        Me.InputErrors = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.BottomPanel.SuspendLayout()
        Me.FinListGroup.SuspendLayout()
        Me.FinListPanel.SuspendLayout()
        Me.DetailsGroup.SuspendLayout()
        Me.PointsGroup.SuspendLayout()
        CType(Me.PointsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DimensionsGroup.SuspendLayout()
        Me.ProfilePanel.SuspendLayout()
        Me.SectionPanel.SuspendLayout()
        CType(Me.InputErrors, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BottomPanel
        '
        Me.BottomPanel.Controls.Add(Me.OkButton)
        Me.BottomPanel.Controls.Add(Me.ButtonSpacer)
        Me.BottomPanel.Controls.Add(Me.CancelButton)
        Me.BottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BottomPanel.Location = New System.Drawing.Point(0, NumericConstants.GetInt(867))
        Me.BottomPanel.Name = "BottomPanel"
        Me.BottomPanel.Size = New System.Drawing.Size(NumericConstants.GetInt(2244), NumericConstants.GetInt(77))
        Me.BottomPanel.TabIndex = 2
        '
        'OkButton
        '
        Me.OkButton.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.OkButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.OkButton.Location = New System.Drawing.Point(NumericConstants.GetInt(463), 0)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(NumericConstants.GetInt(379), NumericConstants.GetInt(77))
        Me.OkButton.TabIndex = NumericConstants.GetInt(260)
        Me.OkButton.Text = "Ok"
        Me.OkButton.UseVisualStyleBackColor = False
        '
        'ButtonSpacer
        '
        Me.ButtonSpacer.Dock = System.Windows.Forms.DockStyle.Right
        Me.ButtonSpacer.Location = New System.Drawing.Point(NumericConstants.GetInt(2643), 0)
        Me.ButtonSpacer.Name = "ButtonSpacer"
        Me.ButtonSpacer.Size = New System.Drawing.Size(NumericConstants.GetInt(66), NumericConstants.GetInt(77))
        Me.ButtonSpacer.TabIndex = NumericConstants.GetInt(259)
        Me.ButtonSpacer.Text = "ButtonSpacer"
        '
        'CancelButton
        '
        Me.CancelButton.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.CancelButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.CancelButton.Location = New System.Drawing.Point(NumericConstants.GetInt(1364), 0)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(NumericConstants.GetInt(379), NumericConstants.GetInt(77))
        Me.CancelButton.TabIndex = NumericConstants.GetInt(173)
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = False
        '
        'FinListGroup
        '
        Me.FinListGroup.Controls.Add(Me.FinListPanel)
        Me.FinListGroup.Dock = System.Windows.Forms.DockStyle.Left
        Me.FinListGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.FinListGroup.Location = New System.Drawing.Point(0, 0)
        Me.FinListGroup.Name = "FinListGroup"
        Me.FinListGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(442), NumericConstants.GetInt(867))
        Me.FinListGroup.TabIndex = NumericConstants.GetInt(259)
        Me.FinListGroup.TabStop = False
        Me.FinListGroup.Text = "Fins"
        '
        'FinListPanel
        '
        Me.FinListPanel.Controls.Add(Me.NewButton)
        Me.FinListPanel.Controls.Add(Me.ClearAllButton)
        Me.FinListPanel.Controls.Add(Me.DeleteButton)
        Me.FinListPanel.Controls.Add(Me.FinListBox)
        Me.FinListPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FinListPanel.Location = New System.Drawing.Point(3, NumericConstants.GetInt(27))
        Me.FinListPanel.Name = "FinListPanel"
        Me.FinListPanel.Size = New System.Drawing.Size(NumericConstants.GetInt(423), NumericConstants.GetInt(2648))
        Me.FinListPanel.TabIndex = NumericConstants.GetInt(67)
        '
        'NewButton
        '
        Me.NewButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.NewButton.Id = "FRM_PileFinsDlg"
        Me.NewButton.Location = New System.Drawing.Point(0, NumericConstants.GetInt(455))
        Me.NewButton.Name = "NewButton"
        Me.NewButton.Size = New System.Drawing.Size(NumericConstants.GetInt(423), NumericConstants.GetInt(76))
        Me.NewButton.TabIndex = NumericConstants.GetInt(66)
        Me.NewButton.Text = "HSS drill bit in steel"
        Me.NewButton.WordWrap = True
        '
        'ClearAllButton
        '
        Me.ClearAllButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ClearAllButton.Id = "FRM_Config_New1"
        Me.ClearAllButton.Location = New System.Drawing.Point(0, NumericConstants.GetInt(1090))
        Me.ClearAllButton.Name = "ClearAllButton"
        Me.ClearAllButton.Size = New System.Drawing.Size(NumericConstants.GetInt(423), NumericConstants.GetInt(76))
        Me.ClearAllButton.TabIndex = NumericConstants.GetInt(71)
        Me.ClearAllButton.Text = "Clear all tipe hole"
        Me.ClearAllButton.WordWrap = True
        '
        'DeleteButton
        '
        Me.DeleteButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DeleteButton.Id = ""
        Me.DeleteButton.Location = New System.Drawing.Point(0, NumericConstants.GetInt(2088))
        Me.DeleteButton.Name = "DeleteButton"
        Me.DeleteButton.Size = New System.Drawing.Size(NumericConstants.GetInt(423), NumericConstants.GetInt(258))
        Me.DeleteButton.TabIndex = NumericConstants.GetInt(42)
        Me.DeleteButton.Text = "Clear hole list"
        Me.DeleteButton.WordWrap = True
        '
        'FinListBox
        '
        Me.FinListBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FinListBox.FormattingEnabled = True
        Me.FinListBox.Location = New System.Drawing.Point(0, 0)
        Me.FinListBox.Name = "FinListBox"
        Me.FinListBox.Size = New System.Drawing.Size(NumericConstants.GetInt(423), NumericConstants.GetInt(2648))
        Me.FinListBox.TabIndex = NumericConstants.GetInt(28)
        '
        'DetailsGroup
        '
        Me.DetailsGroup.Controls.Add(Me.PointsGroup)
        Me.DetailsGroup.Controls.Add(Me.DimensionsGroup)
        Me.DetailsGroup.Controls.Add(Me.ProfilePanel)
        Me.DetailsGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetailsGroup.Enabled = False
        Me.DetailsGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(442), 0)
        Me.DetailsGroup.Name = "DetailsGroup"
        Me.DetailsGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(3135), NumericConstants.GetInt(867))
        Me.DetailsGroup.TabIndex = NumericConstants.GetInt(260)
        Me.DetailsGroup.TabStop = False
        Me.DetailsGroup.Text = "Fins"
        '
        'PointsGroup
        '
        Me.PointsGroup.Controls.Add(Me.PointsGrid)
        Me.PointsGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PointsGroup.Location = New System.Drawing.Point(3, NumericConstants.GetInt(847))
        Me.PointsGroup.Name = "PointsGroup"
        Me.PointsGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(2650), NumericConstants.GetInt(875))
        Me.PointsGroup.TabIndex = NumericConstants.GetInt(292)
        Me.PointsGroup.TabStop = False
        Me.PointsGroup.Text = "Location"
        Me.PointsGroup.Visible = False
        '
        'PointsGrid
        '
        Me.PointsGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PointsGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PointXColumn, Me.PointZColumn})
        Me.PointsGrid.Dock = System.Windows.Forms.DockStyle.Left
        Me.PointsGrid.Location = New System.Drawing.Point(3, NumericConstants.GetInt(27))
        Me.PointsGrid.Name = "PointsGrid"
        Me.PointsGrid.Size = New System.Drawing.Size(NumericConstants.GetInt(1559), NumericConstants.GetInt(63))
        Me.PointsGrid.TabIndex = 0
        '
        'PointXColumn
        '
        Me.PointXColumn.HeaderText = "X"
        Me.PointXColumn.Name = "PointXColumn"
        Me.PointXColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'PointZColumn
        '
        Me.PointZColumn.HeaderText = "Y"
        Me.PointZColumn.Name = "PointZColumn"
        Me.PointZColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DimensionsGroup
        '
        Me.DimensionsGroup.Controls.Add(Me.LengthTextBox)
        Me.DimensionsGroup.Controls.Add(Me.LengthLabel)
        Me.DimensionsGroup.Controls.Add(Me.LengthUnitLabel)
        Me.DimensionsGroup.Controls.Add(Me.DiameterTextBox)
        Me.DimensionsGroup.Controls.Add(Me.DiameterLabel)
        Me.DimensionsGroup.Controls.Add(Me.HeightUnitLabel)
        Me.DimensionsGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.DimensionsGroup.Location = New System.Drawing.Point(3, NumericConstants.GetInt(450))
        Me.DimensionsGroup.Name = "DimensionsGroup"
        Me.DimensionsGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(2650), NumericConstants.GetInt(379))
        Me.DimensionsGroup.TabIndex = NumericConstants.GetInt(334)
        Me.DimensionsGroup.TabStop = False
        Me.DimensionsGroup.Text = "Fin Dimension"
        '
        'LengthTextBox
        '
        Me.LengthTextBox.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(444), NumericConstants.GetInt(444), NumericConstants.GetInt(169))
        Me.LengthTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt(359), NumericConstants.GetInt(173))
        Me.LengthTextBox.Name = "LengthTextBox"
        Me.LengthTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(293), NumericConstants.GetInt(42))
        Me.LengthTextBox.TabIndex = NumericConstants.GetInt(342)
        '
        'LengthLabel
        '
        Me.LengthLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(20), NumericConstants.GetInt(261))
        Me.LengthLabel.Name = "LengthLabel"
        Me.LengthLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(331), NumericConstants.GetInt(27))
        Me.LengthLabel.TabIndex = NumericConstants.GetInt(290)
        Me.LengthLabel.Text = "Thickness (mm)"
        Me.LengthLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'LengthUnitLabel
        '
        Me.LengthUnitLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(392), NumericConstants.GetInt(262))
        Me.LengthUnitLabel.Name = "LengthUnitLabel"
        Me.LengthUnitLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(77), NumericConstants.GetInt(25))
        Me.LengthUnitLabel.TabIndex = NumericConstants.GetInt(294)
        Me.LengthUnitLabel.Text = "mm"
        '
        'DiameterTextBox
        '
        Me.DiameterTextBox.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(444), NumericConstants.GetInt(444), NumericConstants.GetInt(169))
        Me.DiameterTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt(359), NumericConstants.GetInt(42))
        Me.DiameterTextBox.Name = "DiameterTextBox"
        Me.DiameterTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(293), NumericConstants.GetInt(42))
        Me.DiameterTextBox.TabIndex = NumericConstants.GetInt(296)
        '
        'DiameterLabel
        '
        Me.DiameterLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(20), NumericConstants.GetInt(67))
        Me.DiameterLabel.Name = "DiameterLabel"
        Me.DiameterLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(331), NumericConstants.GetInt(27))
        Me.DiameterLabel.TabIndex = NumericConstants.GetInt(298)
        Me.DiameterLabel.Text = "Y"
        Me.DiameterLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'HeightUnitLabel
        '
        Me.HeightUnitLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(392), NumericConstants.GetInt(69))
        Me.HeightUnitLabel.Name = "HeightUnitLabel"
        Me.HeightUnitLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(77), NumericConstants.GetInt(25))
        Me.HeightUnitLabel.TabIndex = NumericConstants.GetInt(390)
        Me.HeightUnitLabel.Text = "mm"
        '
        'ProfilePanel
        '
        Me.ProfilePanel.Controls.Add(Me.SectionPanel)
        Me.ProfilePanel.Controls.Add(Me.SectionTypeLabel)
        Me.ProfilePanel.Controls.Add(Me.SectionTypeComboBox)
        Me.ProfilePanel.Controls.Add(Me.ProfileTypeLabel)
        Me.ProfilePanel.Controls.Add(Me.ProfileTypeComboBox)
        Me.ProfilePanel.Controls.Add(Me.PlatesLabel)
        Me.ProfilePanel.Controls.Add(Me.PlatesComboBox)
        Me.ProfilePanel.Controls.Add(Me.ThicknessLabel)
        Me.ProfilePanel.Controls.Add(Me.NameLabel)
        Me.ProfilePanel.Controls.Add(Me.NameTextBox)
        Me.ProfilePanel.Controls.Add(Me.ThicknessTextBox)
        Me.ProfilePanel.Controls.Add(Me.DiameterUnitLabel)
        Me.ProfilePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ProfilePanel.Location = New System.Drawing.Point(3, NumericConstants.GetInt(27))
        Me.ProfilePanel.Name = "ProfilePanel"
        Me.ProfilePanel.Size = New System.Drawing.Size(NumericConstants.GetInt(2650), NumericConstants.GetInt(1068))
        Me.ProfilePanel.TabIndex = NumericConstants.GetInt(321)
        '
        'SectionPanel
        '
        Me.SectionPanel.Controls.Add(Me.WidthTextBox)
        Me.SectionPanel.Controls.Add(Me.WidthLabel)
        Me.SectionPanel.Controls.Add(Me.WidthUnitLabel)
        Me.SectionPanel.Location = New System.Drawing.Point(NumericConstants.GetInt(69), NumericConstants.GetInt(313))
        Me.SectionPanel.Name = "SectionPanel"
        Me.SectionPanel.Size = New System.Drawing.Size(NumericConstants.GetInt(1550), NumericConstants.GetInt(77))
        Me.SectionPanel.TabIndex = NumericConstants.GetInt(331)
        Me.SectionPanel.Visible = False
        '
        'WidthTextBox
        '
        Me.WidthTextBox.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(444), NumericConstants.GetInt(444), NumericConstants.GetInt(169))
        Me.WidthTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt(379), 2)
        Me.WidthTextBox.Name = "WidthTextBox"
        Me.WidthTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(293), NumericConstants.GetInt(42))
        Me.WidthTextBox.TabIndex = NumericConstants.GetInt(333)
        '
        'WidthLabel
        '
        Me.WidthLabel.Location = New System.Drawing.Point(0, 5)
        Me.WidthLabel.Name = "WidthLabel"
        Me.WidthLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(312), NumericConstants.GetInt(27))
        Me.WidthLabel.TabIndex = NumericConstants.GetInt(295)
        Me.WidthLabel.Text = "Width (mm)"
        Me.WidthLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'WidthUnitLabel
        '
        Me.WidthUnitLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(1516), 5)
        Me.WidthUnitLabel.Name = "WidthUnitLabel"
        Me.WidthUnitLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(77), NumericConstants.GetInt(25))
        Me.WidthUnitLabel.TabIndex = NumericConstants.GetInt(312)
        Me.WidthUnitLabel.Text = "mm"
        '
        'SectionTypeLabel
        '
        Me.SectionTypeLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(17), NumericConstants.GetInt(843))
        Me.SectionTypeLabel.Name = "SectionTypeLabel"
        Me.SectionTypeLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(830), NumericConstants.GetInt(27))
        Me.SectionTypeLabel.TabIndex = NumericConstants.GetInt(332)
        Me.SectionTypeLabel.Text = "Profile"
        Me.SectionTypeLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'SectionTypeComboBox
        '
        Me.SectionTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SectionTypeComboBox.FormattingEnabled = True
        Me.SectionTypeComboBox.Items.AddRange(New Object() {"Rectangle", "Cicle"})
        Me.SectionTypeComboBox.Location = New System.Drawing.Point(NumericConstants.GetInt(461), NumericConstants.GetInt(448))
        Me.SectionTypeComboBox.Name = "SectionTypeComboBox"
        Me.SectionTypeComboBox.Size = New System.Drawing.Size(NumericConstants.GetInt(1531), NumericConstants.GetInt(67))
        Me.SectionTypeComboBox.TabIndex = NumericConstants.GetInt(292)
        '
        'ProfileTypeLabel
        '
        Me.ProfileTypeLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(17), NumericConstants.GetInt(312))
        Me.ProfileTypeLabel.Name = "ProfileTypeLabel"
        Me.ProfileTypeLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(830), NumericConstants.GetInt(27))
        Me.ProfileTypeLabel.TabIndex = NumericConstants.GetInt(321)
        Me.ProfileTypeLabel.Text = "Type"
        Me.ProfileTypeLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'ProfileTypeComboBox
        '
        Me.ProfileTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ProfileTypeComboBox.FormattingEnabled = True
        Me.ProfileTypeComboBox.Items.AddRange(New Object() {"SIMPLE", "DIRECT/REVERSAL"})
        Me.ProfileTypeComboBox.Location = New System.Drawing.Point(NumericConstants.GetInt(461), NumericConstants.GetInt(291))
        Me.ProfileTypeComboBox.Name = "ProfileTypeComboBox"
        Me.ProfileTypeComboBox.Size = New System.Drawing.Size(NumericConstants.GetInt(1531), NumericConstants.GetInt(67))
        Me.ProfileTypeComboBox.TabIndex = NumericConstants.GetInt(334)
        '
        'PlatesLabel
        '
        Me.PlatesLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(891), NumericConstants.GetInt(257))
        Me.PlatesLabel.Name = "PlatesLabel"
        Me.PlatesLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(830), NumericConstants.GetInt(27))
        Me.PlatesLabel.TabIndex = NumericConstants.GetInt(291)
        Me.PlatesLabel.Text = "Numer Of Fins"
        Me.PlatesLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'PlatesComboBox
        '
        Me.PlatesComboBox.FormattingEnabled = True
        Me.PlatesComboBox.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6"})
        Me.PlatesComboBox.Location = New System.Drawing.Point(NumericConstants.GetInt(1594), NumericConstants.GetInt(82))
        Me.PlatesComboBox.Name = "PlatesComboBox"
        Me.PlatesComboBox.Size = New System.Drawing.Size(NumericConstants.GetInt(895), NumericConstants.GetInt(67))
        Me.PlatesComboBox.TabIndex = NumericConstants.GetInt(286)
        '
        'ThicknessLabel
        '
        Me.ThicknessLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(17), NumericConstants.GetInt(257))
        Me.ThicknessLabel.Name = "ThicknessLabel"
        Me.ThicknessLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(830), NumericConstants.GetInt(27))
        Me.ThicknessLabel.TabIndex = NumericConstants.GetInt(290)
        Me.ThicknessLabel.Text = "Lenght (m)"
        Me.ThicknessLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'NameLabel
        '
        Me.NameLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(42), NumericConstants.GetInt(27))
        Me.NameLabel.Name = "NameLabel"
        Me.NameLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(331), NumericConstants.GetInt(27))
        Me.NameLabel.TabIndex = NumericConstants.GetInt(288)
        Me.NameLabel.Text = "Section"
        Me.NameLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'NameTextBox
        '
        Me.NameTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt(461), NumericConstants.GetInt(23))
        Me.NameTextBox.Name = "NameTextBox"
        Me.NameTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(319), NumericConstants.GetInt(42))
        Me.NameTextBox.TabIndex = NumericConstants.GetInt(293)
        '
        'ThicknessTextBox
        '
        Me.ThicknessTextBox.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(444), NumericConstants.GetInt(444), NumericConstants.GetInt(169))
        Me.ThicknessTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt(461), NumericConstants.GetInt(256))
        Me.ThicknessTextBox.Name = "ThicknessTextBox"
        Me.ThicknessTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(293), NumericConstants.GetInt(42))
        Me.ThicknessTextBox.TabIndex = NumericConstants.GetInt(342)
        '
        'DiameterUnitLabel
        '
        Me.DiameterUnitLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(447), NumericConstants.GetInt(39))
        Me.DiameterUnitLabel.Name = "DiameterUnitLabel"
        Me.DiameterUnitLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(77), NumericConstants.GetInt(25))
        Me.DiameterUnitLabel.TabIndex = NumericConstants.GetInt(294)
        Me.DiameterUnitLabel.Text = "mm"
        '
        'InputErrors
        '
        Me.InputErrors.ContainerControl = Me
        '
        'FRM_PileFins
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(NumericConstants.GetFloat(4), NumericConstants.GetFloat(11))
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(811), NumericConstants.GetInt(319), NumericConstants.GetInt(847))
        Me.ClientSize = New System.Drawing.Size(NumericConstants.GetInt(2244), NumericConstants.GetInt(812))
        Me.Controls.Add(Me.DetailsGroup)
        Me.Controls.Add(Me.FinListGroup)
        Me.Controls.Add(Me.BottomPanel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_PileFins"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Fixity and Freedom of Rotation"
        Me.BottomPanel.ResumeLayout(False)
        Me.FinListGroup.ResumeLayout(False)
        Me.FinListPanel.ResumeLayout(False)
        Me.DetailsGroup.ResumeLayout(False)
        Me.PointsGroup.ResumeLayout(False)
        CType(Me.PointsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DimensionsGroup.ResumeLayout(False)
        Me.DimensionsGroup.PerformLayout()
        Me.ProfilePanel.ResumeLayout(False)
        Me.ProfilePanel.PerformLayout()
        Me.SectionPanel.ResumeLayout(False)
        Me.SectionPanel.PerformLayout()
        CType(Me.InputErrors, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BottomPanel As Panel
    Friend WithEvents OkButton As Button
    Private WithEvents ButtonSpacer As Elegant.Ui.Panel
    Friend Shadows WithEvents CancelButton As Button
    Friend WithEvents FinListGroup As GroupBox
    Friend WithEvents FinListPanel As Panel
    Friend WithEvents NewButton As Elegant.Ui.Button
    Friend WithEvents ClearAllButton As Elegant.Ui.Button
    Friend WithEvents DeleteButton As Elegant.Ui.Button
    Friend WithEvents FinListBox As ListBox
    Friend WithEvents DetailsGroup As GroupBox
    Friend WithEvents NameLabel As Label
    Friend WithEvents NameTextBox As TextBox
    Friend WithEvents ThicknessTextBox As TextBox
    Friend WithEvents ThicknessLabel As Label
    Friend WithEvents DiameterUnitLabel As Label
    Friend WithEvents DiameterTextBox As TextBox
    Friend WithEvents DiameterLabel As Label
    Friend WithEvents HeightUnitLabel As Label
    Friend WithEvents ProfilePanel As Panel
    Friend WithEvents ProfileTypeLabel As Label
    Friend WithEvents ProfileTypeComboBox As ComboBox
    Friend WithEvents PlatesLabel As Label
    Friend WithEvents PlatesComboBox As ComboBox
    Friend WithEvents DimensionsGroup As GroupBox
    Friend WithEvents LengthTextBox As TextBox
    Friend WithEvents LengthLabel As Label
    Friend WithEvents LengthUnitLabel As Label
    Friend WithEvents PointsGroup As GroupBox
    Friend WithEvents PointsGrid As DataGridView
    Friend WithEvents PointXColumn As DataGridViewTextBoxColumn
    Friend WithEvents PointZColumn As DataGridViewTextBoxColumn
    Friend WithEvents InputErrors As ErrorProvider
    Friend WithEvents WidthLabel As Label
    Friend WithEvents WidthTextBox As TextBox
    Friend WithEvents WidthUnitLabel As Label
    Friend WithEvents SectionTypeLabel As Label
    Friend WithEvents SectionTypeComboBox As ComboBox
    Friend WithEvents SectionPanel As Panel
End Class
