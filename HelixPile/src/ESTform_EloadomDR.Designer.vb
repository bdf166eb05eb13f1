<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ESTform_EloadomDR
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(ESTform_EloadomDR))
        Me.LabelLowerLeft = New System.Windows.Forms.Label()
        Me.LabelUnitSuffix = New System.Windows.Forms.Label()
        Me.LabelTopRight = New System.Windows.Forms.Label()
        Me.LabelTopLeft = New System.Windows.Forms.Label()
        Me.LabelMidLeft = New System.Windows.Forms.Label()
        Me.CorrelationPicker = New correlationControl.CorrelationValuePicker()
        Me.Validator = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.NotesTextBox = New System.Windows.Forms.TextBox()
        Me.MainPanel = New Elegant.Ui.Panel()
        Me.ExitButton = New Elegant.Ui.Button()
        Me.InputGroup = New System.Windows.Forms.GroupBox()
        Me.DrTextBox = New Elegant.Ui.TextBox()
        Me.EloadTextBox = New Elegant.Ui.TextBox()
        Me.AcceptButton = New Elegant.Ui.Button()
        Me.NotesGroup = New System.Windows.Forms.GroupBox()
        Me.FormSkinner = New Elegant.Ui.FormFrameSkinner()
        CType(Me.Validator, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainPanel.SuspendLayout()
        Me.InputGroup.SuspendLayout()
        Me.NotesGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'LabelLowerLeft
        '
        Me.LabelLowerLeft.Font = New System.Drawing.Font("", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.LabelLowerLeft.Location = New System.Drawing.Point(17, 333)
        Me.LabelLowerLeft.Name = ""
        Me.LabelLowerLeft.Size = New System.Drawing.Size(43, 68)
        Me.LabelLowerLeft.TabIndex = 74
        Me.LabelLowerLeft.Text = ""
        Me.LabelLowerLeft.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelUnitSuffix
        '
        Me.LabelUnitSuffix.Font = New System.Drawing.Font("", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.LabelUnitSuffix.Location = New System.Drawing.Point(352, 292)
        Me.LabelUnitSuffix.Name = ""
        Me.LabelUnitSuffix.Size = New System.Drawing.Size(296, 68)
        Me.LabelUnitSuffix.TabIndex = 70
        Me.LabelUnitSuffix.Text = ""
        '
        'LabelTopRight
        '
        Me.LabelTopRight.Font = New System.Drawing.Font("", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.LabelTopRight.Location = New System.Drawing.Point(286, 76)
        Me.LabelTopRight.Name = ""
        Me.LabelTopRight.Size = New System.Drawing.Size(172, 68)
        Me.LabelTopRight.TabIndex = 68
        Me.LabelTopRight.Text = ""
        Me.LabelTopRight.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'LabelTopLeft
        '
        Me.LabelTopLeft.Font = New System.Drawing.Font("", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.LabelTopLeft.Location = New System.Drawing.Point(78, 14)
        Me.LabelTopLeft.Name = ""
        Me.LabelTopLeft.Size = New System.Drawing.Size(43, 68)
        Me.LabelTopLeft.TabIndex = 42
        Me.LabelTopLeft.Text = ""
        Me.LabelTopLeft.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelMidLeft
        '
        Me.LabelMidLeft.Font = New System.Drawing.Font("", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.LabelMidLeft.Location = New System.Drawing.Point(82, 297)
        Me.LabelMidLeft.Name = ""
        Me.LabelMidLeft.Size = New System.Drawing.Size(173, 68)
        Me.LabelMidLeft.TabIndex = 66
        Me.LabelMidLeft.Text = ""
        '
        'CorrelationPicker
        '
        Me.CorrelationPicker.CurveSelectorVisible = False
        Me.CorrelationPicker.Font = New System.Drawing.Font("", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.CorrelationPicker.GraphTitle = ""
        Me.CorrelationPicker.Location = New System.Drawing.Point(2, 2)
        Me.CorrelationPicker.Margin = New System.Windows.Forms.Padding(15)
        Me.CorrelationPicker.MinimumSize = New System.Drawing.Size(316, 65)
        Me.CorrelationPicker.Name = ""
        Me.CorrelationPicker.Size = New System.Drawing.Size(316, 317)
        Me.CorrelationPicker.SymbolSize = 16
        Me.CorrelationPicker.TabIndex = 71
        Me.CorrelationPicker.titleReadOnly = False
        Me.CorrelationPicker.XAxisTitle = ""
        Me.CorrelationPicker.YAxisTitle = ""
        '
        'Validator
        '
        Me.Validator.ContainerControl = Me
        '
        'NotesTextBox
        '
        Me.NotesTextBox.BackColor = System.Drawing.SystemColors.Info
        Me.NotesTextBox.Location = New System.Drawing.Point(16, 66)
        Me.NotesTextBox.Multiline = False
        Me.NotesTextBox.Name = ""
        Me.NotesTextBox.ReadOnly = False
        Me.NotesTextBox.Size = New System.Drawing.Size(325, 353)
        Me.NotesTextBox.TabIndex = 0
        Me.NotesTextBox.Text = resources.GetString("cb.Text")
        '
        'MainPanel
        '
        Me.MainPanel.Controls.Add(Me.ExitButton)
        Me.MainPanel.Controls.Add(Me.InputGroup)
        Me.MainPanel.Controls.Add(Me.NotesGroup)
        Me.MainPanel.Controls.Add(Me.CorrelationPicker)
        Me.MainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainPanel.Id = ""
        Me.MainPanel.Location = New System.Drawing.Point(1, 1)
        Me.MainPanel.Name = ""
        Me.MainPanel.Size = New System.Drawing.Size(354, 355)
        Me.MainPanel.TabIndex = 75
        Me.MainPanel.Text = ""
        '
        'ExitButton
        '
        Me.ExitButton.Id = ""
        Me.ExitButton.Location = New System.Drawing.Point(356, 348)
        Me.ExitButton.Name = ""
        Me.ExitButton.Size = New System.Drawing.Size(337, 78)
        Me.ExitButton.TabIndex = 43
        Me.ExitButton.Text = ""
        Me.ExitButton.WordWrap = False
        '
        'InputGroup
        '
        Me.InputGroup.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.InputGroup.Controls.Add(Me.DrTextBox)
        Me.InputGroup.Controls.Add(Me.EloadTextBox)
        Me.InputGroup.Controls.Add(Me.LabelLowerLeft)
        Me.InputGroup.Controls.Add(Me.AcceptButton)
        Me.InputGroup.Controls.Add(Me.LabelUnitSuffix)
        Me.InputGroup.Controls.Add(Me.LabelMidLeft)
        Me.InputGroup.Controls.Add(Me.LabelTopLeft)
        Me.InputGroup.Controls.Add(Me.LabelTopRight)
        Me.InputGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.InputGroup.Location = New System.Drawing.Point(335, 357)
        Me.InputGroup.Name = ""
        Me.InputGroup.Size = New System.Drawing.Size(320, 358)
        Me.InputGroup.TabIndex = 76
        Me.InputGroup.TabStop = True
        Me.InputGroup.Text = ""
        '
        'DrTextBox
        '
        Me.DrTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.DrTextBox.Id = ""
        Me.DrTextBox.Location = New System.Drawing.Point(359, 66)
        Me.DrTextBox.Name = ""
        Me.DrTextBox.Size = New System.Drawing.Size(332, 67)
        Me.DrTextBox.TabIndex = 76
        Me.DrTextBox.Text = ""
        Me.DrTextBox.TextEditorWidth = 288
        '
        'EloadTextBox
        '
        Me.EloadTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.EloadTextBox.Id = ""
        Me.EloadTextBox.Location = New System.Drawing.Point(359, 292)
        Me.EloadTextBox.Name = ""
        Me.EloadTextBox.Size = New System.Drawing.Size(332, 67)
        Me.EloadTextBox.TabIndex = 43
        Me.EloadTextBox.Text = ""
        Me.EloadTextBox.TextEditorWidth = 288
        '
        'AcceptButton
        '
        Me.AcceptButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.AcceptButton.Id = ""
        Me.AcceptButton.Location = New System.Drawing.Point(2, 360)
        Me.AcceptButton.Name = ""
        Me.AcceptButton.Size = New System.Drawing.Size(330, 73)
        Me.AcceptButton.TabIndex = 1
        Me.AcceptButton.Text = ""
        '
        'NotesGroup
        '
        Me.NotesGroup.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.NotesGroup.Controls.Add(Me.NotesTextBox)
        Me.NotesGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.NotesGroup.Location = New System.Drawing.Point(335, 2)
        Me.NotesGroup.Name = ""
        Me.NotesGroup.Size = New System.Drawing.Size(320, 361)
        Me.NotesGroup.TabIndex = 75
        Me.NotesGroup.TabStop = True
        Me.NotesGroup.Text = ""
        '
        'FormSkinner
        '
        Me.FormSkinner.Form = Me
        '
        'ESTform_EloadomDR
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(354, 355)
        Me.Controls.Add(Me.MainPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.Name = ""
        Me.ShowIcon = True
        Me.ShowInTaskbar = True
        Me.Text = ""
        CType(Me.Validator, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainPanel.ResumeLayout(False)
        Me.InputGroup.ResumeLayout(False)
        Me.InputGroup.PerformLayout()
        Me.NotesGroup.ResumeLayout(False)
        Me.NotesGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LabelLowerLeft As System.Windows.Forms.Label
    Friend WithEvents LabelUnitSuffix As System.Windows.Forms.Label
    Friend WithEvents LabelTopRight As System.Windows.Forms.Label
    Friend WithEvents LabelTopLeft As System.Windows.Forms.Label
    Friend WithEvents LabelMidLeft As System.Windows.Forms.Label
    Friend WithEvents CorrelationPicker As correlationControl.CorrelationValuePicker
    Friend WithEvents Validator As System.Windows.Forms.ErrorProvider
    Friend WithEvents NotesTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MainPanel As Elegant.Ui.Panel
    Friend WithEvents InputGroup As System.Windows.Forms.GroupBox
    Friend WithEvents NotesGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ExitButton As Elegant.Ui.Button
    Friend WithEvents AcceptButton As Elegant.Ui.Button
    Friend WithEvents DrTextBox As Elegant.Ui.TextBox
    Friend WithEvents EloadTextBox As Elegant.Ui.TextBox
    Friend WithEvents FormSkinner As Elegant.Ui.FormFrameSkinner
End Class
