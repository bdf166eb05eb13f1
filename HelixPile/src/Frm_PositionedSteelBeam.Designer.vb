<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_PositionedSteelBeam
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
        Me.FirstValueBox = New System.Windows.Forms.TextBox()
        Me.FirstLabel = New System.Windows.Forms.Label()
        Me.FirstUnitLabel = New System.Windows.Forms.Label()
        Me.SecondValueBox = New System.Windows.Forms.TextBox()
        Me.SecondLabel = New System.Windows.Forms.Label()
        Me.SecondUnitLabel = New System.Windows.Forms.Label()
        Me.InputGroup = New System.Windows.Forms.GroupBox()
        Me.ThirdValueBox = New System.Windows.Forms.TextBox()
        Me.NoteLabel = New System.Windows.Forms.Label()
        Me.ThirdUnitLabel = New System.Windows.Forms.Label()
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.OkButton = New Elegant.Ui.Button()
        Me.ButtonSpacerPanel = New System.Windows.Forms.Panel()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.BeamNameBox = New System.Windows.Forms.TextBox()
        Me.HydinnerButton = New Elegant.Ui.Button()
        Me.ConfirmCheckBox = New System.Windows.Forms.CheckBox()
        Me.ImportButton = New Elegant.Ui.Button()
        Me.ImportDipButton = New Elegant.Ui.Button()
        Me.InputGroup.SuspendLayout()
        Me.ButtonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'FirstValueBox
        '
        Me.FirstValueBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(155, Byte), Integer), CType(CType(169, Byte), Integer))
        Me.FirstValueBox.Location = New System.Drawing.Point(263, 42)
        Me.FirstValueBox.Name = "cwe"
        Me.FirstValueBox.Size = New System.Drawing.Size(174, 42)
        Me.FirstValueBox.TabIndex = 310
        Me.FirstValueBox.Text = "0"
        '
        'FirstLabel
        '
        Me.FirstLabel.Font = New System.Drawing.Font("Arial Narrow", 10!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FirstLabel.Location = New System.Drawing.Point(72, 67)
        Me.FirstLabel.Name = "cwf"
        Me.FirstLabel.Size = New System.Drawing.Size(70, 27)
        Me.FirstLabel.TabIndex = 874
        Me.FirstLabel.Text = "b="
        Me.FirstLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FirstUnitLabel
        '
        Me.FirstUnitLabel.Location = New System.Drawing.Point(33, 68)
        Me.FirstUnitLabel.Name = "cwg"
        Me.FirstUnitLabel.Size = New System.Drawing.Size(70, 27)
        Me.FirstUnitLabel.TabIndex = 871
        Me.FirstUnitLabel.Text = "[cm]"
        '
        'SecondValueBox
        '
        Me.SecondValueBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(155, Byte), Integer), CType(CType(169, Byte), Integer))
        Me.SecondValueBox.Location = New System.Drawing.Point(1105, 66)
        Me.SecondValueBox.Name = "cwh"
        Me.SecondValueBox.Size = New System.Drawing.Size(174, 42)
        Me.SecondValueBox.TabIndex = 1082
        Me.SecondValueBox.Text = "0"
        '
        'SecondLabel
        '
        Me.SecondLabel.Font = New System.Drawing.Font("Arial Narrow", 10!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SecondLabel.Location = New System.Drawing.Point(446, 42)
        Me.SecondLabel.Name = "cwi"
        Me.SecondLabel.Size = New System.Drawing.Size(70, 27)
        Me.SecondLabel.TabIndex = 403
        Me.SecondLabel.Text = "tw="
        Me.SecondLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SecondUnitLabel
        '
        Me.SecondUnitLabel.Location = New System.Drawing.Point(870, 67)
        Me.SecondUnitLabel.Name = "cwj"
        Me.SecondUnitLabel.Size = New System.Drawing.Size(70, 27)
        Me.SecondUnitLabel.TabIndex = 892
        Me.SecondUnitLabel.Text = "[cm]"
        '
        'InputGroup
        '
        Me.InputGroup.Controls.Add(Me.ThirdValueBox)
        Me.InputGroup.Controls.Add(Me.NoteLabel)
        Me.InputGroup.Controls.Add(Me.ThirdUnitLabel)
        Me.InputGroup.Controls.Add(Me.SecondValueBox)
        Me.InputGroup.Controls.Add(Me.SecondLabel)
        Me.InputGroup.Controls.Add(Me.SecondUnitLabel)
        Me.InputGroup.Controls.Add(Me.FirstValueBox)
        Me.InputGroup.Controls.Add(Me.FirstLabel)
        Me.InputGroup.Controls.Add(Me.FirstUnitLabel)
        Me.InputGroup.Location = New System.Drawing.Point(4, 0)
        Me.InputGroup.Name = "cwk"
        Me.InputGroup.Size = New System.Drawing.Size(1601, 376)
        Me.InputGroup.TabIndex = 897
        Me.InputGroup.TabStop = False
        Me.InputGroup.Text = "Parameters"
        '
        'ThirdValueBox
        '
        Me.ThirdValueBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(155, Byte), Integer), CType(CType(169, Byte), Integer))
        Me.ThirdValueBox.Location = New System.Drawing.Point(1105, 260)
        Me.ThirdValueBox.Name = "cwl"
        Me.ThirdValueBox.Size = New System.Drawing.Size(174, 42)
        Me.ThirdValueBox.TabIndex = 908
        Me.ThirdValueBox.Text = "0"
        '
        'NoteLabel
        '
        Me.NoteLabel.Font = New System.Drawing.Font("Arial Narrow", 10!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NoteLabel.Location = New System.Drawing.Point(331, 173)
        Me.NoteLabel.Name = "cwm"
        Me.NoteLabel.Size = New System.Drawing.Size(344, 66)
        Me.NoteLabel.TabIndex = 897
        Me.NoteLabel.Text = "Additional Rectangular Section " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Height ="
        Me.NoteLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ThirdUnitLabel
        '
        Me.ThirdUnitLabel.Location = New System.Drawing.Point(870, 261)
        Me.ThirdUnitLabel.Name = "cwn"
        Me.ThirdUnitLabel.Size = New System.Drawing.Size(173, 14)
        Me.ThirdUnitLabel.TabIndex = 289
        Me.ThirdUnitLabel.Text = "[cm]"
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Controls.Add(Me.ButtonSpacerPanel)
        Me.ButtonPanel.Controls.Add(Me.CancelButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 1360)
        Me.ButtonPanel.Name = "cwo"
        Me.ButtonPanel.Size = New System.Drawing.Size(1091, 79)
        Me.ButtonPanel.TabIndex = 908
        '
        'OkButton
        '
        Me.OkButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.OkButton.Id = "acceptChanges"
        Me.OkButton.Location = New System.Drawing.Point(1516, 0)
        Me.OkButton.Name = "cwp"
        Me.OkButton.Size = New System.Drawing.Size(379, 79)
        Me.OkButton.TabIndex = 332
        Me.OkButton.Text = "Accept Changes"
        '
        'ButtonSpacerPanel
        '
        Me.ButtonSpacerPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.ButtonSpacerPanel.Location = New System.Drawing.Point(408, 0)
        Me.ButtonSpacerPanel.Name = "cwq"
        Me.ButtonSpacerPanel.Size = New System.Drawing.Size(66, 79)
        Me.ButtonSpacerPanel.TabIndex = 333
        '
        'CancelButton
        '
        Me.CancelButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.CancelButton.Id = "Cancel"
        Me.CancelButton.Location = New System.Drawing.Point(319, 0)
        Me.CancelButton.Name = "cwr"
        Me.CancelButton.Size = New System.Drawing.Size(379, 79)
        Me.CancelButton.TabIndex = 312
        Me.CancelButton.Text = "Cancel"
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Location = New System.Drawing.Point(24, 344)
        Me.DescriptionLabel.Name = "cws"
        Me.DescriptionLabel.Size = New System.Drawing.Size(294, 14)
        Me.DescriptionLabel.TabIndex = 1099
        Me.DescriptionLabel.Text = "Positioned Steel Beam"
        Me.DescriptionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BeamNameBox
        '
        Me.BeamNameBox.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.BeamNameBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.BeamNameBox.Enabled = False
        Me.BeamNameBox.Location = New System.Drawing.Point(1086, 458)
        Me.BeamNameBox.Name = "cwt"
        Me.BeamNameBox.Size = New System.Drawing.Size(894, 42)
        Me.BeamNameBox.TabIndex = 35
        '
        'HydinnerButton
        '
        Me.HydinnerButton.Id = "Button Libraries"
        Me.HydinnerButton.Location = New System.Drawing.Point(325, 344)
        Me.HydinnerButton.Name = "cwu"
        Me.HydinnerButton.Size = New System.Drawing.Size(286, 42)
        Me.HydinnerButton.TabIndex = 289
        Me.HydinnerButton.Text = "Add from Library"
        '
        'ConfirmCheckBox
        '
        Me.ConfirmCheckBox.AutoSize = True
        Me.ConfirmCheckBox.Location = New System.Drawing.Point(4, 1519)
        Me.ConfirmCheckBox.Name = "cwv"
        Me.ConfirmCheckBox.Size = New System.Drawing.Size(289, 28)
        Me.ConfirmCheckBox.TabIndex = 34
        Me.ConfirmCheckBox.Text = "Always use Positioned Steel Beams"
        Me.ConfirmCheckBox.UseVisualStyleBackColor = True
        '
        'ImportButton
        '
        Me.ImportButton.Id = "Button Import"
        Me.ImportButton.Location = New System.Drawing.Point(1086, 908)
        Me.ImportButton.Name = "cww"
        Me.ImportButton.Size = New System.Drawing.Size(398, 73)
        Me.ImportButton.TabIndex = 36
        Me.ImportButton.Text = "IMPORT steel beam from ANCHOR database"
        '
        'ImportDipButton
        '
        Me.ImportDipButton.Id = "Button Import"
        Me.ImportDipButton.Location = New System.Drawing.Point(1086, 1517)
        Me.ImportDipButton.Name = "cwx"
        Me.ImportDipButton.Size = New System.Drawing.Size(398, 73)
        Me.ImportDipButton.TabIndex = 360
        Me.ImportDipButton.Text = "Add from Ductile Iron Piles"
        '
        'FRM_PositionedSteelBeam
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4!, 11!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(41, Byte), Integer), CType(CType(167, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1091, 1532)
        Me.Controls.Add(Me.ImportDipButton)
        Me.Controls.Add(Me.ImportButton)
        Me.Controls.Add(Me.ConfirmCheckBox)
        Me.Controls.Add(Me.DescriptionLabel)
        Me.Controls.Add(Me.BeamNameBox)
        Me.Controls.Add(Me.HydinnerButton)
        Me.Controls.Add(Me.ButtonPanel)
        Me.Controls.Add(Me.InputGroup)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_PositionedSteelBeam"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "INPUT DATA"
        Me.InputGroup.ResumeLayout(False)
        Me.InputGroup.PerformLayout()
        Me.ButtonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents FirstValueBox As TextBox
    Friend WithEvents FirstLabel As Label
    Friend WithEvents FirstUnitLabel As Label
    Friend WithEvents SecondValueBox As TextBox
    Friend WithEvents SecondLabel As Label
    Friend WithEvents SecondUnitLabel As Label
    Friend WithEvents InputGroup As GroupBox
    Friend WithEvents ThirdValueBox As TextBox
    Friend WithEvents NoteLabel As Label
    Friend WithEvents ThirdUnitLabel As Label
    Friend WithEvents ButtonPanel As Panel
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents ButtonSpacerPanel As Panel
    Friend WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents DescriptionLabel As Label
    Friend WithEvents BeamNameBox As TextBox
    Friend WithEvents HydinnerButton As Elegant.Ui.Button
    Friend WithEvents ConfirmCheckBox As CheckBox
    Friend WithEvents ImportButton As Elegant.Ui.Button
    Friend WithEvents ImportDipButton As Elegant.Ui.Button
End Class
