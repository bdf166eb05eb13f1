<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ESTform_EvcNspt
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
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ESTform_EvcNspt))
        Me.InfoLabel = New System.Windows.Forms.Label
        Me.NsptLabel = New System.Windows.Forms.Label
        Me.UnitLabel = New System.Windows.Forms.Label
        Me.EvcLabel = New System.Windows.Forms.Label
        Me.PoissonLabel = New System.Windows.Forms.Label
        Me.CorrelationPicker = New correlationControl.CorrelationValuePicker
        Me.ErrorNotifier = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.InfoTextBox = New System.Windows.Forms.TextBox
        Me.MainPanel = New Elegant.Ui.Panel
        Me.ExitButton = New Elegant.Ui.Button
        Me.InputGroup = New System.Windows.Forms.GroupBox
        Me.AcceptButton = New Elegant.Ui.Button
        Me.EvcTextBox = New Elegant.Ui.TextBox
        Me.NsptTextBox = New Elegant.Ui.TextBox
        Me.InfoGroup = New System.Windows.Forms.GroupBox
        Me.FrameSkinner = New Elegant.Ui.FormFrameSkinner
        CType(Me.ErrorNotifier, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainPanel.SuspendLayout()
        Me.InputGroup.SuspendLayout()
        Me.InfoGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'InfoLabel
        '
        Me.InfoLabel.Font = New System.Drawing.Font(Global.HelixPile.StringResources.Decode("", 63280), Global.HelixPile.NumericConstants.GetFloat(8), CType(Global.HelixPile.NumericConstants.GetInt(1), System.Drawing.FontStyle), CType(Global.HelixPile.NumericConstants.GetInt(2), System.Drawing.GraphicsUnit), CType(Global.HelixPile.NumericConstants.GetInt(1), Byte))
        Me.InfoLabel.Location = New System.Drawing.Point(Global.HelixPile.NumericConstants.GetInt(392), Global.HelixPile.NumericConstants.GetInt(331))
        Me.InfoLabel.Name = Global.HelixPile.StringResources.Decode("", 63293)
        Me.InfoLabel.Size = New System.Drawing.Size(Global.HelixPile.NumericConstants.GetInt(285), Global.HelixPile.NumericConstants.GetInt(68))
        Me.InfoLabel.TabIndex = Global.HelixPile.NumericConstants.GetInt(70)
        Me.InfoLabel.Text = Global.HelixPile.StringResources.Decode("", 58094)
        Me.InfoLabel.TextAlign = CType(Global.HelixPile.NumericConstants.GetInt(27), System.Drawing.ContentAlignment)
        '
        'NsptLabel
        '
        Me.NsptLabel.Font = New System.Drawing.Font(Global.HelixPile.StringResources.Decode("", 63280), Global.HelixPile.NumericConstants.GetFloat(8), CType(Global.HelixPile.NumericConstants.GetInt(1), System.Drawing.FontStyle), CType(Global.HelixPile.NumericConstants.GetInt(2), System.Drawing.GraphicsUnit), CType(Global.HelixPile.NumericConstants.GetInt(1), Byte))
        Me.NsptLabel.Location = New System.Drawing.Point(Global.HelixPile.NumericConstants.GetInt(82), Global.HelixPile.NumericConstants.GetInt(80))
        Me.NsptLabel.Name = Global.HelixPile.StringResources.Decode("", 59596)
        Me.NsptLabel.Size = New System.Drawing.Size(Global.HelixPile.NumericConstants.GetInt(172), Global.HelixPile.NumericConstants.GetInt(68))
        Me.NsptLabel.TabIndex = Global.HelixPile.NumericConstants.GetInt(68)
        Me.NsptLabel.Text = Global.HelixPile.StringResources.Decode("", 60302)
        Me.NsptLabel.TextAlign = CType(Global.HelixPile.NumericConstants.GetInt(27), System.Drawing.ContentAlignment)
        '
        'UnitLabel
        '
        Me.UnitLabel.Font = New System.Drawing.Font(Global.HelixPile.StringResources.Decode("", 63280), Global.HelixPile.NumericConstants.GetFloat(8), CType(Global.HelixPile.NumericConstants.GetInt(1), System.Drawing.FontStyle), CType(Global.HelixPile.NumericConstants.GetInt(2), System.Drawing.GraphicsUnit), CType(Global.HelixPile.NumericConstants.GetInt(1), Byte))
        Me.UnitLabel.Location = New System.Drawing.Point(Global.HelixPile.NumericConstants.GetInt(17), Global.HelixPile.NumericConstants.GetInt(69))
        Me.UnitLabel.Name = Global.HelixPile.StringResources.Decode("", 58815)
        Me.UnitLabel.Size = New System.Drawing.Size(Global.HelixPile.NumericConstants.GetInt(43), Global.HelixPile.NumericConstants.GetInt(68))
        Me.UnitLabel.TabIndex = Global.HelixPile.NumericConstants.GetInt(42)
        Me.UnitLabel.Text = Global.HelixPile.StringResources.Decode("", 58808)
        Me.UnitLabel.TextAlign = CType(Global.HelixPile.NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'EvcLabel
        '
        Me.EvcLabel.Font = New System.Drawing.Font(Global.HelixPile.StringResources.Decode("", 63280), Global.HelixPile.NumericConstants.GetFloat(8), CType(Global.HelixPile.NumericConstants.GetInt(1), System.Drawing.FontStyle), CType(Global.HelixPile.NumericConstants.GetInt(2), System.Drawing.GraphicsUnit), CType(Global.HelixPile.NumericConstants.GetInt(1), Byte))
        Me.EvcLabel.Location = New System.Drawing.Point(Global.HelixPile.NumericConstants.GetInt(73), Global.HelixPile.NumericConstants.GetInt(297))
        Me.EvcLabel.Name = Global.HelixPile.StringResources.Decode("", 59375)
        Me.EvcLabel.Size = New System.Drawing.Size(Global.HelixPile.NumericConstants.GetInt(173), Global.HelixPile.NumericConstants.GetInt(68))
        Me.EvcLabel.TabIndex = Global.HelixPile.NumericConstants.GetInt(66)
        Me.EvcLabel.Text = Global.HelixPile.StringResources.Decode("", 60406)
        Me.EvcLabel.TextAlign = CType(Global.HelixPile.NumericConstants.GetInt(27), System.Drawing.ContentAlignment)
        '
        'PoissonLabel
        '
        Me.PoissonLabel.Font = New System.Drawing.Font(Global.HelixPile.StringResources.Decode("", 63280), Global.HelixPile.NumericConstants.GetFloat(8), CType(Global.HelixPile.NumericConstants.GetInt(1), System.Drawing.FontStyle), CType(Global.HelixPile.NumericConstants.GetInt(2), System.Drawing.GraphicsUnit), CType(Global.HelixPile.NumericConstants.GetInt(1), Byte))
        Me.PoissonLabel.Location = New System.Drawing.Point(Global.HelixPile.NumericConstants.GetInt(19), Global.HelixPile.NumericConstants.GetInt(312))
        Me.PoissonLabel.Name = Global.HelixPile.StringResources.Decode("", 59089)
        Me.PoissonLabel.Size = New System.Drawing.Size(Global.HelixPile.NumericConstants.GetInt(71), Global.HelixPile.NumericConstants.GetInt(68))
        Me.PoissonLabel.TabIndex = Global.HelixPile.NumericConstants.GetInt(27)
        Me.PoissonLabel.Text = Global.HelixPile.StringResources.Decode("", 59058)
        Me.PoissonLabel.TextAlign = CType(Global.HelixPile.NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'CorrelationPicker
        '
        Me.CorrelationPicker.CurveSelectorVisible = Global.HelixPile.NumericConstants.GetInt(0) <> 0
        Me.CorrelationPicker.Font = New System.Drawing.Font(Global.HelixPile.StringResources.Decode("", 59934), Global.HelixPile.NumericConstants.GetFloat(10), CType(Global.HelixPile.NumericConstants.GetInt(1), System.Drawing.FontStyle), CType(Global.HelixPile.NumericConstants.GetInt(2), System.Drawing.GraphicsUnit), CType(Global.HelixPile.NumericConstants.GetInt(1), Byte))
        Me.CorrelationPicker.GraphTitle = Global.HelixPile.StringResources.Decode("", 60355)
        Me.CorrelationPicker.Location = New System.Drawing.Point(Global.HelixPile.NumericConstants.GetInt(15), Global.HelixPile.NumericConstants.GetInt(15))
        Me.CorrelationPicker.Margin = New System.Windows.Forms.Padding(Global.HelixPile.NumericConstants.GetInt(15))
        Me.CorrelationPicker.MinimumSize = New System.Drawing.Size(Global.HelixPile.NumericConstants.GetInt(316), Global.HelixPile.NumericConstants.GetInt(65))
        Me.CorrelationPicker.Name = Global.HelixPile.StringResources.Decode("", 62315)
        Me.CorrelationPicker.Size = New System.Drawing.Size(Global.HelixPile.NumericConstants.GetInt(316), Global.HelixPile.NumericConstants.GetInt(341))
        Me.CorrelationPicker.SymbolSize = Global.HelixPile.NumericConstants.GetInt(16)
        Me.CorrelationPicker.TabIndex = Global.HelixPile.NumericConstants.GetInt(27)
        Me.CorrelationPicker.titleReadOnly = Global.HelixPile.NumericConstants.GetInt(0) <> 0
        Me.CorrelationPicker.XAxisTitle = Global.HelixPile.StringResources.Decode("", 61897)
        Me.CorrelationPicker.YAxisTitle = Global.HelixPile.StringResources.Decode("", 57555)
        '
        'ErrorNotifier
        '
        Me.ErrorNotifier.ContainerControl = Me
        '
        'InfoTextBox
        '
        Me.InfoTextBox.BackColor = System.Drawing.SystemColors.Info
        Me.InfoTextBox.Location = New System.Drawing.Point(Global.HelixPile.NumericConstants.GetInt(16), Global.HelixPile.NumericConstants.GetInt(74))
        Me.InfoTextBox.Multiline = Global.HelixPile.NumericConstants.GetInt(0) <> 0
        Me.InfoTextBox.Name = Global.HelixPile.StringResources.Decode("", 59322)
        Me.InfoTextBox.ReadOnly = Global.HelixPile.NumericConstants.GetInt(0) <> 0
        Me.InfoTextBox.Size = New System.Drawing.Size(Global.HelixPile.NumericConstants.GetInt(325), Global.HelixPile.NumericConstants.GetInt(353))
        Me.InfoTextBox.TabIndex = Global.HelixPile.NumericConstants.GetInt(0)
        Me.InfoTextBox.Text = resources.GetString(Global.HelixPile.StringResources.Decode("", 61494))
        '
        'MainPanel
        '
        Me.MainPanel.Controls.Add(Me.ExitButton)
        Me.MainPanel.Controls.Add(Me.InputGroup)
        Me.MainPanel.Controls.Add(Me.InfoGroup)
        Me.MainPanel.Controls.Add(Me.CorrelationPicker)
        Me.MainPanel.Dock = CType(Global.HelixPile.NumericConstants.GetInt(16), System.Windows.Forms.DockStyle)
        Me.MainPanel.Id = Global.HelixPile.StringResources.Decode("", 58719)
        Me.MainPanel.Location = New System.Drawing.Point(Global.HelixPile.NumericConstants.GetInt(1), Global.HelixPile.NumericConstants.GetInt(1))
        Me.MainPanel.Name = Global.HelixPile.StringResources.Decode("", 60384)
        Me.MainPanel.Size = New System.Drawing.Size(Global.HelixPile.NumericConstants.GetInt(365), Global.HelixPile.NumericConstants.GetInt(393))
        Me.MainPanel.TabIndex = Global.HelixPile.NumericConstants.GetInt(43)
        Me.MainPanel.Text = Global.HelixPile.StringResources.Decode("", 60384)
        '
        'ExitButton
        '
        Me.ExitButton.Id = Global.HelixPile.StringResources.Decode("", 62983)
        Me.ExitButton.Location = New System.Drawing.Point(Global.HelixPile.NumericConstants.GetInt(367), Global.HelixPile.NumericConstants.GetInt(394))
        Me.ExitButton.Name = Global.HelixPile.StringResources.Decode("", 63203)
        Me.ExitButton.Size = New System.Drawing.Size(Global.HelixPile.NumericConstants.GetInt(337), Global.HelixPile.NumericConstants.GetInt(78))
        Me.ExitButton.TabIndex = Global.HelixPile.NumericConstants.GetInt(78)
        Me.ExitButton.Text = Global.HelixPile.StringResources.Decode("", 60350)
        Me.ExitButton.WordWrap = Global.HelixPile.NumericConstants.GetInt(0) <> 0
        '
        'InputGroup
        '
        Me.InputGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(Global.HelixPile.NumericConstants.GetInt(318), Byte), Integer), CType(CType(Global.HelixPile.NumericConstants.GetInt(319), Byte), Integer), CType(CType(Global.HelixPile.NumericConstants.GetInt(320), Byte), Integer))
        Me.InputGroup.Controls.Add(Me.AcceptButton)
        Me.InputGroup.Controls.Add(Me.EvcLabel)
        Me.InputGroup.Controls.Add(Me.EvcTextBox)
        Me.InputGroup.Controls.Add(Me.InfoLabel)
        Me.InputGroup.Controls.Add(Me.NsptTextBox)
        Me.InputGroup.Controls.Add(Me.UnitLabel)
        Me.InputGroup.Controls.Add(Me.PoissonLabel)
        Me.InputGroup.Controls.Add(Me.NsptLabel)
        Me.InputGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(Global.HelixPile.NumericConstants.GetInt(67), Byte), Integer), CType(CType(Global.HelixPile.NumericConstants.GetInt(321), Byte), Integer), CType(CType(Global.HelixPile.NumericConstants.GetInt(322), Byte), Integer))
        Me.InputGroup.Location = New System.Drawing.Point(Global.HelixPile.NumericConstants.GetInt(369), Global.HelixPile.NumericConstants.GetInt(395))
        Me.InputGroup.Name = Global.HelixPile.StringResources.Decode("", 61582)
        Me.InputGroup.Size = New System.Drawing.Size(Global.HelixPile.NumericConstants.GetInt(320), Global.HelixPile.NumericConstants.GetInt(358))
        Me.InputGroup.TabIndex = Global.HelixPile.NumericConstants.GetInt(77)
        Me.InputGroup.TabStop = Global.HelixPile.NumericConstants.GetInt(1) <> 0
        Me.InputGroup.Text = Global.HelixPile.StringResources.Decode("", 63118)
        '
        'AcceptButton
        '
        Me.AcceptButton.Dock = CType(Global.HelixPile.NumericConstants.GetInt(3), System.Windows.Forms.DockStyle)
        Me.AcceptButton.Id = Global.HelixPile.StringResources.Decode("", 59757)
        Me.AcceptButton.Location = New System.Drawing.Point(Global.HelixPile.NumericConstants.GetInt(2), Global.HelixPile.NumericConstants.GetInt(36))
        Me.AcceptButton.Name = Global.HelixPile.StringResources.Decode("", 60884)
        Me.AcceptButton.Size = New System.Drawing.Size(Global.HelixPile.NumericConstants.GetInt(330), Global.HelixPile.NumericConstants.GetInt(74))
        Me.AcceptButton.TabIndex = Global.HelixPile.NumericConstants.GetInt(74)
        Me.AcceptButton.Text = Global.HelixPile.StringResources.Decode("", 60243)
        '
        'EvcTextBox
        '
        Me.EvcTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.EvcTextBox.Id = Global.HelixPile.StringResources.Decode("", 59338)
        Me.EvcTextBox.Location = New System.Drawing.Point(Global.HelixPile.NumericConstants.GetInt(396), Global.HelixPile.NumericConstants.GetInt(285))
        Me.EvcTextBox.Name = Global.HelixPile.StringResources.Decode("", 59204)
        Me.EvcTextBox.Size = New System.Drawing.Size(Global.HelixPile.NumericConstants.GetInt(312), Global.HelixPile.NumericConstants.GetInt(67))
        Me.EvcTextBox.TabIndex = Global.HelixPile.NumericConstants.GetInt(73)
        Me.EvcTextBox.Text = Global.HelixPile.StringResources.Decode("", 57632)
        Me.EvcTextBox.TextEditorWidth = Global.HelixPile.NumericConstants.GetInt(286)
        '
        'NsptTextBox
        '
        Me.NsptTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.NsptTextBox.Id = Global.HelixPile.StringResources.Decode("", 59103)
        Me.NsptTextBox.Location = New System.Drawing.Point(Global.HelixPile.NumericConstants.GetInt(396), Global.HelixPile.NumericConstants.GetInt(70))
        Me.NsptTextBox.Name = Global.HelixPile.StringResources.Decode("", 59349)
        Me.NsptTextBox.Size = New System.Drawing.Size(Global.HelixPile.NumericConstants.GetInt(312), Global.HelixPile.NumericConstants.GetInt(67))
        Me.NsptTextBox.TabIndex = Global.HelixPile.NumericConstants.GetInt(72)
        Me.NsptTextBox.Text = Global.HelixPile.StringResources.Decode("", 60368)
        Me.NsptTextBox.TextEditorWidth = Global.HelixPile.NumericConstants.GetInt(286)
        '
        'InfoGroup
        '
        Me.InfoGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(Global.HelixPile.NumericConstants.GetInt(318), Byte), Integer), CType(CType(Global.HelixPile.NumericConstants.GetInt(319), Byte), Integer), CType(CType(Global.HelixPile.NumericConstants.GetInt(320), Byte), Integer))
        Me.InfoGroup.Controls.Add(Me.InfoTextBox)
        Me.InfoGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(Global.HelixPile.NumericConstants.GetInt(67), Byte), Integer), CType(CType(Global.HelixPile.NumericConstants.GetInt(321), Byte), Integer), CType(CType(Global.HelixPile.NumericConstants.GetInt(322), Byte), Integer))
        Me.InfoGroup.Location = New System.Drawing.Point(Global.HelixPile.NumericConstants.GetInt(369), Global.HelixPile.NumericConstants.GetInt(15))
        Me.InfoGroup.Name = Global.HelixPile.StringResources.Decode("", 58724)
        Me.InfoGroup.Size = New System.Drawing.Size(Global.HelixPile.NumericConstants.GetInt(320), Global.HelixPile.NumericConstants.GetInt(372))
        Me.InfoGroup.TabIndex = Global.HelixPile.NumericConstants.GetInt(43)
        Me.InfoGroup.TabStop = Global.HelixPile.NumericConstants.GetInt(1) <> 0
        Me.InfoGroup.Text = Global.HelixPile.StringResources.Decode("", 59414)
        '
        'FrameSkinner
        '
        Me.FrameSkinner.Form = Me
        '
        'ESTform_EvcNspt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(Global.HelixPile.NumericConstants.GetFloat(4), Global.HelixPile.NumericConstants.GetFloat(11))
        Me.AutoScaleMode = CType(Global.HelixPile.NumericConstants.GetInt(0), System.Windows.Forms.AutoScaleMode)
        Me.ClientSize = New System.Drawing.Size(Global.HelixPile.NumericConstants.GetInt(365), Global.HelixPile.NumericConstants.GetInt(393))
        Me.Controls.Add(Me.MainPanel)
        Me.FormBorderStyle = CType(Global.HelixPile.NumericConstants.GetInt(0), System.Windows.Forms.FormBorderStyle)
        Me.MaximizeBox = Global.HelixPile.NumericConstants.GetInt(1) <> 0
        Me.MinimizeBox = Global.HelixPile.NumericConstants.GetInt(1) <> 0
        Me.Name = Global.HelixPile.StringResources.Decode("", 59649)
        Me.Text = Global.HelixPile.StringResources.Decode("", 60209)
        CType(Me.ErrorNotifier, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainPanel.ResumeLayout(Global.HelixPile.NumericConstants.GetInt(1) <> 0)
        Me.InputGroup.ResumeLayout(Global.HelixPile.NumericConstants.GetInt(1) <> 0)
        Me.InputGroup.PerformLayout()
        Me.InfoGroup.ResumeLayout(Global.HelixPile.NumericConstants.GetInt(1) <> 0)
        Me.InfoGroup.PerformLayout()
        Me.ResumeLayout(Global.HelixPile.NumericConstants.GetInt(1) <> 0)

    End Sub
    Friend WithEvents InfoLabel As System.Windows.Forms.Label
    Friend WithEvents NsptLabel As System.Windows.Forms.Label
    Friend WithEvents UnitLabel As System.Windows.Forms.Label
    Friend WithEvents EvcLabel As System.Windows.Forms.Label
    Friend WithEvents PoissonLabel As System.Windows.Forms.Label
    Friend WithEvents CorrelationPicker As correlationControl.CorrelationValuePicker
    Friend WithEvents ErrorNotifier As System.Windows.Forms.ErrorProvider
    Friend WithEvents InfoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MainPanel As Elegant.Ui.Panel
    Friend WithEvents ExitButton As Elegant.Ui.Button
    Friend WithEvents InputGroup As System.Windows.Forms.GroupBox
    Friend Shadows WithEvents AcceptButton As Elegant.Ui.Button
    Friend WithEvents EvcTextBox As Elegant.Ui.TextBox
    Friend WithEvents NsptTextBox As Elegant.Ui.TextBox
    Friend WithEvents InfoGroup As System.Windows.Forms.GroupBox
    Friend WithEvents FrameSkinner As Elegant.Ui.FormFrameSkinner
End Class
