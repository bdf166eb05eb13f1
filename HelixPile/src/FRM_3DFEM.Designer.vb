<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FRM_3DFEM
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.StageTabs = New System.Windows.Forms.TabControl()
        Me.ViewTab = New System.Windows.Forms.TabPage()
        Me.GraphicsView = New OpenTK.GLControl(New OpenTK.Graphics.GraphicsMode(32, 24, 8, 8))
        Me.RenderTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ControlPanel = New System.Windows.Forms.GroupBox()
        Me.LowerButton = New System.Windows.Forms.Button()
        Me.MiddleButton = New System.Windows.Forms.Button()
        Me.AddBeamButton = New System.Windows.Forms.Button()
        Me.RightClickMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SlabResultsItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StageTabs.SuspendLayout()
        Me.ControlPanel.SuspendLayout()
        Me.RightClickMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'StageTabs
        '
        Me.StageTabs.Controls.Add(Me.ViewTab)
        Me.StageTabs.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.StageTabs.HotTrack = True
        Me.StageTabs.Location = New System.Drawing.Point(0, 812)
        Me.StageTabs.Name = ""
        Me.StageTabs.SelectedIndex = 0
        Me.StageTabs.Size = New System.Drawing.Size(2225, 67)
        Me.StageTabs.TabIndex = 73
        '
        'ViewTab
        '
        Me.ViewTab.Location = New System.Drawing.Point(4, 68)
        Me.ViewTab.Name = ""
        Me.ViewTab.Padding = New System.Windows.Forms.Padding(3)
        Me.ViewTab.Size = New System.Drawing.Size(2096, 0)
        Me.ViewTab.TabIndex = 0
        Me.ViewTab.Text = ""
        Me.ViewTab.UseVisualStyleBackColor = True
        '
        'GraphicsView
        '
        Me.GraphicsView.BackColor = System.Drawing.Color.White
        Me.GraphicsView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.GraphicsView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GraphicsView.Location = New System.Drawing.Point(0, 0)
        Me.GraphicsView.Margin = New System.Windows.Forms.Padding(4)
        Me.GraphicsView.Name = ""
        Me.GraphicsView.Size = New System.Drawing.Size(2225, 812)
        Me.GraphicsView.TabIndex = 76
        Me.GraphicsView.VSync = False
        '
        'RenderTimer
        '
        '
        'ControlPanel
        '
        Me.ControlPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.ControlPanel.Controls.Add(Me.LowerButton)
        Me.ControlPanel.Controls.Add(Me.MiddleButton)
        Me.ControlPanel.Controls.Add(Me.AddBeamButton)
        Me.ControlPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.ControlPanel.Location = New System.Drawing.Point(4507, 0)
        Me.ControlPanel.Margin = New System.Windows.Forms.Padding(2)
        Me.ControlPanel.Name = ""
        Me.ControlPanel.Padding = New System.Windows.Forms.Padding(2)
        Me.ControlPanel.Size = New System.Drawing.Size(295, 812)
        Me.ControlPanel.TabIndex = 77
        Me.ControlPanel.TabStop = False
        '
        'LowerButton
        '
        Me.LowerButton.Location = New System.Drawing.Point(5, 309)
        Me.LowerButton.Name = ""
        Me.LowerButton.Size = New System.Drawing.Size(293, 258)
        Me.LowerButton.TabIndex = 2
        Me.LowerButton.Text = ""
        Me.LowerButton.UseVisualStyleBackColor = True
        '
        'MiddleButton
        '
        Me.MiddleButton.Location = New System.Drawing.Point(6, 292)
        Me.MiddleButton.Name = ""
        Me.MiddleButton.Size = New System.Drawing.Size(301, 258)
        Me.MiddleButton.TabIndex = 1
        Me.MiddleButton.Text = ""
        Me.MiddleButton.UseVisualStyleBackColor = True
        '
        'AddBeamButton
        '
        Me.AddBeamButton.Location = New System.Drawing.Point(5, 14)
        Me.AddBeamButton.Name = ""
        Me.AddBeamButton.Size = New System.Drawing.Size(293, 258)
        Me.AddBeamButton.TabIndex = 0
        Me.AddBeamButton.Text = ""
        Me.AddBeamButton.UseVisualStyleBackColor = True
        '
        'RightClickMenu
        '
        Me.RightClickMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SlabResultsItem})
        Me.RightClickMenu.Name = ""
        Me.RightClickMenu.Size = New System.Drawing.Size(900, 72)
        '
        'SlabResultsItem
        '
        Me.SlabResultsItem.Name = ""
        Me.SlabResultsItem.Size = New System.Drawing.Size(1582, 68)
        Me.SlabResultsItem.Text = ""
        '
        'FRM_3DFEM
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(11.0!, 28.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ControlPanel)
        Me.Controls.Add(Me.GraphicsView)
        Me.Controls.Add(Me.StageTabs)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = ""
        Me.Size = New System.Drawing.Size(2225, 1078)
        Me.StageTabs.ResumeLayout(False)
        Me.ControlPanel.ResumeLayout(False)
        Me.RightClickMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents StageTabs As TabControl
    Friend WithEvents ViewTab As TabPage
    Friend WithEvents GraphicsView As OpenTK.GLControl
    Friend WithEvents RenderTimer As Timer
    Friend WithEvents ControlPanel As GroupBox
    Friend WithEvents AddBeamButton As Button
    Friend WithEvents LowerButton As Button
    Friend WithEvents MiddleButton As Button
    Friend WithEvents RightClickMenu As ContextMenuStrip
    Friend WithEvents SlabResultsItem As ToolStripMenuItem
End Class
