<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FRM_SteadyStateWater3DFEM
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
        Me.ButtonsGroup = New System.Windows.Forms.GroupBox()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.SettingsGroup = New System.Windows.Forms.GroupBox()
        Me.ZMinLabel = New System.Windows.Forms.Label()
        Me.ZMinCombo = New System.Windows.Forms.ComboBox()
        Me.YMaxLabel = New System.Windows.Forms.Label()
        Me.YMaxCombo = New System.Windows.Forms.ComboBox()
        Me.YMinLabel = New System.Windows.Forms.Label()
        Me.YMinCombo = New System.Windows.Forms.ComboBox()
        Me.XMaxLabel = New System.Windows.Forms.Label()
        Me.XMaxCombo = New System.Windows.Forms.ComboBox()
        Me.XMinLabel = New System.Windows.Forms.Label()
        Me.XMinCombo = New System.Windows.Forms.ComboBox()
        Me.ApplyGroup = New System.Windows.Forms.GroupBox()
        Me.SingleStageCombo = New System.Windows.Forms.ComboBox()
        Me.RangePanel = New System.Windows.Forms.Panel()
        Me.ToLabel = New System.Windows.Forms.Label()
        Me.FromLabel = New System.Windows.Forms.Label()
        Me.ToStageCombo = New System.Windows.Forms.ComboBox()
        Me.FromStageCombo = New System.Windows.Forms.ComboBox()
        Me.FromToStageRadio = New System.Windows.Forms.RadioButton()
        Me.SingleStageRadio = New System.Windows.Forms.RadioButton()
        Me.AllStagesRadio = New System.Windows.Forms.RadioButton()
        Me.WaterAnalysisLabel = New System.Windows.Forms.Label()
        Me.WaterAnalysisBox = New System.Windows.Forms.ComboBox()
        Me.ButtonsGroup.SuspendLayout()
        Me.SettingsGroup.SuspendLayout()
        Me.ApplyGroup.SuspendLayout()
        Me.RangePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonsGroup
        '
        Me.ButtonsGroup.Controls.Add(Me.CancelButton)
        Me.ButtonsGroup.Controls.Add(Me.OkButton)
        Me.ButtonsGroup.Dock = CType(NumericConstants.GetInt(3), System.Windows.Forms.DockStyle)
        Me.ButtonsGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(1), NumericConstants.GetInt(2087))
        Me.ButtonsGroup.Name = "GRBX_ButtonPanel"
        Me.ButtonsGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(4544), NumericConstants.GetInt(82))
        Me.ButtonsGroup.TabIndex = NumericConstants.GetInt(1)
        Me.ButtonsGroup.TabStop = NumericConstants.GetInt(1) <> 0
        '
        'CancelButton
        '
        Me.CancelButton.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.CancelButton.Location = New System.Drawing.Point(NumericConstants.GetInt(1559), NumericConstants.GetInt(16))
        Me.CancelButton.Margin = New System.Windows.Forms.Padding(NumericConstants.GetInt(3))
        Me.CancelButton.Name = "BTN_Cancel"
        Me.CancelButton.Size = New System.Drawing.Size(NumericConstants.GetInt(333), NumericConstants.GetInt(69))
        Me.CancelButton.TabIndex = NumericConstants.GetInt(15)
        Me.CancelButton.Text = "Iptal"
        Me.CancelButton.UseVisualStyleBackColor = NumericConstants.GetInt(1) <> 0
        '
        'OkButton
        '
        Me.OkButton.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.OkButton.Location = New System.Drawing.Point(NumericConstants.GetInt(2113), NumericConstants.GetInt(17))
        Me.OkButton.Margin = New System.Windows.Forms.Padding(NumericConstants.GetInt(3))
        Me.OkButton.Name = "BTN_OK"
        Me.OkButton.Size = New System.Drawing.Size(NumericConstants.GetInt(333), NumericConstants.GetInt(69))
        Me.OkButton.TabIndex = NumericConstants.GetInt(2)
        Me.OkButton.Text = "Tamam"
        Me.OkButton.UseVisualStyleBackColor = NumericConstants.GetInt(1) <> 0
        '
        'SettingsGroup
        '
        Me.SettingsGroup.Controls.Add(Me.ZMinLabel)
        Me.SettingsGroup.Controls.Add(Me.ZMinCombo)
        Me.SettingsGroup.Controls.Add(Me.YMaxLabel)
        Me.SettingsGroup.Controls.Add(Me.YMaxCombo)
        Me.SettingsGroup.Controls.Add(Me.YMinLabel)
        Me.SettingsGroup.Controls.Add(Me.YMinCombo)
        Me.SettingsGroup.Controls.Add(Me.XMaxLabel)
        Me.SettingsGroup.Controls.Add(Me.XMaxCombo)
        Me.SettingsGroup.Controls.Add(Me.XMinLabel)
        Me.SettingsGroup.Controls.Add(Me.XMinCombo)
        Me.SettingsGroup.Controls.Add(Me.ApplyGroup)
        Me.SettingsGroup.Controls.Add(Me.WaterAnalysisLabel)
        Me.SettingsGroup.Controls.Add(Me.WaterAnalysisBox)
        Me.SettingsGroup.Dock = CType(NumericConstants.GetInt(16), System.Windows.Forms.DockStyle)
        Me.SettingsGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(1), NumericConstants.GetInt(1))
        Me.SettingsGroup.Name = "GroupBox_Compatibility"
        Me.SettingsGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(4544), NumericConstants.GetInt(2087))
        Me.SettingsGroup.TabIndex = NumericConstants.GetInt(0)
        Me.SettingsGroup.TabStop = NumericConstants.GetInt(1) <> 0
        '
        'ZMinLabel
        '
        Me.ZMinLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.ZMinLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(173), NumericConstants.GetInt(1360))
        Me.ZMinLabel.Margin = New System.Windows.Forms.Padding(NumericConstants.GetInt(3), NumericConstants.GetInt(1), NumericConstants.GetInt(3), NumericConstants.GetInt(1))
        Me.ZMinLabel.Name = "Label21"
        Me.ZMinLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(892), NumericConstants.GetInt(24))
        Me.ZMinLabel.TabIndex = NumericConstants.GetInt(331)
        Me.ZMinLabel.Text = "Zmin (Top) Boundary"
        '
        'ZMinCombo
        '
        Me.ZMinCombo.DropDownStyle = CType(NumericConstants.GetInt(3), System.Windows.Forms.ComboBoxStyle)
        Me.ZMinCombo.FormattingEnabled = NumericConstants.GetInt(0) <> 0
        Dim zMinItems As Object() = New Object(NumericConstants.GetInt(3) - 1) {}
        zMinItems(NumericConstants.GetInt(1)) = "Dirichlet"
        zMinItems(NumericConstants.GetInt(0)) = "Neumann"
        Me.ZMinCombo.Items.AddRange(zMinItems)
        Me.ZMinCombo.Location = New System.Drawing.Point(NumericConstants.GetInt(1520), NumericConstants.GetInt(442))
        Me.ZMinCombo.Name = "CBX_BoundaryZ_Zmin"
        Me.ZMinCombo.Size = New System.Drawing.Size(NumericConstants.GetInt(1101), NumericConstants.GetInt(67))
        Me.ZMinCombo.TabIndex = NumericConstants.GetInt(333)
        '
        'YMaxLabel
        '
        Me.YMaxLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.YMaxLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(173), NumericConstants.GetInt(343))
        Me.YMaxLabel.Margin = New System.Windows.Forms.Padding(NumericConstants.GetInt(3), NumericConstants.GetInt(1), NumericConstants.GetInt(3), NumericConstants.GetInt(1))
        Me.YMaxLabel.Name = "Label20"
        Me.YMaxLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(289), NumericConstants.GetInt(24))
        Me.YMaxLabel.TabIndex = NumericConstants.GetInt(295)
        Me.YMaxLabel.Text = "Xmax-Xmin Surfaces"
        '
        'YMaxCombo
        '
        Me.YMaxCombo.DropDownStyle = CType(NumericConstants.GetInt(3), System.Windows.Forms.ComboBoxStyle)
        Me.YMaxCombo.FormattingEnabled = NumericConstants.GetInt(0) <> 0
        Dim yMaxItems As Object() = New Object(NumericConstants.GetInt(3) - 1) {}
        yMaxItems(NumericConstants.GetInt(1)) = "Dirichlet"
        yMaxItems(NumericConstants.GetInt(0)) = "Neumann"
        Me.YMaxCombo.Items.AddRange(yMaxItems)
        Me.YMaxCombo.Location = New System.Drawing.Point(NumericConstants.GetInt(1520), NumericConstants.GetInt(302))
        Me.YMaxCombo.Name = "CBX_BoundaryX_Ymin"
        Me.YMaxCombo.Size = New System.Drawing.Size(NumericConstants.GetInt(1101), NumericConstants.GetInt(67))
        Me.YMaxCombo.TabIndex = NumericConstants.GetInt(312)
        '
        'YMinLabel
        '
        Me.YMinLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.YMinLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(262), NumericConstants.GetInt(882))
        Me.YMinLabel.Margin = New System.Windows.Forms.Padding(NumericConstants.GetInt(3), NumericConstants.GetInt(1), NumericConstants.GetInt(3), NumericConstants.GetInt(1))
        Me.YMinLabel.Name = "Label19"
        Me.YMinLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(892), NumericConstants.GetInt(24))
        Me.YMinLabel.TabIndex = NumericConstants.GetInt(332)
        Me.YMinLabel.Text = "Ymin Boundary"
        '
        'YMinCombo
        '
        Me.YMinCombo.DropDownStyle = CType(NumericConstants.GetInt(3), System.Windows.Forms.ComboBoxStyle)
        Me.YMinCombo.FormattingEnabled = NumericConstants.GetInt(0) <> 0
        Dim yMinItems As Object() = New Object(NumericConstants.GetInt(3) - 1) {}
        yMinItems(NumericConstants.GetInt(1)) = "Dirichlet"
        yMinItems(NumericConstants.GetInt(0)) = "Neumann"
        Me.YMinCombo.Items.AddRange(yMinItems)
        Me.YMinCombo.Location = New System.Drawing.Point(NumericConstants.GetInt(1520), NumericConstants.GetInt(377))
        Me.YMinCombo.Name = "CBX_BoundaryY_Xmin"
        Me.YMinCombo.Size = New System.Drawing.Size(NumericConstants.GetInt(1101), NumericConstants.GetInt(67))
        Me.YMinCombo.TabIndex = NumericConstants.GetInt(292)
        '
        'XMaxLabel
        '
        Me.XMaxLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.XMaxLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(262), NumericConstants.GetInt(1088))
        Me.XMaxLabel.Margin = New System.Windows.Forms.Padding(NumericConstants.GetInt(3), NumericConstants.GetInt(1), NumericConstants.GetInt(3), NumericConstants.GetInt(1))
        Me.XMaxLabel.Name = "Label18"
        Me.XMaxLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(289), NumericConstants.GetInt(24))
        Me.XMaxLabel.TabIndex = NumericConstants.GetInt(321)
        Me.XMaxLabel.Text = "Zmin-Zmax Surfaces"
        '
        'XMaxCombo
        '
        Me.XMaxCombo.DropDownStyle = CType(NumericConstants.GetInt(3), System.Windows.Forms.ComboBoxStyle)
        Me.XMaxCombo.FormattingEnabled = NumericConstants.GetInt(0) <> 0
        Dim xMaxItems As Object() = New Object(NumericConstants.GetInt(3) - 1) {}
        xMaxItems(NumericConstants.GetInt(1)) = "Dirichlet"
        xMaxItems(NumericConstants.GetInt(0)) = "Neumann"
        Me.XMaxCombo.Items.AddRange(xMaxItems)
        Me.XMaxCombo.Location = New System.Drawing.Point(NumericConstants.GetInt(1520), NumericConstants.GetInt(448))
        Me.XMaxCombo.Name = "CBX_BoundaryZ_Xmax"
        Me.XMaxCombo.Size = New System.Drawing.Size(NumericConstants.GetInt(1101), NumericConstants.GetInt(67))
        Me.XMaxCombo.TabIndex = NumericConstants.GetInt(334)
        '
        'XMinLabel
        '
        Me.XMinLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.XMinLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(262), NumericConstants.GetInt(286))
        Me.XMinLabel.Margin = New System.Windows.Forms.Padding(NumericConstants.GetInt(3), NumericConstants.GetInt(1), NumericConstants.GetInt(3), NumericConstants.GetInt(1))
        Me.XMinLabel.Name = "Label22"
        Me.XMinLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(892), NumericConstants.GetInt(24))
        Me.XMinLabel.TabIndex = NumericConstants.GetInt(291)
        Me.XMinLabel.Text = "Xmin Boundary"
        '
        'XMinCombo
        '
        Me.XMinCombo.DropDownStyle = CType(NumericConstants.GetInt(3), System.Windows.Forms.ComboBoxStyle)
        Me.XMinCombo.FormattingEnabled = NumericConstants.GetInt(0) <> 0
        Dim xMinItems As Object() = New Object(NumericConstants.GetInt(3) - 1) {}
        xMinItems(NumericConstants.GetInt(1)) = "Dirichlet"
        xMinItems(NumericConstants.GetInt(0)) = "Neumann"
        Me.XMinCombo.Items.AddRange(xMinItems)
        Me.XMinCombo.Location = New System.Drawing.Point(NumericConstants.GetInt(1520), NumericConstants.GetInt(290))
        Me.XMinCombo.Name = "CBX_BoundaryY_Ymax"
        Me.XMinCombo.Size = New System.Drawing.Size(NumericConstants.GetInt(1101), NumericConstants.GetInt(67))
        Me.XMinCombo.TabIndex = NumericConstants.GetInt(286)
        '
        'ApplyGroup
        '
        Me.ApplyGroup.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.ApplyGroup.Controls.Add(Me.SingleStageCombo)
        Me.ApplyGroup.Controls.Add(Me.RangePanel)
        Me.ApplyGroup.Controls.Add(Me.FromToStageRadio)
        Me.ApplyGroup.Controls.Add(Me.SingleStageRadio)
        Me.ApplyGroup.Controls.Add(Me.AllStagesRadio)
        Me.ApplyGroup.Dock = CType(NumericConstants.GetInt(3), System.Windows.Forms.DockStyle)
        Me.ApplyGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(2), NumericConstants.GetInt(318))
        Me.ApplyGroup.Name = "GroupBox_ApplyTo"
        Me.ApplyGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(1363), NumericConstants.GetInt(900))
        Me.ApplyGroup.TabIndex = NumericConstants.GetInt(288)
        Me.ApplyGroup.TabStop = NumericConstants.GetInt(1) <> 0
        Me.ApplyGroup.Text = "Uygulanacak Aşamalar"
        '
        'SingleStageCombo
        '
        Me.SingleStageCombo.DropDownStyle = CType(NumericConstants.GetInt(3), System.Windows.Forms.ComboBoxStyle)
        Me.SingleStageCombo.Enabled = NumericConstants.GetInt(1) <> 0
        Me.SingleStageCombo.FormattingEnabled = NumericConstants.GetInt(0) <> 0
        Me.SingleStageCombo.Location = New System.Drawing.Point(NumericConstants.GetInt(307), NumericConstants.GetInt(37))
        Me.SingleStageCombo.Name = "CBX_ApplyTo"
        Me.SingleStageCombo.Size = New System.Drawing.Size(NumericConstants.GetInt(872), NumericConstants.GetInt(67))
        Me.SingleStageCombo.TabIndex = NumericConstants.GetInt(15)
        '
        'RangePanel
        '
        Me.RangePanel.Controls.Add(Me.ToLabel)
        Me.RangePanel.Controls.Add(Me.FromLabel)
        Me.RangePanel.Controls.Add(Me.ToStageCombo)
        Me.RangePanel.Controls.Add(Me.FromStageCombo)
        Me.RangePanel.Enabled = NumericConstants.GetInt(1) <> 0
        Me.RangePanel.Location = New System.Drawing.Point(NumericConstants.GetInt(287), NumericConstants.GetInt(292))
        Me.RangePanel.Name = "PNL_ApplyTo_FromStage_ToStage"
        Me.RangePanel.Size = New System.Drawing.Size(NumericConstants.GetInt(788), NumericConstants.GetInt(54))
        Me.RangePanel.TabIndex = NumericConstants.GetInt(2)
        '
        'ToLabel
        '
        Me.ToLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(2), NumericConstants.GetInt(76))
        Me.ToLabel.Name = "Label12"
        Me.ToLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(344), NumericConstants.GetInt(66))
        Me.ToLabel.TabIndex = NumericConstants.GetInt(19)
        Me.ToLabel.Text = "Son Aşama"
        Me.ToLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'FromLabel
        '
        Me.FromLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(2), NumericConstants.GetInt(2))
        Me.FromLabel.Name = "Label13"
        Me.FromLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(344), NumericConstants.GetInt(66))
        Me.FromLabel.TabIndex = NumericConstants.GetInt(18)
        Me.FromLabel.Text = "İlk Aşama"
        Me.FromLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'ToStageCombo
        '
        Me.ToStageCombo.DropDownStyle = CType(NumericConstants.GetInt(3), System.Windows.Forms.ComboBoxStyle)
        Me.ToStageCombo.FormattingEnabled = NumericConstants.GetInt(0) <> 0
        Me.ToStageCombo.Location = New System.Drawing.Point(NumericConstants.GetInt(830), NumericConstants.GetInt(76))
        Me.ToStageCombo.Name = "CBX_ApplyTo_ToStage"
        Me.ToStageCombo.Size = New System.Drawing.Size(NumericConstants.GetInt(1529), NumericConstants.GetInt(67))
        Me.ToStageCombo.TabIndex = NumericConstants.GetInt(17)
        '
        'FromStageCombo
        '
        Me.FromStageCombo.DropDownStyle = CType(NumericConstants.GetInt(3), System.Windows.Forms.ComboBoxStyle)
        Me.FromStageCombo.FormattingEnabled = NumericConstants.GetInt(0) <> 0
        Me.FromStageCombo.Location = New System.Drawing.Point(NumericConstants.GetInt(830), NumericConstants.GetInt(2))
        Me.FromStageCombo.Name = "CBX_ApplyTo_FromStage"
        Me.FromStageCombo.Size = New System.Drawing.Size(NumericConstants.GetInt(1530), NumericConstants.GetInt(67))
        Me.FromStageCombo.TabIndex = NumericConstants.GetInt(16)
        '
        'FromToStageRadio
        '
        Me.FromToStageRadio.Location = New System.Drawing.Point(NumericConstants.GetInt(17), NumericConstants.GetInt(292))
        Me.FromToStageRadio.Name = "RB_Apply_FromStageToStage"
        Me.FromToStageRadio.Size = New System.Drawing.Size(NumericConstants.GetInt(380), NumericConstants.GetInt(42))
        Me.FromToStageRadio.TabIndex = NumericConstants.GetInt(3)
        Me.FromToStageRadio.Text = "Arasındaki Bütün Aşamalara"
        Me.FromToStageRadio.UseVisualStyleBackColor = NumericConstants.GetInt(0) <> 0
        '
        'SingleStageRadio
        '
        Me.SingleStageRadio.Checked = NumericConstants.GetInt(0) <> 0
        Me.SingleStageRadio.Location = New System.Drawing.Point(NumericConstants.GetInt(17), NumericConstants.GetInt(257))
        Me.SingleStageRadio.Name = "RB_Apply_ToStage"
        Me.SingleStageRadio.Size = New System.Drawing.Size(NumericConstants.GetInt(380), NumericConstants.GetInt(67))
        Me.SingleStageRadio.TabIndex = NumericConstants.GetInt(0)
        Me.SingleStageRadio.TabStop = NumericConstants.GetInt(0) <> 0
        Me.SingleStageRadio.Text = "Seçilen Aşamaya"
        Me.SingleStageRadio.UseVisualStyleBackColor = NumericConstants.GetInt(0) <> 0
        '
        'AllStagesRadio
        '
        Me.AllStagesRadio.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.AllStagesRadio.Location = New System.Drawing.Point(NumericConstants.GetInt(17), NumericConstants.GetInt(66))
        Me.AllStagesRadio.Name = "RB_Apply_All"
        Me.AllStagesRadio.Size = New System.Drawing.Size(NumericConstants.GetInt(35), NumericConstants.GetInt(28))
        Me.AllStagesRadio.TabIndex = NumericConstants.GetInt(1)
        Me.AllStagesRadio.Text = "T"
        Me.AllStagesRadio.UseVisualStyleBackColor = NumericConstants.GetInt(0) <> 0
        '
        'WaterAnalysisLabel
        '
        Me.WaterAnalysisLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.WaterAnalysisLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(72), NumericConstants.GetInt(73))
        Me.WaterAnalysisLabel.Margin = New System.Windows.Forms.Padding(NumericConstants.GetInt(3), NumericConstants.GetInt(1), NumericConstants.GetInt(3), NumericConstants.GetInt(1))
        Me.WaterAnalysisLabel.Name = "Label11"
        Me.WaterAnalysisLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(893), NumericConstants.GetInt(24))
        Me.WaterAnalysisLabel.TabIndex = NumericConstants.GetInt(17)
        Me.WaterAnalysisLabel.Text = "Su Analizleri Yapılır"
        '
        'WaterAnalysisBox
        '
        Me.WaterAnalysisBox.DropDownStyle = CType(NumericConstants.GetInt(3), System.Windows.Forms.ComboBoxStyle)
        Me.WaterAnalysisBox.FormattingEnabled = NumericConstants.GetInt(0) <> 0
        Dim waterAnalysisItems As Object() = New Object(NumericConstants.GetInt(3) - 1) {}
        waterAnalysisItems(NumericConstants.GetInt(1)) = "Evet"
        waterAnalysisItems(NumericConstants.GetInt(0)) = "Hayır"
        Me.WaterAnalysisBox.Items.AddRange(waterAnalysisItems)
        Me.WaterAnalysisBox.Location = New System.Drawing.Point(NumericConstants.GetInt(1520), NumericConstants.GetInt(70))
        Me.WaterAnalysisBox.Name = "CBX_WaterAnalysis"
        Me.WaterAnalysisBox.Size = New System.Drawing.Size(NumericConstants.GetInt(1101), NumericConstants.GetInt(67))
        Me.WaterAnalysisBox.TabIndex = NumericConstants.GetInt(16)
        '
        'FRM_SteadyStateWater3DFEM
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(NumericConstants.GetFloat(4), NumericConstants.GetFloat(11))
        Me.AutoScaleMode = CType(NumericConstants.GetInt(0), System.Windows.Forms.AutoScaleMode)
        Me.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.ClientSize = New System.Drawing.Size(NumericConstants.GetInt(4544), NumericConstants.GetInt(414))
        Me.Controls.Add(Me.SettingsGroup)
        Me.Controls.Add(Me.ButtonsGroup)
        Me.FormBorderStyle = CType(NumericConstants.GetInt(0), System.Windows.Forms.FormBorderStyle)
        Me.MaximizeBox = NumericConstants.GetInt(1) <> 0
        Me.MinimizeBox = NumericConstants.GetInt(1) <> 0
        Me.Name = "PNL_ApplyTo_FromStage_ToStage"
        Me.ShowIcon = NumericConstants.GetInt(1) <> 0
        Me.Text = "Akım Ölçüm Parametreleri Ekle"
        Me.ButtonsGroup.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.SettingsGroup.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.SettingsGroup.PerformLayout()
        Me.ApplyGroup.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.ApplyGroup.PerformLayout()
        Me.RangePanel.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.ResumeLayout(NumericConstants.GetInt(1) <> 0)

    End Sub

    Friend WithEvents ButtonsGroup As GroupBox
    Friend WithEvents SettingsGroup As GroupBox
    Friend Shadows WithEvents CancelButton As Button
    Friend WithEvents OkButton As Button
    Friend WithEvents WaterAnalysisLabel As Label
    Friend WithEvents WaterAnalysisBox As ComboBox
    Friend WithEvents ApplyGroup As GroupBox
    Friend WithEvents SingleStageCombo As ComboBox
    Friend WithEvents RangePanel As Panel
    Friend WithEvents ToLabel As Label
    Friend WithEvents FromLabel As Label
    Friend WithEvents ToStageCombo As ComboBox
    Friend WithEvents FromStageCombo As ComboBox
    Friend WithEvents FromToStageRadio As RadioButton
    Friend WithEvents SingleStageRadio As RadioButton
    Friend WithEvents AllStagesRadio As RadioButton
    Friend WithEvents XMinLabel As Label
    Friend WithEvents XMinCombo As ComboBox
    Friend WithEvents YMaxLabel As Label
    Friend WithEvents YMaxCombo As ComboBox
    Friend WithEvents YMinLabel As Label
    Friend WithEvents YMinCombo As ComboBox
    Friend WithEvents XMaxLabel As Label
    Friend WithEvents XMaxCombo As ComboBox
    Friend WithEvents ZMinLabel As Label
    Friend WithEvents ZMinCombo As ComboBox
End Class
