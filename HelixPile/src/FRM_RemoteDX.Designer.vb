<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_RemoteDX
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_RemoteDX))
    Me.TitleLabel = New System.Windows.Forms.Label()
    Me.ImagePanel = New System.Windows.Forms.Panel()
    Me.SelectLicenseButton = New System.Windows.Forms.Button()
    Me.IconPictureBox = New System.Windows.Forms.PictureBox()
    Me.HeaderPanel = New System.Windows.Forms.Panel()
    Me.ShowEyeButton = New System.Windows.Forms.Button()
    Me.HideEyeButton = New System.Windows.Forms.Button()
    Me.OptionCheckBox = New System.Windows.Forms.CheckBox()
    Me.LoginPanel = New System.Windows.Forms.Panel()
    Me.RemoveUserButton = New System.Windows.Forms.Button()
    Me.ToggleActivationCodeButton = New System.Windows.Forms.Button()
    Me.TogglePasswordButton = New System.Windows.Forms.Button()
    Me.ActivationCodeTextBox = New System.Windows.Forms.TextBox()
    Me.ActivationCodeLabel = New System.Windows.Forms.Label()
    Me.PasswordTextBox = New System.Windows.Forms.TextBox()
    Me.PasswordLabel = New System.Windows.Forms.Label()
    Me.UserNameComboBox = New System.Windows.Forms.ComboBox()
    Me.UserNameLabel = New System.Windows.Forms.Label()
    Me.OkButton = New System.Windows.Forms.Button()
    Me.CancelButton = New System.Windows.Forms.Button()
    Me.ButtonPanel = New System.Windows.Forms.Panel()
    Me.BackgroundPanel = New System.Windows.Forms.Panel()
    Me.LogoPictureBox = New System.Windows.Forms.PictureBox()
    Me.ImagePictureBox = New System.Windows.Forms.PictureBox()
    Me.BackgroundPictureBox = New System.Windows.Forms.PictureBox()
    Me.FooterLabel = New System.Windows.Forms.Label()
    Me.MainPanel = New System.Windows.Forms.Panel()
    Me.ImagePanel.SuspendLayout()
    CType(Me.IconPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.HeaderPanel.SuspendLayout()
    Me.LoginPanel.SuspendLayout()
    Me.ButtonPanel.SuspendLayout()
    Me.BackgroundPanel.SuspendLayout()
    CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.ImagePictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.BackgroundPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.MainPanel.SuspendLayout()
    Me.SuspendLayout()
    '
    'TitleLabel
    '
    Me.TitleLabel.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TitleLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 23.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
    Me.TitleLabel.ForeColor = System.Drawing.SystemColors.ButtonHighlight
    Me.TitleLabel.Location = New System.Drawing.Point(871, 42)
    Me.TitleLabel.Name = "TitleLabel"
    Me.TitleLabel.Size = New System.Drawing.Size(433, 288)
    Me.TitleLabel.TabIndex = 396
    Me.TitleLabel.Text = "LOGIN"
    Me.TitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'ImagePanel
    '
    Me.ImagePanel.Controls.Add(Me.SelectLicenseButton)
    Me.ImagePanel.Dock = System.Windows.Forms.DockStyle.Fill
    Me.ImagePanel.Location = New System.Drawing.Point(384, 42)
    Me.ImagePanel.Name = "ImagePanel"
    Me.ImagePanel.Padding = New System.Windows.Forms.Padding(16, 26, 16, 21)
    Me.ImagePanel.Size = New System.Drawing.Size(306, 288)
    Me.ImagePanel.TabIndex = 333
    '
    'SelectLicenseButton
    '
    Me.SelectLicenseButton.BackColor = System.Drawing.Color.DimGray
    Me.SelectLicenseButton.BackgroundImage = CType(resources.GetObject("SelectLicenseButton.BackgroundImage"), System.Drawing.Image)
    Me.SelectLicenseButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
    Me.SelectLicenseButton.Dock = System.Windows.Forms.DockStyle.Fill
    Me.SelectLicenseButton.FlatAppearance.BorderSize = 1
    Me.SelectLicenseButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.SelectLicenseButton.ForeColor = System.Drawing.Color.Transparent
    Me.SelectLicenseButton.Location = New System.Drawing.Point(3, 26)
    Me.SelectLicenseButton.Margin = New System.Windows.Forms.Padding(1)
    Me.SelectLicenseButton.Name = "SelectLicenseButton"
    Me.SelectLicenseButton.Padding = New System.Windows.Forms.Padding(1, 16, 1, 16)
    Me.SelectLicenseButton.Size = New System.Drawing.Size(260, 82)
    Me.SelectLicenseButton.TabIndex = 379
    Me.SelectLicenseButton.UseVisualStyleBackColor = True
    '
    'IconPictureBox
    '
    Me.IconPictureBox.BackgroundImage = CType(resources.GetObject("IconPictureBox.BackgroundImage"), System.Drawing.Image)
    Me.IconPictureBox.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
    Me.IconPictureBox.Dock = System.Windows.Forms.DockStyle.Left
    Me.IconPictureBox.Location = New System.Drawing.Point(76, 42)
    Me.IconPictureBox.Margin = New System.Windows.Forms.Padding(1)
    Me.IconPictureBox.Name = "IconPictureBox"
    Me.IconPictureBox.Size = New System.Drawing.Size(33, 288)
    Me.IconPictureBox.TabIndex = 306
    Me.IconPictureBox.TabStop = False
    '
    'HeaderPanel
    '
    Me.HeaderPanel.BackColor = System.Drawing.Color.DimGray
    Me.HeaderPanel.Controls.Add(Me.TitleLabel)
    Me.HeaderPanel.Controls.Add(Me.ImagePanel)
    Me.HeaderPanel.Controls.Add(Me.ShowEyeButton)
    Me.HeaderPanel.Controls.Add(Me.HideEyeButton)
    Me.HeaderPanel.Controls.Add(Me.IconPictureBox)
    Me.HeaderPanel.Controls.Add(Me.OptionCheckBox)
    Me.HeaderPanel.Dock = System.Windows.Forms.DockStyle.Top
    Me.HeaderPanel.Location = New System.Drawing.Point(1, 1)
    Me.HeaderPanel.Name = "HeaderPanel"
    Me.HeaderPanel.Padding = New System.Windows.Forms.Padding(76, 42, 76, 42)
    Me.HeaderPanel.Size = New System.Drawing.Size(1090, 310)
    Me.HeaderPanel.TabIndex = 1
    '
    'ShowEyeButton
    '
    Me.ShowEyeButton.BackColor = System.Drawing.Color.DimGray
    Me.ShowEyeButton.BackgroundImage = CType(resources.GetObject("ShowEyeButton.BackgroundImage"), System.Drawing.Image)
    Me.ShowEyeButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
    Me.ShowEyeButton.Location = New System.Drawing.Point(1370, 342)
    Me.ShowEyeButton.Name = "ShowEyeButton"
    Me.ShowEyeButton.Size = New System.Drawing.Size(261, 298)
    Me.ShowEyeButton.TabIndex = 295
    Me.ShowEyeButton.UseVisualStyleBackColor = True
    Me.ShowEyeButton.Visible = False
    '
    'HideEyeButton
    '
    Me.HideEyeButton.BackColor = System.Drawing.Color.DimGray
    Me.HideEyeButton.BackgroundImage = CType(resources.GetObject("HideEyeButton.BackgroundImage"), System.Drawing.Image)
    Me.HideEyeButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
    Me.HideEyeButton.Location = New System.Drawing.Point(1371, 342)
    Me.HideEyeButton.Name = "HideEyeButton"
    Me.HideEyeButton.Size = New System.Drawing.Size(306, 298)
    Me.HideEyeButton.TabIndex = 312
    Me.HideEyeButton.UseVisualStyleBackColor = True
    Me.HideEyeButton.Visible = False
    '
    'OptionCheckBox
    '
    Me.OptionCheckBox.AutoSize = False
    Me.OptionCheckBox.Checked = False
    Me.OptionCheckBox.CheckState = System.Windows.Forms.CheckState.Unchecked
    Me.OptionCheckBox.Location = New System.Drawing.Point(1372, 297)
    Me.OptionCheckBox.Name = "OptionCheckBox"
    Me.OptionCheckBox.Size = New System.Drawing.Size(381, 28)
    Me.OptionCheckBox.TabIndex = 173
    Me.OptionCheckBox.Text = "LICENSE ONLINE"
    Me.OptionCheckBox.UseVisualStyleBackColor = False
    Me.OptionCheckBox.Visible = False
    '
    'LoginPanel
    '
    Me.LoginPanel.BackColor = System.Drawing.Color.DimGray
    Me.LoginPanel.Controls.Add(Me.RemoveUserButton)
    Me.LoginPanel.Controls.Add(Me.ToggleActivationCodeButton)
    Me.LoginPanel.Controls.Add(Me.TogglePasswordButton)
    Me.LoginPanel.Controls.Add(Me.ActivationCodeTextBox)
    Me.LoginPanel.Controls.Add(Me.ActivationCodeLabel)
    Me.LoginPanel.Controls.Add(Me.PasswordTextBox)
    Me.LoginPanel.Controls.Add(Me.PasswordLabel)
    Me.LoginPanel.Controls.Add(Me.UserNameComboBox)
    Me.LoginPanel.Controls.Add(Me.UserNameLabel)
    Me.LoginPanel.Dock = System.Windows.Forms.DockStyle.Top
    Me.LoginPanel.Location = New System.Drawing.Point(1, 310)
    Me.LoginPanel.Name = "LoginPanel"
    Me.LoginPanel.Padding = New System.Windows.Forms.Padding(76, 42, 290, 76)
    Me.LoginPanel.Size = New System.Drawing.Size(1090, 388)
    Me.LoginPanel.TabIndex = 0
    '
    'RemoveUserButton
    '
    Me.RemoveUserButton.BackColor = System.Drawing.Color.DimGray
    Me.RemoveUserButton.BackgroundImage = CType(resources.GetObject("RemoveUserButton.BackgroundImage"), System.Drawing.Image)
    Me.RemoveUserButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
    Me.RemoveUserButton.FlatAppearance.BorderSize = 1
    Me.RemoveUserButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.RemoveUserButton.ForeColor = System.Drawing.Color.Transparent
    Me.RemoveUserButton.Location = New System.Drawing.Point(386, 262)
    Me.RemoveUserButton.Margin = New System.Windows.Forms.Padding(1)
    Me.RemoveUserButton.Name = "RemoveUserButton"
    Me.RemoveUserButton.Size = New System.Drawing.Size(82, 79)
    Me.RemoveUserButton.TabIndex = 364
    Me.RemoveUserButton.UseVisualStyleBackColor = True
    '
    'ToggleActivationCodeButton
    '
    Me.ToggleActivationCodeButton.BackColor = System.Drawing.Color.DimGray
    Me.ToggleActivationCodeButton.BackgroundImage = CType(resources.GetObject("ToggleActivationCodeButton.BackgroundImage"), System.Drawing.Image)
    Me.ToggleActivationCodeButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
    Me.ToggleActivationCodeButton.FlatAppearance.BorderSize = 1
    Me.ToggleActivationCodeButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.ToggleActivationCodeButton.ForeColor = System.Drawing.Color.Transparent
    Me.ToggleActivationCodeButton.Location = New System.Drawing.Point(1373, 423)
    Me.ToggleActivationCodeButton.Name = "ToggleActivationCodeButton"
    Me.ToggleActivationCodeButton.Size = New System.Drawing.Size(71, 71)
    Me.ToggleActivationCodeButton.TabIndex = 405
    Me.ToggleActivationCodeButton.UseVisualStyleBackColor = True
    '
    'TogglePasswordButton
    '
    Me.TogglePasswordButton.BackColor = System.Drawing.Color.DimGray
    Me.TogglePasswordButton.BackgroundImage = CType(resources.GetObject("TogglePasswordButton.BackgroundImage"), System.Drawing.Image)
    Me.TogglePasswordButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
    Me.TogglePasswordButton.FlatAppearance.BorderSize = 1
    Me.TogglePasswordButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.TogglePasswordButton.ForeColor = System.Drawing.Color.Transparent
    Me.TogglePasswordButton.Location = New System.Drawing.Point(1373, 371)
    Me.TogglePasswordButton.Margin = New System.Windows.Forms.Padding(1)
    Me.TogglePasswordButton.Name = "TogglePasswordButton"
    Me.TogglePasswordButton.Size = New System.Drawing.Size(71, 71)
    Me.TogglePasswordButton.TabIndex = 1086
    Me.TogglePasswordButton.UseVisualStyleBackColor = True
    '
    'ActivationCodeTextBox
    '
    Me.ActivationCodeTextBox.Dock = System.Windows.Forms.DockStyle.Top
    Me.ActivationCodeTextBox.Location = New System.Drawing.Point(76, 1374)
    Me.ActivationCodeTextBox.Name = "ActivationCodeTextBox"
    Me.ActivationCodeTextBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(172)
    Me.ActivationCodeTextBox.Size = New System.Drawing.Size(330, 42)
    Me.ActivationCodeTextBox.TabIndex = 396
    '
    'ActivationCodeLabel
    '
    Me.ActivationCodeLabel.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.ActivationCodeLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
    Me.ActivationCodeLabel.ForeColor = System.Drawing.SystemColors.ControlLightLight
    Me.ActivationCodeLabel.Location = New System.Drawing.Point(76, 433)
    Me.ActivationCodeLabel.Margin = New System.Windows.Forms.Padding(2, 1, 2, 76)
    Me.ActivationCodeLabel.Name = "ActivationCodeLabel"
    Me.ActivationCodeLabel.Size = New System.Drawing.Size(330, 258)
    Me.ActivationCodeLabel.TabIndex = 376
    Me.ActivationCodeLabel.Text = "PASSWORD"
    Me.ActivationCodeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'PasswordTextBox
    '
    Me.PasswordTextBox.Dock = System.Windows.Forms.DockStyle.Top
    Me.PasswordTextBox.Location = New System.Drawing.Point(76, 287)
    Me.PasswordTextBox.Name = "PasswordTextBox"
    Me.PasswordTextBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(172)
    Me.PasswordTextBox.Size = New System.Drawing.Size(330, 42)
    Me.PasswordTextBox.TabIndex = 379
    '
    'PasswordLabel
    '
    Me.PasswordLabel.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.PasswordLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
    Me.PasswordLabel.ForeColor = System.Drawing.SystemColors.ControlLightLight
    Me.PasswordLabel.Location = New System.Drawing.Point(76, 1086)
    Me.PasswordLabel.Margin = New System.Windows.Forms.Padding(2, 1, 2, 76)
    Me.PasswordLabel.Name = "PasswordLabel"
    Me.PasswordLabel.Size = New System.Drawing.Size(330, 258)
    Me.PasswordLabel.TabIndex = 363
    Me.PasswordLabel.Text = "ACTIVATION CODE"
    Me.PasswordLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'UserNameComboBox
    '
    Me.UserNameComboBox.Dock = System.Windows.Forms.DockStyle.Top
    Me.UserNameComboBox.FormattingEnabled = False
    Me.UserNameComboBox.Items.AddRange(New Object() {"SAMPLE USER"})
    Me.UserNameComboBox.Location = New System.Drawing.Point(76, 298)
    Me.UserNameComboBox.Name = "UserNameComboBox"
    Me.UserNameComboBox.Size = New System.Drawing.Size(330, 67)
    Me.UserNameComboBox.TabIndex = 285
    '
    'UserNameLabel
    '
    Me.UserNameLabel.Dock = System.Windows.Forms.DockStyle.Top
    Me.UserNameLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
    Me.UserNameLabel.ForeColor = System.Drawing.SystemColors.ControlLightLight
    Me.UserNameLabel.Location = New System.Drawing.Point(76, 42)
    Me.UserNameLabel.Name = "UserNameLabel"
    Me.UserNameLabel.Size = New System.Drawing.Size(330, 82)
    Me.UserNameLabel.TabIndex = 290
    Me.UserNameLabel.Text = "USER NAME"
    Me.UserNameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'OkButton
    '
    Me.OkButton.BackColor = System.Drawing.SystemColors.ButtonHighlight
    Me.OkButton.Dock = System.Windows.Forms.DockStyle.Right
    Me.OkButton.FlatStyle = System.Windows.Forms.FlatStyle.Popup
    Me.OkButton.Location = New System.Drawing.Point(345, 42)
    Me.OkButton.Name = "OkButton"
    Me.OkButton.Size = New System.Drawing.Size(843, 72)
    Me.OkButton.TabIndex = 304
    Me.OkButton.Text = "CANCEL"
    Me.OkButton.UseVisualStyleBackColor = True
    '
    'CancelButton
    '
    Me.CancelButton.BackColor = System.Drawing.SystemColors.ButtonHighlight
    Me.CancelButton.Dock = System.Windows.Forms.DockStyle.Left
    Me.CancelButton.FlatStyle = System.Windows.Forms.FlatStyle.Popup
    Me.CancelButton.Location = New System.Drawing.Point(42, 42)
    Me.CancelButton.Name = "CancelButton"
    Me.CancelButton.Size = New System.Drawing.Size(843, 72)
    Me.CancelButton.TabIndex = 306
    Me.CancelButton.Text = "OK"
    Me.CancelButton.UseVisualStyleBackColor = True
    '
    'ButtonPanel
    '
    Me.ButtonPanel.Controls.Add(Me.OkButton)
    Me.ButtonPanel.Controls.Add(Me.CancelButton)
    Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.ButtonPanel.Location = New System.Drawing.Point(1, 1095)
    Me.ButtonPanel.Name = "ButtonPanel"
    Me.ButtonPanel.Padding = New System.Windows.Forms.Padding(42)
    Me.ButtonPanel.Size = New System.Drawing.Size(1090, 321)
    Me.ButtonPanel.TabIndex = 2
    '
    'BackgroundPanel
    '
    Me.BackgroundPanel.Controls.Add(Me.LogoPictureBox)
    Me.BackgroundPanel.Controls.Add(Me.ImagePictureBox)
    Me.BackgroundPanel.Controls.Add(Me.BackgroundPictureBox)
    Me.BackgroundPanel.Dock = System.Windows.Forms.DockStyle.Left
    Me.BackgroundPanel.Location = New System.Drawing.Point(1, 1)
    Me.BackgroundPanel.Name = "BackgroundPanel"
    Me.BackgroundPanel.Size = New System.Drawing.Size(401, 826)
    Me.BackgroundPanel.TabIndex = 263
    '
    'LogoPictureBox
    '
    Me.LogoPictureBox.BackColor = System.Drawing.Color.Transparent
    Me.LogoPictureBox.BackgroundImage = CType(resources.GetObject("LogoPictureBox.BackgroundImage"), System.Drawing.Image)
    Me.LogoPictureBox.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
    Me.LogoPictureBox.Location = New System.Drawing.Point(23, 1376)
    Me.LogoPictureBox.Name = "LogoPictureBox"
    Me.LogoPictureBox.Size = New System.Drawing.Size(1377, 364)
    Me.LogoPictureBox.TabIndex = 304
    Me.LogoPictureBox.TabStop = False
    '
    'ImagePictureBox
    '
    Me.ImagePictureBox.BackColor = System.Drawing.Color.Transparent
    Me.ImagePictureBox.BackgroundImage = CType(resources.GetObject("ImagePictureBox.BackgroundImage"), System.Drawing.Image)
    Me.ImagePictureBox.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
    Me.ImagePictureBox.Location = New System.Drawing.Point(436, 42)
    Me.ImagePictureBox.Name = "ImagePictureBox"
    Me.ImagePictureBox.Size = New System.Drawing.Size(843, 458)
    Me.ImagePictureBox.TabIndex = 306
    Me.ImagePictureBox.TabStop = False
    '
    'BackgroundPictureBox
    '
    Me.BackgroundPictureBox.BackColor = System.Drawing.Color.Transparent
    Me.BackgroundPictureBox.BackgroundImage = CType(resources.GetObject("BackgroundPictureBox.BackgroundImage"), System.Drawing.Image)
    Me.BackgroundPictureBox.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
    Me.BackgroundPictureBox.Location = New System.Drawing.Point(1, 1)
    Me.BackgroundPictureBox.Name = "BackgroundPictureBox"
    Me.BackgroundPictureBox.Size = New System.Drawing.Size(1375, 1378)
    Me.BackgroundPictureBox.TabIndex = 263
    Me.BackgroundPictureBox.TabStop = False
    '
    'FooterLabel
    '
    Me.FooterLabel.Dock = System.Windows.Forms.DockStyle.Fill
    Me.FooterLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
    Me.FooterLabel.ForeColor = System.Drawing.Color.RosyBrown
    Me.FooterLabel.Location = New System.Drawing.Point(1, 1071)
    Me.FooterLabel.Margin = New System.Windows.Forms.Padding(2, 1, 2, 76)
    Me.FooterLabel.Name = "FooterLabel"
    Me.FooterLabel.Padding = New System.Windows.Forms.Padding(42, 26, 42, 1)
    Me.FooterLabel.Size = New System.Drawing.Size(1090, 297)
    Me.FooterLabel.TabIndex = 321
    Me.FooterLabel.Text = "LICENSE MANAGER"
    '
    'MainPanel
    '
    Me.MainPanel.BackColor = System.Drawing.Color.DimGray
    Me.MainPanel.Controls.Add(Me.FooterLabel)
    Me.MainPanel.Controls.Add(Me.ButtonPanel)
    Me.MainPanel.Controls.Add(Me.LoginPanel)
    Me.MainPanel.Controls.Add(Me.HeaderPanel)
    Me.MainPanel.Dock = System.Windows.Forms.DockStyle.Fill
    Me.MainPanel.Location = New System.Drawing.Point(402, 1)
    Me.MainPanel.Name = "MainPanel"
    Me.MainPanel.Size = New System.Drawing.Size(1090, 826)
    Me.MainPanel.TabIndex = 306
    '
    'FRM_RemoteDX
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 19.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.BackColor = System.Drawing.Color.DimGray
    Me.ClientSize = New System.Drawing.Size(1379, 826)
    Me.Controls.Add(Me.BackgroundPanel)
    Me.Controls.Add(Me.MainPanel)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
    Me.MaximizeBox = True
    Me.MinimizeBox = True
    Me.Name = "FRM_RemoteDX"
    Me.ShowIcon = True
    Me.ShowInTaskbar = True
    Me.Text = "DeepGIS MODELS ACTIVATION MANAGER"
    Me.ImagePanel.ResumeLayout(False)
    CType(Me.IconPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
    Me.HeaderPanel.ResumeLayout(False)
    Me.HeaderPanel.PerformLayout()
    Me.LoginPanel.ResumeLayout(False)
    Me.LoginPanel.PerformLayout()
    Me.ButtonPanel.ResumeLayout(False)
    Me.BackgroundPanel.ResumeLayout(False)
    CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.ImagePictureBox, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.BackgroundPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
    Me.MainPanel.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents TitleLabel As System.Windows.Forms.Label
  Friend WithEvents ImagePanel As System.Windows.Forms.Panel
  Friend WithEvents SelectLicenseButton As System.Windows.Forms.Button
  Friend WithEvents IconPictureBox As System.Windows.Forms.PictureBox
  Friend WithEvents HeaderPanel As System.Windows.Forms.Panel
  Friend WithEvents ShowEyeButton As System.Windows.Forms.Button
  Friend WithEvents HideEyeButton As System.Windows.Forms.Button
  Friend WithEvents OptionCheckBox As System.Windows.Forms.CheckBox
  Friend WithEvents LoginPanel As System.Windows.Forms.Panel
  Friend WithEvents RemoveUserButton As System.Windows.Forms.Button
  Friend WithEvents ToggleActivationCodeButton As System.Windows.Forms.Button
  Friend WithEvents TogglePasswordButton As System.Windows.Forms.Button
  Friend WithEvents ActivationCodeTextBox As System.Windows.Forms.TextBox
  Friend WithEvents ActivationCodeLabel As System.Windows.Forms.Label
  Friend WithEvents PasswordTextBox As System.Windows.Forms.TextBox
  Friend WithEvents PasswordLabel As System.Windows.Forms.Label
  Friend WithEvents UserNameComboBox As System.Windows.Forms.ComboBox
  Friend WithEvents UserNameLabel As System.Windows.Forms.Label
  Friend WithEvents OkButton As System.Windows.Forms.Button
  Friend WithEvents CancelButton As System.Windows.Forms.Button
  Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
  Friend WithEvents BackgroundPanel As System.Windows.Forms.Panel
  Friend WithEvents LogoPictureBox As System.Windows.Forms.PictureBox
  Friend WithEvents ImagePictureBox As System.Windows.Forms.PictureBox
  Friend WithEvents BackgroundPictureBox As System.Windows.Forms.PictureBox
  Friend WithEvents FooterLabel As Label
  Friend WithEvents MainPanel As Panel
End Class
