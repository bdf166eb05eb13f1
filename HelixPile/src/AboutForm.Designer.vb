Partial Class AboutForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents BannerPicture As System.Windows.Forms.PictureBox
    Friend WithEvents LogoPicture As System.Windows.Forms.PictureBox
    Friend WithEvents FooterLabel As System.Windows.Forms.Label
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents NoticeLabel As System.Windows.Forms.Label
    Friend WithEvents MainTabs As System.Windows.Forms.TabControl
    Friend WithEvents AboutTab As System.Windows.Forms.TabPage
    Friend WithEvents LicenseTab As System.Windows.Forms.TabPage
    Friend WithEvents LicenseTextBox As System.Windows.Forms.TextBox
    Friend WithEvents VersionLabel As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AboutForm))
        Me.LogoPicture = New System.Windows.Forms.PictureBox()
        Me.BannerPicture = New System.Windows.Forms.PictureBox()
        Me.FooterLabel = New System.Windows.Forms.Label()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.VersionLabel = New System.Windows.Forms.Label()
        Me.NoticeLabel = New System.Windows.Forms.Label()
        Me.MainTabs = New System.Windows.Forms.TabControl()
        Me.AboutTab = New System.Windows.Forms.TabPage()
        Me.LicenseTab = New System.Windows.Forms.TabPage()
        Me.LicenseTextBox = New System.Windows.Forms.TextBox()
        CType(Me.LogoPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BannerPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainTabs.SuspendLayout()
        Me.AboutTab.SuspendLayout()
        Me.LicenseTab.SuspendLayout()
        Me.SuspendLayout()
        '
        'LogoPicture
        '
        Me.LogoPicture.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.LogoPicture.Location = New System.Drawing.Point(16, 786)
        Me.LogoPicture.Name = "PictureBox1"
        Me.LogoPicture.Size = New System.Drawing.Size(462, 455)
        Me.LogoPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.LogoPicture.TabIndex = 1
        Me.LogoPicture.TabStop = True
        '
        'BannerPicture
        '
        Me.BannerPicture.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.BannerPicture.Location = New System.Drawing.Point(3, 787)
        Me.BannerPicture.Name = "PictureBox2"
        Me.BannerPicture.Size = New System.Drawing.Size(788, 390)
        Me.BannerPicture.TabIndex = 15
        Me.BannerPicture.TabStop = True
        '
        'FooterLabel
        '
        Me.FooterLabel.Location = New System.Drawing.Point(16, 789)
        Me.FooterLabel.Name = "Label5"
        Me.FooterLabel.Size = New System.Drawing.Size(790, 27)
        Me.FooterLabel.TabIndex = 16
        Me.FooterLabel.Text = "DeepFND is property of ...."
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(791, 792)
        Me.OkButton.Name = "BTNok"
        Me.OkButton.Size = New System.Drawing.Size(390, 70)
        Me.OkButton.TabIndex = 18
        Me.OkButton.Text = "OK"
        '
        'TitleLabel
        '
        Me.TitleLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.TitleLabel.Location = New System.Drawing.Point(28, 2)
        Me.TitleLabel.Name = "Label1"
        Me.TitleLabel.Size = New System.Drawing.Size(403, 27)
        Me.TitleLabel.TabIndex = 19
        Me.TitleLabel.Text = "DeepFND v"
        Me.TitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VersionLabel
        '
        Me.VersionLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.VersionLabel.Location = New System.Drawing.Point(343, 2)
        Me.VersionLabel.Name = "Label3"
        Me.VersionLabel.Size = New System.Drawing.Size(364, 27)
        Me.VersionLabel.TabIndex = 20
        Me.VersionLabel.Text = "- Calculation Module"
        '
        'NoticeLabel
        '
        Me.NoticeLabel.Location = New System.Drawing.Point(16, 793)
        Me.NoticeLabel.Name = "Label2"
        Me.NoticeLabel.Size = New System.Drawing.Size(794, 27)
        Me.NoticeLabel.TabIndex = 21
        Me.NoticeLabel.Text = "Free Version"
        '
        'MainTabs
        '
        Me.MainTabs.Controls.Add(Me.AboutTab)
        Me.MainTabs.Controls.Add(Me.LicenseTab)
        Me.MainTabs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainTabs.Location = New System.Drawing.Point(1, 1)
        Me.MainTabs.Name = "TabControl1"
        Me.MainTabs.SelectedIndex = 1
        Me.MainTabs.Size = New System.Drawing.Size(795, 796)
        Me.MainTabs.TabIndex = 23
        '
        'AboutTab
        '
        Me.AboutTab.BackColor = System.Drawing.SystemColors.Control
        Me.AboutTab.Controls.Add(Me.TitleLabel)
        Me.AboutTab.Controls.Add(Me.LogoPicture)
        Me.AboutTab.Controls.Add(Me.VersionLabel)
        Me.AboutTab.Location = New System.Drawing.Point(15, 68)
        Me.AboutTab.Name = "TabPage1"
        Me.AboutTab.Padding = New System.Windows.Forms.Padding(2)
        Me.AboutTab.Size = New System.Drawing.Size(317, 797)
        Me.AboutTab.TabIndex = 1
        Me.AboutTab.Text = "About"
        '
        'LicenseTab
        '
        Me.LicenseTab.BackColor = System.Drawing.SystemColors.Control
        Me.LicenseTab.Controls.Add(Me.LicenseTextBox)
        Me.LicenseTab.Location = New System.Drawing.Point(15, 68)
        Me.LicenseTab.Name = "TabPage2"
        Me.LicenseTab.Padding = New System.Windows.Forms.Padding(2)
        Me.LicenseTab.Size = New System.Drawing.Size(317, 797)
        Me.LicenseTab.TabIndex = 0
        Me.LicenseTab.Text = "Libraries"
        Me.LicenseTab.UseVisualStyleBackColor = False
        '
        'LicenseTextBox
        '
        Me.LicenseTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LicenseTextBox.Location = New System.Drawing.Point(2, 2)
        Me.LicenseTextBox.Multiline = True
        Me.LicenseTextBox.Name = "TextBox1"
        Me.LicenseTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.LicenseTextBox.Size = New System.Drawing.Size(798, 799)
        Me.LicenseTextBox.TabIndex = 1
        Me.LicenseTextBox.Text = resources.GetString("TextBox1.Text")
        '
        'AboutForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(16, 24)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(795, 800)
        Me.Controls.Add(Me.MainTabs)
        Me.Controls.Add(Me.NoticeLabel)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.FooterLabel)
        Me.Controls.Add(Me.BannerPicture)
        Me.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.Name = "AboutForm"
        Me.ShowInTaskbar = True
        Me.Text = "About"
        CType(Me.LogoPicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BannerPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainTabs.ResumeLayout(False)
        Me.AboutTab.ResumeLayout(False)
        Me.AboutTab.PerformLayout()
        Me.LicenseTab.ResumeLayout(False)
        Me.LicenseTab.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
