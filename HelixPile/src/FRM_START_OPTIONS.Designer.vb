<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_START_OPTIONS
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_START_OPTIONS))
        Me.WizardButton = New Elegant.Ui.Button()
        Me.BottomPanel = New System.Windows.Forms.Panel()
        Me.OpenButton = New Elegant.Ui.Button()
        Me.LeftLabel = New System.Windows.Forms.Label()
        Me.MiddleLabel = New System.Windows.Forms.Label()
        Me.KnowledgeBaseButton = New Elegant.Ui.Button()
        Me.RightLabel = New System.Windows.Forms.Label()
        Me.FrameSkinner = New Elegant.Ui.FormFrameSkinner()
        Me.ContinueButton = New Elegant.Ui.Button()
        Me.BackgroundPanel = New System.Windows.Forms.Panel()
        Me.SuspendLayout()
        '
        'WizardButton
        '
        Me.WizardButton.Id = "QAT_IDC_DEEPWBB_BTN_WIZARD"
        Me.WizardButton.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", CType(resources.GetObject("WizardButton.LargeImages.Images"), System.Drawing.Image))})
        Me.WizardButton.Location = New System.Drawing.Point(NumericConstants.GetInt(263), NumericConstants.GetInt(378))
        Me.WizardButton.Name = "WizardButton"
        Me.WizardButton.ScreenTip.Caption = ""
        Me.WizardButton.ScreenTip.Text = ""
        Me.WizardButton.Size = New System.Drawing.Size(NumericConstants.GetInt(374), NumericConstants.GetInt(830))
        Me.WizardButton.SmallImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", CType(resources.GetObject("WizardButton.SmallImages.Images"), System.Drawing.Image))})
        Me.WizardButton.TabIndex = NumericConstants.GetInt(3)
        '
        'BottomPanel
        '
        Me.BottomPanel.BackgroundImage = CType(resources.GetObject("BottomPanel.BackgroundImage"), System.Drawing.Image)
        Me.BottomPanel.BackgroundImageLayout = CType(NumericConstants.GetInt(3), System.Windows.Forms.ImageLayout)
        Me.BottomPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BottomPanel.Location = New System.Drawing.Point(0, NumericConstants.GetInt(874))
        Me.BottomPanel.Name = "BottomPanel"
        Me.BottomPanel.Size = New System.Drawing.Size(NumericConstants.GetInt(4952), NumericConstants.GetInt(312))
        Me.BottomPanel.TabIndex = NumericConstants.GetInt(2)
        '
        'OpenButton
        '
        Me.OpenButton.Id = "QAT_IDC_DEEPWBB_BTN_OPEN"
        Me.OpenButton.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", CType(resources.GetObject("OpenButton.LargeImages.Images"), System.Drawing.Image))})
        Me.OpenButton.Location = New System.Drawing.Point(NumericConstants.GetInt(1085), NumericConstants.GetInt(378))
        Me.OpenButton.Name = "OpenButton"
        Me.OpenButton.ScreenTip.Caption = ""
        Me.OpenButton.ScreenTip.Text = ""
        Me.OpenButton.Size = New System.Drawing.Size(NumericConstants.GetInt(374), NumericConstants.GetInt(830))
        Me.OpenButton.SmallImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", CType(resources.GetObject("OpenButton.SmallImages.Images"), System.Drawing.Image))})
        Me.OpenButton.TabIndex = NumericConstants.GetInt(15)
        '
        'LeftLabel
        '
        Me.LeftLabel.Font = New System.Drawing.Font("Segoe UI", NumericConstants.GetFloat(29), System.Drawing.FontStyle.Regular, CType(NumericConstants.GetInt(2), System.Drawing.GraphicsUnit), CType(0, Byte))
        Me.LeftLabel.ForeColor = System.Drawing.Color.DarkRed
        Me.LeftLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(19), NumericConstants.GetInt(461))
        Me.LeftLabel.Name = "LeftLabel"
        Me.LeftLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(404), NumericConstants.GetInt(259))
        Me.LeftLabel.TabIndex = NumericConstants.GetInt(16)
        Me.LeftLabel.Text = ""
        Me.LeftLabel.TextAlign = CType(NumericConstants.GetInt(1573), System.Drawing.ContentAlignment)
        '
        'MiddleLabel
        '
        Me.MiddleLabel.Font = New System.Drawing.Font("Segoe UI", NumericConstants.GetFloat(29), System.Drawing.FontStyle.Regular, CType(NumericConstants.GetInt(2), System.Drawing.GraphicsUnit), CType(0, Byte))
        Me.MiddleLabel.ForeColor = System.Drawing.Color.DarkRed
        Me.MiddleLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(345), NumericConstants.GetInt(461))
        Me.MiddleLabel.Name = "MiddleLabel"
        Me.MiddleLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(895), NumericConstants.GetInt(259))
        Me.MiddleLabel.TabIndex = NumericConstants.GetInt(17)
        Me.MiddleLabel.Text = "Next time, skip to main application. Note: recommended for seasoned advanced use" &
    "rs"
        Me.MiddleLabel.TextAlign = CType(NumericConstants.GetInt(1573), System.Drawing.ContentAlignment)
        '
        'KnowledgeBaseButton
        '
        Me.KnowledgeBaseButton.Id = "QAT_IDC_DEEPWBB_BTN_KNOWLEDGEBASE"
        Me.KnowledgeBaseButton.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", CType(resources.GetObject("KnowledgeBaseButton.LargeImages.Images"), System.Drawing.Image))})
        Me.KnowledgeBaseButton.Location = New System.Drawing.Point(NumericConstants.GetInt(3297), NumericConstants.GetInt(378))
        Me.KnowledgeBaseButton.Name = "KnowledgeBaseButton"
        Me.KnowledgeBaseButton.ScreenTip.Caption = ""
        Me.KnowledgeBaseButton.ScreenTip.Text = ""
        Me.KnowledgeBaseButton.Size = New System.Drawing.Size(NumericConstants.GetInt(374), NumericConstants.GetInt(830))
        Me.KnowledgeBaseButton.SmallImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", CType(resources.GetObject("KnowledgeBaseButton.SmallImages.Images"), System.Drawing.Image))})
        Me.KnowledgeBaseButton.TabIndex = NumericConstants.GetInt(18)
        '
        'RightLabel
        '
        Me.RightLabel.Font = New System.Drawing.Font("Segoe UI", NumericConstants.GetFloat(29), System.Drawing.FontStyle.Regular, CType(NumericConstants.GetInt(2), System.Drawing.GraphicsUnit), CType(0, Byte))
        Me.RightLabel.ForeColor = System.Drawing.Color.DarkRed
        Me.RightLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(465), NumericConstants.GetInt(461))
        Me.RightLabel.Name = "RightLabel"
        Me.RightLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(404), NumericConstants.GetInt(259))
        Me.RightLabel.TabIndex = NumericConstants.GetInt(19)
        Me.RightLabel.Text = "Web portal"
        Me.RightLabel.TextAlign = CType(NumericConstants.GetInt(1573), System.Drawing.ContentAlignment)
        '
        'FrameSkinner
        '
        Me.FrameSkinner.Form = Me
        '
        'ContinueButton
        '
        Me.ContinueButton.Dock = CType(NumericConstants.GetInt(3), System.Windows.Forms.DockStyle)
        Me.ContinueButton.Font = New System.Drawing.Font("Segoe UI", NumericConstants.GetFloat(9), System.Drawing.FontStyle.Bold, CType(NumericConstants.GetInt(2), System.Drawing.GraphicsUnit), CType(0, Byte))
        Me.ContinueButton.Id = "QAT_IDC_DEEPWBB_WIZ_BTN_CANCEL"
        Me.ContinueButton.Location = New System.Drawing.Point(0, NumericConstants.GetInt(320))
        Me.ContinueButton.Name = "ContinueButton"
        Me.ContinueButton.Size = New System.Drawing.Size(NumericConstants.GetInt(4952), NumericConstants.GetInt(82))
        Me.ContinueButton.TabIndex = NumericConstants.GetInt(21)
        Me.ContinueButton.Text = "Continue with empty project"
        '
        'BackgroundPanel
        '
        Me.BackgroundPanel.BackgroundImage = CType(resources.GetObject("BackgroundPanel.BackgroundImage"), System.Drawing.Image)
        Me.BackgroundPanel.BackgroundImageLayout = CType(NumericConstants.GetInt(3), System.Windows.Forms.ImageLayout)
        Me.BackgroundPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BackgroundPanel.Location = New System.Drawing.Point(0, 0)
        Me.BackgroundPanel.Name = "BackgroundPanel"
        Me.BackgroundPanel.Size = New System.Drawing.Size(NumericConstants.GetInt(4952), NumericConstants.GetInt(874))
        Me.BackgroundPanel.TabIndex = NumericConstants.GetInt(22)
        Me.BackgroundPanel.Visible = False
        '
        'FRM_START_OPTIONS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(NumericConstants.GetFloat(4), NumericConstants.GetFloat(11))
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.ClientSize = New System.Drawing.Size(NumericConstants.GetInt(4952), NumericConstants.GetInt(884))
        Me.Controls.Add(Me.KnowledgeBaseButton)
        Me.Controls.Add(Me.OpenButton)
        Me.Controls.Add(Me.WizardButton)
        Me.Controls.Add(Me.ContinueButton)
        Me.Controls.Add(Me.RightLabel)
        Me.Controls.Add(Me.MiddleLabel)
        Me.Controls.Add(Me.LeftLabel)
        Me.Controls.Add(Me.BottomPanel)
        Me.Controls.Add(Me.BackgroundPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_START_OPTIONS"
        Me.ShowIcon = False
        Me.Text = "Main options"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WizardButton As Elegant.Ui.Button
    Friend WithEvents BottomPanel As Panel
    Friend WithEvents OpenButton As Elegant.Ui.Button
    Friend WithEvents LeftLabel As Label
    Friend WithEvents MiddleLabel As Label
    Friend WithEvents KnowledgeBaseButton As Elegant.Ui.Button
    Friend WithEvents RightLabel As Label
    Friend WithEvents FrameSkinner As Elegant.Ui.FormFrameSkinner
    Friend WithEvents ContinueButton As Elegant.Ui.Button
    Friend WithEvents BackgroundPanel As Panel
End Class
