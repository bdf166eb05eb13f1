<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_TaperedInstructions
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_TaperedInstructions))
        Me.FirstTabPanel = New System.Windows.Forms.GroupBox()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.BackButton = New System.Windows.Forms.Button()
        Me.SidePicture = New System.Windows.Forms.PictureBox()
        Me.MainPicture = New System.Windows.Forms.PictureBox()
        Me.HeaderLabel = New System.Windows.Forms.Label()
        Me.InstructionTabs = New System.Windows.Forms.TabControl()
        Me.FirstTab = New System.Windows.Forms.TabPage()
        Me.SecondTab = New System.Windows.Forms.TabPage()
        Me.SecondTabPanel = New System.Windows.Forms.GroupBox()
        Me.SecondCloseButton = New System.Windows.Forms.Button()
        Me.NextButton = New System.Windows.Forms.Button()
        Me.SecondMainPicture = New System.Windows.Forms.PictureBox()
        Me.SecondSidePicture = New System.Windows.Forms.PictureBox()
        Me.SecondBodyLabel = New System.Windows.Forms.Label()
        Me.SecondTitleLabel = New System.Windows.Forms.Label()
        Me.FirstTitleLabel = New System.Windows.Forms.Label()
        Me.FirstTabPanel.SuspendLayout()
        CType(Me.SidePicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MainPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.InstructionTabs.SuspendLayout()
        Me.FirstTab.SuspendLayout()
        Me.SecondTab.SuspendLayout()
        Me.SecondTabPanel.SuspendLayout()
        CType(Me.SecondMainPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SecondSidePicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FirstTabPanel
        '
        Me.FirstTabPanel.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(169), NumericConstants.GetInt(169), NumericConstants.GetInt(444))
        Me.FirstTabPanel.Controls.Add(Me.FirstTitleLabel)
        Me.FirstTabPanel.Controls.Add(Me.CloseButton)
        Me.FirstTabPanel.Controls.Add(Me.BackButton)
        Me.FirstTabPanel.Controls.Add(Me.SidePicture)
        Me.FirstTabPanel.Controls.Add(Me.MainPicture)
        Me.FirstTabPanel.Controls.Add(Me.HeaderLabel)
        Me.FirstTabPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FirstTabPanel.Location = New System.Drawing.Point(2, 2)
        Me.FirstTabPanel.Name = "groupBox10"
        Me.FirstTabPanel.Size = New System.Drawing.Size(819, 2150)
        Me.FirstTabPanel.TabIndex = 1101
        Me.FirstTabPanel.TabStop = True
        Me.FirstTabPanel.UseWaitCursor = False
        '
        'CloseButton
        '
        Me.CloseButton.Location = New System.Drawing.Point(2101, 809)
        Me.CloseButton.Name = "button2"
        Me.CloseButton.Size = New System.Drawing.Size(363, 79)
        Me.CloseButton.TabIndex = 17
        Me.CloseButton.Text = "Next"
        Me.CloseButton.UseVisualStyleBackColor = False
        Me.CloseButton.UseWaitCursor = False
        '
        'BackButton
        '
        Me.BackButton.Location = New System.Drawing.Point(1540, 809)
        Me.BackButton.Name = "button1"
        Me.BackButton.Size = New System.Drawing.Size(363, 79)
        Me.BackButton.TabIndex = 16
        Me.BackButton.Text = "Close"
        Me.BackButton.UseVisualStyleBackColor = False
        Me.BackButton.UseWaitCursor = False
        '
        'SidePicture
        '
        Me.SidePicture.Image = CType(resources.GetObject("pictureBox3.Image"), System.Drawing.Image)
        Me.SidePicture.Location = New System.Drawing.Point(2150, 294)
        Me.SidePicture.Name = "pictureBox3"
        Me.SidePicture.Size = New System.Drawing.Size(307, 2086)
        Me.SidePicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.SidePicture.TabIndex = 15
        Me.SidePicture.TabStop = True
        Me.SidePicture.UseWaitCursor = False
        '
        'MainPicture
        '
        Me.MainPicture.Image = CType(resources.GetObject("pictureBox1.Image"), System.Drawing.Image)
        Me.MainPicture.Location = New System.Drawing.Point(18, 445)
        Me.MainPicture.Name = "pictureBox1"
        Me.MainPicture.Size = New System.Drawing.Size(877, 1520)
        Me.MainPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.MainPicture.TabIndex = 2
        Me.MainPicture.TabStop = True
        Me.MainPicture.UseWaitCursor = False
        '
        'HeaderLabel
        '
        Me.HeaderLabel.AutoSize = True
        Me.HeaderLabel.Location = New System.Drawing.Point(42, 458)
        Me.HeaderLabel.Name = "label1"
        Me.HeaderLabel.Size = New System.Drawing.Size(65, 306)
        Me.HeaderLabel.TabIndex = 0
        Me.HeaderLabel.Text = "i"
        Me.HeaderLabel.UseWaitCursor = False
        '
        'tabControl1
        '
        Me.InstructionTabs.Controls.Add(Me.FirstTab)
        Me.InstructionTabs.Controls.Add(Me.SecondTab)
        Me.InstructionTabs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InstructionTabs.Location = New System.Drawing.Point(1, 1)
        Me.InstructionTabs.Name = "tabControl1"
        Me.InstructionTabs.SelectedIndex = 1
        Me.InstructionTabs.Size = New System.Drawing.Size(5164, 792)
        Me.InstructionTabs.TabIndex = 15
        Me.InstructionTabs.UseWaitCursor = False
        '
        'tabPage1
        '
        Me.FirstTab.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(169), NumericConstants.GetInt(169), NumericConstants.GetInt(444))
        Me.FirstTab.Controls.Add(Me.FirstTabPanel)
        Me.FirstTab.Location = New System.Drawing.Point(15, 68)
        Me.FirstTab.Name = "tabPage1"
        Me.FirstTab.Padding = New System.Windows.Forms.Padding(2)
        Me.FirstTab.Size = New System.Drawing.Size(449, 3280)
        Me.FirstTab.TabIndex = 1
        Me.FirstTab.Text = "tabPage1"
        Me.FirstTab.UseWaitCursor = False
        '
        'tabPage2
        '
        Me.SecondTab.Controls.Add(Me.SecondTabPanel)
        Me.SecondTab.Location = New System.Drawing.Point(15, 68)
        Me.SecondTab.Name = "tabPage2"
        Me.SecondTab.Padding = New System.Windows.Forms.Padding(2)
        Me.SecondTab.Size = New System.Drawing.Size(449, 3280)
        Me.SecondTab.TabIndex = 0
        Me.SecondTab.Text = "tabPage2"
        Me.SecondTab.UseVisualStyleBackColor = True
        Me.SecondTab.UseWaitCursor = False
        '
        'groupBox11
        '
        Me.SecondTabPanel.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(169), NumericConstants.GetInt(169), NumericConstants.GetInt(444))
        Me.SecondTabPanel.Controls.Add(Me.SecondCloseButton)
        Me.SecondTabPanel.Controls.Add(Me.NextButton)
        Me.SecondTabPanel.Controls.Add(Me.SecondMainPicture)
        Me.SecondTabPanel.Controls.Add(Me.SecondSidePicture)
        Me.SecondTabPanel.Controls.Add(Me.SecondBodyLabel)
        Me.SecondTabPanel.Controls.Add(Me.SecondTitleLabel)
        Me.SecondTabPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SecondTabPanel.Location = New System.Drawing.Point(2, 2)
        Me.SecondTabPanel.Name = "groupBox11"
        Me.SecondTabPanel.Size = New System.Drawing.Size(819, 2150)
        Me.SecondTabPanel.TabIndex = 1521
        Me.SecondTabPanel.TabStop = True
        Me.SecondTabPanel.UseWaitCursor = False
        '
        'button5
        '
        Me.SecondCloseButton.Location = New System.Drawing.Point(2114, 2100)
        Me.SecondCloseButton.Name = "button5"
        Me.SecondCloseButton.Size = New System.Drawing.Size(363, 79)
        Me.SecondCloseButton.TabIndex = 21
        Me.SecondCloseButton.Text = "Next"
        Me.SecondCloseButton.UseVisualStyleBackColor = False
        Me.SecondCloseButton.UseWaitCursor = False
        '
        'button6
        '
        Me.NextButton.Location = New System.Drawing.Point(391, 2100)
        Me.NextButton.Name = "button6"
        Me.NextButton.Size = New System.Drawing.Size(363, 79)
        Me.NextButton.TabIndex = 20
        Me.NextButton.Text = "Previous"
        Me.NextButton.UseVisualStyleBackColor = False
        Me.NextButton.UseWaitCursor = False
        '
        'pictureBox4
        '
        Me.SecondMainPicture.Image = CType(resources.GetObject("pictureBox4.Image"), System.Drawing.Image)
        Me.SecondMainPicture.Location = New System.Drawing.Point(18, 445)
        Me.SecondMainPicture.Name = "pictureBox4"
        Me.SecondMainPicture.Size = New System.Drawing.Size(806, 450)
        Me.SecondMainPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.SecondMainPicture.TabIndex = 2
        Me.SecondMainPicture.TabStop = True
        Me.SecondMainPicture.UseWaitCursor = False
        '
        'pictureBox5
        '
        Me.SecondSidePicture.Image = CType(resources.GetObject("pictureBox5.Image"), System.Drawing.Image)
        Me.SecondSidePicture.Location = New System.Drawing.Point(2084, 296)
        Me.SecondSidePicture.Name = "pictureBox5"
        Me.SecondSidePicture.Size = New System.Drawing.Size(392, 2092)
        Me.SecondSidePicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.SecondSidePicture.TabIndex = 3
        Me.SecondSidePicture.TabStop = True
        Me.SecondSidePicture.UseWaitCursor = False
        '
        'label9
        '
        Me.SecondBodyLabel.AutoSize = True
        Me.SecondBodyLabel.Location = New System.Drawing.Point(42, 458)
        Me.SecondBodyLabel.Name = "label9"
        Me.SecondBodyLabel.Size = New System.Drawing.Size(5165, 1086)
        Me.SecondBodyLabel.TabIndex = 0
        Me.SecondBodyLabel.Text = resources.GetString("label9.Text")
        Me.SecondBodyLabel.UseWaitCursor = False
        '
        'label10
        '
        Me.SecondTitleLabel.AutoSize = True
        Me.SecondTitleLabel.Location = New System.Drawing.Point(68, 76)
        Me.SecondTitleLabel.Name = "label10"
        Me.SecondTitleLabel.Size = New System.Drawing.Size(2616, 72)
        Me.SecondTitleLabel.TabIndex = 1
        Me.SecondTitleLabel.Text = resources.GetString("label10.Text")
        Me.SecondTitleLabel.UseWaitCursor = False
        '
        'label11
        '
        Me.FirstTitleLabel.AutoSize = True
        Me.FirstTitleLabel.Location = New System.Drawing.Point(42, 76)
        Me.FirstTitleLabel.Name = "label11"
        Me.FirstTitleLabel.Size = New System.Drawing.Size(2616, 72)
        Me.FirstTitleLabel.TabIndex = 18
        Me.FirstTitleLabel.Text = resources.GetString("label11.Text")
        Me.FirstTitleLabel.UseWaitCursor = False
        '
        'FRM_TaperedInstructions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.ClientSize = New System.Drawing.Size(5164, 832)
        Me.Controls.Add(Me.InstructionTabs)
        Me.Name = "FRM_TaperedInstructions"
        Me.ShowIcon = True
        Me.Text = "Instructions"
        Me.UseWaitCursor = False
        Me.FirstTabPanel.ResumeLayout(False)
        Me.FirstTabPanel.PerformLayout()
        CType(Me.SidePicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MainPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.InstructionTabs.ResumeLayout(False)
        Me.FirstTab.ResumeLayout(False)
        Me.SecondTab.ResumeLayout(False)
        Me.SecondTabPanel.ResumeLayout(False)
        Me.SecondTabPanel.PerformLayout()
        CType(Me.SecondMainPicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SecondSidePicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents FirstTabPanel As GroupBox
    Friend WithEvents HeaderLabel As Label
    Friend WithEvents MainPicture As PictureBox
    Friend WithEvents SidePicture As PictureBox
    Friend WithEvents InstructionTabs As TabControl
    Friend WithEvents FirstTab As TabPage
    Friend WithEvents SecondTab As TabPage
    Friend WithEvents SecondTabPanel As GroupBox
    Friend WithEvents SecondMainPicture As PictureBox
    Friend WithEvents SecondSidePicture As PictureBox
    Friend WithEvents SecondBodyLabel As Label
    Friend WithEvents SecondTitleLabel As Label
    Friend WithEvents CloseButton As Button
    Friend WithEvents BackButton As Button
    Friend WithEvents SecondCloseButton As Button
    Friend WithEvents NextButton As Button
    Friend WithEvents FirstTitleLabel As Label
End Class
