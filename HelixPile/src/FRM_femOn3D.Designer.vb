<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FRM_femOn3D
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        components = New ComponentModel.Container()
        RenderTimer = New Timer(components)
        GraphicsCanvas = New OpenTK.GLControl()
        RunButton = New Button()
        ViewPanel = New GroupBox()
        ControlsPanel = New GroupBox()
        ResultsLabel = New Label()
        ResultsCombo = New ComboBox()
        ResultTypeLabel = New Label()
        ResultTypeCombo = New ComboBox()
        HideSoilCheck = New CheckBox()
        AnalysisButton = New Button()
        StageLabel = New Label()
        StageCombo = New ComboBox()
        HeaderLabel = New Label()
        FooterLabel = New Label()
        CursorLabel = New Label()
        LeftLabel = New Label()
        ViewPanel.SuspendLayout()
        ControlsPanel.SuspendLayout()
        SuspendLayout()
        ' 
        ' RenderTimer
        ' 
        ' 
        ' GraphicsCanvas
        ' 
        GraphicsCanvas.BackColor = Color.White
        GraphicsCanvas.BorderStyle = BorderStyle.FixedSingle
        GraphicsCanvas.Dock = DockStyle.Fill
        GraphicsCanvas.Location = New Point(3, 27)
        GraphicsCanvas.Margin = New Padding(15, 15, 15, 15)
        GraphicsCanvas.Name = "Glcontrol1"
        GraphicsCanvas.Size = New Size(848, 2318)
        GraphicsCanvas.TabIndex = 74
        GraphicsCanvas.VSync = False
        ' 
        ' RunButton
        ' 
        RunButton.Location = New Point(42, 66)
        RunButton.Name = "Button1"
        RunButton.Size = New Size(448, 73)
        RunButton.TabIndex = 75
        RunButton.Text = "Generate Mesh and Display"
        RunButton.UseVisualStyleBackColor = True
        ' 
        ' ViewPanel
        ' 
        ViewPanel.Controls.Add(LeftLabel)
        ViewPanel.Controls.Add(CursorLabel)
        ViewPanel.Controls.Add(FooterLabel)
        ViewPanel.Controls.Add(HeaderLabel)
        ViewPanel.Controls.Add(GraphicsCanvas)
        ViewPanel.Dock = DockStyle.Fill
        ViewPanel.Location = New Point(307, 1)
        ViewPanel.Name = "GroupBox2"
        ViewPanel.Size = New Size(3299, 3273)
        ViewPanel.TabIndex = 76
        ViewPanel.TabStop = False
        ViewPanel.Text = "GroupBox2"
        ' 
        ' ControlsPanel
        ' 
        ControlsPanel.Controls.Add(ResultsLabel)
        ControlsPanel.Controls.Add(ResultsCombo)
        ControlsPanel.Controls.Add(ResultTypeLabel)
        ControlsPanel.Controls.Add(ResultTypeCombo)
        ControlsPanel.Controls.Add(HideSoilCheck)
        ControlsPanel.Controls.Add(AnalysisButton)
        ControlsPanel.Controls.Add(StageLabel)
        ControlsPanel.Controls.Add(StageCombo)
        ControlsPanel.Controls.Add(RunButton)
        ControlsPanel.Dock = DockStyle.Left
        ControlsPanel.Location = New Point(0, 0)
        ControlsPanel.Name = "GroupBox1"
        ControlsPanel.Size = New Size(307, 3273)
        ControlsPanel.TabIndex = 43
        ControlsPanel.TabStop = False
        ControlsPanel.Text = "GroupBox1"
        ' 
        ' ResultsLabel
        ' 
        ResultsLabel.AutoSize = True
        ResultsLabel.Location = New Point(17, 802)
        ResultsLabel.Margin = New Padding(2, 0, 2, 0)
        ResultsLabel.Name = "Label7"
        ResultsLabel.Size = New Size(37, 24)
        ResultsLabel.TabIndex = 82
        ResultsLabel.Text = "Data"
        ' 
        ' ResultsCombo
        ' 
        ResultsCombo.DropDownStyle = ComboBoxStyle.DropDownList
        ResultsCombo.FormattingEnabled = True
        ResultsCombo.Location = New Point(312, 407)
        ResultsCombo.Margin = New Padding(2, 2, 2, 2)
        ResultsCombo.Name = "CbxResults"
        ResultsCombo.Size = New Size(292, 67)
        ResultsCombo.TabIndex = 81
        ' 
        ' ResultTypeLabel
        ' 
        ResultTypeLabel.AutoSize = True
        ResultTypeLabel.Location = New Point(15, 1360)
        ResultTypeLabel.Margin = New Padding(2, 0, 2, 0)
        ResultTypeLabel.Name = "Label6"
        ResultTypeLabel.Size = New Size(296, 24)
        ResultTypeLabel.TabIndex = 80
        ResultTypeLabel.Text = "Post-Process 3D Graphics"
        ' 
        ' ResultTypeCombo
        ' 
        ResultTypeCombo.DropDownStyle = ComboBoxStyle.DropDownList
        ResultTypeCombo.FormattingEnabled = True
        ResultTypeCombo.Items.AddRange(New Object() {"r", "cc", "Mnonlin"})
        ResultTypeCombo.Location = New Point(292, 399)
        ResultTypeCombo.Margin = New Padding(2, 2, 2, 2)
        ResultTypeCombo.Name = "CbxresultType"
        ResultTypeCombo.Size = New Size(312, 67)
        ResultTypeCombo.TabIndex = 79
        ' 
        ' HideSoilCheck
        ' 
        HideSoilCheck.AutoSize = True
        HideSoilCheck.Location = New Point(82, 61)
        HideSoilCheck.Margin = New Padding(2, 2, 2, 2)
        HideSoilCheck.Name = "Chk_hideSoil"
        HideSoilCheck.Size = New Size(332, 28)
        HideSoilCheck.TabIndex = 78
        HideSoilCheck.Text = "Fast mode: Hide soil"
        HideSoilCheck.UseVisualStyleBackColor = True
        ' 
        ' AnalysisButton
        ' 
        AnalysisButton.Location = New Point(42, 1082)
        AnalysisButton.Margin = New Padding(2, 2, 2, 2)
        AnalysisButton.Name = "Button2"
        AnalysisButton.Size = New Size(448, 73)
        AnalysisButton.TabIndex = 77
        AnalysisButton.Text = "Re-run Analysis && Post-Process"
        AnalysisButton.UseVisualStyleBackColor = True
        ' 
        ' StageLabel
        ' 
        StageLabel.AutoSize = True
        StageLabel.Location = New Point(20, 286)
        StageLabel.Margin = New Padding(2, 0, 2, 0)
        StageLabel.Name = "Label1"
        StageLabel.Size = New Size(81, 24)
        StageLabel.TabIndex = 43
        StageLabel.Text = "Build Stage"
        ' 
        ' StageCombo
        ' 
        StageCombo.DropDownStyle = ComboBoxStyle.DropDownList
        StageCombo.FormattingEnabled = True
        StageCombo.Location = New Point(306, 342)
        StageCombo.Margin = New Padding(2, 2, 2, 2)
        StageCombo.Name = "Cbx_stage"
        StageCombo.Size = New Size(290, 67)
        StageCombo.TabIndex = 76
        ' 
        ' HeaderLabel
        ' 
        HeaderLabel.AutoSize = True
        HeaderLabel.Location = New Point(14, 72)
        HeaderLabel.Name = "Label5"
        HeaderLabel.Size = New Size(389, 24)
        HeaderLabel.TabIndex = 75
        HeaderLabel.Text = "Drag Graphics: Left-Click and move in any direction"
        ' 
        ' FooterLabel
        ' 
        FooterLabel.AutoSize = True
        FooterLabel.Location = New Point(14, 174)
        FooterLabel.Name = "Label4"
        FooterLabel.Size = New Size(350, 24)
        FooterLabel.TabIndex = 76
        FooterLabel.Text = "Rotate Graphics: Right-Click and Drag"
        ' 
        ' CursorLabel
        ' 
        CursorLabel.AutoSize = True
        CursorLabel.Location = New Point(34, 71)
        CursorLabel.Name = "Label3"
        CursorLabel.Size = New Size(257, 24)
        CursorLabel.TabIndex = 43
        CursorLabel.Text = "Roll Graphics: Middle Scroll"
        ' 
        ' LeftLabel
        ' 
        LeftLabel.AutoSize = True
        LeftLabel.Location = New Point(34, 174)
        LeftLabel.Name = "Label2"
        LeftLabel.Size = New Size(257, 24)
        LeftLabel.TabIndex = 77
        LeftLabel.Text = "Roll Graphics: Middle Scroll"
        ' 
        ' FRM_FEM3D
        ' 
        AutoScaleDimensions = New SizeF(11F, 24F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(4511, 3273)
        Controls.Add(ViewPanel)
        Controls.Add(ControlsPanel)
        Name = "FRM_FEM3D"
        Text = "FRM_FEM3D"
        ViewPanel.ResumeLayout(False)
        ViewPanel.PerformLayout()
        ControlsPanel.ResumeLayout(False)
        ControlsPanel.PerformLayout()
        ResumeLayout(False)
    End Sub

    Friend WithEvents RenderTimer As Timer
    Friend WithEvents GraphicsCanvas As OpenTK.GLControl
    Friend WithEvents RunButton As Button
    Friend WithEvents ViewPanel As GroupBox
    Friend WithEvents ControlsPanel As GroupBox
    Friend WithEvents StageLabel As Label
    Friend WithEvents StageCombo As ComboBox
    Friend WithEvents AnalysisButton As Button
    Friend WithEvents HideSoilCheck As CheckBox
    Friend WithEvents ResultTypeCombo As ComboBox
    Friend WithEvents ResultTypeLabel As Label
    Friend WithEvents ResultsCombo As ComboBox
    Friend WithEvents ResultsLabel As Label
    Friend WithEvents LeftLabel As Label
    Friend WithEvents CursorLabel As Label
    Friend WithEvents FooterLabel As Label
    Friend WithEvents HeaderLabel As Label
End Class
