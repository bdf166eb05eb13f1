<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_StochasticProperties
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
        Me.SamplingMethodGroup = New System.Windows.Forms.GroupBox()
        Me.FirstSamplingOption = New System.Windows.Forms.RadioButton()
        Me.SecondSamplingOption = New System.Windows.Forms.RadioButton()
        Me.ThirdSamplingOption = New System.Windows.Forms.RadioButton()
        Me.ButtonPanel = New System.Windows.Forms.GroupBox()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.OptionsGroup = New System.Windows.Forms.GroupBox()
        Me.ReuseOptionCheckBox = New System.Windows.Forms.CheckBox()
        Me.SamplingPointsGroup = New System.Windows.Forms.GroupBox()
        Me.SamplingPointsLabel = New System.Windows.Forms.Label()
        Me.SamplingPointsTextBox = New System.Windows.Forms.TextBox()
        Me.SamplingPointsOptionA = New System.Windows.Forms.RadioButton()
        Me.SamplingPointsOptionB = New System.Windows.Forms.RadioButton()
        Me.SamplingMethodGroup.SuspendLayout()
        Me.ButtonPanel.SuspendLayout()
        Me.OptionsGroup.SuspendLayout()
        Me.SamplingPointsGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'SamplingMethodGroup
        '
        Me.SamplingMethodGroup.Controls.Add(Me.FirstSamplingOption)
        Me.SamplingMethodGroup.Controls.Add(Me.SecondSamplingOption)
        Me.SamplingMethodGroup.Controls.Add(Me.ThirdSamplingOption)
        Me.SamplingMethodGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.SamplingMethodGroup.Location = New System.Drawing.Point(1, 1)
        Me.SamplingMethodGroup.Name = "SamplingMethodGroup"
        Me.SamplingMethodGroup.Size = New System.Drawing.Size(1552, 830)
        Me.SamplingMethodGroup.TabIndex = 1
        Me.SamplingMethodGroup.TabStop = True
        Me.SamplingMethodGroup.Text = "Σθήκτε επίπεδο ασφαλείας:"
        '
        'FirstSamplingOption
        '
        Me.FirstSamplingOption.AutoSize = True
        Me.FirstSamplingOption.Location = New System.Drawing.Point(67, 291)
        Me.FirstSamplingOption.Name = "FirstSamplingOption"
        Me.FirstSamplingOption.Size = New System.Drawing.Size(450, 28)
        Me.FirstSamplingOption.TabIndex = 2
        Me.FirstSamplingOption.TabStop = False
        Me.FirstSamplingOption.Text = "Τάσειπαγωγήσ κατεξαίρεση αρνητικισ"
        Me.FirstSamplingOption.UseVisualStyleBackColor = True
        '
        'SecondSamplingOption
        '
        Me.SecondSamplingOption.AutoSize = True
        Me.SecondSamplingOption.Location = New System.Drawing.Point(67, 39)
        Me.SecondSamplingOption.Name = "SecondSamplingOption"
        Me.SecondSamplingOption.Size = New System.Drawing.Size(450, 28)
        Me.SecondSamplingOption.TabIndex = 3
        Me.SecondSamplingOption.TabStop = False
        Me.SecondSamplingOption.Text = "Τάσεων επαγωγήσ και αποτίμηση δεσ"
        Me.SecondSamplingOption.UseVisualStyleBackColor = True
        '
        'ThirdSamplingOption
        '
        Me.ThirdSamplingOption.AutoSize = True
        Me.ThirdSamplingOption.Location = New System.Drawing.Point(67, 66)
        Me.ThirdSamplingOption.Name = "ThirdSamplingOption"
        Me.ThirdSamplingOption.Size = New System.Drawing.Size(388, 28)
        Me.ThirdSamplingOption.TabIndex = 0
        Me.ThirdSamplingOption.TabStop = False
        Me.ThirdSamplingOption.Text = "Τάσειμηκανικήσ κατεξαίρεση αρνητ"
        Me.ThirdSamplingOption.UseVisualStyleBackColor = True
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.CancelButton)
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(1, 325)
        Me.ButtonPanel.Name = "ButtonPanel"
        Me.ButtonPanel.Size = New System.Drawing.Size(1552, 288)
        Me.ButtonPanel.TabIndex = 0
        Me.ButtonPanel.TabStop = True
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(292, 73)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(379, 69)
        Me.CancelButton.TabIndex = 2
        Me.CancelButton.Text = "Άκυρο"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(1100, 73)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(379, 69)
        Me.OkButton.TabIndex = 3
        Me.OkButton.Text = "Ok"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'OptionsGroup
        '
        Me.OptionsGroup.Controls.Add(Me.ReuseOptionCheckBox)
        Me.OptionsGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.OptionsGroup.Location = New System.Drawing.Point(1, 830)
        Me.OptionsGroup.Name = "OptionsGroup"
        Me.OptionsGroup.Size = New System.Drawing.Size(1552, 262)
        Me.OptionsGroup.TabIndex = 3
        Me.OptionsGroup.TabStop = True
        Me.OptionsGroup.Text = "GroupBox1"
        '
        'ReuseOptionCheckBox
        '
        Me.ReuseOptionCheckBox.AutoSize = True
        Me.ReuseOptionCheckBox.Location = New System.Drawing.Point(67, 66)
        Me.ReuseOptionCheckBox.Name = "ReuseOptionCheckBox"
        Me.ReuseOptionCheckBox.Size = New System.Drawing.Size(343, 28)
        Me.ReuseOptionCheckBox.TabIndex = 1
        Me.ReuseOptionCheckBox.Text = "Τομειαποτίμησνησ πολυπλοκότητασ"
        Me.ReuseOptionCheckBox.UseVisualStyleBackColor = True
        '
        'SamplingPointsGroup
        '
        Me.SamplingPointsGroup.Controls.Add(Me.SamplingPointsLabel)
        Me.SamplingPointsGroup.Controls.Add(Me.SamplingPointsTextBox)
        Me.SamplingPointsGroup.Controls.Add(Me.SamplingPointsOptionA)
        Me.SamplingPointsGroup.Controls.Add(Me.SamplingPointsOptionB)
        Me.SamplingPointsGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.SamplingPointsGroup.Location = New System.Drawing.Point(1, 895)
        Me.SamplingPointsGroup.Name = "SamplingPointsGroup"
        Me.SamplingPointsGroup.Size = New System.Drawing.Size(1552, 1099)
        Me.SamplingPointsGroup.TabIndex = 2
        Me.SamplingPointsGroup.TabStop = True
        Me.SamplingPointsGroup.Text = "Σε περίπτωση GLE ανάλυσησ επέλεξε πλήθοσ καμπυλών:"
        '
        'SamplingPointsLabel
        '
        Me.SamplingPointsLabel.AutoSize = True
        Me.SamplingPointsLabel.Location = New System.Drawing.Point(23, 292)
        Me.SamplingPointsLabel.Name = "SamplingPointsLabel"
        Me.SamplingPointsLabel.Size = New System.Drawing.Size(32, 72)
        Me.SamplingPointsLabel.TabIndex = 17
        Me.SamplingPointsLabel.Text = "64" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "128" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "256"
        '
        'SamplingPointsTextBox
        '
        Me.SamplingPointsTextBox.Location = New System.Drawing.Point(61, 292)
        Me.SamplingPointsTextBox.Name = "SamplingPointsTextBox"
        Me.SamplingPointsTextBox.Size = New System.Drawing.Size(45, 42)
        Me.SamplingPointsTextBox.TabIndex = 16
        '
        'SamplingPointsOptionA
        '
        Me.SamplingPointsOptionA.AutoSize = True
        Me.SamplingPointsOptionA.Location = New System.Drawing.Point(67, 37)
        Me.SamplingPointsOptionA.Name = "SamplingPointsOptionA"
        Me.SamplingPointsOptionA.Size = New System.Drawing.Size(1099, 28)
        Me.SamplingPointsOptionA.TabIndex = 15
        Me.SamplingPointsOptionA.TabStop = False
        Me.SamplingPointsOptionA.Text = "Πήθοσ σημείων δειγματοληψίασ για brute force αποτίμηση του invariant γεωμετριοσ" &
    "ατασεχρονικοτητα(εστιασει σε μεγαλα εμβαδα,προσφέρει μεγαλησ ανάλυσησ αποτίμηση" &
    ")"
        Me.SamplingPointsOptionA.UseVisualStyleBackColor = True
        '
        'SamplingPointsOptionB
        '
        Me.SamplingPointsOptionB.AutoSize = True
        Me.SamplingPointsOptionB.Location = New System.Drawing.Point(67, 14)
        Me.SamplingPointsOptionB.Name = "SamplingPointsOptionB"
        Me.SamplingPointsOptionB.Size = New System.Drawing.Size(378, 28)
        Me.SamplingPointsOptionB.TabIndex = 2
        Me.SamplingPointsOptionB.TabStop = False
        Me.SamplingPointsOptionB.Text = "Time dependent - Multiscale (GLE)"
        Me.SamplingPointsOptionB.UseVisualStyleBackColor = True
        '
        'Form_StochasticProperties
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1552, 887)
        Me.Controls.Add(Me.SamplingPointsGroup)
        Me.Controls.Add(Me.OptionsGroup)
        Me.Controls.Add(Me.ButtonPanel)
        Me.Controls.Add(Me.SamplingMethodGroup)
        Me.Name = "Form_StochasticProperties"
        Me.Text = "Form_StochasticProperties"
        Me.SamplingMethodGroup.ResumeLayout(False)
        Me.SamplingMethodGroup.PerformLayout()
        Me.ButtonPanel.ResumeLayout(False)
        Me.OptionsGroup.ResumeLayout(False)
        Me.OptionsGroup.PerformLayout()
        Me.SamplingPointsGroup.ResumeLayout(False)
        Me.SamplingPointsGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SamplingMethodGroup As GroupBox
    Friend WithEvents ButtonPanel As GroupBox
    Friend WithEvents FirstSamplingOption As RadioButton
    Friend WithEvents SecondSamplingOption As RadioButton
    Friend WithEvents ThirdSamplingOption As RadioButton
    Friend WithEvents CancelButton As Button
    Friend WithEvents OkButton As Button
    Friend WithEvents OptionsGroup As GroupBox
    Friend WithEvents ReuseOptionCheckBox As CheckBox
    Friend WithEvents SamplingPointsGroup As GroupBox
    Friend WithEvents SamplingPointsOptionA As RadioButton
    Friend WithEvents SamplingPointsOptionB As RadioButton
    Friend WithEvents SamplingPointsLabel As Label
    Friend WithEvents SamplingPointsTextBox As TextBox
End Class
