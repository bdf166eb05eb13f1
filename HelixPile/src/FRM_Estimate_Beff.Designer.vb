<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_Estimate_Beff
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_Estimate_Beff))
        Me.BeamTypeGroup = New System.Windows.Forms.GroupBox()
        Me.EdgeSpanRadio = New System.Windows.Forms.RadioButton()
        Me.L2TextBox = New System.Windows.Forms.TextBox()
        Me.L1TextBox = New System.Windows.Forms.TextBox()
        Me.CantileverRadio = New System.Windows.Forms.RadioButton()
        Me.EdgeBeamRadio = New System.Windows.Forms.RadioButton()
        Me.MiddleBeamRadio = New System.Windows.Forms.RadioButton()
        Me.BeamDiagram = New System.Windows.Forms.PictureBox()
        Me.SpanDiagram = New System.Windows.Forms.PictureBox()
        Me.CantileverDiagram = New System.Windows.Forms.PictureBox()
        Me.EdgeDiagram = New System.Windows.Forms.PictureBox()
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.OkButton = New Elegant.Ui.Button()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.ResultGroup = New System.Windows.Forms.GroupBox()
        Me.EstimateButton = New Elegant.Ui.Button()
        Me.ResultBox = New System.Windows.Forms.RichTextBox()
        Me.ResultPanel = New System.Windows.Forms.Panel()
        Me.EstimateGroup = New System.Windows.Forms.GroupBox()
        Me.ExtraButton = New Elegant.Ui.Button()
        Me.ExtraTextBox = New System.Windows.Forms.RichTextBox()
        Me.InputErrors = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.DiagramImages = New System.Windows.Forms.ImageList(Me.components)
        Me.BeamTypeGroup.SuspendLayout()
        CType(Me.BeamDiagram, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpanDiagram, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CantileverDiagram, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EdgeDiagram, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ButtonPanel.SuspendLayout()
        Me.ResultGroup.SuspendLayout()
        Me.ResultPanel.SuspendLayout()
        Me.EstimateGroup.SuspendLayout()
        CType(Me.InputErrors, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BeamTypeGroup
        '
        Me.BeamTypeGroup.Controls.Add(Me.EdgeSpanRadio)
        Me.BeamTypeGroup.Controls.Add(Me.L2TextBox)
        Me.BeamTypeGroup.Controls.Add(Me.L1TextBox)
        Me.BeamTypeGroup.Controls.Add(Me.CantileverRadio)
        Me.BeamTypeGroup.Controls.Add(Me.EdgeBeamRadio)
        Me.BeamTypeGroup.Controls.Add(Me.MiddleBeamRadio)
        Me.BeamTypeGroup.Controls.Add(Me.BeamDiagram)
        Me.BeamTypeGroup.Controls.Add(Me.SpanDiagram)
        Me.BeamTypeGroup.Controls.Add(Me.CantileverDiagram)
        Me.BeamTypeGroup.Controls.Add(Me.EdgeDiagram)
        Me.BeamTypeGroup.Dock = System.Windows.Forms.DockStyle.Left
        Me.BeamTypeGroup.Location = New System.Drawing.Point(0, 0)
        Me.BeamTypeGroup.Name = "BeamTypeGroup"
        Me.BeamTypeGroup.Size = New System.Drawing.Size(2637, 810)
        Me.BeamTypeGroup.TabIndex = 2
        Me.BeamTypeGroup.TabStop = False
        Me.BeamTypeGroup.Text = "-"
        '
        'EdgeSpanRadio
        '
        Me.EdgeSpanRadio.AutoSize = True
        Me.EdgeSpanRadio.Location = New System.Drawing.Point(20, 305)
        Me.EdgeSpanRadio.Name = "EdgeSpanRadio"
        Me.EdgeSpanRadio.Size = New System.Drawing.Size(1548, 28)
        Me.EdgeSpanRadio.TabIndex = 19
        Me.EdgeSpanRadio.Text = "Edge_Span"
        Me.EdgeSpanRadio.UseVisualStyleBackColor = True
        '
        'L2TextBox
        '
        Me.L2TextBox.Location = New System.Drawing.Point(353, 420)
        Me.L2TextBox.Name = "L2TextBox"
        Me.L2TextBox.Size = New System.Drawing.Size(262, 42)
        Me.L2TextBox.TabIndex = 16
        '
        'L1TextBox
        '
        Me.L1TextBox.Location = New System.Drawing.Point(445, 420)
        Me.L1TextBox.Name = "L1TextBox"
        Me.L1TextBox.Size = New System.Drawing.Size(262, 42)
        Me.L1TextBox.TabIndex = 15
        '
        'CantileverRadio
        '
        Me.CantileverRadio.AutoSize = True
        Me.CantileverRadio.Location = New System.Drawing.Point(20, 334)
        Me.CantileverRadio.Name = "CantileverRadio"
        Me.CantileverRadio.Size = New System.Drawing.Size(1098, 28)
        Me.CantileverRadio.TabIndex = 3
        Me.CantileverRadio.Text = "Cantilever Beam"
        Me.CantileverRadio.UseVisualStyleBackColor = True
        '
        'EdgeBeamRadio
        '
        Me.EdgeBeamRadio.AutoSize = True
        Me.EdgeBeamRadio.Location = New System.Drawing.Point(20, 172)
        Me.EdgeBeamRadio.Name = "EdgeBeamRadio"
        Me.EdgeBeamRadio.Size = New System.Drawing.Size(29, 28)
        Me.EdgeBeamRadio.TabIndex = 2
        Me.EdgeBeamRadio.Text = "-"
        Me.EdgeBeamRadio.UseVisualStyleBackColor = True
        '
        'MiddleBeamRadio
        '
        Me.MiddleBeamRadio.AutoSize = True
        Me.MiddleBeamRadio.Checked = True
        Me.MiddleBeamRadio.Location = New System.Drawing.Point(20, 66)
        Me.MiddleBeamRadio.Name = "MiddleBeamRadio"
        Me.MiddleBeamRadio.Size = New System.Drawing.Size(889, 28)
        Me.MiddleBeamRadio.TabIndex = 1
        Me.MiddleBeamRadio.TabStop = True
        Me.MiddleBeamRadio.Text = "Middle_Beam"
        Me.MiddleBeamRadio.UseVisualStyleBackColor = True
        '
        'BeamDiagram
        '
        Me.BeamDiagram.Image = CType(resources.GetObject("BeamDiagram.Image"), System.Drawing.Image)
        Me.BeamDiagram.Location = New System.Drawing.Point(20, 1099)
        Me.BeamDiagram.Name = "BeamDiagram"
        Me.BeamDiagram.Size = New System.Drawing.Size(1362, 1090)
        Me.BeamDiagram.TabIndex = 17
        Me.BeamDiagram.TabStop = False
        '
        'SpanDiagram
        '
        Me.SpanDiagram.Location = New System.Drawing.Point(20, 34)
        Me.SpanDiagram.Name = "SpanDiagram"
        Me.SpanDiagram.Size = New System.Drawing.Size(1362, 1090)
        Me.SpanDiagram.TabIndex = 0
        Me.SpanDiagram.TabStop = False
        '
        'CantileverDiagram
        '
        Me.CantileverDiagram.Location = New System.Drawing.Point(20, 1099)
        Me.CantileverDiagram.Name = "CantileverDiagram"
        Me.CantileverDiagram.Size = New System.Drawing.Size(1362, 1090)
        Me.CantileverDiagram.TabIndex = 20
        Me.CantileverDiagram.TabStop = False
        '
        'EdgeDiagram
        '
        Me.EdgeDiagram.Location = New System.Drawing.Point(20, 1099)
        Me.EdgeDiagram.Name = "EdgeDiagram"
        Me.EdgeDiagram.Size = New System.Drawing.Size(1362, 1090)
        Me.EdgeDiagram.TabIndex = 18
        Me.EdgeDiagram.TabStop = False
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Controls.Add(Me.CancelButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 810)
        Me.ButtonPanel.Name = "ButtonPanel"
        Me.ButtonPanel.Size = New System.Drawing.Size(813, 79)
        Me.ButtonPanel.TabIndex = 458
        '
        'OkButton
        '
        Me.OkButton.Id = "OK"
        Me.OkButton.Location = New System.Drawing.Point(2638, 0)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(379, 79)
        Me.OkButton.TabIndex = 332
        Me.OkButton.Text = "OK"
        '
        'CancelButton
        '
        Me.CancelButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.CancelButton.Id = "Cancel"
        Me.CancelButton.Location = New System.Drawing.Point(2639, 0)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(379, 79)
        Me.CancelButton.TabIndex = 312
        Me.CancelButton.Text = "Cancel"
        '
        'ResultGroup
        '
        Me.ResultGroup.Controls.Add(Me.EstimateButton)
        Me.ResultGroup.Controls.Add(Me.ResultBox)
        Me.ResultGroup.Location = New System.Drawing.Point(2640, 0)
        Me.ResultGroup.Name = "ResultGroup"
        Me.ResultGroup.Size = New System.Drawing.Size(407, 810)
        Me.ResultGroup.TabIndex = 344
        Me.ResultGroup.TabStop = False
        Me.ResultGroup.Text = "-"
        '
        'EstimateButton
        '
        Me.EstimateButton.Id = ""
        Me.EstimateButton.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.EstimateButton.Location = New System.Drawing.Point(259, 2275)
        Me.EstimateButton.Name = "EstimateButton"
        Me.EstimateButton.Size = New System.Drawing.Size(30, 261)
        Me.EstimateButton.TabIndex = 295
        Me.EstimateButton.Text = "->"
        '
        'ResultBox
        '
        Me.ResultBox.BackColor = System.Drawing.Color.FromArgb(318, 319, 320)
        Me.ResultBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.ResultBox.Location = New System.Drawing.Point(3, 32)
        Me.ResultBox.Name = "ResultBox"
        Me.ResultBox.Size = New System.Drawing.Size(1528, 1601)
        Me.ResultBox.TabIndex = 0
        Me.ResultBox.Text = ""
        '
        'ResultPanel
        '
        Me.ResultPanel.Controls.Add(Me.EstimateGroup)
        Me.ResultPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.ResultPanel.Location = New System.Drawing.Point(2641, 0)
        Me.ResultPanel.Name = "ResultPanel"
        Me.ResultPanel.Size = New System.Drawing.Size(388, 810)
        Me.ResultPanel.TabIndex = 410
        '
        'EstimateGroup
        '
        Me.EstimateGroup.Controls.Add(Me.ExtraButton)
        Me.EstimateGroup.Controls.Add(Me.ExtraTextBox)
        Me.EstimateGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EstimateGroup.Location = New System.Drawing.Point(0, 0)
        Me.EstimateGroup.Name = "EstimateGroup"
        Me.EstimateGroup.Size = New System.Drawing.Size(388, 810)
        Me.EstimateGroup.TabIndex = 0
        Me.EstimateGroup.TabStop = False
        Me.EstimateGroup.Text = "-"
        '
        'ExtraButton
        '
        Me.ExtraButton.Id = ""
        Me.ExtraButton.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ExtraButton.Location = New System.Drawing.Point(259, 2275)
        Me.ExtraButton.Name = "ExtraButton"
        Me.ExtraButton.Size = New System.Drawing.Size(30, 261)
        Me.ExtraButton.TabIndex = 295
        Me.ExtraButton.Text = "->"
        '
        'ExtraTextBox
        '
        Me.ExtraTextBox.BackColor = System.Drawing.Color.FromArgb(318, 319, 320)
        Me.ExtraTextBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.ExtraTextBox.Location = New System.Drawing.Point(3, 32)
        Me.ExtraTextBox.Name = "ExtraTextBox"
        Me.ExtraTextBox.Size = New System.Drawing.Size(421, 1601)
        Me.ExtraTextBox.TabIndex = 0
        Me.ExtraTextBox.Text = ""
        '
        'InputErrors
        '
        Me.InputErrors.ContainerControl = Me
        '
        'DiagramImages
        '
        Me.DiagramImages.ColorDepth = System.Windows.Forms.ColorDepth.Depth4Bit
        Me.DiagramImages.ImageSize = New System.Drawing.Size(41, 41)
        Me.DiagramImages.TransparentColor = System.Drawing.Color.Transparent
        '
        'FRM_Estimate_Beff
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(318, 319, 320)
        Me.ClientSize = New System.Drawing.Size(813, 896)
        Me.Controls.Add(Me.ResultPanel)
        Me.Controls.Add(Me.ResultGroup)
        Me.Controls.Add(Me.BeamTypeGroup)
        Me.Controls.Add(Me.ButtonPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_Estimate_Beff"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "FRM_Estimate_Beff"
        Me.BeamTypeGroup.ResumeLayout(False)
        Me.BeamTypeGroup.PerformLayout()
        CType(Me.BeamDiagram, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SpanDiagram, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CantileverDiagram, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EdgeDiagram, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ButtonPanel.ResumeLayout(False)
        Me.ResultGroup.ResumeLayout(False)
        Me.ResultPanel.ResumeLayout(False)
        Me.EstimateGroup.ResumeLayout(False)
        CType(Me.InputErrors, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BeamTypeGroup As System.Windows.Forms.GroupBox
    Friend WithEvents EdgeSpanRadio As System.Windows.Forms.RadioButton
    Friend WithEvents L2TextBox As System.Windows.Forms.TextBox
    Friend WithEvents L1TextBox As System.Windows.Forms.TextBox
    Friend WithEvents CantileverRadio As System.Windows.Forms.RadioButton
    Friend WithEvents EdgeBeamRadio As System.Windows.Forms.RadioButton
    Friend WithEvents MiddleBeamRadio As System.Windows.Forms.RadioButton
    Friend WithEvents BeamDiagram As System.Windows.Forms.PictureBox
    Friend WithEvents SpanDiagram As System.Windows.Forms.PictureBox
    Friend WithEvents CantileverDiagram As System.Windows.Forms.PictureBox
    Friend WithEvents EdgeDiagram As System.Windows.Forms.PictureBox
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents ResultGroup As System.Windows.Forms.GroupBox
    Friend WithEvents EstimateButton As Elegant.Ui.Button
    Friend WithEvents ResultBox As System.Windows.Forms.RichTextBox
    Friend WithEvents ResultPanel As System.Windows.Forms.Panel
    Friend WithEvents EstimateGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ExtraButton As Elegant.Ui.Button
    Friend WithEvents ExtraTextBox As System.Windows.Forms.RichTextBox
    Friend WithEvents InputErrors As System.Windows.Forms.ErrorProvider
    Friend WithEvents DiagramImages As System.Windows.Forms.ImageList
End Class
