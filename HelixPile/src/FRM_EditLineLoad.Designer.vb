Partial Class FRM_EditLineLoad
   Inherits System.Windows.Forms.Form

   'Required by the Windows Form Designer
   Private components As System.ComponentModel.IContainer

   Friend WithEvents ButtonPanel As Elegant.Ui.Panel
   Friend WithEvents PointLoadGroup As System.Windows.Forms.GroupBox
   Friend WithEvents PositionGroup As System.Windows.Forms.GroupBox
   Friend WithEvents SurfaceGroup As System.Windows.Forms.GroupBox
   Friend WithEvents WallGroup As System.Windows.Forms.GroupBox
   Friend WithEvents StageGroup As System.Windows.Forms.GroupBox
   Friend WithEvents ActiveGroup As System.Windows.Forms.GroupBox
   Friend WithEvents FrameSkinner As Elegant.Ui.FormFrameSkinner
   Friend WithEvents SurfaceRadio As Elegant.Ui.RadioButton
   Friend WithEvents WallRadio As Elegant.Ui.RadioButton
   Friend WithEvents CutOffCheck As System.Windows.Forms.CheckBox
   Friend WithEvents NameGroup As System.Windows.Forms.GroupBox
   Friend WithEvents NameBox As System.Windows.Forms.TextBox
   Friend WithEvents OkButton As System.Windows.Forms.Button
   Friend WithEvents CancelButton As System.Windows.Forms.Button

   Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
      If disposing AndAlso components IsNot Nothing Then
         components.Dispose()
      End If
      MyBase.Dispose(disposing)
   End Sub

   <System.Diagnostics.DebuggerStepThrough()>
   Private Sub InitializeComponent()
      Me.components = New System.ComponentModel.Container()
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_EditLineLoad))
      Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
      Me.SurfaceCheck = New System.Windows.Forms.CheckBox()
      Me.ZLabel = New System.Windows.Forms.Label()
      Me.ZTextBox = New System.Windows.Forms.TextBox()
      Me.XLabel = New System.Windows.Forms.Label()
      Me.XTextBox = New System.Windows.Forms.TextBox()
      Me.PzUnitLabel = New System.Windows.Forms.Label()
      Me.PxUnitLabel = New System.Windows.Forms.Label()
      Me.PzLabel = New System.Windows.Forms.Label()
      Me.PzTextBox = New System.Windows.Forms.TextBox()
      Me.PxLabel = New System.Windows.Forms.Label()
      Me.PxTextBox = New System.Windows.Forms.TextBox()
      Me.PointRadio = New System.Windows.Forms.RadioButton()
      Me.ToStageBox = New System.Windows.Forms.TextBox()
      Me.FromStageBox = New System.Windows.Forms.TextBox()
      Me.SingleStageRadio = New System.Windows.Forms.RadioButton()
      Me.RangeRadio = New System.Windows.Forms.RadioButton()
      Me.ActiveCheck = New System.Windows.Forms.CheckBox()
      Me.KeepBackUnitLabel = New System.Windows.Forms.Label()
      Me.KeepBackLabel = New System.Windows.Forms.Label()
      Me.KeepBackTextBox = New System.Windows.Forms.TextBox()
      Me.KeepBehindCheck = New System.Windows.Forms.CheckBox()
      Me.ButtonPanel = New Elegant.Ui.Panel()
      Me.CancelButton = New System.Windows.Forms.Button()
      Me.OkButton = New System.Windows.Forms.Button()
      Me.PositionGroup = New System.Windows.Forms.GroupBox()
      Me.PointLoadGroup = New System.Windows.Forms.GroupBox()
      Me.SurfaceGroup = New System.Windows.Forms.GroupBox()
      Me.CutOffCheck = New System.Windows.Forms.CheckBox()
      Me.SurfaceRadio = New Elegant.Ui.RadioButton()
      Me.WallRadio = New Elegant.Ui.RadioButton()
      Me.WallGroup = New System.Windows.Forms.GroupBox()
      Me.StageGroup = New System.Windows.Forms.GroupBox()
      Me.ActiveGroup = New System.Windows.Forms.GroupBox()
      Me.FrameSkinner = New Elegant.Ui.FormFrameSkinner()
      Me.NameGroup = New System.Windows.Forms.GroupBox()
      Me.NameBox = New System.Windows.Forms.TextBox()
      CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.ButtonPanel.SuspendLayout()
      Me.PositionGroup.SuspendLayout()
      Me.PointLoadGroup.SuspendLayout()
      Me.SurfaceGroup.SuspendLayout()
      Me.WallGroup.SuspendLayout()
      Me.StageGroup.SuspendLayout()
      Me.ActiveGroup.SuspendLayout()
      Me.NameGroup.SuspendLayout()
      Me.SuspendLayout()
      '
      'ErrorProvider
      '
      Me.ErrorProvider.ContainerControl = Me
      '
      'SurfaceCheck
      '
      Me.SurfaceCheck.Location = New System.Drawing.Point(17, 28)
      Me.SurfaceCheck.Name = "CHK_Surface"
      Me.SurfaceCheck.Size = New System.Drawing.Size(34, 27)
      Me.SurfaceCheck.TabIndex = 15
      Me.SurfaceCheck.Text = "CheckBox1"
      '
      'ZLabel
      '
      Me.ZLabel.Location = New System.Drawing.Point(20, 258)
      Me.ZLabel.Name = "Label1"
      Me.ZLabel.Size = New System.Drawing.Size(27, 27)
      Me.ZLabel.TabIndex = 2
      Me.ZLabel.Text = "z"
      Me.ZLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
      '
      'ZTextBox
      '
      Me.ZTextBox.Location = New System.Drawing.Point(71, 258)
      Me.ZTextBox.Name = "TXT_Z"
      Me.ZTextBox.Size = New System.Drawing.Size(331, 42)
      Me.ZTextBox.TabIndex = 3
      '
      'XLabel
      '
      Me.XLabel.Location = New System.Drawing.Point(20, 66)
      Me.XLabel.Name = "Label4"
      Me.XLabel.Size = New System.Drawing.Size(27, 27)
      Me.XLabel.TabIndex = 1
      Me.XLabel.Text = "x"
      Me.XLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
      '
      'XTextBox
      '
      Me.XTextBox.Enabled = False
      Me.XTextBox.Location = New System.Drawing.Point(71, 66)
      Me.XTextBox.Name = "TXT_X"
      Me.XTextBox.Size = New System.Drawing.Size(331, 42)
      Me.XTextBox.TabIndex = 0
      '
      'PzUnitLabel
      '
      Me.PzUnitLabel.Location = New System.Drawing.Point(1089, 258)
      Me.PzUnitLabel.Name = "LBL_Yunit_G2"
      Me.PzUnitLabel.Size = New System.Drawing.Size(77, 27)
      Me.PzUnitLabel.TabIndex = 16
      Me.PzUnitLabel.Text = "Label3"
      Me.PzUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
      '
      'PxUnitLabel
      '
      Me.PxUnitLabel.Location = New System.Drawing.Point(1089, 66)
      Me.PxUnitLabel.Name = "LBL_Xunit_G1"
      Me.PxUnitLabel.Size = New System.Drawing.Size(77, 27)
      Me.PxUnitLabel.TabIndex = 15
      Me.PxUnitLabel.Text = "Label3"
      Me.PxUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
      '
      'PzLabel
      '
      Me.PzLabel.Location = New System.Drawing.Point(16, 258)
      Me.PzLabel.Name = "Label6"
      Me.PzLabel.Size = New System.Drawing.Size(70, 27)
      Me.PzLabel.TabIndex = 2
      Me.PzLabel.Text = "Pz"
      Me.PzLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
      '
      'PzTextBox
      '
      Me.PzTextBox.Location = New System.Drawing.Point(75, 258)
      Me.PzTextBox.Name = "TXT_Pz"
      Me.PzTextBox.Size = New System.Drawing.Size(291, 42)
      Me.PzTextBox.TabIndex = 3
      '
      'PxLabel
      '
      Me.PxLabel.Location = New System.Drawing.Point(16, 66)
      Me.PxLabel.Name = "Label5"
      Me.PxLabel.Size = New System.Drawing.Size(70, 27)
      Me.PxLabel.TabIndex = 1
      Me.PxLabel.Text = "Px"
      Me.PxLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
      '
      'PxTextBox
      '
      Me.PxTextBox.Location = New System.Drawing.Point(75, 66)
      Me.PxTextBox.Name = "TXT_Px"
      Me.PxTextBox.Size = New System.Drawing.Size(291, 42)
      Me.PxTextBox.TabIndex = 0
      '
      'PointRadio
      '
      Me.PointRadio.Checked = True
      Me.PointRadio.Location = New System.Drawing.Point(17, 26)
      Me.PointRadio.Name = "RB_Clamping"
      Me.PointRadio.Size = New System.Drawing.Size(364, 71)
      Me.PointRadio.TabIndex = 15
      Me.PointRadio.TabStop = True
      Me.PointRadio.Text = "Clamping"
      '
      'ToStageBox
      '
      Me.ToStageBox.Location = New System.Drawing.Point(343, 257)
      Me.ToStageBox.Name = "TXT_Pr2"
      Me.ToStageBox.Size = New System.Drawing.Size(174, 42)
      Me.ToStageBox.TabIndex = 2
      '
      'FromStageBox
      '
      Me.FromStageBox.Location = New System.Drawing.Point(389, 257)
      Me.FromStageBox.Name = "TXT_Pr1"
      Me.FromStageBox.Size = New System.Drawing.Size(174, 42)
      Me.FromStageBox.TabIndex = 3
      Me.FromStageBox.Text = "123"
      '
      'SingleStageRadio
      '
      Me.SingleStageRadio.Location = New System.Drawing.Point(389, 14)
      Me.SingleStageRadio.Name = "RB_Embankment"
      Me.SingleStageRadio.Size = New System.Drawing.Size(450, 14)
      Me.SingleStageRadio.TabIndex = 0
      Me.SingleStageRadio.Text = "RadioButton2"
      '
      'RangeRadio
      '
      Me.RangeRadio.Location = New System.Drawing.Point(17, 39)
      Me.RangeRadio.Name = "RB_PrestFromTo"
      Me.RangeRadio.Size = New System.Drawing.Size(450, 27)
      Me.RangeRadio.TabIndex = 1
      Me.RangeRadio.Text = "Prestations occur in stages from-to"
      '
      'ActiveCheck
      '
      Me.ActiveCheck.Location = New System.Drawing.Point(19, 26)
      Me.ActiveCheck.Name = "CHK_ActiveThisStage"
      Me.ActiveCheck.Size = New System.Drawing.Size(407, 14)
      Me.ActiveCheck.TabIndex = 0
      Me.ActiveCheck.Text = "CheckBox1"
      '
      'KeepBackUnitLabel
      '
      Me.KeepBackUnitLabel.Location = New System.Drawing.Point(352, 66)
      Me.KeepBackUnitLabel.Name = "Label2"
      Me.KeepBackUnitLabel.Size = New System.Drawing.Size(331, 27)
      Me.KeepBackUnitLabel.TabIndex = 19
      Me.KeepBackUnitLabel.Text = "Keep the vertical component ?"
      '
      'KeepBackLabel
      '
      Me.KeepBackLabel.Location = New System.Drawing.Point(1517, 66)
      Me.KeepBackLabel.Name = "Label3"
      Me.KeepBackLabel.Size = New System.Drawing.Size(37, 27)
      Me.KeepBackLabel.TabIndex = 18
      Me.KeepBackLabel.Text = "kN/m"
      '
      'KeepBackTextBox
      '
      Me.KeepBackTextBox.Enabled = False
      Me.KeepBackTextBox.Location = New System.Drawing.Point(344, 27)
      Me.KeepBackTextBox.Name = "TXT_XkeepBack"
      Me.KeepBackTextBox.Size = New System.Drawing.Size(174, 42)
      Me.KeepBackTextBox.TabIndex = 15
      '
      'KeepBehindCheck
      '
      Me.KeepBehindCheck.Location = New System.Drawing.Point(18, 66)
      Me.KeepBehindCheck.Name = "CHK_KeepFromWall"
      Me.KeepBehindCheck.Size = New System.Drawing.Size(351, 27)
      Me.KeepBehindCheck.TabIndex = 0
      Me.KeepBehindCheck.Text = "Keep this surcharge away from the wall by "
      '
      'ButtonPanel
      '
      Me.ButtonPanel.Controls.Add(Me.CancelButton)
      Me.ButtonPanel.Controls.Add(Me.OkButton)
      Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
      Me.ButtonPanel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(170, Byte), Integer))
      Me.ButtonPanel.Id = "toolStrip"
      Me.ButtonPanel.Location = New System.Drawing.Point(0, 1373)
      Me.ButtonPanel.Name = "pnlTop"
      Me.ButtonPanel.Size = New System.Drawing.Size(1543, 77)
      Me.ButtonPanel.TabIndex = 258
      Me.ButtonPanel.Text = "pnlTop"
      '
      'CancelButton
      '
      Me.CancelButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(233, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(239, Byte), Integer))
      Me.CancelButton.Location = New System.Drawing.Point(870, 2)
      Me.CancelButton.Name = "BTNCancel"
      Me.CancelButton.Size = New System.Drawing.Size(379, 69)
      Me.CancelButton.TabIndex = 173
      Me.CancelButton.Text = "Cancel"
      Me.CancelButton.UseVisualStyleBackColor = False
      '
      'OkButton
      '
      Me.OkButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(233, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(239, Byte), Integer))
      Me.OkButton.Location = New System.Drawing.Point(586, 2)
      Me.OkButton.Name = "BTNOk"
      Me.OkButton.Size = New System.Drawing.Size(379, 69)
      Me.OkButton.TabIndex = 260
      Me.OkButton.Text = "Ok"
      Me.OkButton.UseVisualStyleBackColor = False
      '
      'PositionGroup
      '
      Me.PositionGroup.Controls.Add(Me.ZLabel)
      Me.PositionGroup.Controls.Add(Me.XTextBox)
      Me.PositionGroup.Controls.Add(Me.XLabel)
      Me.PositionGroup.Controls.Add(Me.ZTextBox)
      Me.PositionGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(170, Byte), Integer))
      Me.PositionGroup.Location = New System.Drawing.Point(16, 39)
      Me.PositionGroup.Name = "GroupBox7"
      Me.PositionGroup.Size = New System.Drawing.Size(895, 312)
      Me.PositionGroup.TabIndex = 259
      Me.PositionGroup.TabStop = False
      Me.PositionGroup.Text = "LineLoad location"
      '
      'PointLoadGroup
      '
      Me.PointLoadGroup.Controls.Add(Me.PzUnitLabel)
      Me.PointLoadGroup.Controls.Add(Me.PxTextBox)
      Me.PointLoadGroup.Controls.Add(Me.PzTextBox)
      Me.PointLoadGroup.Controls.Add(Me.PxUnitLabel)
      Me.PointLoadGroup.Controls.Add(Me.PzLabel)
      Me.PointLoadGroup.Controls.Add(Me.PxLabel)
      Me.PointLoadGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(170, Byte), Integer))
      Me.PointLoadGroup.Location = New System.Drawing.Point(392, 39)
      Me.PointLoadGroup.Name = "GroupBox1"
      Me.PointLoadGroup.Size = New System.Drawing.Size(900, 312)
      Me.PointLoadGroup.TabIndex = 260
      Me.PointLoadGroup.TabStop = False
      Me.PointLoadGroup.Text = "LineLoad values : P=(px, pz)"
      '
      'SurfaceGroup
      '
      Me.SurfaceGroup.Controls.Add(Me.CutOffCheck)
      Me.SurfaceGroup.Controls.Add(Me.SurfaceRadio)
      Me.SurfaceGroup.Controls.Add(Me.WallRadio)
      Me.SurfaceGroup.Controls.Add(Me.SurfaceCheck)
      Me.SurfaceGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(170, Byte), Integer))
      Me.SurfaceGroup.Location = New System.Drawing.Point(16, 1099)
      Me.SurfaceGroup.Name = "GroupBox6"
      Me.SurfaceGroup.Size = New System.Drawing.Size(1540, 301)
      Me.SurfaceGroup.TabIndex = 173
      Me.SurfaceGroup.TabStop = False
      Me.SurfaceGroup.Text = "LineLoad is part of the section : not applicable to Culvert, not applicable to Sc" &
    "enario Diaphragm walls"
      '
      'CutOffCheck
      '
      Me.CutOffCheck.Location = New System.Drawing.Point(17, 79)
      Me.CutOffCheck.Name = "CutOffCheck"
      Me.CutOffCheck.Size = New System.Drawing.Size(377, 27)
      Me.CutOffCheck.TabIndex = 256
      Me.CutOffCheck.Text = "Cut off above elevation"
      '
      'SurfaceRadio
      '
      Me.SurfaceRadio.Checked = True
      Me.SurfaceRadio.Id = "SurfaceRadio"
      Me.SurfaceRadio.Location = New System.Drawing.Point(307, 79)
      Me.SurfaceRadio.Name = "SurfaceRadio"
      Me.SurfaceRadio.RadioGroupName = "LoadPlacement"
      Me.SurfaceRadio.Size = New System.Drawing.Size(1083, 27)
      Me.SurfaceRadio.TabIndex = 17
      Me.SurfaceRadio.Text = "Surface"
      '
      'WallRadio
      '
      Me.WallRadio.Id = "WallRadio"
      Me.WallRadio.Location = New System.Drawing.Point(307, 24)
      Me.WallRadio.Name = "WallRadio"
      Me.WallRadio.RadioGroupName = "LoadPlacement"
      Me.WallRadio.Size = New System.Drawing.Size(1083, 66)
      Me.WallRadio.TabIndex = 16
      Me.WallRadio.Text = "Wall"
      '
      'WallGroup
      '
      Me.WallGroup.Controls.Add(Me.KeepBackTextBox)
      Me.WallGroup.Controls.Add(Me.KeepBackUnitLabel)
      Me.WallGroup.Controls.Add(Me.KeepBackLabel)
      Me.WallGroup.Controls.Add(Me.KeepBehindCheck)
      Me.WallGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(170, Byte), Integer))
      Me.WallGroup.Location = New System.Drawing.Point(1542, 427)
      Me.WallGroup.Name = "GROUP_Location"
      Me.WallGroup.Size = New System.Drawing.Size(1540, 172)
      Me.WallGroup.TabIndex = 261
      Me.WallGroup.TabStop = False
      Me.WallGroup.Text = "Keep away from the wall if this LineLoad is behind a wall"
      Me.WallGroup.Visible = False
      '
      'StageGroup
      '
      Me.StageGroup.Controls.Add(Me.FromStageBox)
      Me.StageGroup.Controls.Add(Me.PointRadio)
      Me.StageGroup.Controls.Add(Me.SingleStageRadio)
      Me.StageGroup.Controls.Add(Me.ToStageBox)
      Me.StageGroup.Controls.Add(Me.RangeRadio)
      Me.StageGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(170, Byte), Integer))
      Me.StageGroup.Location = New System.Drawing.Point(16, 445)
      Me.StageGroup.Name = "GroupBox3"
      Me.StageGroup.Size = New System.Drawing.Size(1069, 286)
      Me.StageGroup.TabIndex = 174
      Me.StageGroup.TabStop = False
      Me.StageGroup.Text = "LineLoad is present"
      '
      'ActiveGroup
      '
      Me.ActiveGroup.Controls.Add(Me.ActiveCheck)
      Me.ActiveGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(170, Byte), Integer))
      Me.ActiveGroup.Location = New System.Drawing.Point(15, 469)
      Me.ActiveGroup.Name = "GroupBox2"
      Me.ActiveGroup.Size = New System.Drawing.Size(1540, 81)
      Me.ActiveGroup.TabIndex = 262
      Me.ActiveGroup.TabStop = False
      Me.ActiveGroup.Text = "LineLoad is present"
      '
      'FrameSkinner
      '
      Me.FrameSkinner.Form = Me
      '
      'NameGroup
      '
      Me.NameGroup.Controls.Add(Me.NameBox)
      Me.NameGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(170, Byte), Integer))
      Me.NameGroup.Location = New System.Drawing.Point(17, 176)
      Me.NameGroup.Name = "GroupBox5"
      Me.NameGroup.Size = New System.Drawing.Size(1377, 256)
      Me.NameGroup.TabIndex = 306
      Me.NameGroup.TabStop = False
      Me.NameGroup.Text = "LineLoad unique identification name"
      '
      'NameBox
      '
      Me.NameBox.Dock = System.Windows.Forms.DockStyle.Left
      Me.NameBox.Location = New System.Drawing.Point(2, 27)
      Me.NameBox.Name = "TXT_Name"
      Me.NameBox.Size = New System.Drawing.Size(418, 42)
      Me.NameBox.TabIndex = 1
      '
      'FRM_EditLineLoad
      '
      Me.AutoScaleBaseSize = New System.Drawing.Size(16, 24)
      Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(233, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(239, Byte), Integer))
      Me.ClientSize = New System.Drawing.Size(1543, 1093)
      Me.Controls.Add(Me.NameGroup)
      Me.Controls.Add(Me.ActiveGroup)
      Me.Controls.Add(Me.StageGroup)
      Me.Controls.Add(Me.WallGroup)
      Me.Controls.Add(Me.SurfaceGroup)
      Me.Controls.Add(Me.PointLoadGroup)
      Me.Controls.Add(Me.PositionGroup)
      Me.Controls.Add(Me.ButtonPanel)
      Me.HelpButton = True
      Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
      Me.MaximizeBox = False
      Me.MinimizeBox = False
      Me.Name = "Frm_EditLineLoad"
      Me.ShowInTaskbar = False
      Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
      Me.Text = "LineLoad properties"
      CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
      Me.ButtonPanel.ResumeLayout(False)
      Me.PositionGroup.ResumeLayout(False)
      Me.PositionGroup.PerformLayout()
      Me.PointLoadGroup.ResumeLayout(False)
      Me.PointLoadGroup.PerformLayout()
      Me.SurfaceGroup.ResumeLayout(False)
      Me.WallGroup.ResumeLayout(False)
      Me.WallGroup.PerformLayout()
      Me.StageGroup.ResumeLayout(False)
      Me.StageGroup.PerformLayout()
      Me.ActiveGroup.ResumeLayout(False)
      Me.NameGroup.ResumeLayout(False)
      Me.NameGroup.PerformLayout()
      Me.ResumeLayout(False)

   End Sub
   Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
   Friend WithEvents ZLabel As System.Windows.Forms.Label
   Friend WithEvents ZTextBox As System.Windows.Forms.TextBox
   Friend WithEvents XLabel As System.Windows.Forms.Label
   Friend WithEvents XTextBox As System.Windows.Forms.TextBox
   Friend WithEvents PzLabel As System.Windows.Forms.Label
   Friend WithEvents PxLabel As System.Windows.Forms.Label
   Friend WithEvents PointRadio As System.Windows.Forms.RadioButton
   Friend WithEvents ToStageBox As System.Windows.Forms.TextBox
   Friend WithEvents FromStageBox As System.Windows.Forms.TextBox
   Friend WithEvents RangeRadio As System.Windows.Forms.RadioButton
   Friend WithEvents SingleStageRadio As System.Windows.Forms.RadioButton
   Friend WithEvents SurfaceCheck As System.Windows.Forms.CheckBox
   Friend WithEvents ActiveCheck As System.Windows.Forms.CheckBox
   Friend WithEvents PzTextBox As System.Windows.Forms.TextBox
   Friend WithEvents PxTextBox As System.Windows.Forms.TextBox
   Friend WithEvents KeepBehindCheck As System.Windows.Forms.CheckBox
   Friend WithEvents KeepBackTextBox As System.Windows.Forms.TextBox
   Friend WithEvents PzUnitLabel As System.Windows.Forms.Label
   Friend WithEvents PxUnitLabel As System.Windows.Forms.Label
   Friend WithEvents KeepBackUnitLabel As System.Windows.Forms.Label
   Friend WithEvents KeepBackLabel As System.Windows.Forms.Label
End Class
