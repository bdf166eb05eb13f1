<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_pushoveroptions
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
        Me.CancelButton = New Elegant.Ui.Button()
        Me.OkButton = New Elegant.Ui.Button()
        Me.GridGroupBox = New System.Windows.Forms.GroupBox()
        Me.ValuesGrid = New System.Windows.Forms.DataGridView()
        Me.ValueColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SelectionGroupBox = New System.Windows.Forms.GroupBox()
        Me.SelectionLabel = New System.Windows.Forms.Label()
        Me.SelectionComboBox = New System.Windows.Forms.ComboBox()
        Me.ButtonsGroupBox = New System.Windows.Forms.GroupBox()
        Me.GridGroupBox.SuspendLayout()
        CType(Me.ValuesGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SelectionGroupBox.SuspendLayout()
        Me.ButtonsGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'CancelButton
        '
        Me.CancelButton.Id = "{3}"
        Me.CancelButton.Location = New System.Drawing.Point(NumericConstants.GetInt(2275), NumericConstants.GetInt(66))
        Me.CancelButton.Name = "BTNCancel"
        Me.CancelButton.Size = New System.Drawing.Size(NumericConstants.GetInt(45), NumericConstants.GetInt(74))
        Me.CancelButton.TabIndex = NumericConstants.GetInt(262)
        Me.CancelButton.Text = "Αναίρεση"
        '
        'OkButton
        '
        Me.OkButton.Id = "{4}"
        Me.OkButton.Location = New System.Drawing.Point(NumericConstants.GetInt(1084), NumericConstants.GetInt(66))
        Me.OkButton.Name = "BTNOk"
        Me.OkButton.Size = New System.Drawing.Size(NumericConstants.GetInt(45), NumericConstants.GetInt(74))
        Me.OkButton.TabIndex = NumericConstants.GetInt(174)
        Me.OkButton.Text = "Εντάξει"
        '
        'GridGroupBox
        '
        Me.GridGroupBox.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.GridGroupBox.Controls.Add(Me.ValuesGrid)
        Me.GridGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.GridGroupBox.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.GridGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.GridGroupBox.Margin = New System.Windows.Forms.Padding(NumericConstants.GetInt(15))
        Me.GridGroupBox.Name = "GrBxGeneralPushover"
        Me.GridGroupBox.Padding = New System.Windows.Forms.Padding(NumericConstants.GetInt(15))
        Me.GridGroupBox.Size = New System.Drawing.Size(NumericConstants.GetInt(826), NumericConstants.GetInt(1074))
        Me.GridGroupBox.TabIndex = NumericConstants.GetInt(261)
        Me.GridGroupBox.TabStop = False
        Me.GridGroupBox.Text = "Γενικά Στοιχεία"
        '
        'ValuesGrid
        '
        Me.ValuesGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ValuesGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ValueColumn})
        Me.ValuesGrid.Dock = CType(NumericConstants.GetInt(16), System.Windows.Forms.DockStyle)
        Me.ValuesGrid.Location = New System.Drawing.Point(NumericConstants.GetInt(15), NumericConstants.GetInt(66))
        Me.ValuesGrid.Margin = New System.Windows.Forms.Padding(NumericConstants.GetInt(15))
        Me.ValuesGrid.Name = "DGdi"
        Me.ValuesGrid.RowHeadersWidth = NumericConstants.GetInt(263)
        Me.ValuesGrid.Size = New System.Drawing.Size(NumericConstants.GetInt(1363), NumericConstants.GetInt(1602))
        Me.ValuesGrid.TabIndex = NumericConstants.GetInt(293)
        '
        'ValueColumn
        '
        Me.ValueColumn.HeaderText = "dx"
        Me.ValueColumn.MinimumWidth = NumericConstants.GetInt(17)
        Me.ValueColumn.Name = "ColumnDX"
        Me.ValueColumn.Width = NumericConstants.GetInt(377)
        '
        'SelectionGroupBox
        '
        Me.SelectionGroupBox.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.SelectionGroupBox.Controls.Add(Me.SelectionLabel)
        Me.SelectionGroupBox.Controls.Add(Me.SelectionComboBox)
        Me.SelectionGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.SelectionGroupBox.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.SelectionGroupBox.Location = New System.Drawing.Point(0, NumericConstants.GetInt(1074))
        Me.SelectionGroupBox.Margin = New System.Windows.Forms.Padding(NumericConstants.GetInt(15))
        Me.SelectionGroupBox.Name = "GrBxDispCont"
        Me.SelectionGroupBox.Padding = New System.Windows.Forms.Padding(NumericConstants.GetInt(15))
        Me.SelectionGroupBox.Size = New System.Drawing.Size(NumericConstants.GetInt(826), NumericConstants.GetInt(301))
        Me.SelectionGroupBox.TabIndex = NumericConstants.GetInt(54)
        Me.SelectionGroupBox.TabStop = False
        Me.SelectionGroupBox.Text = "Μοντέλο Διαμόρφωσης Διατομής"
        Me.SelectionGroupBox.Visible = False
        '
        'SelectionLabel
        '
        Me.SelectionLabel.AutoSize = True
        Me.SelectionLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(23), NumericConstants.GetInt(69))
        Me.SelectionLabel.Name = "Label6"
        Me.SelectionLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(293), NumericConstants.GetInt(28))
        Me.SelectionLabel.TabIndex = 1
        Me.SelectionLabel.Text = "Τύπος Διατομής"
        '
        'SelectionComboBox
        '
        Me.SelectionComboBox.FormattingEnabled = True
        Me.SelectionComboBox.Location = New System.Drawing.Point(NumericConstants.GetInt(1524), NumericConstants.GetInt(69))
        Me.SelectionComboBox.Name = "CMBx_DispCont_SectionSize"
        Me.SelectionComboBox.Size = New System.Drawing.Size(NumericConstants.GetInt(287), NumericConstants.GetInt(70))
        Me.SelectionComboBox.TabIndex = 0
        '
        'ButtonsGroupBox
        '
        Me.ButtonsGroupBox.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.ButtonsGroupBox.Controls.Add(Me.OkButton)
        Me.ButtonsGroupBox.Controls.Add(Me.CancelButton)
        Me.ButtonsGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.ButtonsGroupBox.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.ButtonsGroupBox.Location = New System.Drawing.Point(0, NumericConstants.GetInt(2075))
        Me.ButtonsGroupBox.Margin = New System.Windows.Forms.Padding(NumericConstants.GetInt(15))
        Me.ButtonsGroupBox.Name = "GbCtrl"
        Me.ButtonsGroupBox.Padding = New System.Windows.Forms.Padding(NumericConstants.GetInt(15))
        Me.ButtonsGroupBox.Size = New System.Drawing.Size(NumericConstants.GetInt(826), NumericConstants.GetInt(298))
        Me.ButtonsGroupBox.TabIndex = NumericConstants.GetInt(263)
        Me.ButtonsGroupBox.TabStop = False
        '
        'FRM_pushoveroptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(NumericConstants.GetFloat(5), NumericConstants.GetFloat(74))
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.ClientSize = New System.Drawing.Size(NumericConstants.GetInt(826), NumericConstants.GetInt(808))
        Me.Controls.Add(Me.ButtonsGroupBox)
        Me.Controls.Add(Me.SelectionGroupBox)
        Me.Controls.Add(Me.GridGroupBox)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_pushoveroptions"
        Me.ShowIcon = False
        Me.Text = "Ενίσχυση"
        Me.GridGroupBox.ResumeLayout(False)
        CType(Me.ValuesGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SelectionGroupBox.ResumeLayout(False)
        Me.SelectionGroupBox.PerformLayout()
        Me.ButtonsGroupBox.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents GridGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ValuesGrid As System.Windows.Forms.DataGridView
    Friend WithEvents ValueColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SelectionGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents SelectionLabel As System.Windows.Forms.Label
    Friend WithEvents SelectionComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonsGroupBox As System.Windows.Forms.GroupBox
End Class
