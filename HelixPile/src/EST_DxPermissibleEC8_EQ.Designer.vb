<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EST_DxPermissibleEC8_EQ
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata a mano o con la finestra di progettazione di Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.SymbolLabel = New System.Windows.Forms.Label()
        Me.ResultLabel = New System.Windows.Forms.Label()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.HeaderLabel = New System.Windows.Forms.Label()
        Me.LowerLabel = New System.Windows.Forms.Label()
        Me.DimensionLabel = New System.Windows.Forms.Label()
        Me.ItemLabel = New System.Windows.Forms.Label()
        Me.UnitLabel = New System.Windows.Forms.Label()
        Me.NoteLabel = New System.Windows.Forms.Label()
        Me.CodeLabel = New System.Windows.Forms.Label()
        Me.ValueLabel = New System.Windows.Forms.Label()
        Me.CorrelationPicker = New correlationControl.CorrelationValuePicker()
        Me.ValidationErrors = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.MainPanel = New Elegant.Ui.Panel()
        Me.ExitButton = New Elegant.Ui.Button()
        Me.InputGroup = New System.Windows.Forms.GroupBox()
        Me.AcceptButton = New Elegant.Ui.Button()
        Me.StTextBox = New Elegant.Ui.TextBox()
        Me.RTextBox = New Elegant.Ui.TextBox()
        Me.DxTextBox = New Elegant.Ui.TextBox()
        Me.ImpTextBox = New Elegant.Ui.TextBox()
        Me.SsTextBox = New Elegant.Ui.TextBox()
        Me.AbaseTextBox = New Elegant.Ui.TextBox()
        Me.FormSkinner = New Elegant.Ui.FormFrameSkinner()
        CType(Me.ValidationErrors, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainPanel.SuspendLayout()
        Me.InputGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'SymbolLabel
        '
        Me.SymbolLabel.Font = New System.Drawing.Font("Calibri", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.SymbolLabel.Location = New System.Drawing.Point(257, 326)
        Me.SymbolLabel.Name = "Label22"
        Me.SymbolLabel.Size = New System.Drawing.Size(43, 68)
        Me.SymbolLabel.TabIndex = 312
        Me.SymbolLabel.Text = "[mm]"
        Me.SymbolLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ResultLabel
        '
        Me.ResultLabel.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.ResultLabel.Location = New System.Drawing.Point(257, 256)
        Me.ResultLabel.Name = "Label31"
        Me.ResultLabel.Size = New System.Drawing.Size(257, 68)
        Me.ResultLabel.TabIndex = 332
        Me.ResultLabel.Text = "Cm/Ms^2"
        '
        'TitleLabel
        '
        Me.TitleLabel.Font = New System.Drawing.Font("Calibri", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.TitleLabel.Location = New System.Drawing.Point(27, 72)
        Me.TitleLabel.Name = "Label30"
        Me.TitleLabel.Size = New System.Drawing.Size(71, 68)
        Me.TitleLabel.TabIndex = 292
        Me.TitleLabel.Text = "(From SLC)"
        Me.TitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Font = New System.Drawing.Font("Calibri", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.DescriptionLabel.Location = New System.Drawing.Point(61, 74)
        Me.DescriptionLabel.Name = "Label11"
        Me.DescriptionLabel.Size = New System.Drawing.Size(285, 68)
        Me.DescriptionLabel.TabIndex = 286
        Me.DescriptionLabel.Text = "Required Operative Life "
        Me.DescriptionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'HeaderLabel
        '
        Me.HeaderLabel.Font = New System.Drawing.Font("Calibri", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.HeaderLabel.Location = New System.Drawing.Point(257, 63)
        Me.HeaderLabel.Name = "Label12"
        Me.HeaderLabel.Size = New System.Drawing.Size(43, 68)
        Me.HeaderLabel.TabIndex = 290
        Me.HeaderLabel.Text = "[Years]"
        Me.HeaderLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LowerLabel
        '
        Me.LowerLabel.Font = New System.Drawing.Font("Calibri", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.LowerLabel.Location = New System.Drawing.Point(72, 1522)
        Me.LowerLabel.Name = "Label13"
        Me.LowerLabel.Size = New System.Drawing.Size(71, 68)
        Me.LowerLabel.TabIndex = 293
        Me.LowerLabel.Text = "(From SLC)"
        Me.LowerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DimensionLabel
        '
        Me.DimensionLabel.Font = New System.Drawing.Font("Calibri", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.DimensionLabel.Location = New System.Drawing.Point(306, 169)
        Me.DimensionLabel.Name = "Label14"
        Me.DimensionLabel.Size = New System.Drawing.Size(72, 68)
        Me.DimensionLabel.TabIndex = 298
        Me.DimensionLabel.Text = "[mm]"
        '
        'ItemLabel
        '
        Me.ItemLabel.Font = New System.Drawing.Font("Calibri", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.ItemLabel.Location = New System.Drawing.Point(74, 289)
        Me.ItemLabel.Name = "Label15"
        Me.ItemLabel.Size = New System.Drawing.Size(43, 68)
        Me.ItemLabel.TabIndex = 74
        Me.ItemLabel.Text = "[mm]"
        Me.ItemLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'UnitLabel
        '
        Me.UnitLabel.Font = New System.Drawing.Font("Calibri", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.UnitLabel.Location = New System.Drawing.Point(61, 1103)
        Me.UnitLabel.Name = "Label16"
        Me.UnitLabel.Size = New System.Drawing.Size(285, 27)
        Me.UnitLabel.TabIndex = 72
        Me.UnitLabel.Text = "Spectrum Shift"
        Me.UnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'NoteLabel
        '
        Me.NoteLabel.Font = New System.Drawing.Font("Calibri", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.NoteLabel.Location = New System.Drawing.Point(298, 379)
        Me.NoteLabel.Name = "Label17"
        Me.NoteLabel.Size = New System.Drawing.Size(172, 68)
        Me.NoteLabel.TabIndex = 68
        Me.NoteLabel.Text = "Critical Accelleration "
        Me.NoteLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CodeLabel
        '
        Me.CodeLabel.Font = New System.Drawing.Font("Calibri", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.CodeLabel.Location = New System.Drawing.Point(73, 286)
        Me.CodeLabel.Name = "Label20"
        Me.CodeLabel.Size = New System.Drawing.Size(43, 68)
        Me.CodeLabel.TabIndex = 42
        Me.CodeLabel.Text = "[mm]"
        Me.CodeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ValueLabel
        '
        Me.ValueLabel.Font = New System.Drawing.Font("Calibri", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.ValueLabel.Location = New System.Drawing.Point(298, 38)
        Me.ValueLabel.Name = "Label25"
        Me.ValueLabel.Size = New System.Drawing.Size(172, 68)
        Me.ValueLabel.TabIndex = 334
        Me.ValueLabel.Text = "Critic. Accell. R d"
        Me.ValueLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CorrelationPicker
        '
        Me.CorrelationPicker.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CorrelationPicker.CurveSelectorVisible = False
        Me.CorrelationPicker.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.CorrelationPicker.GraphTitle = "Permissible Displacement d(R)"
        Me.CorrelationPicker.Location = New System.Drawing.Point(1, 1)
        Me.CorrelationPicker.Margin = New System.Windows.Forms.Padding(15)
        Me.CorrelationPicker.MinimumSize = New System.Drawing.Size(831, 41)
        Me.CorrelationPicker.Name = "CorrelationValuePicker1"
        Me.CorrelationPicker.Size = New System.Drawing.Size(2104, 795)
        Me.CorrelationPicker.SymbolSize = 16
        Me.CorrelationPicker.TabIndex = 71
        Me.CorrelationPicker.titleReadOnly = False
        Me.CorrelationPicker.XAxisTitle = "Correlation Value "
        Me.CorrelationPicker.YAxisTitle = "Permissible Displ   d(R)"
        '
        'ValidationErrors
        '
        Me.ValidationErrors.ContainerControl = Me
        '
        'MainPanel
        '
        Me.MainPanel.Controls.Add(Me.ExitButton)
        Me.MainPanel.Controls.Add(Me.InputGroup)
        Me.MainPanel.Controls.Add(Me.CorrelationPicker)
        Me.MainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainPanel.Id = "9e0cc429-495e-4068-992b-f308ceaeb8a7"
        Me.MainPanel.Location = New System.Drawing.Point(1, 1)
        Me.MainPanel.Name = "Panel1"
        Me.MainPanel.Size = New System.Drawing.Size(2105, 819)
        Me.MainPanel.TabIndex = 74
        Me.MainPanel.Text = "Panel1"
        '
        'ExitButton
        '
        Me.ExitButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ExitButton.Id = "c9abf7f2-485a-4400-a599-f00e3ecacb5c"
        Me.ExitButton.Location = New System.Drawing.Point(316, 2106)
        Me.ExitButton.Name = "Button3"
        Me.ExitButton.Size = New System.Drawing.Size(330, 78)
        Me.ExitButton.TabIndex = 75
        Me.ExitButton.Text = "Exit"
        Me.ExitButton.WordWrap = False
        '
        'InputGroup
        '
        Me.InputGroup.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.InputGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.InputGroup.Controls.Add(Me.AcceptButton)
        Me.InputGroup.Controls.Add(Me.StTextBox)
        Me.InputGroup.Controls.Add(Me.RTextBox)
        Me.InputGroup.Controls.Add(Me.TitleLabel)
        Me.InputGroup.Controls.Add(Me.DxTextBox)
        Me.InputGroup.Controls.Add(Me.SymbolLabel)
        Me.InputGroup.Controls.Add(Me.ImpTextBox)
        Me.InputGroup.Controls.Add(Me.ValueLabel)
        Me.InputGroup.Controls.Add(Me.ResultLabel)
        Me.InputGroup.Controls.Add(Me.SsTextBox)
        Me.InputGroup.Controls.Add(Me.CodeLabel)
        Me.InputGroup.Controls.Add(Me.AbaseTextBox)
        Me.InputGroup.Controls.Add(Me.NoteLabel)
        Me.InputGroup.Controls.Add(Me.UnitLabel)
        Me.InputGroup.Controls.Add(Me.DescriptionLabel)
        Me.InputGroup.Controls.Add(Me.ItemLabel)
        Me.InputGroup.Controls.Add(Me.DimensionLabel)
        Me.InputGroup.Controls.Add(Me.HeaderLabel)
        Me.InputGroup.Controls.Add(Me.LowerLabel)
        Me.InputGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(84, Byte), Integer), CType(CType(101, Byte), Integer))
        Me.InputGroup.Location = New System.Drawing.Point(2107, 873)
        Me.InputGroup.Name = "GroupBox1"
        Me.InputGroup.Size = New System.Drawing.Size(320, 1546)
        Me.InputGroup.TabIndex = 74
        Me.InputGroup.TabStop = True
        Me.InputGroup.Text = "Required Data"
        '
        'AcceptButton
        '
        Me.AcceptButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.AcceptButton.Id = "2a28d9f2-4b59-4683-9c63-ecff448e2702"
        Me.AcceptButton.Location = New System.Drawing.Point(2, 1535)
        Me.AcceptButton.Name = "Button1"
        Me.AcceptButton.Size = New System.Drawing.Size(330, 73)
        Me.AcceptButton.TabIndex = 1086
        Me.AcceptButton.Text = "Accept"
        '
        'StTextBox
        '
        Me.StTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.StTextBox.Enabled = True
        Me.StTextBox.Id = "ba350cb4-db64-4e8d-9e8c-2d8cff5e793d"
        Me.StTextBox.Location = New System.Drawing.Point(297, 34)
        Me.StTextBox.Name = "TXT_R"
        Me.StTextBox.Size = New System.Drawing.Size(312, 67)
        Me.StTextBox.TabIndex = 363
        Me.StTextBox.Text = "2.98"
        Me.StTextBox.TextEditorWidth = 286
        '
        'RTextBox
        '
        Me.RTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.RTextBox.Id = "ef89e588-b73d-428f-a738-3d704408f8e2"
        Me.RTextBox.Location = New System.Drawing.Point(297, 319)
        Me.RTextBox.Name = "TXT_Dx"
        Me.RTextBox.Size = New System.Drawing.Size(312, 67)
        Me.RTextBox.TabIndex = 396
        Me.RTextBox.Text = "10"
        Me.RTextBox.TextEditorWidth = 286
        '
        'DxTextBox
        '
        Me.DxTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.DxTextBox.Id = "1cdd436a-47d8-4f5b-a322-3778e5da7ab8"
        Me.DxTextBox.Location = New System.Drawing.Point(297, 1361)
        Me.DxTextBox.Name = "TXT_SS"
        Me.DxTextBox.Size = New System.Drawing.Size(312, 67)
        Me.DxTextBox.TabIndex = 376
        Me.DxTextBox.Text = "0.51"
        Me.DxTextBox.TextEditorWidth = 286
        '
        'ImpTextBox
        '
        Me.ImpTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.ImpTextBox.Enabled = True
        Me.ImpTextBox.Id = "3c012fe4-1581-4def-bae3-57fa418884cf"
        Me.ImpTextBox.Location = New System.Drawing.Point(297, 63)
        Me.ImpTextBox.Name = "Txt_IMP"
        Me.ImpTextBox.Size = New System.Drawing.Size(312, 67)
        Me.ImpTextBox.TabIndex = 379
        Me.ImpTextBox.Text = "30.00"
        Me.ImpTextBox.TextEditorWidth = 286
        '
        'SsTextBox
        '
        Me.SsTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.SsTextBox.Enabled = True
        Me.SsTextBox.Id = "8aeed068-2318-4af6-b831-a3077c7489be"
        Me.SsTextBox.Location = New System.Drawing.Point(297, 292)
        Me.SsTextBox.Name = "TXT_A0"
        Me.SsTextBox.Size = New System.Drawing.Size(312, 67)
        Me.SsTextBox.TabIndex = 285
        Me.SsTextBox.Text = "2.8"
        Me.SsTextBox.TextEditorWidth = 286
        '
        'AbaseTextBox
        '
        Me.AbaseTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.AbaseTextBox.Id = "e9723e22-68d5-4df0-9471-fac98d081de8"
        Me.AbaseTextBox.Location = New System.Drawing.Point(297, 75)
        Me.AbaseTextBox.Name = "TXT_pga"
        Me.AbaseTextBox.Size = New System.Drawing.Size(312, 67)
        Me.AbaseTextBox.TabIndex = 331
        Me.AbaseTextBox.Text = "0.449"
        Me.AbaseTextBox.TextEditorWidth = 286
        '
        'FormSkinner
        '
        Me.FormSkinner.Form = Me
        '
        'EST_DxPermissibleEC8_EQ
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(2105, 819)
        Me.Controls.Add(Me.MainPanel)
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.MinimumSize = New System.Drawing.Size(1931, 65)
        Me.Name = "EST_DxPermissibleEC8_EQ"
        Me.ShowIcon = True
        Me.ShowInTaskbar = True
        Me.Text = "Permissible at critical acceleration Acce_R d^d(R)"
        CType(Me.ValidationErrors, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainPanel.ResumeLayout(True)
        Me.InputGroup.ResumeLayout(True)
        Me.InputGroup.PerformLayout()
        Me.ResumeLayout(True)

    End Sub
    Friend WithEvents DescriptionLabel As Label
    Friend WithEvents HeaderLabel As Label
    Friend WithEvents LowerLabel As Label
    Friend WithEvents DimensionLabel As Label
    Friend WithEvents ItemLabel As Label
    Friend WithEvents UnitLabel As Label
    Friend WithEvents NoteLabel As Label
    Friend WithEvents CodeLabel As Label
    Friend WithEvents CorrelationPicker As correlationControl.CorrelationValuePicker
    Friend WithEvents ValueLabel As Label
    Friend WithEvents ResultLabel As Label
    Friend WithEvents TitleLabel As Label
    Friend WithEvents SymbolLabel As Label
    Friend WithEvents ValidationErrors As ErrorProvider
    Friend WithEvents MainPanel As Elegant.Ui.Panel
    Friend WithEvents InputGroup As GroupBox
    Friend WithEvents StTextBox As Elegant.Ui.TextBox
    Friend WithEvents RTextBox As Elegant.Ui.TextBox
    Friend WithEvents DxTextBox As Elegant.Ui.TextBox
    Friend WithEvents ImpTextBox As Elegant.Ui.TextBox
    Friend WithEvents SsTextBox As Elegant.Ui.TextBox
    Friend WithEvents AbaseTextBox As Elegant.Ui.TextBox
    Friend WithEvents ExitButton As Elegant.Ui.Button
    Friend WithEvents AcceptButton As Elegant.Ui.Button
    Friend WithEvents FormSkinner As Elegant.Ui.FormFrameSkinner
End Class
