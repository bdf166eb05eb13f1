<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_UnitsChange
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
        Me.NextButton = New Elegant.Ui.Button()
        Me.PreviousButton = New Elegant.Ui.Button()
        Me.UnitsGroupBox = New System.Windows.Forms.GroupBox()
        Me.UnitOption4Radio = New Elegant.Ui.RadioButton()
        Me.UnitOption3Radio = New Elegant.Ui.RadioButton()
        Me.UnitOption2Radio = New Elegant.Ui.RadioButton()
        Me.UnitOption5Radio = New Elegant.Ui.RadioButton()
        Me.UnitOption1Radio = New Elegant.Ui.RadioButton()
        Me.UnitOption0Radio = New Elegant.Ui.RadioButton()
        Me.UnitsGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'NextButton
        '
        Me.NextButton.Id = "a6b2e580-3eb1-40e5-a301-0e35cb0afde6"
        Me.NextButton.Location = New System.Drawing.Point(870, 308)
        Me.NextButton.Name = "BTN_Next"
        Me.NextButton.Size = New System.Drawing.Size(379, 69)
        Me.NextButton.TabIndex = 17
        Me.NextButton.Text = "OK"
        '
        'PreviousButton
        '
        Me.PreviousButton.Id = "05829cc7-2909-43ba-941a-2e8d4543939c"
        Me.PreviousButton.Location = New System.Drawing.Point(468, 308)
        Me.PreviousButton.Name = "BTN_Previous"
        Me.PreviousButton.Size = New System.Drawing.Size(379, 69)
        Me.PreviousButton.TabIndex = 16
        Me.PreviousButton.Text = "Cancel"
        '
        'UnitsGroupBox
        '
        Me.UnitsGroupBox.Controls.Add(Me.UnitOption4Radio)
        Me.UnitsGroupBox.Controls.Add(Me.UnitOption3Radio)
        Me.UnitsGroupBox.Controls.Add(Me.UnitOption2Radio)
        Me.UnitsGroupBox.Controls.Add(Me.UnitOption5Radio)
        Me.UnitsGroupBox.Controls.Add(Me.UnitOption1Radio)
        Me.UnitsGroupBox.Controls.Add(Me.UnitOption0Radio)
        Me.UnitsGroupBox.ForeColor = System.Drawing.Color.FromArgb(67, 321, 322)
        Me.UnitsGroupBox.Location = New System.Drawing.Point(3, 2)
        Me.UnitsGroupBox.Name = "GroupBox1"
        Me.UnitsGroupBox.Size = New System.Drawing.Size(884, 397)
        Me.UnitsGroupBox.TabIndex = 68
        Me.UnitsGroupBox.TabStop = True
        Me.UnitsGroupBox.Text = "Design Section"
        '
        'UnitOption4Radio
        '
        Me.UnitOption4Radio.Id = "3cb22283-8a88-442d-9ca8-1c5adbcf23dd"
        Me.UnitOption4Radio.Location = New System.Drawing.Point(18, 284)
        Me.UnitOption4Radio.Name = "RadioButton6"
        Me.UnitOption4Radio.RadioGroupName = "Pile_TYPE"
        Me.UnitOption4Radio.Size = New System.Drawing.Size(351, 27)
        Me.UnitOption4Radio.TabIndex = 16
        Me.UnitOption4Radio.Tag = "6"
        Me.UnitOption4Radio.Text = "Tonf, m & Celsius"
        '
        'UnitOption3Radio
        '
        Me.UnitOption3Radio.Id = "d10919ee-a806-499d-8c6a-ebbc8a9fc4f2"
        Me.UnitOption3Radio.Location = New System.Drawing.Point(18, 38)
        Me.UnitOption3Radio.Name = "RadioButton5"
        Me.UnitOption3Radio.RadioGroupName = "Pile_TYPE"
        Me.UnitOption3Radio.Size = New System.Drawing.Size(351, 27)
        Me.UnitOption3Radio.TabIndex = 15
        Me.UnitOption3Radio.Tag = "9"
        Me.UnitOption3Radio.Text = "Metric  kN, cm, Celsius"
        '
        'UnitOption2Radio
        '
        Me.UnitOption2Radio.Id = "416be4ba-47cc-42f6-ae49-4c0f1eeee29e"
        Me.UnitOption2Radio.Location = New System.Drawing.Point(18, 1087)
        Me.UnitOption2Radio.Name = "RadioButton4"
        Me.UnitOption2Radio.RadioGroupName = "Pile_TYPE"
        Me.UnitOption2Radio.Size = New System.Drawing.Size(351, 27)
        Me.UnitOption2Radio.TabIndex = 2
        Me.UnitOption2Radio.Tag = "13"
        Me.UnitOption2Radio.Text = "US Kip, ft, Fahrenheit"
        '
        'UnitOption5Radio
        '
        Me.UnitOption5Radio.Id = "c6ca6b44-02af-4736-8c78-79be4e2d98ea"
        Me.UnitOption5Radio.Location = New System.Drawing.Point(18, 295)
        Me.UnitOption5Radio.Name = "RadioButton3"
        Me.UnitOption5Radio.RadioGroupName = "Pile_TYPE"
        Me.UnitOption5Radio.Size = New System.Drawing.Size(1532, 27)
        Me.UnitOption5Radio.TabIndex = 3
        Me.UnitOption5Radio.Tag = "12"
        Me.UnitOption5Radio.Text = "US Kip, ft, Celsius"
        '
        'UnitOption1Radio
        '
        Me.UnitOption1Radio.Id = "4fc34a72-ac06-41ad-95b7-8b5ebb31b830"
        Me.UnitOption1Radio.Location = New System.Drawing.Point(18, 260)
        Me.UnitOption1Radio.Name = "RadioButton2"
        Me.UnitOption1Radio.RadioGroupName = "Pile_TYPE"
        Me.UnitOption1Radio.Size = New System.Drawing.Size(1532, 27)
        Me.UnitOption1Radio.TabIndex = 0
        Me.UnitOption1Radio.Tag = "11"
        Me.UnitOption1Radio.Text = "US Kip, in, Fahrenheit"
        '
        'UnitOption0Radio
        '
        Me.UnitOption0Radio.Id = "b497abfa-31ff-4a5c-9b38-c415a21fb24b"
        Me.UnitOption0Radio.Location = New System.Drawing.Point(18, 42)
        Me.UnitOption0Radio.Name = "RadioButton1"
        Me.UnitOption0Radio.RadioGroupName = "Pile_TYPE"
        Me.UnitOption0Radio.Size = New System.Drawing.Size(1532, 27)
        Me.UnitOption0Radio.TabIndex = 1
        Me.UnitOption0Radio.Tag = "10"
        Me.UnitOption0Radio.Text = "US Kip, in, Celsius"
        '
        'FRM_UnitsChange
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(318, 319, 320)
        Me.ClientSize = New System.Drawing.Size(1543, 345)
        Me.Controls.Add(Me.UnitsGroupBox)
        Me.Controls.Add(Me.NextButton)
        Me.Controls.Add(Me.PreviousButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.Name = "FRM_UnitsChange"
        Me.ShowIcon = True
        Me.ShowInTaskbar = True
        Me.Text = "Units"
        Me.UnitsGroupBox.ResumeLayout(True)
        Me.ResumeLayout(True)

    End Sub

    Friend WithEvents NextButton As Elegant.Ui.Button
    Friend WithEvents PreviousButton As Elegant.Ui.Button
    Friend WithEvents UnitsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents UnitOption4Radio As Elegant.Ui.RadioButton
    Friend WithEvents UnitOption3Radio As Elegant.Ui.RadioButton
    Friend WithEvents UnitOption2Radio As Elegant.Ui.RadioButton
    Friend WithEvents UnitOption5Radio As Elegant.Ui.RadioButton
    Friend WithEvents UnitOption1Radio As Elegant.Ui.RadioButton
    Friend WithEvents UnitOption0Radio As Elegant.Ui.RadioButton
End Class
