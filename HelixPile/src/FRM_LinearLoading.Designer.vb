<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_LinearLoading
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
    Me.LoadTypeGroup = New System.Windows.Forms.GroupBox()
    Me.EditTimeHistoryButton = New System.Windows.Forms.Button()
    Me.MultiplierLabel = New System.Windows.Forms.Label()
    Me.MultiplierCombo = New System.Windows.Forms.ComboBox()
    Me.DynamicExcitationCheckBox = New System.Windows.Forms.CheckBox()
    Me.ForceTypeCombo = New System.Windows.Forms.ComboBox()
    Me.LoadTypeCombo = New System.Windows.Forms.ComboBox()
    Me.ParametersGroup = New System.Windows.Forms.GroupBox()
    Me.Y1UnitLabel = New System.Windows.Forms.Label()
    Me.X2TextBox = New System.Windows.Forms.TextBox()
    Me.X2Label = New System.Windows.Forms.Label()
    Me.Y2TextBox = New System.Windows.Forms.TextBox()
    Me.X1TextBox = New System.Windows.Forms.TextBox()
    Me.X1Label = New System.Windows.Forms.Label()
    Me.Y1TextBox = New System.Windows.Forms.TextBox()
    Me.Y1Label = New System.Windows.Forms.Label()
    Me.NameTextBox = New System.Windows.Forms.TextBox()
    Me.ButtonPanel = New System.Windows.Forms.Panel()
    Me.OkButton = New System.Windows.Forms.Button()
    Me.FillerPanel = New Elegant.Ui.Panel()
    Me.CancelButton = New System.Windows.Forms.Button()
    Me.StagesGroup = New System.Windows.Forms.GroupBox()
    Me.GridGroup = New System.Windows.Forms.GroupBox()
    Me.StageGrid = New System.Windows.Forms.DataGridView()
    Me.ActiveColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
    Me.FirstValueColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.SecondValueColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.SameAllStagesGroup = New System.Windows.Forms.GroupBox()
    Me.SameAllLabel = New System.Windows.Forms.Label()
    Me.InfoLabel = New System.Windows.Forms.Label()
    Me.SameAllValueTextBox = New System.Windows.Forms.TextBox()
    Me.IsActiveCheckBox = New System.Windows.Forms.CheckBox()
    Me.SameAllStagesCheckBox = New System.Windows.Forms.CheckBox()
    Me.LoadTypeGroup.SuspendLayout()
    Me.ParametersGroup.SuspendLayout()
    Me.ButtonPanel.SuspendLayout()
    Me.StagesGroup.SuspendLayout()
    Me.GridGroup.SuspendLayout()
    CType(Me.StageGrid, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SameAllStagesGroup.SuspendLayout()
    Me.SuspendLayout()
    '
    'LoadTypeGroup
    '
    Me.LoadTypeGroup.Controls.Add(Me.EditTimeHistoryButton)
    Me.LoadTypeGroup.Controls.Add(Me.MultiplierLabel)
    Me.LoadTypeGroup.Controls.Add(Me.MultiplierCombo)
    Me.LoadTypeGroup.Controls.Add(Me.DynamicExcitationCheckBox)
    Me.LoadTypeGroup.Controls.Add(Me.ForceTypeCombo)
    Me.LoadTypeGroup.Controls.Add(Me.LoadTypeCombo)
    Me.LoadTypeGroup.Dock = System.Windows.Forms.DockStyle.Top
    Me.LoadTypeGroup.Location = New System.Drawing.Point(0, 1082)
    Me.LoadTypeGroup.Name = "GroupBox11"
    Me.LoadTypeGroup.Size = New System.Drawing.Size(797, 895)
    Me.LoadTypeGroup.TabIndex = 263
    Me.LoadTypeGroup.TabStop = False
    Me.LoadTypeGroup.Text = "Type"
    '
    'EditTimeHistoryButton
    '
    Me.EditTimeHistoryButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(240, Byte), Integer))
    Me.EditTimeHistoryButton.Location = New System.Drawing.Point(1350, 897)
    Me.EditTimeHistoryButton.Name = "BTN_editTimeHistory"
    Me.EditTimeHistoryButton.Size = New System.Drawing.Size(39, 67)
    Me.EditTimeHistoryButton.TabIndex = 54
    Me.EditTimeHistoryButton.Text = "..."
    Me.EditTimeHistoryButton.UseVisualStyleBackColor = False
    Me.EditTimeHistoryButton.Visible = False
    '
    'MultiplierLabel
    '
    Me.MultiplierLabel.Location = New System.Drawing.Point(28, 289)
    Me.MultiplierLabel.Name = "Label1"
    Me.MultiplierLabel.Size = New System.Drawing.Size(364, 66)
    Me.MultiplierLabel.TabIndex = 262
    Me.MultiplierLabel.Text = "Dynamic Excitation"
    Me.MultiplierLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.MultiplierLabel.Visible = False
    '
    'MultiplierCombo
    '
    Me.MultiplierCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.MultiplierCombo.FormattingEnabled = True
    Me.MultiplierCombo.Location = New System.Drawing.Point(45, 897)
    Me.MultiplierCombo.Name = "CBX_dynamicMultipliers"
    Me.MultiplierCombo.Size = New System.Drawing.Size(829, 67)
    Me.MultiplierCombo.TabIndex = 174
    Me.MultiplierCombo.Visible = False
    '
    'DynamicExcitationCheckBox
    '
    Me.DynamicExcitationCheckBox.AutoSize = True
    Me.DynamicExcitationCheckBox.Location = New System.Drawing.Point(72, 458)
    Me.DynamicExcitationCheckBox.Name = "CHBX_isdynamic"
    Me.DynamicExcitationCheckBox.Size = New System.Drawing.Size(1082, 28)
    Me.DynamicExcitationCheckBox.TabIndex = 261
    Me.DynamicExcitationCheckBox.Text = "IsDynamic"
    Me.DynamicExcitationCheckBox.UseVisualStyleBackColor = True
    '
    'ForceTypeCombo
    '
    Me.ForceTypeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.ForceTypeCombo.FormattingEnabled = True
    Me.ForceTypeCombo.Items.AddRange(New Object() {"Axial", "Lateral y", "Lateral x", "Torsional", "Overturning about y", "Overturning about x"})
    Me.ForceTypeCombo.Location = New System.Drawing.Point(37, 66)
    Me.ForceTypeCombo.Name = "CBX_ForceType"
    Me.ForceTypeCombo.Size = New System.Drawing.Size(1531, 67)
    Me.ForceTypeCombo.TabIndex = 1
    '
    'LoadTypeCombo
    '
    Me.LoadTypeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.LoadTypeCombo.FormattingEnabled = True
    Me.LoadTypeCombo.Location = New System.Drawing.Point(37, 306)
    Me.LoadTypeCombo.Name = "CBX_Type"
    Me.LoadTypeCombo.Size = New System.Drawing.Size(1531, 67)
    Me.LoadTypeCombo.TabIndex = 0
    '
    'ParametersGroup
    '
    Me.ParametersGroup.Controls.Add(Me.Y1UnitLabel)
    Me.ParametersGroup.Controls.Add(Me.X2TextBox)
    Me.ParametersGroup.Controls.Add(Me.X2Label)
    Me.ParametersGroup.Controls.Add(Me.Y2TextBox)
    Me.ParametersGroup.Controls.Add(Me.X1TextBox)
    Me.ParametersGroup.Controls.Add(Me.X1Label)
    Me.ParametersGroup.Controls.Add(Me.Y1TextBox)
    Me.ParametersGroup.Controls.Add(Me.Y1Label)
    Me.ParametersGroup.Controls.Add(Me.NameTextBox)
    Me.ParametersGroup.Dock = System.Windows.Forms.DockStyle.Top
    Me.ParametersGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.ParametersGroup.Location = New System.Drawing.Point(0, 0)
    Me.ParametersGroup.Name = "GroupBox4"
    Me.ParametersGroup.Size = New System.Drawing.Size(797, 1082)
    Me.ParametersGroup.TabIndex = 54
    Me.ParametersGroup.TabStop = False
    Me.ParametersGroup.Text = "Loading Parameters"
    '
    'Y1UnitLabel
    '
    Me.Y1UnitLabel.Location = New System.Drawing.Point(1519, 332)
    Me.Y1UnitLabel.Name = "Label5"
    Me.Y1UnitLabel.Size = New System.Drawing.Size(70, 27)
    Me.Y1UnitLabel.TabIndex = 22
    Me.Y1UnitLabel.Text = "x2 (m)"
    Me.Y1UnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'X2TextBox
    '
    Me.X2TextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.X2TextBox.Location = New System.Drawing.Point(441, 260)
    Me.X2TextBox.Name = "TXT_inc2"
    Me.X2TextBox.Size = New System.Drawing.Size(331, 42)
    Me.X2TextBox.TabIndex = 19
    '
    'X2Label
    '
    Me.X2Label.Location = New System.Drawing.Point(1519, 260)
    Me.X2Label.Name = "Label6"
    Me.X2Label.Size = New System.Drawing.Size(70, 27)
    Me.X2Label.TabIndex = 20
    Me.X2Label.Text = "y2 (m)"
    Me.X2Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'Y2TextBox
    '
    Me.Y2TextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.Y2TextBox.Location = New System.Drawing.Point(441, 292)
    Me.Y2TextBox.Name = "TXT_depth2"
    Me.Y2TextBox.Size = New System.Drawing.Size(331, 42)
    Me.Y2TextBox.TabIndex = 21
    '
    'X1TextBox
    '
    Me.X1TextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.X1TextBox.Location = New System.Drawing.Point(37, 260)
    Me.X1TextBox.Name = "TXT_inc1"
    Me.X1TextBox.Size = New System.Drawing.Size(331, 42)
    Me.X1TextBox.TabIndex = 15
    '
    'X1Label
    '
    Me.X1Label.Location = New System.Drawing.Point(27, 321)
    Me.X1Label.Name = "Label3"
    Me.X1Label.Size = New System.Drawing.Size(70, 27)
    Me.X1Label.TabIndex = 18
    Me.X1Label.Text = "y1 (m)"
    Me.X1Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'Y1TextBox
    '
    Me.Y1TextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.Y1TextBox.Location = New System.Drawing.Point(37, 321)
    Me.Y1TextBox.Name = "TXT_depth1"
    Me.Y1TextBox.Size = New System.Drawing.Size(331, 42)
    Me.Y1TextBox.TabIndex = 17
    '
    'Y1Label
    '
    Me.Y1Label.Location = New System.Drawing.Point(27, 172)
    Me.Y1Label.Name = "Label2"
    Me.Y1Label.Size = New System.Drawing.Size(70, 27)
    Me.Y1Label.TabIndex = 16
    Me.Y1Label.Text = "id"
    Me.Y1Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'NameTextBox
    '
    Me.NameTextBox.Location = New System.Drawing.Point(17, 66)
    Me.NameTextBox.Name = "TXT_Name"
    Me.NameTextBox.Size = New System.Drawing.Size(2271, 42)
    Me.NameTextBox.TabIndex = 0
    '
    'ButtonPanel
    '
    Me.ButtonPanel.Controls.Add(Me.OkButton)
    Me.ButtonPanel.Controls.Add(Me.FillerPanel)
    Me.ButtonPanel.Controls.Add(Me.CancelButton)
    Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.ButtonPanel.Location = New System.Drawing.Point(0, 896)
    Me.ButtonPanel.Name = "Panel1"
    Me.ButtonPanel.Size = New System.Drawing.Size(797, 77)
    Me.ButtonPanel.TabIndex = 306
    '
    'OkButton
    '
    Me.OkButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(240, Byte), Integer))
    Me.OkButton.Dock = System.Windows.Forms.DockStyle.Right
    Me.OkButton.Location = New System.Drawing.Point(62, 0)
    Me.OkButton.Name = "BTNOk"
    Me.OkButton.Size = New System.Drawing.Size(379, 77)
    Me.OkButton.TabIndex = 260
    Me.OkButton.Text = "Ok"
    Me.OkButton.UseVisualStyleBackColor = False
    '
    'FillerPanel
    '
    Me.FillerPanel.Dock = System.Windows.Forms.DockStyle.Right
    Me.FillerPanel.Location = New System.Drawing.Point(1542, 0)
    Me.FillerPanel.Name = "Panel2"
    Me.FillerPanel.Size = New System.Drawing.Size(66, 77)
    Me.FillerPanel.TabIndex = 259
    Me.FillerPanel.Text = "Panel2"
    '
    'CancelButton
    '
    Me.CancelButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(240, Byte), Integer))
    Me.CancelButton.Dock = System.Windows.Forms.DockStyle.Right
    Me.CancelButton.Location = New System.Drawing.Point(1552, 0)
    Me.CancelButton.Name = "BTNCancel"
    Me.CancelButton.Size = New System.Drawing.Size(379, 77)
    Me.CancelButton.TabIndex = 173
    Me.CancelButton.Text = "Cancel"
    Me.CancelButton.UseVisualStyleBackColor = False
    '
    'StagesGroup
    '
    Me.StagesGroup.Controls.Add(Me.GridGroup)
    Me.StagesGroup.Controls.Add(Me.SameAllStagesGroup)
    Me.StagesGroup.Controls.Add(Me.IsActiveCheckBox)
    Me.StagesGroup.Controls.Add(Me.SameAllStagesCheckBox)
    Me.StagesGroup.Dock = System.Windows.Forms.DockStyle.Fill
    Me.StagesGroup.Location = New System.Drawing.Point(0, 847)
    Me.StagesGroup.Name = "GroupBox1"
    Me.StagesGroup.Size = New System.Drawing.Size(797, 891)
    Me.StagesGroup.TabIndex = 304
    Me.StagesGroup.TabStop = False
    Me.StagesGroup.Text = "Values"
    '
    'GridGroup
    '
    Me.GridGroup.Controls.Add(Me.StageGrid)
    Me.GridGroup.Dock = System.Windows.Forms.DockStyle.Fill
    Me.GridGroup.Location = New System.Drawing.Point(3, 389)
    Me.GridGroup.Name = "GroupBox6"
    Me.GridGroup.Size = New System.Drawing.Size(799, 433)
    Me.GridGroup.TabIndex = 261
    Me.GridGroup.TabStop = False
    Me.GridGroup.Text = "Values per stage"
    Me.GridGroup.Visible = False
    '
    'StageGrid
    '
    Me.StageGrid.AllowUserToAddRows = False
    Me.StageGrid.AllowUserToDeleteRows = False
    Me.StageGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
    Me.StageGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ActiveColumn, Me.FirstValueColumn, Me.SecondValueColumn})
    Me.StageGrid.Dock = System.Windows.Forms.DockStyle.Fill
    Me.StageGrid.Location = New System.Drawing.Point(3, 27)
    Me.StageGrid.Name = "DGV_EVPs"
    Me.StageGrid.RowHeadersWidth = 45
    Me.StageGrid.Size = New System.Drawing.Size(2272, 1102)
    Me.StageGrid.TabIndex = 0
    '
    'ActiveColumn
    '
    Me.ActiveColumn.FalseValue = Nothing
    Me.ActiveColumn.HeaderText = "exc"
    Me.ActiveColumn.IndeterminateValue = Nothing
    Me.ActiveColumn.MinimumWidth = 6
    Me.ActiveColumn.Name = "exc"
    Me.ActiveColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
    Me.ActiveColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
    Me.ActiveColumn.TrueValue = Nothing
    Me.ActiveColumn.Width = 290
    '
    'FirstValueColumn
    '
    Me.FirstValueColumn.HeaderText = "q (kN/m)"
    Me.FirstValueColumn.MinimumWidth = 6
    Me.FirstValueColumn.Name = "q"
    Me.FirstValueColumn.Width = 364
    '
    'SecondValueColumn
    '
    Me.SecondValueColumn.HeaderText = "qn (kN/m)"
    Me.SecondValueColumn.MinimumWidth = 6
    Me.SecondValueColumn.Name = "qn"
    Me.SecondValueColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
    Me.SecondValueColumn.Width = 377
    '
    'SameAllStagesGroup
    '
    Me.SameAllStagesGroup.Controls.Add(Me.SameAllLabel)
    Me.SameAllStagesGroup.Controls.Add(Me.InfoLabel)
    Me.SameAllStagesGroup.Controls.Add(Me.SameAllValueTextBox)
    Me.SameAllStagesGroup.Dock = System.Windows.Forms.DockStyle.Top
    Me.SameAllStagesGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.SameAllStagesGroup.Location = New System.Drawing.Point(3, 54)
    Me.SameAllStagesGroup.Name = "GroupBox3"
    Me.SameAllStagesGroup.Size = New System.Drawing.Size(799, 81)
    Me.SameAllStagesGroup.TabIndex = 173
    Me.SameAllStagesGroup.TabStop = False
    Me.SameAllStagesGroup.Text = "Active load within stage:"
    '
    'SameAllLabel
    '
    Me.SameAllLabel.Location = New System.Drawing.Point(17, 25)
    Me.SameAllLabel.Name = "Label4"
    Me.SameAllLabel.Size = New System.Drawing.Size(830, 27)
    Me.SameAllLabel.TabIndex = 3
    Me.SameAllLabel.Text = "&&&&&&"
    Me.SameAllLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'InfoLabel
    '
    Me.InfoLabel.Location = New System.Drawing.Point(430, 23)
    Me.InfoLabel.Name = "Label21"
    Me.InfoLabel.Size = New System.Drawing.Size(77, 27)
    Me.InfoLabel.TabIndex = 16
    Me.InfoLabel.Text = "0"
    Me.InfoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'SameAllValueTextBox
    '
    Me.SameAllValueTextBox.Location = New System.Drawing.Point(374, 23)
    Me.SameAllValueTextBox.Name = "TXT_qActive"
    Me.SameAllValueTextBox.Size = New System.Drawing.Size(291, 42)
    Me.SameAllValueTextBox.TabIndex = 2
    '
    'IsActiveCheckBox
    '
    Me.IsActiveCheckBox.AutoSize = True
    Me.IsActiveCheckBox.Dock = System.Windows.Forms.DockStyle.Top
    Me.IsActiveCheckBox.Location = New System.Drawing.Point(3, 78)
    Me.IsActiveCheckBox.Name = "CHK_qIsActive"
    Me.IsActiveCheckBox.Size = New System.Drawing.Size(799, 28)
    Me.IsActiveCheckBox.TabIndex = 18
    Me.IsActiveCheckBox.Text = "Is Active"
    Me.IsActiveCheckBox.UseVisualStyleBackColor = True
    '
    'SameAllStagesCheckBox
    '
    Me.SameAllStagesCheckBox.AutoSize = True
    Me.SameAllStagesCheckBox.Dock = System.Windows.Forms.DockStyle.Top
    Me.SameAllStagesCheckBox.Location = New System.Drawing.Point(3, 27)
    Me.SameAllStagesCheckBox.Name = "CHK_ApplySameAllStages"
    Me.SameAllStagesCheckBox.Size = New System.Drawing.Size(799, 28)
    Me.SameAllStagesCheckBox.TabIndex = 17
    Me.SameAllStagesCheckBox.Text = "Apply same for all stages"
    Me.SameAllStagesCheckBox.UseVisualStyleBackColor = True
    '
    'FRM_LinearLoading
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(240, Byte), Integer))
    Me.ClientSize = New System.Drawing.Size(797, 1691)
    Me.Controls.Add(Me.StagesGroup)
    Me.Controls.Add(Me.LoadTypeGroup)
    Me.Controls.Add(Me.ParametersGroup)
    Me.Controls.Add(Me.ButtonPanel)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "FRM_LinearLoading"
    Me.ShowIcon = False
    Me.ShowInTaskbar = False
    Me.Text = "Edit Linear Load"
    Me.LoadTypeGroup.ResumeLayout(False)
    Me.LoadTypeGroup.PerformLayout()
    Me.ParametersGroup.ResumeLayout(False)
    Me.ParametersGroup.PerformLayout()
    Me.ButtonPanel.ResumeLayout(False)
    Me.StagesGroup.ResumeLayout(False)
    Me.StagesGroup.PerformLayout()
    Me.GridGroup.ResumeLayout(False)
    CType(Me.StageGrid, System.ComponentModel.ISupportInitialize).EndInit()
    Me.SameAllStagesGroup.ResumeLayout(False)
    Me.SameAllStagesGroup.PerformLayout()
    Me.ResumeLayout(False)

End Sub
    Friend WithEvents LoadTypeGroup As GroupBox
    Friend WithEvents LoadTypeCombo As ComboBox
    Friend WithEvents ParametersGroup As GroupBox
    Friend WithEvents NameTextBox As TextBox
    Friend WithEvents X2TextBox As TextBox
    Friend WithEvents X2Label As Label
    Friend WithEvents Y2TextBox As TextBox
    Friend WithEvents X1TextBox As TextBox
    Friend WithEvents X1Label As Label
    Friend WithEvents Y1TextBox As TextBox
    Friend WithEvents Y1Label As Label
    Friend WithEvents Y1UnitLabel As Label
    Friend WithEvents ButtonPanel As Panel
    Friend WithEvents OkButton As Button
    Friend WithEvents FillerPanel As Elegant.Ui.Panel
    Friend WithEvents CancelButton As Button
    Friend WithEvents StagesGroup As GroupBox
    Friend WithEvents GridGroup As GroupBox
    Friend WithEvents StageGrid As DataGridView
    Friend WithEvents ActiveColumn As DataGridViewCheckBoxColumn
    Friend WithEvents FirstValueColumn As DataGridViewTextBoxColumn
    Friend WithEvents SecondValueColumn As DataGridViewTextBoxColumn
    Friend WithEvents SameAllStagesGroup As GroupBox
    Friend WithEvents SameAllLabel As Label
    Friend WithEvents InfoLabel As Label
    Friend WithEvents SameAllValueTextBox As TextBox
    Friend WithEvents IsActiveCheckBox As CheckBox
    Friend WithEvents SameAllStagesCheckBox As CheckBox
    Friend WithEvents ForceTypeCombo As ComboBox
    Friend WithEvents DynamicExcitationCheckBox As CheckBox
    Friend WithEvents MultiplierLabel As Label
    Friend WithEvents EditTimeHistoryButton As Button
    Friend WithEvents MultiplierCombo As ComboBox
End Class
