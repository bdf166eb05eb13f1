<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_3DVIEW
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Me.StageTabs = New System.Windows.Forms.TabControl()
        Me.ContentPage = New System.Windows.Forms.TabPage()
        Me.BottomStatusBar = New System.Windows.Forms.StatusBar()
        Me.PositionPanel = New System.Windows.Forms.StatusBarPanel()
        Me.UnitsPanel = New System.Windows.Forms.StatusBarPanel()
        Me.ScalePanel = New System.Windows.Forms.StatusBarPanel()
        Me.MessagePanel = New System.Windows.Forms.StatusBarPanel()
        Me.ProgressPanel = New System.Windows.Forms.StatusBarPanel()
        Me.HintPanel = New System.Windows.Forms.StatusBarPanel()
        Me.InfoPanel = New System.Windows.Forms.StatusBarPanel()
        Me.PileDataBox = New System.Windows.Forms.MaskedTextBox()
        Me.Viewport = New OpenTK.GLControl(New OpenTK.Graphics.GraphicsMode(CType(32, Global.OpenTK.Graphics.ColorFormat), 16, 0, 0))
        Me.RenderTimer = New System.Windows.Forms.Timer(Me.components)
        Me.StageTabs.SuspendLayout()
        CType(Me.PositionPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UnitsPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ScalePanel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MessagePanel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProgressPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HintPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.InfoPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'StageTabs
        '
        Me.StageTabs.Controls.Add(Me.ContentPage)
        Me.StageTabs.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.StageTabs.HotTrack = True
        Me.StageTabs.Location = New System.Drawing.Point(0, 2224)
        Me.StageTabs.Name = "StageTabs"
        Me.StageTabs.SelectedIndex = 0
        Me.StageTabs.Size = New System.Drawing.Size(2225, 67)
        Me.StageTabs.TabIndex = 70
        '
        'ContentPage
        '
        Me.ContentPage.Location = New System.Drawing.Point(4, 68)
        Me.ContentPage.Name = "ContentPage"
        Me.ContentPage.Padding = New System.Windows.Forms.Padding(3)
        Me.ContentPage.Size = New System.Drawing.Size(2096, 0)
        Me.ContentPage.TabIndex = 0
        Me.ContentPage.Text = "Stage 1"
        Me.ContentPage.UseVisualStyleBackColor = True
        '
        'BottomStatusBar
        '
        Me.BottomStatusBar.Location = New System.Drawing.Point(0, 898)
        Me.BottomStatusBar.Name = "BottomStatusBar"
        Me.BottomStatusBar.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.PositionPanel, Me.UnitsPanel, Me.ScalePanel, Me.MessagePanel, Me.ProgressPanel, Me.HintPanel, Me.InfoPanel})
        Me.BottomStatusBar.ShowPanels = True
        Me.BottomStatusBar.Size = New System.Drawing.Size(2225, 42)
        Me.BottomStatusBar.SizingGrip = False
        Me.BottomStatusBar.TabIndex = 71
        '
        'PositionPanel
        '
        Me.PositionPanel.Name = "PositionPanel"
        Me.PositionPanel.Width = 295
        '
        'UnitsPanel
        '
        Me.UnitsPanel.Name = "UnitsPanel"
        Me.UnitsPanel.Text = "X"
        Me.UnitsPanel.Width = 290
        '
        'ScalePanel
        '
        Me.ScalePanel.Name = "ScalePanel"
        Me.ScalePanel.Text = "Y"
        Me.ScalePanel.Width = 290
        '
        'MessagePanel
        '
        Me.MessagePanel.Name = "MessagePanel"
        Me.MessagePanel.Width = 1589
        '
        'ProgressPanel
        '
        Me.ProgressPanel.Name = "ProgressPanel"
        Me.ProgressPanel.Width = 831
        '
        'HintPanel
        '
        Me.HintPanel.MinWidth = 76
        Me.HintPanel.Name = "HintPanel"
        Me.HintPanel.Width = 364
        '
        'InfoPanel
        '
        Me.InfoPanel.MinWidth = 42
        Me.InfoPanel.Name = "InfoPanel"
        Me.InfoPanel.Text = "Result"
        Me.InfoPanel.Width = 290
        '
        'PileDataBox
        '
        Me.PileDataBox.BackColor = System.Drawing.Color.White
        Me.PileDataBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PileDataBox.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PileDataBox.Location = New System.Drawing.Point(0, 2116)
        Me.PileDataBox.Margin = New System.Windows.Forms.Padding(0)
        Me.PileDataBox.Name = "PileDataBox"
        Me.PileDataBox.Size = New System.Drawing.Size(2225, 42)
        Me.PileDataBox.TabIndex = 72
        '
        'Viewport
        '
        Me.Viewport.BackColor = System.Drawing.Color.White
        Me.Viewport.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Viewport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Viewport.Location = New System.Drawing.Point(0, 0)
        Me.Viewport.Name = "Viewport"
        Me.Viewport.Size = New System.Drawing.Size(2225, 2224)
        Me.Viewport.TabIndex = 73
        Me.Viewport.VSync = False
        '
        'FRM_3DVIEW
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Viewport)
        Me.Controls.Add(Me.StageTabs)
        Me.Controls.Add(Me.BottomStatusBar)
        Me.Controls.Add(Me.PileDataBox)
        Me.Name = "FRM_3DVIEW"
        Me.Size = New System.Drawing.Size(2225, 1078)
        Me.StageTabs.ResumeLayout(False)
        CType(Me.PositionPanel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UnitsPanel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ScalePanel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MessagePanel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProgressPanel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HintPanel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.InfoPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StageTabs As System.Windows.Forms.TabControl
    Friend WithEvents ContentPage As System.Windows.Forms.TabPage
    Friend WithEvents BottomStatusBar As System.Windows.Forms.StatusBar
    Friend WithEvents PositionPanel As System.Windows.Forms.StatusBarPanel
    Friend WithEvents UnitsPanel As System.Windows.Forms.StatusBarPanel
    Friend WithEvents ScalePanel As System.Windows.Forms.StatusBarPanel
    Friend WithEvents MessagePanel As System.Windows.Forms.StatusBarPanel
    Friend WithEvents ProgressPanel As System.Windows.Forms.StatusBarPanel
    Friend WithEvents HintPanel As System.Windows.Forms.StatusBarPanel
    Friend WithEvents InfoPanel As System.Windows.Forms.StatusBarPanel
    Friend WithEvents PileDataBox As System.Windows.Forms.MaskedTextBox
    Friend WithEvents Viewport As OpenTK.GLControl = New OpenTK.GLControl(New OpenTK.Graphics.GraphicsMode(New OpenTK.Graphics.ColorFormat(32), 16, 0, 4, New OpenTK.Graphics.ColorFormat(0), 2))
    Friend WithEvents RenderTimer As System.Windows.Forms.Timer
End Class
