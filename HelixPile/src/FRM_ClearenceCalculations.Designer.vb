<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_ClearenceCalculations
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_ClearenceCalculations))
        Me.PictureBoxDrawing = New System.Windows.Forms.PictureBox()
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.BtnCancel = New Elegant.Ui.Button()
        Me.BtnOk = New Elegant.Ui.Button()
        Me.EstimatePanel = New System.Windows.Forms.Panel()
        Me.BtnEstimate = New Elegant.Ui.Button()
        Me.GroupBoxResult = New System.Windows.Forms.GroupBox()
        Me.TxtResult = New System.Windows.Forms.RichTextBox()
        Me.GroupBoxInputs = New System.Windows.Forms.GroupBox()
        Me.LblFooter = New System.Windows.Forms.Label()
        Me.LblTitle = New System.Windows.Forms.Label()
        Me.PanelTopRebar = New System.Windows.Forms.Panel()
        Me.TxtRvDiameter = New System.Windows.Forms.TextBox()
        Me.LblRtopLabel = New System.Windows.Forms.Label()
        Me.LblRvLabel = New System.Windows.Forms.Label()
        Me.TxtRtopDiameter = New System.Windows.Forms.TextBox()
        Me.LblUnitTop = New System.Windows.Forms.Label()
        Me.LblUnitRv = New System.Windows.Forms.Label()
        Me.LblUnitExtra = New System.Windows.Forms.Label()
        Me.TxtExtra = New System.Windows.Forms.TextBox()
        Me.LblExtra = New System.Windows.Forms.Label()
        Me.LblUnitUser = New System.Windows.Forms.Label()
        Me.TxtSpacing = New System.Windows.Forms.TextBox()
        Me.LblSpacing = New System.Windows.Forms.Label()
        Me.LblUnitSpacing = New System.Windows.Forms.Label()
        Me.TxtFactorThree = New System.Windows.Forms.TextBox()
        Me.LblFactorThree = New System.Windows.Forms.Label()
        Me.LblUnitFactorOne = New System.Windows.Forms.Label()
        Me.TxtFactorTwo = New System.Windows.Forms.TextBox()
        Me.LblHeading = New System.Windows.Forms.Label()
        Me.LblUnitFactorTwo = New System.Windows.Forms.Label()
        Me.TxtFactorOne = New System.Windows.Forms.TextBox()
        Me.LblFactorOne = New System.Windows.Forms.Label()
        Me.CmbRvRebar = New System.Windows.Forms.ComboBox()
        Me.CmbRtopRebar = New System.Windows.Forms.ComboBox()
        Me.LblRtopRebar = New System.Windows.Forms.Label()
        Me.LblRvRebar = New System.Windows.Forms.Label()
        Me.HeaderPanel = New Elegant.Ui.Panel()
        Me.PictureLogo = New System.Windows.Forms.PictureBox()
        CType(Me.PictureBoxDrawing, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ButtonPanel.SuspendLayout()
        Me.EstimatePanel.SuspendLayout()
        Me.GroupBoxResult.SuspendLayout()
        Me.GroupBoxInputs.SuspendLayout()
        Me.PanelTopRebar.SuspendLayout()
        Me.HeaderPanel.SuspendLayout()
        CType(Me.PictureLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBoxDrawing
        '
        Me.PictureBoxDrawing.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBoxDrawing.Location = New System.Drawing.Point(1, 415)
        Me.PictureBoxDrawing.Name = "cmb"
        Me.PictureBoxDrawing.Size = New System.Drawing.Size(1316, 1536)
        Me.PictureBoxDrawing.TabIndex = 0
        Me.PictureBoxDrawing.TabStop = False
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.BtnOk)
        Me.ButtonPanel.Controls.Add(Me.BtnCancel)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ButtonPanel.Location = New System.Drawing.Point(1, 353)
        Me.ButtonPanel.Name = "cmc"
        Me.ButtonPanel.Size = New System.Drawing.Size(1316, 79)
        Me.ButtonPanel.TabIndex = 344
        '
        'BtnCancel
        '
        Me.BtnCancel.Dock = System.Windows.Forms.DockStyle.Right
        Me.BtnCancel.Id = "048A4FCF-11C2-4C41-9AF0-F54C8B611FF3"
        Me.BtnCancel.Location = New System.Drawing.Point(2633, 1)
        Me.BtnCancel.Name = "cme"
        Me.BtnCancel.Size = New System.Drawing.Size(379, 79)
        Me.BtnCancel.TabIndex = 312
        Me.BtnCancel.Text = "Close"
        '
        'BtnOk
        '
        Me.BtnOk.Dock = System.Windows.Forms.DockStyle.Right
        Me.BtnOk.Id = "7714F65F-18DA-45EF-BCB3-E6516ED57016"
        Me.BtnOk.Location = New System.Drawing.Point(353, 1)
        Me.BtnOk.Name = "cmd"
        Me.BtnOk.Size = New System.Drawing.Size(379, 79)
        Me.BtnOk.TabIndex = 332
        Me.BtnOk.Text = "Accept"
        '
        'EstimatePanel
        '
        Me.EstimatePanel.Controls.Add(Me.BtnEstimate)
        Me.EstimatePanel.Controls.Add(Me.GroupBoxResult)
        Me.EstimatePanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.EstimatePanel.Location = New System.Drawing.Point(1538, 415)
        Me.EstimatePanel.Name = "cmf"
        Me.EstimatePanel.Size = New System.Drawing.Size(440, 440)
        Me.EstimatePanel.TabIndex = 350
        '
        'BtnEstimate
        '
        Me.BtnEstimate.Id = "8bb59254-7042-4c3d-aaff-8df213be6deb"
        Me.BtnEstimate.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnEstimate.Location = New System.Drawing.Point(260, 303)
        Me.BtnEstimate.Name = "cmg"
        Me.BtnEstimate.Size = New System.Drawing.Size(895, 258)
        Me.BtnEstimate.TabIndex = 295
        Me.BtnEstimate.Text = "Estimate C"
        '
        'GroupBoxResult
        '
        Me.GroupBoxResult.Controls.Add(Me.TxtResult)
        Me.GroupBoxResult.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxResult.Location = New System.Drawing.Point(1, 1)
        Me.GroupBoxResult.Name = "cmh"
        Me.GroupBoxResult.Size = New System.Drawing.Size(440, 1068)
        Me.GroupBoxResult.TabIndex = 1
        Me.GroupBoxResult.TabStop = False
        Me.GroupBoxResult.Text = "Clearance Calculations"
        '
        'TxtResult
        '
        Me.TxtResult.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.TxtResult.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TxtResult.Location = New System.Drawing.Point(2, 27)
        Me.TxtResult.Name = "cmi"
        Me.TxtResult.Size = New System.Drawing.Size(1529, 900)
        Me.TxtResult.TabIndex = 1
        Me.TxtResult.Text = ""
        '
        'GroupBoxInputs
        '
        Me.GroupBoxInputs.Controls.Add(Me.LblFooter)
        Me.GroupBoxInputs.Controls.Add(Me.LblTitle)
        Me.GroupBoxInputs.Controls.Add(Me.PanelTopRebar)
        Me.GroupBoxInputs.Controls.Add(Me.LblUnitExtra)
        Me.GroupBoxInputs.Controls.Add(Me.TxtExtra)
        Me.GroupBoxInputs.Controls.Add(Me.LblExtra)
        Me.GroupBoxInputs.Controls.Add(Me.LblUnitUser)
        Me.GroupBoxInputs.Controls.Add(Me.TxtSpacing)
        Me.GroupBoxInputs.Controls.Add(Me.LblSpacing)
        Me.GroupBoxInputs.Controls.Add(Me.LblUnitSpacing)
        Me.GroupBoxInputs.Controls.Add(Me.TxtFactorThree)
        Me.GroupBoxInputs.Controls.Add(Me.LblFactorThree)
        Me.GroupBoxInputs.Controls.Add(Me.LblUnitFactorOne)
        Me.GroupBoxInputs.Controls.Add(Me.TxtFactorTwo)
        Me.GroupBoxInputs.Controls.Add(Me.LblHeading)
        Me.GroupBoxInputs.Controls.Add(Me.LblUnitFactorTwo)
        Me.GroupBoxInputs.Controls.Add(Me.TxtFactorOne)
        Me.GroupBoxInputs.Controls.Add(Me.LblFactorOne)
        Me.GroupBoxInputs.Controls.Add(Me.CmbRvRebar)
        Me.GroupBoxInputs.Controls.Add(Me.CmbRtopRebar)
        Me.GroupBoxInputs.Controls.Add(Me.LblRtopRebar)
        Me.GroupBoxInputs.Controls.Add(Me.LblRvRebar)
        Me.GroupBoxInputs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxInputs.Location = New System.Drawing.Point(1, 415)
        Me.GroupBoxInputs.Name = "cmj"
        Me.GroupBoxInputs.Size = New System.Drawing.Size(1538, 440)
        Me.GroupBoxInputs.TabIndex = 389
        Me.GroupBoxInputs.TabStop = False
        Me.GroupBoxInputs.Text = "Assumptions"
        '
        'LblFooter
        '
        Me.LblFooter.AutoSize = True
        Me.LblFooter.Location = New System.Drawing.Point(16, 1523)
        Me.LblFooter.Name = "cmk"
        Me.LblFooter.Size = New System.Drawing.Size(360, 24)
        Me.LblFooter.TabIndex = 1521
        Me.LblFooter.Text = "Clear distance between rebars ="
        '
        'LblTitle
        '
        Me.LblTitle.AutoSize = True
        Me.LblTitle.Location = New System.Drawing.Point(16, 322)
        Me.LblTitle.Name = "cml"
        Me.LblTitle.Size = New System.Drawing.Size(410, 24)
        Me.LblTitle.TabIndex = 1101
        Me.LblTitle.Text = "Number of rebars on the top layer ="
        '
        'PanelTopRebar
        '
        Me.PanelTopRebar.Controls.Add(Me.TxtRvDiameter)
        Me.PanelTopRebar.Controls.Add(Me.LblRtopLabel)
        Me.PanelTopRebar.Controls.Add(Me.LblRvLabel)
        Me.PanelTopRebar.Controls.Add(Me.TxtRtopDiameter)
        Me.PanelTopRebar.Controls.Add(Me.LblUnitTop)
        Me.PanelTopRebar.Controls.Add(Me.LblUnitRv)
        Me.PanelTopRebar.Location = New System.Drawing.Point(1536, 66)
        Me.PanelTopRebar.Name = "cmm"
        Me.PanelTopRebar.Size = New System.Drawing.Size(309, 306)
        Me.PanelTopRebar.TabIndex = 31
        '
        'TxtRvDiameter
        '
        Me.TxtRvDiameter.Location = New System.Drawing.Point(81, 75)
        Me.TxtRvDiameter.Name = "cmn"
        Me.TxtRvDiameter.ReadOnly = True
        Me.TxtRvDiameter.Size = New System.Drawing.Size(262, 42)
        Me.TxtRvDiameter.TabIndex = 1105
        '
        'LblRtopLabel
        '
        Me.LblRtopLabel.AutoSize = True
        Me.LblRtopLabel.Location = New System.Drawing.Point(2, 20)
        Me.LblRtopLabel.Name = "cmo"
        Me.LblRtopLabel.Size = New System.Drawing.Size(73, 24)
        Me.LblRtopLabel.TabIndex = 63
        Me.LblRtopLabel.Text = "Rebar D"
        '
        'LblRvLabel
        '
        Me.LblRvLabel.AutoSize = True
        Me.LblRvLabel.Location = New System.Drawing.Point(0, 77)
        Me.LblRvLabel.Name = "cmp"
        Me.LblRvLabel.Size = New System.Drawing.Size(75, 24)
        Me.LblRvLabel.TabIndex = 61
        Me.LblRvLabel.Text = "Rebar D"
        '
        'TxtRtopDiameter
        '
        Me.TxtRtopDiameter.Location = New System.Drawing.Point(81, 17)
        Me.TxtRtopDiameter.Name = "cmq"
        Me.TxtRtopDiameter.ReadOnly = True
        Me.TxtRtopDiameter.Size = New System.Drawing.Size(262, 42)
        Me.TxtRtopDiameter.TabIndex = 302
        '
        'LblUnitTop
        '
        Me.LblUnitTop.AutoSize = True
        Me.LblUnitTop.Location = New System.Drawing.Point(359, 20)
        Me.LblUnitTop.Name = "cmr"
        Me.LblUnitTop.Size = New System.Drawing.Size(69, 24)
        Me.LblUnitTop.TabIndex = 447
        Me.LblUnitTop.Text = "Label7"
        '
        'LblUnitRv
        '
        Me.LblUnitRv.AutoSize = True
        Me.LblUnitRv.Location = New System.Drawing.Point(359, 77)
        Me.LblUnitRv.Name = "cms"
        Me.LblUnitRv.Size = New System.Drawing.Size(69, 24)
        Me.LblUnitRv.TabIndex = 343
        Me.LblUnitRv.Text = "Label7"
        '
        'LblUnitExtra
        '
        Me.LblUnitExtra.AutoSize = True
        Me.LblUnitExtra.Location = New System.Drawing.Point(1533, 464)
        Me.LblUnitExtra.Name = "cmt"
        Me.LblUnitExtra.Size = New System.Drawing.Size(69, 24)
        Me.LblUnitExtra.TabIndex = 434
        Me.LblUnitExtra.Text = "Label7"
        '
        'TxtExtra
        '
        Me.TxtExtra.Location = New System.Drawing.Point(445, 431)
        Me.TxtExtra.Name = "cmu"
        Me.TxtExtra.Size = New System.Drawing.Size(390, 42)
        Me.TxtExtra.TabIndex = 875
        '
        'LblExtra
        '
        Me.LblExtra.AutoSize = True
        Me.LblExtra.Location = New System.Drawing.Point(2, 464)
        Me.LblExtra.Name = "cmv"
        Me.LblExtra.Size = New System.Drawing.Size(894, 24)
        Me.LblExtra.TabIndex = 303
        Me.LblExtra.Text = "Clear distance from the top edge of the section to the center of the extreme top " &
    "rebar ="
        '
        'LblUnitUser
        '
        Me.LblUnitUser.AutoSize = True
        Me.LblUnitUser.Location = New System.Drawing.Point(1533, 29)
        Me.LblUnitUser.Name = "cmw"
        Me.LblUnitUser.Size = New System.Drawing.Size(69, 24)
        Me.LblUnitUser.TabIndex = 427
        Me.LblUnitUser.Text = "Label7"
        '
        'TxtSpacing
        '
        Me.TxtSpacing.Location = New System.Drawing.Point(445, 352)
        Me.TxtSpacing.Name = "cmx"
        Me.TxtSpacing.Size = New System.Drawing.Size(390, 42)
        Me.TxtSpacing.TabIndex = 300
        '
        'LblSpacing
        '
        Me.LblSpacing.AutoSize = True
        Me.LblSpacing.Location = New System.Drawing.Point(2, 29)
        Me.LblSpacing.Name = "cmy"
        Me.LblSpacing.Size = New System.Drawing.Size(307, 24)
        Me.LblSpacing.TabIndex = 450
        Me.LblSpacing.Text = "User-specified clear cover ="
        '
        'LblUnitSpacing
        '
        Me.LblUnitSpacing.AutoSize = True
        Me.LblUnitSpacing.Location = New System.Drawing.Point(1533, 586)
        Me.LblUnitSpacing.Name = "cmz"
        Me.LblUnitSpacing.Size = New System.Drawing.Size(69, 24)
        Me.LblUnitSpacing.TabIndex = 445
        Me.LblUnitSpacing.Text = "Label7"
        '
        'TxtFactorThree
        '
        Me.TxtFactorThree.Location = New System.Drawing.Point(445, 287)
        Me.TxtFactorThree.Name = "cna"
        Me.TxtFactorThree.Size = New System.Drawing.Size(390, 42)
        Me.TxtFactorThree.TabIndex = 1520
        '
        'LblFactorThree
        '
        Me.LblFactorThree.AutoSize = True
        Me.LblFactorThree.Location = New System.Drawing.Point(2, 586)
        Me.LblFactorThree.Name = "cnb"
        Me.LblFactorThree.Size = New System.Drawing.Size(307, 24)
        Me.LblFactorThree.TabIndex = 1519
        Me.LblFactorThree.Text = "User-specified clear cover ="
        '
        'LblUnitFactorOne
        '
        Me.LblUnitFactorOne.AutoSize = True
        Me.LblUnitFactorOne.Location = New System.Drawing.Point(1533, 33)
        Me.LblUnitFactorOne.Name = "cnc"
        Me.LblUnitFactorOne.Size = New System.Drawing.Size(69, 24)
        Me.LblUnitFactorOne.TabIndex = 299
        Me.LblUnitFactorOne.Text = "Label7"
        '
        'TxtFactorTwo
        '
        Me.TxtFactorTwo.Location = New System.Drawing.Point(445, 843)
        Me.TxtFactorTwo.Name = "cnd"
        Me.TxtFactorTwo.Size = New System.Drawing.Size(390, 42)
        Me.TxtFactorTwo.TabIndex = 1518
        '
        'LblHeading
        '
        Me.LblHeading.AutoSize = True
        Me.LblHeading.Location = New System.Drawing.Point(2, 33)
        Me.LblHeading.Name = "cne"
        Me.LblHeading.Size = New System.Drawing.Size(1086, 24)
        Me.LblHeading.TabIndex = 29
        Me.LblHeading.Text = "Clear distance from the top edge of the section to the center of the extreme bott" &
    "om rebar ="
        '
        'LblUnitFactorTwo
        '
        Me.LblUnitFactorTwo.AutoSize = True
        Me.LblUnitFactorTwo.Location = New System.Drawing.Point(1533, 379)
        Me.LblUnitFactorTwo.Name = "cnf"
        Me.LblUnitFactorTwo.Size = New System.Drawing.Size(69, 24)
        Me.LblUnitFactorTwo.TabIndex = 430
        Me.LblUnitFactorTwo.Text = "Label7"
        '
        'TxtFactorOne
        '
        Me.TxtFactorOne.Location = New System.Drawing.Point(445, 331)
        Me.TxtFactorOne.Name = "cng"
        Me.TxtFactorOne.Size = New System.Drawing.Size(390, 42)
        Me.TxtFactorOne.TabIndex = 435
        '
        'LblFactorOne
        '
        Me.LblFactorOne.AutoSize = True
        Me.LblFactorOne.Location = New System.Drawing.Point(2, 379)
        Me.LblFactorOne.Name = "cnh"
        Me.LblFactorOne.Size = New System.Drawing.Size(375, 24)
        Me.LblFactorOne.TabIndex = 352
        Me.LblFactorOne.Text = "Number of rebars on the bottom layer ="
        '
        'CmbRvRebar
        '
        Me.CmbRvRebar.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.CmbRvRebar.Location = New System.Drawing.Point(445, 261)
        Me.CmbRvRebar.Name = "cni"
        Me.CmbRvRebar.Size = New System.Drawing.Size(390, 67)
        Me.CmbRvRebar.TabIndex = 1068
        '
        'CmbRtopRebar
        '
        Me.CmbRtopRebar.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.CmbRtopRebar.Location = New System.Drawing.Point(445, 70)
        Me.CmbRtopRebar.Name = "cnj"
        Me.CmbRtopRebar.Size = New System.Drawing.Size(390, 67)
        Me.CmbRtopRebar.TabIndex = 894
        '
        'LblRtopRebar
        '
        Me.LblRtopRebar.AutoSize = True
        Me.LblRtopRebar.Location = New System.Drawing.Point(2, 54)
        Me.LblRtopRebar.Name = "cnk"
        Me.LblRtopRebar.Size = New System.Drawing.Size(392, 24)
        Me.LblRtopRebar.TabIndex = 0
        Me.LblRtopRebar.Text = "Number of rebars on the top layer ="
        '
        'LblRvRebar
        '
        Me.LblRvRebar.AutoSize = True
        Me.LblRvRebar.Location = New System.Drawing.Point(2, 73)
        Me.LblRvRebar.Name = "cnl"
        Me.LblRvRebar.Size = New System.Drawing.Size(1068, 24)
        Me.LblRvRebar.TabIndex = 1
        Me.LblRvRebar.Text = "Distance between first and second rebar layers center to center ="
        '
        'HeaderPanel
        '
        Me.HeaderPanel.Controls.Add(Me.PictureLogo)
        Me.HeaderPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HeaderPanel.Id = Nothing
        Me.HeaderPanel.Location = New System.Drawing.Point(1, 1)
        Me.HeaderPanel.Name = "cnm"
        Me.HeaderPanel.Size = New System.Drawing.Size(1316, 415)
        Me.HeaderPanel.TabIndex = 359
        Me.HeaderPanel.Text = "Potential failure model"
        '
        'PictureLogo
        '
        Me.PictureLogo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureLogo.Image = CType(resources.GetObject("cnn.Image"), System.Drawing.Image)
        Me.PictureLogo.Location = New System.Drawing.Point(1, 1)
        Me.PictureLogo.Name = "cnn"
        Me.PictureLogo.Size = New System.Drawing.Size(1316, 415)
        Me.PictureLogo.TabIndex = 1
        Me.PictureLogo.TabStop = False
        '
        'FRM_ClearenceCalculations
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1316, 372)
        Me.Controls.Add(Me.GroupBoxInputs)
        Me.Controls.Add(Me.EstimatePanel)
        Me.Controls.Add(Me.ButtonPanel)
        Me.Controls.Add(Me.PictureBoxDrawing)
        Me.Controls.Add(Me.HeaderPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.Name = "FRM_ClearenceCalculations"
        Me.ShowIcon = True
        Me.ShowInTaskbar = True
        Me.Text = "Nominal Moment Calculations"
        CType(Me.PictureBoxDrawing, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ButtonPanel.ResumeLayout(False)
        Me.EstimatePanel.ResumeLayout(False)
        Me.GroupBoxResult.ResumeLayout(False)
        Me.GroupBoxInputs.ResumeLayout(False)
        Me.GroupBoxInputs.PerformLayout()
        Me.PanelTopRebar.ResumeLayout(False)
        Me.PanelTopRebar.PerformLayout()
        Me.HeaderPanel.ResumeLayout(False)
        CType(Me.PictureLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBoxDrawing As PictureBox
    Friend WithEvents ButtonPanel As Panel
    Friend WithEvents BtnOk As Elegant.Ui.Button
    Friend WithEvents BtnCancel As Elegant.Ui.Button
    Friend WithEvents EstimatePanel As Panel
    Friend WithEvents BtnEstimate As Elegant.Ui.Button
    Friend WithEvents GroupBoxResult As GroupBox
    Friend WithEvents TxtResult As RichTextBox
    Friend WithEvents GroupBoxInputs As GroupBox
    Friend WithEvents LblFooter As Label
    Friend WithEvents LblTitle As Label
    Friend WithEvents PanelTopRebar As Panel
    Friend WithEvents TxtRvDiameter As TextBox
    Friend WithEvents LblRtopLabel As Label
    Friend WithEvents LblRvLabel As Label
    Friend WithEvents TxtRtopDiameter As TextBox
    Friend WithEvents LblUnitTop As Label
    Friend WithEvents LblUnitRv As Label
    Friend WithEvents LblUnitExtra As Label
    Friend WithEvents TxtExtra As TextBox
    Friend WithEvents LblExtra As Label
    Friend WithEvents LblUnitUser As Label
    Friend WithEvents TxtSpacing As TextBox
    Friend WithEvents LblSpacing As Label
    Friend WithEvents LblUnitSpacing As Label
    Friend WithEvents TxtFactorThree As TextBox
    Friend WithEvents LblFactorThree As Label
    Friend WithEvents LblUnitFactorOne As Label
    Friend WithEvents TxtFactorTwo As TextBox
    Friend WithEvents LblHeading As Label
    Friend WithEvents LblUnitFactorTwo As Label
    Friend WithEvents TxtFactorOne As TextBox
    Friend WithEvents LblFactorOne As Label
    Friend WithEvents CmbRvRebar As ComboBox
    Friend WithEvents CmbRtopRebar As ComboBox
    Friend WithEvents LblRtopRebar As Label
    Friend WithEvents LblRvRebar As Label
    Friend WithEvents HeaderPanel As Elegant.Ui.Panel
    Friend WithEvents PictureLogo As PictureBox
End Class
