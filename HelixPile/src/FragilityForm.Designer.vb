<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FragilityForm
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
        Dim ChartArea2 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend2 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Me.GroupBoxCharts = New System.Windows.Forms.GroupBox()
        Me.ChartRight = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.ChartLeft = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.GroupBoxSelection = New System.Windows.Forms.GroupBox()
        Me.LabelComponent = New System.Windows.Forms.Label()
        Me.location = New System.Windows.Forms.ComboBox()
        Me.LabelLocation = New System.Windows.Forms.Label()
        Me.ComboComponent = New System.Windows.Forms.ComboBox()
        Me.ComboLimitState = New System.Windows.Forms.ComboBox()
        Me.LabelLimitState = New System.Windows.Forms.Label()
        Me.GroupBoxCharts.SuspendLayout()
        CType(Me.ChartRight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ChartLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxSelection.SuspendLayout()
        Me.SuspendLayout()
        '
        'groupboxplot
        '
        Me.GroupBoxCharts.Controls.Add(Me.ChartRight)
        Me.GroupBoxCharts.Controls.Add(Me.ChartLeft)
        Me.GroupBoxCharts.Controls.Add(Me.GroupBoxSelection)
        Me.GroupBoxCharts.Dock = System.Windows.Forms.DockStyle.Left
        Me.GroupBoxCharts.Location = New System.Drawing.Point(1, 1)
        Me.GroupBoxCharts.Name = "groupboxplot"
        Me.GroupBoxCharts.Size = New System.Drawing.Size(841, 2249)
        Me.GroupBoxCharts.TabIndex = 16
        Me.GroupBoxCharts.TabStop = False
        '
        'Chart_LS1
        '
        Me.ChartRight.BackColor = System.Drawing.SystemColors.Window
        ChartArea1.AxisX.MajorGrid.Enabled = True
        ChartArea1.AxisX.TitleFont = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        ChartArea1.AxisY.MajorGrid.Enabled = True
        ChartArea1.AxisY.MajorTickMark.Enabled = True
        ChartArea1.AxisY.TitleFont = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        ChartArea1.BorderDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Solid
        ChartArea1.Name = "ChartArea1"
        Me.ChartRight.ChartAreas.Add(ChartArea1)
        Me.ChartRight.Dock = System.Windows.Forms.DockStyle.Right
        Legend1.BorderColor = System.Drawing.Color.Black
        Legend1.DockedToChartArea = "ChartArea1"
        Legend1.Name = "Legend1"
        Me.ChartRight.Legends.Add(Legend1)
        Me.ChartRight.Location = New System.Drawing.Point(3231, 27)
        Me.ChartRight.Name = "Chart_LS1"
        Me.ChartRight.Size = New System.Drawing.Size(1078, 810)
        Me.ChartRight.TabIndex = 2
        Me.ChartRight.Text = "Chart_LS1"
        '
        'Chart1
        '
        Me.ChartLeft.BackColor = System.Drawing.SystemColors.Window
        ChartArea2.AxisX.MajorGrid.Enabled = True
        ChartArea2.AxisX.TitleFont = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        ChartArea2.AxisY.MajorGrid.Enabled = True
        ChartArea2.AxisY.MajorTickMark.Enabled = True
        ChartArea2.AxisY.TitleFont = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        ChartArea2.BorderDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Solid
        ChartArea2.Name = "ChartArea1"
        Me.ChartLeft.ChartAreas.Add(ChartArea2)
        Me.ChartLeft.Dock = System.Windows.Forms.DockStyle.Right
        Legend2.BorderColor = System.Drawing.Color.Black
        Legend2.DockedToChartArea = "ChartArea1"
        Legend2.Name = "Legend1"
        Me.ChartLeft.Legends.Add(Legend2)
        Me.ChartLeft.Location = New System.Drawing.Point(2, 27)
        Me.ChartLeft.Name = "Chart1"
        Me.ChartLeft.Size = New System.Drawing.Size(1078, 810)
        Me.ChartLeft.TabIndex = 0
        Me.ChartLeft.Text = "Chart1"
        '
        'groupboxcontrols
        '
        Me.GroupBoxSelection.Controls.Add(Me.LabelLimitState)
        Me.GroupBoxSelection.Controls.Add(Me.ComboLimitState)
        Me.GroupBoxSelection.Controls.Add(Me.LabelComponent)
        Me.GroupBoxSelection.Controls.Add(Me.location)
        Me.GroupBoxSelection.Controls.Add(Me.LabelLocation)
        Me.GroupBoxSelection.Controls.Add(Me.ComboComponent)
        Me.GroupBoxSelection.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBoxSelection.Location = New System.Drawing.Point(2, 2242)
        Me.GroupBoxSelection.Name = "groupboxcontrols"
        Me.GroupBoxSelection.Size = New System.Drawing.Size(3284, 306)
        Me.GroupBoxSelection.TabIndex = 3
        Me.GroupBoxSelection.TabStop = False
        '
        'label_fractionemployed
        '
        Me.LabelComponent.AutoSize = False
        Me.LabelComponent.Location = New System.Drawing.Point(1591, 68)
        Me.LabelComponent.Name = "label_fractionemployed"
        Me.LabelComponent.Size = New System.Drawing.Size(897, 24)
        Me.LabelComponent.TabIndex = 16
        Me.LabelComponent.Text = "Fraction of design days employed:"
        '
        'location
        '
        Me.location.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.location.FormattingEnabled = False
        Me.location.Location = New System.Drawing.Point(460, 66)
        Me.location.Name = "location"
        Me.location.Size = New System.Drawing.Size(287, 67)
        Me.location.TabIndex = 15
        '
        'label_location
        '
        Me.LabelLocation.AutoSize = False
        Me.LabelLocation.Location = New System.Drawing.Point(352, 68)
        Me.LabelLocation.Name = "label_location"
        Me.LabelLocation.Size = New System.Drawing.Size(1096, 24)
        Me.LabelLocation.TabIndex = 2
        Me.LabelLocation.Text = "Member:"
        '
        'component
        '
        Me.ComboComponent.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboComponent.FormattingEnabled = False
        Me.ComboComponent.Location = New System.Drawing.Point(1554, 66)
        Me.ComboComponent.Name = "component"
        Me.ComboComponent.Size = New System.Drawing.Size(287, 67)
        Me.ComboComponent.TabIndex = 0
        '
        'limitstate
        '
        Me.ComboLimitState.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboLimitState.FormattingEnabled = False
        Me.ComboLimitState.Items.AddRange(New Object() {"3", "2", "4"})
        Me.ComboLimitState.Location = New System.Drawing.Point(3285, 66)
        Me.ComboLimitState.Name = "limitstate"
        Me.ComboLimitState.Size = New System.Drawing.Size(287, 67)
        Me.ComboLimitState.TabIndex = 17
        '
        'label_limitstate
        '
        Me.LabelLimitState.AutoSize = False
        Me.LabelLimitState.Location = New System.Drawing.Point(2150, 68)
        Me.LabelLimitState.Name = "label_limitstate"
        Me.LabelLimitState.Size = New System.Drawing.Size(843, 24)
        Me.LabelLimitState.TabIndex = 18
        Me.LabelLimitState.Text = "Limit State Code:"
        '
        'FormLadder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(841, 2249)
        Me.Controls.Add(Me.GroupBoxCharts)
        Me.Name = "FormLadder"
        Me.ShowIcon = True
        Me.Text = "Fragility Curves"
        Me.GroupBoxCharts.ResumeLayout(False)
        CType(Me.ChartRight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ChartLeft, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxSelection.ResumeLayout(False)
        Me.GroupBoxSelection.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBoxCharts As System.Windows.Forms.GroupBox
    Friend WithEvents ChartLeft As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents GroupBoxSelection As System.Windows.Forms.GroupBox
    Friend WithEvents LabelLocation As System.Windows.Forms.Label
    Friend WithEvents ComboComponent As System.Windows.Forms.ComboBox
    Friend WithEvents LabelComponent As Label
    Friend WithEvents location As System.Windows.Forms.ComboBox
    Friend WithEvents ChartRight As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents LabelLimitState As Label
    Friend WithEvents ComboLimitState As ComboBox
End Class
