<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FRM_SPT_BearingAnalysisOptions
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
        Me.LayersGroup = New System.Windows.Forms.GroupBox()
        Me.RockPanel = New System.Windows.Forms.Panel()
        Me.RockLabel = New System.Windows.Forms.Label()
        Me.RockValueBox = New System.Windows.Forms.TextBox()
        Me.RockCheckBox = New System.Windows.Forms.CheckBox()
        Me.IgmPanel = New System.Windows.Forms.Panel()
        Me.IgmLabel = New System.Windows.Forms.Label()
        Me.IgmValueBox = New System.Windows.Forms.TextBox()
        Me.IgmCheckBox = New System.Windows.Forms.CheckBox()
        Me.ClaysPanel = New System.Windows.Forms.Panel()
        Me.ClaysLabel = New System.Windows.Forms.Label()
        Me.ClaysValueBox = New System.Windows.Forms.TextBox()
        Me.ClaysCheckBox = New System.Windows.Forms.CheckBox()
        Me.SiltsPanel = New System.Windows.Forms.Panel()
        Me.SiltsLabel = New System.Windows.Forms.Label()
        Me.SiltsValueBox = New System.Windows.Forms.TextBox()
        Me.SiltsCheckBox = New System.Windows.Forms.CheckBox()
        Me.GravelPanel = New System.Windows.Forms.Panel()
        Me.GravelLabel = New System.Windows.Forms.Label()
        Me.GravelValueBox = New System.Windows.Forms.TextBox()
        Me.GravelCheckBox = New System.Windows.Forms.CheckBox()
        Me.SandsPanel = New System.Windows.Forms.Panel()
        Me.SandsLabel = New System.Windows.Forms.Label()
        Me.SandsValueBox = New System.Windows.Forms.TextBox()
        Me.SandsCheckBox = New System.Windows.Forms.CheckBox()
        Me.FirstNoteLabel = New System.Windows.Forms.Label()
        Me.FirstNoteValueBox = New System.Windows.Forms.TextBox()
        Me.SecondaryLabel = New System.Windows.Forms.Label()
        Me.SecondaryValueBox = New System.Windows.Forms.TextBox()
        Me.TertiaryLabel = New System.Windows.Forms.Label()
        Me.TertiaryValueBox = New System.Windows.Forms.TextBox()
        Me.QuaternaryLabel = New System.Windows.Forms.Label()
        Me.QuaternaryValueBox = New System.Windows.Forms.TextBox()
        Me.QuinaryLabel = New System.Windows.Forms.Label()
        Me.QuinaryValueBox = New System.Windows.Forms.TextBox()
        Me.UnitLabel = New System.Windows.Forms.Label()
        Me.PrimaryLabel = New System.Windows.Forms.Label()
        Me.PrimaryValueBox = New System.Windows.Forms.TextBox()
        Me.HeadingLabel = New System.Windows.Forms.Label()
        Me.HeadingValueBox = New System.Windows.Forms.TextBox()
        Me.Gec10Button = New Elegant.Ui.Button()
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.OkButton = New Elegant.Ui.Button()
        Me.ApplyGec8Button = New Elegant.Ui.Button()
        Me.LayersGroup.SuspendLayout()
        Me.RockPanel.SuspendLayout()
        Me.IgmPanel.SuspendLayout()
        Me.ClaysPanel.SuspendLayout()
        Me.SiltsPanel.SuspendLayout()
        Me.GravelPanel.SuspendLayout()
        Me.SandsPanel.SuspendLayout()
        Me.ButtonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'LayersGroup
        '
        Me.LayersGroup.BackColor = System.Drawing.Color.Transparent
        Me.LayersGroup.Controls.Add(Me.RockPanel)
        Me.LayersGroup.Controls.Add(Me.RockCheckBox)
        Me.LayersGroup.Controls.Add(Me.IgmPanel)
        Me.LayersGroup.Controls.Add(Me.IgmCheckBox)
        Me.LayersGroup.Controls.Add(Me.ClaysPanel)
        Me.LayersGroup.Controls.Add(Me.ClaysCheckBox)
        Me.LayersGroup.Controls.Add(Me.SiltsPanel)
        Me.LayersGroup.Controls.Add(Me.SiltsCheckBox)
        Me.LayersGroup.Controls.Add(Me.GravelPanel)
        Me.LayersGroup.Controls.Add(Me.GravelCheckBox)
        Me.LayersGroup.Controls.Add(Me.SandsPanel)
        Me.LayersGroup.Controls.Add(Me.SandsCheckBox)
        Me.LayersGroup.Controls.Add(Me.FirstNoteLabel)
        Me.LayersGroup.Controls.Add(Me.FirstNoteValueBox)
        Me.LayersGroup.Controls.Add(Me.SecondaryLabel)
        Me.LayersGroup.Controls.Add(Me.SecondaryValueBox)
        Me.LayersGroup.Controls.Add(Me.TertiaryLabel)
        Me.LayersGroup.Controls.Add(Me.TertiaryValueBox)
        Me.LayersGroup.Controls.Add(Me.QuaternaryLabel)
        Me.LayersGroup.Controls.Add(Me.QuaternaryValueBox)
        Me.LayersGroup.Controls.Add(Me.QuinaryLabel)
        Me.LayersGroup.Controls.Add(Me.QuinaryValueBox)
        Me.LayersGroup.Controls.Add(Me.UnitLabel)
        Me.LayersGroup.Controls.Add(Me.PrimaryLabel)
        Me.LayersGroup.Controls.Add(Me.PrimaryValueBox)
        Me.LayersGroup.Controls.Add(Me.HeadingLabel)
        Me.LayersGroup.Controls.Add(Me.HeadingValueBox)
        Me.LayersGroup.Dock = System.Windows.Forms.DockStyle.None
        Me.LayersGroup.Location = New System.Drawing.Point(1, 1)
        Me.LayersGroup.Name = "lph"
        Me.LayersGroup.Size = New System.Drawing.Size(5245, 439)
        Me.LayersGroup.TabIndex = 296
        Me.LayersGroup.TabStop = True
        Me.LayersGroup.Text = "SPT Cooefficients"
        '
        'RockPanel
        '
        Me.RockPanel.Controls.Add(Me.RockLabel)
        Me.RockPanel.Controls.Add(Me.RockValueBox)
        Me.RockPanel.Location = New System.Drawing.Point(1585, 1518)
        Me.RockPanel.Name = "lqu"
        Me.RockPanel.Size = New System.Drawing.Size(446, 71)
        Me.RockPanel.TabIndex = 285
        Me.RockPanel.Visible = True
        '
        'RockLabel
        '
        Me.RockLabel.Location = New System.Drawing.Point(334, 2)
        Me.RockLabel.Name = "lqv"
        Me.RockLabel.Size = New System.Drawing.Size(37, 14)
        Me.RockLabel.TabIndex = 306
        Me.RockLabel.Text = "m"
        '
        'RockValueBox
        '
        Me.RockValueBox.Location = New System.Drawing.Point(2, 2)
        Me.RockValueBox.Name = "lqw"
        Me.RockValueBox.Size = New System.Drawing.Size(301, 42)
        Me.RockValueBox.TabIndex = 54
        Me.RockValueBox.Text = "0.3"
        '
        'RockCheckBox
        '
        Me.RockCheckBox.AutoSize = False
        Me.RockCheckBox.Location = New System.Drawing.Point(328, 300)
        Me.RockCheckBox.Name = "lqx"
        Me.RockCheckBox.Size = New System.Drawing.Size(35, 28)
        Me.RockCheckBox.TabIndex = 331
        Me.RockCheckBox.Text = "w"
        Me.RockCheckBox.UseVisualStyleBackColor = False
        '
        'IgmPanel
        '
        Me.IgmPanel.Controls.Add(Me.IgmLabel)
        Me.IgmPanel.Controls.Add(Me.IgmValueBox)
        Me.IgmPanel.Location = New System.Drawing.Point(1585, 895)
        Me.IgmPanel.Name = "lqq"
        Me.IgmPanel.Size = New System.Drawing.Size(446, 71)
        Me.IgmPanel.TabIndex = 333
        Me.IgmPanel.Visible = True
        '
        'IgmLabel
        '
        Me.IgmLabel.Location = New System.Drawing.Point(334, 2)
        Me.IgmLabel.Name = "lqr"
        Me.IgmLabel.Size = New System.Drawing.Size(37, 14)
        Me.IgmLabel.TabIndex = 306
        Me.IgmLabel.Text = "m"
        '
        'IgmValueBox
        '
        Me.IgmValueBox.Location = New System.Drawing.Point(2, 2)
        Me.IgmValueBox.Name = "lqs"
        Me.IgmValueBox.Size = New System.Drawing.Size(301, 42)
        Me.IgmValueBox.TabIndex = 54
        Me.IgmValueBox.Text = "0.3"
        '
        'IgmCheckBox
        '
        Me.IgmCheckBox.AutoSize = False
        Me.IgmCheckBox.Location = New System.Drawing.Point(328, 358)
        Me.IgmCheckBox.Name = "lqt"
        Me.IgmCheckBox.Size = New System.Drawing.Size(35, 28)
        Me.IgmCheckBox.TabIndex = 295
        Me.IgmCheckBox.Text = "w"
        Me.IgmCheckBox.UseVisualStyleBackColor = False
        '
        'ClaysPanel
        '
        Me.ClaysPanel.Controls.Add(Me.ClaysLabel)
        Me.ClaysPanel.Controls.Add(Me.ClaysValueBox)
        Me.ClaysPanel.Location = New System.Drawing.Point(1585, 36)
        Me.ClaysPanel.Name = "lqe"
        Me.ClaysPanel.Size = New System.Drawing.Size(446, 71)
        Me.ClaysPanel.TabIndex = 312
        Me.ClaysPanel.Visible = True
        '
        'ClaysLabel
        '
        Me.ClaysLabel.Location = New System.Drawing.Point(334, 2)
        Me.ClaysLabel.Name = "lqf"
        Me.ClaysLabel.Size = New System.Drawing.Size(37, 14)
        Me.ClaysLabel.TabIndex = 306
        Me.ClaysLabel.Text = "m"
        '
        'ClaysValueBox
        '
        Me.ClaysValueBox.Location = New System.Drawing.Point(2, 2)
        Me.ClaysValueBox.Name = "lqg"
        Me.ClaysValueBox.Size = New System.Drawing.Size(301, 42)
        Me.ClaysValueBox.TabIndex = 54
        Me.ClaysValueBox.Text = "0.3"
        '
        'ClaysCheckBox
        '
        Me.ClaysCheckBox.AutoSize = False
        Me.ClaysCheckBox.Location = New System.Drawing.Point(328, 375)
        Me.ClaysCheckBox.Name = "lqh"
        Me.ClaysCheckBox.Size = New System.Drawing.Size(35, 28)
        Me.ClaysCheckBox.TabIndex = 332
        Me.ClaysCheckBox.Text = "w"
        Me.ClaysCheckBox.UseVisualStyleBackColor = False
        '
        'SiltsPanel
        '
        Me.SiltsPanel.Controls.Add(Me.SiltsLabel)
        Me.SiltsPanel.Controls.Add(Me.SiltsValueBox)
        Me.SiltsPanel.Location = New System.Drawing.Point(1585, 305)
        Me.SiltsPanel.Name = "lqi"
        Me.SiltsPanel.Size = New System.Drawing.Size(446, 71)
        Me.SiltsPanel.TabIndex = 292
        Me.SiltsPanel.Visible = True
        '
        'SiltsLabel
        '
        Me.SiltsLabel.Location = New System.Drawing.Point(334, 2)
        Me.SiltsLabel.Name = "lqj"
        Me.SiltsLabel.Size = New System.Drawing.Size(37, 14)
        Me.SiltsLabel.TabIndex = 306
        Me.SiltsLabel.Text = "m"
        '
        'SiltsValueBox
        '
        Me.SiltsValueBox.Location = New System.Drawing.Point(2, 2)
        Me.SiltsValueBox.Name = "lqk"
        Me.SiltsValueBox.Size = New System.Drawing.Size(301, 42)
        Me.SiltsValueBox.TabIndex = 54
        Me.SiltsValueBox.Text = "0.3"
        '
        'SiltsCheckBox
        '
        Me.SiltsCheckBox.AutoSize = False
        Me.SiltsCheckBox.Location = New System.Drawing.Point(328, 1088)
        Me.SiltsCheckBox.Name = "lql"
        Me.SiltsCheckBox.Size = New System.Drawing.Size(35, 28)
        Me.SiltsCheckBox.TabIndex = 321
        Me.SiltsCheckBox.Text = "w"
        Me.SiltsCheckBox.UseVisualStyleBackColor = False
        '
        'GravelPanel
        '
        Me.GravelPanel.Controls.Add(Me.GravelLabel)
        Me.GravelPanel.Controls.Add(Me.GravelValueBox)
        Me.GravelPanel.Location = New System.Drawing.Point(1585, 334)
        Me.GravelPanel.Name = "lqm"
        Me.GravelPanel.Size = New System.Drawing.Size(446, 71)
        Me.GravelPanel.TabIndex = 334
        Me.GravelPanel.Visible = True
        '
        'GravelLabel
        '
        Me.GravelLabel.Location = New System.Drawing.Point(334, 2)
        Me.GravelLabel.Name = "lqn"
        Me.GravelLabel.Size = New System.Drawing.Size(37, 14)
        Me.GravelLabel.TabIndex = 306
        Me.GravelLabel.Text = "m"
        '
        'GravelValueBox
        '
        Me.GravelValueBox.Location = New System.Drawing.Point(2, 2)
        Me.GravelValueBox.Name = "lqo"
        Me.GravelValueBox.Size = New System.Drawing.Size(301, 42)
        Me.GravelValueBox.TabIndex = 54
        Me.GravelValueBox.Text = "0.3"
        '
        'GravelCheckBox
        '
        Me.GravelCheckBox.AutoSize = False
        Me.GravelCheckBox.Location = New System.Drawing.Point(328, 333)
        Me.GravelCheckBox.Name = "lqp"
        Me.GravelCheckBox.Size = New System.Drawing.Size(35, 28)
        Me.GravelCheckBox.TabIndex = 291
        Me.GravelCheckBox.Text = "w"
        Me.GravelCheckBox.UseVisualStyleBackColor = False
        '
        'SandsPanel
        '
        Me.SandsPanel.Controls.Add(Me.SandsLabel)
        Me.SandsPanel.Controls.Add(Me.SandsValueBox)
        Me.SandsPanel.Location = New System.Drawing.Point(1585, 172)
        Me.SandsPanel.Name = "lqa"
        Me.SandsPanel.Size = New System.Drawing.Size(446, 71)
        Me.SandsPanel.TabIndex = 286
        Me.SandsPanel.Visible = True
        '
        'SandsLabel
        '
        Me.SandsLabel.Location = New System.Drawing.Point(334, 2)
        Me.SandsLabel.Name = "lqb"
        Me.SandsLabel.Size = New System.Drawing.Size(37, 14)
        Me.SandsLabel.TabIndex = 306
        Me.SandsLabel.Text = "m"
        '
        'SandsValueBox
        '
        Me.SandsValueBox.Location = New System.Drawing.Point(2, 2)
        Me.SandsValueBox.Name = "lqc"
        Me.SandsValueBox.Size = New System.Drawing.Size(301, 42)
        Me.SandsValueBox.TabIndex = 54
        Me.SandsValueBox.Text = "0.3"
        '
        'SandsCheckBox
        '
        Me.SandsCheckBox.AutoSize = False
        Me.SandsCheckBox.Location = New System.Drawing.Point(328, 174)
        Me.SandsCheckBox.Name = "lqd"
        Me.SandsCheckBox.Size = New System.Drawing.Size(35, 28)
        Me.SandsCheckBox.TabIndex = 288
        Me.SandsCheckBox.Text = "w"
        Me.SandsCheckBox.UseVisualStyleBackColor = False
        '
        'FirstNoteLabel
        '
        Me.FirstNoteLabel.Font = New System.Drawing.Font("Times New Roman", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(1, Byte))
        Me.FirstNoteLabel.Location = New System.Drawing.Point(23, 334)
        Me.FirstNoteLabel.Name = "lpy"
        Me.FirstNoteLabel.Size = New System.Drawing.Size(373, 68)
        Me.FirstNoteLabel.TabIndex = 342
        Me.FirstNoteLabel.Text = "Effective depths beyond the start of bound layer (d2):"
        Me.FirstNoteLabel.TextAlign = CType(291, System.Drawing.ContentAlignment)
        '
        'FirstNoteValueBox
        '
        Me.FirstNoteValueBox.Location = New System.Drawing.Point(456, 292)
        Me.FirstNoteValueBox.Name = "lpz"
        Me.FirstNoteValueBox.Size = New System.Drawing.Size(301, 42)
        Me.FirstNoteValueBox.TabIndex = 290
        Me.FirstNoteValueBox.Text = "0.3"
        '
        'SecondaryLabel
        '
        Me.SecondaryLabel.Font = New System.Drawing.Font("Times New Roman", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(1, Byte))
        Me.SecondaryLabel.Location = New System.Drawing.Point(23, 450)
        Me.SecondaryLabel.Name = "lpn"
        Me.SecondaryLabel.Size = New System.Drawing.Size(373, 68)
        Me.SecondaryLabel.TabIndex = 294
        Me.SecondaryLabel.Text = "Effective depths beyond the start of bound layer (d3):"
        Me.SecondaryLabel.TextAlign = CType(291, System.Drawing.ContentAlignment)
        '
        'SecondaryValueBox
        '
        Me.SecondaryValueBox.Location = New System.Drawing.Point(456, 427)
        Me.SecondaryValueBox.Name = "lpo"
        Me.SecondaryValueBox.Size = New System.Drawing.Size(301, 42)
        Me.SecondaryValueBox.TabIndex = 296
        Me.SecondaryValueBox.Text = "0.3"
        '
        'TertiaryLabel
        '
        Me.TertiaryLabel.Font = New System.Drawing.Font("Times New Roman", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(1, Byte))
        Me.TertiaryLabel.Location = New System.Drawing.Point(23, 1096)
        Me.TertiaryLabel.Name = "lpp"
        Me.TertiaryLabel.Size = New System.Drawing.Size(373, 68)
        Me.TertiaryLabel.TabIndex = 298
        Me.TertiaryLabel.Text = "Pipe-Soil interface friction angle:"
        Me.TertiaryLabel.TextAlign = CType(291, System.Drawing.ContentAlignment)
        '
        'TertiaryValueBox
        '
        Me.TertiaryValueBox.Location = New System.Drawing.Point(456, 358)
        Me.TertiaryValueBox.Name = "lpq"
        Me.TertiaryValueBox.Size = New System.Drawing.Size(301, 42)
        Me.TertiaryValueBox.TabIndex = 390
        Me.TertiaryValueBox.Text = "0.3"
        '
        'QuaternaryLabel
        '
        Me.QuaternaryLabel.Font = New System.Drawing.Font("Times New Roman", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(1, Byte))
        Me.QuaternaryLabel.Location = New System.Drawing.Point(23, 415)
        Me.QuaternaryLabel.Name = "lpr"
        Me.QuaternaryLabel.Size = New System.Drawing.Size(373, 68)
        Me.QuaternaryLabel.TabIndex = 293
        Me.QuaternaryLabel.Text = "Effective depths beyond the start of bound layer (d1):"
        Me.QuaternaryLabel.TextAlign = CType(291, System.Drawing.ContentAlignment)
        '
        'QuaternaryValueBox
        '
        Me.QuaternaryValueBox.Location = New System.Drawing.Point(456, 313)
        Me.QuaternaryValueBox.Name = "lps"
        Me.QuaternaryValueBox.Size = New System.Drawing.Size(301, 42)
        Me.QuaternaryValueBox.TabIndex = 301
        Me.QuaternaryValueBox.Text = "0.3"
        '
        'QuinaryLabel
        '
        Me.QuinaryLabel.Font = New System.Drawing.Font("Times New Roman", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(1, Byte))
        Me.QuinaryLabel.Location = New System.Drawing.Point(23, 830)
        Me.QuinaryLabel.Name = "lpt"
        Me.QuinaryLabel.Size = New System.Drawing.Size(373, 68)
        Me.QuinaryLabel.TabIndex = 304
        Me.QuinaryLabel.Text = "Silt bearing layer shear strength N:"
        Me.QuinaryLabel.TextAlign = CType(291, System.Drawing.ContentAlignment)
        '
        'QuinaryValueBox
        '
        Me.QuinaryValueBox.Location = New System.Drawing.Point(456, 362)
        Me.QuinaryValueBox.Name = "lpu"
        Me.QuinaryValueBox.Size = New System.Drawing.Size(301, 42)
        Me.QuinaryValueBox.TabIndex = 306
        Me.QuinaryValueBox.Text = "0.3"
        '
        'UnitLabel
        '
        Me.UnitLabel.Location = New System.Drawing.Point(387, 66)
        Me.UnitLabel.Name = "lpi"
        Me.UnitLabel.Size = New System.Drawing.Size(37, 14)
        Me.UnitLabel.TabIndex = 263
        Me.UnitLabel.Text = "m"
        '
        'PrimaryLabel
        '
        Me.PrimaryLabel.Font = New System.Drawing.Font("Times New Roman", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(1, Byte))
        Me.PrimaryLabel.Location = New System.Drawing.Point(17, 258)
        Me.PrimaryLabel.Name = "lpj"
        Me.PrimaryLabel.Size = New System.Drawing.Size(381, 68)
        Me.PrimaryLabel.TabIndex = 54
        Me.PrimaryLabel.Text = "Effective depths beyond the start of bound layer (d4):"
        Me.PrimaryLabel.TextAlign = CType(291, System.Drawing.ContentAlignment)
        '
        'PrimaryValueBox
        '
        Me.PrimaryValueBox.Location = New System.Drawing.Point(456, 260)
        Me.PrimaryValueBox.Name = "lpk"
        Me.PrimaryValueBox.Size = New System.Drawing.Size(301, 42)
        Me.PrimaryValueBox.TabIndex = 262
        Me.PrimaryValueBox.Text = "0.3"
        '
        'HeadingLabel
        '
        Me.HeadingLabel.Font = New System.Drawing.Font("Times New Roman", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(3, Byte))
        Me.HeadingLabel.Location = New System.Drawing.Point(312, 28)
        Me.HeadingLabel.Name = "lpl"
        Me.HeadingLabel.Size = New System.Drawing.Size(468, 68)
        Me.HeadingLabel.TabIndex = 174
        Me.HeadingLabel.Text = "Pipe diameter:"
        Me.HeadingLabel.TextAlign = CType(291, System.Drawing.ContentAlignment)
        '
        'HeadingValueBox
        '
        Me.HeadingValueBox.Location = New System.Drawing.Point(456, 14)
        Me.HeadingValueBox.Name = "lpm"
        Me.HeadingValueBox.Size = New System.Drawing.Size(301, 42)
        Me.HeadingValueBox.TabIndex = 261
        Me.HeadingValueBox.Text = "0.3"
        '
        'Gec10Button
        '
        Me.Gec10Button.Id = "{284EF818-37A0-443E-8FD9-F48E31E2FB40}"
        Me.Gec10Button.Location = New System.Drawing.Point(328, 1098)
        Me.Gec10Button.Name = "lqy"
        Me.Gec10Button.Size = New System.Drawing.Size(1084, 173)
        Me.Gec10Button.TabIndex = 363
        Me.Gec10Button.Text = "Results Using the Coefficients for Similar Soils (FHWA GEC10)"
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.CancelButton)
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.ButtonPanel.Location = New System.Drawing.Point(1, 416)
        Me.ButtonPanel.Name = "lpv"
        Me.ButtonPanel.Size = New System.Drawing.Size(5245, 75)
        Me.ButtonPanel.TabIndex = 294
        '
        'CancelButton
        '
        Me.CancelButton.Id = "{0743B003-2461-4EE1-8877-FF22A2210BD1}"
        Me.CancelButton.Location = New System.Drawing.Point(1576, 15)
        Me.CancelButton.Name = "lpw"
        Me.CancelButton.Size = New System.Drawing.Size(333, 69)
        Me.CancelButton.TabIndex = 304
        Me.CancelButton.Text = "Cancel "
        '
        'OkButton
        '
        Me.OkButton.Id = "{E59E97C5-BC11-4F27-8AC6-74360DA8FC7B}"
        Me.OkButton.Location = New System.Drawing.Point(2077, 15)
        Me.OkButton.Name = "lpx"
        Me.OkButton.Size = New System.Drawing.Size(312, 69)
        Me.OkButton.TabIndex = 306
        Me.OkButton.Text = "Updtae Model"
        '
        'ApplyGec8Button
        '
        Me.ApplyGec8Button.Id = "{4387B48E-1A8A-4584-8F81-8FF651DBAEA3}"
        Me.ApplyGec8Button.Location = New System.Drawing.Point(25, 1098)
        Me.ApplyGec8Button.Name = "lqz"
        Me.ApplyGec8Button.Size = New System.Drawing.Size(444, 173)
        Me.ApplyGec8Button.TabIndex = 379
        Me.ApplyGec8Button.Text = "Results Using the Soil Properties of the Suspected Soil or Silty Clay (FHWA GEC8)" &
    ""
        Me.ApplyGec8Button.WordWrap = False
        '
        'FRM_SPT_BearingAnalysisOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(318, 319, 320)
        Me.ClientSize = New System.Drawing.Size(5245, 3274)
        Me.Controls.Add(Me.ApplyGec8Button)
        Me.Controls.Add(Me.Gec10Button)
        Me.Controls.Add(Me.ButtonPanel)
        Me.Controls.Add(Me.LayersGroup)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.Name = "FRM_SPT_BearingAnalysisOptions"
        Me.ShowIcon = True
        Me.ShowInTaskbar = True
        Me.Text = "Bearing Capacity Analysis"
        Me.LayersGroup.ResumeLayout(True)
        Me.LayersGroup.PerformLayout()
        Me.RockPanel.ResumeLayout(True)
        Me.RockPanel.PerformLayout()
        Me.IgmPanel.ResumeLayout(True)
        Me.IgmPanel.PerformLayout()
        Me.ClaysPanel.ResumeLayout(True)
        Me.ClaysPanel.PerformLayout()
        Me.SiltsPanel.ResumeLayout(True)
        Me.SiltsPanel.PerformLayout()
        Me.GravelPanel.ResumeLayout(True)
        Me.GravelPanel.PerformLayout()
        Me.SandsPanel.ResumeLayout(True)
        Me.SandsPanel.PerformLayout()
        Me.ButtonPanel.ResumeLayout(True)
        Me.ResumeLayout(True)

    End Sub

    Friend WithEvents LayersGroup As GroupBox
    Friend WithEvents UnitLabel As Label
    Friend WithEvents PrimaryLabel As Label
    Friend WithEvents PrimaryValueBox As TextBox
    Friend WithEvents HeadingLabel As Label
    Friend WithEvents HeadingValueBox As TextBox
    Friend WithEvents SecondaryLabel As Label
    Friend WithEvents SecondaryValueBox As TextBox
    Friend WithEvents TertiaryLabel As Label
    Friend WithEvents TertiaryValueBox As TextBox
    Friend WithEvents QuaternaryLabel As Label
    Friend WithEvents QuaternaryValueBox As TextBox
    Friend WithEvents QuinaryLabel As Label
    Friend WithEvents QuinaryValueBox As TextBox
    Friend WithEvents ButtonPanel As Panel
    Friend Shadows WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents FirstNoteLabel As Label
    Friend WithEvents FirstNoteValueBox As TextBox
    Friend WithEvents SandsPanel As Panel
    Friend WithEvents SandsLabel As Label
    Friend WithEvents SandsValueBox As TextBox
    Friend WithEvents SandsCheckBox As CheckBox
    Friend WithEvents ClaysPanel As Panel
    Friend WithEvents ClaysLabel As Label
    Friend WithEvents ClaysValueBox As TextBox
    Friend WithEvents ClaysCheckBox As CheckBox
    Friend WithEvents SiltsPanel As Panel
    Friend WithEvents SiltsLabel As Label
    Friend WithEvents SiltsValueBox As TextBox
    Friend WithEvents SiltsCheckBox As CheckBox
    Friend WithEvents GravelPanel As Panel
    Friend WithEvents GravelLabel As Label
    Friend WithEvents GravelValueBox As TextBox
    Friend WithEvents GravelCheckBox As CheckBox
    Friend WithEvents IgmPanel As Panel
    Friend WithEvents IgmLabel As Label
    Friend WithEvents IgmValueBox As TextBox
    Friend WithEvents IgmCheckBox As CheckBox
    Friend WithEvents RockPanel As Panel
    Friend WithEvents RockLabel As Label
    Friend WithEvents RockValueBox As TextBox
    Friend WithEvents RockCheckBox As CheckBox
    Friend WithEvents Gec10Button As Elegant.Ui.Button
    Friend WithEvents ApplyGec8Button As Elegant.Ui.Button
End Class
