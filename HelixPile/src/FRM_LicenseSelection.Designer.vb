<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_LicenseSelection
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_LicenseSelection))
        Me.FooterPanel = New System.Windows.Forms.Panel()
        Me.LeftButton = New System.Windows.Forms.Button()
        Me.RightButton = New System.Windows.Forms.Button()
        Me.HeaderPanel = New System.Windows.Forms.Panel()
        Me.LogoPictureBox = New System.Windows.Forms.PictureBox()
        Me.MessagePanel = New System.Windows.Forms.Panel()
        Me.MessageLabel = New System.Windows.Forms.Label()
        Me.CloudPanel = New System.Windows.Forms.Panel()
        Me.CloudLabel = New System.Windows.Forms.Label()
        Me.CloudCheckBox = New System.Windows.Forms.CheckBox()
        Me.CloudOptionsPanel = New System.Windows.Forms.Panel()
        Me.CloudOptionsLabel = New System.Windows.Forms.Label()
        Me.CloudOptionsCheckBox = New System.Windows.Forms.CheckBox()
        Me.UsbOptionsPanel = New System.Windows.Forms.Panel()
        Me.UsbNetworkPanel = New System.Windows.Forms.Panel()
        Me.UsbNetworkLabel = New System.Windows.Forms.Label()
        Me.UsbNetworkCheckBox = New System.Windows.Forms.CheckBox()
        Me.UsbSinglePanel = New System.Windows.Forms.Panel()
        Me.UsbSingleLabel = New System.Windows.Forms.Label()
        Me.UsbSingleCheckBox = New System.Windows.Forms.CheckBox()
        Me.FooterPanel.SuspendLayout()
        Me.HeaderPanel.SuspendLayout()
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MessagePanel.SuspendLayout()
        Me.CloudPanel.SuspendLayout()
        Me.CloudOptionsPanel.SuspendLayout()
        Me.UsbOptionsPanel.SuspendLayout()
        Me.UsbNetworkPanel.SuspendLayout()
        Me.UsbSinglePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'FooterPanel
        '
        Me.FooterPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.FooterPanel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.FooterPanel.Controls.Add(Me.LeftButton)
        Me.FooterPanel.Controls.Add(Me.RightButton)
        Me.FooterPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.FooterPanel.Location = New System.Drawing.Point(37, 877)
        Me.FooterPanel.Name = "Panel1"
        Me.FooterPanel.Padding = New System.Windows.Forms.Padding(45, 42, 45, 42)
        Me.FooterPanel.Size = New System.Drawing.Size(1362, 363)
        Me.FooterPanel.TabIndex = 22
        '
        'LeftButton
        '
        Me.LeftButton.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.LeftButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.LeftButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.LeftButton.Location = New System.Drawing.Point(45, 42)
        Me.LeftButton.Name = "Btn_Yes"
        Me.LeftButton.Size = New System.Drawing.Size(379, 77)
        Me.LeftButton.TabIndex = 23
        Me.LeftButton.Text = "Deep Ex Cloud"
        Me.LeftButton.UseVisualStyleBackColor = True
        '
        'RightButton
        '
        Me.RightButton.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.RightButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.RightButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RightButton.Location = New System.Drawing.Point(1363, 42)
        Me.RightButton.Name = "Btn_No"
        Me.RightButton.Size = New System.Drawing.Size(379, 77)
        Me.RightButton.TabIndex = 24
        Me.RightButton.Text = "Traditional Usb"
        Me.RightButton.UseVisualStyleBackColor = True
        '
        'HeaderPanel
        '
        Me.HeaderPanel.BackColor = System.Drawing.Color.Transparent
        Me.HeaderPanel.Controls.Add(Me.LogoPictureBox)
        Me.HeaderPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeaderPanel.Location = New System.Drawing.Point(37, 1)
        Me.HeaderPanel.Name = "Panel4"
        Me.HeaderPanel.Padding = New System.Windows.Forms.Padding(427, 1, 427, 1)
        Me.HeaderPanel.Size = New System.Drawing.Size(1362, 311)
        Me.HeaderPanel.TabIndex = 25
        '
        'LogoPictureBox
        '
        Me.LogoPictureBox.BackgroundImage = CType(resources.GetObject("PctBx_newHelix.BackgroundImage"), System.Drawing.Image)
        Me.LogoPictureBox.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.LogoPictureBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LogoPictureBox.Location = New System.Drawing.Point(427, 1)
        Me.LogoPictureBox.Name = "PctBx_newHelix"
        Me.LogoPictureBox.Size = New System.Drawing.Size(1097, 311)
        Me.LogoPictureBox.TabIndex = 22
        Me.LogoPictureBox.TabStop = False
        '
        'MessagePanel
        '
        Me.MessagePanel.Controls.Add(Me.MessageLabel)
        Me.MessagePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.MessagePanel.Location = New System.Drawing.Point(37, 311)
        Me.MessagePanel.Name = "Panel5"
        Me.MessagePanel.Padding = New System.Windows.Forms.Padding(42, 42, 1, 42)
        Me.MessagePanel.Size = New System.Drawing.Size(1362, 830)
        Me.MessagePanel.TabIndex = 26
        '
        'MessageLabel
        '
        Me.MessageLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MessageLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.MessageLabel.ForeColor = System.Drawing.Color.LightCoral
        Me.MessageLabel.Location = New System.Drawing.Point(42, 42)
        Me.MessageLabel.Name = "Label5"
        Me.MessageLabel.Size = New System.Drawing.Size(1364, 262)
        Me.MessageLabel.TabIndex = 1
        Me.MessageLabel.Text = "It looks like your one of our newer generation Deep Helix Cloud Users. If you are" &
    ", start up Simple Start Program and open up either your Excavation or Marine Gra" &
    "vity Project. Or you can proceed and select 'Yes' on the Deep Ex Cloud Button be" &
    "low to install all nessassary software addon's to your system"
        '
        'CloudPanel
        '
        Me.CloudPanel.Controls.Add(Me.CloudLabel)
        Me.CloudPanel.Controls.Add(Me.CloudCheckBox)
        Me.CloudPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.CloudPanel.Location = New System.Drawing.Point(37, 330)
        Me.CloudPanel.Name = "Panel6"
        Me.CloudPanel.Padding = New System.Windows.Forms.Padding(21, 1, 1, 1)
        Me.CloudPanel.Size = New System.Drawing.Size(1362, 298)
        Me.CloudPanel.TabIndex = 15
        '
        'CloudLabel
        '
        Me.CloudLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me.CloudLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 22.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.CloudLabel.ForeColor = System.Drawing.Color.White
        Me.CloudLabel.Location = New System.Drawing.Point(75, 1)
        Me.CloudLabel.Name = "Label1"
        Me.CloudLabel.Size = New System.Drawing.Size(1365, 298)
        Me.CloudLabel.TabIndex = 3
        Me.CloudLabel.Text = "Deep Ex Cloud ( We will Update Your Version With The Latest Revisions)"
        Me.CloudLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CloudCheckBox
        '
        Me.CloudCheckBox.BackColor = System.Drawing.Color.Transparent
        Me.CloudCheckBox.Checked = True
        Me.CloudCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CloudCheckBox.Dock = System.Windows.Forms.DockStyle.Left
        Me.CloudCheckBox.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CloudCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.CloudCheckBox.ForeColor = System.Drawing.Color.White
        Me.CloudCheckBox.Location = New System.Drawing.Point(21, 1)
        Me.CloudCheckBox.Name = "CkBx_DX_CLOUD"
        Me.CloudCheckBox.Padding = New System.Windows.Forms.Padding(21, 1, 21, 1)
        Me.CloudCheckBox.Size = New System.Drawing.Size(66, 298)
        Me.CloudCheckBox.TabIndex = 0
        Me.CloudCheckBox.UseVisualStyleBackColor = False
        '
        'CloudOptionsPanel
        '
        Me.CloudOptionsPanel.Controls.Add(Me.CloudOptionsLabel)
        Me.CloudOptionsPanel.Controls.Add(Me.CloudOptionsCheckBox)
        Me.CloudOptionsPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.CloudOptionsPanel.Location = New System.Drawing.Point(37, 887)
        Me.CloudOptionsPanel.Name = "Panel7"
        Me.CloudOptionsPanel.Padding = New System.Windows.Forms.Padding(54, 1, 1, 1)
        Me.CloudOptionsPanel.Size = New System.Drawing.Size(1362, 174)
        Me.CloudOptionsPanel.TabIndex = 28
        '
        'CloudOptionsLabel
        '
        Me.CloudOptionsLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me.CloudOptionsLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.CloudOptionsLabel.ForeColor = System.Drawing.Color.White
        Me.CloudOptionsLabel.Location = New System.Drawing.Point(285, 1)
        Me.CloudOptionsLabel.Name = "Label2"
        Me.CloudOptionsLabel.Size = New System.Drawing.Size(449, 174)
        Me.CloudOptionsLabel.TabIndex = 16
        Me.CloudOptionsLabel.Text = "OR"
        Me.CloudOptionsLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CloudOptionsCheckBox
        '
        Me.CloudOptionsCheckBox.Dock = System.Windows.Forms.DockStyle.Left
        Me.CloudOptionsCheckBox.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CloudOptionsCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.CloudOptionsCheckBox.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.CloudOptionsCheckBox.Location = New System.Drawing.Point(54, 1)
        Me.CloudOptionsCheckBox.Name = "CkBx_DX_CLOUD2"
        Me.CloudOptionsCheckBox.Padding = New System.Windows.Forms.Padding(54, 1, 21, 1)
        Me.CloudOptionsCheckBox.Size = New System.Drawing.Size(69, 174)
        Me.CloudOptionsCheckBox.TabIndex = 15
        Me.CloudOptionsCheckBox.UseVisualStyleBackColor = True
        '
        'UsbOptionsPanel
        '
        Me.UsbOptionsPanel.Controls.Add(Me.UsbNetworkPanel)
        Me.UsbOptionsPanel.Controls.Add(Me.UsbSinglePanel)
        Me.UsbOptionsPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.UsbOptionsPanel.Location = New System.Drawing.Point(37, 466)
        Me.UsbOptionsPanel.Name = "Panel8"
        Me.UsbOptionsPanel.Padding = New System.Windows.Forms.Padding(21, 1, 1, 1)
        Me.UsbOptionsPanel.Size = New System.Drawing.Size(1362, 871)
        Me.UsbOptionsPanel.TabIndex = 66
        '
        'UsbNetworkPanel
        '
        Me.UsbNetworkPanel.Controls.Add(Me.UsbNetworkLabel)
        Me.UsbNetworkPanel.Controls.Add(Me.UsbNetworkCheckBox)
        Me.UsbNetworkPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.UsbNetworkPanel.Location = New System.Drawing.Point(21, 256)
        Me.UsbNetworkPanel.Name = "Panel10"
        Me.UsbNetworkPanel.Size = New System.Drawing.Size(1366, 174)
        Me.UsbNetworkPanel.TabIndex = 18
        '
        'UsbNetworkLabel
        '
        Me.UsbNetworkLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me.UsbNetworkLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 22.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.UsbNetworkLabel.ForeColor = System.Drawing.Color.White
        Me.UsbNetworkLabel.Location = New System.Drawing.Point(66, 1)
        Me.UsbNetworkLabel.Name = "Label6"
        Me.UsbNetworkLabel.Size = New System.Drawing.Size(1367, 174)
        Me.UsbNetworkLabel.TabIndex = 18
        Me.UsbNetworkLabel.Text = "Deep Usb ( your Network Deep Usb Privileges Will Be Updated)"
        Me.UsbNetworkLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'UsbNetworkCheckBox
        '
        Me.UsbNetworkCheckBox.Dock = System.Windows.Forms.DockStyle.Left
        Me.UsbNetworkCheckBox.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.UsbNetworkCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.UsbNetworkCheckBox.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.UsbNetworkCheckBox.Location = New System.Drawing.Point(1, 1)
        Me.UsbNetworkCheckBox.Name = "Chck_Usb_Network"
        Me.UsbNetworkCheckBox.Padding = New System.Windows.Forms.Padding(21, 1, 21, 1)
        Me.UsbNetworkCheckBox.Size = New System.Drawing.Size(66, 174)
        Me.UsbNetworkCheckBox.TabIndex = 17
        Me.UsbNetworkCheckBox.UseVisualStyleBackColor = True
        '
        'UsbSinglePanel
        '
        Me.UsbSinglePanel.Controls.Add(Me.UsbSingleLabel)
        Me.UsbSinglePanel.Controls.Add(Me.UsbSingleCheckBox)
        Me.UsbSinglePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.UsbSinglePanel.Location = New System.Drawing.Point(21, 1)
        Me.UsbSinglePanel.Name = "Panel9"
        Me.UsbSinglePanel.Size = New System.Drawing.Size(1366, 256)
        Me.UsbSinglePanel.TabIndex = 17
        '
        'UsbSingleLabel
        '
        Me.UsbSingleLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me.UsbSingleLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 22.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.UsbSingleLabel.ForeColor = System.Drawing.Color.White
        Me.UsbSingleLabel.Location = New System.Drawing.Point(66, 1)
        Me.UsbSingleLabel.Name = "Label3"
        Me.UsbSingleLabel.Size = New System.Drawing.Size(1367, 256)
        Me.UsbSingleLabel.TabIndex = 17
        Me.UsbSingleLabel.Text = "My Company Is On A Separate Network. We Share The Usb. ( we Will Setup A Network" &
    " TCPIP For Connecting Your Deep Usb To the DeepGrafting Features)"
        Me.UsbSingleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'UsbSingleCheckBox
        '
        Me.UsbSingleCheckBox.Dock = System.Windows.Forms.DockStyle.Left
        Me.UsbSingleCheckBox.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.UsbSingleCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.UsbSingleCheckBox.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.UsbSingleCheckBox.Location = New System.Drawing.Point(1, 1)
        Me.UsbSingleCheckBox.Name = "CheckBox2"
        Me.UsbSingleCheckBox.Padding = New System.Windows.Forms.Padding(21, 1, 21, 1)
        Me.UsbSingleCheckBox.Size = New System.Drawing.Size(66, 256)
        Me.UsbSingleCheckBox.TabIndex = 16
        Me.UsbSingleCheckBox.UseVisualStyleBackColor = True
        '
        'FRM_LicenseSelection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DimGray
        Me.ClientSize = New System.Drawing.Size(1368, 1369)
        Me.ControlBox = False
        Me.Controls.Add(Me.UsbOptionsPanel)
        Me.Controls.Add(Me.CloudOptionsPanel)
        Me.Controls.Add(Me.CloudPanel)
        Me.Controls.Add(Me.MessagePanel)
        Me.Controls.Add(Me.HeaderPanel)
        Me.Controls.Add(Me.FooterPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_LicenseSelection"
        Me.Padding = New System.Windows.Forms.Padding(37, 1, 37, 1)
        Me.ShowIcon = False
        Me.Text = "Select Your License"
        Me.FooterPanel.ResumeLayout(False)
        Me.HeaderPanel.ResumeLayout(False)
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MessagePanel.ResumeLayout(False)
        Me.CloudPanel.ResumeLayout(False)
        Me.CloudOptionsPanel.ResumeLayout(False)
        Me.UsbOptionsPanel.ResumeLayout(False)
        Me.UsbNetworkPanel.ResumeLayout(False)
        Me.UsbSinglePanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FooterPanel As Panel
    Friend WithEvents LeftButton As Button
    Friend WithEvents RightButton As Button
    Friend WithEvents HeaderPanel As Panel
    Friend WithEvents LogoPictureBox As PictureBox
    Friend WithEvents MessagePanel As Panel
    Friend WithEvents MessageLabel As Label
    Friend WithEvents CloudPanel As Panel
    Friend WithEvents CloudCheckBox As CheckBox
    Friend WithEvents CloudLabel As Label
    Friend WithEvents CloudOptionsPanel As Panel
    Friend WithEvents CloudOptionsCheckBox As CheckBox
    Friend WithEvents CloudOptionsLabel As Label
    Friend WithEvents UsbOptionsPanel As Panel
    Friend WithEvents UsbNetworkPanel As Panel
    Friend WithEvents UsbNetworkLabel As Label
    Friend WithEvents UsbNetworkCheckBox As CheckBox
    Friend WithEvents UsbSinglePanel As Panel
    Friend WithEvents UsbSingleLabel As Label
    Friend WithEvents UsbSingleCheckBox As CheckBox
End Class
