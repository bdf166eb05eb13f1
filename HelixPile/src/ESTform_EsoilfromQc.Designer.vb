<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ESTform_EsoilfromQc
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ESTform_EsoilfromQc))
        Me.EvcLabel = New System.Windows.Forms.Label()
        Me.QcLabel = New System.Windows.Forms.Label()
        Me.UnitLabel = New System.Windows.Forms.Label()
        Me.PrefixLabel = New System.Windows.Forms.Label()
        Me.EvcUnitLabel = New System.Windows.Forms.Label()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.CorrelationPicker = New correlationControl.CorrelationValuePicker()
        Me.ValidationErrors = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.NotesBox = New System.Windows.Forms.TextBox()
        Me.MainPanel = New Elegant.Ui.Panel()
        Me.ExitButton = New Elegant.Ui.Button()
        Me.InputGroup = New System.Windows.Forms.GroupBox()
        Me.AcceptButton = New Elegant.Ui.Button()
        Me.EvcTextBox = New Elegant.Ui.TextBox()
        Me.QcTextBox = New Elegant.Ui.TextBox()
        Me.NotesGroup = New System.Windows.Forms.GroupBox()
        Me.FormSkinner = New Elegant.Ui.FormFrameSkinner()
        CType(Me.ValidationErrors, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainPanel.SuspendLayout()
        Me.InputGroup.SuspendLayout()
        Me.NotesGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'EvcLabel
        '
        Me.EvcLabel.Font = New System.Drawing.Font("DejaVu Sans Mono", 8.999999!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EvcLabel.Location = New System.Drawing.Point(358, 363)
        Me.EvcLabel.Name = "Label8"
        Me.EvcLabel.Size = New System.Drawing.Size(285, 27)
        Me.EvcLabel.TabIndex = 72
        Me.EvcLabel.Text = "qc"
        Me.EvcLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'QcLabel
        '
        Me.QcLabel.Font = New System.Drawing.Font("DejaVu Sans Mono", 8.999999!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.QcLabel.Location = New System.Drawing.Point(358, 71)
        Me.QcLabel.Name = "Label1"
        Me.QcLabel.Size = New System.Drawing.Size(285, 68)
        Me.QcLabel.TabIndex = 70
        Me.QcLabel.Text = "qc"
        Me.QcLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'UnitLabel
        '
        Me.UnitLabel.Font = New System.Drawing.Font("DejaVu Sans Mono", 8.999999!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UnitLabel.Location = New System.Drawing.Point(261, 79)
        Me.UnitLabel.Name = "Label3"
        Me.UnitLabel.Size = New System.Drawing.Size(172, 68)
        Me.UnitLabel.TabIndex = 68
        Me.UnitLabel.Text = "qs"
        Me.UnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PrefixLabel
        '
        Me.PrefixLabel.Font = New System.Drawing.Font("DejaVu Sans Mono", 8.999999!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PrefixLabel.Location = New System.Drawing.Point(28, 68)
        Me.PrefixLabel.Name = "Label7"
        Me.PrefixLabel.Size = New System.Drawing.Size(43, 68)
        Me.PrefixLabel.TabIndex = 42
        Me.PrefixLabel.Text = "="
        Me.PrefixLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'EvcUnitLabel
        '
        Me.EvcUnitLabel.Font = New System.Drawing.Font("DejaVu Sans Mono", 8.999999!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EvcUnitLabel.Location = New System.Drawing.Point(71, 364)
        Me.EvcUnitLabel.Name = "Label6"
        Me.EvcUnitLabel.Size = New System.Drawing.Size(173, 68)
        Me.EvcUnitLabel.TabIndex = 66
        Me.EvcUnitLabel.Text = "cm3/gr3"
        Me.EvcUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TitleLabel
        '
        Me.TitleLabel.Font = New System.Drawing.Font("DejaVu Sans Mono", 8.999999!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(3, Byte))
        Me.TitleLabel.Location = New System.Drawing.Point(17, 332)
        Me.TitleLabel.Name = "Label5"
        Me.TitleLabel.Size = New System.Drawing.Size(71, 68)
        Me.TitleLabel.TabIndex = 27
        Me.TitleLabel.Text = "Esoil"
        Me.TitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CorrelationPicker
        '
        Me.CorrelationPicker.CurveSelectorVisible = True
        Me.CorrelationPicker.Font = New System.Drawing.Font("DejaVu Sans Condensed", 9.999999!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CorrelationPicker.GraphTitle = "Soil Cone Resistance Correlation"
        Me.CorrelationPicker.Location = New System.Drawing.Point(15, 21)
        Me.CorrelationPicker.Margin = New System.Windows.Forms.Padding(15)
        Me.CorrelationPicker.MinimumSize = New System.Drawing.Size(316, 65)
        Me.CorrelationPicker.Name = "CorrelationValuePicker1"
        Me.CorrelationPicker.Size = New System.Drawing.Size(316, 317)
        Me.CorrelationPicker.SymbolSize = 16
        Me.CorrelationPicker.TabIndex = 66
        Me.CorrelationPicker.titleReadOnly = True
        Me.CorrelationPicker.XAxisTitle = "Cone Resistance (php) = "
        Me.CorrelationPicker.YAxisTitle = "Esoil = "
        '
        'ValidationErrors
        '
        Me.ValidationErrors.ContainerControl = Me
        '
        'NotesBox
        '
        Me.NotesBox.BackColor = System.Drawing.SystemColors.Info
        Me.NotesBox.Location = New System.Drawing.Point(17, 66)
        Me.NotesBox.Multiline = True
        Me.NotesBox.Name = "TextBox1"
        Me.NotesBox.ReadOnly = True
        Me.NotesBox.Size = New System.Drawing.Size(325, 353)
        Me.NotesBox.TabIndex = 1
        Me.NotesBox.Text = resources.GetString("TextBox1.Text")
        '
        'MainPanel
        '
        Me.MainPanel.Controls.Add(Me.ExitButton)
        Me.MainPanel.Controls.Add(Me.InputGroup)
        Me.MainPanel.Controls.Add(Me.NotesGroup)
        Me.MainPanel.Controls.Add(Me.CorrelationPicker)
        Me.MainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainPanel.Id = "C0DD2577-758F-8E32-0419-01EE7B7FD6E1"
        Me.MainPanel.Location = New System.Drawing.Point(1, 1)
        Me.MainPanel.Name = "ElNzGroupPanel"
        Me.MainPanel.Size = New System.Drawing.Size(365, 366)
        Me.MainPanel.TabIndex = 76
        Me.MainPanel.Text = "ElNzGroupPanel"
        '
        'ExitButton
        '
        Me.ExitButton.Id = "82E96660-9F9C-1E53-ADE0-BDA59F4B56FC"
        Me.ExitButton.Location = New System.Drawing.Point(367, 368)
        Me.ExitButton.Name = "BTN_EXIT"
        Me.ExitButton.Size = New System.Drawing.Size(315, 78)
        Me.ExitButton.TabIndex = 77
        Me.ExitButton.Text = "Exit"
        Me.ExitButton.WordWrap = True
        '
        'InputGroup
        '
        Me.InputGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.InputGroup.Controls.Add(Me.EvcUnitLabel)
        Me.InputGroup.Controls.Add(Me.AcceptButton)
        Me.InputGroup.Controls.Add(Me.EvcTextBox)
        Me.InputGroup.Controls.Add(Me.EvcLabel)
        Me.InputGroup.Controls.Add(Me.QcTextBox)
        Me.InputGroup.Controls.Add(Me.TitleLabel)
        Me.InputGroup.Controls.Add(Me.QcLabel)
        Me.InputGroup.Controls.Add(Me.PrefixLabel)
        Me.InputGroup.Controls.Add(Me.UnitLabel)
        Me.InputGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.InputGroup.Location = New System.Drawing.Point(369, 370)
        Me.InputGroup.Name = "ResultGroupBox"
        Me.InputGroup.Size = New System.Drawing.Size(320, 44)
        Me.InputGroup.TabIndex = 43
        Me.InputGroup.TabStop = False
        Me.InputGroup.Text = "RESULT"
        '
        'AcceptButton
        '
        Me.AcceptButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.AcceptButton.Id = "687DDC22-8FB7-E867-FC3C-5E5208801B7C"
        Me.AcceptButton.Location = New System.Drawing.Point(2, 371)
        Me.AcceptButton.Name = "BTN_Accept"
        Me.AcceptButton.Size = New System.Drawing.Size(330, 75)
        Me.AcceptButton.TabIndex = 76
        Me.AcceptButton.Text = "Accept"
        '
        'EvcTextBox
        '
        Me.EvcTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.EvcTextBox.Id = "1FB33347-EFC3-E091-7A9A-C9AFE5C77138"
        Me.EvcTextBox.Location = New System.Drawing.Point(333, 363)
        Me.EvcTextBox.Name = "txtqS"
        Me.EvcTextBox.Size = New System.Drawing.Size(312, 67)
        Me.EvcTextBox.TabIndex = 75
        Me.EvcTextBox.Text = "0,00"
        Me.EvcTextBox.TextEditorWidth = 286
        '
        'QcTextBox
        '
        Me.QcTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.QcTextBox.Id = "996F12D8-7E87-EC10-05EF-C0F59C69052C"
        Me.QcTextBox.Location = New System.Drawing.Point(333, 72)
        Me.QcTextBox.Name = "TXT_qC"
        Me.QcTextBox.Size = New System.Drawing.Size(312, 67)
        Me.QcTextBox.TabIndex = 74
        Me.QcTextBox.Text = "0,00"
        Me.QcTextBox.TextEditorWidth = 286
        '
        'NotesGroup
        '
        Me.NotesGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.NotesGroup.Controls.Add(Me.NotesBox)
        Me.NotesGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.NotesGroup.Location = New System.Drawing.Point(369, 2)
        Me.NotesGroup.Name = "GroupBox2"
        Me.NotesGroup.Size = New System.Drawing.Size(320, 372)
        Me.NotesGroup.TabIndex = 76
        Me.NotesGroup.TabStop = False
        Me.NotesGroup.Text = "NOTES"
        '
        'FormSkinner
        '
        Me.FormSkinner.Form = Me
        '
        'ESTform_EsoilfromQc
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(365, 366)
        Me.Controls.Add(Me.MainPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MinimizeBox = False
        Me.Name = "ESTform_EsoilfromQc"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Esoil From Qc"
        CType(Me.ValidationErrors, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainPanel.ResumeLayout(False)
        Me.InputGroup.ResumeLayout(False)
        Me.InputGroup.PerformLayout()
        Me.NotesGroup.ResumeLayout(False)
        Me.NotesGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents QcLabel As System.Windows.Forms.Label
    Friend WithEvents UnitLabel As System.Windows.Forms.Label
    Friend WithEvents PrefixLabel As System.Windows.Forms.Label
    Friend WithEvents EvcUnitLabel As System.Windows.Forms.Label
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents CorrelationPicker As correlationControl.CorrelationValuePicker
    Friend WithEvents EvcLabel As System.Windows.Forms.Label
    Friend WithEvents ValidationErrors As System.Windows.Forms.ErrorProvider
    Friend WithEvents NotesBox As System.Windows.Forms.TextBox
    Friend WithEvents MainPanel As Elegant.Ui.Panel
    Friend WithEvents ExitButton As Elegant.Ui.Button
    Friend WithEvents InputGroup As System.Windows.Forms.GroupBox
    Friend Shadows WithEvents AcceptButton As Elegant.Ui.Button
    Friend WithEvents EvcTextBox As Elegant.Ui.TextBox
    Friend WithEvents QcTextBox As Elegant.Ui.TextBox
    Friend WithEvents NotesGroup As System.Windows.Forms.GroupBox
    Friend WithEvents FormSkinner As Elegant.Ui.FormFrameSkinner
End Class
