Imports Elegant.Ui
Imports System.Drawing
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_HelicalTableResults
    Inherits System.Windows.Forms.Form

    'Form couvre la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.HeaderPanel = New Elegant.Ui.Panel()
        Me.SelectionGroup = New System.Windows.Forms.GroupBox()
        Me.PileCapPanel = New System.Windows.Forms.Panel()
        Me.PileCapComboBox = New System.Windows.Forms.ComboBox()
        Me.PileCapLabel = New System.Windows.Forms.Label()
        Me.PileComboBox = New System.Windows.Forms.ComboBox()
        Me.PileLabel = New System.Windows.Forms.Label()
        Me.StageComboBox = New System.Windows.Forms.ComboBox()
        Me.StageLabel = New System.Windows.Forms.Label()
        Me.SectionLabel = New System.Windows.Forms.Label()
        Me.DesignSectionComboBox = New System.Windows.Forms.ComboBox()
        Me.HeaderLabel = New System.Windows.Forms.Label()
        Me.TablesGroup = New System.Windows.Forms.GroupBox()
        Me.ResultTabs = New System.Windows.Forms.TabControl()
        Me.StressTab = New System.Windows.Forms.TabPage()
        Me.StressPointsGrid = New System.Windows.Forms.DataGridView()
        Me.LatTab = New System.Windows.Forms.TabPage()
        Me.LatGrid = New System.Windows.Forms.DataGridView()
        Me.GridContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CopyTableMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AxialTab = New System.Windows.Forms.TabPage()
        Me.AxialGrid = New System.Windows.Forms.DataGridView()
        Me.HeaderPanel.SuspendLayout()
        Me.SelectionGroup.SuspendLayout()
        Me.PileCapPanel.SuspendLayout()
        Me.TablesGroup.SuspendLayout()
        Me.ResultTabs.SuspendLayout()
        Me.StressTab.SuspendLayout()
        CType(Me.StressPointsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LatTab.SuspendLayout()
        CType(Me.LatGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GridContextMenu.SuspendLayout()
        Me.AxialTab.SuspendLayout()
        CType(Me.AxialGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'HeaderPanel
        '
        Me.HeaderPanel.Controls.Add(Me.SelectionGroup)
        Me.HeaderPanel.Controls.Add(Me.HeaderLabel)
        Me.HeaderPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeaderPanel.Location = New System.Drawing.Point(0, 0)
        Me.HeaderPanel.Name = ""
        Me.HeaderPanel.Size = New System.Drawing.Size(3362, 292)
        Me.HeaderPanel.TabIndex = 17
        Me.HeaderPanel.Text = ""
        '
        'SelectionGroup
        '
        Me.SelectionGroup.BackColor = System.Drawing.Color.Transparent
        Me.SelectionGroup.Controls.Add(Me.PileCapPanel)
        Me.SelectionGroup.Controls.Add(Me.StageComboBox)
        Me.SelectionGroup.Controls.Add(Me.StageLabel)
        Me.SelectionGroup.Controls.Add(Me.SectionLabel)
        Me.SelectionGroup.Controls.Add(Me.DesignSectionComboBox)
        Me.SelectionGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.SelectionGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(174, Byte), Integer))
        Me.SelectionGroup.Location = New System.Drawing.Point(0, 67)
        Me.SelectionGroup.Name = ""
        Me.SelectionGroup.Size = New System.Drawing.Size(3362, 257)
        Me.SelectionGroup.TabIndex = 3
        Me.SelectionGroup.TabStop = False
        '
        'PileCapPanel
        '
        Me.PileCapPanel.Controls.Add(Me.PileCapComboBox)
        Me.PileCapPanel.Controls.Add(Me.PileCapLabel)
        Me.PileCapPanel.Controls.Add(Me.PileComboBox)
        Me.PileCapPanel.Controls.Add(Me.PileLabel)
        Me.PileCapPanel.Location = New System.Drawing.Point(4542, 20)
        Me.PileCapPanel.Name = ""
        Me.PileCapPanel.Size = New System.Drawing.Size(806, 76)
        Me.PileCapPanel.TabIndex = 19
        '
        'PileCapComboBox
        '
        Me.PileCapComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PileCapComboBox.FormattingEnabled = True
        Me.PileCapComboBox.Location = New System.Drawing.Point(1084, 3)
        Me.PileCapComboBox.Name = ""
        Me.PileCapComboBox.Size = New System.Drawing.Size(415, 67)
        Me.PileCapComboBox.TabIndex = 22
        '
        'PileCapLabel
        '
        Me.PileCapLabel.Location = New System.Drawing.Point(345, 15)
        Me.PileCapLabel.Name = ""
        Me.PileCapLabel.Size = New System.Drawing.Size(173, 14)
        Me.PileCapLabel.TabIndex = 21
        Me.PileCapLabel.Text = "PileCap"
        Me.PileCapLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PileComboBox
        '
        Me.PileComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PileComboBox.FormattingEnabled = True
        Me.PileComboBox.Location = New System.Drawing.Point(298, 3)
        Me.PileComboBox.Name = ""
        Me.PileComboBox.Size = New System.Drawing.Size(415, 67)
        Me.PileComboBox.TabIndex = 20
        '
        'PileLabel
        '
        Me.PileLabel.Location = New System.Drawing.Point(22, 15)
        Me.PileLabel.Name = ""
        Me.PileLabel.Size = New System.Drawing.Size(173, 14)
        Me.PileLabel.TabIndex = 19
        Me.PileLabel.Text = "Group                 "
        Me.PileLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'StageComboBox
        '
        Me.StageComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.StageComboBox.FormattingEnabled = True
        Me.StageComboBox.Location = New System.Drawing.Point(425, 21)
        Me.StageComboBox.Name = ""
        Me.StageComboBox.Size = New System.Drawing.Size(427, 67)
        Me.StageComboBox.TabIndex = 18
        '
        'StageLabel
        '
        Me.StageLabel.Location = New System.Drawing.Point(1074, 22)
        Me.StageLabel.Name = ""
        Me.StageLabel.Size = New System.Drawing.Size(173, 14)
        Me.StageLabel.TabIndex = 17
        Me.StageLabel.Text = "Design Stage"
        Me.StageLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SectionLabel
        '
        Me.SectionLabel.Location = New System.Drawing.Point(15, 22)
        Me.SectionLabel.Name = ""
        Me.SectionLabel.Size = New System.Drawing.Size(359, 42)
        Me.SectionLabel.TabIndex = 15
        Me.SectionLabel.Text = "Design Section         "
        Me.SectionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DesignSectionComboBox
        '
        Me.DesignSectionComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DesignSectionComboBox.FormattingEnabled = True
        Me.DesignSectionComboBox.Location = New System.Drawing.Point(1089, 21)
        Me.DesignSectionComboBox.Name = ""
        Me.DesignSectionComboBox.Size = New System.Drawing.Size(373, 67)
        Me.DesignSectionComboBox.TabIndex = 2
        '
        'HeaderLabel
        '
        Me.HeaderLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(169, Byte), Integer))
        Me.HeaderLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.HeaderLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeaderLabel.Font = New System.Drawing.Font("Tahoma", 10.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HeaderLabel.Location = New System.Drawing.Point(0, 0)
        Me.HeaderLabel.Name = ""
        Me.HeaderLabel.Size = New System.Drawing.Size(3362, 67)
        Me.HeaderLabel.TabIndex = 0
        Me.HeaderLabel.Text = "HOSTING PROGRAM FOR STRESS POINTS RESULTS"
        Me.HeaderLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TablesGroup
        '
        Me.TablesGroup.Controls.Add(Me.ResultTabs)
        Me.TablesGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TablesGroup.Location = New System.Drawing.Point(0, 292)
        Me.TablesGroup.Name = ""
        Me.TablesGroup.Size = New System.Drawing.Size(3362, 826)
        Me.TablesGroup.TabIndex = 18
        Me.TablesGroup.TabStop = False
        Me.TablesGroup.Text = "Table of Results:"
        '
        'ResultTabs
        '
        Me.ResultTabs.Controls.Add(Me.StressTab)
        Me.ResultTabs.Controls.Add(Me.LatTab)
        Me.ResultTabs.Controls.Add(Me.AxialTab)
        Me.ResultTabs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResultTabs.Location = New System.Drawing.Point(3, 27)
        Me.ResultTabs.Margin = New System.Windows.Forms.Padding(2)
        Me.ResultTabs.Name = ""
        Me.ResultTabs.SelectedIndex = 0
        Me.ResultTabs.Size = New System.Drawing.Size(1381, 3140)
        Me.ResultTabs.TabIndex = 1
        '
        'StressTab
        '
        Me.StressTab.Controls.Add(Me.StressPointsGrid)
        Me.StressTab.Location = New System.Drawing.Point(15, 68)
        Me.StressTab.Margin = New System.Windows.Forms.Padding(2)
        Me.StressTab.Name = ""
        Me.StressTab.Padding = New System.Windows.Forms.Padding(2)
        Me.StressTab.Size = New System.Drawing.Size(5176, 3150)
        Me.StressTab.TabIndex = 0
        Me.StressTab.Text = "Stress Pts"
        Me.StressTab.UseVisualStyleBackColor = True
        '
        'StressPointsGrid
        '
        Me.StressPointsGrid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.StressPointsGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.StressPointsGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StressPointsGrid.Location = New System.Drawing.Point(2, 2)
        Me.StressPointsGrid.Name = ""
        Me.StressPointsGrid.Size = New System.Drawing.Size(5177, 1076)
        Me.StressPointsGrid.TabIndex = 0
        '
        'LatTab
        '
        Me.LatTab.Controls.Add(Me.LatGrid)
        Me.LatTab.Location = New System.Drawing.Point(15, 68)
        Me.LatTab.Margin = New System.Windows.Forms.Padding(2)
        Me.LatTab.Name = ""
        Me.LatTab.Padding = New System.Windows.Forms.Padding(2)
        Me.LatTab.Size = New System.Drawing.Size(5176, 3150)
        Me.LatTab.TabIndex = 1
        Me.LatTab.Text = "LAT (shear, moments)"
        Me.LatTab.UseVisualStyleBackColor = True
        '
        'LatGrid
        '
        Me.LatGrid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.LatGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.LatGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LatGrid.Location = New System.Drawing.Point(2, 2)
        Me.LatGrid.Name = ""
        Me.LatGrid.Size = New System.Drawing.Size(5177, 1076)
        Me.LatGrid.TabIndex = 1
        '
        'GridContextMenu
        '
        Me.GridContextMenu.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.GridContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyTableMenuItem})
        Me.GridContextMenu.Name = ""
        Me.GridContextMenu.Size = New System.Drawing.Size(63, 72)
        '
        'CopyTableMenuItem
        '
        Me.CopyTableMenuItem.Name = ""
        Me.CopyTableMenuItem.Size = New System.Drawing.Size(1068, 68)
        Me.CopyTableMenuItem.Text = "Copy Table"
        '
        'AxialTab
        '
        Me.AxialTab.Controls.Add(Me.AxialGrid)
        Me.AxialTab.Location = New System.Drawing.Point(15, 68)
        Me.AxialTab.Name = ""
        Me.AxialTab.Padding = New System.Windows.Forms.Padding(3)
        Me.AxialTab.Size = New System.Drawing.Size(5176, 3150)
        Me.AxialTab.TabIndex = 2
        Me.AxialTab.Text = "Axial Springs"
        Me.AxialTab.UseVisualStyleBackColor = True
        '
        'AxialGrid
        '
        Me.AxialGrid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.AxialGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.AxialGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AxialGrid.Location = New System.Drawing.Point(3, 3)
        Me.AxialGrid.Name = ""
        Me.AxialGrid.Size = New System.Drawing.Size(4596, 2138)
        Me.AxialGrid.TabIndex = 2
        '
        'FRM_HelicalTableResults
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(3362, 2074)
        Me.Controls.Add(Me.TablesGroup)
        Me.Controls.Add(Me.HeaderPanel)
        Me.MinimizeBox = False
        Me.Name = "FRM_HelicalTableResults"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Stress Points"
        Me.HeaderPanel.ResumeLayout(False)
        Me.SelectionGroup.ResumeLayout(False)
        Me.PileCapPanel.ResumeLayout(False)
        Me.TablesGroup.ResumeLayout(False)
        Me.ResultTabs.ResumeLayout(False)
        Me.StressTab.ResumeLayout(False)
        CType(Me.StressPointsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LatTab.ResumeLayout(False)
        CType(Me.LatGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GridContextMenu.ResumeLayout(False)
        Me.AxialTab.ResumeLayout(False)
        CType(Me.AxialGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents HeaderPanel As Elegant.Ui.Panel
    Friend WithEvents SelectionGroup As System.Windows.Forms.GroupBox
    Friend WithEvents StageComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents StageLabel As System.Windows.Forms.Label
    Friend WithEvents SectionLabel As System.Windows.Forms.Label
    Friend WithEvents DesignSectionComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents HeaderLabel As System.Windows.Forms.Label
    Friend WithEvents TablesGroup As System.Windows.Forms.GroupBox
    Friend WithEvents StressPointsGrid As System.Windows.Forms.DataGridView
    Friend WithEvents GridContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CopyTableMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResultTabs As System.Windows.Forms.TabControl
    Friend WithEvents StressTab As System.Windows.Forms.TabPage
    Friend WithEvents LatTab As System.Windows.Forms.TabPage
    Friend WithEvents LatGrid As System.Windows.Forms.DataGridView
    Friend WithEvents PileCapPanel As System.Windows.Forms.Panel
    Friend WithEvents PileCapComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents PileCapLabel As System.Windows.Forms.Label
    Friend WithEvents PileComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents PileLabel As System.Windows.Forms.Label
    Friend WithEvents AxialTab As System.Windows.Forms.TabPage
    Friend WithEvents AxialGrid As DataGridView
End Class
