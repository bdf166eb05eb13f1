<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ESTform_EU_OCR_PI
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ESTform_EU_OCR_PI))
        Me.ErrorNotifier = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.RatioLabel = New System.Windows.Forms.Label()
        Me.RatioHintLabel = New System.Windows.Forms.Label()
        Me.EqualsLabel = New System.Windows.Forms.Label()
        Me.MultiplyLabel = New System.Windows.Forms.Label()
        Me.DivideLabel = New System.Windows.Forms.Label()
        Me.MinusLabel = New System.Windows.Forms.Label()
        Me.UnitNameLabel = New System.Windows.Forms.Label()
        Me.OcrLabel = New System.Windows.Forms.Label()
        Me.TimesLabel = New System.Windows.Forms.Label()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.UnitLabel = New System.Windows.Forms.Label()
        Me.EuLabel = New System.Windows.Forms.Label()
        Me.SuLabel = New System.Windows.Forms.Label()
        Me.GraphTitleLabel = New System.Windows.Forms.Label()
        Me.CorrelationGraph = New correlationControl.CorrelationValuePicker()
        Me.InfoTextBox = New System.Windows.Forms.TextBox()
        Me.MainPanel = New Elegant.Ui.Panel()
        Me.ExitButton = New Elegant.Ui.Button()
        Me.InputGroup = New System.Windows.Forms.GroupBox()
        Me.AcceptButton = New Elegant.Ui.Button()
        Me.EuTextBox = New Elegant.Ui.TextBox()
        Me.SuTextBox = New Elegant.Ui.TextBox()
        Me.OcrTextBox = New Elegant.Ui.TextBox()
        Me.InfoGroup = New System.Windows.Forms.GroupBox()
        Me.FormSkinner = New Elegant.Ui.FormFrameSkinner()
        CType(Me.ErrorNotifier, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainPanel.SuspendLayout()
        Me.InputGroup.SuspendLayout()
        Me.InfoGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'ErrorNotifier
        '
        Me.ErrorNotifier.ContainerControl = Me
        '
        'RatioLabel
        '
        Me.RatioLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RatioLabel.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RatioLabel.Location = New System.Drawing.Point(374, 375)
        Me.RatioLabel.Name = "RatioLabel"
        Me.RatioLabel.Size = New System.Drawing.Size(331, 73)
        Me.RatioLabel.TabIndex = 304
        Me.RatioLabel.Text = "0"
        Me.RatioLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'RatioHintLabel
        '
        Me.RatioHintLabel.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RatioHintLabel.Location = New System.Drawing.Point(376, 377)
        Me.RatioHintLabel.Name = "RatioHintLabel"
        Me.RatioHintLabel.Size = New System.Drawing.Size(173, 68)
        Me.RatioHintLabel.TabIndex = 301
        Me.RatioHintLabel.Text = "-"
        '
        'EqualsLabel
        '
        Me.EqualsLabel.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EqualsLabel.Location = New System.Drawing.Point(304, 378)
        Me.EqualsLabel.Name = "EqualsLabel"
        Me.EqualsLabel.Size = New System.Drawing.Size(172, 68)
        Me.EqualsLabel.TabIndex = 263
        Me.EqualsLabel.Text = "-"
        Me.EqualsLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MultiplyLabel
        '
        Me.MultiplyLabel.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MultiplyLabel.Location = New System.Drawing.Point(69, 30)
        Me.MultiplyLabel.Name = "MultiplyLabel"
        Me.MultiplyLabel.Size = New System.Drawing.Size(43, 68)
        Me.MultiplyLabel.TabIndex = 54
        Me.MultiplyLabel.Text = "["
        Me.MultiplyLabel.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'DivideLabel
        '
        Me.DivideLabel.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DivideLabel.Location = New System.Drawing.Point(68, 33)
        Me.DivideLabel.Name = "DivideLabel"
        Me.DivideLabel.Size = New System.Drawing.Size(43, 68)
        Me.DivideLabel.TabIndex = 262
        Me.DivideLabel.Text = "["
        Me.DivideLabel.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'MinusLabel
        '
        Me.MinusLabel.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinusLabel.Location = New System.Drawing.Point(304, 289)
        Me.MinusLabel.Name = "MinusLabel"
        Me.MinusLabel.Size = New System.Drawing.Size(66, 68)
        Me.MinusLabel.TabIndex = 174
        Me.MinusLabel.Text = "-"
        '
        'UnitNameLabel
        '
        Me.UnitNameLabel.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UnitNameLabel.Location = New System.Drawing.Point(352, 321)
        Me.UnitNameLabel.Name = "UnitNameLabel"
        Me.UnitNameLabel.Size = New System.Drawing.Size(285, 68)
        Me.UnitNameLabel.TabIndex = 173
        Me.UnitNameLabel.Text = "="
        Me.UnitNameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'OcrLabel
        '
        Me.OcrLabel.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OcrLabel.Location = New System.Drawing.Point(288, 379)
        Me.OcrLabel.Name = "OcrLabel"
        Me.OcrLabel.Size = New System.Drawing.Size(172, 68)
        Me.OcrLabel.TabIndex = 260
        Me.OcrLabel.Text = "-"
        Me.OcrLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TimesLabel
        '
        Me.TimesLabel.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TimesLabel.Location = New System.Drawing.Point(77, 286)
        Me.TimesLabel.Name = "TimesLabel"
        Me.TimesLabel.Size = New System.Drawing.Size(43, 68)
        Me.TimesLabel.TabIndex = 258
        Me.TimesLabel.Text = "["
        Me.TimesLabel.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'TitleLabel
        '
        Me.TitleLabel.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TitleLabel.Location = New System.Drawing.Point(76, 380)
        Me.TitleLabel.Name = "TitleLabel"
        Me.TitleLabel.Size = New System.Drawing.Size(43, 68)
        Me.TitleLabel.TabIndex = 74
        Me.TitleLabel.Text = "["
        Me.TitleLabel.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'UnitLabel
        '
        Me.UnitLabel.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UnitLabel.Location = New System.Drawing.Point(352, 381)
        Me.UnitLabel.Name = "UnitLabel"
        Me.UnitLabel.Size = New System.Drawing.Size(296, 68)
        Me.UnitLabel.TabIndex = 70
        Me.UnitLabel.Text = "Factor RATIO:"
        '
        'EuLabel
        '
        Me.EuLabel.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EuLabel.Location = New System.Drawing.Point(77, 71)
        Me.EuLabel.Name = "EuLabel"
        Me.EuLabel.Size = New System.Drawing.Size(54, 68)
        Me.EuLabel.TabIndex = 42
        Me.EuLabel.Text = "Eu/p0 ="
        Me.EuLabel.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'SuLabel
        '
        Me.SuLabel.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SuLabel.Location = New System.Drawing.Point(342, 382)
        Me.SuLabel.Name = "SuLabel"
        Me.SuLabel.Size = New System.Drawing.Size(173, 68)
        Me.SuLabel.TabIndex = 66
        Me.SuLabel.Text = "-"
        '
        'GraphTitleLabel
        '
        Me.GraphTitleLabel.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GraphTitleLabel.Location = New System.Drawing.Point(26, 375)
        Me.GraphTitleLabel.Name = "GraphTitleLabel"
        Me.GraphTitleLabel.Size = New System.Drawing.Size(285, 67)
        Me.GraphTitleLabel.TabIndex = 306
        Me.GraphTitleLabel.Text = "Computed Site Ground Response Factor =:"
        Me.GraphTitleLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'CorrelationGraph
        '
        Me.CorrelationGraph.CurveSelectorVisible = True
        Me.CorrelationGraph.Dock = System.Windows.Forms.DockStyle.Left
        Me.CorrelationGraph.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CorrelationGraph.GraphTitle = "Line search: User-Defined Soil Response"
        Me.CorrelationGraph.Location = New System.Drawing.Point(0, 0)
        Me.CorrelationGraph.Margin = New System.Windows.Forms.Padding(15)
        Me.CorrelationGraph.MinimumSize = New System.Drawing.Size(316, 65)
        Me.CorrelationGraph.Name = "CorrelationGraph"
        Me.CorrelationGraph.Size = New System.Drawing.Size(316, 383)
        Me.CorrelationGraph.SymbolSize = 5.0!
        Me.CorrelationGraph.TabIndex = 74
        Me.CorrelationGraph.titleReadOnly = True
        Me.CorrelationGraph.XAxisTitle = "OCR"
        Me.CorrelationGraph.YAxisTitle = "relationship Eu / Su"
        '
        'InfoTextBox
        '
        Me.InfoTextBox.BackColor = System.Drawing.SystemColors.Info
        Me.InfoTextBox.Location = New System.Drawing.Point(5, 67)
        Me.InfoTextBox.Multiline = True
        Me.InfoTextBox.Name = "InfoTextBox"
        Me.InfoTextBox.ReadOnly = True
        Me.InfoTextBox.Size = New System.Drawing.Size(325, 384)
        Me.InfoTextBox.TabIndex = 1
        Me.InfoTextBox.Text = resources.GetString("InfoTextBox.Text")
        '
        'MainPanel
        '
        Me.MainPanel.Controls.Add(Me.ExitButton)
        Me.MainPanel.Controls.Add(Me.InputGroup)
        Me.MainPanel.Controls.Add(Me.InfoGroup)
        Me.MainPanel.Controls.Add(Me.CorrelationGraph)
        Me.MainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainPanel.Id = "2768f256-7dd9-4b67-ab2c-5f7fcf3d4abe"
        Me.MainPanel.Location = New System.Drawing.Point(0, 0)
        Me.MainPanel.Name = "Panel1"
        Me.MainPanel.Size = New System.Drawing.Size(346, 383)
        Me.MainPanel.TabIndex = 77
        Me.MainPanel.Text = "Panel1"
        '
        'ExitButton
        '
        Me.ExitButton.Id = "94e28d8d-5283-4953-95bd-f5ad8fc1f197"
        Me.ExitButton.Location = New System.Drawing.Point(323, 385)
        Me.ExitButton.Name = "ExitButton"
        Me.ExitButton.Size = New System.Drawing.Size(320, 78)
        Me.ExitButton.TabIndex = 79
        Me.ExitButton.Text = "EXIT"
        Me.ExitButton.WordWrap = True
        '
        'InputGroup
        '
        Me.InputGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.InputGroup.Controls.Add(Me.MinusLabel)
        Me.InputGroup.Controls.Add(Me.AcceptButton)
        Me.InputGroup.Controls.Add(Me.EuTextBox)
        Me.InputGroup.Controls.Add(Me.RatioLabel)
        Me.InputGroup.Controls.Add(Me.SuTextBox)
        Me.InputGroup.Controls.Add(Me.EuLabel)
        Me.InputGroup.Controls.Add(Me.OcrTextBox)
        Me.InputGroup.Controls.Add(Me.RatioHintLabel)
        Me.InputGroup.Controls.Add(Me.GraphTitleLabel)
        Me.InputGroup.Controls.Add(Me.EqualsLabel)
        Me.InputGroup.Controls.Add(Me.SuLabel)
        Me.InputGroup.Controls.Add(Me.MultiplyLabel)
        Me.InputGroup.Controls.Add(Me.UnitLabel)
        Me.InputGroup.Controls.Add(Me.DivideLabel)
        Me.InputGroup.Controls.Add(Me.TitleLabel)
        Me.InputGroup.Controls.Add(Me.TimesLabel)
        Me.InputGroup.Controls.Add(Me.UnitNameLabel)
        Me.InputGroup.Controls.Add(Me.OcrLabel)
        Me.InputGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(130, Byte), Integer))
        Me.InputGroup.Location = New System.Drawing.Point(323, 386)
        Me.InputGroup.Name = "InputGroup"
        Me.InputGroup.Size = New System.Drawing.Size(320, 387)
        Me.InputGroup.TabIndex = 78
        Me.InputGroup.TabStop = False
        Me.InputGroup.Text = "Recomendación/Calibración"
        '
        'AcceptButton
        '
        Me.AcceptButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.AcceptButton.Id = "cc1c4bcc-b4ff-403d-84d2-8bf5171a9908"
        Me.AcceptButton.Location = New System.Drawing.Point(3, 388)
        Me.AcceptButton.Name = "AcceptButton"
        Me.AcceptButton.Size = New System.Drawing.Size(330, 73)
        Me.AcceptButton.TabIndex = 294
        Me.AcceptButton.Text = "Click y enviar"
        '
        'EuTextBox
        '
        Me.EuTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.EuTextBox.Id = "4ce99cfa-3d1a-4b8b-a1cd-28deb46313ba"
        Me.EuTextBox.Location = New System.Drawing.Point(389, 308)
        Me.EuTextBox.Name = "EuTextBox"
        Me.EuTextBox.Size = New System.Drawing.Size(312, 67)
        Me.EuTextBox.TabIndex = 296
        Me.EuTextBox.Text = "15.00"
        Me.EuTextBox.TextEditorWidth = 286
        '
        'SuTextBox
        '
        Me.SuTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.SuTextBox.Id = "ec9d7c2c-bc53-4c91-b773-432ba8b73dae"
        Me.SuTextBox.Location = New System.Drawing.Point(389, 292)
        Me.SuTextBox.Name = "SuTextBox"
        Me.SuTextBox.Size = New System.Drawing.Size(312, 67)
        Me.SuTextBox.TabIndex = 298
        Me.SuTextBox.Text = "Eu ="
        Me.SuTextBox.TextEditorWidth = 286
        '
        'OcrTextBox
        '
        Me.OcrTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.OcrTextBox.Id = "ac357a12-5dce-4f27-9e5a-8a4f8aa652ef"
        Me.OcrTextBox.Location = New System.Drawing.Point(389, 71)
        Me.OcrTextBox.Name = "OcrTextBox"
        Me.OcrTextBox.Size = New System.Drawing.Size(312, 67)
        Me.OcrTextBox.TabIndex = 390
        Me.OcrTextBox.Text = "Se"
        Me.OcrTextBox.TextEditorWidth = 286
        '
        'InfoGroup
        '
        Me.InfoGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.InfoGroup.Controls.Add(Me.InfoTextBox)
        Me.InfoGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(130, Byte), Integer))
        Me.InfoGroup.Location = New System.Drawing.Point(323, 3)
        Me.InfoGroup.Name = "InfoGroup"
        Me.InfoGroup.Size = New System.Drawing.Size(320, 391)
        Me.InfoGroup.TabIndex = 77
        Me.InfoGroup.TabStop = False
        Me.InfoGroup.Text = "Comentarios"
        '
        'FormSkinner
        '
        Me.FormSkinner.Form = Me
        '
        'ESTform_EU_OCR_PI
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(346, 383)
        Me.Controls.Add(Me.MainPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ESTform_EU_OCR_PI"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Calibración de parámetros de liquefacción: Cu/Po"
        CType(Me.ErrorNotifier, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainPanel.ResumeLayout(False)
        Me.InputGroup.ResumeLayout(False)
        Me.InputGroup.PerformLayout()
        Me.InfoGroup.ResumeLayout(False)
        Me.InfoGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ErrorNotifier As System.Windows.Forms.ErrorProvider
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents UnitLabel As System.Windows.Forms.Label
    Friend WithEvents EuLabel As System.Windows.Forms.Label
    Friend WithEvents SuLabel As System.Windows.Forms.Label
    Friend WithEvents CorrelationGraph As correlationControl.CorrelationValuePicker
    Friend WithEvents UnitNameLabel As System.Windows.Forms.Label
    Friend WithEvents OcrLabel As System.Windows.Forms.Label
    Friend WithEvents TimesLabel As System.Windows.Forms.Label
    Friend WithEvents GraphTitleLabel As System.Windows.Forms.Label
    Friend WithEvents EqualsLabel As System.Windows.Forms.Label
    Friend WithEvents MultiplyLabel As System.Windows.Forms.Label
    Friend WithEvents DivideLabel As System.Windows.Forms.Label
    Friend WithEvents MinusLabel As System.Windows.Forms.Label
    Friend WithEvents RatioLabel As System.Windows.Forms.Label
    Friend WithEvents RatioHintLabel As System.Windows.Forms.Label
    Friend WithEvents InfoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MainPanel As Elegant.Ui.Panel
    Friend WithEvents InputGroup As System.Windows.Forms.GroupBox
    Friend WithEvents InfoGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ExitButton As Elegant.Ui.Button
    Friend WithEvents AcceptButton As Elegant.Ui.Button
    Friend WithEvents EuTextBox As Elegant.Ui.TextBox
    Friend WithEvents SuTextBox As Elegant.Ui.TextBox
    Friend WithEvents OcrTextBox As Elegant.Ui.TextBox
    Friend WithEvents FormSkinner As Elegant.Ui.FormFrameSkinner
End Class
