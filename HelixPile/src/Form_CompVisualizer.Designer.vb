<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_CompVisualizer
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
        Me.CompVisualizer2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox18 = New System.Windows.Forms.GroupBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.GroupBox19 = New System.Windows.Forms.GroupBox()
        Me.DamageText = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.location = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.component = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Chart2 = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.CompVisualizer2.SuspendLayout()
        Me.GroupBox18.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox19.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.Chart2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CompVisualizer2
        '
        Me.CompVisualizer2.Controls.Add(Me.GroupBox18)
        Me.CompVisualizer2.Controls.Add(Me.GroupBox1)
        Me.CompVisualizer2.Dock = System.Windows.Forms.DockStyle.Left
        Me.CompVisualizer2.Location = New System.Drawing.Point(0, 0)
        Me.CompVisualizer2.Name = "CompVisualizer2"
        Me.CompVisualizer2.Size = New System.Drawing.Size(385, 453)
        Me.CompVisualizer2.TabIndex = 3
        Me.CompVisualizer2.TabStop = False
        Me.CompVisualizer2.UseWaitCursor = True
        '
        'GroupBox18
        '
        Me.GroupBox18.Controls.Add(Me.PictureBox1)
        Me.GroupBox18.Controls.Add(Me.GroupBox19)
        Me.GroupBox18.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox18.Location = New System.Drawing.Point(3, 93)
        Me.GroupBox18.Name = "GroupBox18"
        Me.GroupBox18.Size = New System.Drawing.Size(379, 357)
        Me.GroupBox18.TabIndex = 3
        Me.GroupBox18.TabStop = False
        Me.GroupBox18.UseWaitCursor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(3, 16)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(373, 280)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        Me.PictureBox1.UseWaitCursor = True
        '
        'GroupBox19
        '
        Me.GroupBox19.Controls.Add(Me.DamageText)
        Me.GroupBox19.Controls.Add(Me.Label8)
        Me.GroupBox19.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox19.Location = New System.Drawing.Point(3, 296)
        Me.GroupBox19.Name = "GroupBox19"
        Me.GroupBox19.Size = New System.Drawing.Size(373, 58)
        Me.GroupBox19.TabIndex = 2
        Me.GroupBox19.TabStop = False
        Me.GroupBox19.Text = "Properties"
        Me.GroupBox19.UseWaitCursor = True
        '
        'DamageText
        '
        Me.DamageText.AutoSize = True
        Me.DamageText.Location = New System.Drawing.Point(22, 39)
        Me.DamageText.Name = "DamageText"
        Me.DamageText.Size = New System.Drawing.Size(26, 13)
        Me.DamageText.TabIndex = 2
        Me.DamageText.Text = "LS1"
        Me.DamageText.UseWaitCursor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(17, 21)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(59, 13)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Limit State:"
        Me.Label8.UseWaitCursor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.location)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.component)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(3, 16)
        Me.GroupBox1.MinimumSize = New System.Drawing.Size(455, 64)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(455, 77)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.UseWaitCursor = True
        '
        'location
        '
        Me.location.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.location.FormattingEnabled = True
        Me.location.Location = New System.Drawing.Point(98, 48)
        Me.location.Name = "location"
        Me.location.Size = New System.Drawing.Size(121, 21)
        Me.location.TabIndex = 4
        Me.location.UseWaitCursor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(30, 43)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(57, 26)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Monitored " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Location : "
        Me.Label1.UseWaitCursor = True
        '
        'component
        '
        Me.component.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.component.FormattingEnabled = True
        Me.component.Location = New System.Drawing.Point(98, 17)
        Me.component.Name = "component"
        Me.component.Size = New System.Drawing.Size(121, 21)
        Me.component.TabIndex = 2
        Me.component.UseWaitCursor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(20, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(67, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Component :"
        Me.Label2.UseWaitCursor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Chart2)
        Me.GroupBox2.Controls.Add(Me.Button2)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(385, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(615, 453)
        Me.GroupBox2.TabIndex = 9
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Time History"
        '
        'Chart2
        '
        Me.Chart2.BackColor = System.Drawing.SystemColors.Window
        ChartArea1.AxisX.MajorGrid.Enabled = False
        ChartArea1.AxisX.Title = "Time (Sec)"
        ChartArea1.AxisY.MajorGrid.Enabled = False
        ChartArea1.AxisY.MajorTickMark.Enabled = False
        ChartArea1.AxisY.Title = "Acceleration a (g)"
        ChartArea1.BorderDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Solid
        ChartArea1.Name = "ChartArea1"
        Me.Chart2.ChartAreas.Add(ChartArea1)
        Me.Chart2.Dock = System.Windows.Forms.DockStyle.Fill
        Legend1.BorderColor = System.Drawing.Color.Black
        Legend1.DockedToChartArea = "ChartArea1"
        Legend1.Name = "Legend1"
        Me.Chart2.Legends.Add(Legend1)
        Me.Chart2.Location = New System.Drawing.Point(3, 16)
        Me.Chart2.Name = "Chart2"
        Me.Chart2.Size = New System.Drawing.Size(609, 409)
        Me.Chart2.TabIndex = 2
        Me.Chart2.Text = "Chart2"
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Button2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Button2.Location = New System.Drawing.Point(3, 425)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(609, 25)
        Me.Button2.TabIndex = 10
        Me.Button2.Text = "Tabulated Values "
        Me.Button2.UseVisualStyleBackColor = False
        '
        'Form_CompVisualizer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1000, 453)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.CompVisualizer2)
        Me.MinimumSize = New System.Drawing.Size(400, 448)
        Me.Name = "Form_CompVisualizer"
        Me.ShowIcon = False
        Me.Text = "Component Visualizer"
        Me.CompVisualizer2.ResumeLayout(False)
        Me.GroupBox18.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox19.ResumeLayout(False)
        Me.GroupBox19.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.Chart2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents CompVisualizer2 As GroupBox
    Friend WithEvents GroupBox18 As GroupBox
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents GroupBox19 As GroupBox
    Friend WithEvents DamageText As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents location As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents component As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Chart2 As DataVisualization.Charting.Chart
    Friend WithEvents Button2 As Button
End Class
