<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Fragilities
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
        Dim ChartArea3 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend3 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim ChartArea4 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend4 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Chart1 = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.Chart2 = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.Plotbuttons = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.location = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.component = New System.Windows.Forms.ComboBox()
        Me.limitstate = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox4.SuspendLayout()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Chart2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Plotbuttons.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Chart1)
        Me.GroupBox4.Controls.Add(Me.Chart2)
        Me.GroupBox4.Controls.Add(Me.Plotbuttons)
        Me.GroupBox4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox4.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(956, 510)
        Me.GroupBox4.TabIndex = 5
        Me.GroupBox4.TabStop = False
        '
        'Chart1
        '
        Me.Chart1.BackColor = System.Drawing.SystemColors.Window
        ChartArea3.AxisX.MajorGrid.Enabled = False
        ChartArea3.AxisX.TitleFont = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ChartArea3.AxisY.MajorGrid.Enabled = False
        ChartArea3.AxisY.MajorTickMark.Enabled = False
        ChartArea3.AxisY.TitleFont = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ChartArea3.BorderDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Solid
        ChartArea3.Name = "ChartArea1"
        Me.Chart1.ChartAreas.Add(ChartArea3)
        Me.Chart1.Dock = System.Windows.Forms.DockStyle.Left
        Legend3.BorderColor = System.Drawing.Color.Black
        Legend3.DockedToChartArea = "ChartArea1"
        Legend3.Name = "Legend1"
        Me.Chart1.Legends.Add(Legend3)
        Me.Chart1.Location = New System.Drawing.Point(474, 16)
        Me.Chart1.Name = "Chart1"
        Me.Chart1.Size = New System.Drawing.Size(471, 439)
        Me.Chart1.TabIndex = 3
        Me.Chart1.Text = "Chart1"
        '
        'Chart2
        '
        Me.Chart2.BackColor = System.Drawing.SystemColors.Window
        ChartArea4.AxisX.MajorGrid.Enabled = False
        ChartArea4.AxisX.TitleFont = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ChartArea4.AxisY.MajorGrid.Enabled = False
        ChartArea4.AxisY.MajorTickMark.Enabled = False
        ChartArea4.AxisY.TitleFont = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ChartArea4.BorderDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Solid
        ChartArea4.Name = "ChartArea1"
        Me.Chart2.ChartAreas.Add(ChartArea4)
        Me.Chart2.Dock = System.Windows.Forms.DockStyle.Left
        Legend4.BorderColor = System.Drawing.Color.Black
        Legend4.DockedToChartArea = "ChartArea1"
        Legend4.Name = "Legend1"
        Me.Chart2.Legends.Add(Legend4)
        Me.Chart2.Location = New System.Drawing.Point(3, 16)
        Me.Chart2.Name = "Chart2"
        Me.Chart2.Size = New System.Drawing.Size(471, 439)
        Me.Chart2.TabIndex = 1
        Me.Chart2.Text = "Chart2"
        '
        'Plotbuttons
        '
        Me.Plotbuttons.Controls.Add(Me.Label2)
        Me.Plotbuttons.Controls.Add(Me.limitstate)
        Me.Plotbuttons.Controls.Add(Me.Label1)
        Me.Plotbuttons.Controls.Add(Me.location)
        Me.Plotbuttons.Controls.Add(Me.Label7)
        Me.Plotbuttons.Controls.Add(Me.component)
        Me.Plotbuttons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Plotbuttons.Location = New System.Drawing.Point(3, 455)
        Me.Plotbuttons.Name = "Plotbuttons"
        Me.Plotbuttons.Size = New System.Drawing.Size(950, 52)
        Me.Plotbuttons.TabIndex = 2
        Me.Plotbuttons.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(686, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(107, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Selected Limit State :"
        '
        'location
        '
        Me.location.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.location.FormattingEnabled = True
        Me.location.Location = New System.Drawing.Point(549, 19)
        Me.location.Name = "location"
        Me.location.Size = New System.Drawing.Size(121, 21)
        Me.location.TabIndex = 4
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(159, 22)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(142, 13)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "Selected BridgeComponent :"
        '
        'component
        '
        Me.component.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.component.FormattingEnabled = True
        Me.component.Location = New System.Drawing.Point(307, 19)
        Me.component.Name = "component"
        Me.component.Size = New System.Drawing.Size(121, 21)
        Me.component.TabIndex = 1
        '
        'limitstate
        '
        Me.limitstate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.limitstate.FormattingEnabled = True
        Me.limitstate.Items.AddRange(New Object() {"0", "1", "2"})
        Me.limitstate.Location = New System.Drawing.Point(799, 19)
        Me.limitstate.Name = "limitstate"
        Me.limitstate.Size = New System.Drawing.Size(121, 21)
        Me.limitstate.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(447, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(96, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Selected Location:"
        '
        'Form_Fragilities
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(956, 510)
        Me.Controls.Add(Me.GroupBox4)
        Me.Name = "Form_Fragilities"
        Me.ShowIcon = False
        Me.Text = "Assesment Fragility Curves"
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Chart2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Plotbuttons.ResumeLayout(False)
        Me.Plotbuttons.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Chart2 As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents Plotbuttons As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents component As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents location As System.Windows.Forms.ComboBox
    Friend WithEvents Chart1 As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents Label2 As Label
    Friend WithEvents limitstate As ComboBox
End Class
