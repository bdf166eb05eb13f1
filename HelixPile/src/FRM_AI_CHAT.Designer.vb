<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FRM_AI_CHAT
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_AI_CHAT))
        Me.InputBox = New System.Windows.Forms.TextBox()
        Me.ChatContainer = New System.Windows.Forms.Panel()
        Me.PrimaryButtonPanel = New System.Windows.Forms.Panel()
        Me.PrimaryButton = New System.Windows.Forms.Button()
        Me.SaveTrainButton = New System.Windows.Forms.Button()
        Me.StartPanel = New System.Windows.Forms.Panel()
        Me.WelcomeOverlayPanel = New System.Windows.Forms.Panel()
        Me.WelcomeLabel = New System.Windows.Forms.Label()
        Me.HelpButton = New System.Windows.Forms.Button()
        Me.InputContainer = New System.Windows.Forms.Panel()
        Me.RichInputBox = New System.Windows.Forms.RichTextBox()
        Me.InputSidePanel = New System.Windows.Forms.Panel()
        Me.SendFromInputButton = New System.Windows.Forms.Button()
        Me.SideSpacerPanel = New System.Windows.Forms.Panel()
        Me.BannerLabel = New System.Windows.Forms.Label()
        Me.SubtitleLabel = New System.Windows.Forms.Label()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.SecondaryButton = New System.Windows.Forms.Button()
        Me.ChatHistoryBox = New System.Windows.Forms.RichTextBox()
        Me.ScrollBarPanel = New System.Windows.Forms.Panel()
        Me.RightMarginPanel = New System.Windows.Forms.Panel()
        Me.RightAvatar = New System.Windows.Forms.PictureBox()
        Me.ChatScrollBar = New System.Windows.Forms.VScrollBar()
        Me.LeftMarginPanel = New System.Windows.Forms.Panel()
        Me.LeftAvatar = New System.Windows.Forms.PictureBox()
        Me.BottomSpacerPanel = New System.Windows.Forms.Panel()
        Me.MainPanel = New System.Windows.Forms.Panel()
        Me.InputPanel = New System.Windows.Forms.Panel()
        Me.SendButtonPanel = New System.Windows.Forms.Panel()
        Me.SendButton = New System.Windows.Forms.Button()
        Me.ClearButtonPanel = New System.Windows.Forms.Panel()
        Me.ClearChatButton = New System.Windows.Forms.Button()
        Me.LeftSidebar = New System.Windows.Forms.Panel()
        Me.TopFlowPanel = New System.Windows.Forms.FlowLayoutPanel()
        Me.RightSidebar = New System.Windows.Forms.Panel()
        Me.BottomFlowPanel = New System.Windows.Forms.FlowLayoutPanel()
        Me.ChatContainer.SuspendLayout()
        Me.PrimaryButtonPanel.SuspendLayout()
        Me.StartPanel.SuspendLayout()
        Me.WelcomeOverlayPanel.SuspendLayout()
        Me.InputContainer.SuspendLayout()
        Me.InputSidePanel.SuspendLayout()
        Me.ScrollBarPanel.SuspendLayout()
        Me.RightMarginPanel.SuspendLayout()
        CType(Me.RightAvatar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LeftMarginPanel.SuspendLayout()
        CType(Me.LeftAvatar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainPanel.SuspendLayout()
        Me.InputPanel.SuspendLayout()
        Me.SendButtonPanel.SuspendLayout()
        Me.ClearButtonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'InputBox
        '
        Me.InputBox.BackColor = System.Drawing.Color.White
        Me.InputBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.InputBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.InputBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InputBox.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InputBox.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.InputBox.Location = New System.Drawing.Point(56, 0)
        Me.InputBox.Margin = New System.Windows.Forms.Padding(0)
        Me.InputBox.Multiline = True
        Me.InputBox.Name = "InputBox"
        Me.InputBox.Size = New System.Drawing.Size(744, 55)
        Me.InputBox.TabIndex = 3
        Me.InputBox.Text = "Enter your GPT Prompt..."
        '
        'ChatContainer
        '
        Me.ChatContainer.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.ChatContainer.Controls.Add(Me.PrimaryButtonPanel)
        Me.ChatContainer.Controls.Add(Me.SaveTrainButton)
        Me.ChatContainer.Controls.Add(Me.StartPanel)
        Me.ChatContainer.Controls.Add(Me.ChatHistoryBox)
        Me.ChatContainer.Controls.Add(Me.ScrollBarPanel)
        Me.ChatContainer.Controls.Add(Me.LeftMarginPanel)
        Me.ChatContainer.Controls.Add(Me.BottomSpacerPanel)
        Me.ChatContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ChatContainer.Location = New System.Drawing.Point(0, 0)
        Me.ChatContainer.Margin = New System.Windows.Forms.Padding(4)
        Me.ChatContainer.Name = "ChatContainer"
        Me.ChatContainer.Size = New System.Drawing.Size(860, 605)
        Me.ChatContainer.TabIndex = 3
        '
        'PrimaryButtonPanel
        '
        Me.PrimaryButtonPanel.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.PrimaryButtonPanel.Controls.Add(Me.PrimaryButton)
        Me.PrimaryButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PrimaryButtonPanel.Location = New System.Drawing.Point(50, 498)
        Me.PrimaryButtonPanel.Name = "PrimaryButtonPanel"
        Me.PrimaryButtonPanel.Size = New System.Drawing.Size(745, 60)
        Me.PrimaryButtonPanel.TabIndex = 9
        Me.PrimaryButtonPanel.Visible = False
        '
        'PrimaryButton
        '
        Me.PrimaryButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.PrimaryButton.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PrimaryButton.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.PrimaryButton.Location = New System.Drawing.Point(17, 7)
        Me.PrimaryButton.Name = "PrimaryButton"
        Me.PrimaryButton.Size = New System.Drawing.Size(300, 50)
        Me.PrimaryButton.TabIndex = 9
        Me.PrimaryButton.Text = ""
        Me.PrimaryButton.UseVisualStyleBackColor = False
        Me.PrimaryButton.Visible = False
        '
        'SaveTrainButton
        '
        Me.SaveTrainButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.SaveTrainButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.SaveTrainButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SaveTrainButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.SaveTrainButton.FlatAppearance.BorderSize = 0
        Me.SaveTrainButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.SaveTrainButton.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.SaveTrainButton.Location = New System.Drawing.Point(50, 558)
        Me.SaveTrainButton.Margin = New System.Windows.Forms.Padding(0)
        Me.SaveTrainButton.Name = "SaveTrainButton"
        Me.SaveTrainButton.Size = New System.Drawing.Size(745, 45)
        Me.SaveTrainButton.TabIndex = 6
        Me.SaveTrainButton.Text = "Save Training"
        Me.SaveTrainButton.UseVisualStyleBackColor = False
        Me.SaveTrainButton.Visible = False
        '
        'StartPanel
        '
        Me.StartPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.StartPanel.Controls.Add(Me.WelcomeOverlayPanel)
        Me.StartPanel.Controls.Add(Me.HelpButton)
        Me.StartPanel.Controls.Add(Me.InputContainer)
        Me.StartPanel.Controls.Add(Me.BannerLabel)
        Me.StartPanel.Controls.Add(Me.SubtitleLabel)
        Me.StartPanel.Controls.Add(Me.TitleLabel)
        Me.StartPanel.Controls.Add(Me.SecondaryButton)
        Me.StartPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StartPanel.Location = New System.Drawing.Point(50, 0)
        Me.StartPanel.Name = "StartPanel"
        Me.StartPanel.Size = New System.Drawing.Size(745, 603)
        Me.StartPanel.TabIndex = 7
        '
        'WelcomeOverlayPanel
        '
        Me.WelcomeOverlayPanel.Controls.Add(Me.WelcomeLabel)
        Me.WelcomeOverlayPanel.Location = New System.Drawing.Point(100, -1)
        Me.WelcomeOverlayPanel.Name = "WelcomeOverlayPanel"
        Me.WelcomeOverlayPanel.Size = New System.Drawing.Size(545, 400)
        Me.WelcomeOverlayPanel.TabIndex = 9
        Me.WelcomeOverlayPanel.Visible = False
        '
        'WelcomeLabel
        '
        Me.WelcomeLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.WelcomeLabel.Font = New System.Drawing.Font("Segoe UI Semibold", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WelcomeLabel.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.WelcomeLabel.Location = New System.Drawing.Point(0, 0)
        Me.WelcomeLabel.Name = "WelcomeLabel"
        Me.WelcomeLabel.Size = New System.Drawing.Size(545, 380)
        Me.WelcomeLabel.TabIndex = 2
        Me.WelcomeLabel.Text = "Please wait..."
        Me.WelcomeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'HelpButton
        '
        Me.HelpButton.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.HelpButton.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpButton.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.HelpButton.Location = New System.Drawing.Point(272, 300)
        Me.HelpButton.Name = "HelpButton"
        Me.HelpButton.Size = New System.Drawing.Size(200, 40)
        Me.HelpButton.TabIndex = 7
        Me.HelpButton.Text = ""
        Me.HelpButton.UseVisualStyleBackColor = False
        Me.HelpButton.Visible = False
        '
        'InputContainer
        '
        Me.InputContainer.BackColor = System.Drawing.Color.White
        Me.InputContainer.Controls.Add(Me.RichInputBox)
        Me.InputContainer.Controls.Add(Me.InputSidePanel)
        Me.InputContainer.Dock = System.Windows.Forms.DockStyle.Top
        Me.InputContainer.Location = New System.Drawing.Point(0, 190)
        Me.InputContainer.Name = "InputContainer"
        Me.InputContainer.Padding = New System.Windows.Forms.Padding(10)
        Me.InputContainer.Size = New System.Drawing.Size(745, 90)
        Me.InputContainer.TabIndex = 4
        '
        'RichInputBox
        '
        Me.RichInputBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichInputBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichInputBox.Font = New System.Drawing.Font("Segoe UI", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RichInputBox.ForeColor = System.Drawing.Color.DimGray
        Me.RichInputBox.Location = New System.Drawing.Point(10, 10)
        Me.RichInputBox.Name = "RichInputBox"
        Me.RichInputBox.Size = New System.Drawing.Size(680, 70)
        Me.RichInputBox.TabIndex = 2
        Me.RichInputBox.Text = "Enter your GPT Prompt..."
        '
        'InputSidePanel
        '
        Me.InputSidePanel.Controls.Add(Me.SendFromInputButton)
        Me.InputSidePanel.Controls.Add(Me.SideSpacerPanel)
        Me.InputSidePanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.InputSidePanel.Location = New System.Drawing.Point(690, 10)
        Me.InputSidePanel.Name = "InputSidePanel"
        Me.InputSidePanel.Size = New System.Drawing.Size(45, 70)
        Me.InputSidePanel.TabIndex = 4
        '
        'SendFromInputButton
        '
        Me.SendFromInputButton.BackColor = System.Drawing.Color.White
        Me.SendFromInputButton.BackgroundImage = CType(resources.GetObject("SendFromInputButton.BackgroundImage"), System.Drawing.Image)
        Me.SendFromInputButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.SendFromInputButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SendFromInputButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.SendFromInputButton.FlatAppearance.BorderSize = 0
        Me.SendFromInputButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.SendFromInputButton.Location = New System.Drawing.Point(0, 13)
        Me.SendFromInputButton.Margin = New System.Windows.Forms.Padding(0)
        Me.SendFromInputButton.Name = "SendFromInputButton"
        Me.SendFromInputButton.Size = New System.Drawing.Size(45, 45)
        Me.SendFromInputButton.TabIndex = 3
        Me.SendFromInputButton.UseVisualStyleBackColor = False
        Me.SendFromInputButton.Visible = False
        '
        'SideSpacerPanel
        '
        Me.SideSpacerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.SideSpacerPanel.Location = New System.Drawing.Point(0, 58)
        Me.SideSpacerPanel.Name = "SideSpacerPanel"
        Me.SideSpacerPanel.Size = New System.Drawing.Size(45, 12)
        Me.SideSpacerPanel.TabIndex = 0
        '
        'BannerLabel
        '
        Me.BannerLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerLabel.Font = New System.Drawing.Font("Segoe UI Semibold", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BannerLabel.ForeColor = System.Drawing.SystemColors.ControlLight
        Me.BannerLabel.Location = New System.Drawing.Point(0, 160)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(745, 30)
        Me.BannerLabel.TabIndex = 6
        Me.BannerLabel.Text = "Versioning Control Enabled"
        Me.BannerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SubtitleLabel
        '
        Me.SubtitleLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SubtitleLabel.Font = New System.Drawing.Font("Segoe UI Semibold", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SubtitleLabel.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.SubtitleLabel.Location = New System.Drawing.Point(0, 120)
        Me.SubtitleLabel.Name = "SubtitleLabel"
        Me.SubtitleLabel.Size = New System.Drawing.Size(745, 40)
        Me.SubtitleLabel.TabIndex = 1
        Me.SubtitleLabel.Text = "Soil Parameter Assistant"
        Me.SubtitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TitleLabel
        '
        Me.TitleLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TitleLabel.Font = New System.Drawing.Font("Segoe UI Semibold", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TitleLabel.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.TitleLabel.Location = New System.Drawing.Point(0, 0)
        Me.TitleLabel.Name = "TitleLabel"
        Me.TitleLabel.Size = New System.Drawing.Size(745, 120)
        Me.TitleLabel.TabIndex = 0
        Me.TitleLabel.Text = "AI Chat"
        Me.TitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SecondaryButton
        '
        Me.SecondaryButton.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.SecondaryButton.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SecondaryButton.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.SecondaryButton.Location = New System.Drawing.Point(272, 350)
        Me.SecondaryButton.Name = "SecondaryButton"
        Me.SecondaryButton.Size = New System.Drawing.Size(200, 42)
        Me.SecondaryButton.TabIndex = 8
        Me.SecondaryButton.Text = ""
        Me.SecondaryButton.UseVisualStyleBackColor = False
        Me.SecondaryButton.Visible = False
        '
        'ChatHistoryBox
        '
        Me.ChatHistoryBox.BackColor = System.Drawing.Color.White
        Me.ChatHistoryBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ChatHistoryBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.ChatHistoryBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ChatHistoryBox.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.ChatHistoryBox.Location = New System.Drawing.Point(50, 0)
        Me.ChatHistoryBox.Margin = New System.Windows.Forms.Padding(4)
        Me.ChatHistoryBox.Name = "ChatHistoryBox"
        Me.ChatHistoryBox.ReadOnly = True
        Me.ChatHistoryBox.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.ChatHistoryBox.Size = New System.Drawing.Size(745, 603)
        Me.ChatHistoryBox.TabIndex = 2
        Me.ChatHistoryBox.Text = ""
        '
        'ScrollBarPanel
        '
        Me.ScrollBarPanel.BackColor = System.Drawing.Color.White
        Me.ScrollBarPanel.Controls.Add(Me.RightMarginPanel)
        Me.ScrollBarPanel.Controls.Add(Me.ChatScrollBar)
        Me.ScrollBarPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.ScrollBarPanel.Location = New System.Drawing.Point(795, 0)
        Me.ScrollBarPanel.Margin = New System.Windows.Forms.Padding(4)
        Me.ScrollBarPanel.Name = "ScrollBarPanel"
        Me.ScrollBarPanel.Size = New System.Drawing.Size(65, 603)
        Me.ScrollBarPanel.TabIndex = 1
        '
        'RightMarginPanel
        '
        Me.RightMarginPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.RightMarginPanel.Controls.Add(Me.RightAvatar)
        Me.RightMarginPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RightMarginPanel.Location = New System.Drawing.Point(0, 0)
        Me.RightMarginPanel.Margin = New System.Windows.Forms.Padding(4)
        Me.RightMarginPanel.Name = "RightMarginPanel"
        Me.RightMarginPanel.Size = New System.Drawing.Size(48, 603)
        Me.RightMarginPanel.TabIndex = 2
        '
        'RightAvatar
        '
        Me.RightAvatar.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.RightAvatar.BackgroundImage = CType(resources.GetObject("RightAvatar.BackgroundImage"), System.Drawing.Image)
        Me.RightAvatar.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.RightAvatar.Location = New System.Drawing.Point(8, -1)
        Me.RightAvatar.Margin = New System.Windows.Forms.Padding(4)
        Me.RightAvatar.Name = "RightAvatar"
        Me.RightAvatar.Size = New System.Drawing.Size(34, 34)
        Me.RightAvatar.TabIndex = 2
        Me.RightAvatar.TabStop = False
        Me.RightAvatar.Visible = False
        '
        'ChatScrollBar
        '
        Me.ChatScrollBar.Dock = System.Windows.Forms.DockStyle.Right
        Me.ChatScrollBar.LargeChange = 1
        Me.ChatScrollBar.Location = New System.Drawing.Point(48, 0)
        Me.ChatScrollBar.Maximum = 1
        Me.ChatScrollBar.Name = "ChatScrollBar"
        Me.ChatScrollBar.Size = New System.Drawing.Size(17, 603)
        Me.ChatScrollBar.TabIndex = 0
        Me.ChatScrollBar.Visible = False
        '
        'LeftMarginPanel
        '
        Me.LeftMarginPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.LeftMarginPanel.Controls.Add(Me.LeftAvatar)
        Me.LeftMarginPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.LeftMarginPanel.Location = New System.Drawing.Point(0, 0)
        Me.LeftMarginPanel.Margin = New System.Windows.Forms.Padding(4)
        Me.LeftMarginPanel.Name = "LeftMarginPanel"
        Me.LeftMarginPanel.Size = New System.Drawing.Size(50, 603)
        Me.LeftMarginPanel.TabIndex = 0
        '
        'LeftAvatar
        '
        Me.LeftAvatar.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LeftAvatar.BackgroundImage = CType(resources.GetObject("LeftAvatar.BackgroundImage"), System.Drawing.Image)
        Me.LeftAvatar.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.LeftAvatar.Location = New System.Drawing.Point(8, -1)
        Me.LeftAvatar.Margin = New System.Windows.Forms.Padding(4)
        Me.LeftAvatar.Name = "LeftAvatar"
        Me.LeftAvatar.Size = New System.Drawing.Size(34, 34)
        Me.LeftAvatar.TabIndex = 1
        Me.LeftAvatar.TabStop = False
        Me.LeftAvatar.Visible = False
        '
        'BottomSpacerPanel
        '
        Me.BottomSpacerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BottomSpacerPanel.Location = New System.Drawing.Point(0, 603)
        Me.BottomSpacerPanel.Name = "BottomSpacerPanel"
        Me.BottomSpacerPanel.Size = New System.Drawing.Size(860, 2)
        Me.BottomSpacerPanel.TabIndex = 8
        '
        'MainPanel
        '
        Me.MainPanel.Controls.Add(Me.ChatContainer)
        Me.MainPanel.Controls.Add(Me.InputPanel)
        Me.MainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainPanel.Location = New System.Drawing.Point(20, 20)
        Me.MainPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.MainPanel.Name = "MainPanel"
        Me.MainPanel.Size = New System.Drawing.Size(860, 660)
        Me.MainPanel.TabIndex = 4
        '
        'InputPanel
        '
        Me.InputPanel.BackColor = System.Drawing.Color.Transparent
        Me.InputPanel.Controls.Add(Me.InputBox)
        Me.InputPanel.Controls.Add(Me.SendButtonPanel)
        Me.InputPanel.Controls.Add(Me.ClearButtonPanel)
        Me.InputPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.InputPanel.Location = New System.Drawing.Point(0, 605)
        Me.InputPanel.Margin = New System.Windows.Forms.Padding(4)
        Me.InputPanel.Name = "InputPanel"
        Me.InputPanel.Size = New System.Drawing.Size(860, 55)
        Me.InputPanel.TabIndex = 4
        Me.InputPanel.Visible = False
        '
        'SendButtonPanel
        '
        Me.SendButtonPanel.BackColor = System.Drawing.Color.White
        Me.SendButtonPanel.Controls.Add(Me.SendButton)
        Me.SendButtonPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.SendButtonPanel.Location = New System.Drawing.Point(800, 0)
        Me.SendButtonPanel.Margin = New System.Windows.Forms.Padding(4)
        Me.SendButtonPanel.Name = "SendButtonPanel"
        Me.SendButtonPanel.Size = New System.Drawing.Size(60, 55)
        Me.SendButtonPanel.TabIndex = 5
        '
        'SendButton
        '
        Me.SendButton.BackgroundImage = CType(resources.GetObject("SendButton.BackgroundImage"), System.Drawing.Image)
        Me.SendButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.SendButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SendButton.FlatAppearance.BorderSize = 0
        Me.SendButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.SendButton.Location = New System.Drawing.Point(10, 10)
        Me.SendButton.Margin = New System.Windows.Forms.Padding(0)
        Me.SendButton.Name = "SendButton"
        Me.SendButton.Size = New System.Drawing.Size(32, 35)
        Me.SendButton.TabIndex = 2
        Me.SendButton.UseVisualStyleBackColor = True
        Me.SendButton.Visible = False
        '
        'ClearButtonPanel
        '
        Me.ClearButtonPanel.BackColor = System.Drawing.Color.White
        Me.ClearButtonPanel.Controls.Add(Me.ClearChatButton)
        Me.ClearButtonPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.ClearButtonPanel.Location = New System.Drawing.Point(0, 0)
        Me.ClearButtonPanel.Margin = New System.Windows.Forms.Padding(4)
        Me.ClearButtonPanel.Name = "ClearButtonPanel"
        Me.ClearButtonPanel.Size = New System.Drawing.Size(56, 55)
        Me.ClearButtonPanel.TabIndex = 4
        '
        'ClearChatButton
        '
        Me.ClearChatButton.BackgroundImage = CType(resources.GetObject("ClearChatButton.BackgroundImage"), System.Drawing.Image)
        Me.ClearChatButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClearChatButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ClearChatButton.FlatAppearance.BorderSize = 0
        Me.ClearChatButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ClearChatButton.Location = New System.Drawing.Point(10, 10)
        Me.ClearChatButton.Margin = New System.Windows.Forms.Padding(0)
        Me.ClearChatButton.Name = "ClearChatButton"
        Me.ClearChatButton.Size = New System.Drawing.Size(32, 35)
        Me.ClearChatButton.TabIndex = 3
        Me.ClearChatButton.UseVisualStyleBackColor = True
        Me.ClearChatButton.Visible = False
        '
        'LeftSidebar
        '
        Me.LeftSidebar.Dock = System.Windows.Forms.DockStyle.Left
        Me.LeftSidebar.Location = New System.Drawing.Point(0, 0)
        Me.LeftSidebar.Name = "LeftSidebar"
        Me.LeftSidebar.Size = New System.Drawing.Size(20, 680)
        Me.LeftSidebar.TabIndex = 5
        '
        'TopFlowPanel
        '
        Me.TopFlowPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopFlowPanel.Location = New System.Drawing.Point(20, 0)
        Me.TopFlowPanel.Name = "TopFlowPanel"
        Me.TopFlowPanel.Size = New System.Drawing.Size(880, 20)
        Me.TopFlowPanel.TabIndex = 6
        '
        'RightSidebar
        '
        Me.RightSidebar.Dock = System.Windows.Forms.DockStyle.Right
        Me.RightSidebar.Location = New System.Drawing.Point(880, 20)
        Me.RightSidebar.Name = "RightSidebar"
        Me.RightSidebar.Size = New System.Drawing.Size(20, 660)
        Me.RightSidebar.TabIndex = 7
        '
        'BottomFlowPanel
        '
        Me.BottomFlowPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BottomFlowPanel.Location = New System.Drawing.Point(0, 680)
        Me.BottomFlowPanel.Name = "BottomFlowPanel"
        Me.BottomFlowPanel.Size = New System.Drawing.Size(900, 20)
        Me.BottomFlowPanel.TabIndex = 8
        '
        'FRM_AI_CHAT
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(900, 700)
        Me.Controls.Add(Me.MainPanel)
        Me.Controls.Add(Me.RightSidebar)
        Me.Controls.Add(Me.TopFlowPanel)
        Me.Controls.Add(Me.LeftSidebar)
        Me.Controls.Add(Me.BottomFlowPanel)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "FRM_AI_CHAT"
        Me.ShowIcon = False
        Me.Text = "AI Chat"
        Me.ChatContainer.ResumeLayout(False)
        Me.PrimaryButtonPanel.ResumeLayout(False)
        Me.StartPanel.ResumeLayout(False)
        Me.WelcomeOverlayPanel.ResumeLayout(False)
        Me.InputContainer.ResumeLayout(False)
        Me.InputSidePanel.ResumeLayout(False)
        Me.ScrollBarPanel.ResumeLayout(False)
        Me.RightMarginPanel.ResumeLayout(False)
        CType(Me.RightAvatar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LeftMarginPanel.ResumeLayout(False)
        CType(Me.LeftAvatar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainPanel.ResumeLayout(False)
        Me.InputPanel.ResumeLayout(False)
        Me.InputPanel.PerformLayout()
        Me.SendButtonPanel.ResumeLayout(False)
        Me.ClearButtonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents InputBox As TextBox
    Friend WithEvents ChatContainer As Panel
    Friend WithEvents ChatHistoryBox As RichTextBox
    Friend WithEvents ScrollBarPanel As Panel
    Friend WithEvents LeftMarginPanel As Panel
    Friend WithEvents MainPanel As Panel
    Friend WithEvents InputPanel As Panel
    Friend WithEvents SendButtonPanel As Panel
    Friend WithEvents ClearButtonPanel As Panel
    Friend WithEvents LeftSidebar As Panel
    Friend WithEvents TopFlowPanel As FlowLayoutPanel
    Friend WithEvents RightSidebar As Panel
    Friend WithEvents BottomFlowPanel As FlowLayoutPanel
    Friend WithEvents RightAvatar As PictureBox
    Friend WithEvents LeftAvatar As PictureBox
    Friend WithEvents SendButton As Button
    Friend WithEvents ClearChatButton As Button
    Friend WithEvents ChatScrollBar As VScrollBar
    Friend WithEvents RightMarginPanel As Panel
    Friend WithEvents TitleLabel As Label
    Friend WithEvents SubtitleLabel As Label
    Friend WithEvents RichInputBox As RichTextBox
    Friend WithEvents InputContainer As Panel
    Friend WithEvents SendFromInputButton As Button
    Friend WithEvents BannerLabel As Label
    Friend WithEvents StartPanel As Panel
    Friend WithEvents InputSidePanel As Panel
    Friend WithEvents SideSpacerPanel As Panel
    Friend WithEvents HelpButton As Button
    Friend WithEvents BottomSpacerPanel As Panel
    Friend WithEvents SaveTrainButton As Button
    Friend WithEvents PrimaryButton As Button
    Friend WithEvents SecondaryButton As Button
    Friend WithEvents PrimaryButtonPanel As Panel
    Friend WithEvents WelcomeOverlayPanel As Panel
    Friend WithEvents WelcomeLabel As Label
End Class
