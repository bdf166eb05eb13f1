Partial Class FRM_SummaryPage
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_SummaryPage))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle19 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle20 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle21 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.FrameSkinner = New Elegant.Ui.FormFrameSkinner()
        Me.SideNavigation = New Elegant.Ui.NavigationBar()
        Me.CurrentToggle = New Elegant.Ui.ToggleButton()
        Me.SummaryToggle = New Elegant.Ui.ToggleButton()
        Me.ToggleFour = New Elegant.Ui.ToggleButton()
        Me.SecondSummaryToggle = New Elegant.Ui.ToggleButton()
        Me.StagesToggle = New Elegant.Ui.ToggleButton()
        Me.DetailToggle = New Elegant.Ui.ToggleButton()
        Me.CapsToggle = New Elegant.Ui.ToggleButton()
        Me.PlatesToggle = New Elegant.Ui.ToggleButton()
        Me.FootingsToggle = New Elegant.Ui.ToggleButton()
        Me.Divider = New Elegant.Ui.Separator()
        Me.UpperPanel = New Elegant.Ui.Panel()
        Me.ShowAllOption = New System.Windows.Forms.CheckBox()
        Me.ReportPanel = New System.Windows.Forms.Panel()
        Me.WallSelector = New Elegant.Ui.ComboBox()
        Me.WallLabel = New Elegant.Ui.Label()
        Me.CapsPanel = New System.Windows.Forms.Panel()
        Me.CapsSelector = New Elegant.Ui.ComboBox()
        Me.CapsLabel = New Elegant.Ui.Label()
        Me.CopyTableButton = New Elegant.Ui.Button()
        Me.MainPanel = New Elegant.Ui.Panel()
        Me.LowerPanel = New Elegant.Ui.Panel()
        Me.SectionLabel = New Elegant.Ui.Label()
        Me.SectionSelector = New Elegant.Ui.ComboBox()
        Me.MainButton = New Elegant.Ui.Button()
        Me.ReportsButton = New Elegant.Ui.Button()
        Me.SidePanel = New System.Windows.Forms.Panel()
        Me.PagesTabs = New System.Windows.Forms.TabControl()
        Me.SummaryTab = New System.Windows.Forms.TabPage()
        Me.ResultsGrid = New System.Windows.Forms.DataGridView()
        Me.CurrentTab = New System.Windows.Forms.TabPage()
        Me.DetailGrid = New System.Windows.Forms.DataGridView()
        Me.DetailTab = New System.Windows.Forms.TabPage()
        Me.PageGrid = New System.Windows.Forms.DataGridView()
        Me.PageTab = New System.Windows.Forms.TabPage()
        Me.LowerGrid = New System.Windows.Forms.DataGridView()
        Me.StagesGroup = New System.Windows.Forms.GroupBox()
        Me.StagesPlatesSelector = New Elegant.Ui.ComboBox()
        Me.CapsTab = New System.Windows.Forms.TabPage()
        Me.CapsGrid = New System.Windows.Forms.DataGridView()
        Me.PlatesTab = New System.Windows.Forms.TabPage()
        Me.PlatesGrid = New System.Windows.Forms.DataGridView()
        Me.FootingsTab = New System.Windows.Forms.TabPage()
        Me.FootingsGrid = New System.Windows.Forms.DataGridView()
        Me.TableContextMenu = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.CopyMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FooterPanel = New System.Windows.Forms.Panel()
        Me.HelpLink = New System.Windows.Forms.LinkLabel()
        Me.SideNavigation.SuspendLayout()
        Me.UpperPanel.SuspendLayout()
        Me.ReportPanel.SuspendLayout()
        Me.CapsPanel.SuspendLayout()
        Me.LowerPanel.SuspendLayout()
        Me.SidePanel.SuspendLayout()
        Me.PagesTabs.SuspendLayout()
        Me.SummaryTab.SuspendLayout()
        CType(Me.ResultsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CurrentTab.SuspendLayout()
        CType(Me.DetailGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DetailTab.SuspendLayout()
        CType(Me.PageGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PageTab.SuspendLayout()
        CType(Me.LowerGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StagesGroup.SuspendLayout()
        Me.CapsTab.SuspendLayout()
        CType(Me.CapsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PlatesTab.SuspendLayout()
        CType(Me.PlatesGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FootingsTab.SuspendLayout()
        CType(Me.FootingsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableContextMenu.SuspendLayout()
        Me.FooterPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'FrameSkinner
        '
        Me.FrameSkinner.Form = Me
        '
        'SideNavigation
        '
        Me.SideNavigation.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.SideNavigation.Controls.Add(Me.CurrentToggle)
        Me.SideNavigation.Controls.Add(Me.SummaryToggle)
        Me.SideNavigation.Controls.Add(Me.ToggleFour)
        Me.SideNavigation.Controls.Add(Me.SecondSummaryToggle)
        Me.SideNavigation.Controls.Add(Me.StagesToggle)
        Me.SideNavigation.Controls.Add(Me.DetailToggle)
        Me.SideNavigation.Controls.Add(Me.CapsToggle)
        Me.SideNavigation.Controls.Add(Me.PlatesToggle)
        Me.SideNavigation.Controls.Add(Me.FootingsToggle)
        Me.SideNavigation.Controls.Add(Me.Divider)
        Me.SideNavigation.Dock = System.Windows.Forms.DockStyle.Left
        Me.SideNavigation.Id = "e5d71ea3-5453-4b0f-9101-2b26aee2c7f5"
        Me.SideNavigation.Location = New System.Drawing.Point(0, 0)
        Me.SideNavigation.Name = "CorePropertyGrid_NavigationBar"
        Me.SideNavigation.Size = New System.Drawing.Size(427, 2249)
        Me.SideNavigation.TabIndex = 1
        Me.SideNavigation.Text = "CorePropertyGrid_NavigationBar"
        Me.SideNavigation.UseTabToNavigate = False
        Me.SideNavigation.WrapNavigation = True
        '
        'CurrentToggle
        '
        Me.CurrentToggle.Dock = System.Windows.Forms.DockStyle.Top
        Me.CurrentToggle.Font = New System.Drawing.Font("Segoe UI", 10.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CurrentToggle.Id = "9cc8e1ae-85bc-4e70-bf28-c3790d73c0c3"
        Me.CurrentToggle.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CurrentToggle.InformativenessMinimumLevel = "0"
        Me.CurrentToggle.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", CType(resources.GetObject("SuGHelicalPile_ToggleButton.LargeImages"), System.Drawing.Image))})
        Me.CurrentToggle.Location = New System.Drawing.Point(2, 2)
        Me.CurrentToggle.Name = "SuGHelicalPile_ToggleButton"
        Me.CurrentToggle.Pressed = True
        Me.CurrentToggle.RadioGroupName = "CorePropertyGrid_NavigationBar"
        Me.CurrentToggle.Size = New System.Drawing.Size(1520, 81)
        Me.CurrentToggle.SmallImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", CType(resources.GetObject("SuGHelicalPile_ToggleButton.SmallImages"), System.Drawing.Image))})
        Me.CurrentToggle.TabIndex = 14
        Me.CurrentToggle.Text = "Stratigraphy"
        Me.CurrentToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CurrentToggle.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'SummaryToggle
        '
        Me.SummaryToggle.Dock = System.Windows.Forms.DockStyle.Top
        Me.SummaryToggle.Id = "f5015fd0-66c7-4f89-af75-01d1bac050c4"
        Me.SummaryToggle.Location = New System.Drawing.Point(2, 37)
        Me.SummaryToggle.Name = "SuGFEMModel_ToggleButton"
        Me.SummaryToggle.RadioGroupName = "CorePropertyGrid_NavigationBar"
        Me.SummaryToggle.Size = New System.Drawing.Size(1520, 71)
        Me.SummaryToggle.TabIndex = 28
        Me.SummaryToggle.Tag = "SUG_GRID_PANEL"
        Me.SummaryToggle.Text = "Retro-analysis"
        Me.SummaryToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SummaryToggle.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'ToggleFour
        '
        Me.ToggleFour.BackgroundImage = CType(resources.GetObject("SuGEmbankment_ToggleButton.BackgroundImage"), System.Drawing.Image)
        Me.ToggleFour.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ToggleFour.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToggleFour.Font = New System.Drawing.Font("Segoe UI", 10.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToggleFour.Id = "e563b095-dcd6-4ab5-99f0-72cf6155768c"
        Me.ToggleFour.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToggleFour.InformativenessMinimumLevel = "0"
        Me.ToggleFour.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", CType(resources.GetObject("SuGEmbankment_ToggleButton.LargeImages"), System.Drawing.Image))})
        Me.ToggleFour.Location = New System.Drawing.Point(2, 292)
        Me.ToggleFour.Name = "SuGEmbankment_ToggleButton"
        Me.ToggleFour.Pressed = True
        Me.ToggleFour.RadioGroupName = "CorePropertyGrid_NavigationBar"
        Me.ToggleFour.Size = New System.Drawing.Size(1520, 81)
        Me.ToggleFour.SmallImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", CType(resources.GetObject("SuGEmbankment_ToggleButton.SmallImages"), System.Drawing.Image))})
        Me.ToggleFour.TabIndex = 66
        Me.ToggleFour.Text = "Embankment"
        Me.ToggleFour.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToggleFour.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'SecondSummaryToggle
        '
        Me.SecondSummaryToggle.Dock = System.Windows.Forms.DockStyle.Top
        Me.SecondSummaryToggle.Id = "03b77b26-72b1-4a87-87ce-30c138ea2d71"
        Me.SecondSummaryToggle.Location = New System.Drawing.Point(2, 1082)
        Me.SecondSummaryToggle.Name = "SuGCore_ToggleButton"
        Me.SecondSummaryToggle.RadioGroupName = "CorePropertyGrid_NavigationBar"
        Me.SecondSummaryToggle.Size = New System.Drawing.Size(1520, 71)
        Me.SecondSummaryToggle.TabIndex = 42
        Me.SecondSummaryToggle.Tag = "SUG_GRID_PANEL"
        Me.SecondSummaryToggle.Text = "Core"
        Me.SecondSummaryToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SecondSummaryToggle.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'StagesToggle
        '
        Me.StagesToggle.Id = "65ed0a11-4622-4da5-8e28-586d50aff58d"
        Me.StagesToggle.Location = New System.Drawing.Point(2, 1582)
        Me.StagesToggle.Name = "SuGTrajectory_ToggleButton"
        Me.StagesToggle.RadioGroupName = "CorePropertyGrid_NavigationBar"
        Me.StagesToggle.Size = New System.Drawing.Size(1520, 71)
        Me.StagesToggle.TabIndex = 32
        Me.StagesToggle.Tag = "SUG_GRID_PANEL"
        Me.StagesToggle.Text = "Retro-analysis"
        Me.StagesToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.StagesToggle.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'DetailToggle
        '
        Me.DetailToggle.Id = "af35d757-eef0-4e41-994c-c1954d98ce99"
        Me.DetailToggle.Location = New System.Drawing.Point(2, 352)
        Me.DetailToggle.Name = "SuGStratigraphy_ToggleButton"
        Me.DetailToggle.RadioGroupName = "CorePropertyGrid_NavigationBar"
        Me.DetailToggle.Size = New System.Drawing.Size(1520, 71)
        Me.DetailToggle.TabIndex = 43
        Me.DetailToggle.Tag = "SUG_GRID_PANEL"
        Me.DetailToggle.Text = "Advanced"
        Me.DetailToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.DetailToggle.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'CapsToggle
        '
        Me.CapsToggle.Id = "6d1f1b3a-b5f3-4dfe-ae66-84dd61bb1ebf"
        Me.CapsToggle.Location = New System.Drawing.Point(2, 381)
        Me.CapsToggle.Name = "SuGGeneralProperty_ToggleButton"
        Me.CapsToggle.RadioGroupName = "CorePropertyGrid_NavigationBar"
        Me.CapsToggle.Size = New System.Drawing.Size(1520, 71)
        Me.CapsToggle.TabIndex = 78
        Me.CapsToggle.Tag = "SUG_GRID_PANEL"
        Me.CapsToggle.Text = "Help"
        Me.CapsToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CapsToggle.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'PlatesToggle
        '
        Me.PlatesToggle.Id = "c451b9a8-f5a8-4d2e-a04d-de021d270191"
        Me.PlatesToggle.Location = New System.Drawing.Point(2, 245)
        Me.PlatesToggle.Name = "SuGInitialCondition_ToggleButton"
        Me.PlatesToggle.RadioGroupName = "CorePropertyGrid_NavigationBar"
        Me.PlatesToggle.Size = New System.Drawing.Size(1520, 71)
        Me.PlatesToggle.TabIndex = 79
        Me.PlatesToggle.Tag = "SUG_GRID_PANEL"
        Me.PlatesToggle.Text = "Help"
        Me.PlatesToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.PlatesToggle.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'FootingsToggle
        '
        Me.FootingsToggle.Id = "3b0c6a1e-2d4f-4e8a-9c71-5f2a8d0b6e14"
        Me.FootingsToggle.Location = New System.Drawing.Point(2, 351)
        Me.FootingsToggle.Name = "SuGFootings_ToggleButton"
        Me.FootingsToggle.RadioGroupName = "CorePropertyGrid_NavigationBar"
        Me.FootingsToggle.Size = New System.Drawing.Size(1520, 71)
        Me.FootingsToggle.TabIndex = 80
        Me.FootingsToggle.Tag = "SUG_GRID_PANEL"
        Me.FootingsToggle.Text = "Footings"
        Me.FootingsToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FootingsToggle.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'Divider
        '
        Me.Divider.Id = "cc7186f4-26fe-49e8-85b7-46c762afb227"
        Me.Divider.Location = New System.Drawing.Point(2, 418)
        Me.Divider.Name = "CorePropertyGrid_Separator"
        Me.Divider.Orientation = Elegant.Ui.SeparatorOrientation.Horizontal
        Me.Divider.Size = New System.Drawing.Size(1520, 5)
        Me.Divider.TabIndex = 76
        '
        'UpperPanel
        '
        Me.UpperPanel.Controls.Add(Me.ShowAllOption)
        Me.UpperPanel.Controls.Add(Me.ReportPanel)
        Me.UpperPanel.Controls.Add(Me.CapsPanel)
        Me.UpperPanel.Controls.Add(Me.CopyTableButton)
        Me.UpperPanel.Controls.Add(Me.MainPanel)
        Me.UpperPanel.Controls.Add(Me.LowerPanel)
        Me.UpperPanel.Controls.Add(Me.MainButton)
        Me.UpperPanel.Controls.Add(Me.ReportsButton)
        Me.UpperPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.UpperPanel.Location = New System.Drawing.Point(427, 2250)
        Me.UpperPanel.Name = "SuGGrid_Panel"
        Me.UpperPanel.Size = New System.Drawing.Size(5246, 261)
        Me.UpperPanel.TabIndex = 3
        Me.UpperPanel.Text = "SuGGrid_Panel"
        '
        'ShowAllOption
        '
        Me.ShowAllOption.AutoSize = True
        Me.ShowAllOption.BackColor = System.Drawing.Color.Transparent
        Me.ShowAllOption.Location = New System.Drawing.Point(3235, 16)
        Me.ShowAllOption.Name = "Panel_CheckBox_All"
        Me.ShowAllOption.Size = New System.Drawing.Size(288, 28)
        Me.ShowAllOption.TabIndex = 81
        Me.ShowAllOption.Text = "Visualize All"
        Me.ShowAllOption.UseVisualStyleBackColor = False
        '
        'ReportPanel
        '
        Me.ReportPanel.BackColor = System.Drawing.Color.Transparent
        Me.ReportPanel.Controls.Add(Me.WallSelector)
        Me.ReportPanel.Controls.Add(Me.WallLabel)
        Me.ReportPanel.Location = New System.Drawing.Point(838, 0)
        Me.ReportPanel.Name = "lstGeneralCriteria"
        Me.ReportPanel.Size = New System.Drawing.Size(1516, 261)
        Me.ReportPanel.TabIndex = 79
        '
        'WallSelector
        '
        Me.WallSelector.BackColor = System.Drawing.SystemColors.Window
        Me.WallSelector.Dock = System.Windows.Forms.DockStyle.Top
        Me.WallSelector.Editable = False
        Me.WallSelector.FormattingEnabled = False
        Me.WallSelector.Id = "09115978-4af7-4c2a-9b2b-6df7c9f8fe68"
        Me.WallSelector.Location = New System.Drawing.Point(0, 24)
        Me.WallSelector.Name = "CmbGeneralCriteria_DEFINITION"
        Me.WallSelector.Size = New System.Drawing.Size(1516, 67)
        Me.WallSelector.TabIndex = 17
        Me.WallSelector.TextEditorWidth = 415
        '
        'WallLabel
        '
        Me.WallLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.WallLabel.Location = New System.Drawing.Point(0, 0)
        Me.WallLabel.Name = "lblGeneralCriteria_DEFINITION"
        Me.WallLabel.Size = New System.Drawing.Size(1516, 24)
        Me.WallLabel.TabIndex = 18
        Me.WallLabel.Text = "Code Identification"
        Me.WallLabel.TextAlignment = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CapsPanel
        '
        Me.CapsPanel.BackColor = System.Drawing.Color.Transparent
        Me.CapsPanel.Controls.Add(Me.CapsSelector)
        Me.CapsPanel.Controls.Add(Me.CapsLabel)
        Me.CapsPanel.Location = New System.Drawing.Point(386, 0)
        Me.CapsPanel.Name = "lstTopLayer"
        Me.CapsPanel.Size = New System.Drawing.Size(1516, 261)
        Me.CapsPanel.TabIndex = 80
        '
        'CapsSelector
        '
        Me.CapsSelector.BackColor = System.Drawing.SystemColors.Window
        Me.CapsSelector.Dock = System.Windows.Forms.DockStyle.Top
        Me.CapsSelector.Editable = False
        Me.CapsSelector.FormattingEnabled = False
        Me.CapsSelector.Id = "4c35486b-5958-49cc-98ef-33afaa624b64"
        Me.CapsSelector.Location = New System.Drawing.Point(0, 24)
        Me.CapsSelector.Name = "CmbTopLayer_DEFINITION"
        Me.CapsSelector.Size = New System.Drawing.Size(1516, 67)
        Me.CapsSelector.TabIndex = 17
        Me.CapsSelector.TextEditorWidth = 415
        '
        'CapsLabel
        '
        Me.CapsLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.CapsLabel.Location = New System.Drawing.Point(0, 0)
        Me.CapsLabel.Name = "lblTopLayer_DEFINITION"
        Me.CapsLabel.Size = New System.Drawing.Size(1516, 24)
        Me.CapsLabel.TabIndex = 18
        Me.CapsLabel.Text = "Software Identification"
        Me.CapsLabel.TextAlignment = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CopyTableButton
        '
        Me.CopyTableButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.CopyTableButton.Id = "5933aba9-f124-4433-a708-ea0c336c523f"
        Me.CopyTableButton.Location = New System.Drawing.Point(5247, 0)
        Me.CopyTableButton.Name = "btnExpand_SUG_PANEL"
        Me.CopyTableButton.Size = New System.Drawing.Size(874, 261)
        Me.CopyTableButton.TabIndex = 19
        Me.CopyTableButton.Text = "Help"
        '
        'MainPanel
        '
        Me.MainPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.MainPanel.Location = New System.Drawing.Point(5248, 0)
        Me.MainPanel.Name = "lstGeneralSpecs"
        Me.MainPanel.Size = New System.Drawing.Size(76, 261)
        Me.MainPanel.TabIndex = 20
        Me.MainPanel.Text = "lstGeneralSpecs"
        '
        'LowerPanel
        '
        Me.LowerPanel.Controls.Add(Me.SectionLabel)
        Me.LowerPanel.Controls.Add(Me.SectionSelector)
        Me.LowerPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.LowerPanel.Location = New System.Drawing.Point(0, 0)
        Me.LowerPanel.Name = "Panel_Controlli_Png"
        Me.LowerPanel.Size = New System.Drawing.Size(1541, 261)
        Me.LowerPanel.TabIndex = 1
        Me.LowerPanel.Text = "Panel_Controlli_Png"
        '
        'SectionLabel
        '
        Me.SectionLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SectionLabel.Location = New System.Drawing.Point(0, 0)
        Me.SectionLabel.Name = "LBL_FndtName"
        Me.SectionLabel.Size = New System.Drawing.Size(1541, 24)
        Me.SectionLabel.TabIndex = 5
        Me.SectionLabel.Text = "Software name"
        Me.SectionLabel.TextAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.SectionLabel.Visible = False
        '
        'SectionSelector
        '
        Me.SectionSelector.BackColor = System.Drawing.SystemColors.Window
        Me.SectionSelector.Editable = False
        Me.SectionSelector.FormattingEnabled = False
        Me.SectionSelector.Id = "43fdf8a9-d3da-498d-8294-2185cc41cc30"
        Me.SectionSelector.Location = New System.Drawing.Point(19, 25)
        Me.SectionSelector.Name = "cmdPngFoundationName"
        Me.SectionSelector.Size = New System.Drawing.Size(873, 67)
        Me.SectionSelector.TabIndex = 4
        Me.SectionSelector.TextEditorWidth = 1350
        Me.SectionSelector.Visible = False
        '
        'MainButton
        '
        Me.MainButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.MainButton.Id = "58920aba-2cb6-4c36-84d9-35e4b881c635"
        Me.MainButton.Location = New System.Drawing.Point(5176, 0)
        Me.MainButton.Name = "btnClose_SUG_Panel"
        Me.MainButton.Size = New System.Drawing.Size(331, 261)
        Me.MainButton.TabIndex = 0
        Me.MainButton.Text = "Hide Data"
        '
        'ReportsButton
        '
        Me.ReportsButton.Id = "17927958-17b9-4399-8a5b-0db8d5ed97d1"
        Me.ReportsButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ReportsButton.Location = New System.Drawing.Point(2806, 4)
        Me.ReportsButton.Name = "btnExpand_SUG_PANELX1"
        Me.ReportsButton.Size = New System.Drawing.Size(1083, 257)
        Me.ReportsButton.SmallImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", CType(resources.GetObject("btnExpand_SUG_PANELX1.SmallImages"), System.Drawing.Image))})
        Me.ReportsButton.TabIndex = 78
        Me.ReportsButton.Text = "ExpandButton"
        '
        'SidePanel
        '
        Me.SidePanel.Controls.Add(Me.PagesTabs)
        Me.SidePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SidePanel.Location = New System.Drawing.Point(427, 0)
        Me.SidePanel.Name = "btnHideForm"
        Me.SidePanel.Size = New System.Drawing.Size(5246, 2250)
        Me.SidePanel.TabIndex = 4
        '
        'PagesTabs
        '
        Me.PagesTabs.Controls.Add(Me.SummaryTab)
        Me.PagesTabs.Controls.Add(Me.CurrentTab)
        Me.PagesTabs.Controls.Add(Me.DetailTab)
        Me.PagesTabs.Controls.Add(Me.PageTab)
        Me.PagesTabs.Controls.Add(Me.CapsTab)
        Me.PagesTabs.Controls.Add(Me.PlatesTab)
        Me.PagesTabs.Controls.Add(Me.FootingsTab)
        Me.PagesTabs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PagesTabs.Location = New System.Drawing.Point(0, 0)
        Me.PagesTabs.Name = "TabControl"
        Me.PagesTabs.SelectedIndex = 0
        Me.PagesTabs.Size = New System.Drawing.Size(5246, 2250)
        Me.PagesTabs.TabIndex = 3
        '
        'SummaryTab
        '
        Me.SummaryTab.Controls.Add(Me.FooterPanel)
        Me.SummaryTab.Controls.Add(Me.ResultsGrid)
        Me.SummaryTab.Location = New System.Drawing.Point(4, 68)
        Me.SummaryTab.Name = "TabSuGreeport"
        Me.SummaryTab.Size = New System.Drawing.Size(5249, 3143)
        Me.SummaryTab.TabIndex = 22
        Me.SummaryTab.Tag = "SUG_GRID_PANEL"
        Me.SummaryTab.Text = "Core"
        Me.SummaryTab.UseVisualStyleBackColor = True
        '
        'ResultsGrid
        '
        Me.ResultsGrid.AllowUserToAddRows = False
        Me.ResultsGrid.AllowUserToDeleteRows = False
        Me.ResultsGrid.BackgroundColor = System.Drawing.SystemColors.ActiveCaption
        Me.ResultsGrid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ResultsGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.ResultsGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ResultsGrid.DefaultCellStyle = DataGridViewCellStyle2
        Me.ResultsGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResultsGrid.GridColor = System.Drawing.Color.FromArgb(CType(CType(169, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ResultsGrid.Location = New System.Drawing.Point(0, 0)
        Me.ResultsGrid.Name = "dataGridGRPprt"
        Me.ResultsGrid.ReadOnly = True
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ResultsGrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.ResultsGrid.RowHeadersWidth = 899
        Me.ResultsGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.ResultsGrid.Size = New System.Drawing.Size(5249, 3143)
        Me.ResultsGrid.TabIndex = 18
        '
        'CurrentTab
        '
        Me.CurrentTab.Controls.Add(Me.DetailGrid)
        Me.CurrentTab.Location = New System.Drawing.Point(4, 68)
        Me.CurrentTab.Name = "TabPageSoilbased"
        Me.CurrentTab.Size = New System.Drawing.Size(5250, 883)
        Me.CurrentTab.TabIndex = 23
        Me.CurrentTab.Tag = "SUG_GRID_PANEL"
        Me.CurrentTab.Text = "Stratigraphy"
        Me.CurrentTab.UseVisualStyleBackColor = True
        '
        'DetailGrid
        '
        Me.DetailGrid.AllowUserToAddRows = False
        Me.DetailGrid.AllowUserToDeleteRows = False
        Me.DetailGrid.BackgroundColor = System.Drawing.SystemColors.ActiveCaption
        Me.DetailGrid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DetailGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.DetailGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DetailGrid.DefaultCellStyle = DataGridViewCellStyle5
        Me.DetailGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetailGrid.GridColor = System.Drawing.Color.FromArgb(CType(CType(169, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.DetailGrid.Location = New System.Drawing.Point(0, 0)
        Me.DetailGrid.Name = "dataGridSBased"
        Me.DetailGrid.ReadOnly = True
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DetailGrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.DetailGrid.RowHeadersWidth = 899
        Me.DetailGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DetailGrid.Size = New System.Drawing.Size(5250, 883)
        Me.DetailGrid.TabIndex = 19
        '
        'DetailTab
        '
        Me.DetailTab.Controls.Add(Me.PageGrid)
        Me.DetailTab.Location = New System.Drawing.Point(4, 68)
        Me.DetailTab.Name = "TabPageSoil"
        Me.DetailTab.Padding = New System.Windows.Forms.Padding(3)
        Me.DetailTab.Size = New System.Drawing.Size(5250, 883)
        Me.DetailTab.TabIndex = 24
        Me.DetailTab.Tag = "SUG_GRID_PANEL"
        Me.DetailTab.Text = "Advanced"
        Me.DetailTab.UseVisualStyleBackColor = True
        '
        'PageGrid
        '
        Me.PageGrid.AllowUserToAddRows = False
        Me.PageGrid.AllowUserToDeleteRows = False
        Me.PageGrid.BackgroundColor = System.Drawing.SystemColors.ActiveCaption
        Me.PageGrid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PageGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.PageGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PageGrid.DefaultCellStyle = DataGridViewCellStyle8
        Me.PageGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PageGrid.GridColor = System.Drawing.Color.FromArgb(CType(CType(169, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.PageGrid.Location = New System.Drawing.Point(3, 3)
        Me.PageGrid.Name = "dataGridSoil"
        Me.PageGrid.ReadOnly = True
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PageGrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle9
        Me.PageGrid.RowHeadersWidth = 899
        Me.PageGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.PageGrid.Size = New System.Drawing.Size(5251, 877)
        Me.PageGrid.TabIndex = 20
        '
        'PageTab
        '
        Me.PageTab.BackColor = System.Drawing.Color.FromArgb(CType(CType(169, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.PageTab.Controls.Add(Me.LowerGrid)
        Me.PageTab.Controls.Add(Me.StagesGroup)
        Me.PageTab.Location = New System.Drawing.Point(4, 68)
        Me.PageTab.Name = "TabPageGeneral"
        Me.PageTab.Padding = New System.Windows.Forms.Padding(3)
        Me.PageTab.Size = New System.Drawing.Size(5250, 883)
        Me.PageTab.TabIndex = 25
        Me.PageTab.Tag = "SUG_GRID_PANEL"
        Me.PageTab.Text = "Retro-analysis"
        '
        'LowerGrid
        '
        Me.LowerGrid.AllowUserToAddRows = False
        Me.LowerGrid.AllowUserToDeleteRows = False
        Me.LowerGrid.BackgroundColor = System.Drawing.SystemColors.ActiveCaption
        Me.LowerGrid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle10.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle10.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle10.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.LowerGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle10
        Me.LowerGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle11.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle11.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle11.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle11.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle11.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.LowerGrid.DefaultCellStyle = DataGridViewCellStyle11
        Me.LowerGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LowerGrid.GridColor = System.Drawing.Color.FromArgb(CType(CType(169, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.LowerGrid.Location = New System.Drawing.Point(3, 258)
        Me.LowerGrid.Name = "dataGridGeneral"
        Me.LowerGrid.ReadOnly = True
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle12.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle12.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.LowerGrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle12
        Me.LowerGrid.RowHeadersWidth = 899
        Me.LowerGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.LowerGrid.Size = New System.Drawing.Size(5251, 370)
        Me.LowerGrid.TabIndex = 21
        '
        'StagesGroup
        '
        Me.StagesGroup.Controls.Add(Me.StagesPlatesSelector)
        Me.StagesGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.StagesGroup.Location = New System.Drawing.Point(3, 3)
        Me.StagesGroup.Name = "GroupBoxGeneralData"
        Me.StagesGroup.Size = New System.Drawing.Size(5251, 37)
        Me.StagesGroup.TabIndex = 0
        Me.StagesGroup.TabStop = False
        Me.StagesGroup.Text = "Analysis model"
        '
        'StagesPlatesSelector
        '
        Me.StagesPlatesSelector.BackColor = System.Drawing.SystemColors.Window
        Me.StagesPlatesSelector.Editable = False
        Me.StagesPlatesSelector.FormattingEnabled = False
        Me.StagesPlatesSelector.Id = "bfa69fa8-1063-4d38-9b23-34710a6c2ed2"
        Me.StagesPlatesSelector.Location = New System.Drawing.Point(4, 26)
        Me.StagesPlatesSelector.Name = "cmbModelloProve"
        Me.StagesPlatesSelector.Size = New System.Drawing.Size(224, 67)
        Me.StagesPlatesSelector.TabIndex = 18
        Me.StagesPlatesSelector.TextEditorWidth = 330
        '
        'CapsTab
        '
        Me.CapsTab.Controls.Add(Me.CapsGrid)
        Me.CapsTab.Location = New System.Drawing.Point(4, 68)
        Me.CapsTab.Name = "TabPageHelicalPile"
        Me.CapsTab.Padding = New System.Windows.Forms.Padding(3)
        Me.CapsTab.Size = New System.Drawing.Size(5250, 883)
        Me.CapsTab.TabIndex = 26
        Me.CapsTab.Tag = "SUG_GRID_PANEL"
        Me.CapsTab.Text = "Stratification"
        Me.CapsTab.UseVisualStyleBackColor = True
        '
        'CapsGrid
        '
        Me.CapsGrid.AllowUserToAddRows = False
        Me.CapsGrid.AllowUserToDeleteRows = False
        Me.CapsGrid.BackgroundColor = System.Drawing.SystemColors.ActiveCaption
        Me.CapsGrid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle13.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle13.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle13.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle13.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle13.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.CapsGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle13
        Me.CapsGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle14.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle14.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle14.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle14.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle14.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle14.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.CapsGrid.DefaultCellStyle = DataGridViewCellStyle14
        Me.CapsGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CapsGrid.GridColor = System.Drawing.Color.FromArgb(CType(CType(169, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.CapsGrid.Location = New System.Drawing.Point(3, 3)
        Me.CapsGrid.Name = "dataGridPile"
        Me.CapsGrid.ReadOnly = True
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle15.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle15.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle15.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle15.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle15.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle15.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.CapsGrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle15
        Me.CapsGrid.RowHeadersWidth = 899
        Me.CapsGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.CapsGrid.Size = New System.Drawing.Size(5251, 877)
        Me.CapsGrid.TabIndex = 21
        '
        'PlatesTab
        '
        Me.PlatesTab.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.PlatesTab.Controls.Add(Me.PlatesGrid)
        Me.PlatesTab.Location = New System.Drawing.Point(4, 68)
        Me.PlatesTab.Name = "TabPageFem"
        Me.PlatesTab.Padding = New System.Windows.Forms.Padding(3)
        Me.PlatesTab.Size = New System.Drawing.Size(5250, 883)
        Me.PlatesTab.TabIndex = 16
        Me.PlatesTab.Tag = "SUG_GRID_PANEL"
        Me.PlatesTab.Text = "Global criteria"
        '
        'PlatesGrid
        '
        Me.PlatesGrid.AllowUserToAddRows = False
        Me.PlatesGrid.AllowUserToDeleteRows = False
        Me.PlatesGrid.BackgroundColor = System.Drawing.SystemColors.ActiveCaption
        Me.PlatesGrid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle16.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle16.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle16.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle16.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle16.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle16.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PlatesGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle16
        Me.PlatesGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle17.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle17.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle17.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle17.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle17.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle17.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PlatesGrid.DefaultCellStyle = DataGridViewCellStyle17
        Me.PlatesGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PlatesGrid.GridColor = System.Drawing.Color.FromArgb(CType(CType(169, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.PlatesGrid.Location = New System.Drawing.Point(3, 3)
        Me.PlatesGrid.Name = "dataGridFEM"
        Me.PlatesGrid.ReadOnly = True
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle18.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle18.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle18.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle18.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle18.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle18.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PlatesGrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle18
        Me.PlatesGrid.RowHeadersWidth = 899
        Me.PlatesGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.PlatesGrid.Size = New System.Drawing.Size(5251, 877)
        Me.PlatesGrid.TabIndex = 22
        '
        'FootingsTab
        '
        Me.FootingsTab.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.FootingsTab.Controls.Add(Me.FootingsGrid)
        Me.FootingsTab.Location = New System.Drawing.Point(4, 68)
        Me.FootingsTab.Name = "TabPageEmbankment"
        Me.FootingsTab.Padding = New System.Windows.Forms.Padding(3)
        Me.FootingsTab.Size = New System.Drawing.Size(5250, 883)
        Me.FootingsTab.TabIndex = 28
        Me.FootingsTab.Tag = "SUG_GRID_PANEL"
        Me.FootingsTab.Text = "Embankment"
        '
        'FootingsGrid
        '
        Me.FootingsGrid.AllowUserToAddRows = False
        Me.FootingsGrid.AllowUserToDeleteRows = False
        Me.FootingsGrid.BackgroundColor = System.Drawing.SystemColors.ActiveCaption
        Me.FootingsGrid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        DataGridViewCellStyle19.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle19.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle19.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle19.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle19.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle19.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle19.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.FootingsGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle19
        Me.FootingsGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle20.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle20.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle20.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle20.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle20.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle20.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle20.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.FootingsGrid.DefaultCellStyle = DataGridViewCellStyle20
        Me.FootingsGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FootingsGrid.GridColor = System.Drawing.Color.FromArgb(CType(CType(169, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.FootingsGrid.Location = New System.Drawing.Point(3, 3)
        Me.FootingsGrid.Name = "dataGridEmbk"
        Me.FootingsGrid.ReadOnly = True
        DataGridViewCellStyle21.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle21.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle21.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle21.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle21.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle21.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle21.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.FootingsGrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle21
        Me.FootingsGrid.RowHeadersWidth = 899
        Me.FootingsGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.FootingsGrid.Size = New System.Drawing.Size(5251, 877)
        Me.FootingsGrid.TabIndex = 23
        '
        'TableContextMenu
        '
        Me.TableContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyMenuItem})
        Me.TableContextMenu.Name = "ContextMenu_Alberature"
        Me.TableContextMenu.Size = New System.Drawing.Size(63, 72)
        '
        'CopyMenuItem
        '
        Me.CopyMenuItem.Name = "CopyValue_item"
        Me.CopyMenuItem.Size = New System.Drawing.Size(1068, 68)
        Me.CopyMenuItem.Text = "Copy helicalpiles"
        '
        'FooterPanel
        '
        Me.FooterPanel.Controls.Add(Me.HelpLink)
        Me.FooterPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.FooterPanel.Location = New System.Drawing.Point(0, 65)
        Me.FooterPanel.Name = "Panel_ExtLink"
        Me.FooterPanel.Size = New System.Drawing.Size(5249, 82)
        Me.FooterPanel.TabIndex = 19
        Me.FooterPanel.Visible = False
        '
        'HelpLink
        '
        Me.HelpLink.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpLink.Location = New System.Drawing.Point(0, 0)
        Me.HelpLink.Name = "LinkLabel_ExtLink"
        Me.HelpLink.Size = New System.Drawing.Size(5249, 82)
        Me.HelpLink.TabIndex = 1
        Me.HelpLink.TabStop = True
        Me.HelpLink.Text = "Link text"
        '
        'FRM_SummaryPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(5252, 2249)
        Me.Controls.Add(Me.SidePanel)
        Me.Controls.Add(Me.UpperPanel)
        Me.Controls.Add(Me.SideNavigation)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FRM_SummaryPage"
        Me.ShowInTaskbar = False
        Me.Text = "Summary Page of Analysis Results"
        Me.SideNavigation.ResumeLayout(False)
        Me.SideNavigation.PerformLayout()
        Me.UpperPanel.ResumeLayout(False)
        Me.UpperPanel.PerformLayout()
        Me.ReportPanel.ResumeLayout(False)
        Me.ReportPanel.PerformLayout()
        Me.CapsPanel.ResumeLayout(False)
        Me.CapsPanel.PerformLayout()
        Me.LowerPanel.ResumeLayout(False)
        Me.LowerPanel.PerformLayout()
        Me.SidePanel.ResumeLayout(False)
        Me.PagesTabs.ResumeLayout(False)
        Me.SummaryTab.ResumeLayout(False)
        CType(Me.ResultsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CurrentTab.ResumeLayout(False)
        CType(Me.DetailGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DetailTab.ResumeLayout(False)
        CType(Me.PageGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PageTab.ResumeLayout(False)
        CType(Me.LowerGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StagesGroup.ResumeLayout(False)
        Me.StagesGroup.PerformLayout()
        Me.CapsTab.ResumeLayout(False)
        CType(Me.CapsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PlatesTab.ResumeLayout(False)
        CType(Me.PlatesGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FootingsTab.ResumeLayout(False)
        CType(Me.FootingsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableContextMenu.ResumeLayout(False)
        Me.FooterPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
