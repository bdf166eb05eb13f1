<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_TipResponseFactors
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
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.AllStagesCheckBox = New System.Windows.Forms.CheckBox()
        Me.AllSectionsCheckBox = New System.Windows.Forms.CheckBox()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.OkButton = New Elegant.Ui.Button()
        Me.SpacerPanel = New System.Windows.Forms.Panel()
        Me.FactorsGroupBox = New System.Windows.Forms.GroupBox()
        Me.ConsiderFactorsCheckBox = New System.Windows.Forms.CheckBox()
        Me.FactorsPanel = New System.Windows.Forms.Panel()
        Me.BaseResistanceLabel = New System.Windows.Forms.Label()
        Me.BaseResistanceTextBox = New System.Windows.Forms.TextBox()
        Me.ElasticResponseLabel = New System.Windows.Forms.Label()
        Me.ElasticResponseTextBox = New System.Windows.Forms.TextBox()
        Me.ButtonPanel.SuspendLayout()
        Me.FactorsGroupBox.SuspendLayout()
        Me.FactorsPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Controls.Add(Me.SpacerPanel)
        Me.ButtonPanel.Controls.Add(Me.AllStagesCheckBox)
        Me.ButtonPanel.Controls.Add(Me.AllSectionsCheckBox)
        Me.ButtonPanel.Controls.Add(Me.CancelButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(1, 1096)
        Me.ButtonPanel.Name = "hqq"
        Me.ButtonPanel.Size = New System.Drawing.Size(1363, 80)
        Me.ButtonPanel.TabIndex = 298
        '
        'AllStagesCheckBox
        '
        Me.AllStagesCheckBox.Checked = False
        Me.AllStagesCheckBox.CheckState = System.Windows.Forms.CheckState.Unchecked
        Me.AllStagesCheckBox.Location = New System.Drawing.Point(1101, 18)
        Me.AllStagesCheckBox.Name = "hqt"
        Me.AllStagesCheckBox.Size = New System.Drawing.Size(36, 68)
        Me.AllStagesCheckBox.TabIndex = 293
        Me.AllStagesCheckBox.Text = "."
        '
        'AllSectionsCheckBox
        '
        Me.AllSectionsCheckBox.Location = New System.Drawing.Point(18, 17)
        Me.AllSectionsCheckBox.Name = "hqu"
        Me.AllSectionsCheckBox.Size = New System.Drawing.Size(1519, 68)
        Me.AllSectionsCheckBox.TabIndex = 301
        Me.AllSectionsCheckBox.Text = "."
        '
        'CancelButton
        '
        Me.CancelButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.CancelButton.Id = "newguid_7383"
        Me.CancelButton.Location = New System.Drawing.Point(840, 1)
        Me.CancelButton.Name = "hqv"
        Me.CancelButton.Size = New System.Drawing.Size(333, 80)
        Me.CancelButton.TabIndex = 304
        Me.CancelButton.Text = "Don't change"
        '
        'OkButton
        '
        Me.OkButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.OkButton.Id = "newguid_7382"
        Me.OkButton.Location = New System.Drawing.Point(416, 1)
        Me.OkButton.Name = "hqr"
        Me.OkButton.Size = New System.Drawing.Size(312, 80)
        Me.OkButton.TabIndex = 306
        Me.OkButton.Text = "Set Parameters"
        '
        'SpacerPanel
        '
        Me.SpacerPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.SpacerPanel.Location = New System.Drawing.Point(2275, 1)
        Me.SpacerPanel.Name = "hqs"
        Me.SpacerPanel.Size = New System.Drawing.Size(76, 80)
        Me.SpacerPanel.TabIndex = 390
        '
        'FactorsGroupBox
        '
        Me.FactorsGroupBox.Controls.Add(Me.FactorsPanel)
        Me.FactorsGroupBox.Controls.Add(Me.ConsiderFactorsCheckBox)
        Me.FactorsGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FactorsGroupBox.Location = New System.Drawing.Point(1, 1)
        Me.FactorsGroupBox.Name = "hqw"
        Me.FactorsGroupBox.Size = New System.Drawing.Size(1363, 1096)
        Me.FactorsGroupBox.TabIndex = 296
        Me.FactorsGroupBox.TabStop = True
        Me.FactorsGroupBox.Text = "Enable this option to consider custom tip response factors for this Design Sectio" &
    "n"
        '
        'ConsiderFactorsCheckBox
        '
        Me.ConsiderFactorsCheckBox.AutoSize = False
        Me.ConsiderFactorsCheckBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.ConsiderFactorsCheckBox.Location = New System.Drawing.Point(2, 27)
        Me.ConsiderFactorsCheckBox.Name = "hqx"
        Me.ConsiderFactorsCheckBox.Size = New System.Drawing.Size(2250, 28)
        Me.ConsiderFactorsCheckBox.TabIndex = 1
        Me.ConsiderFactorsCheckBox.Text = "Consider Tip Response Factors:"
        Me.ConsiderFactorsCheckBox.UseVisualStyleBackColor = False
        '
        'FactorsPanel
        '
        Me.FactorsPanel.Controls.Add(Me.ElasticResponseLabel)
        Me.FactorsPanel.Controls.Add(Me.ElasticResponseTextBox)
        Me.FactorsPanel.Controls.Add(Me.BaseResistanceLabel)
        Me.FactorsPanel.Controls.Add(Me.BaseResistanceTextBox)
        Me.FactorsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FactorsPanel.Location = New System.Drawing.Point(2, 78)
        Me.FactorsPanel.Name = "hqy"
        Me.FactorsPanel.Size = New System.Drawing.Size(2250, 892)
        Me.FactorsPanel.TabIndex = 0
        Me.FactorsPanel.Visible = True
        '
        'BaseResistanceLabel
        '
        Me.BaseResistanceLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.BaseResistanceLabel.Location = New System.Drawing.Point(1099, 15)
        Me.BaseResistanceLabel.Name = "hrb"
        Me.BaseResistanceLabel.Size = New System.Drawing.Size(439, 69)
        Me.BaseResistanceLabel.TabIndex = 28
        Me.BaseResistanceLabel.Text = "Maximum Tip Base Resistance:"
        Me.BaseResistanceLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BaseResistanceTextBox
        '
        Me.BaseResistanceTextBox.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(169))
        Me.BaseResistanceTextBox.Location = New System.Drawing.Point(1559, 17)
        Me.BaseResistanceTextBox.Name = "hrc"
        Me.BaseResistanceTextBox.Size = New System.Drawing.Size(312, 42)
        Me.BaseResistanceTextBox.TabIndex = 27
        '
        'ElasticResponseLabel
        '
        Me.ElasticResponseLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.ElasticResponseLabel.Location = New System.Drawing.Point(1099, 76)
        Me.ElasticResponseLabel.Name = "hqz"
        Me.ElasticResponseLabel.Size = New System.Drawing.Size(439, 69)
        Me.ElasticResponseLabel.TabIndex = 66
        Me.ElasticResponseLabel.Text = "Tip Elastic Response:"
        Me.ElasticResponseLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ElasticResponseTextBox
        '
        Me.ElasticResponseTextBox.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(169))
        Me.ElasticResponseTextBox.Location = New System.Drawing.Point(1559, 77)
        Me.ElasticResponseTextBox.Name = "hra"
        Me.ElasticResponseTextBox.Size = New System.Drawing.Size(312, 42)
        Me.ElasticResponseTextBox.TabIndex = 14
        '
        'FRM_TipResponseFactors
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(811), BinaryResources.GetInt(319), BinaryResources.GetInt(847))
        Me.ClientSize = New System.Drawing.Size(1363, 397)
        Me.Controls.Add(Me.FactorsGroupBox)
        Me.Controls.Add(Me.ButtonPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.Name = "FRM_TipResponseFactors"
        Me.ShowIcon = True
        Me.ShowInTaskbar = True
        Me.Text = "Tip Response Factors"
        Me.ButtonPanel.ResumeLayout(False)
        Me.FactorsGroupBox.ResumeLayout(False)
        Me.FactorsGroupBox.PerformLayout()
        Me.FactorsPanel.ResumeLayout(False)
        Me.FactorsPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents SpacerPanel As System.Windows.Forms.Panel
    Friend WithEvents AllStagesCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents AllSectionsCheckBox As System.Windows.Forms.CheckBox
    Friend Shadows WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents FactorsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ConsiderFactorsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents FactorsPanel As System.Windows.Forms.Panel
    Friend WithEvents ElasticResponseLabel As System.Windows.Forms.Label
    Friend WithEvents ElasticResponseTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BaseResistanceLabel As System.Windows.Forms.Label
    Friend WithEvents BaseResistanceTextBox As System.Windows.Forms.TextBox
End Class
