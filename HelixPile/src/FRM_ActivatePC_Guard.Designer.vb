<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_ActivatePC_Guard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_ActivatePC_Guard))
        Me.HeaderLabel = New System.Windows.Forms.Label()
        Me.SubheaderLabel = New System.Windows.Forms.Label()
        Me.HardwareIdBox = New System.Windows.Forms.TextBox()
        Me.SecondIdBox = New System.Windows.Forms.TextBox()
        Me.TopGroup = New System.Windows.Forms.GroupBox()
        Me.MiddleGroup = New System.Windows.Forms.GroupBox()
        Me.RemovePanel = New System.Windows.Forms.Panel()
        Me.RemoveLabel = New System.Windows.Forms.Label()
        Me.RemoveKeyBox = New System.Windows.Forms.TextBox()
        Me.ActivateRadio = New System.Windows.Forms.RadioButton()
        Me.EnterApplicationRadio = New System.Windows.Forms.RadioButton()
        Me.RemoveRadio = New System.Windows.Forms.RadioButton()
        Me.ExtendRadio = New System.Windows.Forms.RadioButton()
        Me.KeyTextBox = New System.Windows.Forms.TextBox()
        Me.FooterLabel = New System.Windows.Forms.Label()
        Me.BottomGroup = New System.Windows.Forms.GroupBox()
        Me.InstructionLabel = New System.Windows.Forms.Label()
        Me.ReadButton = New System.Windows.Forms.Button()
        Me.ConvertButton = New System.Windows.Forms.Button()
        Me.StatusBox = New System.Windows.Forms.TextBox()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.ExitButton = New System.Windows.Forms.Button()
        Me.InfoLabel = New System.Windows.Forms.Label()
        Me.MessageLabel = New System.Windows.Forms.Label()
        Me.InfoPanel = New System.Windows.Forms.Panel()
        Me.FirstLink = New System.Windows.Forms.LinkLabel()
        Me.SecondLink = New System.Windows.Forms.LinkLabel()
        Me.ThirdLink = New System.Windows.Forms.LinkLabel()
        Me.LinksGroup = New System.Windows.Forms.GroupBox()
        Me.FourthLink = New System.Windows.Forms.LinkLabel()
        Me.TopGroup.SuspendLayout()
        Me.MiddleGroup.SuspendLayout()
        Me.RemovePanel.SuspendLayout()
        Me.BottomGroup.SuspendLayout()
        Me.InfoPanel.SuspendLayout()
        Me.LinksGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'HeaderLabel
        '
        Me.HeaderLabel.Location = New System.Drawing.Point(76, 24)
        Me.HeaderLabel.Name = "HeaderLabel"
        Me.HeaderLabel.Size = New System.Drawing.Size(301, 14)
        Me.HeaderLabel.TabIndex = 2
        Me.HeaderLabel.Text = "User Name"
        Me.HeaderLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SubheaderLabel
        '
        Me.SubheaderLabel.Location = New System.Drawing.Point(325, 24)
        Me.SubheaderLabel.Name = "SubheaderLabel"
        Me.SubheaderLabel.Size = New System.Drawing.Size(301, 28)
        Me.SubheaderLabel.TabIndex = 3
        Me.SubheaderLabel.Text = "Windows Computer License Code"
        Me.SubheaderLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'HardwareIdBox
        '
        Me.HardwareIdBox.BackColor = System.Drawing.Color.Red
        Me.HardwareIdBox.ForeColor = System.Drawing.Color.White
        Me.HardwareIdBox.Location = New System.Drawing.Point(73, 79)
        Me.HardwareIdBox.Name = "HardwareIdBox"
        Me.HardwareIdBox.ReadOnly = True
        Me.HardwareIdBox.Size = New System.Drawing.Size(303, 42)
        Me.HardwareIdBox.TabIndex = 0
        '
        'SecondIdBox
        '
        Me.SecondIdBox.BackColor = System.Drawing.Color.Red
        Me.SecondIdBox.ForeColor = System.Drawing.Color.White
        Me.SecondIdBox.Location = New System.Drawing.Point(1533, 78)
        Me.SecondIdBox.Name = "SecondIdBox"
        Me.SecondIdBox.ReadOnly = True
        Me.SecondIdBox.Size = New System.Drawing.Size(2629, 42)
        Me.SecondIdBox.TabIndex = 4
        '
        'TopGroup
        '
        Me.TopGroup.Controls.Add(Me.SecondIdBox)
        Me.TopGroup.Controls.Add(Me.SubheaderLabel)
        Me.TopGroup.Controls.Add(Me.HeaderLabel)
        Me.TopGroup.Controls.Add(Me.HardwareIdBox)
        Me.TopGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopGroup.Location = New System.Drawing.Point(0, 0)
        Me.TopGroup.Name = "TopGroup"
        Me.TopGroup.Size = New System.Drawing.Size(2103, 286)
        Me.TopGroup.TabIndex = 5
        Me.TopGroup.TabStop = False
        '
        'MiddleGroup
        '
        Me.MiddleGroup.Controls.Add(Me.RemovePanel)
        Me.MiddleGroup.Controls.Add(Me.ActivateRadio)
        Me.MiddleGroup.Controls.Add(Me.EnterApplicationRadio)
        Me.MiddleGroup.Controls.Add(Me.RemoveRadio)
        Me.MiddleGroup.Controls.Add(Me.ExtendRadio)
        Me.MiddleGroup.Controls.Add(Me.KeyTextBox)
        Me.MiddleGroup.Controls.Add(Me.FooterLabel)
        Me.MiddleGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.MiddleGroup.Location = New System.Drawing.Point(0, 286)
        Me.MiddleGroup.Name = "MiddleGroup"
        Me.MiddleGroup.Size = New System.Drawing.Size(2103, 371)
        Me.MiddleGroup.TabIndex = 6
        Me.MiddleGroup.TabStop = False
        '
        'RemovePanel
        '
        Me.RemovePanel.Controls.Add(Me.RemoveLabel)
        Me.RemovePanel.Controls.Add(Me.RemoveKeyBox)
        Me.RemovePanel.Location = New System.Drawing.Point(419, 363)
        Me.RemovePanel.Name = "RemovePanel"
        Me.RemovePanel.Size = New System.Drawing.Size(2630, 77)
        Me.RemovePanel.TabIndex = 21
        Me.RemovePanel.Visible = False
        '
        'RemoveLabel
        '
        Me.RemoveLabel.Location = New System.Drawing.Point(73, 19)
        Me.RemoveLabel.Name = "RemoveLabel"
        Me.RemoveLabel.Size = New System.Drawing.Size(1089, 28)
        Me.RemoveLabel.TabIndex = 20
        Me.RemoveLabel.Text = "Enter Removal Code to END ALL SOFTWARE USE, APPLICATIONS and data files ON TARGET" &
    " COMPUTER:"
        Me.RemoveLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'RemoveKeyBox
        '
        Me.RemoveKeyBox.Location = New System.Drawing.Point(829, 18)
        Me.RemoveKeyBox.Name = "RemoveKeyBox"
        Me.RemoveKeyBox.Size = New System.Drawing.Size(382, 42)
        Me.RemoveKeyBox.TabIndex = 19
        '
        'ActivateRadio
        '
        Me.ActivateRadio.AutoSize = True
        Me.ActivateRadio.Location = New System.Drawing.Point(78, 306)
        Me.ActivateRadio.Name = "ActivateRadio"
        Me.ActivateRadio.Size = New System.Drawing.Size(45, 28)
        Me.ActivateRadio.TabIndex = 7
        Me.ActivateRadio.Text = "1"
        Me.ActivateRadio.UseVisualStyleBackColor = True
        '
        'EnterApplicationRadio
        '
        Me.EnterApplicationRadio.AutoSize = True
        Me.EnterApplicationRadio.Checked = True
        Me.EnterApplicationRadio.Location = New System.Drawing.Point(401, 306)
        Me.EnterApplicationRadio.Name = "EnterApplicationRadio"
        Me.EnterApplicationRadio.Size = New System.Drawing.Size(403, 28)
        Me.EnterApplicationRadio.TabIndex = 6
        Me.EnterApplicationRadio.TabStop = True
        Me.EnterApplicationRadio.Text = "USE, RUN or INSTALL THE DEMO"
        Me.EnterApplicationRadio.UseVisualStyleBackColor = True
        '
        'RemoveRadio
        '
        Me.RemoveRadio.AutoSize = True
        Me.RemoveRadio.Location = New System.Drawing.Point(869, 306)
        Me.RemoveRadio.Name = "RemoveRadio"
        Me.RemoveRadio.Size = New System.Drawing.Size(874, 28)
        Me.RemoveRadio.TabIndex = 5
        Me.RemoveRadio.Text = "Remove Computer Activation and Licensing"
        Me.RemoveRadio.UseVisualStyleBackColor = True
        '
        'ExtendRadio
        '
        Me.ExtendRadio.AutoSize = True
        Me.ExtendRadio.Location = New System.Drawing.Point(1361, 306)
        Me.ExtendRadio.Name = "ExtendRadio"
        Me.ExtendRadio.Size = New System.Drawing.Size(1088, 28)
        Me.ExtendRadio.TabIndex = 4
        Me.ExtendRadio.Text = "Install Extended Period License Code to increase number of Runtimes IF IN OVERDUE" &
    " NO USE STATUS"
        Me.ExtendRadio.UseVisualStyleBackColor = True
        Me.ExtendRadio.Visible = False
        '
        'KeyTextBox
        '
        Me.KeyTextBox.Enabled = False
        Me.KeyTextBox.Location = New System.Drawing.Point(73, 28)
        Me.KeyTextBox.Name = "KeyTextBox"
        Me.KeyTextBox.Size = New System.Drawing.Size(457, 42)
        Me.KeyTextBox.TabIndex = 3
        '
        'FooterLabel
        '
        Me.FooterLabel.Location = New System.Drawing.Point(76, 705)
        Me.FooterLabel.Name = "FooterLabel"
        Me.FooterLabel.Size = New System.Drawing.Size(1363, 14)
        Me.FooterLabel.TabIndex = 2
        Me.FooterLabel.Text = "APPLICATION ACTIVATION CODE"
        Me.FooterLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BottomGroup
        '
        Me.BottomGroup.Controls.Add(Me.InstructionLabel)
        Me.BottomGroup.Controls.Add(Me.ReadButton)
        Me.BottomGroup.Controls.Add(Me.ConvertButton)
        Me.BottomGroup.Controls.Add(Me.StatusBox)
        Me.BottomGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.BottomGroup.Location = New System.Drawing.Point(0, 423)
        Me.BottomGroup.Name = "BottomGroup"
        Me.BottomGroup.Size = New System.Drawing.Size(2103, 302)
        Me.BottomGroup.TabIndex = 7
        Me.BottomGroup.TabStop = False
        '
        'InstructionLabel
        '
        Me.InstructionLabel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.InstructionLabel.Location = New System.Drawing.Point(3, 172)
        Me.InstructionLabel.Name = "InstructionLabel"
        Me.InstructionLabel.Size = New System.Drawing.Size(2631, 35)
        Me.InstructionLabel.TabIndex = 5
        Me.InstructionLabel.Text = resources.GetString("clv.Text")
        Me.InstructionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ReadButton
        '
        Me.ReadButton.Location = New System.Drawing.Point(63, 15)
        Me.ReadButton.Name = "ReadButton"
        Me.ReadButton.Size = New System.Drawing.Size(287, 73)
        Me.ReadButton.TabIndex = 19
        Me.ReadButton.Text = "EXTENDED"
        Me.ReadButton.UseVisualStyleBackColor = True
        Me.ReadButton.Visible = False
        '
        'ConvertButton
        '
        Me.ConvertButton.Location = New System.Drawing.Point(23, 15)
        Me.ConvertButton.Name = "ConvertButton"
        Me.ConvertButton.Size = New System.Drawing.Size(287, 73)
        Me.ConvertButton.TabIndex = 7
        Me.ConvertButton.Text = "DEMO"
        Me.ConvertButton.UseVisualStyleBackColor = True
        Me.ConvertButton.Visible = False
        '
        'StatusBox
        '
        Me.StatusBox.BackColor = System.Drawing.Color.DarkBlue
        Me.StatusBox.ForeColor = System.Drawing.Color.White
        Me.StatusBox.Location = New System.Drawing.Point(828, 19)
        Me.StatusBox.Name = "StatusBox"
        Me.StatusBox.ReadOnly = True
        Me.StatusBox.Size = New System.Drawing.Size(2078, 42)
        Me.StatusBox.TabIndex = 1
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(832, 2108)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(303, 75)
        Me.OkButton.TabIndex = 19
        Me.OkButton.Text = "RUN APPLICATION"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'ExitButton
        '
        Me.ExitButton.Location = New System.Drawing.Point(1091, 2108)
        Me.ExitButton.Name = "ExitButton"
        Me.ExitButton.Size = New System.Drawing.Size(303, 75)
        Me.ExitButton.TabIndex = 20
        Me.ExitButton.Text = "EXIT"
        Me.ExitButton.UseVisualStyleBackColor = True
        '
        'InfoLabel
        '
        Me.InfoLabel.AutoSize = True
        Me.InfoLabel.Location = New System.Drawing.Point(23, 24)
        Me.InfoLabel.Name = "InfoLabel"
        Me.InfoLabel.Size = New System.Drawing.Size(458, 24)
        Me.InfoLabel.TabIndex = 21
        Me.InfoLabel.Text = "CURRENT APPLICATION IN USE STATUS WITH THIS KEY:"
        Me.InfoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MessageLabel
        '
        Me.MessageLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.MessageLabel.Location = New System.Drawing.Point(45, 18)
        Me.MessageLabel.Name = "MessageLabel"
        Me.MessageLabel.Size = New System.Drawing.Size(297, 70)
        Me.MessageLabel.TabIndex = 22
        Me.MessageLabel.Text = "RemoveLabel"
        Me.MessageLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'InfoPanel
        '
        Me.InfoPanel.Controls.Add(Me.MessageLabel)
        Me.InfoPanel.Controls.Add(Me.InfoLabel)
        Me.InfoPanel.Location = New System.Drawing.Point(23, 2158)
        Me.InfoPanel.Name = "InfoPanel"
        Me.InfoPanel.Size = New System.Drawing.Size(1103, 256)
        Me.InfoPanel.TabIndex = 23
        Me.InfoPanel.Visible = False
        '
        'FirstLink
        '
        Me.FirstLink.AutoSize = True
        Me.FirstLink.Location = New System.Drawing.Point(20, 68)
        Me.FirstLink.Name = "FirstLink"
        Me.FirstLink.Size = New System.Drawing.Size(870, 24)
        Me.FirstLink.TabIndex = 24
        Me.FirstLink.TabStop = True
        Me.FirstLink.Text = "Email for License Code Input after registering at https://www.foundationsoft.example"
        '
        'SecondLink
        '
        Me.SecondLink.AutoSize = True
        Me.SecondLink.Location = New System.Drawing.Point(831, 258)
        Me.SecondLink.Name = "SecondLink"
        Me.SecondLink.Size = New System.Drawing.Size(426, 24)
        Me.SecondLink.TabIndex = 25
        Me.SecondLink.TabStop = True
        Me.SecondLink.Text = "https://www.foundationsoft.example/trainings.php"
        '
        'ThirdLink
        '
        Me.ThirdLink.AutoSize = True
        Me.ThirdLink.Location = New System.Drawing.Point(21, 258)
        Me.ThirdLink.Name = "ThirdLink"
        Me.ThirdLink.Size = New System.Drawing.Size(891, 24)
        Me.ThirdLink.TabIndex = 26
        Me.ThirdLink.TabStop = True
        Me.ThirdLink.Text = "Review Full Training Material at  https://www.foundationsoft.example/trainings.php"
        '
        'LinksGroup
        '
        Me.LinksGroup.Controls.Add(Me.FourthLink)
        Me.LinksGroup.Controls.Add(Me.ThirdLink)
        Me.LinksGroup.Controls.Add(Me.SecondLink)
        Me.LinksGroup.Controls.Add(Me.FirstLink)
        Me.LinksGroup.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinksGroup.Location = New System.Drawing.Point(0, 429)
        Me.LinksGroup.Name = "LinksGroup"
        Me.LinksGroup.Size = New System.Drawing.Size(2632, 295)
        Me.LinksGroup.TabIndex = 27
        Me.LinksGroup.TabStop = False
        Me.LinksGroup.Text = "Training Materials and Contact and Downloads and Links"
        '
        'FourthLink
        '
        Me.FourthLink.AutoSize = True
        Me.FourthLink.Location = New System.Drawing.Point(831, 68)
        Me.FourthLink.Name = "FourthLink"
        Me.FourthLink.Size = New System.Drawing.Size(433, 24)
        Me.FourthLink.TabIndex = 27
        Me.FourthLink.TabStop = True
        Me.FourthLink.Text = "Email for License Code Input AFTER PURCHASE:"
        '
        'FRM_ActivatePC_Guard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(2103, 2157)
        Me.Controls.Add(Me.LinksGroup)
        Me.Controls.Add(Me.InfoPanel)
        Me.Controls.Add(Me.ExitButton)
        Me.Controls.Add(Me.BottomGroup)
        Me.Controls.Add(Me.MiddleGroup)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.TopGroup)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_ActivatePC_Guard"
        Me.Text = "LICENSE CP2 PileRebarCAD"
        Me.TopGroup.ResumeLayout(False)
        Me.TopGroup.PerformLayout()
        Me.MiddleGroup.ResumeLayout(False)
        Me.MiddleGroup.PerformLayout()
        Me.RemovePanel.ResumeLayout(False)
        Me.RemovePanel.PerformLayout()
        Me.BottomGroup.ResumeLayout(False)
        Me.BottomGroup.PerformLayout()
        Me.InfoPanel.ResumeLayout(False)
        Me.InfoPanel.PerformLayout()
        Me.LinksGroup.ResumeLayout(False)
        Me.LinksGroup.PerformLayout()
        Me.ResumeLayout(False)

End Sub

    Friend WithEvents HeaderLabel As Label
    Friend WithEvents SubheaderLabel As Label
    Friend WithEvents HardwareIdBox As TextBox
    Friend WithEvents SecondIdBox As TextBox
    Friend WithEvents TopGroup As GroupBox
    Friend WithEvents MiddleGroup As GroupBox
    Friend WithEvents KeyTextBox As TextBox
    Friend WithEvents FooterLabel As Label
    Friend WithEvents RemoveRadio As RadioButton
    Friend WithEvents ExtendRadio As RadioButton
    Friend WithEvents BottomGroup As GroupBox
    Friend WithEvents StatusBox As TextBox
    Friend WithEvents OkButton As Button
    Friend WithEvents ExitButton As Button
    Friend WithEvents InfoLabel As Label
    Friend WithEvents MessageLabel As Label
    Friend WithEvents InfoPanel As Panel
    Friend WithEvents EnterApplicationRadio As RadioButton
    Friend WithEvents ActivateRadio As RadioButton
    Friend WithEvents RemovePanel As Panel
    Friend WithEvents RemoveLabel As Label
    Friend WithEvents RemoveKeyBox As TextBox
    Friend WithEvents ConvertButton As Button
    Friend WithEvents ReadButton As Button
    Friend WithEvents InstructionLabel As Label
    Friend WithEvents FirstLink As LinkLabel
    Friend WithEvents SecondLink As LinkLabel
    Friend WithEvents ThirdLink As LinkLabel
    Friend WithEvents LinksGroup As GroupBox
    Friend WithEvents FourthLink As LinkLabel
End Class
