<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ESTform_FRcv_from_PI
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
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ESTform_FRcv_from_PI))
        Me.ValueHintLabel = New System.Windows.Forms.Label()
        Me.HeaderLabel = New System.Windows.Forms.Label()
        Me.FooterLabel = New System.Windows.Forms.Label()
        Me.SideLabel = New System.Windows.Forms.Label()
        Me.CorrelationPicker = New correlationControl.CorrelationValuePicker()
        Me.ErrorNotifier = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.LogoPicture = New System.Windows.Forms.PictureBox()
        Me.AppInfo = New System.Windows.Forms.TextBox()
        Me.MainPanel = New Elegant.Ui.Panel()
        Me.ExitButton = New Elegant.Ui.Button()
        Me.InputGroup = New System.Windows.Forms.GroupBox()
        Me.FrcvTextBox = New Elegant.Ui.TextBox()
        Me.AcceptButton = New Elegant.Ui.Button()
        Me.PiIndexTextBox = New Elegant.Ui.TextBox()
        Me.InfoGroup = New System.Windows.Forms.GroupBox()
        Me.FrameSkinner = New Elegant.Ui.FormFrameSkinner()
        CType(Me.ErrorNotifier, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LogoPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainPanel.SuspendLayout()
        Me.InputGroup.SuspendLayout()
        Me.InfoGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'ValueHintLabel
        '
        Me.ValueHintLabel.Font = New System.Drawing.Font(StringResources.Decode("", 62995), NumericConstants.GetSingle(8), CType(NumericConstants.GetInt(1), System.Drawing.FontStyle), CType(NumericConstants.GetInt(2), System.Drawing.GraphicsUnit), CType(NumericConstants.GetInt(1), Byte))
        Me.ValueHintLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(404), NumericConstants.GetInt(290))
        Me.ValueHintLabel.Name = StringResources.Decode("", 61073)
        Me.ValueHintLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(81), NumericConstants.GetInt(68))
        Me.ValueHintLabel.TabIndex = NumericConstants.GetInt(70)
        Me.ValueHintLabel.Text = StringResources.Decode("", 63455)
        '
        'HeaderLabel
        '
        Me.HeaderLabel.Font = New System.Drawing.Font(StringResources.Decode("", 62995), NumericConstants.GetSingle(8), CType(NumericConstants.GetInt(1), System.Drawing.FontStyle), CType(NumericConstants.GetInt(2), System.Drawing.GraphicsUnit), CType(NumericConstants.GetInt(1), Byte))
        Me.HeaderLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(285), NumericConstants.GetInt(67))
        Me.HeaderLabel.Name = StringResources.Decode("", 58724)
        Me.HeaderLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(43), NumericConstants.GetInt(68))
        Me.HeaderLabel.TabIndex = NumericConstants.GetInt(42)
        Me.HeaderLabel.Text = StringResources.Decode("", 63212)
        Me.HeaderLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'FooterLabel
        '
        Me.FooterLabel.Font = New System.Drawing.Font(StringResources.Decode("", 62995), NumericConstants.GetSingle(8), CType(NumericConstants.GetInt(1), System.Drawing.FontStyle), CType(NumericConstants.GetInt(2), System.Drawing.GraphicsUnit), CType(NumericConstants.GetInt(1), Byte))
        Me.FooterLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(376), NumericConstants.GetInt(405))
        Me.FooterLabel.Name = StringResources.Decode("", 57470)
        Me.FooterLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(296), NumericConstants.GetInt(68))
        Me.FooterLabel.TabIndex = NumericConstants.GetInt(66)
        Me.FooterLabel.Text = StringResources.Decode("", 59139)
        '
        'SideLabel
        '
        Me.SideLabel.Font = New System.Drawing.Font(StringResources.Decode("", 60888), NumericConstants.GetSingle(8), CType(NumericConstants.GetInt(1), System.Drawing.FontStyle), CType(NumericConstants.GetInt(2), System.Drawing.GraphicsUnit), CType(NumericConstants.GetInt(3), Byte))
        Me.SideLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(296), NumericConstants.GetInt(334))
        Me.SideLabel.Name = StringResources.Decode("", 63544)
        Me.SideLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(71), NumericConstants.GetInt(68))
        Me.SideLabel.TabIndex = NumericConstants.GetInt(27)
        Me.SideLabel.Text = StringResources.Decode("", 57604)
        Me.SideLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'CorrelationPicker
        '
        Me.CorrelationPicker.CurveSelectorVisible = NumericConstants.GetInt(0) <> 0
        Me.CorrelationPicker.Dock = CType(NumericConstants.GetInt(2), System.Windows.Forms.DockStyle)
        Me.CorrelationPicker.Font = New System.Drawing.Font(StringResources.Decode("", 58030), NumericConstants.GetSingle(10), CType(NumericConstants.GetInt(1), System.Drawing.FontStyle), CType(NumericConstants.GetInt(2), System.Drawing.GraphicsUnit), CType(NumericConstants.GetInt(1), Byte))
        Me.CorrelationPicker.GraphTitle = StringResources.Decode("", 60669)
        Me.CorrelationPicker.Location = New System.Drawing.Point(NumericConstants.GetInt(1), NumericConstants.GetInt(1))
        Me.CorrelationPicker.Margin = New System.Windows.Forms.Padding(NumericConstants.GetInt(15))
        Me.CorrelationPicker.MinimumSize = New System.Drawing.Size(NumericConstants.GetInt(316), NumericConstants.GetInt(65))
        Me.CorrelationPicker.Name = StringResources.Decode("", 58193)
        Me.CorrelationPicker.Size = New System.Drawing.Size(NumericConstants.GetInt(316), NumericConstants.GetInt(406))
        Me.CorrelationPicker.SymbolSize = NumericConstants.GetInt(16)
        Me.CorrelationPicker.TabIndex = NumericConstants.GetInt(74)
        Me.CorrelationPicker.titleReadOnly = NumericConstants.GetInt(0) <> 0
        Me.CorrelationPicker.XAxisTitle = StringResources.Decode("", 62505)
        Me.CorrelationPicker.YAxisTitle = StringResources.Decode("", 59604)
        '
        'ErrorNotifier
        '
        Me.ErrorNotifier.ContainerControl = Me
        '
        'LogoPicture
        '
        Me.LogoPicture.Dock = CType(NumericConstants.GetInt(3), System.Windows.Forms.DockStyle)
        Me.LogoPicture.Image = CType(resources.GetObject(StringResources.Decode("", 57760)), System.Drawing.Image)
        Me.LogoPicture.InitialImage = CType(resources.GetObject(StringResources.Decode("", 60014)), System.Drawing.Image)
        Me.LogoPicture.Location = New System.Drawing.Point(NumericConstants.GetInt(2), NumericConstants.GetInt(407))
        Me.LogoPicture.Name = StringResources.Decode("", 62366)
        Me.LogoPicture.Size = New System.Drawing.Size(NumericConstants.GetInt(330), NumericConstants.GetInt(61))
        Me.LogoPicture.TabIndex = NumericConstants.GetInt(2)
        Me.LogoPicture.TabStop = NumericConstants.GetInt(1) <> 0
        '
        'AppInfo
        '
        Me.AppInfo.BackColor = System.Drawing.SystemColors.Info
        Me.AppInfo.Location = New System.Drawing.Point(NumericConstants.GetInt(2), NumericConstants.GetInt(66))
        Me.AppInfo.Multiline = NumericConstants.GetInt(0) <> 0
        Me.AppInfo.Name = StringResources.Decode("", 63261)
        Me.AppInfo.ReadOnly = NumericConstants.GetInt(0) <> 0
        Me.AppInfo.Size = New System.Drawing.Size(NumericConstants.GetInt(315), NumericConstants.GetInt(408))
        Me.AppInfo.TabIndex = NumericConstants.GetInt(0)
        Me.AppInfo.Text = resources.GetString(StringResources.Decode("", 63513))
        '
        'MainPanel
        '
        Me.MainPanel.Controls.Add(Me.ExitButton)
        Me.MainPanel.Controls.Add(Me.InputGroup)
        Me.MainPanel.Controls.Add(Me.InfoGroup)
        Me.MainPanel.Controls.Add(Me.CorrelationPicker)
        Me.MainPanel.Dock = CType(NumericConstants.GetInt(16), System.Windows.Forms.DockStyle)
        Me.MainPanel.Id = StringResources.Decode("", 60574)
        Me.MainPanel.Location = New System.Drawing.Point(NumericConstants.GetInt(1), NumericConstants.GetInt(1))
        Me.MainPanel.Name = StringResources.Decode("", 57746)
        Me.MainPanel.Size = New System.Drawing.Size(NumericConstants.GetInt(346), NumericConstants.GetInt(406))
        Me.MainPanel.TabIndex = NumericConstants.GetInt(77)
        Me.MainPanel.Text = StringResources.Decode("", 57746)
        '
        'ExitButton
        '
        Me.ExitButton.Id = StringResources.Decode("", 63352)
        Me.ExitButton.Location = New System.Drawing.Point(NumericConstants.GetInt(335), NumericConstants.GetInt(409))
        Me.ExitButton.Name = StringResources.Decode("", 61211)
        Me.ExitButton.Size = New System.Drawing.Size(NumericConstants.GetInt(330), NumericConstants.GetInt(78))
        Me.ExitButton.TabIndex = NumericConstants.GetInt(79)
        Me.ExitButton.Text = StringResources.Decode("", 59587)
        '
        'InputGroup
        '
        Me.InputGroup.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.InputGroup.Controls.Add(Me.FrcvTextBox)
        Me.InputGroup.Controls.Add(Me.FooterLabel)
        Me.InputGroup.Controls.Add(Me.AcceptButton)
        Me.InputGroup.Controls.Add(Me.PiIndexTextBox)
        Me.InputGroup.Controls.Add(Me.HeaderLabel)
        Me.InputGroup.Controls.Add(Me.ValueHintLabel)
        Me.InputGroup.Controls.Add(Me.SideLabel)
        Me.InputGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.InputGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(323), NumericConstants.GetInt(395))
        Me.InputGroup.Name = StringResources.Decode("", 61329)
        Me.InputGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(320), NumericConstants.GetInt(358))
        Me.InputGroup.TabIndex = NumericConstants.GetInt(78)
        Me.InputGroup.TabStop = NumericConstants.GetInt(1) <> 0
        Me.InputGroup.Text = StringResources.Decode("", 57733)
        '
        'FrcvTextBox
        '
        Me.FrcvTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.FrcvTextBox.Id = StringResources.Decode("", 61325)
        Me.FrcvTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt(289), NumericConstants.GetInt(292))
        Me.FrcvTextBox.Name = StringResources.Decode("", 61977)
        Me.FrcvTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(312), NumericConstants.GetInt(67))
        Me.FrcvTextBox.TabIndex = NumericConstants.GetInt(73)
        Me.FrcvTextBox.Text = StringResources.Decode("", 58151)
        Me.FrcvTextBox.TextEditorWidth = NumericConstants.GetInt(286)
        '
        'AcceptButton
        '
        Me.AcceptButton.Dock = CType(NumericConstants.GetInt(3), System.Windows.Forms.DockStyle)
        Me.AcceptButton.Id = StringResources.Decode("", 62605)
        Me.AcceptButton.Location = New System.Drawing.Point(NumericConstants.GetInt(2), NumericConstants.GetInt(289))
        Me.AcceptButton.Name = StringResources.Decode("", 61294)
        Me.AcceptButton.Size = New System.Drawing.Size(NumericConstants.GetInt(330), NumericConstants.GetInt(77))
        Me.AcceptButton.TabIndex = NumericConstants.GetInt(74)
        Me.AcceptButton.Text = StringResources.Decode("", 60770)
        '
        'PiIndexTextBox
        '
        Me.PiIndexTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.PiIndexTextBox.Id = StringResources.Decode("", 57929)
        Me.PiIndexTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt(289), NumericConstants.GetInt(68))
        Me.PiIndexTextBox.Name = StringResources.Decode("", 63519)
        Me.PiIndexTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(312), NumericConstants.GetInt(67))
        Me.PiIndexTextBox.TabIndex = NumericConstants.GetInt(72)
        Me.PiIndexTextBox.Text = StringResources.Decode("", 61873)
        Me.PiIndexTextBox.TextEditorWidth = NumericConstants.GetInt(286)
        '
        'InfoGroup
        '
        Me.InfoGroup.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.InfoGroup.Controls.Add(Me.LogoPicture)
        Me.InfoGroup.Controls.Add(Me.AppInfo)
        Me.InfoGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.InfoGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(323), NumericConstants.GetInt(2))
        Me.InfoGroup.Name = StringResources.Decode("", 63683)
        Me.InfoGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(320), NumericConstants.GetInt(361))
        Me.InfoGroup.TabIndex = NumericConstants.GetInt(77)
        Me.InfoGroup.TabStop = NumericConstants.GetInt(1) <> 0
        Me.InfoGroup.Text = StringResources.Decode("", 60321)
        '
        'FrameSkinner
        '
        Me.FrameSkinner.Form = Me
        '
        'ESTform_FRcv_from_PI
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(NumericConstants.GetSingle(4), NumericConstants.GetSingle(11))
        Me.AutoScaleMode = CType(NumericConstants.GetInt(0), System.Windows.Forms.AutoScaleMode)
        Me.ClientSize = New System.Drawing.Size(NumericConstants.GetInt(346), NumericConstants.GetInt(406))
        Me.Controls.Add(Me.MainPanel)
        Me.FormBorderStyle = CType(NumericConstants.GetInt(0), System.Windows.Forms.FormBorderStyle)
        Me.MaximizeBox = NumericConstants.GetInt(1) <> 0
        Me.MinimizeBox = NumericConstants.GetInt(1) <> 0
        Me.Name = StringResources.Decode("", 58550)
        Me.ShowIcon = NumericConstants.GetInt(1) <> 0
        Me.ShowInTaskbar = NumericConstants.GetInt(1) <> 0
        Me.StartPosition = CType(NumericConstants.GetInt(15), System.Windows.Forms.FormStartPosition)
        Me.Text = StringResources.Decode("", 57743)
        CType(Me.ErrorNotifier, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LogoPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainPanel.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.InputGroup.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.InputGroup.PerformLayout()
        Me.InfoGroup.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.InfoGroup.PerformLayout()
        Me.ResumeLayout(NumericConstants.GetInt(1) <> 0)

    End Sub

    Friend WithEvents ValueHintLabel As System.Windows.Forms.Label
    Friend WithEvents HeaderLabel As System.Windows.Forms.Label
    Friend WithEvents FooterLabel As System.Windows.Forms.Label
    Friend WithEvents SideLabel As System.Windows.Forms.Label
    Friend WithEvents CorrelationPicker As correlationControl.CorrelationValuePicker
    Friend WithEvents ErrorNotifier As System.Windows.Forms.ErrorProvider
    Friend WithEvents LogoPicture As System.Windows.Forms.PictureBox
    Friend WithEvents AppInfo As System.Windows.Forms.TextBox
    Friend WithEvents MainPanel As Elegant.Ui.Panel
    Friend WithEvents ExitButton As Elegant.Ui.Button
    Friend WithEvents InputGroup As System.Windows.Forms.GroupBox
    Friend WithEvents AcceptButton As Elegant.Ui.Button
    Friend WithEvents PiIndexTextBox As Elegant.Ui.TextBox
    Friend WithEvents FrcvTextBox As Elegant.Ui.TextBox
    Friend WithEvents InfoGroup As System.Windows.Forms.GroupBox
    Friend WithEvents FrameSkinner As Elegant.Ui.FormFrameSkinner
End Class
