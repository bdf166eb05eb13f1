Partial Class FormMainNew
    Inherits System.Windows.Forms.UserControl

    'примечание: следующая процедура является обязательной для конструктора форм Windows
    'Для ее изменения используйте конструктор форм Windows.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMainNew))
        Me.InfoStatusBar = New System.Windows.Forms.StatusBar
        Me.QuinaryStatusPanel = New System.Windows.Forms.StatusBarPanel
        Me.PrimaryStatusPanel = New System.Windows.Forms.StatusBarPanel
        Me.SecondaryStatusPanel = New System.Windows.Forms.StatusBarPanel
        Me.TertiaryStatusPanel = New System.Windows.Forms.StatusBarPanel
        Me.QuaternaryStatusPanel = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanelMain = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanelSecondary = New System.Windows.Forms.StatusBarPanel
        Me.LayerMenu = New System.Windows.Forms.ContextMenu
        Me.FirstMenuItem = New System.Windows.Forms.MenuItem
        Me.SecondMenuItem = New System.Windows.Forms.MenuItem
        Me.ThirdMenuItem = New System.Windows.Forms.MenuItem
        Me.FourthMenuItem = New System.Windows.Forms.MenuItem
        Me.ItemMenu = New System.Windows.Forms.ContextMenu
        Me.ActivateSupportItem = New System.Windows.Forms.MenuItem
        Me.DeactivateSupportItem = New System.Windows.Forms.MenuItem
        Me.EditSupportItem = New System.Windows.Forms.MenuItem
        Me.SupportSeparatorItem = New System.Windows.Forms.MenuItem
        Me.SupportResetItem = New System.Windows.Forms.MenuItem
        Me.ActivateFromStageItem = New System.Windows.Forms.MenuItem
        Me.DeactivateFromStageItem = New System.Windows.Forms.MenuItem
        Me.SupportViewItem = New System.Windows.Forms.MenuItem
        Me.ActivateBeforeStageItem = New System.Windows.Forms.MenuItem
        Me.DeactivateBeforeStageItem = New System.Windows.Forms.MenuItem
        Me.StagesOptionsItem = New System.Windows.Forms.MenuItem
        Me.ActivateAllStagesItem = New System.Windows.Forms.MenuItem
        Me.DeactivateAllStagesItem = New System.Windows.Forms.MenuItem
        Me.LayerMenuItemOne = New System.Windows.Forms.MenuItem
        Me.LayerMenuItemTwo = New System.Windows.Forms.MenuItem
        Me.LayerMenuItemThree = New System.Windows.Forms.MenuItem
        Me.SurfaceMenu = New System.Windows.Forms.ContextMenu
        Me.FifthMenuItem = New System.Windows.Forms.MenuItem
        Me.SupportMenu = New System.Windows.Forms.ContextMenu
        Me.EditBoringItem = New System.Windows.Forms.MenuItem
        Me.StageSubmenuItem = New System.Windows.Forms.MenuItem
        Me.StageDeleteMenuItem = New System.Windows.Forms.MenuItem
        Me.StageEnableMenuItem = New System.Windows.Forms.MenuItem
        Me.StageDisableMenuItem = New System.Windows.Forms.MenuItem
        Me.StageMoveUpMenuItem = New System.Windows.Forms.MenuItem
        Me.StageMoveDownMenuItem = New System.Windows.Forms.MenuItem
        Me.ExportMenuItem = New System.Windows.Forms.MenuItem
        Me.HintToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.InfoLabel11 = New System.Windows.Forms.Label
        Me.InfoLabel10 = New System.Windows.Forms.Label
        Me.SubtitleLabel = New System.Windows.Forms.Label
        Me.CoordinateLabel = New System.Windows.Forms.Label
        Me.CommandInput = New System.Windows.Forms.MaskedTextBox
        Me.SectionTabs = New System.Windows.Forms.TabControl
        Me.ItemToolStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddStageMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteStageMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.InsertStageMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EditNameMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.StagesTabPage = New System.Windows.Forms.TabPage
        Me.BoringMenu = New System.Windows.Forms.ContextMenu
        Me.LineFirstSource = New System.Windows.Forms.MenuItem
        Me.LineSecondSource = New System.Windows.Forms.MenuItem
        Me.SurEditItem = New System.Windows.Forms.MenuItem
        Me.SurOptionsItem = New System.Windows.Forms.MenuItem
        Me.LineFirstTarget = New System.Windows.Forms.MenuItem
        Me.LineSecondTarget = New System.Windows.Forms.MenuItem
        Me.SurSeparatorItem = New System.Windows.Forms.MenuItem
        Me.LineThirdTarget = New System.Windows.Forms.MenuItem
        Me.LineFourthTarget = New System.Windows.Forms.MenuItem
        Me.BoringOptionsItem = New System.Windows.Forms.MenuItem
        Me.LineFifthTarget = New System.Windows.Forms.MenuItem
        Me.LineSixthTarget = New System.Windows.Forms.MenuItem
        Me.HelicalMenu = New System.Windows.Forms.ContextMenu
        Me.LineActItem = New System.Windows.Forms.MenuItem
        Me.LineDeactItem = New System.Windows.Forms.MenuItem
        Me.LineEditItem = New System.Windows.Forms.MenuItem
        Me.LineOptionsItem = New System.Windows.Forms.MenuItem
        Me.LineFromActItem = New System.Windows.Forms.MenuItem
        Me.LineFromDeactItem = New System.Windows.Forms.MenuItem
        Me.LineSeparatorItem = New System.Windows.Forms.MenuItem
        Me.LineBeforeActItem = New System.Windows.Forms.MenuItem
        Me.LineBeforeDeactItem = New System.Windows.Forms.MenuItem
        Me.LineExtraItem = New System.Windows.Forms.MenuItem
        Me.LineAllActItem = New System.Windows.Forms.MenuItem
        Me.LineAllDeactItem = New System.Windows.Forms.MenuItem
        Me.MainToolBar = New System.Windows.Forms.ToolBar
        Me.SnapBarButton = New System.Windows.Forms.ToolBarButton
        Me.SettingsGroup = New System.Windows.Forms.GroupBox
        Me.NoteTextBox = New System.Windows.Forms.TextBox
        Me.SecondValueBox = New System.Windows.Forms.TextBox
        Me.ValueLabel = New System.Windows.Forms.Label
        Me.ApplyButton = New System.Windows.Forms.Button
        Me.ValueBox = New System.Windows.Forms.TextBox
        Me.StageNameLabel = New System.Windows.Forms.Label
        Me.StageNameBox = New System.Windows.Forms.TextBox
        Me.OptionsGroupBox = New System.Windows.Forms.GroupBox
        Me.NoteLabel = New System.Windows.Forms.Label
        Me.TitleLabel = New System.Windows.Forms.Label
        Me.InfoLabel9 = New System.Windows.Forms.Label
        Me.InfoLabel8 = New System.Windows.Forms.Label
        Me.InfoLabel1 = New System.Windows.Forms.Label
        Me.InfoLabel2 = New System.Windows.Forms.Label
        Me.InfoLabel3 = New System.Windows.Forms.Label
        Me.InfoLabel4 = New System.Windows.Forms.Label
        Me.InfoLabel5 = New System.Windows.Forms.Label
        Me.InfoLabel6 = New System.Windows.Forms.Label
        Me.InfoLabel7 = New System.Windows.Forms.Label
        Me.SmallImages = New System.Windows.Forms.ImageList(Me.components)
        Me.LargeImages = New System.Windows.Forms.ImageList(Me.components)
        Me.KeyInputBox = New System.Windows.Forms.TextBox
        Me.NoteBox = New System.Windows.Forms.TextBox
        Me.CommentBox = New System.Windows.Forms.TextBox
        Me.HelicalContextMenu = New System.Windows.Forms.ContextMenu
        Me.ResetGlbLevelMenuItem = New System.Windows.Forms.MenuItem
        Me.LayerSubmenuItem = New System.Windows.Forms.MenuItem
        Me.SetLeftElMenuItem = New System.Windows.Forms.MenuItem
        Me.LeftElMenuItem = New System.Windows.Forms.MenuItem
        Me.LayerHeaderMenuItem = New System.Windows.Forms.MenuItem
        Me.FifthMenuItem2 = New System.Windows.Forms.MenuItem
        Me.LayerAlignMenuItem = New System.Windows.Forms.MenuItem
        Me.LeftSlopeMenuItem = New System.Windows.Forms.MenuItem
        Me.RightSlopeMenuItem = New System.Windows.Forms.MenuItem
        Me.LayerGroupMenuItem = New System.Windows.Forms.MenuItem
        Me.LeftBenchMenuItem = New System.Windows.Forms.MenuItem
        Me.RightBenchMenuItem = New System.Windows.Forms.MenuItem
        Me.LayerLockMenuItem = New System.Windows.Forms.MenuItem
        Me.ItemSeparatorMenuItem = New System.Windows.Forms.MenuItem
        Me.GridContextMenu = New System.Windows.Forms.ContextMenu
        Me.ContextMenuItem1 = New System.Windows.Forms.MenuItem
        Me.ContextMenuItem2 = New System.Windows.Forms.MenuItem
        Me.ContextMenuItem3 = New System.Windows.Forms.MenuItem
        Me.ContextMenuItem4 = New System.Windows.Forms.MenuItem
        Me.ContextMenuItem7 = New System.Windows.Forms.MenuItem
        Me.ContextMenuItem8 = New System.Windows.Forms.MenuItem
        Me.ContextMenuItem5 = New System.Windows.Forms.MenuItem
        Me.ContextMenuItem9 = New System.Windows.Forms.MenuItem
        Me.ContextMenuItem10 = New System.Windows.Forms.MenuItem
        Me.ContextMenuItem6 = New System.Windows.Forms.MenuItem
        Me.ContextMenuItem11 = New System.Windows.Forms.MenuItem
        Me.ContextMenuItem12 = New System.Windows.Forms.MenuItem
        Me.ItemContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ItemOpenMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ItemRenameMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ItemRemoveMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.StatusBar = New System.Windows.Forms.StatusStrip
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.ValueMaskedTextBox = New System.Windows.Forms.MaskedTextBox
        Me.GenMenuContextMenu = New System.Windows.Forms.ContextMenu
        Me.GenActClickMenuItem = New System.Windows.Forms.MenuItem
        Me.GenDeactMenuItem = New System.Windows.Forms.MenuItem
        Me.GenEdit1MenuItem = New System.Windows.Forms.MenuItem
        Me.GenSeparatorMenuItem = New System.Windows.Forms.MenuItem
        Me.ContextFirstLabel = New System.Windows.Forms.MenuItem
        Me.ContextSecondLabel = New System.Windows.Forms.MenuItem
        Me.GenSpacerMenuItem = New System.Windows.Forms.MenuItem
        Me.GenBeforeActMenuItem = New System.Windows.Forms.MenuItem
        Me.GenBeforeDeactMenuItem = New System.Windows.Forms.MenuItem
        Me.GenSpacerTwoMenuItem = New System.Windows.Forms.MenuItem
        Me.GenAllActMenuItem = New System.Windows.Forms.MenuItem
        Me.GenAllDeactMenuItem = New System.Windows.Forms.MenuItem
        Me.CanvasPanel = New System.Windows.Forms.Panel
        Me.LayerContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.LayerSendBackMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LayerBringFrontMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LayerDeleteMenuItem = New System.Windows.Forms.ToolStripMenuItem
        CType(Me.QuinaryStatusPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PrimaryStatusPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SecondaryStatusPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TertiaryStatusPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.QuaternaryStatusPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanelMain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanelSecondary, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SectionTabs.SuspendLayout()
        Me.ItemToolStrip.SuspendLayout()
        Me.SettingsGroup.SuspendLayout()
        Me.OptionsGroupBox.SuspendLayout()
        Me.ItemContextMenu.SuspendLayout()
        Me.StatusBar.SuspendLayout()
        Me.CanvasPanel.SuspendLayout()
        Me.LayerContextMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'InfoStatusBar
        '
        Me.InfoStatusBar.Location = New System.Drawing.Point(0, 885)
        Me.InfoStatusBar.Name = "InfoStatusBar"
        Me.InfoStatusBar.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.QuinaryStatusPanel, Me.PrimaryStatusPanel, Me.SecondaryStatusPanel, Me.TertiaryStatusPanel, Me.QuaternaryStatusPanel, Me.StatusBarPanelMain, Me.StatusBarPanelSecondary})
        Me.InfoStatusBar.ShowPanels = True
        Me.InfoStatusBar.Size = New System.Drawing.Size(5174, 20)
        Me.InfoStatusBar.SizingGrip = False
        Me.InfoStatusBar.TabIndex = 3
        '
        'QuinaryStatusPanel
        '
        Me.QuinaryStatusPanel.Name = "QuinaryStatusPanel"
        Me.QuinaryStatusPanel.Width = 295
        '
        'PrimaryStatusPanel
        '
        Me.PrimaryStatusPanel.Name = "PrimaryStatusPanel"
        Me.PrimaryStatusPanel.Text = "PrimaryStatusPanel"
        Me.PrimaryStatusPanel.Width = 290
        '
        'SecondaryStatusPanel
        '
        Me.SecondaryStatusPanel.Name = "SecondaryStatusPanel"
        Me.SecondaryStatusPanel.Text = "SecondaryStatusPanel"
        Me.SecondaryStatusPanel.Width = 290
        '
        'TertiaryStatusPanel
        '
        Me.TertiaryStatusPanel.Name = "TertiaryStatusPanel"
        Me.TertiaryStatusPanel.Width = 1530
        '
        'QuaternaryStatusPanel
        '
        Me.QuaternaryStatusPanel.Name = "QuaternaryStatusPanel"
        Me.QuaternaryStatusPanel.Width = 1530
        '
        'StatusBarPanelMain
        '
        Me.StatusBarPanelMain.MinWidth = 76
        Me.StatusBarPanelMain.Name = "StatusBarPanelMain"
        Me.StatusBarPanelMain.Width = 364
        '
        'StatusBarPanelSecondary
        '
        Me.StatusBarPanelSecondary.MinWidth = 20
        Me.StatusBarPanelSecondary.Name = "StatusBarPanelSecondary"
        Me.StatusBarPanelSecondary.Text = "StatusBarPanelSecondary"
        Me.StatusBarPanelSecondary.Width = 290
        '
        'LayerMenu
        '
        Me.LayerMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.FirstMenuItem, Me.SecondMenuItem, Me.ThirdMenuItem, Me.FourthMenuItem})
        '
        'FirstMenuItem
        '
        Me.FirstMenuItem.Index = 0
        Me.FirstMenuItem.Text = "Копировать"
        '
        'SecondMenuItem
        '
        Me.SecondMenuItem.Index = 1
        Me.SecondMenuItem.Text = "Вставить"
        '
        'ThirdMenuItem
        '
        Me.ThirdMenuItem.Index = 2
        Me.ThirdMenuItem.Text = "Дублировать"
        '
        'FourthMenuItem
        '
        Me.FourthMenuItem.Index = 3
        Me.FourthMenuItem.Text = "Закрыть"
        '
        'ItemMenu
        '
        Me.ItemMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ActivateSupportItem, Me.DeactivateSupportItem, Me.EditSupportItem, Me.SupportSeparatorItem, Me.SupportResetItem, Me.SupportViewItem, Me.StagesOptionsItem, Me.LayerMenuItemOne})
        '
        'ActivateSupportItem
        '
        Me.ActivateSupportItem.Index = 0
        Me.ActivateSupportItem.Text = "Добавить точки"
        '
        'DeactivateSupportItem
        '
        Me.DeactivateSupportItem.Index = 1
        Me.DeactivateSupportItem.Text = "Удалить точки"
        '
        'EditSupportItem
        '
        Me.EditSupportItem.Index = 2
        Me.EditSupportItem.Text = "Инвертировать точки"
        '
        'SupportSeparatorItem
        '
        Me.SupportSeparatorItem.Index = 3
        Me.SupportSeparatorItem.Text = "Сгущение точек"
        '
        'SupportResetItem
        '
        Me.SupportResetItem.Index = 4
        Me.SupportResetItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ActivateFromStageItem, Me.DeactivateFromStageItem})
        Me.SupportResetItem.Text = "Очистка точек"
        '
        'ActivateFromStageItem
        '
        Me.ActivateFromStageItem.Index = 0
        Me.ActivateFromStageItem.Text = "Удалить нулевые...Z"
        '
        'DeactivateFromStageItem
        '
        Me.DeactivateFromStageItem.Index = 1
        Me.DeactivateFromStageItem.Text = "Удалить точки с Z..."
        '
        'SupportViewItem
        '
        Me.SupportViewItem.Index = 5
        Me.SupportViewItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ActivateBeforeStageItem, Me.DeactivateBeforeStageItem})
        Me.SupportViewItem.Text = "Триангуляция"
        '
        'ActivateBeforeStageItem
        '
        Me.ActivateBeforeStageItem.Index = 0
        Me.ActivateBeforeStageItem.Text = "Сортировать в порядке ..."
        '
        'DeactivateBeforeStageItem
        '
        Me.DeactivateBeforeStageItem.Index = 1
        Me.DeactivateBeforeStageItem.Text = "Удалить точки не попадаю..."
        '
        'StagesOptionsItem
        '
        Me.StagesOptionsItem.Index = 6
        Me.StagesOptionsItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ActivateAllStagesItem, Me.DeactivateAllStagesItem})
        Me.StagesOptionsItem.Text = "Изолинии"
        '
        'ActivateAllStagesItem
        '
        Me.ActivateAllStagesItem.Index = 0
        Me.ActivateAllStagesItem.Text = "Расчет"
        '
        'DeactivateAllStagesItem
        '
        Me.DeactivateAllStagesItem.Index = 1
        Me.DeactivateAllStagesItem.Text = "Удалить все"
        '
        'LayerMenuItemOne
        '
        Me.LayerMenuItemOne.Index = 7
        Me.LayerMenuItemOne.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.LayerMenuItemTwo, Me.LayerMenuItemThree})
        Me.LayerMenuItemOne.Text = "Штриховки"
        '
        'LayerMenuItemTwo
        '
        Me.LayerMenuItemTwo.Index = 0
        Me.LayerMenuItemTwo.Text = "Вставить"
        '
        'LayerMenuItemThree
        '
        Me.LayerMenuItemThree.Index = 1
        Me.LayerMenuItemThree.Text = "Стереть"
        '
        'SurfaceMenu
        '
        Me.SurfaceMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.FifthMenuItem})
        '
        'FifthMenuItem
        '
        Me.FifthMenuItem.Index = 0
        Me.FifthMenuItem.Text = "Удалить"
        '
        'SupportMenu
        '
        Me.SupportMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.EditBoringItem, Me.StageSubmenuItem})
        '
        'EditBoringItem
        '
        Me.EditBoringItem.Index = 0
        Me.EditBoringItem.Text = "Modifier"
        '
        'StageSubmenuItem
        '
        Me.StageSubmenuItem.Index = 1
        Me.StageSubmenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.StageDeleteMenuItem, Me.StageEnableMenuItem, Me.StageDisableMenuItem, Me.StageMoveUpMenuItem, Me.StageMoveDownMenuItem, Me.ExportMenuItem})
        Me.StageSubmenuItem.Text = "Proprietà"
        Me.StageSubmenuItem.Visible = False
        '
        'StageDeleteMenuItem
        '
        Me.StageDeleteMenuItem.Index = 0
        Me.StageDeleteMenuItem.Text = "Copier"
        '
        'StageEnableMenuItem
        '
        Me.StageEnableMenuItem.Index = 1
        Me.StageEnableMenuItem.Text = "Coller"
        '
        'StageDisableMenuItem
        '
        Me.StageDisableMenuItem.Index = 2
        Me.StageDisableMenuItem.Text = "Dupliquer"
        '
        'StageMoveUpMenuItem
        '
        Me.StageMoveUpMenuItem.Index = 3
        Me.StageMoveUpMenuItem.Text = "Fermer"
        '
        'StageMoveDownMenuItem
        '
        Me.StageMoveDownMenuItem.Index = 4
        Me.StageMoveDownMenuItem.Text = "Exporter"
        '
        'ExportMenuItem
        '
        Me.ExportMenuItem.Index = 5
        Me.ExportMenuItem.Text = "Supprimer"
        '
        'HintToolTip
        '
        Me.HintToolTip.AutoPopDelay = 1382
        Me.HintToolTip.InitialDelay = 861
        Me.HintToolTip.IsBalloon = True
        Me.HintToolTip.ReshowDelay = 45
        '
        'InfoLabel11
        '
        Me.InfoLabel11.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.InfoLabel11.Location = New System.Drawing.Point(331, 389)
        Me.InfoLabel11.Name = "InfoLabel11"
        Me.InfoLabel11.Size = New System.Drawing.Size(305, 24)
        Me.InfoLabel11.TabIndex = 18
        Me.InfoLabel11.Text = "Label4"
        Me.InfoLabel11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.HintToolTip.SetToolTip(Me.InfoLabel11, "")
        '
        'InfoLabel10
        '
        Me.InfoLabel10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.InfoLabel10.Location = New System.Drawing.Point(331, 288)
        Me.InfoLabel10.Name = "InfoLabel10"
        Me.InfoLabel10.Size = New System.Drawing.Size(305, 24)
        Me.InfoLabel10.TabIndex = 16
        Me.InfoLabel10.Text = "Label4"
        Me.InfoLabel10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.HintToolTip.SetToolTip(Me.InfoLabel10, "")
        '
        'SubtitleLabel
        '
        Me.SubtitleLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SubtitleLabel.Location = New System.Drawing.Point(331, 37)
        Me.SubtitleLabel.Name = "SubtitleLabel"
        Me.SubtitleLabel.Size = New System.Drawing.Size(305, 24)
        Me.SubtitleLabel.TabIndex = 20
        Me.SubtitleLabel.Text = "Label4"
        Me.SubtitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.HintToolTip.SetToolTip(Me.SubtitleLabel, "")
        '
        'CoordinateLabel
        '
        Me.CoordinateLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CoordinateLabel.Location = New System.Drawing.Point(331, 423)
        Me.CoordinateLabel.Name = "CoordinateLabel"
        Me.CoordinateLabel.Size = New System.Drawing.Size(305, 24)
        Me.CoordinateLabel.TabIndex = 22
        Me.CoordinateLabel.Text = "Label4"
        Me.CoordinateLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.HintToolTip.SetToolTip(Me.CoordinateLabel, "")
        Me.CoordinateLabel.Visible = False
        '
        'CommandInput
        '
        Me.CommandInput.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CommandInput.BackColor = System.Drawing.Color.White
        Me.CommandInput.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CommandInput.Location = New System.Drawing.Point(24, 2275)
        Me.CommandInput.Margin = New System.Windows.Forms.Padding(0)
        Me.CommandInput.Name = "CommandInput"
        Me.CommandInput.Size = New System.Drawing.Size(1931, 13)
        Me.CommandInput.TabIndex = 18
        Me.HintToolTip.SetToolTip(Me.CommandInput, "")
        '
        'SectionTabs
        '
        Me.SectionTabs.ContextMenuStrip = Me.ItemToolStrip
        Me.SectionTabs.Controls.Add(Me.StagesTabPage)
        Me.SectionTabs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SectionTabs.HotTrack = True
        Me.SectionTabs.Location = New System.Drawing.Point(0, 0)
        Me.SectionTabs.Name = "SectionTabs"
        Me.SectionTabs.SelectedIndex = 0
        Me.SectionTabs.Size = New System.Drawing.Size(5174, 20)
        Me.SectionTabs.TabIndex = 20
        Me.HintToolTip.SetToolTip(Me.SectionTabs, "Click right mouse button here, having marked a label tab or any a tab. You can co" & _
                "py, delete or create a copy of a tab.")
        '
        'ItemToolStrip
        '
        Me.ItemToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddStageMenuItem, Me.DeleteStageMenuItem, Me.InsertStageMenuItem, Me.EditNameMenuItem})
        Me.ItemToolStrip.Name = "ItemToolStrip"
        Me.ItemToolStrip.Size = New System.Drawing.Size(307, 786)
        '
        'AddStageMenuItem
        '
        Me.AddStageMenuItem.Name = "AddStageMenuItem"
        Me.AddStageMenuItem.Size = New System.Drawing.Size(322, 22)
        Me.AddStageMenuItem.Text = "Copier"
        '
        'DeleteStageMenuItem
        '
        Me.DeleteStageMenuItem.Name = "DeleteStageMenuItem"
        Me.DeleteStageMenuItem.Size = New System.Drawing.Size(322, 22)
        Me.DeleteStageMenuItem.Text = "Coller"
        '
        'InsertStageMenuItem
        '
        Me.InsertStageMenuItem.Name = "InsertStageMenuItem"
        Me.InsertStageMenuItem.Size = New System.Drawing.Size(322, 22)
        Me.InsertStageMenuItem.Text = "Dupliquer"
        '
        'EditNameMenuItem
        '
        Me.EditNameMenuItem.Name = "EditNameMenuItem"
        Me.EditNameMenuItem.Size = New System.Drawing.Size(322, 22)
        Me.EditNameMenuItem.Text = "Fermer"
        '
        'StagesTabPage
        '
        Me.StagesTabPage.Location = New System.Drawing.Point(4, 22)
        Me.StagesTabPage.Name = "StagesTabPage"
        Me.StagesTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.StagesTabPage.Size = New System.Drawing.Size(5175, 0)
        Me.StagesTabPage.TabIndex = 0
        Me.StagesTabPage.Text = "Tab Label"
        Me.StagesTabPage.UseVisualStyleBackColor = True
        '
        'BoringMenu
        '
        Me.BoringMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.LineFirstSource, Me.LineSecondSource, Me.SurEditItem, Me.SurOptionsItem, Me.SurSeparatorItem, Me.BoringOptionsItem})
        '
        'LineFirstSource
        '
        Me.LineFirstSource.Index = 0
        Me.LineFirstSource.Text = "Copier"
        '
        'LineSecondSource
        '
        Me.LineSecondSource.Index = 1
        Me.LineSecondSource.Text = "Coller"
        '
        'SurEditItem
        '
        Me.SurEditItem.Index = 2
        Me.SurEditItem.Text = "Fermer"
        '
        'SurOptionsItem
        '
        Me.SurOptionsItem.Index = 3
        Me.SurOptionsItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.LineFirstTarget, Me.LineSecondTarget})
        Me.SurOptionsItem.Text = "Exporter"
        '
        'LineFirstTarget
        '
        Me.LineFirstTarget.Index = 0
        Me.LineFirstTarget.Text = "Réunir"
        '
        'LineSecondTarget
        '
        Me.LineSecondTarget.Index = 1
        Me.LineSecondTarget.Text = "Coller"
        '
        'SurSeparatorItem
        '
        Me.SurSeparatorItem.Index = 4
        Me.SurSeparatorItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.LineThirdTarget, Me.LineFourthTarget})
        Me.SurSeparatorItem.Text = "Listes"
        '
        'LineThirdTarget
        '
        Me.LineThirdTarget.Index = 0
        Me.LineThirdTarget.Text = "Copier"
        '
        'LineFourthTarget
        '
        Me.LineFourthTarget.Index = 1
        Me.LineFourthTarget.Text = "Coller"
        '
        'BoringOptionsItem
        '
        Me.BoringOptionsItem.Index = 5
        Me.BoringOptionsItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.LineFifthTarget, Me.LineSixthTarget})
        Me.BoringOptionsItem.Text = "Strates"
        '
        'LineFifthTarget
        '
        Me.LineFifthTarget.Index = 0
        Me.LineFifthTarget.Text = "Copier"
        '
        'LineSixthTarget
        '
        Me.LineSixthTarget.Index = 1
        Me.LineSixthTarget.Text = "Coller"
        '
        'HelicalMenu
        '
        Me.HelicalMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.LineActItem, Me.LineDeactItem, Me.LineEditItem, Me.LineOptionsItem, Me.LineSeparatorItem, Me.LineExtraItem})
        '
        'LineActItem
        '
        Me.LineActItem.Index = 0
        Me.LineActItem.Text = "Copier"
        '
        'LineDeactItem
        '
        Me.LineDeactItem.Index = 1
        Me.LineDeactItem.Text = "Coller"
        '
        'LineEditItem
        '
        Me.LineEditItem.Index = 2
        Me.LineEditItem.Text = "Fermer"
        '
        'LineOptionsItem
        '
        Me.LineOptionsItem.Index = 3
        Me.LineOptionsItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.LineFromActItem, Me.LineFromDeactItem})
        Me.LineOptionsItem.Text = "Exporter"
        '
        'LineFromActItem
        '
        Me.LineFromActItem.Index = 0
        Me.LineFromActItem.Text = "Réunir"
        '
        'LineFromDeactItem
        '
        Me.LineFromDeactItem.Index = 1
        Me.LineFromDeactItem.Text = "Coller"
        '
        'LineSeparatorItem
        '
        Me.LineSeparatorItem.Index = 4
        Me.LineSeparatorItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.LineBeforeActItem, Me.LineBeforeDeactItem})
        Me.LineSeparatorItem.Text = "Listes"
        '
        'LineBeforeActItem
        '
        Me.LineBeforeActItem.Index = 0
        Me.LineBeforeActItem.Text = "Copier"
        '
        'LineBeforeDeactItem
        '
        Me.LineBeforeDeactItem.Index = 1
        Me.LineBeforeDeactItem.Text = "Coller"
        '
        'LineExtraItem
        '
        Me.LineExtraItem.Index = 5
        Me.LineExtraItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.LineAllActItem, Me.LineAllDeactItem})
        Me.LineExtraItem.Text = "Strates"
        '
        'LineAllActItem
        '
        Me.LineAllActItem.Index = 0
        Me.LineAllActItem.Text = "Copier"
        '
        'LineAllDeactItem
        '
        Me.LineAllDeactItem.Index = 1
        Me.LineAllDeactItem.Text = "Coller"
        '
        'MainToolBar
        '
        Me.MainToolBar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.MainToolBar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.SnapBarButton})
        Me.MainToolBar.ButtonSize = New System.Drawing.Size(290, 26)
        Me.MainToolBar.Dock = System.Windows.Forms.DockStyle.None
        Me.MainToolBar.DropDownArrows = True
        Me.MainToolBar.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MainToolBar.Location = New System.Drawing.Point(3524, 2272)
        Me.MainToolBar.Name = "MainToolBar"
        Me.MainToolBar.ShowToolTips = True
        Me.MainToolBar.Size = New System.Drawing.Size(331, 28)
        Me.MainToolBar.TabIndex = 4
        Me.MainToolBar.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        '
        'SnapBarButton
        '
        Me.SnapBarButton.Name = "SnapBarButton"
        Me.SnapBarButton.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.SnapBarButton.Text = "Position"
        Me.SnapBarButton.ToolTipText = "Position"
        '
        'SettingsGroup
        '
        Me.SettingsGroup.Controls.Add(Me.NoteTextBox)
        Me.SettingsGroup.Controls.Add(Me.SecondValueBox)
        Me.SettingsGroup.Controls.Add(Me.ValueLabel)
        Me.SettingsGroup.Controls.Add(Me.ApplyButton)
        Me.SettingsGroup.Controls.Add(Me.ValueBox)
        Me.SettingsGroup.Controls.Add(Me.StageNameLabel)
        Me.SettingsGroup.Controls.Add(Me.StageNameBox)
        Me.SettingsGroup.Controls.Add(Me.OptionsGroupBox)
        Me.SettingsGroup.Enabled = False
        Me.SettingsGroup.Location = New System.Drawing.Point(431, 3)
        Me.SettingsGroup.Name = "SettingsGroup"
        Me.SettingsGroup.Size = New System.Drawing.Size(1591, 1377)
        Me.SettingsGroup.TabIndex = 8
        Me.SettingsGroup.TabStop = False
        Me.SettingsGroup.Text = "SettingsGroup"
        Me.SettingsGroup.Visible = False
        '
        'NoteTextBox
        '
        Me.NoteTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NoteTextBox.Location = New System.Drawing.Point(319, 258)
        Me.NoteTextBox.Multiline = True
        Me.NoteTextBox.Name = "NoteTextBox"
        Me.NoteTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.NoteTextBox.Size = New System.Drawing.Size(3301, 432)
        Me.NoteTextBox.TabIndex = 14
        '
        'SecondValueBox
        '
        Me.SecondValueBox.Location = New System.Drawing.Point(8, 37)
        Me.SecondValueBox.Name = "SecondValueBox"
        Me.SecondValueBox.Size = New System.Drawing.Size(174, 20)
        Me.SecondValueBox.TabIndex = 13
        Me.SecondValueBox.Text = "TextBox1"
        '
        'ValueLabel
        '
        Me.ValueLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ValueLabel.Location = New System.Drawing.Point(1360, 16)
        Me.ValueLabel.Name = "ValueLabel"
        Me.ValueLabel.Size = New System.Drawing.Size(3830, 294)
        Me.ValueLabel.TabIndex = 12
        Me.ValueLabel.Text = "ValueLabel"
        '
        'ApplyButton
        '
        Me.ApplyButton.Location = New System.Drawing.Point(882, 16)
        Me.ApplyButton.Name = "ApplyButton"
        Me.ApplyButton.Size = New System.Drawing.Size(390, 24)
        Me.ApplyButton.TabIndex = 11
        Me.ApplyButton.Text = "ic_btnFont"
        '
        'ValueBox
        '
        Me.ValueBox.Location = New System.Drawing.Point(291, 16)
        Me.ValueBox.Name = "ValueBox"
        Me.ValueBox.Size = New System.Drawing.Size(174, 20)
        Me.ValueBox.TabIndex = 10
        Me.ValueBox.Text = "TextBox1"
        '
        'StageNameLabel
        '
        Me.StageNameLabel.Location = New System.Drawing.Point(288, 37)
        Me.StageNameLabel.Name = "StageNameLabel"
        Me.StageNameLabel.Size = New System.Drawing.Size(435, 24)
        Me.StageNameLabel.TabIndex = 9
        Me.StageNameLabel.Text = "ic_labFormatNote"
        '
        'StageNameBox
        '
        Me.StageNameBox.Location = New System.Drawing.Point(8, 16)
        Me.StageNameBox.Name = "StageNameBox"
        Me.StageNameBox.Size = New System.Drawing.Size(174, 20)
        Me.StageNameBox.TabIndex = 8
        Me.StageNameBox.Text = "Font"
        '
        'OptionsGroupBox
        '
        Me.OptionsGroupBox.Controls.Add(Me.NoteLabel)
        Me.OptionsGroupBox.Controls.Add(Me.CoordinateLabel)
        Me.OptionsGroupBox.Controls.Add(Me.TitleLabel)
        Me.OptionsGroupBox.Controls.Add(Me.SubtitleLabel)
        Me.OptionsGroupBox.Controls.Add(Me.InfoLabel9)
        Me.OptionsGroupBox.Controls.Add(Me.InfoLabel11)
        Me.OptionsGroupBox.Controls.Add(Me.InfoLabel8)
        Me.OptionsGroupBox.Controls.Add(Me.InfoLabel10)
        Me.OptionsGroupBox.Controls.Add(Me.InfoLabel1)
        Me.OptionsGroupBox.Controls.Add(Me.InfoLabel2)
        Me.OptionsGroupBox.Controls.Add(Me.InfoLabel3)
        Me.OptionsGroupBox.Controls.Add(Me.InfoLabel4)
        Me.OptionsGroupBox.Controls.Add(Me.InfoLabel5)
        Me.OptionsGroupBox.Controls.Add(Me.InfoLabel6)
        Me.OptionsGroupBox.Controls.Add(Me.InfoLabel7)
        Me.OptionsGroupBox.Location = New System.Drawing.Point(8, 288)
        Me.OptionsGroupBox.Name = "OptionsGroupBox"
        Me.OptionsGroupBox.Size = New System.Drawing.Size(450, 314)
        Me.OptionsGroupBox.TabIndex = 17
        Me.OptionsGroupBox.TabStop = False
        Me.OptionsGroupBox.Text = "OptionsGroupBox"
        Me.OptionsGroupBox.Visible = False
        '
        'NoteLabel
        '
        Me.NoteLabel.Location = New System.Drawing.Point(9, 423)
        Me.NoteLabel.Name = "NoteLabel"
        Me.NoteLabel.Size = New System.Drawing.Size(286, 24)
        Me.NoteLabel.TabIndex = 23
        Me.NoteLabel.Text = "Link sign"
        Me.NoteLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.NoteLabel.Visible = False
        '
        'TitleLabel
        '
        Me.TitleLabel.Location = New System.Drawing.Point(6, 37)
        Me.TitleLabel.Name = "TitleLabel"
        Me.TitleLabel.Size = New System.Drawing.Size(321, 24)
        Me.TitleLabel.TabIndex = 21
        Me.TitleLabel.Text = "Hide iron"
        Me.TitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'InfoLabel9
        '
        Me.InfoLabel9.Location = New System.Drawing.Point(16, 389)
        Me.InfoLabel9.Name = "InfoLabel9"
        Me.InfoLabel9.Size = New System.Drawing.Size(390, 24)
        Me.InfoLabel9.TabIndex = 19
        Me.InfoLabel9.Text = "Show iron"
        Me.InfoLabel9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'InfoLabel8
        '
        Me.InfoLabel8.Location = New System.Drawing.Point(16, 288)
        Me.InfoLabel8.Name = "InfoLabel8"
        Me.InfoLabel8.Size = New System.Drawing.Size(390, 24)
        Me.InfoLabel8.TabIndex = 17
        Me.InfoLabel8.Text = "Hide Title"
        Me.InfoLabel8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'InfoLabel1
        '
        Me.InfoLabel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.InfoLabel1.Location = New System.Drawing.Point(331, 343)
        Me.InfoLabel1.Name = "InfoLabel1"
        Me.InfoLabel1.Size = New System.Drawing.Size(305, 24)
        Me.InfoLabel1.TabIndex = 15
        Me.InfoLabel1.Text = "Label4"
        Me.InfoLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'InfoLabel2
        '
        Me.InfoLabel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.InfoLabel2.Location = New System.Drawing.Point(331, 1516)
        Me.InfoLabel2.Name = "InfoLabel2"
        Me.InfoLabel2.Size = New System.Drawing.Size(305, 24)
        Me.InfoLabel2.TabIndex = 14
        Me.InfoLabel2.Text = "Label4"
        Me.InfoLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'InfoLabel3
        '
        Me.InfoLabel3.Location = New System.Drawing.Point(4, 1516)
        Me.InfoLabel3.Name = "InfoLabel3"
        Me.InfoLabel3.Size = New System.Drawing.Size(332, 24)
        Me.InfoLabel3.TabIndex = 13
        Me.InfoLabel3.Text = "Show panel Section_2D:"
        Me.InfoLabel3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'InfoLabel4
        '
        Me.InfoLabel4.Location = New System.Drawing.Point(8, 35)
        Me.InfoLabel4.Name = "InfoLabel4"
        Me.InfoLabel4.Size = New System.Drawing.Size(291, 24)
        Me.InfoLabel4.TabIndex = 12
        Me.InfoLabel4.Text = "Show cross Panel:"
        Me.InfoLabel4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'InfoLabel5
        '
        Me.InfoLabel5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.InfoLabel5.Location = New System.Drawing.Point(331, 35)
        Me.InfoLabel5.Name = "InfoLabel5"
        Me.InfoLabel5.Size = New System.Drawing.Size(305, 24)
        Me.InfoLabel5.TabIndex = 11
        Me.InfoLabel5.Text = "Label4"
        Me.InfoLabel5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'InfoLabel6
        '
        Me.InfoLabel6.Location = New System.Drawing.Point(16, 16)
        Me.InfoLabel6.Name = "InfoLabel6"
        Me.InfoLabel6.Size = New System.Drawing.Size(390, 24)
        Me.InfoLabel6.TabIndex = 10
        Me.InfoLabel6.Text = "Show panel Chart:"
        Me.InfoLabel6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'InfoLabel7
        '
        Me.InfoLabel7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.InfoLabel7.Location = New System.Drawing.Point(331, 16)
        Me.InfoLabel7.Name = "InfoLabel7"
        Me.InfoLabel7.Size = New System.Drawing.Size(305, 24)
        Me.InfoLabel7.TabIndex = 9
        Me.InfoLabel7.Text = "Label4"
        Me.InfoLabel7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SmallImages
        '
        Me.SmallImages.ImageStream = CType(resources.GetObject("SmallImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.SmallImages.TransparentColor = System.Drawing.Color.Transparent
        Me.SmallImages.Images.SetKeyName(0, "")
        Me.SmallImages.Images.SetKeyName(1, "")
        Me.SmallImages.Images.SetKeyName(2, "")
        Me.SmallImages.Images.SetKeyName(3, "19-square.gif")
        Me.SmallImages.Images.SetKeyName(4, "")
        Me.SmallImages.Images.SetKeyName(5, "")
        Me.SmallImages.Images.SetKeyName(6, "")
        Me.SmallImages.Images.SetKeyName(7, "")
        Me.SmallImages.Images.SetKeyName(8, "")
        Me.SmallImages.Images.SetKeyName(9, "")
        Me.SmallImages.Images.SetKeyName(10, "")
        Me.SmallImages.Images.SetKeyName(11, "")
        Me.SmallImages.Images.SetKeyName(12, "")
        Me.SmallImages.Images.SetKeyName(13, "")
        Me.SmallImages.Images.SetKeyName(14, "")
        Me.SmallImages.Images.SetKeyName(15, "")
        Me.SmallImages.Images.SetKeyName(16, "")
        Me.SmallImages.Images.SetKeyName(17, "")
        Me.SmallImages.Images.SetKeyName(18, "")
        Me.SmallImages.Images.SetKeyName(19, "")
        Me.SmallImages.Images.SetKeyName(20, "")
        Me.SmallImages.Images.SetKeyName(21, "")
        Me.SmallImages.Images.SetKeyName(22, "")
        Me.SmallImages.Images.SetKeyName(23, "")
        Me.SmallImages.Images.SetKeyName(24, "28-square.gif")
        Me.SmallImages.Images.SetKeyName(25, "30-square.gif")
        Me.SmallImages.Images.SetKeyName(26, "33-square.gif")
        Me.SmallImages.Images.SetKeyName(27, "44-square.gif")
        Me.SmallImages.Images.SetKeyName(28, "61-square.gif")
        Me.SmallImages.Images.SetKeyName(29, "52-square.gif")
        '
        'LargeImages
        '
        Me.LargeImages.ImageStream = CType(resources.GetObject("LargeImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.LargeImages.TransparentColor = System.Drawing.Color.Transparent
        Me.LargeImages.Images.SetKeyName(0, "")
        '
        'KeyInputBox
        '
        Me.KeyInputBox.BackColor = System.Drawing.SystemColors.Control
        Me.KeyInputBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.KeyInputBox.ForeColor = System.Drawing.SystemColors.Control
        Me.KeyInputBox.Location = New System.Drawing.Point(364, 173)
        Me.KeyInputBox.Name = "KeyInputBox"
        Me.KeyInputBox.Size = New System.Drawing.Size(364, 13)
        Me.KeyInputBox.TabIndex = 8
        Me.KeyInputBox.Visible = False
        '
        'NoteBox
        '
        Me.NoteBox.BackColor = System.Drawing.SystemColors.Control
        Me.NoteBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.NoteBox.Enabled = False
        Me.NoteBox.ForeColor = System.Drawing.SystemColors.Control
        Me.NoteBox.Location = New System.Drawing.Point(364, 23)
        Me.NoteBox.Name = "NoteBox"
        Me.NoteBox.Size = New System.Drawing.Size(34, 13)
        Me.NoteBox.TabIndex = 10
        Me.NoteBox.Visible = False
        '
        'CommentBox
        '
        Me.CommentBox.Location = New System.Drawing.Point(2623, 45)
        Me.CommentBox.Multiline = True
        Me.CommentBox.Name = "CommentBox"
        Me.CommentBox.Size = New System.Drawing.Size(1068, 331)
        Me.CommentBox.TabIndex = 15
        Me.CommentBox.Visible = False
        '
        'HelicalContextMenu
        '
        Me.HelicalContextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ResetGlbLevelMenuItem, Me.LayerSubmenuItem, Me.SetLeftElMenuItem, Me.LeftElMenuItem, Me.LayerHeaderMenuItem, Me.FifthMenuItem2, Me.LayerAlignMenuItem, Me.LeftSlopeMenuItem, Me.RightSlopeMenuItem, Me.LayerGroupMenuItem, Me.LeftBenchMenuItem, Me.RightBenchMenuItem, Me.LayerLockMenuItem, Me.ItemSeparatorMenuItem})
        '
        'ResetGlbLevelMenuItem
        '
        Me.ResetGlbLevelMenuItem.Index = 0
        Me.ResetGlbLevelMenuItem.Text = "Copier"
        '
        'LayerSubmenuItem
        '
        Me.LayerSubmenuItem.Index = 1
        Me.LayerSubmenuItem.Text = "Coller"
        '
        'SetLeftElMenuItem
        '
        Me.SetLeftElMenuItem.Index = 2
        Me.SetLeftElMenuItem.Text = "Dupliquer"
        '
        'LeftElMenuItem
        '
        Me.LeftElMenuItem.Index = 3
        Me.LeftElMenuItem.Text = "Fermer"
        Me.LeftElMenuItem.Visible = False
        '
        'LayerHeaderMenuItem
        '
        Me.LayerHeaderMenuItem.Index = 4
        Me.LayerHeaderMenuItem.Text = "Coller"
        '
        'FifthMenuItem2
        '
        Me.FifthMenuItem2.Index = 5
        Me.FifthMenuItem2.Text = "Exporter"
        '
        'LayerAlignMenuItem
        '
        Me.LayerAlignMenuItem.Index = 6
        Me.LayerAlignMenuItem.Text = "Coller"
        '
        'LeftSlopeMenuItem
        '
        Me.LeftSlopeMenuItem.Index = 7
        Me.LeftSlopeMenuItem.Text = "Listes"
        '
        'RightSlopeMenuItem
        '
        Me.RightSlopeMenuItem.Index = 8
        Me.RightSlopeMenuItem.Text = "Strates"
        Me.RightSlopeMenuItem.Visible = False
        '
        'LayerGroupMenuItem
        '
        Me.LayerGroupMenuItem.Index = 9
        Me.LayerGroupMenuItem.Text = "Coller"
        '
        'LeftBenchMenuItem
        '
        Me.LeftBenchMenuItem.Index = 10
        Me.LeftBenchMenuItem.Text = "Tableaux"
        '
        'RightBenchMenuItem
        '
        Me.RightBenchMenuItem.Index = 11
        Me.RightBenchMenuItem.Text = "Livraisons"
        Me.RightBenchMenuItem.Visible = False
        '
        'LayerLockMenuItem
        '
        Me.LayerLockMenuItem.Index = 12
        Me.LayerLockMenuItem.Text = "Coller"
        '
        'ItemSeparatorMenuItem
        '
        Me.ItemSeparatorMenuItem.Index = 13
        Me.ItemSeparatorMenuItem.Text = "Calculation pile ..."
        '
        'GridContextMenu
        '
        Me.GridContextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ContextMenuItem1, Me.ContextMenuItem2, Me.ContextMenuItem3, Me.ContextMenuItem4, Me.ContextMenuItem5, Me.ContextMenuItem6})
        '
        'ContextMenuItem1
        '
        Me.ContextMenuItem1.Index = 0
        Me.ContextMenuItem1.Text = "Copier"
        '
        'ContextMenuItem2
        '
        Me.ContextMenuItem2.Index = 1
        Me.ContextMenuItem2.Text = "Coller"
        '
        'ContextMenuItem3
        '
        Me.ContextMenuItem3.Index = 2
        Me.ContextMenuItem3.Text = "Fermer"
        '
        'ContextMenuItem4
        '
        Me.ContextMenuItem4.Index = 3
        Me.ContextMenuItem4.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ContextMenuItem7, Me.ContextMenuItem8})
        Me.ContextMenuItem4.Text = "Exporter"
        '
        'ContextMenuItem7
        '
        Me.ContextMenuItem7.Index = 0
        Me.ContextMenuItem7.Text = "Réunir"
        '
        'ContextMenuItem8
        '
        Me.ContextMenuItem8.Index = 1
        Me.ContextMenuItem8.Text = "Coller"
        '
        'ContextMenuItem5
        '
        Me.ContextMenuItem5.Index = 4
        Me.ContextMenuItem5.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ContextMenuItem9, Me.ContextMenuItem10})
        Me.ContextMenuItem5.Text = "Listes"
        '
        'ContextMenuItem9
        '
        Me.ContextMenuItem9.Index = 0
        Me.ContextMenuItem9.Text = "Copier"
        '
        'ContextMenuItem10
        '
        Me.ContextMenuItem10.Index = 1
        Me.ContextMenuItem10.Text = "Coller"
        '
        'ContextMenuItem6
        '
        Me.ContextMenuItem6.Index = 5
        Me.ContextMenuItem6.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ContextMenuItem11, Me.ContextMenuItem12})
        Me.ContextMenuItem6.Text = "Strates"
        '
        'ContextMenuItem11
        '
        Me.ContextMenuItem11.Index = 0
        Me.ContextMenuItem11.Text = "Copier"
        '
        'ContextMenuItem12
        '
        Me.ContextMenuItem12.Index = 1
        Me.ContextMenuItem12.Text = "Coller"
        '
        'ItemContextMenu
        '
        Me.ItemContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ItemOpenMenuItem, Me.ItemRenameMenuItem, Me.ItemRemoveMenuItem})
        Me.ItemContextMenu.Name = "ItemContextMenu"
        Me.ItemContextMenu.Size = New System.Drawing.Size(1083, 295)
        '
        'ItemOpenMenuItem
        '
        Me.ItemOpenMenuItem.Name = "ItemOpenMenuItem"
        Me.ItemOpenMenuItem.Size = New System.Drawing.Size(893, 22)
        Me.ItemOpenMenuItem.Text = "Copier"
        '
        'ItemRenameMenuItem
        '
        Me.ItemRenameMenuItem.Name = "ItemRenameMenuItem"
        Me.ItemRenameMenuItem.Size = New System.Drawing.Size(893, 22)
        Me.ItemRenameMenuItem.Text = "Coller"
        '
        'ItemRemoveMenuItem
        '
        Me.ItemRemoveMenuItem.Name = "ItemRemoveMenuItem"
        Me.ItemRemoveMenuItem.Size = New System.Drawing.Size(893, 22)
        Me.ItemRemoveMenuItem.Text = "Panneau Source"
        '
        'StatusBar
        '
        Me.StatusBar.AutoSize = False
        Me.StatusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel})
        Me.StatusBar.Location = New System.Drawing.Point(0, 2272)
        Me.StatusBar.Name = "StatusBar"
        Me.StatusBar.Size = New System.Drawing.Size(5174, 18)
        Me.StatusBar.TabIndex = 19
        Me.StatusBar.Text = "StatusBar"
        '
        'StatusLabel
        '
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(69, 13)
        Me.StatusLabel.Text = "Status:"
        '
        'ValueMaskedTextBox
        '
        Me.ValueMaskedTextBox.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.ValueMaskedTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ValueMaskedTextBox.Location = New System.Drawing.Point(1085, 426)
        Me.ValueMaskedTextBox.Name = "ValueMaskedTextBox"
        Me.ValueMaskedTextBox.Size = New System.Drawing.Size(396, 13)
        Me.ValueMaskedTextBox.TabIndex = 21
        Me.ValueMaskedTextBox.Visible = False
        '
        'GenMenuContextMenu
        '
        Me.GenMenuContextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.GenActClickMenuItem, Me.GenDeactMenuItem, Me.GenEdit1MenuItem, Me.GenSeparatorMenuItem, Me.GenSpacerMenuItem, Me.GenSpacerTwoMenuItem})
        '
        'GenActClickMenuItem
        '
        Me.GenActClickMenuItem.Index = 0
        Me.GenActClickMenuItem.Tag = "cpgt_01"
        Me.GenActClickMenuItem.Text = "Copier"
        '
        'GenDeactMenuItem
        '
        Me.GenDeactMenuItem.Index = 1
        Me.GenDeactMenuItem.Tag = "cpgt_02"
        Me.GenDeactMenuItem.Text = "Coller"
        '
        'GenEdit1MenuItem
        '
        Me.GenEdit1MenuItem.Index = 2
        Me.GenEdit1MenuItem.Tag = ""
        Me.GenEdit1MenuItem.Text = "Fermer"
        '
        'GenSeparatorMenuItem
        '
        Me.GenSeparatorMenuItem.Index = 3
        Me.GenSeparatorMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ContextFirstLabel, Me.ContextSecondLabel})
        Me.GenSeparatorMenuItem.Text = "Exporter"
        '
        'ContextFirstLabel
        '
        Me.ContextFirstLabel.Index = 0
        Me.ContextFirstLabel.Tag = "cpgt_11"
        Me.ContextFirstLabel.Text = "Réunir"
        '
        'ContextSecondLabel
        '
        Me.ContextSecondLabel.Index = 1
        Me.ContextSecondLabel.Tag = "cpgt_12"
        Me.ContextSecondLabel.Text = "Coller"
        '
        'GenSpacerMenuItem
        '
        Me.GenSpacerMenuItem.Index = 4
        Me.GenSpacerMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.GenBeforeActMenuItem, Me.GenBeforeDeactMenuItem})
        Me.GenSpacerMenuItem.Text = "Listes"
        '
        'GenBeforeActMenuItem
        '
        Me.GenBeforeActMenuItem.Index = 0
        Me.GenBeforeActMenuItem.Tag = ""
        Me.GenBeforeActMenuItem.Text = "Copier"
        '
        'GenBeforeDeactMenuItem
        '
        Me.GenBeforeDeactMenuItem.Index = 1
        Me.GenBeforeDeactMenuItem.Tag = ""
        Me.GenBeforeDeactMenuItem.Text = "Coller"
        '
        'GenSpacerTwoMenuItem
        '
        Me.GenSpacerTwoMenuItem.Index = 5
        Me.GenSpacerTwoMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.GenAllActMenuItem, Me.GenAllDeactMenuItem})
        Me.GenSpacerTwoMenuItem.Text = "Strates"
        '
        'GenAllActMenuItem
        '
        Me.GenAllActMenuItem.Index = 0
        Me.GenAllActMenuItem.Tag = ""
        Me.GenAllActMenuItem.Text = "Copier"
        '
        'GenAllDeactMenuItem
        '
        Me.GenAllDeactMenuItem.Index = 1
        Me.GenAllDeactMenuItem.Tag = ""
        Me.GenAllDeactMenuItem.Text = "Coller"
        '
        'CanvasPanel
        '
        Me.CanvasPanel.Controls.Add(Me.SectionTabs)
        Me.CanvasPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CanvasPanel.Location = New System.Drawing.Point(0, 1594)
        Me.CanvasPanel.Name = "CanvasPanel"
        Me.CanvasPanel.Size = New System.Drawing.Size(5174, 20)
        Me.CanvasPanel.TabIndex = 22
        '
        'LayerContextMenu
        '
        Me.LayerContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LayerSendBackMenuItem, Me.LayerBringFrontMenuItem, Me.LayerDeleteMenuItem})
        Me.LayerContextMenu.Name = "LayerContextMenu"
        Me.LayerContextMenu.Size = New System.Drawing.Size(1582, 295)
        '
        'LayerSendBackMenuItem
        '
        Me.LayerSendBackMenuItem.Name = "LayerSendBackMenuItem"
        Me.LayerSendBackMenuItem.Size = New System.Drawing.Size(446, 22)
        Me.LayerSendBackMenuItem.Tag = "cmsgs_01"
        Me.LayerSendBackMenuItem.Text = "Copier tout en detSetail"
        '
        'LayerBringFrontMenuItem
        '
        Me.LayerBringFrontMenuItem.Name = "LayerBringFrontMenuItem"
        Me.LayerBringFrontMenuItem.Size = New System.Drawing.Size(446, 22)
        Me.LayerBringFrontMenuItem.Tag = "cmsgs_02"
        Me.LayerBringFrontMenuItem.Text = "Section en detSetail"
        '
        'LayerDeleteMenuItem
        '
        Me.LayerDeleteMenuItem.Name = "LayerDeleteMenuItem"
        Me.LayerDeleteMenuItem.Size = New System.Drawing.Size(446, 22)
        Me.LayerDeleteMenuItem.Tag = ""
        Me.LayerDeleteMenuItem.Text = ""
        '
        'FormMainNew
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Controls.Add(Me.CanvasPanel)
        Me.Controls.Add(Me.CommandInput)
        Me.Controls.Add(Me.InfoStatusBar)
        Me.Controls.Add(Me.ValueMaskedTextBox)
        Me.Controls.Add(Me.StatusBar)
        Me.Controls.Add(Me.MainToolBar)
        Me.Controls.Add(Me.KeyInputBox)
        Me.Controls.Add(Me.NoteBox)
        Me.Controls.Add(Me.CommentBox)
        Me.Controls.Add(Me.SettingsGroup)
        Me.Name = "FormMainNew"
        Me.Size = New System.Drawing.Size(5174, 370)
        CType(Me.QuinaryStatusPanel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PrimaryStatusPanel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SecondaryStatusPanel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TertiaryStatusPanel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.QuaternaryStatusPanel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanelMain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanelSecondary, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SectionTabs.ResumeLayout(False)
        Me.ItemToolStrip.ResumeLayout(False)
        Me.SettingsGroup.ResumeLayout(False)
        Me.SettingsGroup.PerformLayout()
        Me.OptionsGroupBox.ResumeLayout(False)
        Me.ItemContextMenu.ResumeLayout(False)
        Me.StatusBar.ResumeLayout(False)
        Me.StatusBar.PerformLayout()
        Me.CanvasPanel.ResumeLayout(False)
        Me.LayerContextMenu.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
