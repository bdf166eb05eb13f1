Partial Class FRM_Reports
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_Reports))
        Me.FrameSkinner = New Elegant.Ui.FormFrameSkinner()
        Me.ModelTree = New System.Windows.Forms.TreeView()
        Me.ReportTree = New System.Windows.Forms.TreeView()
        Me.SectionListBox = New System.Windows.Forms.ListBox()
        Me.TemplateGroup = New System.Windows.Forms.GroupBox()
        Me.CaptionLabel = New Elegant.Ui.Label()
        Me.StepNumeric = New Elegant.Ui.NumericUpDown()
        Me.DetailsCheckedList = New System.Windows.Forms.CheckedListBox()
        Me.StepCheckBox = New Elegant.Ui.CheckBox()
        Me.SaveTemplateButton = New Elegant.Ui.Button()
        Me.LoadTemplateButton = New Elegant.Ui.Button()
        Me.ContextMenu = New Elegant.Ui.ContextMenu()
        Me.HostControl = New System.Windows.Forms.Control()
        Me.DeleteTemplateButton = New Elegant.Ui.Button()
        Me.ContextMenuProvider = New Elegant.Ui.ContextMenuExtenderProvider()
        Me.GraphGroup = New System.Windows.Forms.GroupBox()
        Me.StageGraphList = New System.Windows.Forms.CheckedListBox()
        Me.PrintCheckBox = New Elegant.Ui.CheckBox()
        Me.GraphLine2TextBox = New Elegant.Ui.TextBox()
        Me.GraphLine1TextBox = New Elegant.Ui.TextBox()
        Me.StageCurvesCheckedList = New System.Windows.Forms.CheckedListBox()
        Me.DeleteGraphButton = New Elegant.Ui.Button()
        Me.NewGraphButton = New Elegant.Ui.Button()
        Me.StageGroup = New System.Windows.Forms.GroupBox()
        Me.StepLabel = New System.Windows.Forms.Label()
        Me.OptionsGroupBox = New System.Windows.Forms.GroupBox()
        Me.SecondReportLabel = New Elegant.Ui.Label()
        Me.imgReportLogo = New System.Windows.Forms.PictureBox()
        Me.BrowseLogoButton = New Elegant.Ui.Button()
        Me.ReportLabel = New Elegant.Ui.Label()
        Me.LogoPathBox = New Elegant.Ui.TextBox()
        Me.DetailsGroupBox = New System.Windows.Forms.GroupBox()
        Me.SecondWallDetailsCheckBox = New Elegant.Ui.CheckBox()
        Me.FootingDetailsCheckBox = New Elegant.Ui.CheckBox()
        Me.ColumnDetailsCheckBox = New Elegant.Ui.CheckBox()
        Me.FloorDetailsCheckBox = New Elegant.Ui.CheckBox()
        Me.WallDetailsCheckBox = New Elegant.Ui.CheckBox()
        Me.SaveTemplateAsButton = New Elegant.Ui.Button()
        Me.NotesTextBox = New Elegant.Ui.TextBox()
        Me.NoteLabel = New Elegant.Ui.Label()
        Me.UnitLabel = New Elegant.Ui.Label()
        Me.InfoLabel = New Elegant.Ui.Label()
        Me.RangeLabel = New Elegant.Ui.Label()
        Me.ExportSplitButton = New Elegant.Ui.SplitButton()
        Me.AddMenu = New Elegant.Ui.PopupMenu()
        Me.MoveUpButton = New Elegant.Ui.Button()
        Me.MoveDownButton = New Elegant.Ui.Button()
        Me.DuplicateButton = New Elegant.Ui.Button()
        Me.ImportSplitButton = New Elegant.Ui.SplitButton()
        Me.ExportMenu = New Elegant.Ui.PopupMenu()
        Me.AddGraphButton = New Elegant.Ui.Button()
        Me.EditGraphButton = New Elegant.Ui.Button()
        Me.RemoveGraphButton = New Elegant.Ui.Button()
        Me.PreviewButton = New Elegant.Ui.Button()
        Me.ResetButton = New Elegant.Ui.Button()
        Me.PrintSplitButton = New Elegant.Ui.SplitButton()
        Me.PrintMenu = New Elegant.Ui.PopupMenu()
        Me.PrintButton = New Elegant.Ui.Button()
        Me.PrintPreviewButton = New Elegant.Ui.Button()
        Me.PrintSetupButton = New Elegant.Ui.Button()
        Me.LayoutSplitButton = New Elegant.Ui.SplitButton()
        Me.LayoutMenu = New Elegant.Ui.PopupMenu()
        Me.ZoomInButton = New Elegant.Ui.Button()
        Me.ZoomOutButton = New Elegant.Ui.Button()
        Me.FitButton = New Elegant.Ui.Button()
        Me.UnitDropDown = New Elegant.Ui.DropDown()
        Me.UnitMenu = New Elegant.Ui.PopupMenu()
        Me.ApplyButton = New Elegant.Ui.Button()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.BrepSplitButton = New Elegant.Ui.SplitButton()
        Me.BrepMenu = New Elegant.Ui.PopupMenu()
        Me.ScaleDropDown = New Elegant.Ui.DropDown()
        Me.ScaleMenu = New Elegant.Ui.PopupMenu()
        Me.FirstReportButton = New Elegant.Ui.Button()
        Me.SecondReportButton = New Elegant.Ui.Button()
        Me.ThirdReportButton = New Elegant.Ui.Button()
        Me.ReportDropDown = New Elegant.Ui.DropDown()
        Me.ReportPopupMenu = New Elegant.Ui.PopupMenu()
        Me.FourthReportButton = New Elegant.Ui.Button()
        Me.FifthReportButton = New Elegant.Ui.Button()
        Me.SixthReportButton = New Elegant.Ui.Button()
        Me.SecondDropDown = New Elegant.Ui.DropDown()
        Me.SecondPopupMenu = New Elegant.Ui.PopupMenu()
        Me.SeventhReportButton = New Elegant.Ui.Button()
        Me.TenthReportButton = New Elegant.Ui.Button()
        Me.EleventhReportButton = New Elegant.Ui.Button()
        Me.ReportSplitButton = New Elegant.Ui.SplitButton()
        Me.SplitButtonPopupMenu = New Elegant.Ui.PopupMenu()
        Me.ThirdDropDown = New Elegant.Ui.DropDown()
        Me.ThirdPopupMenu = New Elegant.Ui.PopupMenu()
        Me.EighthReportButton = New Elegant.Ui.Button()
        Me.NinthReportButton = New Elegant.Ui.Button()
        Me.TwelfthReportButton = New Elegant.Ui.Button()
        Me.FourthDropDown = New Elegant.Ui.DropDown()
        Me.FourthPopupMenu = New Elegant.Ui.PopupMenu()
        Me.ThirteenthReportButton = New Elegant.Ui.Button()
        Me.FourteenthReportButton = New Elegant.Ui.Button()
        Me.FifteenthReportButton = New Elegant.Ui.Button()
        Me.FifthDropDown = New Elegant.Ui.DropDown()
        Me.FifthPopupMenu = New Elegant.Ui.PopupMenu()
        Me.SixteenthReportButton = New Elegant.Ui.Button()
        Me.SeventeenthReportButton = New Elegant.Ui.Button()
        Me.EighteenthReportButton = New Elegant.Ui.Button()
        Me.SelectAllButton = New Elegant.Ui.Button()
        Me.SelectNotButton = New Elegant.Ui.Button()
        Me.EraseButton = New Elegant.Ui.Button()
        Me.SelectAllVisibleButton = New Elegant.Ui.Button()
        Me.SelectNotVisibleButton = New Elegant.Ui.Button()
        Me.NineteenthReportButton = New Elegant.Ui.Button()
        Me.ActionButton = New Elegant.Ui.Button()
        Me.TwentiethReportButton = New Elegant.Ui.Button()
        Me.DragButton = New Elegant.Ui.Button()
        Me.TemplateGroup.SuspendLayout()
        CType(Me.StepNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ContextMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GraphGroup.SuspendLayout()
        Me.StageGroup.SuspendLayout()
        Me.OptionsGroupBox.SuspendLayout()
        CType(Me.imgReportLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DetailsGroupBox.SuspendLayout()
        CType(Me.AddMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ExportMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PrintMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UnitMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BrepMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ScaleMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ReportPopupMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SecondPopupMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitButtonPopupMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ThirdPopupMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FourthPopupMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FifthPopupMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FrameSkinner
        '
        Me.FrameSkinner.AllowGlass = NumericConstants.GetInt(1) <> 0
        Me.FrameSkinner.Form = Me
        '
        'ModelTree
        '
        Me.ModelTree.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(315), NumericConstants.GetInt(320), NumericConstants.GetInt(873))
        Me.ModelTree.BorderStyle = CType(NumericConstants.GetInt(0), System.Windows.Forms.BorderStyle)
        Me.ModelTree.CheckBoxes = NumericConstants.GetInt(0) <> 0
        Me.ContextMenuProvider.SetContextPopupMenu(Me.ModelTree, Nothing)
        Me.ModelTree.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(SECN_SLOPE_SOILNAILS_ONE_DS), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.ModelTree.Location = New System.Drawing.Point(NumericConstants.GetInt(SECN_BUILDINGS), NumericConstants.GetInt(SECN_QUICK_SUMMARY))
        Me.ModelTree.Name = "TreeView2"
        Me.ModelTree.Size = New System.Drawing.Size(NumericConstants.GetInt(1084), NumericConstants.GetInt(427))
        Me.ModelTree.TabIndex = NumericConstants.GetInt(0)
        '
        'ReportTree
        '
        Me.ReportTree.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(315), NumericConstants.GetInt(320), NumericConstants.GetInt(873))
        Me.ReportTree.BorderStyle = CType(NumericConstants.GetInt(0), System.Windows.Forms.BorderStyle)
        Me.ContextMenuProvider.SetContextPopupMenu(Me.ReportTree, Nothing)
        Me.ReportTree.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(SECN_SLOPE_SOILNAILS_ONE_DS), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.ReportTree.Location = New System.Drawing.Point(NumericConstants.GetInt(876), NumericConstants.GetInt(SECN_QUICK_SUMMARY))
        Me.ReportTree.Name = "TreeView3"
        Me.ReportTree.Size = New System.Drawing.Size(NumericConstants.GetInt(1084), NumericConstants.GetInt(801))
        Me.ReportTree.TabIndex = NumericConstants.GetInt(3)
        '
        'SectionListBox
        '
        Me.SectionListBox.AllowDrop = NumericConstants.GetInt(0) <> 0
        Me.SectionListBox.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(315), NumericConstants.GetInt(320), NumericConstants.GetInt(873))
        Me.SectionListBox.BorderStyle = CType(NumericConstants.GetInt(0), System.Windows.Forms.BorderStyle)
        Me.ContextMenuProvider.SetContextPopupMenu(Me.SectionListBox, Me.ContextMenu)
        Me.SectionListBox.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(SECN_SLOPE_SOILNAILS_ONE_DS), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.SectionListBox.FormattingEnabled = NumericConstants.GetInt(0) <> 0
        Me.SectionListBox.Location = New System.Drawing.Point(NumericConstants.GetInt(4542), NumericConstants.GetInt(SECN_QUICK_SUMMARY))
        Me.SectionListBox.Name = "ListBox5"
        Me.SectionListBox.SelectionMode = CType(NumericConstants.GetInt(3), System.Windows.Forms.SelectionMode)
        Me.SectionListBox.Size = New System.Drawing.Size(NumericConstants.GetInt(1084), NumericConstants.GetInt(888))
        Me.SectionListBox.TabIndex = NumericConstants.GetInt(2)
        '
        'TemplateGroup
        '
        Me.ContextMenuProvider.SetContextPopupMenu(Me.TemplateGroup, Nothing)
        Me.TemplateGroup.Controls.Add(Me.CaptionLabel)
        Me.TemplateGroup.Controls.Add(Me.StepNumeric)
        Me.TemplateGroup.Controls.Add(Me.DetailsCheckedList)
        Me.TemplateGroup.Controls.Add(Me.StepCheckBox)
        Me.TemplateGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(SECN_SLOPE_SOILNAILS_ONE_DS), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.TemplateGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(5224), NumericConstants.GetInt(371))
        Me.TemplateGroup.Name = "GroupBox4"
        Me.TemplateGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(1084), NumericConstants.GetInt(381))
        Me.TemplateGroup.TabIndex = NumericConstants.GetInt(SECN_RAKERS)
        Me.TemplateGroup.TabStop = NumericConstants.GetInt(1) <> 0
        Me.TemplateGroup.Text = "Scope"
        Me.TemplateGroup.Visible = NumericConstants.GetInt(1) <> 0
        '
        'CaptionLabel
        '
        Me.CaptionLabel.Id = Nothing
        Me.CaptionLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(450), NumericConstants.GetInt(SECN_WATER_HEAD_SHADING))
        Me.CaptionLabel.Name = "Label33"
        Me.CaptionLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(SECN_FAILUREMODE_SKETCHES), NumericConstants.GetInt(SECN_WALL_PROPERTIES))
        Me.CaptionLabel.TabIndex = NumericConstants.GetInt(SECN_VEHICLES)
        Me.CaptionLabel.Text = "No. Of Calculated Steps:"
        '
        'StepNumeric
        '
        Me.StepNumeric.BackColor = System.Drawing.SystemColors.Window
        Me.StepNumeric.BannerTextStyle = CType(NumericConstants.GetInt(1), System.Drawing.FontStyle)
        Me.StepNumeric.EditorImage = Nothing
        Me.StepNumeric.Id = Nothing
        Me.StepNumeric.Location = New System.Drawing.Point(NumericConstants.GetInt(446), NumericConstants.GetInt(SECN_SUPPORT_PROPERTIES))
        Dim maximumBits As Integer() = New Integer(NumericConstants.GetInt(SECN_RAKERS) - 1) {}
        maximumBits(NumericConstants.GetInt(1)) = NumericConstants.GetInt(SECN_AREA_LOADS)
        Me.StepNumeric.Maximum = New Decimal(maximumBits)
        Dim minimumBits As Integer() = New Integer(NumericConstants.GetInt(SECN_RAKERS) - 1) {}
        minimumBits(NumericConstants.GetInt(1)) = NumericConstants.GetInt(0)
        Me.StepNumeric.Minimum = New Decimal(minimumBits)
        Me.StepNumeric.Name = "NumericUpDown9"
        Me.StepNumeric.Size = New System.Drawing.Size(NumericConstants.GetInt(SECN_STAGE_SKETCH_DEPTH_ANALYSIS), NumericConstants.GetInt(SECN_SLOPE_SOILNAILS_ONE_DS))
        Me.StepNumeric.TabIndex = NumericConstants.GetInt(SECN_BUILDINGS)
        Me.StepNumeric.TextEditorWidth = NumericConstants.GetInt(SECN_STATISTICAL_SOIL_DATA)
        Dim valueBits As Integer() = New Integer(NumericConstants.GetInt(SECN_RAKERS) - 1) {}
        valueBits(NumericConstants.GetInt(1)) = NumericConstants.GetInt(3)
        Me.StepNumeric.Value = New Decimal(valueBits)
        '
        'DetailsCheckedList
        '
        Me.DetailsCheckedList.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(315), NumericConstants.GetInt(320), NumericConstants.GetInt(873))
        Me.ContextMenuProvider.SetContextPopupMenu(Me.DetailsCheckedList, Nothing)
        Me.DetailsCheckedList.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(SECN_SLOPE_SOILNAILS_ONE_DS), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.DetailsCheckedList.Location = New System.Drawing.Point(NumericConstants.GetInt(SECN_BUILDINGS), NumericConstants.GetInt(SECN_REACTIONS))
        Me.DetailsCheckedList.Name = "CheckedListBox5"
        Me.DetailsCheckedList.Size = New System.Drawing.Size(NumericConstants.GetInt(419), NumericConstants.GetInt(322))
        Me.DetailsCheckedList.TabIndex = NumericConstants.GetInt(SECN_FOOTINGS)
        '
        'StepCheckBox
        '
        Me.StepCheckBox.Checked = NumericConstants.GetInt(0) <> 0
        Me.StepCheckBox.CheckState = CType(NumericConstants.GetInt(0), System.Windows.Forms.CheckState)
        Me.StepCheckBox.Id = Nothing
        Me.StepCheckBox.Location = New System.Drawing.Point(NumericConstants.GetInt(SECN_BUILDINGS), NumericConstants.GetInt(SECN_SEISMIC))
        Me.StepCheckBox.Name = "CheckBox13"
        Me.StepCheckBox.Size = New System.Drawing.Size(NumericConstants.GetInt(468), NumericConstants.GetInt(SECN_SUPPORT_PROPERTIES))
        Me.StepCheckBox.TabIndex = NumericConstants.GetInt(1)
        Me.StepCheckBox.Text = "Wall Axial force Limit"
        '
        'SaveTemplateButton
        '
        Me.SaveTemplateButton.Id = Nothing
        Me.SaveTemplateButton.Location = New System.Drawing.Point(NumericConstants.GetInt(1593), NumericConstants.GetInt(863))
        Me.SaveTemplateButton.Name = "Button23"
        Me.SaveTemplateButton.Size = New System.Drawing.Size(NumericConstants.GetInt(389), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.SaveTemplateButton.TabIndex = NumericConstants.GetInt(16)
        Me.SaveTemplateButton.Text = "Get Word Check Report"
        '
        'LoadTemplateButton
        '
        Me.LoadTemplateButton.Id = Nothing
        Me.LoadTemplateButton.Location = New System.Drawing.Point(NumericConstants.GetInt(876), NumericConstants.GetInt(863))
        Me.LoadTemplateButton.Name = "Button24"
        Me.LoadTemplateButton.Size = New System.Drawing.Size(NumericConstants.GetInt(350), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.LoadTemplateButton.TabIndex = NumericConstants.GetInt(SECN_FOOTINGS)
        Me.LoadTemplateButton.Text = "Get Word Check Report"
        '
        'ContextMenu
        '
        Dim contextMenuItems As System.Windows.Forms.Control() = New System.Windows.Forms.Control(NumericConstants.GetInt(3) - 1) {}
        contextMenuItems(NumericConstants.GetInt(1)) = Me.HostControl
        contextMenuItems(NumericConstants.GetInt(0)) = Me.DeleteTemplateButton
        Me.ContextMenu.Items.AddRange(contextMenuItems)
        Me.ContextMenu.PlacementMode = CType(NumericConstants.GetInt(2), Elegant.Ui.PopupPlacementMode)
        Me.ContextMenu.PlacementOffset = New System.Drawing.Size(NumericConstants.GetInt(SECN_CLOUGH_DX), NumericConstants.GetInt(468))
        Me.ContextMenu.Size = New System.Drawing.Size(NumericConstants.GetInt(SECN_TOTAL_VERTICAL_STRESS), NumericConstants.GetInt(SECN_TOTAL_VERTICAL_STRESS))
        '
        'HostControl
        '
        Me.ContextMenuProvider.SetContextPopupMenu(Me.HostControl, Nothing)
        Me.HostControl.Location = New System.Drawing.Point(NumericConstants.GetInt(16), NumericConstants.GetInt(16))
        Me.HostControl.Name = "Control2"
        Me.HostControl.Size = New System.Drawing.Size(NumericConstants.GetInt(895), NumericConstants.GetInt(1))
        Me.HostControl.TabIndex = NumericConstants.GetInt(3)
        Me.HostControl.Text = "â"
        '
        'DeleteTemplateButton
        '
        Me.DeleteTemplateButton.Id = Nothing
        Me.DeleteTemplateButton.Location = New System.Drawing.Point(NumericConstants.GetInt(3), NumericConstants.GetInt(SECN_VEHICLES))
        Me.DeleteTemplateButton.Name = "Button25"
        Me.DeleteTemplateButton.Size = New System.Drawing.Size(NumericConstants.GetInt(895), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.DeleteTemplateButton.TabIndex = NumericConstants.GetInt(SECN_RAKERS)
        Me.DeleteTemplateButton.Text = "â"
        '
        'GraphGroup
        '
        Me.ContextMenuProvider.SetContextPopupMenu(Me.GraphGroup, Nothing)
        Me.GraphGroup.Controls.Add(Me.StageGraphList)
        Me.GraphGroup.Controls.Add(Me.PrintCheckBox)
        Me.GraphGroup.Controls.Add(Me.GraphLine2TextBox)
        Me.GraphGroup.Controls.Add(Me.GraphLine1TextBox)
        Me.GraphGroup.Controls.Add(Me.StageCurvesCheckedList)
        Me.GraphGroup.Controls.Add(Me.DeleteGraphButton)
        Me.GraphGroup.Controls.Add(Me.NewGraphButton)
        Me.GraphGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(SECN_SLOPE_SOILNAILS_ONE_DS), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.GraphGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(382), NumericConstants.GetInt(396))
        Me.GraphGroup.Name = "GroupBox5"
        Me.GraphGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(1084), NumericConstants.GetInt(381))
        Me.GraphGroup.TabIndex = NumericConstants.GetInt(SECN_STAGE_SKETCH)
        Me.GraphGroup.TabStop = NumericConstants.GetInt(1) <> 0
        Me.GraphGroup.Text = "Face Analysis"
        Me.GraphGroup.Visible = NumericConstants.GetInt(1) <> 0
        '
        'StageGraphList
        '
        Me.StageGraphList.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(315), NumericConstants.GetInt(320), NumericConstants.GetInt(873))
        Me.ContextMenuProvider.SetContextPopupMenu(Me.StageGraphList, Nothing)
        Me.StageGraphList.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(SECN_SLOPE_SOILNAILS_ONE_DS), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.StageGraphList.FormattingEnabled = NumericConstants.GetInt(0) <> 0
        Me.StageGraphList.Location = New System.Drawing.Point(NumericConstants.GetInt(SECN_BUILDINGS), NumericConstants.GetInt(SECN_STAGE_SKETCH))
        Me.StageGraphList.Name = "CheckedListBox8"
        Me.StageGraphList.Size = New System.Drawing.Size(NumericConstants.GetInt(897), NumericConstants.GetInt(322))
        Me.StageGraphList.TabIndex = NumericConstants.GetInt(SECN_QUICK_SUMMARY)
        '
        'PrintCheckBox
        '
        Me.PrintCheckBox.Enabled = NumericConstants.GetInt(1) <> 0
        Me.PrintCheckBox.Id = Nothing
        Me.PrintCheckBox.Location = New System.Drawing.Point(NumericConstants.GetInt(786), NumericConstants.GetInt(SEC2_SUPPORTS))
        Me.PrintCheckBox.Name = "CheckBox15"
        Me.PrintCheckBox.Size = New System.Drawing.Size(NumericConstants.GetInt(897), NumericConstants.GetInt(SECN_SUPPORT_PROPERTIES))
        Me.PrintCheckBox.TabIndex = NumericConstants.GetInt(SECN_SUPPORT_PROPERTIES)
        Me.PrintCheckBox.Text = "Wale Force Envelopes as Load Cases"
        Me.PrintCheckBox.Visible = NumericConstants.GetInt(1) <> 0
        '
        'GraphLine2TextBox
        '
        Me.GraphLine2TextBox.BackColor = System.Drawing.SystemColors.Window
        Me.GraphLine2TextBox.Enabled = NumericConstants.GetInt(1) <> 0
        Me.GraphLine2TextBox.Id = Nothing
        Me.GraphLine2TextBox.Location = New System.Drawing.Point(NumericConstants.GetInt(SECN_STRESS_CHECKS), NumericConstants.GetInt(SECN_STAGE_SKETCH_DEPTH_ANALYSIS))
        Me.GraphLine2TextBox.Name = "TextBox11"
        Me.GraphLine2TextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(893), NumericConstants.GetInt(SECN_SLOPE_SOILNAILS_ONE_DS))
        Me.GraphLine2TextBox.TabIndex = NumericConstants.GetInt(SECN_STAGE_ASSUMPTIONS)
        Me.GraphLine2TextBox.TextEditorWidth = NumericConstants.GetInt(468)
        '
        'GraphLine1TextBox
        '
        Me.GraphLine1TextBox.BackColor = System.Drawing.SystemColors.Window
        Me.GraphLine1TextBox.Enabled = NumericConstants.GetInt(1) <> 0
        Me.GraphLine1TextBox.Id = Nothing
        Me.GraphLine1TextBox.Location = New System.Drawing.Point(NumericConstants.GetInt(SECN_STRESS_CHECKS), NumericConstants.GetInt(SECN_STAGE_SKETCH))
        Me.GraphLine1TextBox.Name = "TextBox12"
        Me.GraphLine1TextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(893), NumericConstants.GetInt(SECN_SLOPE_SOILNAILS_ONE_DS))
        Me.GraphLine1TextBox.TabIndex = NumericConstants.GetInt(SECN_STAGE_SKETCH)
        Me.GraphLine1TextBox.TextEditorWidth = NumericConstants.GetInt(468)
        '
        'StageCurvesCheckedList
        '
        Me.StageCurvesCheckedList.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(315), NumericConstants.GetInt(320), NumericConstants.GetInt(873))
        Me.ContextMenuProvider.SetContextPopupMenu(Me.StageCurvesCheckedList, Nothing)
        Me.StageCurvesCheckedList.Enabled = NumericConstants.GetInt(1) <> 0
        Me.StageCurvesCheckedList.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(SECN_SLOPE_SOILNAILS_ONE_DS), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.StageCurvesCheckedList.Location = New System.Drawing.Point(NumericConstants.GetInt(SECN_STRESS_CHECKS), NumericConstants.GetInt(390))
        Me.StageCurvesCheckedList.Name = "CheckedListBox7"
        Me.StageCurvesCheckedList.ScrollAlwaysVisible = NumericConstants.GetInt(0) <> 0
        Me.StageCurvesCheckedList.Size = New System.Drawing.Size(NumericConstants.GetInt(893), NumericConstants.GetInt(586))
        Me.StageCurvesCheckedList.TabIndex = NumericConstants.GetInt(SECN_WALL_PROPERTIES)
        '
        'DeleteGraphButton
        '
        Me.DeleteGraphButton.Id = Nothing
        Me.DeleteGraphButton.Location = New System.Drawing.Point(NumericConstants.GetInt(342), NumericConstants.GetInt(447))
        Me.DeleteGraphButton.Name = "Button19"
        Me.DeleteGraphButton.Size = New System.Drawing.Size(NumericConstants.GetInt(304), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.DeleteGraphButton.TabIndex = NumericConstants.GetInt(SECN_PROJECT_INFORMATION)
        Me.DeleteGraphButton.Text = "â"
        '
        'NewGraphButton
        '
        Me.NewGraphButton.Id = Nothing
        Me.NewGraphButton.Location = New System.Drawing.Point(NumericConstants.GetInt(SECN_BUILDINGS), NumericConstants.GetInt(447))
        Me.NewGraphButton.Name = "Button20"
        Me.NewGraphButton.Size = New System.Drawing.Size(NumericConstants.GetInt(304), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.NewGraphButton.TabIndex = NumericConstants.GetInt(SECN_STATISTICAL_SOIL_DATA)
        Me.NewGraphButton.Text = "â"
        '
        'StageGroup
        '
        Me.ContextMenuProvider.SetContextPopupMenu(Me.StageGroup, Nothing)
        Me.StageGroup.Controls.Add(Me.StepLabel)
        Me.StageGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(SECN_SLOPE_SOILNAILS_ONE_DS), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.StageGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(SECN_BUILDINGS), NumericConstants.GetInt(421))
        Me.StageGroup.Name = "GroupBox6"
        Me.StageGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(1084), NumericConstants.GetInt(302))
        Me.StageGroup.TabIndex = NumericConstants.GetInt(SECN_TIEBACKS)
        Me.StageGroup.TabStop = NumericConstants.GetInt(1) <> 0
        Me.StageGroup.Text = "Water Head Calculations"
        '
        'StepLabel
        '
        Me.ContextMenuProvider.SetContextPopupMenu(Me.StepLabel, Nothing)
        Me.StepLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(SECN_FOOTINGS), NumericConstants.GetInt(SECN_SUPPORT_PROPERTIES))
        Me.StepLabel.Name = "Label3"
        Me.StepLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(384), NumericConstants.GetInt(1520))
        Me.StepLabel.TabIndex = NumericConstants.GetInt(1)
        Me.StepLabel.Text = "Label3"
        '
        'OptionsGroupBox
        '
        Me.ContextMenuProvider.SetContextPopupMenu(Me.OptionsGroupBox, Nothing)
        Me.OptionsGroupBox.Controls.Add(Me.SecondReportLabel)
        Me.OptionsGroupBox.Controls.Add(Me.imgReportLogo)
        Me.OptionsGroupBox.Controls.Add(Me.BrowseLogoButton)
        Me.OptionsGroupBox.Controls.Add(Me.ReportLabel)
        Me.OptionsGroupBox.Controls.Add(Me.LogoPathBox)
        Me.OptionsGroupBox.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(SECN_SLOPE_SOILNAILS_ONE_DS), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.OptionsGroupBox.Location = New System.Drawing.Point(NumericConstants.GetInt(1084), NumericConstants.GetInt(SECN_WATER_HEAD_SHADING))
        Me.OptionsGroupBox.Name = "GroupBox10"
        Me.OptionsGroupBox.Size = New System.Drawing.Size(NumericConstants.GetInt(1084), NumericConstants.GetInt(381))
        Me.OptionsGroupBox.TabIndex = NumericConstants.GetInt(SECN_WALE_SECTIONS)
        Me.OptionsGroupBox.TabStop = NumericConstants.GetInt(1) <> 0
        Me.OptionsGroupBox.Text = "Designed By"
        Me.OptionsGroupBox.Visible = NumericConstants.GetInt(1) <> 0
        '
        'SecondReportLabel
        '
        Me.SecondReportLabel.Id = Nothing
        Me.SecondReportLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(SECN_BUILDINGS), NumericConstants.GetInt(331))
        Me.SecondReportLabel.Name = "Label16"
        Me.SecondReportLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(SECN_REACTIONS), NumericConstants.GetInt(SECN_WALL_PROPERTIES))
        Me.SecondReportLabel.TabIndex = NumericConstants.GetInt(SECN_RAKERS)
        Me.SecondReportLabel.Text = "Company Logo"
        '
        'imgReportLogo
        '
        Me.imgReportLogo.BorderStyle = CType(NumericConstants.GetInt(0), System.Windows.Forms.BorderStyle)
        Me.ContextMenuProvider.SetContextPopupMenu(Me.imgReportLogo, Nothing)
        Me.imgReportLogo.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.imgReportLogo.InitialImage = Nothing
        Me.imgReportLogo.Location = New System.Drawing.Point(NumericConstants.GetInt(SECN_BUILDINGS), NumericConstants.GetInt(389))
        Me.imgReportLogo.Name = "PictureBox1"
        Me.imgReportLogo.Size = New System.Drawing.Size(NumericConstants.GetInt(320), NumericConstants.GetInt(1088))
        Me.imgReportLogo.SizeMode = CType(NumericConstants.GetInt(SECN_RAKERS), System.Windows.Forms.PictureBoxSizeMode)
        Me.imgReportLogo.TabIndex = NumericConstants.GetInt(2)
        Me.imgReportLogo.TabStop = NumericConstants.GetInt(1) <> 0
        '
        'BrowseLogoButton
        '
        Me.BrowseLogoButton.Id = Nothing
        Me.BrowseLogoButton.Location = New System.Drawing.Point(NumericConstants.GetInt(SECN_STAGE_GRAPHS), NumericConstants.GetInt(296))
        Me.BrowseLogoButton.Name = "Button18"
        Me.BrowseLogoButton.Size = New System.Drawing.Size(NumericConstants.GetInt(379), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.BrowseLogoButton.TabIndex = NumericConstants.GetInt(3)
        Me.BrowseLogoButton.Text = "â"
        '
        'ReportLabel
        '
        Me.ReportLabel.Id = Nothing
        Me.ReportLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(SECN_BUILDINGS), NumericConstants.GetInt(SECN_WATER_HEAD_SHADING))
        Me.ReportLabel.Name = "Label15"
        Me.ReportLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(344), NumericConstants.GetInt(SECN_WALL_PROPERTIES))
        Me.ReportLabel.TabIndex = NumericConstants.GetInt(0)
        Me.ReportLabel.Text = "Project Number"
        '
        'LogoPathBox
        '
        Me.LogoPathBox.BackColor = System.Drawing.SystemColors.Control
        Me.LogoPathBox.Id = Nothing
        Me.LogoPathBox.Location = New System.Drawing.Point(NumericConstants.GetInt(SECN_BUILDINGS), NumericConstants.GetInt(SECN_STAGE_SKETCH_DEPTH_ANALYSIS))
        Me.LogoPathBox.Name = "TextBox13"
        Me.LogoPathBox.ReadOnly = NumericConstants.GetInt(0) <> 0
        Me.LogoPathBox.Size = New System.Drawing.Size(NumericConstants.GetInt(320), NumericConstants.GetInt(SECN_SLOPE_SOILNAILS_ONE_DS))
        Me.LogoPathBox.TabIndex = NumericConstants.GetInt(1)
        Me.LogoPathBox.TextEditorWidth = NumericConstants.GetInt(330)
        '
        'DetailsGroupBox
        '
        Me.ContextMenuProvider.SetContextPopupMenu(Me.DetailsGroupBox, Nothing)
        Me.DetailsGroupBox.Controls.Add(Me.SecondWallDetailsCheckBox)
        Me.DetailsGroupBox.Controls.Add(Me.FootingDetailsCheckBox)
        Me.DetailsGroupBox.Controls.Add(Me.ColumnDetailsCheckBox)
        Me.DetailsGroupBox.Controls.Add(Me.FloorDetailsCheckBox)
        Me.DetailsGroupBox.Controls.Add(Me.WallDetailsCheckBox)
        Me.DetailsGroupBox.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(SECN_SLOPE_SOILNAILS_ONE_DS), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.DetailsGroupBox.Location = New System.Drawing.Point(NumericConstants.GetInt(5233), NumericConstants.GetInt(259))
        Me.DetailsGroupBox.Name = "GroupBox3"
        Me.DetailsGroupBox.Size = New System.Drawing.Size(NumericConstants.GetInt(1084), NumericConstants.GetInt(381))
        Me.DetailsGroupBox.TabIndex = NumericConstants.GetInt(SECN_WALEBEAM_RESULTS)
        Me.DetailsGroupBox.TabStop = NumericConstants.GetInt(1) <> 0
        Me.DetailsGroupBox.Text = "Stability"
        Me.DetailsGroupBox.Visible = NumericConstants.GetInt(1) <> 0
        '
        'SecondWallDetailsCheckBox
        '
        Me.SecondWallDetailsCheckBox.Id = Nothing
        Me.SecondWallDetailsCheckBox.Location = New System.Drawing.Point(NumericConstants.GetInt(SECN_BUILDINGS), NumericConstants.GetInt(SECN_TOTAL_VERTICAL_STRESS))
        Me.SecondWallDetailsCheckBox.Name = "CheckBox22"
        Me.SecondWallDetailsCheckBox.Size = New System.Drawing.Size(NumericConstants.GetInt(469), NumericConstants.GetInt(SECN_STAGE_ASSUMPTIONS))
        Me.SecondWallDetailsCheckBox.TabIndex = NumericConstants.GetInt(SECN_RAKERS)
        Me.SecondWallDetailsCheckBox.Text = "Global Piles Stability"
        '
        'FootingDetailsCheckBox
        '
        Me.FootingDetailsCheckBox.Id = Nothing
        Me.FootingDetailsCheckBox.Location = New System.Drawing.Point(NumericConstants.GetInt(SECN_BUILDINGS), NumericConstants.GetInt(364))
        Me.FootingDetailsCheckBox.Name = "CheckBox21"
        Me.FootingDetailsCheckBox.Size = New System.Drawing.Size(NumericConstants.GetInt(469), NumericConstants.GetInt(SECN_STAGE_ASSUMPTIONS))
        Me.FootingDetailsCheckBox.TabIndex = NumericConstants.GetInt(2)
        Me.FootingDetailsCheckBox.Text = "Global Waling Stability"
        '
        'ColumnDetailsCheckBox
        '
        Me.ColumnDetailsCheckBox.Id = Nothing
        Me.ColumnDetailsCheckBox.Location = New System.Drawing.Point(NumericConstants.GetInt(SECN_BUILDINGS), NumericConstants.GetInt(290))
        Me.ColumnDetailsCheckBox.Name = "CheckBox20"
        Me.ColumnDetailsCheckBox.Size = New System.Drawing.Size(NumericConstants.GetInt(469), NumericConstants.GetInt(SECN_STAGE_ASSUMPTIONS))
        Me.ColumnDetailsCheckBox.TabIndex = NumericConstants.GetInt(3)
        Me.ColumnDetailsCheckBox.Text = "Global Soil Nail Stability"
        '
        'FloorDetailsCheckBox
        '
        Me.FloorDetailsCheckBox.Id = Nothing
        Me.FloorDetailsCheckBox.Location = New System.Drawing.Point(NumericConstants.GetInt(SECN_BUILDINGS), NumericConstants.GetInt(SECN_REACTIONS))
        Me.FloorDetailsCheckBox.Name = "CheckBox19"
        Me.FloorDetailsCheckBox.Size = New System.Drawing.Size(NumericConstants.GetInt(469), NumericConstants.GetInt(SECN_STAGE_ASSUMPTIONS))
        Me.FloorDetailsCheckBox.TabIndex = NumericConstants.GetInt(0)
        Me.FloorDetailsCheckBox.Text = "Global Tie-Back Stability"
        '
        'WallDetailsCheckBox
        '
        Me.WallDetailsCheckBox.Checked = NumericConstants.GetInt(0) <> 0
        Me.WallDetailsCheckBox.CheckState = CType(NumericConstants.GetInt(0), System.Windows.Forms.CheckState)
        Me.WallDetailsCheckBox.Id = Nothing
        Me.WallDetailsCheckBox.Location = New System.Drawing.Point(NumericConstants.GetInt(SECN_BUILDINGS), NumericConstants.GetInt(SECN_WATER_HEAD_SHADING))
        Me.WallDetailsCheckBox.Name = "CheckBox18"
        Me.WallDetailsCheckBox.Size = New System.Drawing.Size(NumericConstants.GetInt(469), NumericConstants.GetInt(SECN_STAGE_ASSUMPTIONS))
        Me.WallDetailsCheckBox.TabIndex = NumericConstants.GetInt(1)
        Me.WallDetailsCheckBox.Text = "Water Table"
        '
        'SaveTemplateAsButton
        '
        Me.SaveTemplateAsButton.Id = Nothing
        Me.SaveTemplateAsButton.Location = New System.Drawing.Point(NumericConstants.GetInt(879), NumericConstants.GetInt(863))
        Me.SaveTemplateAsButton.Name = "Button17"
        Me.SaveTemplateAsButton.Size = New System.Drawing.Size(NumericConstants.GetInt(350), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.SaveTemplateAsButton.TabIndex = NumericConstants.GetInt(SECN_AREA_LOADS)
        Me.SaveTemplateAsButton.Text = "Get Word Check Report"
        '
        'NotesTextBox
        '
        Me.NotesTextBox.BackColor = System.Drawing.SystemColors.Control
        Me.NotesTextBox.Id = Nothing
        Me.NotesTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt(876), NumericConstants.GetInt(1067))
        Me.NotesTextBox.Name = "TextBox10"
        Me.NotesTextBox.ReadOnly = NumericConstants.GetInt(0) <> 0
        Me.NotesTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(1084), NumericConstants.GetInt(SECN_SLOPE_SOILNAILS_ONE_DS))
        Me.NotesTextBox.TabIndex = NumericConstants.GetInt(SECN_STAGE_ASSUMPTIONS)
        Me.NotesTextBox.TextEditorWidth = NumericConstants.GetInt(899)
        '
        'NoteLabel
        '
        Me.NoteLabel.Font = New System.Drawing.Font("Cambria", NumericConstants.GetFloat(10), CType(NumericConstants.GetInt(0), System.Drawing.FontStyle), CType(NumericConstants.GetInt(2), System.Drawing.GraphicsUnit), CType(NumericConstants.GetInt(1), Byte))
        Me.NoteLabel.Id = Nothing
        Me.NoteLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(SECN_BUILDINGS), NumericConstants.GetInt(2))
        Me.NoteLabel.Name = "Label1"
        Me.NoteLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(399), NumericConstants.GetInt(SECN_WALL_PROPERTIES))
        Me.NoteLabel.TabIndex = NumericConstants.GetInt(SECN_QUICK_SUMMARY)
        Me.NoteLabel.Text = "Report Template"
        '
        'UnitLabel
        '
        Me.UnitLabel.Font = New System.Drawing.Font("Cambria", NumericConstants.GetFloat(10), CType(NumericConstants.GetInt(0), System.Drawing.FontStyle), CType(NumericConstants.GetInt(2), System.Drawing.GraphicsUnit), CType(NumericConstants.GetInt(1), Byte))
        Me.UnitLabel.Id = Nothing
        Me.UnitLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(876), NumericConstants.GetInt(2))
        Me.UnitLabel.Name = "Label2"
        Me.UnitLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(447), NumericConstants.GetInt(SECN_WALL_PROPERTIES))
        Me.UnitLabel.TabIndex = NumericConstants.GetInt(SECN_SEISMIC)
        Me.UnitLabel.Text = "Check Results"
        '
        'InfoLabel
        '
        Me.InfoLabel.Font = New System.Drawing.Font("Cambria", NumericConstants.GetFloat(10), CType(NumericConstants.GetInt(0), System.Drawing.FontStyle), CType(NumericConstants.GetInt(2), System.Drawing.GraphicsUnit), CType(NumericConstants.GetInt(1), Byte))
        Me.InfoLabel.Id = Nothing
        Me.InfoLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(4542), NumericConstants.GetInt(2))
        Me.InfoLabel.Name = "Label4"
        Me.InfoLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(447), NumericConstants.GetInt(SECN_WALL_PROPERTIES))
        Me.InfoLabel.TabIndex = NumericConstants.GetInt(SECN_WATER_HEAD_SHADING)
        Me.InfoLabel.Text = "Advanced"
        '
        'RangeLabel
        '
        Me.RangeLabel.Id = StringResources.Decode("", 61820)
        Me.RangeLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(876), NumericConstants.GetInt(2630))
        Me.RangeLabel.Name = StringResources.Decode("", 59946)
        Me.RangeLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(447), NumericConstants.GetInt(SECN_WALL_PROPERTIES))
        Me.RangeLabel.TabIndex = NumericConstants.GetInt(SECN_SLOPE_SOILNAILS_ONE_DS)
        Me.RangeLabel.Text = StringResources.Decode("", 61400)
        '
        'ExportSplitButton
        '
        Me.ExportSplitButton.Id = Nothing
        Me.ExportSplitButton.Location = New System.Drawing.Point(NumericConstants.GetInt(291), NumericConstants.GetInt(461))
        Me.ExportSplitButton.Name = "SplititButton10"
        Me.ExportSplitButton.Popup = Me.AddMenu
        Me.ExportSplitButton.Size = New System.Drawing.Size(NumericConstants.GetInt(SECN_TOTAL_VERTICAL_STRESS), NumericConstants.GetInt(SECN_WATER_HEAD_SHADING))
        Me.ExportSplitButton.TabIndex = NumericConstants.GetInt(0)
        Me.ExportSplitButton.Text = "Soil Nail Results"
        Me.ExportSplitButton.Visible = NumericConstants.GetInt(1) <> 0
        '
        'AddMenu
        '
        Dim addMenuItems As System.Windows.Forms.Control() = New System.Windows.Forms.Control(NumericConstants.GetInt(2) - 1) {}
        addMenuItems(NumericConstants.GetInt(1)) = Me.MoveUpButton
        addMenuItems(NumericConstants.GetInt(0)) = Me.MoveDownButton
        addMenuItems(NumericConstants.GetInt(3)) = Me.DuplicateButton
        Me.AddMenu.Items.AddRange(addMenuItems)
        Me.AddMenu.PlacementMode = CType(NumericConstants.GetInt(2), Elegant.Ui.PopupPlacementMode)
        Me.AddMenu.Size = New System.Drawing.Size(NumericConstants.GetInt(SECN_TOTAL_VERTICAL_STRESS), NumericConstants.GetInt(SECN_TOTAL_VERTICAL_STRESS))
        '
        'MoveUpButton
        '
        Me.MoveUpButton.Id = Nothing
        Me.MoveUpButton.Location = New System.Drawing.Point(NumericConstants.GetInt(3), NumericConstants.GetInt(3))
        Me.MoveUpButton.Name = "Button44"
        Me.MoveUpButton.Size = New System.Drawing.Size(NumericConstants.GetInt(373), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.MoveUpButton.TabIndex = NumericConstants.GetInt(2)
        Me.MoveUpButton.Text = "Global Stability"
        '
        'MoveDownButton
        '
        Me.MoveDownButton.Id = Nothing
        Me.MoveDownButton.Location = New System.Drawing.Point(NumericConstants.GetInt(3), NumericConstants.GetInt(SECN_HELICAL))
        Me.MoveDownButton.Name = "Button45"
        Me.MoveDownButton.Size = New System.Drawing.Size(NumericConstants.GetInt(373), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.MoveDownButton.TabIndex = NumericConstants.GetInt(SECN_RAKERS)
        Me.MoveDownButton.Text = "â"
        '
        'DuplicateButton
        '
        Me.DuplicateButton.Id = Nothing
        Me.DuplicateButton.Location = New System.Drawing.Point(NumericConstants.GetInt(3), NumericConstants.GetInt(174))
        Me.DuplicateButton.Name = "Button46"
        Me.DuplicateButton.Size = New System.Drawing.Size(NumericConstants.GetInt(373), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.DuplicateButton.TabIndex = NumericConstants.GetInt(16)
        Me.DuplicateButton.Text = "â"
        '
        'ImportSplitButton
        '
        Me.ImportSplitButton.Id = Nothing
        Me.ImportSplitButton.Location = New System.Drawing.Point(NumericConstants.GetInt(299), NumericConstants.GetInt(461))
        Me.ImportSplitButton.Name = "SplititButton9"
        Me.ImportSplitButton.Popup = Me.ExportMenu
        Me.ImportSplitButton.Size = New System.Drawing.Size(NumericConstants.GetInt(SECN_TOTAL_VERTICAL_STRESS), NumericConstants.GetInt(SECN_WATER_HEAD_SHADING))
        Me.ImportSplitButton.TabIndex = NumericConstants.GetInt(0)
        Me.ImportSplitButton.Text = "Global Waling Stability"
        Me.ImportSplitButton.Visible = NumericConstants.GetInt(1) <> 0
        '
        'ExportMenu
        '
        Dim exportMenuItems As System.Windows.Forms.Control() = New System.Windows.Forms.Control(NumericConstants.GetInt(2) - 1) {}
        exportMenuItems(NumericConstants.GetInt(1)) = Me.AddGraphButton
        exportMenuItems(NumericConstants.GetInt(0)) = Me.EditGraphButton
        exportMenuItems(NumericConstants.GetInt(3)) = Me.RemoveGraphButton
        Me.ExportMenu.Items.AddRange(exportMenuItems)
        Me.ExportMenu.PlacementMode = CType(NumericConstants.GetInt(2), Elegant.Ui.PopupPlacementMode)
        Me.ExportMenu.Size = New System.Drawing.Size(NumericConstants.GetInt(SECN_TOTAL_VERTICAL_STRESS), NumericConstants.GetInt(SECN_TOTAL_VERTICAL_STRESS))
        '
        'AddGraphButton
        '
        Me.AddGraphButton.Id = Nothing
        Me.AddGraphButton.Location = New System.Drawing.Point(NumericConstants.GetInt(3), NumericConstants.GetInt(3))
        Me.AddGraphButton.Name = "Button41"
        Me.AddGraphButton.Size = New System.Drawing.Size(NumericConstants.GetInt(441), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.AddGraphButton.TabIndex = NumericConstants.GetInt(2)
        Me.AddGraphButton.Text = "Global Stability"
        '
        'EditGraphButton
        '
        Me.EditGraphButton.Id = Nothing
        Me.EditGraphButton.Location = New System.Drawing.Point(NumericConstants.GetInt(3), NumericConstants.GetInt(SECN_HELICAL))
        Me.EditGraphButton.Name = "Button42"
        Me.EditGraphButton.Size = New System.Drawing.Size(NumericConstants.GetInt(441), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.EditGraphButton.TabIndex = NumericConstants.GetInt(SECN_RAKERS)
        Me.EditGraphButton.Text = "â"
        '
        'RemoveGraphButton
        '
        Me.RemoveGraphButton.Id = Nothing
        Me.RemoveGraphButton.Location = New System.Drawing.Point(NumericConstants.GetInt(3), NumericConstants.GetInt(174))
        Me.RemoveGraphButton.Name = "Button40"
        Me.RemoveGraphButton.Size = New System.Drawing.Size(NumericConstants.GetInt(441), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.RemoveGraphButton.TabIndex = NumericConstants.GetInt(16)
        Me.RemoveGraphButton.Text = "â"
        '
        'PreviewButton
        '
        Me.PreviewButton.Id = Nothing
        Me.PreviewButton.Location = New System.Drawing.Point(NumericConstants.GetInt(3), NumericConstants.GetInt(174))
        Me.PreviewButton.Name = "Button36"
        Me.PreviewButton.Size = New System.Drawing.Size(NumericConstants.GetInt(441), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.PreviewButton.TabIndex = NumericConstants.GetInt(SECN_FOOTINGS)
        Me.PreviewButton.Text = "Ultimate Pull-out"
        '
        'ResetButton
        '
        Me.ResetButton.Id = Nothing
        Me.ResetButton.Location = New System.Drawing.Point(NumericConstants.GetInt(3), NumericConstants.GetInt(174))
        Me.ResetButton.Name = "Button37"
        Me.ResetButton.Size = New System.Drawing.Size(NumericConstants.GetInt(441), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.ResetButton.TabIndex = NumericConstants.GetInt(16)
        Me.ResetButton.Text = "ACI Load Resistance"
        '
        'PrintSplitButton
        '
        Me.PrintSplitButton.Id = Nothing
        Me.PrintSplitButton.Location = New System.Drawing.Point(NumericConstants.GetInt(291), NumericConstants.GetInt(371))
        Me.PrintSplitButton.Name = "SplititButton8"
        Me.PrintSplitButton.Popup = Me.PrintMenu
        Me.PrintSplitButton.Size = New System.Drawing.Size(NumericConstants.GetInt(882), NumericConstants.GetInt(SECN_WATER_HEAD_SHADING))
        Me.PrintSplitButton.TabIndex = NumericConstants.GetInt(0)
        Me.PrintSplitButton.Text = "Global Waling Stability"
        Me.PrintSplitButton.Visible = NumericConstants.GetInt(1) <> 0
        '
        'PrintMenu
        '
        Dim printMenuItems As System.Windows.Forms.Control() = New System.Windows.Forms.Control(NumericConstants.GetInt(2) - 1) {}
        printMenuItems(NumericConstants.GetInt(1)) = Me.PrintButton
        printMenuItems(NumericConstants.GetInt(0)) = Me.PrintPreviewButton
        printMenuItems(NumericConstants.GetInt(3)) = Me.PrintSetupButton
        Me.PrintMenu.Items.AddRange(printMenuItems)
        Me.PrintMenu.PlacementMode = CType(NumericConstants.GetInt(2), Elegant.Ui.PopupPlacementMode)
        Me.PrintMenu.Size = New System.Drawing.Size(NumericConstants.GetInt(SECN_TOTAL_VERTICAL_STRESS), NumericConstants.GetInt(SECN_TOTAL_VERTICAL_STRESS))
        '
        'PrintButton
        '
        Me.PrintButton.Id = Nothing
        Me.PrintButton.Location = New System.Drawing.Point(NumericConstants.GetInt(3), NumericConstants.GetInt(3))
        Me.PrintButton.Name = "Button38"
        Me.PrintButton.Size = New System.Drawing.Size(NumericConstants.GetInt(441), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.PrintButton.TabIndex = NumericConstants.GetInt(2)
        Me.PrintButton.Text = "Global Stability"
        '
        'PrintPreviewButton
        '
        Me.PrintPreviewButton.Id = Nothing
        Me.PrintPreviewButton.Location = New System.Drawing.Point(NumericConstants.GetInt(3), NumericConstants.GetInt(SECN_HELICAL))
        Me.PrintPreviewButton.Name = "Button39"
        Me.PrintPreviewButton.Size = New System.Drawing.Size(NumericConstants.GetInt(441), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.PrintPreviewButton.TabIndex = NumericConstants.GetInt(SECN_RAKERS)
        Me.PrintPreviewButton.Text = "â"
        '
        'PrintSetupButton
        '
        Me.PrintSetupButton.Id = Nothing
        Me.PrintSetupButton.Location = New System.Drawing.Point(NumericConstants.GetInt(3), NumericConstants.GetInt(174))
        Me.PrintSetupButton.Name = "Button34"
        Me.PrintSetupButton.Size = New System.Drawing.Size(NumericConstants.GetInt(441), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.PrintSetupButton.TabIndex = NumericConstants.GetInt(16)
        Me.PrintSetupButton.Text = "â"
        '
        'LayoutSplitButton
        '
        Me.LayoutSplitButton.Id = Nothing
        Me.LayoutSplitButton.Location = New System.Drawing.Point(NumericConstants.GetInt(169), NumericConstants.GetInt(371))
        Me.LayoutSplitButton.Name = "SplititButton1"
        Me.LayoutSplitButton.Popup = Me.LayoutMenu
        Me.LayoutSplitButton.Size = New System.Drawing.Size(NumericConstants.GetInt(882), NumericConstants.GetInt(SECN_WATER_HEAD_SHADING))
        Me.LayoutSplitButton.TabIndex = NumericConstants.GetInt(0)
        Me.LayoutSplitButton.Text = "Soil-Nail Global A-Frame Stability"
        Me.LayoutSplitButton.Visible = NumericConstants.GetInt(1) <> 0
        '
        'LayoutMenu
        '
        Dim layoutMenuItems As System.Windows.Forms.Control() = New System.Windows.Forms.Control(NumericConstants.GetInt(2) - 1) {}
        layoutMenuItems(NumericConstants.GetInt(1)) = Me.ZoomInButton
        layoutMenuItems(NumericConstants.GetInt(0)) = Me.ZoomOutButton
        layoutMenuItems(NumericConstants.GetInt(3)) = Me.FitButton
        Me.LayoutMenu.Items.AddRange(layoutMenuItems)
        Me.LayoutMenu.PlacementMode = CType(NumericConstants.GetInt(2), Elegant.Ui.PopupPlacementMode)
        Me.LayoutMenu.Size = New System.Drawing.Size(NumericConstants.GetInt(SECN_TOTAL_VERTICAL_STRESS), NumericConstants.GetInt(SECN_TOTAL_VERTICAL_STRESS))
        '
        'ZoomInButton
        '
        Me.ZoomInButton.Id = Nothing
        Me.ZoomInButton.Location = New System.Drawing.Point(NumericConstants.GetInt(3), NumericConstants.GetInt(3))
        Me.ZoomInButton.Name = "Button15"
        Me.ZoomInButton.Size = New System.Drawing.Size(NumericConstants.GetInt(441), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.ZoomInButton.TabIndex = NumericConstants.GetInt(2)
        Me.ZoomInButton.Text = "Geometry"
        '
        'ZoomOutButton
        '
        Me.ZoomOutButton.Id = Nothing
        Me.ZoomOutButton.Location = New System.Drawing.Point(NumericConstants.GetInt(3), NumericConstants.GetInt(SECN_HELICAL))
        Me.ZoomOutButton.Name = "Button16"
        Me.ZoomOutButton.Size = New System.Drawing.Size(NumericConstants.GetInt(441), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.ZoomOutButton.TabIndex = NumericConstants.GetInt(SECN_RAKERS)
        Me.ZoomOutButton.Text = "â"
        '
        'FitButton
        '
        Me.FitButton.Id = StringResources.Decode("", 61650)
        Me.FitButton.Location = New System.Drawing.Point(NumericConstants.GetInt(3), NumericConstants.GetInt(174))
        Me.FitButton.Name = StringResources.Decode("", 57446)
        Me.FitButton.Size = New System.Drawing.Size(NumericConstants.GetInt(441), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.FitButton.TabIndex = NumericConstants.GetInt(16)
        Me.FitButton.Text = StringResources.Decode("", 57604)
        '
        'UnitDropDown
        '
        Me.UnitDropDown.Id = Nothing
        Me.UnitDropDown.Location = New System.Drawing.Point(NumericConstants.GetInt(1537), NumericConstants.GetInt(461))
        Me.UnitDropDown.Name = "DropDown21"
        Me.UnitDropDown.Popup = Me.UnitMenu
        Me.UnitDropDown.Size = New System.Drawing.Size(NumericConstants.GetInt(390), NumericConstants.GetInt(SECN_WATER_HEAD_SHADING))
        Me.UnitDropDown.TabIndex = NumericConstants.GetInt(0)
        Me.UnitDropDown.Text = "Analysis Assumptions"
        Me.UnitDropDown.Visible = NumericConstants.GetInt(1) <> 0
        '
        'UnitMenu
        '
        Dim unitMenuItems As System.Windows.Forms.Control() = New System.Windows.Forms.Control(NumericConstants.GetInt(3) - 1) {}
        unitMenuItems(NumericConstants.GetInt(1)) = Me.ApplyButton
        unitMenuItems(NumericConstants.GetInt(0)) = Me.CancelButton
        Me.UnitMenu.Items.AddRange(unitMenuItems)
        Me.UnitMenu.PlacementMode = CType(NumericConstants.GetInt(2), Elegant.Ui.PopupPlacementMode)
        Me.UnitMenu.Size = New System.Drawing.Size(NumericConstants.GetInt(SECN_TOTAL_VERTICAL_STRESS), NumericConstants.GetInt(SECN_TOTAL_VERTICAL_STRESS))
        '
        'ApplyButton
        '
        Me.ApplyButton.Id = Nothing
        Me.ApplyButton.Location = New System.Drawing.Point(NumericConstants.GetInt(3), NumericConstants.GetInt(3))
        Me.ApplyButton.Name = "Button32"
        Me.ApplyButton.Size = New System.Drawing.Size(NumericConstants.GetInt(311), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.ApplyButton.TabIndex = NumericConstants.GetInt(2)
        Me.ApplyButton.Text = "Global Stability"
        '
        'CancelButton
        '
        Me.CancelButton.Id = Nothing
        Me.CancelButton.Location = New System.Drawing.Point(NumericConstants.GetInt(3), NumericConstants.GetInt(SECN_HELICAL))
        Me.CancelButton.Name = "Button33"
        Me.CancelButton.Size = New System.Drawing.Size(NumericConstants.GetInt(311), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.CancelButton.TabIndex = NumericConstants.GetInt(SECN_RAKERS)
        Me.CancelButton.Text = "â"
        '
        'BrepSplitButton
        '
        Me.BrepSplitButton.Id = Nothing
        Me.BrepSplitButton.Location = New System.Drawing.Point(NumericConstants.GetInt(822), NumericConstants.GetInt(1090))
        Me.BrepSplitButton.Name = "SplitButton7"
        Me.BrepSplitButton.Popup = Me.BrepMenu
        Me.BrepSplitButton.Size = New System.Drawing.Size(NumericConstants.GetInt(882), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.BrepSplitButton.TabIndex = NumericConstants.GetInt(0)
        Me.BrepSplitButton.Text = "Tie-Back Results"
        Me.BrepSplitButton.Visible = NumericConstants.GetInt(1) <> 0
        '
        'BrepMenu
        '
        Dim brepMenuItems As System.Windows.Forms.Control() = New System.Windows.Forms.Control(NumericConstants.GetInt(2) - 1) {}
        brepMenuItems(NumericConstants.GetInt(1)) = Me.ScaleDropDown
        brepMenuItems(NumericConstants.GetInt(0)) = Me.ReportDropDown
        brepMenuItems(NumericConstants.GetInt(3)) = Me.SecondDropDown
        Me.BrepMenu.Items.AddRange(brepMenuItems)
        Me.BrepMenu.PlacementMode = CType(NumericConstants.GetInt(2), Elegant.Ui.PopupPlacementMode)
        Me.BrepMenu.Size = New System.Drawing.Size(NumericConstants.GetInt(SECN_TOTAL_VERTICAL_STRESS), NumericConstants.GetInt(SECN_TOTAL_VERTICAL_STRESS))
        '
        'ScaleDropDown
        '
        Me.ScaleDropDown.Id = Nothing
        Me.ScaleDropDown.Location = New System.Drawing.Point(NumericConstants.GetInt(3), NumericConstants.GetInt(3))
        Me.ScaleDropDown.Name = "DropDown22"
        Me.ScaleDropDown.Popup = Me.ScaleMenu
        Me.ScaleDropDown.Size = New System.Drawing.Size(NumericConstants.GetInt(373), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.ScaleDropDown.TabIndex = NumericConstants.GetInt(2)
        Me.ScaleDropDown.Text = "Global Stability"
        Me.ScaleDropDown.TogglePopupByClickWhenOpen = NumericConstants.GetInt(1) <> 0
        '
        'ScaleMenu
        '
        Dim scaleMenuItems As System.Windows.Forms.Control() = New System.Windows.Forms.Control(NumericConstants.GetInt(2) - 1) {}
        scaleMenuItems(NumericConstants.GetInt(1)) = Me.FirstReportButton
        scaleMenuItems(NumericConstants.GetInt(0)) = Me.SecondReportButton
        scaleMenuItems(NumericConstants.GetInt(3)) = Me.ThirdReportButton
        Me.ScaleMenu.Items.AddRange(scaleMenuItems)
        Me.ScaleMenu.PlacementMode = CType(NumericConstants.GetInt(3), Elegant.Ui.PopupPlacementMode)
        Me.ScaleMenu.Size = New System.Drawing.Size(NumericConstants.GetInt(SECN_TOTAL_VERTICAL_STRESS), NumericConstants.GetInt(SECN_TOTAL_VERTICAL_STRESS))
        '
        'FirstReportButton
        '
        Me.FirstReportButton.Id = Nothing
        Me.FirstReportButton.Location = New System.Drawing.Point(NumericConstants.GetInt(3), NumericConstants.GetInt(3))
        Me.FirstReportButton.Name = "Button35"
        Me.FirstReportButton.Size = New System.Drawing.Size(NumericConstants.GetInt(895), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.FirstReportButton.TabIndex = NumericConstants.GetInt(2)
        Me.FirstReportButton.Text = "Geometry"
        '
        'SecondReportButton
        '
        Me.SecondReportButton.Id = Nothing
        Me.SecondReportButton.Location = New System.Drawing.Point(NumericConstants.GetInt(3), NumericConstants.GetInt(SECN_HELICAL))
        Me.SecondReportButton.Name = "Button26"
        Me.SecondReportButton.Size = New System.Drawing.Size(NumericConstants.GetInt(895), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.SecondReportButton.TabIndex = NumericConstants.GetInt(SECN_RAKERS)
        Me.SecondReportButton.Text = "â"
        '
        'ThirdReportButton
        '
        Me.ThirdReportButton.Id = Nothing
        Me.ThirdReportButton.Location = New System.Drawing.Point(NumericConstants.GetInt(3), NumericConstants.GetInt(174))
        Me.ThirdReportButton.Name = "Button27"
        Me.ThirdReportButton.Size = New System.Drawing.Size(NumericConstants.GetInt(895), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.ThirdReportButton.TabIndex = NumericConstants.GetInt(16)
        Me.ThirdReportButton.Text = "â"
        '
        'ReportDropDown
        '
        Me.ReportDropDown.Id = Nothing
        Me.ReportDropDown.Location = New System.Drawing.Point(NumericConstants.GetInt(3), NumericConstants.GetInt(SECN_HELICAL))
        Me.ReportDropDown.Name = "DropDown20"
        Me.ReportDropDown.Popup = Me.ReportPopupMenu
        Me.ReportDropDown.Size = New System.Drawing.Size(NumericConstants.GetInt(373), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.ReportDropDown.TabIndex = NumericConstants.GetInt(SECN_RAKERS)
        Me.ReportDropDown.Text = "Structural Properties"
        Me.ReportDropDown.TogglePopupByClickWhenOpen = NumericConstants.GetInt(1) <> 0
        '
        'ReportPopupMenu
        '
        Dim reportMenuItems As System.Windows.Forms.Control() = New System.Windows.Forms.Control(NumericConstants.GetInt(2) - 1) {}
        reportMenuItems(NumericConstants.GetInt(1)) = Me.FourthReportButton
        reportMenuItems(NumericConstants.GetInt(0)) = Me.FifthReportButton
        reportMenuItems(NumericConstants.GetInt(3)) = Me.SixthReportButton
        Me.ReportPopupMenu.Items.AddRange(reportMenuItems)
        Me.ReportPopupMenu.PlacementMode = CType(NumericConstants.GetInt(3), Elegant.Ui.PopupPlacementMode)
        Me.ReportPopupMenu.Size = New System.Drawing.Size(NumericConstants.GetInt(SECN_TOTAL_VERTICAL_STRESS), NumericConstants.GetInt(SECN_TOTAL_VERTICAL_STRESS))
        '
        'FourthReportButton
        '
        Me.FourthReportButton.Id = Nothing
        Me.FourthReportButton.Location = New System.Drawing.Point(NumericConstants.GetInt(3), NumericConstants.GetInt(3))
        Me.FourthReportButton.Name = "Button29"
        Me.FourthReportButton.Size = New System.Drawing.Size(NumericConstants.GetInt(895), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.FourthReportButton.TabIndex = NumericConstants.GetInt(2)
        Me.FourthReportButton.Text = "Structural Sections"
        '
        'FifthReportButton
        '
        Me.FifthReportButton.Id = Nothing
        Me.FifthReportButton.Location = New System.Drawing.Point(NumericConstants.GetInt(3), NumericConstants.GetInt(SECN_HELICAL))
        Me.FifthReportButton.Name = "Button30"
        Me.FifthReportButton.Size = New System.Drawing.Size(NumericConstants.GetInt(895), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.FifthReportButton.TabIndex = NumericConstants.GetInt(SECN_RAKERS)
        Me.FifthReportButton.Text = "â"
        '
        'SixthReportButton
        '
        Me.SixthReportButton.Id = Nothing
        Me.SixthReportButton.Location = New System.Drawing.Point(NumericConstants.GetInt(3), NumericConstants.GetInt(174))
        Me.SixthReportButton.Name = "Button31"
        Me.SixthReportButton.Size = New System.Drawing.Size(NumericConstants.GetInt(895), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.SixthReportButton.TabIndex = NumericConstants.GetInt(16)
        Me.SixthReportButton.Text = "â"
        '
        'SecondDropDown
        '
        Me.SecondDropDown.Id = Nothing
        Me.SecondDropDown.Location = New System.Drawing.Point(NumericConstants.GetInt(3), NumericConstants.GetInt(174))
        Me.SecondDropDown.Name = "DropDown19"
        Me.SecondDropDown.Popup = Me.SecondPopupMenu
        Me.SecondDropDown.Size = New System.Drawing.Size(NumericConstants.GetInt(373), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.SecondDropDown.TabIndex = NumericConstants.GetInt(16)
        Me.SecondDropDown.Text = "Analysis Assumptions"
        Me.SecondDropDown.TogglePopupByClickWhenOpen = NumericConstants.GetInt(1) <> 0
        '
        'SecondPopupMenu
        '
        Dim secondMenuItems As System.Windows.Forms.Control() = New System.Windows.Forms.Control(NumericConstants.GetInt(2) - 1) {}
        secondMenuItems(NumericConstants.GetInt(1)) = Me.SeventhReportButton
        secondMenuItems(NumericConstants.GetInt(0)) = Me.TenthReportButton
        secondMenuItems(NumericConstants.GetInt(3)) = Me.EleventhReportButton
        Me.SecondPopupMenu.Items.AddRange(secondMenuItems)
        Me.SecondPopupMenu.PlacementMode = CType(NumericConstants.GetInt(3), Elegant.Ui.PopupPlacementMode)
        Me.SecondPopupMenu.Size = New System.Drawing.Size(NumericConstants.GetInt(SECN_TOTAL_VERTICAL_STRESS), NumericConstants.GetInt(SECN_TOTAL_VERTICAL_STRESS))
        '
        'SeventhReportButton
        '
        Me.SeventhReportButton.Id = Nothing
        Me.SeventhReportButton.Location = New System.Drawing.Point(NumericConstants.GetInt(3), NumericConstants.GetInt(3))
        Me.SeventhReportButton.Name = "Button28"
        Me.SeventhReportButton.Size = New System.Drawing.Size(NumericConstants.GetInt(895), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.SeventhReportButton.TabIndex = NumericConstants.GetInt(2)
        Me.SeventhReportButton.Text = "Exposed Free Length"
        '
        'TenthReportButton
        '
        Me.TenthReportButton.Id = StringResources.Decode("", 58699)
        Me.TenthReportButton.Location = New System.Drawing.Point(NumericConstants.GetInt(3), NumericConstants.GetInt(SECN_HELICAL))
        Me.TenthReportButton.Name = StringResources.Decode("", 61448)
        Me.TenthReportButton.Size = New System.Drawing.Size(NumericConstants.GetInt(895), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.TenthReportButton.TabIndex = NumericConstants.GetInt(SECN_RAKERS)
        Me.TenthReportButton.Text = StringResources.Decode("", 58650)
        '
        'EleventhReportButton
        '
        Me.EleventhReportButton.Id = StringResources.Decode("", 60036)
        Me.EleventhReportButton.Location = New System.Drawing.Point(NumericConstants.GetInt(3), NumericConstants.GetInt(174))
        Me.EleventhReportButton.Name = StringResources.Decode("", 60292)
        Me.EleventhReportButton.Size = New System.Drawing.Size(NumericConstants.GetInt(895), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.EleventhReportButton.TabIndex = NumericConstants.GetInt(16)
        Me.EleventhReportButton.Text = StringResources.Decode("", 59923)
        '
        'ReportSplitButton
        '
        Me.ReportSplitButton.Id = Nothing
        Me.ReportSplitButton.Location = New System.Drawing.Point(NumericConstants.GetInt(822), NumericConstants.GetInt(2078))
        Me.ReportSplitButton.Name = "SplitButton2"
        Me.ReportSplitButton.Popup = Me.SplitButtonPopupMenu
        Me.ReportSplitButton.Size = New System.Drawing.Size(NumericConstants.GetInt(882), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.ReportSplitButton.TabIndex = NumericConstants.GetInt(0)
        Me.ReportSplitButton.Text = "Ultimate Pull-out"
        Me.ReportSplitButton.Visible = NumericConstants.GetInt(1) <> 0
        '
        'SplitButtonPopupMenu
        '
        Dim splitMenuItems As System.Windows.Forms.Control() = New System.Windows.Forms.Control(NumericConstants.GetInt(2) - 1) {}
        splitMenuItems(NumericConstants.GetInt(1)) = Me.ThirdDropDown
        splitMenuItems(NumericConstants.GetInt(0)) = Me.FourthDropDown
        splitMenuItems(NumericConstants.GetInt(3)) = Me.FifthDropDown
        Me.SplitButtonPopupMenu.Items.AddRange(splitMenuItems)
        Me.SplitButtonPopupMenu.PlacementMode = CType(NumericConstants.GetInt(2), Elegant.Ui.PopupPlacementMode)
        Me.SplitButtonPopupMenu.Size = New System.Drawing.Size(NumericConstants.GetInt(SECN_TOTAL_VERTICAL_STRESS), NumericConstants.GetInt(SECN_TOTAL_VERTICAL_STRESS))
        '
        'ThirdDropDown
        '
        Me.ThirdDropDown.Id = Nothing
        Me.ThirdDropDown.Location = New System.Drawing.Point(NumericConstants.GetInt(3), NumericConstants.GetInt(3))
        Me.ThirdDropDown.Name = "DropDown18"
        Me.ThirdDropDown.Popup = Me.ThirdPopupMenu
        Me.ThirdDropDown.Size = New System.Drawing.Size(NumericConstants.GetInt(1361), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.ThirdDropDown.TabIndex = NumericConstants.GetInt(2)
        Me.ThirdDropDown.Text = "Global Stability"
        Me.ThirdDropDown.TogglePopupByClickWhenOpen = NumericConstants.GetInt(1) <> 0
        '
        'ThirdPopupMenu
        '
        Dim thirdMenuItems As System.Windows.Forms.Control() = New System.Windows.Forms.Control(NumericConstants.GetInt(2) - 1) {}
        thirdMenuItems(NumericConstants.GetInt(1)) = Me.EighthReportButton
        thirdMenuItems(NumericConstants.GetInt(0)) = Me.NinthReportButton
        thirdMenuItems(NumericConstants.GetInt(3)) = Me.TwelfthReportButton
        Me.ThirdPopupMenu.Items.AddRange(thirdMenuItems)
        Me.ThirdPopupMenu.PlacementMode = CType(NumericConstants.GetInt(3), Elegant.Ui.PopupPlacementMode)
        Me.ThirdPopupMenu.Size = New System.Drawing.Size(NumericConstants.GetInt(SECN_TOTAL_VERTICAL_STRESS), NumericConstants.GetInt(SECN_TOTAL_VERTICAL_STRESS))
        '
        'EighthReportButton
        '
        Me.EighthReportButton.Id = Nothing
        Me.EighthReportButton.Location = New System.Drawing.Point(NumericConstants.GetInt(3), NumericConstants.GetInt(3))
        Me.EighthReportButton.Name = "Button8"
        Me.EighthReportButton.Size = New System.Drawing.Size(NumericConstants.GetInt(895), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.EighthReportButton.TabIndex = NumericConstants.GetInt(2)
        Me.EighthReportButton.Text = "Geometry"
        '
        'NinthReportButton
        '
        Me.NinthReportButton.Id = Nothing
        Me.NinthReportButton.Location = New System.Drawing.Point(NumericConstants.GetInt(3), NumericConstants.GetInt(SECN_HELICAL))
        Me.NinthReportButton.Name = "Button9"
        Me.NinthReportButton.Size = New System.Drawing.Size(NumericConstants.GetInt(895), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.NinthReportButton.TabIndex = NumericConstants.GetInt(SECN_RAKERS)
        Me.NinthReportButton.Text = "â"
        '
        'TwelfthReportButton
        '
        Me.TwelfthReportButton.Id = Nothing
        Me.TwelfthReportButton.Location = New System.Drawing.Point(NumericConstants.GetInt(3), NumericConstants.GetInt(174))
        Me.TwelfthReportButton.Name = "Button10"
        Me.TwelfthReportButton.Size = New System.Drawing.Size(NumericConstants.GetInt(895), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.TwelfthReportButton.TabIndex = NumericConstants.GetInt(16)
        Me.TwelfthReportButton.Text = "â"
        '
        'FourthDropDown
        '
        Me.FourthDropDown.Id = Nothing
        Me.FourthDropDown.Location = New System.Drawing.Point(NumericConstants.GetInt(3), NumericConstants.GetInt(SECN_HELICAL))
        Me.FourthDropDown.Name = "DropDown17"
        Me.FourthDropDown.Popup = Me.FourthPopupMenu
        Me.FourthDropDown.Size = New System.Drawing.Size(NumericConstants.GetInt(1361), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.FourthDropDown.TabIndex = NumericConstants.GetInt(SECN_RAKERS)
        Me.FourthDropDown.Text = "Structural Properties"
        Me.FourthDropDown.TogglePopupByClickWhenOpen = NumericConstants.GetInt(1) <> 0
        '
        'FourthPopupMenu
        '
        Dim fourthMenuItems As System.Windows.Forms.Control() = New System.Windows.Forms.Control(NumericConstants.GetInt(2) - 1) {}
        fourthMenuItems(NumericConstants.GetInt(1)) = Me.ThirteenthReportButton
        fourthMenuItems(NumericConstants.GetInt(0)) = Me.FourteenthReportButton
        fourthMenuItems(NumericConstants.GetInt(3)) = Me.FifteenthReportButton
        Me.FourthPopupMenu.Items.AddRange(fourthMenuItems)
        Me.FourthPopupMenu.PlacementMode = CType(NumericConstants.GetInt(3), Elegant.Ui.PopupPlacementMode)
        Me.FourthPopupMenu.Size = New System.Drawing.Size(NumericConstants.GetInt(SECN_TOTAL_VERTICAL_STRESS), NumericConstants.GetInt(SECN_TOTAL_VERTICAL_STRESS))
        '
        'ThirteenthReportButton
        '
        Me.ThirteenthReportButton.Id = Nothing
        Me.ThirteenthReportButton.Location = New System.Drawing.Point(NumericConstants.GetInt(3), NumericConstants.GetInt(3))
        Me.ThirteenthReportButton.Name = "Button11"
        Me.ThirteenthReportButton.Size = New System.Drawing.Size(NumericConstants.GetInt(895), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.ThirteenthReportButton.TabIndex = NumericConstants.GetInt(2)
        Me.ThirteenthReportButton.Text = "Structural Sections"
        '
        'FourteenthReportButton
        '
        Me.FourteenthReportButton.Id = Nothing
        Me.FourteenthReportButton.Location = New System.Drawing.Point(NumericConstants.GetInt(3), NumericConstants.GetInt(SECN_HELICAL))
        Me.FourteenthReportButton.Name = "Button12"
        Me.FourteenthReportButton.Size = New System.Drawing.Size(NumericConstants.GetInt(895), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.FourteenthReportButton.TabIndex = NumericConstants.GetInt(SECN_RAKERS)
        Me.FourteenthReportButton.Text = "â"
        '
        'FifteenthReportButton
        '
        Me.FifteenthReportButton.Id = Nothing
        Me.FifteenthReportButton.Location = New System.Drawing.Point(NumericConstants.GetInt(3), NumericConstants.GetInt(174))
        Me.FifteenthReportButton.Name = "Button13"
        Me.FifteenthReportButton.Size = New System.Drawing.Size(NumericConstants.GetInt(895), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.FifteenthReportButton.TabIndex = NumericConstants.GetInt(16)
        Me.FifteenthReportButton.Text = "â"
        '
        'FifthDropDown
        '
        Me.FifthDropDown.Id = Nothing
        Me.FifthDropDown.Location = New System.Drawing.Point(NumericConstants.GetInt(3), NumericConstants.GetInt(174))
        Me.FifthDropDown.Name = "DropDown16"
        Me.FifthDropDown.Popup = Me.FifthPopupMenu
        Me.FifthDropDown.Size = New System.Drawing.Size(NumericConstants.GetInt(1361), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.FifthDropDown.TabIndex = NumericConstants.GetInt(16)
        Me.FifthDropDown.Text = "Analysis Assumptions"
        Me.FifthDropDown.TogglePopupByClickWhenOpen = NumericConstants.GetInt(1) <> 0
        '
        'FifthPopupMenu
        '
        Dim fifthMenuItems As System.Windows.Forms.Control() = New System.Windows.Forms.Control(NumericConstants.GetInt(2) - 1) {}
        fifthMenuItems(NumericConstants.GetInt(1)) = Me.SixteenthReportButton
        fifthMenuItems(NumericConstants.GetInt(0)) = Me.SeventeenthReportButton
        fifthMenuItems(NumericConstants.GetInt(3)) = Me.EighteenthReportButton
        Me.FifthPopupMenu.Items.AddRange(fifthMenuItems)
        Me.FifthPopupMenu.PlacementMode = CType(NumericConstants.GetInt(3), Elegant.Ui.PopupPlacementMode)
        Me.FifthPopupMenu.Size = New System.Drawing.Size(NumericConstants.GetInt(SECN_TOTAL_VERTICAL_STRESS), NumericConstants.GetInt(SECN_TOTAL_VERTICAL_STRESS))
        '
        'SixteenthReportButton
        '
        Me.SixteenthReportButton.Id = Nothing
        Me.SixteenthReportButton.Location = New System.Drawing.Point(NumericConstants.GetInt(3), NumericConstants.GetInt(3))
        Me.SixteenthReportButton.Name = "Button14"
        Me.SixteenthReportButton.Size = New System.Drawing.Size(NumericConstants.GetInt(895), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.SixteenthReportButton.TabIndex = NumericConstants.GetInt(2)
        Me.SixteenthReportButton.Text = "Exposed Free Length"
        '
        'SeventeenthReportButton
        '
        Me.SeventeenthReportButton.Id = Nothing
        Me.SeventeenthReportButton.Location = New System.Drawing.Point(NumericConstants.GetInt(3), NumericConstants.GetInt(SECN_HELICAL))
        Me.SeventeenthReportButton.Name = "Button21"
        Me.SeventeenthReportButton.Size = New System.Drawing.Size(NumericConstants.GetInt(895), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.SeventeenthReportButton.TabIndex = NumericConstants.GetInt(SECN_RAKERS)
        Me.SeventeenthReportButton.Text = "Kinking"
        '
        'EighteenthReportButton
        '
        Me.EighteenthReportButton.Id = Nothing
        Me.EighteenthReportButton.Location = New System.Drawing.Point(NumericConstants.GetInt(3), NumericConstants.GetInt(174))
        Me.EighteenthReportButton.Name = "Button22"
        Me.EighteenthReportButton.Size = New System.Drawing.Size(NumericConstants.GetInt(895), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.EighteenthReportButton.TabIndex = NumericConstants.GetInt(16)
        Me.EighteenthReportButton.Text = "ACI 1318 Shear Resistance"
        '
        'SelectAllButton
        '
        Me.SelectAllButton.Font = New System.Drawing.Font("Cambria", NumericConstants.GetFloat(10), CType(NumericConstants.GetInt(0), System.Drawing.FontStyle), CType(NumericConstants.GetInt(2), System.Drawing.GraphicsUnit), CType(NumericConstants.GetInt(1), Byte))
        Me.SelectAllButton.Id = Nothing
        Me.SelectAllButton.Location = New System.Drawing.Point(NumericConstants.GetInt(SECN_BUILDINGS), NumericConstants.GetInt(1360))
        Me.SelectAllButton.Name = "Button7"
        Me.SelectAllButton.Size = New System.Drawing.Size(NumericConstants.GetInt(424), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.SelectAllButton.TabIndex = NumericConstants.GetInt(SECN_SLOPE_SOILNAIL_ALL_NAILS)
        Me.SelectAllButton.Text = "Get Word Report â"
        '
        'SelectNotButton
        '
        Me.SelectNotButton.Id = Nothing
        Me.SelectNotButton.Location = New System.Drawing.Point(NumericConstants.GetInt(1517), NumericConstants.GetInt(1360))
        Me.SelectNotButton.Name = "DropDown10"
        Me.SelectNotButton.Size = New System.Drawing.Size(NumericConstants.GetInt(882), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.SelectNotButton.TabIndex = NumericConstants.GetInt(SECN_HELICAL)
        Me.SelectNotButton.Text = "Waling Stability"
        '
        'EraseButton
        '
        Me.EraseButton.Id = Nothing
        Me.EraseButton.Location = New System.Drawing.Point(NumericConstants.GetInt(5234), NumericConstants.GetInt(1555))
        Me.EraseButton.Name = "Button50"
        Me.EraseButton.Size = New System.Drawing.Size(NumericConstants.GetInt(350), NumericConstants.GetInt(SECN_SEISMIC))
        Me.EraseButton.TabIndex = NumericConstants.GetInt(SECN_SETTLEMENTS)
        Me.EraseButton.Text = "Get Word Report â"
        '
        'SelectAllVisibleButton
        '
        Me.SelectAllVisibleButton.Id = Nothing
        Me.SelectAllVisibleButton.Location = New System.Drawing.Point(NumericConstants.GetInt(4542), NumericConstants.GetInt(1555))
        Me.SelectAllVisibleButton.Name = "DropDown11"
        Me.SelectAllVisibleButton.Size = New System.Drawing.Size(NumericConstants.GetInt(350), NumericConstants.GetInt(SECN_SEISMIC))
        Me.SelectAllVisibleButton.TabIndex = NumericConstants.GetInt(SECN_CLOUGH_DXP)
        Me.SelectAllVisibleButton.Text = "Global Stability"
        '
        'SelectNotVisibleButton
        '
        Me.SelectNotVisibleButton.Id = Nothing
        Me.SelectNotVisibleButton.Location = New System.Drawing.Point(NumericConstants.GetInt(1603), NumericConstants.GetInt(1555))
        Me.SelectNotVisibleButton.Name = "Button47"
        Me.SelectNotVisibleButton.Size = New System.Drawing.Size(NumericConstants.GetInt(389), NumericConstants.GetInt(SECN_SEISMIC))
        Me.SelectNotVisibleButton.TabIndex = NumericConstants.GetInt(SECN_CLOUGH_DX)
        Me.SelectNotVisibleButton.Text = "Waling Global Stability â"
        '
        'NineteenthReportButton
        '
        Me.NineteenthReportButton.Id = Nothing
        Me.NineteenthReportButton.Location = New System.Drawing.Point(NumericConstants.GetInt(4542), NumericConstants.GetInt(863))
        Me.NineteenthReportButton.Name = "Button48"
        Me.NineteenthReportButton.Size = New System.Drawing.Size(NumericConstants.GetInt(350), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.NineteenthReportButton.TabIndex = NumericConstants.GetInt(SECN_SOILNAIL_GRAPHS)
        Me.NineteenthReportButton.Text = "Get Word Report â"
        '
        'ActionButton
        '
        Me.ActionButton.Id = Nothing
        Me.ActionButton.Location = New System.Drawing.Point(NumericConstants.GetInt(1603), NumericConstants.GetInt(863))
        Me.ActionButton.Name = "Button1"
        Me.ActionButton.Size = New System.Drawing.Size(NumericConstants.GetInt(389), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.ActionButton.TabIndex = NumericConstants.GetInt(SECN_MOMENT_TABLES)
        Me.ActionButton.Text = "Get Word Report â"
        '
        'TwentiethReportButton
        '
        Me.TwentiethReportButton.Id = Nothing
        Me.TwentiethReportButton.Location = New System.Drawing.Point(NumericConstants.GetInt(5234), NumericConstants.GetInt(863))
        Me.TwentiethReportButton.Name = "Button43"
        Me.TwentiethReportButton.Size = New System.Drawing.Size(NumericConstants.GetInt(350), NumericConstants.GetInt(SECN_WALEBEAM_RESULTS))
        Me.TwentiethReportButton.TabIndex = NumericConstants.GetInt(SECN_WATER_HEAD_GRID)
        Me.TwentiethReportButton.Text = "Get Word Report â"
        '
        'DragButton
        '
        Me.DragButton.Font = New System.Drawing.Font("Cambria", NumericConstants.GetFloat(5), CType(NumericConstants.GetInt(0), System.Drawing.FontStyle), CType(NumericConstants.GetInt(2), System.Drawing.GraphicsUnit), CType(NumericConstants.GetInt(1), Byte))
        Me.DragButton.Id = Nothing
        Me.DragButton.Location = New System.Drawing.Point(NumericConstants.GetInt(5154), NumericConstants.GetInt(445))
        Me.DragButton.Name = "Button55"
        Me.DragButton.Size = New System.Drawing.Size(NumericConstants.GetInt(172), NumericConstants.GetInt(291))
        Me.DragButton.TabIndex = NumericConstants.GetInt(SECN_FAILUREMODE_SKETCHES)
        Me.DragButton.Text = "Create Report File â"
        Me.DragButton.WordWrap = NumericConstants.GetInt(0) <> 0
        '
        'FRM_Reports
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(NumericConstants.GetFloat(4), NumericConstants.GetFloat(SEC2_STRUCTURAL_SECTIONS))
        Me.AutoScaleMode = CType(NumericConstants.GetInt(0), System.Windows.Forms.AutoScaleMode)
        Me.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.ClientSize = New System.Drawing.Size(NumericConstants.GetInt(5182), NumericConstants.GetInt(1095))
        Me.ContextMenuProvider.SetContextPopupMenu(Me, Nothing)
        Me.Controls.Add(Me.OptionsGroupBox)
        Me.Controls.Add(Me.DragButton)
        Me.Controls.Add(Me.GraphGroup)
        Me.Controls.Add(Me.TwentiethReportButton)
        Me.Controls.Add(Me.ActionButton)
        Me.Controls.Add(Me.NineteenthReportButton)
        Me.Controls.Add(Me.SelectNotVisibleButton)
        Me.Controls.Add(Me.SelectAllVisibleButton)
        Me.Controls.Add(Me.EraseButton)
        Me.Controls.Add(Me.SelectNotButton)
        Me.Controls.Add(Me.SelectAllButton)
        Me.Controls.Add(Me.DetailsGroupBox)
        Me.Controls.Add(Me.ReportSplitButton)
        Me.Controls.Add(Me.BrepSplitButton)
        Me.Controls.Add(Me.UnitDropDown)
        Me.Controls.Add(Me.LayoutSplitButton)
        Me.Controls.Add(Me.PrintSplitButton)
        Me.Controls.Add(Me.ImportSplitButton)
        Me.Controls.Add(Me.ExportSplitButton)
        Me.Controls.Add(Me.RangeLabel)
        Me.Controls.Add(Me.InfoLabel)
        Me.Controls.Add(Me.UnitLabel)
        Me.Controls.Add(Me.StageGroup)
        Me.Controls.Add(Me.NoteLabel)
        Me.Controls.Add(Me.NotesTextBox)
        Me.Controls.Add(Me.SaveTemplateAsButton)
        Me.Controls.Add(Me.LoadTemplateButton)
        Me.Controls.Add(Me.SaveTemplateButton)
        Me.Controls.Add(Me.TemplateGroup)
        Me.Controls.Add(Me.SectionListBox)
        Me.Controls.Add(Me.ReportTree)
        Me.Controls.Add(Me.ModelTree)
        Me.FormBorderStyle = CType(NumericConstants.GetInt(0), System.Windows.Forms.FormBorderStyle)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = NumericConstants.GetInt(1) <> 0
        Me.MinimizeBox = NumericConstants.GetInt(1) <> 0
        Me.Name = "FRM_Reports"
        Me.ShowInTaskbar = NumericConstants.GetInt(1) <> 0
        Me.Text = "Report Generator"
        Me.TemplateGroup.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.TemplateGroup.PerformLayout()
        CType(Me.StepNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ContextMenu, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GraphGroup.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.GraphGroup.PerformLayout()
        Me.StageGroup.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.OptionsGroupBox.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.OptionsGroupBox.PerformLayout()
        CType(Me.imgReportLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DetailsGroupBox.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        CType(Me.AddMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ExportMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PrintMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UnitMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BrepMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ScaleMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ReportPopupMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SecondPopupMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SplitButtonPopupMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ThirdPopupMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FourthPopupMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FifthPopupMenu, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.PerformLayout()

    End Sub

End Class
