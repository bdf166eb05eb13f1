<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FRM_WaveSelection
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.WaveGrid = New System.Windows.Forms.DataGridView()
        Me.DescriptionColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.HminColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.HmaxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TminColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FactorColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SecondaryColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TertiaryColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SelectColumn = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.TavgUnitLabel = New System.Windows.Forms.Label()
        Me.TlocLabel = New System.Windows.Forms.Label()
        Me.TlocBox = New System.Windows.Forms.TextBox()
        Me.TpUnitLabel = New System.Windows.Forms.Label()
        Me.TavgLabel = New System.Windows.Forms.Label()
        Me.TavgBox = New System.Windows.Forms.TextBox()
        Me.H110UnitLabel = New System.Windows.Forms.Label()
        Me.T13Label = New System.Windows.Forms.Label()
        Me.T13Box = New System.Windows.Forms.TextBox()
        Me.T13UnitLabel = New System.Windows.Forms.Label()
        Me.TpLabel = New System.Windows.Forms.Label()
        Me.TpBox = New System.Windows.Forms.TextBox()
        Me.TlocUnitLabel = New System.Windows.Forms.Label()
        Me.H110Label = New System.Windows.Forms.Label()
        Me.H110Box = New System.Windows.Forms.TextBox()
        Me.H13UnitLabel = New System.Windows.Forms.Label()
        Me.H13Label = New System.Windows.Forms.Label()
        Me.H13Box = New System.Windows.Forms.TextBox()
        Me.HUnitLabel = New System.Windows.Forms.Label()
        Me.HLabel = New System.Windows.Forms.Label()
        Me.HBox = New System.Windows.Forms.TextBox()
        Me.HsUnitLabel = New System.Windows.Forms.Label()
        Me.HsLabel = New System.Windows.Forms.Label()
        Me.HsBox = New System.Windows.Forms.TextBox()
        Me.ButtonPanel = New Elegant.Ui.Panel()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.OkButton = New Elegant.Ui.Button()
        CType(Me.WaveGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ButtonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'WaveGrid
        '
        Me.WaveGrid.ColumnHeadersHeightSizeMode = CType(BinaryResources.GetInt(3), System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode)
        Me.WaveGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DescriptionColumn, Me.HminColumn, Me.HmaxColumn, Me.TminColumn, Me.FactorColumn, Me.SecondaryColumn, Me.TertiaryColumn, Me.SelectColumn})
        Me.WaveGrid.Dock = CType(BinaryResources.GetInt(2), System.Windows.Forms.DockStyle)
        Me.WaveGrid.Location = New System.Drawing.Point(BinaryResources.GetInt(1), BinaryResources.GetInt(1))
        Me.WaveGrid.Name = "DGV"
        Me.WaveGrid.Size = New System.Drawing.Size(BinaryResources.GetInt(2636), BinaryResources.GetInt(3226))
        Me.WaveGrid.TabIndex = BinaryResources.GetInt(1)
        '
        'DescriptionColumn
        '
        Me.DescriptionColumn.HeaderText = "Descrizione"
        Me.DescriptionColumn.Name = "DataGridViewTextBoxColumn4"
        Me.DescriptionColumn.ReadOnly = BinaryResources.GetInt(0) <> 0
        Me.DescriptionColumn.Width = BinaryResources.GetInt(435)
        '
        'HminColumn
        '
        Me.HminColumn.HeaderText = "Hmin"
        Me.HminColumn.Name = "DataGridViewTextBoxColumn5"
        Me.HminColumn.ReadOnly = BinaryResources.GetInt(0) <> 0
        Me.HminColumn.Width = BinaryResources.GetInt(290)
        '
        'HmaxColumn
        '
        Me.HmaxColumn.HeaderText = "Hmax"
        Me.HmaxColumn.Name = "DataGridViewTextBoxColumn1"
        Me.HmaxColumn.ReadOnly = BinaryResources.GetInt(0) <> 0
        Me.HmaxColumn.Width = BinaryResources.GetInt(290)
        '
        'TminColumn
        '
        Me.TminColumn.HeaderText = "Tmin"
        Me.TminColumn.Name = "DataGridViewTextBoxColumn2"
        Me.TminColumn.ReadOnly = BinaryResources.GetInt(0) <> 0
        Me.TminColumn.Width = BinaryResources.GetInt(290)
        '
        'FactorColumn
        '
        Me.FactorColumn.HeaderText = "f"
        Me.FactorColumn.Name = "DataGridViewTextBoxColumn11"
        Me.FactorColumn.ReadOnly = BinaryResources.GetInt(0) <> 0
        Me.FactorColumn.Width = BinaryResources.GetInt(290)
        '
        'SecondaryColumn
        '
        Me.SecondaryColumn.HeaderText = "e"
        Me.SecondaryColumn.Name = "DataGridViewTextBoxColumn12"
        Me.SecondaryColumn.ReadOnly = BinaryResources.GetInt(0) <> 0
        Me.SecondaryColumn.Width = BinaryResources.GetInt(290)
        '
        'TertiaryColumn
        '
        Me.TertiaryColumn.HeaderText = "g"
        Me.TertiaryColumn.Name = "DataGridViewTextBoxColumn13"
        Me.TertiaryColumn.ReadOnly = BinaryResources.GetInt(0) <> 0
        Me.TertiaryColumn.Width = BinaryResources.GetInt(290)
        '
        'SelectColumn
        '
        Me.SelectColumn.HeaderText = ""
        Me.SelectColumn.Name = "DataGridViewButtonColumn1"
        Me.SelectColumn.Width = BinaryResources.GetInt(290)
        '
        'TavgUnitLabel
        '
        Me.TavgUnitLabel.AutoSize = BinaryResources.GetInt(0) <> 0
        Me.TavgUnitLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(3348), BinaryResources.GetInt(802))
        Me.TavgUnitLabel.Name = "Label21"
        Me.TavgUnitLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(70), BinaryResources.GetInt(24))
        Me.TavgUnitLabel.TabIndex = BinaryResources.GetInt(1099)
        Me.TavgUnitLabel.Text = "[sec]"
        '
        'TlocLabel
        '
        Me.TlocLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(3834), BinaryResources.GetInt(388))
        Me.TlocLabel.Name = "Label18"
        Me.TlocLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(319), BinaryResources.GetInt(42))
        Me.TlocLabel.TabIndex = BinaryResources.GetInt(35)
        Me.TlocLabel.Text = "Layer l"
        Me.TlocLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'TlocBox
        '
        Me.TlocBox.Location = New System.Drawing.Point(BinaryResources.GetInt(3835), BinaryResources.GetInt(388))
        Me.TlocBox.Name = "TB_k_l"
        Me.TlocBox.Size = New System.Drawing.Size(BinaryResources.GetInt(843), BinaryResources.GetInt(42))
        Me.TlocBox.TabIndex = BinaryResources.GetInt(289)
        '
        'TpUnitLabel
        '
        Me.TpUnitLabel.AutoSize = BinaryResources.GetInt(0) <> 0
        Me.TpUnitLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(3348), BinaryResources.GetInt(41))
        Me.TpUnitLabel.Name = "Label20"
        Me.TpUnitLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(70), BinaryResources.GetInt(24))
        Me.TpUnitLabel.TabIndex = BinaryResources.GetInt(908)
        Me.TpUnitLabel.Text = "[sec]"
        '
        'TavgLabel
        '
        Me.TavgLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(3834), BinaryResources.GetInt(456))
        Me.TavgLabel.Name = "Label12"
        Me.TavgLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(319), BinaryResources.GetInt(42))
        Me.TavgLabel.TabIndex = BinaryResources.GetInt(897)
        Me.TavgLabel.Text = "Layer d"
        Me.TavgLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'TavgBox
        '
        Me.TavgBox.Location = New System.Drawing.Point(BinaryResources.GetInt(3835), BinaryResources.GetInt(456))
        Me.TavgBox.Name = "TB_k_d"
        Me.TavgBox.Size = New System.Drawing.Size(BinaryResources.GetInt(843), BinaryResources.GetInt(42))
        Me.TavgBox.TabIndex = BinaryResources.GetInt(892)
        '
        'H110UnitLabel
        '
        Me.H110UnitLabel.AutoSize = BinaryResources.GetInt(0) <> 0
        Me.H110UnitLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(3348), BinaryResources.GetInt(31))
        Me.H110UnitLabel.Name = "Label19"
        Me.H110UnitLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(70), BinaryResources.GetInt(24))
        Me.H110UnitLabel.TabIndex = BinaryResources.GetInt(1082)
        Me.H110UnitLabel.Text = "[sec]"
        '
        'T13Label
        '
        Me.T13Label.Location = New System.Drawing.Point(BinaryResources.GetInt(3308), BinaryResources.GetInt(427))
        Me.T13Label.Name = "Label15"
        Me.T13Label.Size = New System.Drawing.Size(BinaryResources.GetInt(325), BinaryResources.GetInt(42))
        Me.T13Label.TabIndex = BinaryResources.GetInt(403)
        Me.T13Label.Text = "Layer b"
        Me.T13Label.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'T13Box
        '
        Me.T13Box.Location = New System.Drawing.Point(BinaryResources.GetInt(3835), BinaryResources.GetInt(427))
        Me.T13Box.Name = "TB_k_b"
        Me.T13Box.Size = New System.Drawing.Size(BinaryResources.GetInt(843), BinaryResources.GetInt(42))
        Me.T13Box.TabIndex = BinaryResources.GetInt(871)
        '
        'T13UnitLabel
        '
        Me.T13UnitLabel.AutoSize = BinaryResources.GetInt(0) <> 0
        Me.T13UnitLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(3348), BinaryResources.GetInt(1100))
        Me.T13UnitLabel.Name = "Label16"
        Me.T13UnitLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(70), BinaryResources.GetInt(24))
        Me.T13UnitLabel.TabIndex = BinaryResources.GetInt(310)
        Me.T13UnitLabel.Text = "[sec]"
        '
        'TpLabel
        '
        Me.TpLabel.Font = New System.Drawing.Font("Cambria", BinaryResources.GetFloat(10), CType(BinaryResources.GetInt(0), System.Drawing.FontStyle), CType(BinaryResources.GetInt(2), System.Drawing.GraphicsUnit), CByte(BinaryResources.GetInt(1)))
        Me.TpLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(3315), BinaryResources.GetInt(358))
        Me.TpLabel.Name = "Label11"
        Me.TpLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(387), BinaryResources.GetInt(42))
        Me.TpLabel.TabIndex = BinaryResources.GetInt(874)
        Me.TpLabel.Text = "Layer t = tickness massima strato"
        Me.TpLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'TpBox
        '
        Me.TpBox.Location = New System.Drawing.Point(BinaryResources.GetInt(3835), BinaryResources.GetInt(358))
        Me.TpBox.Name = "TB_k_t"
        Me.TpBox.Size = New System.Drawing.Size(BinaryResources.GetInt(843), BinaryResources.GetInt(42))
        Me.TpBox.TabIndex = BinaryResources.GetInt(45)
        '
        'TlocUnitLabel
        '
        Me.TlocUnitLabel.AutoSize = BinaryResources.GetInt(0) <> 0
        Me.TlocUnitLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(3836), BinaryResources.GetInt(375))
        Me.TlocUnitLabel.Name = "Label14"
        Me.TlocUnitLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(71), BinaryResources.GetInt(24))
        Me.TlocUnitLabel.TabIndex = BinaryResources.GetInt(33)
        Me.TlocUnitLabel.Text = "[kN/m3]"
        '
        'H110Label
        '
        Me.H110Label.Location = New System.Drawing.Point(BinaryResources.GetInt(1567), BinaryResources.GetInt(415))
        Me.H110Label.Name = "TB_ze"
        Me.H110Label.Size = New System.Drawing.Size(BinaryResources.GetInt(327), BinaryResources.GetInt(42))
        Me.H110Label.TabIndex = BinaryResources.GetInt(461)
        Me.H110Label.Text = "Z0 = Valore massimo della componente a zero crossing vento"
        Me.H110Label.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'H110Box
        '
        Me.H110Box.Location = New System.Drawing.Point(BinaryResources.GetInt(3837), BinaryResources.GetInt(415))
        Me.H110Box.Name = "Label13"
        Me.H110Box.Size = New System.Drawing.Size(BinaryResources.GetInt(843), BinaryResources.GetInt(42))
        Me.H110Box.TabIndex = BinaryResources.GetInt(374)
        '
        'H13UnitLabel
        '
        Me.H13UnitLabel.AutoSize = BinaryResources.GetInt(0) <> 0
        Me.H13UnitLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(3836), BinaryResources.GetInt(1089))
        Me.H13UnitLabel.Name = "Label6"
        Me.H13UnitLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(71), BinaryResources.GetInt(24))
        Me.H13UnitLabel.TabIndex = BinaryResources.GetInt(843)
        Me.H13UnitLabel.Text = "[kN/m3]"
        '
        'H13Label
        '
        Me.H13Label.Location = New System.Drawing.Point(BinaryResources.GetInt(316), BinaryResources.GetInt(830))
        Me.H13Label.Name = "TB_k_z"
        Me.H13Label.Size = New System.Drawing.Size(BinaryResources.GetInt(324), BinaryResources.GetInt(42))
        Me.H13Label.TabIndex = BinaryResources.GetInt(1087)
        Me.H13Label.Text = "Spre Zo"
        Me.H13Label.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'H13Box
        '
        Me.H13Box.Location = New System.Drawing.Point(BinaryResources.GetInt(3837), BinaryResources.GetInt(830))
        Me.H13Box.Name = "Label9"
        Me.H13Box.Size = New System.Drawing.Size(BinaryResources.GetInt(843), BinaryResources.GetInt(42))
        Me.H13Box.TabIndex = BinaryResources.GetInt(1088)
        '
        'HUnitLabel
        '
        Me.HUnitLabel.AutoSize = BinaryResources.GetInt(0) <> 0
        Me.HUnitLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(3836), BinaryResources.GetInt(292))
        Me.HUnitLabel.Name = "Label10"
        Me.HUnitLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(71), BinaryResources.GetInt(24))
        Me.HUnitLabel.TabIndex = BinaryResources.GetInt(1089)
        Me.HUnitLabel.Text = "[kN/m3]"
        '
        'HLabel
        '
        Me.HLabel.Font = New System.Drawing.Font("Cambria", BinaryResources.GetFloat(10), CType(BinaryResources.GetInt(0), System.Drawing.FontStyle), CType(BinaryResources.GetInt(2), System.Drawing.GraphicsUnit), CByte(BinaryResources.GetInt(1)))
        Me.HLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(3834), BinaryResources.GetInt(286))
        Me.HLabel.Name = "TB_l_l"
        Me.HLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(326), BinaryResources.GetInt(42))
        Me.HLabel.TabIndex = BinaryResources.GetInt(786)
        Me.HLabel.Text = "k Layer l"
        Me.HLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'HBox
        '
        Me.HBox.Location = New System.Drawing.Point(BinaryResources.GetInt(3837), BinaryResources.GetInt(286))
        Me.HBox.Name = "Label7"
        Me.HBox.Size = New System.Drawing.Size(BinaryResources.GetInt(843), BinaryResources.GetInt(42))
        Me.HBox.TabIndex = BinaryResources.GetInt(448)
        '
        'HsUnitLabel
        '
        Me.HsUnitLabel.AutoSize = BinaryResources.GetInt(0) <> 0
        Me.HsUnitLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(3348), BinaryResources.GetInt(24))
        Me.HsUnitLabel.Name = "Label8"
        Me.HsUnitLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(71), BinaryResources.GetInt(24))
        Me.HsUnitLabel.TabIndex = BinaryResources.GetInt(362)
        Me.HsUnitLabel.Text = "[kN/m3]"
        '
        'HsLabel
        '
        Me.HsLabel.Font = New System.Drawing.Font("Cambria", BinaryResources.GetFloat(10), CType(BinaryResources.GetInt(0), System.Drawing.FontStyle), CType(BinaryResources.GetInt(2), System.Drawing.GraphicsUnit), CByte(BinaryResources.GetInt(1)))
        Me.HsLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(3526), BinaryResources.GetInt(20))
        Me.HsLabel.Name = "TB_l_d"
        Me.HsLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(432), BinaryResources.GetInt(42))
        Me.HsLabel.TabIndex = BinaryResources.GetInt(830)
        Me.HsLabel.Text = "K Layer d"
        Me.HsLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'HsBox
        '
        Me.HsBox.Location = New System.Drawing.Point(BinaryResources.GetInt(3835), BinaryResources.GetInt(20))
        Me.HsBox.Name = "Label4"
        Me.HsBox.Size = New System.Drawing.Size(BinaryResources.GetInt(843), BinaryResources.GetInt(42))
        Me.HsBox.TabIndex = BinaryResources.GetInt(305)
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.CancelButton)
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Dock = CType(BinaryResources.GetInt(3), System.Windows.Forms.DockStyle)
        Me.ButtonPanel.Location = New System.Drawing.Point(BinaryResources.GetInt(1), BinaryResources.GetInt(3226))
        Me.ButtonPanel.Name = "Panel1"
        Me.ButtonPanel.Size = New System.Drawing.Size(BinaryResources.GetInt(3360), BinaryResources.GetInt(75))
        Me.ButtonPanel.TabIndex = BinaryResources.GetInt(34)
        Me.ButtonPanel.Text = "Panel1"
        '
        'CancelButton
        '
        Me.CancelButton.Id = "fa55ae15-ff29-483a-a4c1-14d7630c1e89"
        Me.CancelButton.Location = New System.Drawing.Point(BinaryResources.GetInt(3838), BinaryResources.GetInt(17))
        Me.CancelButton.Name = "BTNCancel"
        Me.CancelButton.Size = New System.Drawing.Size(BinaryResources.GetInt(379), BinaryResources.GetInt(69))
        Me.CancelButton.TabIndex = BinaryResources.GetInt(259)
        Me.CancelButton.Text = "Cancel"
        '
        'OkButton
        '
        Me.OkButton.Id = "215c04bd-6212-49f3-b25b-65f83ee1919f"
        Me.OkButton.Location = New System.Drawing.Point(BinaryResources.GetInt(3839), BinaryResources.GetInt(17))
        Me.OkButton.Name = "BTNOk"
        Me.OkButton.Size = New System.Drawing.Size(BinaryResources.GetInt(379), BinaryResources.GetInt(69))
        Me.OkButton.TabIndex = BinaryResources.GetInt(258)
        Me.OkButton.Text = "OK"
        '
        'FRM_WaveSelection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(BinaryResources.GetFloat(4), BinaryResources.GetFloat(11))
        Me.AutoScaleMode = CType(BinaryResources.GetInt(0), System.Windows.Forms.AutoScaleMode)
        Me.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(811), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.ClientSize = New System.Drawing.Size(BinaryResources.GetInt(3360), BinaryResources.GetInt(2144))
        Me.Controls.Add(Me.TavgUnitLabel)
        Me.Controls.Add(Me.TlocLabel)
        Me.Controls.Add(Me.TlocBox)
        Me.Controls.Add(Me.TpUnitLabel)
        Me.Controls.Add(Me.TavgLabel)
        Me.Controls.Add(Me.TavgBox)
        Me.Controls.Add(Me.H110UnitLabel)
        Me.Controls.Add(Me.T13Label)
        Me.Controls.Add(Me.T13Box)
        Me.Controls.Add(Me.T13UnitLabel)
        Me.Controls.Add(Me.TpLabel)
        Me.Controls.Add(Me.TpBox)
        Me.Controls.Add(Me.TlocUnitLabel)
        Me.Controls.Add(Me.H110Label)
        Me.Controls.Add(Me.H110Box)
        Me.Controls.Add(Me.H13UnitLabel)
        Me.Controls.Add(Me.H13Label)
        Me.Controls.Add(Me.H13Box)
        Me.Controls.Add(Me.HUnitLabel)
        Me.Controls.Add(Me.HLabel)
        Me.Controls.Add(Me.HBox)
        Me.Controls.Add(Me.HsUnitLabel)
        Me.Controls.Add(Me.HsLabel)
        Me.Controls.Add(Me.HsBox)
        Me.Controls.Add(Me.WaveGrid)
        Me.Controls.Add(Me.ButtonPanel)
        Me.FormBorderStyle = CType(BinaryResources.GetInt(0), System.Windows.Forms.FormBorderStyle)
        Me.MaximizeBox = BinaryResources.GetInt(1) <> 0
        Me.MinimizeBox = BinaryResources.GetInt(1) <> 0
        Me.Name = "FRM_WaveSelection"
        Me.ShowIcon = BinaryResources.GetInt(1) <> 0
        Me.ShowInTaskbar = BinaryResources.GetInt(1) <> 0
        Me.Text = "AttribuisciMettiCostanteFRM"
        CType(Me.WaveGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ButtonPanel.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        Me.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        Me.PerformLayout()

    End Sub

    Friend WithEvents WaveGrid As DataGridView
    Friend WithEvents TavgUnitLabel As Label
    Friend WithEvents TlocLabel As Label
    Friend WithEvents TlocBox As TextBox
    Friend WithEvents TpUnitLabel As Label
    Friend WithEvents TavgLabel As Label
    Friend WithEvents TavgBox As TextBox
    Friend WithEvents H110UnitLabel As Label
    Friend WithEvents T13Label As Label
    Friend WithEvents T13Box As TextBox
    Friend WithEvents T13UnitLabel As Label
    Friend WithEvents TpLabel As Label
    Friend WithEvents TpBox As TextBox
    Friend WithEvents TlocUnitLabel As Label
    Friend WithEvents H110Label As Label
    Friend WithEvents H110Box As TextBox
    Friend WithEvents H13UnitLabel As Label
    Friend WithEvents H13Label As Label
    Friend WithEvents H13Box As TextBox
    Friend WithEvents HUnitLabel As Label
    Friend WithEvents HLabel As Label
    Friend WithEvents HBox As TextBox
    Friend WithEvents HsUnitLabel As Label
    Friend WithEvents HsLabel As Label
    Friend WithEvents HsBox As TextBox
    Friend WithEvents ButtonPanel As Elegant.Ui.Panel
    Friend WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents DescriptionColumn As DataGridViewTextBoxColumn
    Friend WithEvents HminColumn As DataGridViewTextBoxColumn
    Friend WithEvents HmaxColumn As DataGridViewTextBoxColumn
    Friend WithEvents TminColumn As DataGridViewTextBoxColumn
    Friend WithEvents FactorColumn As DataGridViewTextBoxColumn
    Friend WithEvents SecondaryColumn As DataGridViewTextBoxColumn
    Friend WithEvents TertiaryColumn As DataGridViewTextBoxColumn
    Friend WithEvents SelectColumn As DataGridViewButtonColumn
End Class
