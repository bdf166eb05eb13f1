<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CorrelationPickerForm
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
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mai con l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CorrelationPickerForm))
        Me.ValueGroup = New System.Windows.Forms.GroupBox()
        Me.ReadOnlyTextBox = New System.Windows.Forms.TextBox()
        Me.CurvePicker = New correlationControl.CorrelationValuePicker()
        Me.MainPanel = New Elegant.Ui.Panel()
        Me.ExitButton = New Elegant.Ui.Button()
        Me.InputGroup = New System.Windows.Forms.GroupBox()
        Me.AcceptButton = New Elegant.Ui.Button()
        Me.DrTextBox = New Elegant.Ui.TextBox()
        Me.DrLabel = New System.Windows.Forms.Label()
        Me.N60TextBox = New Elegant.Ui.TextBox()
        Me.N60UnitLabel = New System.Windows.Forms.Label()
        Me.DrUnitLabel = New System.Windows.Forms.Label()
        Me.N60Label = New System.Windows.Forms.Label()
        Me.Errors = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.FrameSkinner = New Elegant.Ui.FormFrameSkinner()
        Me.ValueGroup.SuspendLayout()
        Me.MainPanel.SuspendLayout()
        Me.InputGroup.SuspendLayout()
        CType(Me.Errors, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ValueGroup
        '
        Me.ValueGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(245, Byte), Integer))
        Me.ValueGroup.Controls.Add(Me.ReadOnlyTextBox)
        Me.ValueGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.ValueGroup.Location = New System.Drawing.Point(1, 0)
        Me.ValueGroup.Name = "ValueGroup"
        Me.ValueGroup.Size = New System.Drawing.Size(245, 324)
        Me.ValueGroup.TabIndex = 72
        Me.ValueGroup.TabStop = False
        Me.ValueGroup.Text = "ABACO"
        '
        'ReadOnlyTextBox
        '
        Me.ReadOnlyTextBox.BackColor = System.Drawing.Color.LightYellow
        Me.ReadOnlyTextBox.Location = New System.Drawing.Point(17, 67)
        Me.ReadOnlyTextBox.Multiline = True
        Me.ReadOnlyTextBox.Name = "ReadOnlyTextBox"
        Me.ReadOnlyTextBox.ReadOnly = True
        Me.ReadOnlyTextBox.Size = New System.Drawing.Size(285, 20)
        Me.ReadOnlyTextBox.TabIndex = 0
        Me.ReadOnlyTextBox.Text = resources.GetString("ReadOnlyTextBox.Text")
        '
        'CurvePicker
        '
        Me.CurvePicker.CurveSelectorVisible = True
        Me.CurvePicker.Font = New System.Drawing.Font("Verdana", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CurvePicker.GraphTitle = "ABACO"
        Me.CurvePicker.Location = New System.Drawing.Point(0, 0)
        Me.CurvePicker.Margin = New System.Windows.Forms.Padding(15)
        Me.CurvePicker.MinimumSize = New System.Drawing.Size(316, 65)
        Me.CurvePicker.Name = "CurvePicker"
        Me.CurvePicker.Size = New System.Drawing.Size(316, 317)
        Me.CurvePicker.SymbolSize = 5
        Me.CurvePicker.TabIndex = 68
        Me.CurvePicker.titleReadOnly = True
        Me.CurvePicker.XAxisTitle = "N60"
        Me.CurvePicker.YAxisTitle = "y"
        '
        'MainPanel
        '
        Me.MainPanel.Controls.Add(Me.ValueGroup)
        Me.MainPanel.Controls.Add(Me.CurvePicker)
        Me.MainPanel.Controls.Add(Me.ExitButton)
        Me.MainPanel.Controls.Add(Me.InputGroup)
        Me.MainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainPanel.Id = "MainPanel"
        Me.MainPanel.Location = New System.Drawing.Point(0, 0)
        Me.MainPanel.Name = "MainPanel"
        Me.MainPanel.Size = New System.Drawing.Size(338, 462)
        Me.MainPanel.TabIndex = 76
        Me.MainPanel.Text = "MainPanel"
        '
        'ExitButton
        '
        Me.ExitButton.Id = "ExitButton"
        Me.ExitButton.Location = New System.Drawing.Point(335, 463)
        Me.ExitButton.Name = "ExitButton"
        Me.ExitButton.Size = New System.Drawing.Size(330, 78)
        Me.ExitButton.TabIndex = 74
        Me.ExitButton.Text = "Esci"
        Me.ExitButton.WordWrap = True
        '
        'InputGroup
        '
        Me.InputGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(245, Byte), Integer))
        Me.InputGroup.Controls.Add(Me.AcceptButton)
        Me.InputGroup.Controls.Add(Me.DrTextBox)
        Me.InputGroup.Controls.Add(Me.DrLabel)
        Me.InputGroup.Controls.Add(Me.N60TextBox)
        Me.InputGroup.Controls.Add(Me.N60UnitLabel)
        Me.InputGroup.Controls.Add(Me.DrUnitLabel)
        Me.InputGroup.Controls.Add(Me.N60Label)
        Me.InputGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.InputGroup.Location = New System.Drawing.Point(1, 1)
        Me.InputGroup.Name = "InputGroup"
        Me.InputGroup.Size = New System.Drawing.Size(245, 328)
        Me.InputGroup.TabIndex = 73
        Me.InputGroup.TabStop = False
        Me.InputGroup.Text = "Parametri in input"
        '
        'AcceptButton
        '
        Me.AcceptButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.AcceptButton.Id = "AcceptButton"
        Me.AcceptButton.Location = New System.Drawing.Point(3, 329)
        Me.AcceptButton.Name = "AcceptButton"
        Me.AcceptButton.Size = New System.Drawing.Size(330, 75)
        Me.AcceptButton.TabIndex = 312
        Me.AcceptButton.Text = "Applica selezione e chiudi"
        '
        'DrTextBox
        '
        Me.DrTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.DrTextBox.Id = "DrTextBox"
        Me.DrTextBox.Location = New System.Drawing.Point(331, 314)
        Me.DrTextBox.Name = "DrTextBox"
        Me.DrTextBox.Size = New System.Drawing.Size(312, 67)
        Me.DrTextBox.TabIndex = 332
        Me.DrTextBox.Text = "n60 [-]"
        Me.DrTextBox.TextEditorWidth = 286
        '
        'DrLabel
        '
        Me.DrLabel.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DrLabel.Location = New System.Drawing.Point(14, 68)
        Me.DrLabel.Name = "DrLabel"
        Me.DrLabel.Size = New System.Drawing.Size(43, 68)
        Me.DrLabel.TabIndex = 42
        Me.DrLabel.Text = "DR"
        Me.DrLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'N60TextBox
        '
        Me.N60TextBox.BackColor = System.Drawing.SystemColors.Window
        Me.N60TextBox.Id = "N60TextBox"
        Me.N60TextBox.Location = New System.Drawing.Point(363, 72)
        Me.N60TextBox.Name = "N60TextBox"
        Me.N60TextBox.Size = New System.Drawing.Size(312, 67)
        Me.N60TextBox.TabIndex = 334
        Me.N60TextBox.Text = "DR [%]"
        Me.N60TextBox.TextEditorWidth = 286
        '
        'N60UnitLabel
        '
        Me.N60UnitLabel.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.N60UnitLabel.Location = New System.Drawing.Point(261, 79)
        Me.N60UnitLabel.Name = "N60UnitLabel"
        Me.N60UnitLabel.Size = New System.Drawing.Size(172, 68)
        Me.N60UnitLabel.TabIndex = 68
        Me.N60UnitLabel.Text = "Densità relativa Dr [%]"
        Me.N60UnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DrUnitLabel
        '
        Me.DrUnitLabel.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DrUnitLabel.Location = New System.Drawing.Point(284, 314)
        Me.DrUnitLabel.Name = "DrUnitLabel"
        Me.DrUnitLabel.Size = New System.Drawing.Size(285, 27)
        Me.DrUnitLabel.TabIndex = 72
        Me.DrUnitLabel.Text = "N60 [-]"
        Me.DrUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'N60Label
        '
        Me.N60Label.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.N60Label.Location = New System.Drawing.Point(78, 62)
        Me.N60Label.Name = "N60Label"
        Me.N60Label.Size = New System.Drawing.Size(43, 68)
        Me.N60Label.TabIndex = 74
        Me.N60Label.Text = "n60"
        Me.N60Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Errors
        '
        Me.Errors.ContainerControl = Me
        '
        'FrameSkinner
        '
        Me.FrameSkinner.Form = Me
        '
        'CorrelationPickerForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(338, 462)
        Me.Controls.Add(Me.MainPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CorrelationPickerForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Stima Densità relativa"
        Me.ValueGroup.ResumeLayout(False)
        Me.ValueGroup.PerformLayout()
        Me.MainPanel.ResumeLayout(False)
        Me.InputGroup.ResumeLayout(False)
        Me.InputGroup.PerformLayout()
        CType(Me.Errors, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ValueGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ReadOnlyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CurvePicker As correlationControl.CorrelationValuePicker
    Friend WithEvents MainPanel As Elegant.Ui.Panel
    Friend WithEvents ExitButton As Elegant.Ui.Button
    Friend WithEvents InputGroup As System.Windows.Forms.GroupBox
    Friend WithEvents AcceptButton As Elegant.Ui.Button
    Friend WithEvents DrTextBox As Elegant.Ui.TextBox
    Friend WithEvents DrLabel As System.Windows.Forms.Label
    Friend WithEvents N60TextBox As Elegant.Ui.TextBox
    Friend WithEvents N60UnitLabel As System.Windows.Forms.Label
    Friend WithEvents DrUnitLabel As System.Windows.Forms.Label
    Friend WithEvents N60Label As System.Windows.Forms.Label
    Friend WithEvents Errors As System.Windows.Forms.ErrorProvider
    Friend WithEvents FrameSkinner As Elegant.Ui.FormFrameSkinner
End Class
