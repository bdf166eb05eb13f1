<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ESTForm_DR_qC_Baldi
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
Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ESTForm_DR_qC_Baldi))
        Me.CurvePicker = New correlationControl.CorrelationValuePicker()
        Me.LabelCorrelation = New System.Windows.Forms.Label()
        Me.LabelDrUnit = New System.Windows.Forms.Label()
        Me.LabelSveUnit = New System.Windows.Forms.Label()
        Me.LabelQcUnit = New System.Windows.Forms.Label()
        Me.LabelRelativeDensityCaption = New System.Windows.Forms.Label()
        Me.LabelDescription = New System.Windows.Forms.Label()
        Me.LabelSveValue = New System.Windows.Forms.Label()
        Me.LabelDrValue = New System.Windows.Forms.Label()
        Me.LabelCaption = New System.Windows.Forms.Label()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.MainPanel = New Elegant.Ui.Panel()
        Me.ExitButton = New Elegant.Ui.Button()
        Me.InputGroup = New System.Windows.Forms.GroupBox()
        Me.DrTextBox = New Elegant.Ui.TextBox()
        Me.AcceptButton = New Elegant.Ui.Button()
        Me.SveTextBox = New Elegant.Ui.TextBox()
        Me.QcTextBox = New Elegant.Ui.TextBox()
        Me.GraphGroup = New System.Windows.Forms.GroupBox()
        Me.InfoTextBox = New System.Windows.Forms.TextBox()
        Me.FrameSkinner = New Elegant.Ui.FormFrameSkinner()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainPanel.SuspendLayout()
        Me.InputGroup.SuspendLayout()
        Me.GraphGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'CurvePicker
        '
        Me.CurvePicker.CurveSelectorVisible = CBool(0)
        Me.CurvePicker.Font = New System.Drawing.Font("Tahoma", 10.0!, CType(1, System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.CurvePicker.GraphTitle = ""
        Me.CurvePicker.Location = New System.Drawing.Point(1, 1)
        Me.CurvePicker.Margin = New System.Windows.Forms.Padding(15)
        Me.CurvePicker.MinimumSize = New System.Drawing.Size(316, 65)
        Me.CurvePicker.Name = "CurvePicker"
        Me.CurvePicker.Size = New System.Drawing.Size(316, 341)
        Me.CurvePicker.SymbolSize = 16
        Me.CurvePicker.TabIndex = 69
        Me.CurvePicker.titleReadOnly = CBool(0)
        Me.CurvePicker.XAxisTitle = "q_c"
        Me.CurvePicker.YAxisTitle = " D_r"
        '
        'LabelCorrelation
        '
        Me.LabelCorrelation.Font = New System.Drawing.Font("Tahoma", 8.0!, CType(1, System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Pixel, CType(3, Byte))
        Me.LabelCorrelation.Location = New System.Drawing.Point(80, 312)
        Me.LabelCorrelation.Name = "LabelCorrelation"
        Me.LabelCorrelation.Size = New System.Drawing.Size(71, 68)
        Me.LabelCorrelation.TabIndex = 293
        Me.LabelCorrelation.Text = "D_r ="
        Me.LabelCorrelation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelDrUnit
        '
        Me.LabelDrUnit.Font = New System.Drawing.Font("Arial Unicode MS", 8.0!, CType(1, System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Pixel, CType(1, Byte))
        Me.LabelDrUnit.Location = New System.Drawing.Point(81, 342)
        Me.LabelDrUnit.Name = "LabelDrUnit"
        Me.LabelDrUnit.Size = New System.Drawing.Size(43, 68)
        Me.LabelDrUnit.TabIndex = 294
        Me.LabelDrUnit.Text = "q_c"
        Me.LabelDrUnit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelSveUnit
        '
        Me.LabelSveUnit.Font = New System.Drawing.Font("Arial Unicode MS", 8.0!, CType(1, System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Pixel, CType(1, Byte))
        Me.LabelSveUnit.Location = New System.Drawing.Point(343, 331)
        Me.LabelSveUnit.Name = "LabelSveUnit"
        Me.LabelSveUnit.Size = New System.Drawing.Size(81, 68)
        Me.LabelSveUnit.TabIndex = 296
        Me.LabelSveUnit.Text = "(%)"
        '
        'LabelQcUnit
        '
        Me.LabelQcUnit.Font = New System.Drawing.Font("Arial Unicode MS", 8.0!, CType(1, System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Pixel, CType(1, Byte))
        Me.LabelQcUnit.Location = New System.Drawing.Point(342, 344)
        Me.LabelQcUnit.Name = "LabelQcUnit"
        Me.LabelQcUnit.Size = New System.Drawing.Size(72, 68)
        Me.LabelQcUnit.TabIndex = 298
        Me.LabelQcUnit.Text = "(MPa)"
        '
        'LabelRelativeDensityCaption
        '
        Me.LabelRelativeDensityCaption.Font = New System.Drawing.Font("Arial Unicode MS", 8.0!, CType(1, System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Pixel, CType(1, Byte))
        Me.LabelRelativeDensityCaption.Location = New System.Drawing.Point(173, 345)
        Me.LabelRelativeDensityCaption.Name = "LabelRelativeDensityCaption"
        Me.LabelRelativeDensityCaption.Size = New System.Drawing.Size(43, 68)
        Me.LabelRelativeDensityCaption.TabIndex = 74
        Me.LabelRelativeDensityCaption.Text = "qC ="
        Me.LabelRelativeDensityCaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelDescription
        '
        Me.LabelDescription.Font = New System.Drawing.Font("Arial Unicode MS", 8.0!, CType(1, System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Pixel, CType(1, Byte))
        Me.LabelDescription.Location = New System.Drawing.Point(343, 318)
        Me.LabelDescription.Name = "LabelDescription"
        Me.LabelDescription.Size = New System.Drawing.Size(262, 27)
        Me.LabelDescription.TabIndex = 72
        Me.LabelDescription.Text = "Vertical effective stress"
        Me.LabelDescription.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelSveValue
        '
        Me.LabelSveValue.Font = New System.Drawing.Font("Arial Unicode MS", 8.0!, CType(1, System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Pixel, CType(1, Byte))
        Me.LabelSveValue.Location = New System.Drawing.Point(343, 73)
        Me.LabelSveValue.Name = "LabelSveValue"
        Me.LabelSveValue.Size = New System.Drawing.Size(262, 68)
        Me.LabelSveValue.TabIndex = 70
        Me.LabelSveValue.Text = "Unit weight"
        Me.LabelSveValue.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelDrValue
        '
        Me.LabelDrValue.Font = New System.Drawing.Font("Arial Unicode MS", 8.0!, CType(1, System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Pixel, CType(1, Byte))
        Me.LabelDrValue.Location = New System.Drawing.Point(342, 81)
        Me.LabelDrValue.Name = "LabelDrValue"
        Me.LabelDrValue.Size = New System.Drawing.Size(172, 68)
        Me.LabelDrValue.TabIndex = 68
        Me.LabelDrValue.Text = "Depth"
        Me.LabelDrValue.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelCaption
        '
        Me.LabelCaption.Font = New System.Drawing.Font("Arial Unicode MS", 8.0!, CType(1, System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Pixel, CType(1, Byte))
        Me.LabelCaption.Location = New System.Drawing.Point(43, 70)
        Me.LabelCaption.Name = "LabelCaption"
        Me.LabelCaption.Size = New System.Drawing.Size(43, 68)
        Me.LabelCaption.TabIndex = 42
        Me.LabelCaption.Text = "(%)"
        Me.LabelCaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'MainPanel
        '
        Me.MainPanel.Controls.Add(Me.ExitButton)
        Me.MainPanel.Controls.Add(Me.InputGroup)
        Me.MainPanel.Controls.Add(Me.GraphGroup)
        Me.MainPanel.Controls.Add(Me.CurvePicker)
        Me.MainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainPanel.Id = "c875daed-4c3c-4ff7-9d40-12cd582c0a6c"
        Me.MainPanel.Location = New System.Drawing.Point(1, 1)
        Me.MainPanel.Name = "MainPanel"
        Me.MainPanel.Size = New System.Drawing.Size(346, 347)
        Me.MainPanel.TabIndex = 75
        Me.MainPanel.Text = "ZedPanel1"
        '
        'ExitButton
        '
        Me.ExitButton.Id = "3eb9bac3-7dc0-4c51-9adf-ea855695e476"
        Me.ExitButton.Location = New System.Drawing.Point(335, 348)
        Me.ExitButton.Name = "ExitButton"
        Me.ExitButton.Size = New System.Drawing.Size(337, 78)
        Me.ExitButton.TabIndex = 43
        Me.ExitButton.Text = "Button1"
        Me.ExitButton.WordWrap = False
        '
        'InputGroup
        '
        Me.InputGroup.BackColor = System.Drawing.Color.FromArgb(318, 319, 320)
        Me.InputGroup.Controls.Add(Me.DrTextBox)
        Me.InputGroup.Controls.Add(Me.AcceptButton)
        Me.InputGroup.Controls.Add(Me.SveTextBox)
        Me.InputGroup.Controls.Add(Me.LabelCorrelation)
        Me.InputGroup.Controls.Add(Me.QcTextBox)
        Me.InputGroup.Controls.Add(Me.LabelCaption)
        Me.InputGroup.Controls.Add(Me.LabelDrUnit)
        Me.InputGroup.Controls.Add(Me.LabelDrValue)
        Me.InputGroup.Controls.Add(Me.LabelSveValue)
        Me.InputGroup.Controls.Add(Me.LabelSveUnit)
        Me.InputGroup.Controls.Add(Me.LabelDescription)
        Me.InputGroup.Controls.Add(Me.LabelQcUnit)
        Me.InputGroup.Controls.Add(Me.LabelRelativeDensityCaption)
        Me.InputGroup.ForeColor = System.Drawing.Color.FromArgb(67, 321, 322)
        Me.InputGroup.Location = New System.Drawing.Point(323, 349)
        Me.InputGroup.Name = "InputGroup"
        Me.InputGroup.Size = New System.Drawing.Size(320, 328)
        Me.InputGroup.TabIndex = 76
        Me.InputGroup.TabStop = True
        Me.InputGroup.Text = "Information window"
        '
        'DrTextBox
        '
        Me.DrTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.DrTextBox.Id = "59a89fbe-f156-4379-b9d8-b7e38b4a4bda"
        Me.DrTextBox.Location = New System.Drawing.Point(350, 345)
        Me.DrTextBox.Name = "DrTextBox"
        Me.DrTextBox.Size = New System.Drawing.Size(312, 67)
        Me.DrTextBox.TabIndex = 286
        Me.DrTextBox.Text = "5"
        Me.DrTextBox.TextEditorWidth = 286
        '
        'AcceptButton
        '
        Me.AcceptButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.AcceptButton.Id = "f614ed7b-7a44-4cbe-82ff-a1300c67d1eb"
        Me.AcceptButton.Location = New System.Drawing.Point(2, 351)
        Me.AcceptButton.Name = "AcceptButton"
        Me.AcceptButton.Size = New System.Drawing.Size(330, 73)
        Me.AcceptButton.TabIndex = 290
        Me.AcceptButton.Text = "Accept"
        '
        'SveTextBox
        '
        Me.SveTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.SveTextBox.Enabled = True
        Me.SveTextBox.Id = "df5b2238-020f-44b2-adf4-89cc5fa7412a"
        Me.SveTextBox.Location = New System.Drawing.Point(350, 331)
        Me.SveTextBox.Name = "SveTextBox"
        Me.SveTextBox.Size = New System.Drawing.Size(312, 67)
        Me.SveTextBox.TabIndex = 288
        Me.SveTextBox.Text = "100"
        Me.SveTextBox.TextEditorWidth = 286
        '
        'QcTextBox
        '
        Me.QcTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.QcTextBox.Id = "659aa511-8be7-4d75-9f6a-390f3241cfd3"
        Me.QcTextBox.Location = New System.Drawing.Point(350, 74)
        Me.QcTextBox.Name = "QcTextBox"
        Me.QcTextBox.Size = New System.Drawing.Size(312, 67)
        Me.QcTextBox.TabIndex = 342
        Me.QcTextBox.Text = "192"
        Me.QcTextBox.TextEditorWidth = 286
        '
        'GraphGroup
        '
        Me.GraphGroup.BackColor = System.Drawing.Color.FromArgb(318, 319, 320)
        Me.GraphGroup.Controls.Add(Me.InfoTextBox)
        Me.GraphGroup.ForeColor = System.Drawing.Color.FromArgb(67, 321, 322)
        Me.GraphGroup.Location = New System.Drawing.Point(323, 2)
        Me.GraphGroup.Name = "GraphGroup"
        Me.GraphGroup.Size = New System.Drawing.Size(320, 324)
        Me.GraphGroup.TabIndex = 75
        Me.GraphGroup.TabStop = True
        Me.GraphGroup.Text = "References"
        '
        'InfoTextBox
        '
        Me.InfoTextBox.BackColor = System.Drawing.Color.LightYellow
        Me.InfoTextBox.Location = New System.Drawing.Point(16, 67)
        Me.InfoTextBox.Multiline = False
        Me.InfoTextBox.Name = "InfoTextBox"
        Me.InfoTextBox.ReadOnly = False
        Me.InfoTextBox.Size = New System.Drawing.Size(325, 326)
        Me.InfoTextBox.TabIndex = 1
        Me.InfoTextBox.Text = resources.GetString("InfoTextBox.Text")
        '
        'FrameSkinner
        '
        Me.FrameSkinner.Form = Me
        '
        'ESTForm_DR_qC_Baldi
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(346, 347)
        Me.Controls.Add(Me.MainPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.Name = "ESTForm_DR_qC_Baldi"
        Me.ShowIcon = True
        Me.ShowInTaskbar = True
        Me.Text = "DR-QC-Baldi"
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainPanel.ResumeLayout(True)
        Me.InputGroup.ResumeLayout(True)
        Me.InputGroup.PerformLayout()
        Me.GraphGroup.ResumeLayout(True)
        Me.GraphGroup.PerformLayout()
        Me.ResumeLayout(True)

    End Sub

    Friend WithEvents CurvePicker As correlationControl.CorrelationValuePicker
    Friend WithEvents LabelCorrelation As System.Windows.Forms.Label
    Friend WithEvents LabelDrUnit As System.Windows.Forms.Label
    Friend WithEvents LabelSveUnit As System.Windows.Forms.Label
    Friend WithEvents LabelQcUnit As System.Windows.Forms.Label
    Friend WithEvents LabelRelativeDensityCaption As System.Windows.Forms.Label
    Friend WithEvents LabelDescription As System.Windows.Forms.Label
    Friend WithEvents LabelSveValue As System.Windows.Forms.Label
    Friend WithEvents LabelDrValue As System.Windows.Forms.Label
    Friend WithEvents LabelCaption As System.Windows.Forms.Label
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents MainPanel As Elegant.Ui.Panel
    Friend WithEvents ExitButton As Elegant.Ui.Button
    Friend WithEvents InputGroup As System.Windows.Forms.GroupBox
    Friend Shadows WithEvents AcceptButton As Elegant.Ui.Button
    Friend WithEvents GraphGroup As System.Windows.Forms.GroupBox
    Friend WithEvents InfoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DrTextBox As Elegant.Ui.TextBox
    Friend WithEvents SveTextBox As Elegant.Ui.TextBox
    Friend WithEvents QcTextBox As Elegant.Ui.TextBox
    Friend WithEvents FrameSkinner As Elegant.Ui.FormFrameSkinner
End Class
