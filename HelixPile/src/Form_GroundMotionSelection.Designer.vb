<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_GroundMotionSelection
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
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend1 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Me.MainGroup = New System.Windows.Forms.GroupBox()
        Me.ChartGroup = New System.Windows.Forms.GroupBox()
        Me.MotionChart = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.IntervalGroup = New System.Windows.Forms.GroupBox()
        Me.IntervalLabel = New System.Windows.Forms.Label()
        Me.IntervalCombo = New System.Windows.Forms.ComboBox()
        Me.InputGroup = New System.Windows.Forms.GroupBox()
        Me.ParametersGroup = New System.Windows.Forms.GroupBox()
        Me.GmsCountLabel = New System.Windows.Forms.Label()
        Me.GmsCountBox = New System.Windows.Forms.TextBox()
        Me.IntervalCountLabel = New System.Windows.Forms.Label()
        Me.IntervalCountBox = New System.Windows.Forms.TextBox()
        Me.LastPgaLabel = New System.Windows.Forms.Label()
        Me.FirstPgaLabel = New System.Windows.Forms.Label()
        Me.LastPgaBox = New System.Windows.Forms.TextBox()
        Me.FirstPgaBox = New System.Windows.Forms.TextBox()
        Me.BuildSpectrumButton = New System.Windows.Forms.Button()
        Me.TabGroup = New System.Windows.Forms.GroupBox()
        Me.DataTabs = New System.Windows.Forms.TabControl()
        Me.SpectrumTab = New System.Windows.Forms.TabPage()
        Me.RadioGroup = New System.Windows.Forms.GroupBox()
        Me.FirstOptionRadio = New System.Windows.Forms.RadioButton()
        Me.SecondOptionRadio = New System.Windows.Forms.RadioButton()
        Me.SelectionGroup = New System.Windows.Forms.GroupBox()
        Me.CategoryCombo = New System.Windows.Forms.ComboBox()
        Me.TypeCombo = New System.Windows.Forms.ComboBox()
        Me.CategoryLabel = New System.Windows.Forms.Label()
        Me.TypeLabel = New System.Windows.Forms.Label()
        Me.GridTab = New System.Windows.Forms.TabPage()
        Me.ResultsGrid = New System.Windows.Forms.DataGridView()
        Me.ButtonGroup = New System.Windows.Forms.GroupBox()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.MainGroup.SuspendLayout()
        Me.ChartGroup.SuspendLayout()
        CType(Me.MotionChart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.IntervalGroup.SuspendLayout()
        Me.InputGroup.SuspendLayout()
        Me.ParametersGroup.SuspendLayout()
        Me.TabGroup.SuspendLayout()
        Me.DataTabs.SuspendLayout()
        Me.SpectrumTab.SuspendLayout()
        Me.RadioGroup.SuspendLayout()
        Me.SelectionGroup.SuspendLayout()
        Me.GridTab.SuspendLayout()
        CType(Me.ResultsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ButtonGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainGroup
        '
        Me.MainGroup.Controls.Add(Me.ChartGroup)
        Me.MainGroup.Controls.Add(Me.InputGroup)
        Me.MainGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainGroup.Location = New System.Drawing.Point(0, 0)
        Me.MainGroup.Name = "dxr"
        Me.MainGroup.Size = New System.Drawing.Size(3286, 3226)
        Me.MainGroup.TabIndex = 0
        Me.MainGroup.TabStop = False
        '
        'ChartGroup
        '
        Me.ChartGroup.Controls.Add(Me.MotionChart)
        Me.ChartGroup.Controls.Add(Me.IntervalGroup)
        Me.ChartGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ChartGroup.Location = New System.Drawing.Point(382, 27)
        Me.ChartGroup.Name = "dxs"
        Me.ChartGroup.Size = New System.Drawing.Size(2639, 800)
        Me.ChartGroup.TabIndex = 2
        Me.ChartGroup.TabStop = False
        Me.ChartGroup.Text = "Estimation of the Response Spectrum"
        '
        'MotionChart
        '
        Me.MotionChart.BackColor = System.Drawing.SystemColors.Window
        ChartArea1.AxisX.MajorGrid.Enabled = False
        ChartArea1.AxisY.MajorGrid.Enabled = False
        ChartArea1.AxisY.MajorTickMark.Enabled = False
        ChartArea1.BorderDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Solid
        ChartArea1.Name = "ChartArea1"
        Me.MotionChart.ChartAreas.Add(ChartArea1)
        Me.MotionChart.Dock = System.Windows.Forms.DockStyle.Fill
        Legend1.BorderColor = System.Drawing.Color.Black
        Legend1.DockedToChartArea = "ChartArea1"
        Legend1.Name = "Legend1"
        Me.MotionChart.Legends.Add(Legend1)
        Me.MotionChart.Location = New System.Drawing.Point(3, 27)
        Me.MotionChart.Name = "Chart1"
        Me.MotionChart.Size = New System.Drawing.Size(3287, 810)
        Me.MotionChart.TabIndex = 1
        Me.MotionChart.Text = "Chart1"
        '
        'IntervalGroup
        '
        Me.IntervalGroup.Controls.Add(Me.IntervalLabel)
        Me.IntervalGroup.Controls.Add(Me.IntervalCombo)
        Me.IntervalGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.IntervalGroup.Enabled = False
        Me.IntervalGroup.Location = New System.Drawing.Point(3, 2242)
        Me.IntervalGroup.Name = "dyj"
        Me.IntervalGroup.Size = New System.Drawing.Size(3287, 174)
        Me.IntervalGroup.TabIndex = 2
        Me.IntervalGroup.TabStop = False
        '
        'IntervalLabel
        '
        Me.IntervalLabel.AutoSize = True
        Me.IntervalLabel.Location = New System.Drawing.Point(3268, 66)
        Me.IntervalLabel.Name = "dyk"
        Me.IntervalLabel.Size = New System.Drawing.Size(1582, 24)
        Me.IntervalLabel.TabIndex = 3
        Me.IntervalLabel.Text = "Acceleration spectrum is indicative"
        '
        'IntervalCombo
        '
        Me.IntervalCombo.Dock = System.Windows.Forms.DockStyle.Right
        Me.IntervalCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.IntervalCombo.FormattingEnabled = True
        Me.IntervalCombo.Location = New System.Drawing.Point(3288, 27)
        Me.IntervalCombo.Name = "dyl"
        Me.IntervalCombo.Size = New System.Drawing.Size(287, 67)
        Me.IntervalCombo.TabIndex = 1
        '
        'InputGroup
        '
        Me.InputGroup.Controls.Add(Me.ParametersGroup)
        Me.InputGroup.Controls.Add(Me.TabGroup)
        Me.InputGroup.Dock = System.Windows.Forms.DockStyle.Left
        Me.InputGroup.Location = New System.Drawing.Point(3, 27)
        Me.InputGroup.Name = "dxt"
        Me.InputGroup.Size = New System.Drawing.Size(169, 800)
        Me.InputGroup.TabIndex = 1
        Me.InputGroup.TabStop = False
        Me.InputGroup.Text = "Data for the estimation of the Response Spectrum"
        '
        'ParametersGroup
        '
        Me.ParametersGroup.Controls.Add(Me.GmsCountLabel)
        Me.ParametersGroup.Controls.Add(Me.GmsCountBox)
        Me.ParametersGroup.Controls.Add(Me.IntervalCountLabel)
        Me.ParametersGroup.Controls.Add(Me.IntervalCountBox)
        Me.ParametersGroup.Controls.Add(Me.LastPgaLabel)
        Me.ParametersGroup.Controls.Add(Me.FirstPgaLabel)
        Me.ParametersGroup.Controls.Add(Me.LastPgaBox)
        Me.ParametersGroup.Controls.Add(Me.FirstPgaBox)
        Me.ParametersGroup.Controls.Add(Me.BuildSpectrumButton)
        Me.ParametersGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ParametersGroup.Location = New System.Drawing.Point(3, 353)
        Me.ParametersGroup.Name = "dxz"
        Me.ParametersGroup.Size = New System.Drawing.Size(381, 1518)
        Me.ParametersGroup.TabIndex = 2
        Me.ParametersGroup.TabStop = False
        '
        'GmsCountLabel
        '
        Me.GmsCountLabel.AutoSize = True
        Me.GmsCountLabel.Location = New System.Drawing.Point(71, 871)
        Me.GmsCountLabel.Name = "dya"
        Me.GmsCountLabel.Size = New System.Drawing.Size(364, 24)
        Me.GmsCountLabel.TabIndex = 21
        Me.GmsCountLabel.Text = "Number of GMs per Interval:"
        '
        'GmsCountBox
        '
        Me.GmsCountBox.Location = New System.Drawing.Point(360, 45)
        Me.GmsCountBox.Name = "dyb"
        Me.GmsCountBox.Size = New System.Drawing.Size(172, 42)
        Me.GmsCountBox.TabIndex = 20
        '
        'IntervalCountLabel
        '
        Me.IntervalCountLabel.AutoSize = True
        Me.IntervalCountLabel.Location = New System.Drawing.Point(71, 332)
        Me.IntervalCountLabel.Name = "dyc"
        Me.IntervalCountLabel.Size = New System.Drawing.Size(291, 72)
        Me.IntervalCountLabel.TabIndex = 19
        Me.IntervalCountLabel.Text = "Spectral Acceleration Correspondent to 4.0 sec:"
        '
        'IntervalCountBox
        '
        Me.IntervalCountBox.Location = New System.Drawing.Point(786, 331)
        Me.IntervalCountBox.Name = "dyd"
        Me.IntervalCountBox.Size = New System.Drawing.Size(334, 42)
        Me.IntervalCountBox.TabIndex = 18
        '
        'LastPgaLabel
        '
        Me.LastPgaLabel.AutoSize = True
        Me.LastPgaLabel.Location = New System.Drawing.Point(75, 260)
        Me.LastPgaLabel.Name = "dye"
        Me.LastPgaLabel.Size = New System.Drawing.Size(293, 24)
        Me.LastPgaLabel.TabIndex = 17
        Me.LastPgaLabel.Text = "Spectral Acceleration for the PGA:"
        '
        'FirstPgaLabel
        '
        Me.FirstPgaLabel.AutoSize = True
        Me.FirstPgaLabel.Location = New System.Drawing.Point(75, 67)
        Me.FirstPgaLabel.Name = "dyf"
        Me.FirstPgaLabel.Size = New System.Drawing.Size(306, 24)
        Me.FirstPgaLabel.TabIndex = 16
        Me.FirstPgaLabel.Text = "Peak Ground Acceleration (g)"
        '
        'LastPgaBox
        '
        Me.LastPgaBox.Location = New System.Drawing.Point(786, 258)
        Me.LastPgaBox.Name = "dyg"
        Me.LastPgaBox.Size = New System.Drawing.Size(334, 42)
        Me.LastPgaBox.TabIndex = 4
        '
        'FirstPgaBox
        '
        Me.FirstPgaBox.Location = New System.Drawing.Point(786, 28)
        Me.FirstPgaBox.Name = "dyh"
        Me.FirstPgaBox.Size = New System.Drawing.Size(334, 42)
        Me.FirstPgaBox.TabIndex = 3
        '
        'BuildSpectrumButton
        '
        Me.BuildSpectrumButton.Location = New System.Drawing.Point(72, 1083)
        Me.BuildSpectrumButton.Name = "dyi"
        Me.BuildSpectrumButton.Size = New System.Drawing.Size(1088, 42)
        Me.BuildSpectrumButton.TabIndex = 2
        Me.BuildSpectrumButton.Text = "Estimation of the Response Spectrum"
        Me.BuildSpectrumButton.UseVisualStyleBackColor = True
        '
        'TabGroup
        '
        Me.TabGroup.Controls.Add(Me.DataTabs)
        Me.TabGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.TabGroup.Location = New System.Drawing.Point(3, 27)
        Me.TabGroup.Name = "dxy"
        Me.TabGroup.Size = New System.Drawing.Size(381, 1071)
        Me.TabGroup.TabIndex = 3
        Me.TabGroup.TabStop = False
        Me.TabGroup.Text = "Information of available Ground motions"
        '
        'DataTabs
        '
        Me.DataTabs.Appearance = System.Windows.Forms.TabAppearance.FlatButtons
        Me.DataTabs.Controls.Add(Me.SpectrumTab)
        Me.DataTabs.Controls.Add(Me.GridTab)
        Me.DataTabs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataTabs.Location = New System.Drawing.Point(3, 27)
        Me.DataTabs.Name = "dym"
        Me.DataTabs.SelectedIndex = 0
        Me.DataTabs.Size = New System.Drawing.Size(373, 1553)
        Me.DataTabs.TabIndex = 0
        '
        'SpectrumTab
        '
        Me.SpectrumTab.Controls.Add(Me.RadioGroup)
        Me.SpectrumTab.Controls.Add(Me.SelectionGroup)
        Me.SpectrumTab.Location = New System.Drawing.Point(4, 71)
        Me.SpectrumTab.Name = "dyn"
        Me.SpectrumTab.Padding = New System.Windows.Forms.Padding(3)
        Me.SpectrumTab.Size = New System.Drawing.Size(875, 437)
        Me.SpectrumTab.TabIndex = 0
        Me.SpectrumTab.Text = "Definition"
        Me.SpectrumTab.UseVisualStyleBackColor = True
        '
        'RadioGroup
        '
        Me.RadioGroup.Controls.Add(Me.FirstOptionRadio)
        Me.RadioGroup.Controls.Add(Me.SecondOptionRadio)
        Me.RadioGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.RadioGroup.Location = New System.Drawing.Point(3, 900)
        Me.RadioGroup.Name = "dyv"
        Me.RadioGroup.Size = New System.Drawing.Size(1520, 307)
        Me.RadioGroup.TabIndex = 4
        Me.RadioGroup.TabStop = False
        Me.RadioGroup.Text = "Soil Type"
        '
        'FirstOptionRadio
        '
        Me.FirstOptionRadio.AutoSize = True
        Me.FirstOptionRadio.Location = New System.Drawing.Point(24, 73)
        Me.FirstOptionRadio.Name = "dyw"
        Me.FirstOptionRadio.Size = New System.Drawing.Size(433, 76)
        Me.FirstOptionRadio.TabIndex = 25
        Me.FirstOptionRadio.Text = "Soil Class A(Rock)"
        Me.FirstOptionRadio.UseVisualStyleBackColor = True
        '
        'SecondOptionRadio
        '
        Me.SecondOptionRadio.AutoSize = True
        Me.SecondOptionRadio.Location = New System.Drawing.Point(24, 286)
        Me.SecondOptionRadio.Name = "dyx"
        Me.SecondOptionRadio.Size = New System.Drawing.Size(38, 76)
        Me.SecondOptionRadio.TabIndex = 24
        Me.SecondOptionRadio.Text = "C"
        Me.SecondOptionRadio.UseVisualStyleBackColor = True
        '
        'SelectionGroup
        '
        Me.SelectionGroup.Controls.Add(Me.CategoryCombo)
        Me.SelectionGroup.Controls.Add(Me.TypeCombo)
        Me.SelectionGroup.Controls.Add(Me.CategoryLabel)
        Me.SelectionGroup.Controls.Add(Me.TypeLabel)
        Me.SelectionGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SelectionGroup.Location = New System.Drawing.Point(3, 3)
        Me.SelectionGroup.Name = "dyp"
        Me.SelectionGroup.Size = New System.Drawing.Size(1520, 328)
        Me.SelectionGroup.TabIndex = 3
        Me.SelectionGroup.TabStop = False
        '
        'CategoryCombo
        '
        Me.CategoryCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CategoryCombo.FormattingEnabled = True
        Me.CategoryCombo.Items.AddRange(New Object() {"type 1", "type 2A", "type 2B", "type 3"})
        Me.CategoryCombo.Location = New System.Drawing.Point(297, 304)
        Me.CategoryCombo.Name = "dyq"
        Me.CategoryCombo.Size = New System.Drawing.Size(390, 67)
        Me.CategoryCombo.TabIndex = 23
        '
        'TypeCombo
        '
        Me.TypeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TypeCombo.FormattingEnabled = True
        Me.TypeCombo.Items.AddRange(New Object() {"ELE", "ELS", "DesignB", "DesignC"})
        Me.TypeCombo.Location = New System.Drawing.Point(364, 14)
        Me.TypeCombo.Name = "dyr"
        Me.TypeCombo.Size = New System.Drawing.Size(390, 67)
        Me.TypeCombo.TabIndex = 22
        '
        'CategoryLabel
        '
        Me.CategoryLabel.AutoSize = True
        Me.CategoryLabel.Location = New System.Drawing.Point(26, 174)
        Me.CategoryLabel.Name = "dys"
        Me.CategoryLabel.Size = New System.Drawing.Size(290, 72)
        Me.CategoryLabel.TabIndex = 17
        Me.CategoryLabel.Text = "12.2.5.3 Ground type is not available.Residual Value at 1.3s:"
        '
        'TypeLabel
        '
        Me.TypeLabel.AutoSize = True
        Me.TypeLabel.Location = New System.Drawing.Point(66, 67)
        Me.TypeLabel.Name = "dyt"
        Me.TypeLabel.Size = New System.Drawing.Size(301, 24)
        Me.TypeLabel.TabIndex = 16
        Me.TypeLabel.Text = "Top Limit of Nearfault Base:"
        '
        'GridTab
        '
        Me.GridTab.Controls.Add(Me.ResultsGrid)
        Me.GridTab.Location = New System.Drawing.Point(4, 71)
        Me.GridTab.Name = "dyo"
        Me.GridTab.Padding = New System.Windows.Forms.Padding(3)
        Me.GridTab.Size = New System.Drawing.Size(875, 437)
        Me.GridTab.TabIndex = 1
        Me.GridTab.Text = "Included Spectra"
        Me.GridTab.UseVisualStyleBackColor = True
        '
        'ResultsGrid
        '
        Me.ResultsGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ResultsGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResultsGrid.Location = New System.Drawing.Point(3, 3)
        Me.ResultsGrid.Name = "dyu"
        Me.ResultsGrid.Size = New System.Drawing.Size(1520, 328)
        Me.ResultsGrid.TabIndex = 1
        '
        'ButtonGroup
        '
        Me.ButtonGroup.Controls.Add(Me.CancelButton)
        Me.ButtonGroup.Controls.Add(Me.OkButton)
        Me.ButtonGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonGroup.Location = New System.Drawing.Point(0, 3226)
        Me.ButtonGroup.Name = "dxu"
        Me.ButtonGroup.Size = New System.Drawing.Size(3286, 390)
        Me.ButtonGroup.TabIndex = 0
        Me.ButtonGroup.TabStop = False
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(369, 66)
        Me.CancelButton.Name = "Cancel"
        Me.CancelButton.Size = New System.Drawing.Size(379, 69)
        Me.CancelButton.TabIndex = 0
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(2073, 66)
        Me.OkButton.Name = "Ok"
        Me.OkButton.Size = New System.Drawing.Size(379, 69)
        Me.OkButton.TabIndex = 1
        Me.OkButton.Text = "Ok"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'Form_GroundMotionSelection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(3286, 355)
        Me.Controls.Add(Me.MainGroup)
        Me.Controls.Add(Me.ButtonGroup)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "Form_GroundMotionSelection"
        Me.ShowIcon = False
        Me.Text = "Ground Motion Selection"
        Me.MainGroup.ResumeLayout(False)
        Me.ChartGroup.ResumeLayout(False)
        CType(Me.MotionChart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.IntervalGroup.ResumeLayout(False)
        Me.IntervalGroup.PerformLayout()
        Me.InputGroup.ResumeLayout(False)
        Me.ParametersGroup.ResumeLayout(False)
        Me.ParametersGroup.PerformLayout()
        Me.TabGroup.ResumeLayout(False)
        Me.DataTabs.ResumeLayout(False)
        Me.SpectrumTab.ResumeLayout(False)
        Me.RadioGroup.ResumeLayout(False)
        Me.RadioGroup.PerformLayout()
        Me.SelectionGroup.ResumeLayout(False)
        Me.SelectionGroup.PerformLayout()
        Me.GridTab.ResumeLayout(False)
        CType(Me.ResultsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ButtonGroup.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents MainGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ChartGroup As System.Windows.Forms.GroupBox
    Friend WithEvents InputGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonGroup As System.Windows.Forms.GroupBox
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents MotionChart As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents TabGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ParametersGroup As System.Windows.Forms.GroupBox
    Friend WithEvents GmsCountLabel As System.Windows.Forms.Label
    Friend WithEvents GmsCountBox As System.Windows.Forms.TextBox
    Friend WithEvents IntervalCountLabel As System.Windows.Forms.Label
    Friend WithEvents IntervalCountBox As System.Windows.Forms.TextBox
    Friend WithEvents LastPgaLabel As System.Windows.Forms.Label
    Friend WithEvents FirstPgaLabel As System.Windows.Forms.Label
    Friend WithEvents LastPgaBox As System.Windows.Forms.TextBox
    Friend WithEvents FirstPgaBox As System.Windows.Forms.TextBox
    Friend WithEvents BuildSpectrumButton As System.Windows.Forms.Button
    Friend WithEvents IntervalGroup As System.Windows.Forms.GroupBox
    Friend WithEvents IntervalLabel As System.Windows.Forms.Label
    Friend WithEvents IntervalCombo As System.Windows.Forms.ComboBox
    Private WithEvents DataTabs As System.Windows.Forms.TabControl
    Friend WithEvents SpectrumTab As System.Windows.Forms.TabPage
    Friend WithEvents GridTab As System.Windows.Forms.TabPage
    Friend WithEvents SelectionGroup As System.Windows.Forms.GroupBox
    Friend WithEvents CategoryCombo As System.Windows.Forms.ComboBox
    Friend WithEvents TypeCombo As System.Windows.Forms.ComboBox
    Friend WithEvents CategoryLabel As System.Windows.Forms.Label
    Friend WithEvents TypeLabel As System.Windows.Forms.Label
    Friend WithEvents ResultsGrid As System.Windows.Forms.DataGridView
    Friend WithEvents RadioGroup As System.Windows.Forms.GroupBox
    Friend WithEvents FirstOptionRadio As System.Windows.Forms.RadioButton
    Friend WithEvents SecondOptionRadio As System.Windows.Forms.RadioButton
End Class
