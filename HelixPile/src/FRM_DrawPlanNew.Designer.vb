<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_DrawPlanNew
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_DrawPlanNew))
        Me.PlanContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ActivateMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeactivateMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CopyMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrintMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DragPicture = New System.Windows.Forms.PictureBox()
        Me.StagesTabs = New System.Windows.Forms.TabControl()
        Me.StageTab = New System.Windows.Forms.TabPage()
        Me.CoordinateStatusBar = New System.Windows.Forms.StatusBar()
        Me.StagePanel = New System.Windows.Forms.StatusBarPanel()
        Me.XCoordPanel = New System.Windows.Forms.StatusBarPanel()
        Me.YCoordPanel = New System.Windows.Forms.StatusBarPanel()
        Me.DistancePanel = New System.Windows.Forms.StatusBarPanel()
        Me.MessagePanel = New System.Windows.Forms.StatusBarPanel()
        Me.ModePanel = New System.Windows.Forms.StatusBarPanel()
        Me.InfoPanel = New System.Windows.Forms.StatusBarPanel()
        Me.InputBox = New System.Windows.Forms.MaskedTextBox()
        Me.PlanMenu = New System.Windows.Forms.ContextMenu()
        Me.ActivateSupportItem = New System.Windows.Forms.MenuItem()
        Me.DeactivateSupportItem = New System.Windows.Forms.MenuItem()
        Me.ActivateSupportPreviousItem = New System.Windows.Forms.MenuItem()
        Me.DeactivateSupportPreviousItem = New System.Windows.Forms.MenuItem()
        Me.SupportsMenu = New System.Windows.Forms.MenuItem()
        Me.StageMenu = New System.Windows.Forms.MenuItem()
        Me.ActivateMenu = New System.Windows.Forms.MenuItem()
        Me.ActivateFromStageItem = New System.Windows.Forms.MenuItem()
        Me.DeactivateFromStageItem = New System.Windows.Forms.MenuItem()
        Me.BeforeStageMenu = New System.Windows.Forms.MenuItem()
        Me.ActivateBeforeStageItem = New System.Windows.Forms.MenuItem()
        Me.DeactivateBeforeStageItem = New System.Windows.Forms.MenuItem()
        Me.AllStagesMenu = New System.Windows.Forms.MenuItem()
        Me.ActivateAllStagesItem = New System.Windows.Forms.MenuItem()
        Me.DeactivateAllStagesItem = New System.Windows.Forms.MenuItem()
        Me.SpareMenuItemOne = New System.Windows.Forms.MenuItem()
        Me.SpareMenuItemTwo = New System.Windows.Forms.MenuItem()
        Me.SpareMenuItemThree = New System.Windows.Forms.MenuItem()
        Me.OptimizeCapItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PlanContextMenu.SuspendLayout()
        Me.CopyContextMenu.SuspendLayout()
        CType(Me.DragPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StagesTabs.SuspendLayout()
        CType(Me.StagePanel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.XCoordPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.YCoordPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DistancePanel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MessagePanel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ModePanel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.InfoPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PlanContextMenu
        '
        Me.PlanContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ActivateMenuItem, Me.DeactivateMenuItem, Me.EditMenuItem, Me.OptimizeCapItem})
        Me.PlanContextMenu.Name = "ContextMenuStrip1"
        Me.PlanContextMenu.Size = New System.Drawing.Size(407, 360)
        '
        'ActivateMenuItem
        '
        Me.ActivateMenuItem.Name = "cdt"
        Me.ActivateMenuItem.Size = New System.Drawing.Size(388, 68)
        Me.ActivateMenuItem.Text = "Activate Support Removal"
        '
        'DeactivateMenuItem
        '
        Me.DeactivateMenuItem.Name = "cdu"
        Me.DeactivateMenuItem.Size = New System.Drawing.Size(388, 68)
        Me.DeactivateMenuItem.Text = "Deactivate Support Removal"
        '
        'EditMenuItem
        '
        Me.EditMenuItem.Name = "cdv"
        Me.EditMenuItem.Size = New System.Drawing.Size(388, 68)
        Me.EditMenuItem.Text = "Edit Support Properties"
        '
        'CopyContextMenu
        '
        Me.CopyContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyMenuItem, Me.PrintMenuItem})
        Me.CopyContextMenu.Name = "cms"
        Me.CopyContextMenu.Size = New System.Drawing.Size(322, 174)
        '
        'CopyMenuItem
        '
        Me.CopyMenuItem.Name = "cdx"
        Me.CopyMenuItem.Size = New System.Drawing.Size(895, 68)
        Me.CopyMenuItem.Text = "Copy Preview"
        '
        'PrintMenuItem
        '
        Me.PrintMenuItem.Name = "cdy"
        Me.PrintMenuItem.Size = New System.Drawing.Size(895, 68)
        Me.PrintMenuItem.Text = "Print Preview"
        '
        'DragPicture
        '
        Me.DragPicture.BackColor = System.Drawing.Color.White
        Me.DragPicture.Image = CType(resources.GetObject("cdz.Image"), System.Drawing.Image)
        Me.DragPicture.Location = New System.Drawing.Point(443, 36)
        Me.DragPicture.Name = "cdz"
        Me.DragPicture.Size = New System.Drawing.Size(69, 68)
        Me.DragPicture.TabIndex = 3
        Me.DragPicture.TabStop = False
        Me.DragPicture.Visible = False
        '
        'StagesTabs
        '
        Me.StagesTabs.Controls.Add(Me.StageTab)
        Me.StagesTabs.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.StagesTabs.HotTrack = True
        Me.StagesTabs.Location = New System.Drawing.Point(0, 2108)
        Me.StagesTabs.Name = "cea"
        Me.StagesTabs.SelectedIndex = 0
        Me.StagesTabs.Size = New System.Drawing.Size(2318, 67)
        Me.StagesTabs.TabIndex = 67
        '
        'StageTab
        '
        Me.StageTab.Location = New System.Drawing.Point(4, 68)
        Me.StageTab.Name = "ceb"
        Me.StageTab.Padding = New System.Windows.Forms.Padding(3)
        Me.StageTab.Size = New System.Drawing.Size(2319, 0)
        Me.StageTab.TabIndex = 0
        Me.StageTab.Text = "Stage0"
        Me.StageTab.UseVisualStyleBackColor = True
        '
        'CoordinateStatusBar
        '
        Me.CoordinateStatusBar.Location = New System.Drawing.Point(0, 2320)
        Me.CoordinateStatusBar.Name = "cec"
        Me.CoordinateStatusBar.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StagePanel, Me.XCoordPanel, Me.YCoordPanel, Me.DistancePanel, Me.MessagePanel, Me.ModePanel, Me.InfoPanel})
        Me.CoordinateStatusBar.ShowPanels = True
        Me.CoordinateStatusBar.Size = New System.Drawing.Size(2318, 42)
        Me.CoordinateStatusBar.SizingGrip = False
        Me.CoordinateStatusBar.TabIndex = 68
        '
        'StagePanel
        '
        Me.StagePanel.Name = "StatusBarPanel1"
        Me.StagePanel.Width = 295
        '
        'XCoordPanel
        '
        Me.XCoordPanel.Name = "X"
        Me.XCoordPanel.Text = "X"
        Me.XCoordPanel.Width = 290
        '
        'YCoordPanel
        '
        Me.YCoordPanel.Name = "Y"
        Me.YCoordPanel.Text = "Y"
        Me.YCoordPanel.Width = 290
        '
        'DistancePanel
        '
        Me.DistancePanel.Name = "cee"
        Me.DistancePanel.Width = 1589
        '
        'MessagePanel
        '
        Me.MessagePanel.Name = "cef"
        Me.MessagePanel.Width = 831
        '
        'ModePanel
        '
        Me.ModePanel.MinWidth = 76
        Me.ModePanel.Name = "cej"
        Me.ModePanel.Width = 364
        '
        'InfoPanel
        '
        Me.InfoPanel.MinWidth = 42
        Me.InfoPanel.Name = "ceh"
        Me.InfoPanel.Text = "Z"
        Me.InfoPanel.Width = 290
        '
        'InputBox
        '
        Me.InputBox.BackColor = System.Drawing.Color.White
        Me.InputBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.InputBox.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.InputBox.Location = New System.Drawing.Point(0, 2084)
        Me.InputBox.Margin = New System.Windows.Forms.Padding(0)
        Me.InputBox.Name = "cei"
        Me.InputBox.Size = New System.Drawing.Size(2318, 42)
        Me.InputBox.TabIndex = 69
        '
        'PlanMenu
        '
        Me.PlanMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ActivateSupportItem, Me.DeactivateSupportItem, Me.ActivateSupportPreviousItem, Me.DeactivateSupportPreviousItem, Me.SupportsMenu, Me.StageMenu, Me.ActivateMenu, Me.BeforeStageMenu, Me.AllStagesMenu, Me.SpareMenuItemOne, Me.SpareMenuItemTwo, Me.SpareMenuItemThree})
        '
        'ActivateSupportItem
        '
        Me.ActivateSupportItem.Index = 0
        Me.ActivateSupportItem.Text = "Activate Support Removal"
        '
        'DeactivateSupportItem
        '
        Me.DeactivateSupportItem.Index = 1
        Me.DeactivateSupportItem.Text = "Deactivate Support Removal"
        '
        'ActivateSupportPreviousItem
        '
        Me.ActivateSupportPreviousItem.Index = 2
        Me.ActivateSupportPreviousItem.Text = "Activate Previous Stage"
        '
        'DeactivateSupportPreviousItem
        '
        Me.DeactivateSupportPreviousItem.Index = 3
        Me.DeactivateSupportPreviousItem.Text = "Deactivate Previous Stage"
        '
        'SupportsMenu
        '
        Me.SupportsMenu.Index = 4
        Me.SupportsMenu.Text = "-"
        '
        'StageMenu
        '
        Me.StageMenu.Index = 5
        Me.StageMenu.Text = "-"
        '
        'ActivateMenu
        '
        Me.ActivateMenu.Index = 6
        Me.ActivateMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ActivateFromStageItem, Me.DeactivateFromStageItem})
        Me.ActivateMenu.Text = "Activate From Stage"
        '
        'ActivateFromStageItem
        '
        Me.ActivateFromStageItem.Index = 0
        Me.ActivateFromStageItem.Text = "Activate From Stage"
        '
        'DeactivateFromStageItem
        '
        Me.DeactivateFromStageItem.Index = 1
        Me.DeactivateFromStageItem.Text = "Deactivate Support Removal"
        '
        'BeforeStageMenu
        '
        Me.BeforeStageMenu.Index = 7
        Me.BeforeStageMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ActivateBeforeStageItem, Me.DeactivateBeforeStageItem})
        Me.BeforeStageMenu.Text = "Activate Until Stage"
        '
        'ActivateBeforeStageItem
        '
        Me.ActivateBeforeStageItem.Index = 0
        Me.ActivateBeforeStageItem.Text = "Activate Support Removal"
        '
        'DeactivateBeforeStageItem
        '
        Me.DeactivateBeforeStageItem.Index = 1
        Me.DeactivateBeforeStageItem.Text = "Deactivate Support Removal"
        '
        'AllStagesMenu
        '
        Me.AllStagesMenu.Index = 8
        Me.AllStagesMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ActivateAllStagesItem, Me.DeactivateAllStagesItem})
        Me.AllStagesMenu.Text = "Activate All Stages"
        '
        'ActivateAllStagesItem
        '
        Me.ActivateAllStagesItem.Index = 0
        Me.ActivateAllStagesItem.Text = "Activate Support Removal"
        '
        'DeactivateAllStagesItem
        '
        Me.DeactivateAllStagesItem.Index = 1
        Me.DeactivateAllStagesItem.Text = "Deactivate Support Removal"
        '
        'SpareMenuItemOne
        '
        Me.SpareMenuItemOne.Index = 9
        Me.SpareMenuItemOne.Text = "-"
        '
        'SpareMenuItemTwo
        '
        Me.SpareMenuItemTwo.Index = 10
        Me.SpareMenuItemTwo.Text = "-"
        '
        'SpareMenuItemThree
        '
        Me.SpareMenuItemThree.Index = 11
        Me.SpareMenuItemThree.Text = "Add Column Pile"
        '
        'OptimizeCapItem
        '
        Me.OptimizeCapItem.Name = "BTN_OptimizeCap"
        Me.OptimizeCapItem.Size = New System.Drawing.Size(388, 68)
        Me.OptimizeCapItem.Text = "Optimize Cap"
        '
        'FRM_DrawPlanNew
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowOnly
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Controls.Add(Me.StagesTabs)
        Me.Controls.Add(Me.DragPicture)
        Me.Controls.Add(Me.CoordinateStatusBar)
        Me.Controls.Add(Me.InputBox)
        Me.Name = "FRM_DrawPlanNew"
        Me.Size = New System.Drawing.Size(2318, 2321)
        Me.PlanContextMenu.ResumeLayout(False)
        Me.CopyContextMenu.ResumeLayout(False)
        CType(Me.DragPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StagesTabs.ResumeLayout(False)
        CType(Me.StagePanel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.XCoordPanel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.YCoordPanel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DistancePanel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MessagePanel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ModePanel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.InfoPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PlanContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ActivateMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeactivateMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CopyMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DragPicture As System.Windows.Forms.PictureBox
    Friend WithEvents StagesTabs As System.Windows.Forms.TabControl
    Friend WithEvents StageTab As System.Windows.Forms.TabPage
    Friend WithEvents CoordinateStatusBar As System.Windows.Forms.StatusBar
    Friend WithEvents StagePanel As System.Windows.Forms.StatusBarPanel
    Friend WithEvents XCoordPanel As System.Windows.Forms.StatusBarPanel
    Friend WithEvents YCoordPanel As System.Windows.Forms.StatusBarPanel
    Friend WithEvents DistancePanel As System.Windows.Forms.StatusBarPanel
    Friend WithEvents MessagePanel As System.Windows.Forms.StatusBarPanel
    Friend WithEvents ReservedPanel As System.Windows.Forms.StatusBarPanel
    Friend WithEvents InfoPanel As System.Windows.Forms.StatusBarPanel
    Friend WithEvents InputBox As System.Windows.Forms.MaskedTextBox
    Friend WithEvents ModePanel As System.Windows.Forms.StatusBarPanel
    Friend WithEvents PlanMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents ActivateSupportItem As System.Windows.Forms.MenuItem
    Friend WithEvents DeactivateSupportItem As System.Windows.Forms.MenuItem
    Friend WithEvents SupportsMenu As System.Windows.Forms.MenuItem
    Friend WithEvents StageMenu As System.Windows.Forms.MenuItem
    Friend WithEvents ActivateMenu As System.Windows.Forms.MenuItem
    Friend WithEvents ActivateFromStageItem As System.Windows.Forms.MenuItem
    Friend WithEvents DeactivateFromStageItem As System.Windows.Forms.MenuItem
    Friend WithEvents BeforeStageMenu As System.Windows.Forms.MenuItem
    Friend WithEvents ActivateBeforeStageItem As System.Windows.Forms.MenuItem
    Friend WithEvents DeactivateBeforeStageItem As System.Windows.Forms.MenuItem
    Friend WithEvents AllStagesMenu As System.Windows.Forms.MenuItem
    Friend WithEvents ActivateAllStagesItem As System.Windows.Forms.MenuItem
    Friend WithEvents DeactivateAllStagesItem As System.Windows.Forms.MenuItem
    Friend WithEvents SpareMenuItemOne As System.Windows.Forms.MenuItem
    Friend WithEvents SpareMenuItemTwo As System.Windows.Forms.MenuItem
    Friend WithEvents SpareMenuItemThree As System.Windows.Forms.MenuItem
    Friend WithEvents ActivateSupportPreviousItem As System.Windows.Forms.MenuItem
    Friend WithEvents DeactivateSupportPreviousItem As System.Windows.Forms.MenuItem
    Friend WithEvents OptimizeCapItem As System.Windows.Forms.ToolStripMenuItem

End Class
