<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_Omega
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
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

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_Omega))
        Me.HeaderPanel2 = New System.Windows.Forms.Panel()
        Me.HeaderLabel2 = New System.Windows.Forms.Label()
        Me.CaseSelector = New System.Windows.Forms.ComboBox()
        Me.FooterPanel = New System.Windows.Forms.Panel()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.ImageGroup = New System.Windows.Forms.GroupBox()
        Me.CaseImage6 = New System.Windows.Forms.PictureBox()
        Me.CaseImage5 = New System.Windows.Forms.PictureBox()
        Me.CaseImage4 = New System.Windows.Forms.PictureBox()
        Me.CaseImage3 = New System.Windows.Forms.PictureBox()
        Me.CaseImage2 = New System.Windows.Forms.PictureBox()
        Me.InputPanel = New System.Windows.Forms.Panel()
        Me.ValueTextBox = New System.Windows.Forms.TextBox()
        Me.ValueLabel = New System.Windows.Forms.Label()
        Me.ResultPanel = New System.Windows.Forms.Panel()
        Me.MomentZLabel = New System.Windows.Forms.Label()
        Me.MomentYLabel = New System.Windows.Forms.Label()
        Me.ShearVLabel = New System.Windows.Forms.Label()
        Me.DepthHLabel = New System.Windows.Forms.Label()
        Me.CaseImage1 = New System.Windows.Forms.PictureBox()
        Me.InputErrors = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.HeaderPanel2.SuspendLayout()
        Me.FooterPanel.SuspendLayout()
        Me.ImageGroup.SuspendLayout()
        CType(Me.CaseImage6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CaseImage5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CaseImage4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CaseImage3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CaseImage2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.InputPanel.SuspendLayout()
        Me.ResultPanel.SuspendLayout()
        CType(Me.CaseImage1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.InputErrors, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'HeaderPanel2
        '
        Me.HeaderPanel2.Controls.Add(Me.HeaderLabel2)
        Me.HeaderPanel2.Controls.Add(Me.CaseSelector)
        Me.HeaderPanel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeaderPanel2.Location = New System.Drawing.Point(1, 1)
        Me.HeaderPanel2.Name = "HeaderPan"
        Me.HeaderPanel2.Size = New System.Drawing.Size(2642, 256)
        Me.HeaderPanel2.TabIndex = 0
        '
        'HeaderLabel2
        '
        Me.HeaderLabel2.AutoSize = True
        Me.HeaderLabel2.Location = New System.Drawing.Point(23, 25)
        Me.HeaderLabel2.Name = "Lbl_Header"
        Me.HeaderLabel2.Size = New System.Drawing.Size(30, 24)
        Me.HeaderLabel2.TabIndex = 0
        Me.HeaderLabel2.Text = "Lyx"
        '
        'CaseSelector
        '
        Me.CaseSelector.FormattingEnabled = True
        Me.CaseSelector.Location = New System.Drawing.Point(427, 22)
        Me.CaseSelector.Name = "CBX_Case"
        Me.CaseSelector.Size = New System.Drawing.Size(2643, 67)
        Me.CaseSelector.TabIndex = 1
        '
        'FooterPanel
        '
        Me.FooterPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.FooterPanel.Controls.Add(Me.OkButton)
        Me.FooterPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.FooterPanel.Location = New System.Drawing.Point(1, 2104)
        Me.FooterPanel.Name = "FooterPan"
        Me.FooterPanel.Size = New System.Drawing.Size(2642, 79)
        Me.FooterPanel.TabIndex = 389
        '
        'OkButton
        '
        Me.OkButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.OkButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.OkButton.Location = New System.Drawing.Point(2644, 1)
        Me.OkButton.Name = "BTNOk"
        Me.OkButton.Size = New System.Drawing.Size(333, 79)
        Me.OkButton.TabIndex = 1
        Me.OkButton.Text = "OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'ImageGroup
        '
        Me.ImageGroup.Controls.Add(Me.CaseImage6)
        Me.ImageGroup.Controls.Add(Me.CaseImage5)
        Me.ImageGroup.Controls.Add(Me.CaseImage4)
        Me.ImageGroup.Controls.Add(Me.CaseImage3)
        Me.ImageGroup.Controls.Add(Me.CaseImage2)
        Me.ImageGroup.Controls.Add(Me.InputPanel)
        Me.ImageGroup.Controls.Add(Me.ResultPanel)
        Me.ImageGroup.Controls.Add(Me.CaseImage1)
        Me.ImageGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ImageGroup.Location = New System.Drawing.Point(1, 256)
        Me.ImageGroup.Name = "GroupBox5"
        Me.ImageGroup.Size = New System.Drawing.Size(2642, 2645)
        Me.ImageGroup.TabIndex = 359
        Me.ImageGroup.TabStop = False
        Me.ImageGroup.Text = "Ω_s"
        '
        'CaseImage6
        '
        Me.CaseImage6.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.CaseImage6.Location = New System.Drawing.Point(2, 301)
        Me.CaseImage6.Name = "PictureBox2"
        Me.CaseImage6.Size = New System.Drawing.Size(1564, 393)
        Me.CaseImage6.TabIndex = 1089
        Me.CaseImage6.TabStop = False
        '
        'CaseImage5
        '
        Me.CaseImage5.Location = New System.Drawing.Point(2, 301)
        Me.CaseImage5.Name = "PictureBox3"
        Me.CaseImage5.Size = New System.Drawing.Size(1564, 393)
        Me.CaseImage5.TabIndex = 786
        Me.CaseImage5.TabStop = False
        '
        'CaseImage4
        '
        Me.CaseImage4.Location = New System.Drawing.Point(15, 301)
        Me.CaseImage4.Name = "tbShape4"
        Me.CaseImage4.Size = New System.Drawing.Size(1564, 393)
        Me.CaseImage4.TabIndex = 448
        Me.CaseImage4.TabStop = False
        '
        'CaseImage3
        '
        Me.CaseImage3.Location = New System.Drawing.Point(15, 301)
        Me.CaseImage3.Name = "PictureBox1"
        Me.CaseImage3.Size = New System.Drawing.Size(1564, 393)
        Me.CaseImage3.TabIndex = 362
        Me.CaseImage3.TabStop = False
        '
        'CaseImage2
        '
        Me.CaseImage2.Location = New System.Drawing.Point(15, 301)
        Me.CaseImage2.Name = "PictureBox7"
        Me.CaseImage2.Size = New System.Drawing.Size(1564, 393)
        Me.CaseImage2.TabIndex = 830
        Me.CaseImage2.TabStop = False
        '
        'InputPanel
        '
        Me.InputPanel.Controls.Add(Me.ValueTextBox)
        Me.InputPanel.Controls.Add(Me.ValueLabel)
        Me.InputPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.InputPanel.Location = New System.Drawing.Point(2640, 371)
        Me.InputPanel.Name = "CenterPan"
        Me.InputPanel.Size = New System.Drawing.Size(891, 390)
        Me.InputPanel.TabIndex = 305
        '
        'ValueTextBox
        '
        Me.ValueTextBox.Location = New System.Drawing.Point(830, 14)
        Me.ValueTextBox.Name = "TXT_omega"
        Me.ValueTextBox.Size = New System.Drawing.Size(290, 42)
        Me.ValueTextBox.TabIndex = 16
        '
        'ValueLabel
        '
        Me.ValueLabel.AutoSize = True
        Me.ValueLabel.Location = New System.Drawing.Point(256, 67)
        Me.ValueLabel.Name = "LBL_omega"
        Me.ValueLabel.Size = New System.Drawing.Size(304, 24)
        Me.ValueLabel.TabIndex = 15
        Me.ValueLabel.Text = "Max value of Omega ="
        '
        'ResultPanel
        '
        Me.ResultPanel.Controls.Add(Me.MomentZLabel)
        Me.ResultPanel.Controls.Add(Me.MomentYLabel)
        Me.ResultPanel.Controls.Add(Me.ShearVLabel)
        Me.ResultPanel.Controls.Add(Me.DepthHLabel)
        Me.ResultPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ResultPanel.Location = New System.Drawing.Point(2640, 27)
        Me.ResultPanel.Name = "ElemLabels"
        Me.ResultPanel.Size = New System.Drawing.Size(891, 310)
        Me.ResultPanel.TabIndex = 359
        '
        'MomentZLabel
        '
        Me.MomentZLabel.AutoSize = True
        Me.MomentZLabel.Location = New System.Drawing.Point(45, 332)
        Me.MomentZLabel.Name = "LBL_H"
        Me.MomentZLabel.Size = New System.Drawing.Size(42, 24)
        Me.MomentZLabel.TabIndex = 2
        Me.MomentZLabel.Text = "?????"
        '
        'MomentYLabel
        '
        Me.MomentYLabel.AutoSize = True
        Me.MomentYLabel.Location = New System.Drawing.Point(45, 263)
        Me.MomentYLabel.Name = "LBL_B"
        Me.MomentYLabel.Size = New System.Drawing.Size(42, 24)
        Me.MomentYLabel.TabIndex = 3
        Me.MomentYLabel.Text = "?????"
        '
        'ShearVLabel
        '
        Me.ShearVLabel.AutoSize = True
        Me.ShearVLabel.Location = New System.Drawing.Point(892, 79)
        Me.ShearVLabel.Name = "LBL_L_n"
        Me.ShearVLabel.Size = New System.Drawing.Size(24, 24)
        Me.ShearVLabel.TabIndex = 0
        Me.ShearVLabel.Text = "H_"
        '
        'DepthHLabel
        '
        Me.DepthHLabel.AutoSize = True
        Me.DepthHLabel.Location = New System.Drawing.Point(291, 66)
        Me.DepthHLabel.Name = "LBL_Name"
        Me.DepthHLabel.Size = New System.Drawing.Size(293, 24)
        Me.DepthHLabel.TabIndex = 1
        Me.DepthHLabel.Text = "Outer radius of round pipe"
        '
        'CaseImage1
        '
        Me.CaseImage1.Dock = System.Windows.Forms.DockStyle.Left
        Me.CaseImage1.Location = New System.Drawing.Point(2, 27)
        Me.CaseImage1.Name = "tb_Orig1"
        Me.CaseImage1.Size = New System.Drawing.Size(1564, 2632)
        Me.CaseImage1.TabIndex = 389
        Me.CaseImage1.TabStop = False
        '
        'InputErrors
        '
        Me.InputErrors.ContainerControl = Me
        '
        'FRM_Omega
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(2642, 2646)
        Me.Controls.Add(Me.ImageGroup)
        Me.Controls.Add(Me.FooterPanel)
        Me.Controls.Add(Me.HeaderPanel2)
        Me.Name = "FRM_Omega"
        Me.ShowIcon = True
        Me.ShowInTaskbar = True
        Me.Text = "Omega series definition"
        Me.HeaderPanel2.ResumeLayout(False)
        Me.HeaderPanel2.PerformLayout()
        Me.FooterPanel.ResumeLayout(False)
        Me.ImageGroup.ResumeLayout(False)
        CType(Me.CaseImage6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CaseImage5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CaseImage4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CaseImage3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CaseImage2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.InputPanel.ResumeLayout(False)
        Me.InputPanel.PerformLayout()
        Me.ResultPanel.ResumeLayout(False)
        Me.ResultPanel.PerformLayout()
        CType(Me.CaseImage1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.InputErrors, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents HeaderPanel2 As Panel
    Friend WithEvents HeaderLabel2 As Label
    Friend WithEvents CaseSelector As ComboBox
    Friend WithEvents FooterPanel As Panel
    Friend WithEvents OkButton As Button
    Friend WithEvents ImageGroup As GroupBox
    Friend WithEvents CaseImage6 As PictureBox
    Friend WithEvents CaseImage5 As PictureBox
    Friend WithEvents CaseImage4 As PictureBox
    Friend WithEvents CaseImage3 As PictureBox
    Friend WithEvents CaseImage2 As PictureBox
    Friend WithEvents InputPanel As Panel
    Friend WithEvents ValueTextBox As TextBox
    Friend WithEvents ValueLabel As Label
    Friend WithEvents ResultPanel As Panel
    Friend WithEvents MomentZLabel As Label
    Friend WithEvents MomentYLabel As Label
    Friend WithEvents ShearVLabel As Label
    Friend WithEvents DepthHLabel As Label
    Friend WithEvents CaseImage1 As PictureBox
    Friend WithEvents InputErrors As ErrorProvider
End Class
