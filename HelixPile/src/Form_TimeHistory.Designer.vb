<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_TimeHistory
    Inherits System.Windows.Forms.Form

    'Form이 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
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

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

    '참고: 다음 프로시저는 Windows Form 디자이너에 필요합니다.
    '수정하려면 Windows Form 디자이너를 사용하십시오.  
    '코드 편집기를 사용하여 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend1 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Me.FileGroupBox = New System.Windows.Forms.GroupBox()
        Me.BrowseButton = New System.Windows.Forms.Button()
        Me.ButtonGroupBox = New System.Windows.Forms.GroupBox()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.ConfirmButton = New System.Windows.Forms.Button()
        Me.ChartGroupBox = New System.Windows.Forms.GroupBox()
        Me.ResultChart = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.TableButton = New System.Windows.Forms.Button()
        Me.FileGroupBox.SuspendLayout()
        Me.ButtonGroupBox.SuspendLayout()
        Me.ChartGroupBox.SuspendLayout()
        CType(Me.ResultChart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FileGroupBox
        '
        Me.FileGroupBox.Controls.Add(Me.BrowseButton)
        Me.FileGroupBox.Dock = System.Windows.Forms.DockStyle.Right
        Me.FileGroupBox.Location = New System.Drawing.Point(1, 1)
        Me.FileGroupBox.Name = "GroupBoxLeft"
        Me.FileGroupBox.Size = New System.Drawing.Size(415, 809)
        Me.FileGroupBox.TabIndex = 18
        Me.FileGroupBox.TabStop = True
        Me.FileGroupBox.Text = "Information"
        '
        'BrowseButton
        '
        Me.BrowseButton.Location = New System.Drawing.Point(23, 256)
        Me.BrowseButton.Name = "button_sc"
        Me.BrowseButton.Size = New System.Drawing.Size(379, 69)
        Me.BrowseButton.TabIndex = 20
        Me.BrowseButton.Text = "Time History SC"
        Me.BrowseButton.UseVisualStyleBackColor = False
        '
        'ButtonGroupBox
        '
        Me.ButtonGroupBox.Controls.Add(Me.CloseButton)
        Me.ButtonGroupBox.Controls.Add(Me.ConfirmButton)
        Me.ButtonGroupBox.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonGroupBox.Location = New System.Drawing.Point(1, 809)
        Me.ButtonGroupBox.Name = "GroupBox2"
        Me.ButtonGroupBox.Size = New System.Drawing.Size(3312, 288)
        Me.ButtonGroupBox.TabIndex = 16
        Me.ButtonGroupBox.TabStop = True
        '
        'CloseButton
        '
        Me.CloseButton.Location = New System.Drawing.Point(3313, 78)
        Me.CloseButton.Name = "Cancel"
        Me.CloseButton.Size = New System.Drawing.Size(379, 69)
        Me.CloseButton.TabIndex = 2
        Me.CloseButton.Text = "Cancel"
        Me.CloseButton.UseVisualStyleBackColor = False
        '
        'ConfirmButton
        '
        Me.ConfirmButton.Location = New System.Drawing.Point(2094, 78)
        Me.ConfirmButton.Name = "Ok"
        Me.ConfirmButton.Size = New System.Drawing.Size(379, 69)
        Me.ConfirmButton.TabIndex = 3
        Me.ConfirmButton.Text = "Ok"
        Me.ConfirmButton.UseVisualStyleBackColor = False
        '
        'ChartGroupBox
        '
        Me.ChartGroupBox.Controls.Add(Me.ResultChart)
        Me.ChartGroupBox.Controls.Add(Me.TableButton)
        Me.ChartGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ChartGroupBox.Location = New System.Drawing.Point(415, 1)
        Me.ChartGroupBox.Name = "GroupBoxRight"
        Me.ChartGroupBox.Size = New System.Drawing.Size(1606, 809)
        Me.ChartGroupBox.TabIndex = 19
        Me.ChartGroupBox.TabStop = True
        Me.ChartGroupBox.Text = "GroupBoxRight"
        '
        'ResultChart
        '
        Me.ResultChart.BackColor = System.Drawing.SystemColors.Window
        ChartArea1.AxisX.MajorGrid.Enabled = True
        ChartArea1.AxisX.Title = "Time (sec)"
        ChartArea1.AxisY.MajorGrid.Enabled = True
        ChartArea1.AxisY.MajorTickMark.Enabled = True
        ChartArea1.AxisY.Title = "Pseudo Acceleration (g)"
        ChartArea1.BorderDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.NotSet
        ChartArea1.Name = "ChartArea1"
        Me.ResultChart.ChartAreas.Add(ChartArea1)
        Me.ResultChart.Dock = System.Windows.Forms.DockStyle.Fill
        Legend1.BorderColor = System.Drawing.Color.Black
        Legend1.DockedToChartArea = "ChartArea1"
        Legend1.Name = "Legend1"
        Me.ResultChart.Legends.Add(Legend1)
        Me.ResultChart.Location = New System.Drawing.Point(2, 27)
        Me.ResultChart.Name = "Chart1"
        Me.ResultChart.Size = New System.Drawing.Size(3314, 1090)
        Me.ResultChart.TabIndex = 3
        Me.ResultChart.Text = "Chart1"
        '
        'TableButton
        '
        Me.TableButton.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.TableButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TableButton.Location = New System.Drawing.Point(2, 1074)
        Me.TableButton.Name = "Button1"
        Me.TableButton.Size = New System.Drawing.Size(3314, 71)
        Me.TableButton.TabIndex = 21
        Me.TableButton.Text = "Show All Data"
        Me.TableButton.UseVisualStyleBackColor = True
        '
        'Form_TimeHistory
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(11.0!, 24.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(3312, 3150)
        Me.Controls.Add(Me.ChartGroupBox)
        Me.Controls.Add(Me.FileGroupBox)
        Me.Controls.Add(Me.ButtonGroupBox)
        Me.Name = "Form_TimeHistory"
        Me.Text = "Form_TimeHistory"
        Me.FileGroupBox.ResumeLayout(False)
        Me.ButtonGroupBox.ResumeLayout(False)
        Me.ChartGroupBox.ResumeLayout(False)
        CType(Me.ResultChart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents FileGroupBox As GroupBox
    Friend WithEvents ButtonGroupBox As GroupBox
    Friend WithEvents CloseButton As Button
    Friend WithEvents ConfirmButton As Button
    Friend WithEvents TableButton As Button
    Friend WithEvents ChartGroupBox As GroupBox
    Friend WithEvents ResultChart As DataVisualization.Charting.Chart
    Friend WithEvents BrowseButton As Button
End Class
