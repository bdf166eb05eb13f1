<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_FIN_ARRANGEMENTS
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
        Me.GridGroup = New System.Windows.Forms.GroupBox()
        Me.ArrangementsGrid = New System.Windows.Forms.DataGridView()
        Me.GridButtonPanel = New System.Windows.Forms.Panel()
        Me.AddButton = New Elegant.Ui.Button()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.FooterPanel = New System.Windows.Forms.Panel()
        Me.OkButton = New Elegant.Ui.Button()
        Me.SpacerPanel = New System.Windows.Forms.Panel()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.NameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FlagColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.AngleColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ConfigColumn = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.BrowseColumn = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.GridGroup.SuspendLayout()
        CType(Me.ArrangementsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GridButtonPanel.SuspendLayout()
        Me.FooterPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'GridGroup
        '
        Me.GridGroup.Controls.Add(Me.ArrangementsGrid)
        Me.GridGroup.Controls.Add(Me.GridButtonPanel)
        Me.GridGroup.Controls.Add(Me.TitleLabel)
        Me.GridGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.GridGroup.Location = New System.Drawing.Point(0, 0)
        Me.GridGroup.Name = "GridGroup"
        Me.GridGroup.Size = New System.Drawing.Size(462, 2278)
        Me.GridGroup.TabIndex = 0
        Me.GridGroup.TabStop = False
        Me.GridGroup.Text = "Diseño de Aletamiento"
        '
        'ArrangementsGrid
        '
        Me.ArrangementsGrid.AllowUserToAddRows = False
        Me.ArrangementsGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ArrangementsGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.NameColumn, Me.FlagColumn, Me.AngleColumn, Me.ConfigColumn, Me.BrowseColumn})
        Me.ArrangementsGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ArrangementsGrid.Location = New System.Drawing.Point(3, 75)
        Me.ArrangementsGrid.Name = "ArrangementsGrid"
        Me.ArrangementsGrid.Size = New System.Drawing.Size(2614, 1552)
        Me.ArrangementsGrid.TabIndex = 2
        '
        'GridButtonPanel
        '
        Me.GridButtonPanel.Controls.Add(Me.AddButton)
        Me.GridButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GridButtonPanel.Location = New System.Drawing.Point(3, 2099)
        Me.GridButtonPanel.Name = "GridButtonPanel"
        Me.GridButtonPanel.Size = New System.Drawing.Size(2614, 256)
        Me.GridButtonPanel.TabIndex = 1
        '
        'AddButton
        '
        Me.AddButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.AddButton.Id = "gwz"
        Me.AddButton.Location = New System.Drawing.Point(0, 0)
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Size = New System.Drawing.Size(41, 256)
        Me.AddButton.TabIndex = 263
        Me.AddButton.Text = "+"
        '
        'TitleLabel
        '
        Me.TitleLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TitleLabel.Location = New System.Drawing.Point(3, 27)
        Me.TitleLabel.Name = "TitleLabel"
        Me.TitleLabel.Size = New System.Drawing.Size(2614, 24)
        Me.TitleLabel.TabIndex = 0
        Me.TitleLabel.Text = "Definición de Aletamientos"
        '
        'FooterPanel
        '
        Me.FooterPanel.Controls.Add(Me.OkButton)
        Me.FooterPanel.Controls.Add(Me.SpacerPanel)
        Me.FooterPanel.Controls.Add(Me.CancelButton)
        Me.FooterPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FooterPanel.Location = New System.Drawing.Point(0, 2278)
        Me.FooterPanel.Name = "FooterPanel"
        Me.FooterPanel.Size = New System.Drawing.Size(462, 79)
        Me.FooterPanel.TabIndex = 396
        '
        'OkButton
        '
        Me.OkButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.OkButton.Id = "Button2"
        Me.OkButton.Location = New System.Drawing.Point(2158, 0)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(312, 79)
        Me.OkButton.TabIndex = 54
        Me.OkButton.Text = "Aceptar"
        '
        'SpacerPanel
        '
        Me.SpacerPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.SpacerPanel.Location = New System.Drawing.Point(1078, 0)
        Me.SpacerPanel.Name = "SpacerPanel"
        Me.SpacerPanel.Size = New System.Drawing.Size(77, 79)
        Me.SpacerPanel.TabIndex = 376
        '
        'CancelButton
        '
        Me.CancelButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.CancelButton.Id = "FRM_TCATEG_SET_Cancelar"
        Me.CancelButton.Location = New System.Drawing.Point(2155, 0)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(333, 79)
        Me.CancelButton.TabIndex = 263
        Me.CancelButton.Text = "Cancelar"
        '
        'NameColumn
        '
        Me.NameColumn.HeaderText = "TAG"
        Me.NameColumn.Name = "NameColumn"
        Me.NameColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'FlagColumn
        '
        Me.FlagColumn.FalseValue = "1"
        Me.FlagColumn.HeaderText = "Activo"
        Me.FlagColumn.Name = "FlagColumn"
        Me.FlagColumn.TrueValue = "0"
        '
        'AngleColumn
        '
        Me.AngleColumn.HeaderText = "Teta (°)"
        Me.AngleColumn.Name = "AngleColumn"
        Me.AngleColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ConfigColumn
        '
        Me.ConfigColumn.HeaderText = "Config"
        Me.ConfigColumn.Name = "ConfigColumn"
        '
        'BrowseColumn
        '
        Me.BrowseColumn.HeaderText = "Crear y seleccionar"
        Me.BrowseColumn.Name = "BrowseColumn"
        Me.BrowseColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.BrowseColumn.Text = "+"
        '
        'FRM_FIN_ARRANGEMENTS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(462, 2117)
        Me.Controls.Add(Me.FooterPanel)
        Me.Controls.Add(Me.GridGroup)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_FIN_ARRANGEMENTS"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Aletamientos del Modelo de Pilote"
        Me.GridGroup.ResumeLayout(False)
        CType(Me.ArrangementsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GridButtonPanel.ResumeLayout(False)
        Me.FooterPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GridGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ArrangementsGrid As System.Windows.Forms.DataGridView
    Friend WithEvents GridButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents FooterPanel As System.Windows.Forms.Panel
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents SpacerPanel As System.Windows.Forms.Panel
    Friend Shadows WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents AddButton As Elegant.Ui.Button
    Friend WithEvents NameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FlagColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents AngleColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ConfigColumn As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents BrowseColumn As System.Windows.Forms.DataGridViewButtonColumn
End Class
