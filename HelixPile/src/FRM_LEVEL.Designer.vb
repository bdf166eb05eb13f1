Partial Class FRM_LEVEL
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents ModeGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ToStageBox As Elegant.Ui.TextBox
    Friend WithEvents TypeLabel As Elegant.Ui.Label
    Friend WithEvents FromStageBox As Elegant.Ui.TextBox
    Friend WithEvents RadioRange As Elegant.Ui.RadioButton
    Friend WithEvents RadioCurrent As Elegant.Ui.RadioButton
    Friend WithEvents RadioAll As Elegant.Ui.RadioButton
    Friend WithEvents ValuesGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ItemList As System.Windows.Forms.CheckedListBox
    Friend WithEvents UnitLabel As Elegant.Ui.Label
    Friend WithEvents ValueBox As Elegant.Ui.TextBox
    Friend WithEvents ValueLabel As Elegant.Ui.Label
    Friend WithEvents HeaderLabel As Elegant.Ui.Label
    Friend WithEvents FrameSkinner As Elegant.Ui.FormFrameSkinner

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents ValidationProvider As System.Windows.Forms.ErrorProvider
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_LEVEL))
        Me.ValidationProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.CancelButton = New Elegant.Ui.Button()
        Me.OkButton = New Elegant.Ui.Button()
        Me.ModeGroup = New System.Windows.Forms.GroupBox()
        Me.ToStageBox = New Elegant.Ui.TextBox()
        Me.TypeLabel = New Elegant.Ui.Label()
        Me.FromStageBox = New Elegant.Ui.TextBox()
        Me.RadioRange = New Elegant.Ui.RadioButton()
        Me.RadioCurrent = New Elegant.Ui.RadioButton()
        Me.RadioAll = New Elegant.Ui.RadioButton()
        Me.ValuesGroup = New System.Windows.Forms.GroupBox()
        Me.ItemList = New System.Windows.Forms.CheckedListBox()
        Me.UnitLabel = New Elegant.Ui.Label()
        Me.ValueBox = New Elegant.Ui.TextBox()
        Me.ValueLabel = New Elegant.Ui.Label()
        Me.HeaderLabel = New Elegant.Ui.Label()
        Me.FrameSkinner = New Elegant.Ui.FormFrameSkinner()
        CType(Me.ValidationProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ModeGroup.SuspendLayout()
        Me.ValuesGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'ValidationProvider
        '
        Me.ValidationProvider.ContainerControl = Me
        '
        'CancelButton
        '
        Me.CancelButton.Id = "2dacaede-9a1e-47b6-8b08-9cc2cd228894"
        Me.CancelButton.Location = New System.Drawing.Point(NumericConstants.GetInt(893), NumericConstants.GetInt(1101))
        Me.CancelButton.Name = "BTNcancel"
        Me.CancelButton.Size = New System.Drawing.Size(NumericConstants.GetInt(390), NumericConstants.GetInt(69))
        Me.CancelButton.TabIndex = NumericConstants.GetInt(258)
        Me.CancelButton.Text = "Annulla"
        '
        'OkButton
        '
        Me.OkButton.Id = "5eda32a4-5f57-4933-972f-300d3c78a6d9"
        Me.OkButton.Location = New System.Drawing.Point(NumericConstants.GetInt(295), NumericConstants.GetInt(1101))
        Me.OkButton.Name = "BTNok"
        Me.OkButton.Size = New System.Drawing.Size(NumericConstants.GetInt(390), NumericConstants.GetInt(69))
        Me.OkButton.TabIndex = NumericConstants.GetInt(172)
        Me.OkButton.Text = "OK"
        '
        'ModeGroup
        '
        Me.ModeGroup.Controls.Add(Me.ToStageBox)
        Me.ModeGroup.Controls.Add(Me.TypeLabel)
        Me.ModeGroup.Controls.Add(Me.FromStageBox)
        Me.ModeGroup.Controls.Add(Me.RadioRange)
        Me.ModeGroup.Controls.Add(Me.RadioCurrent)
        Me.ModeGroup.Controls.Add(Me.RadioAll)
        Me.ModeGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.ModeGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(17), NumericConstants.GetInt(1088))
        Me.ModeGroup.Name = "GRBmoveFromP1toP2"
        Me.ModeGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(1523), NumericConstants.GetInt(1086))
        Me.ModeGroup.TabIndex = NumericConstants.GetInt(39)
        Me.ModeGroup.TabStop = False
        Me.ModeGroup.Text = "Applica variazione (da variare i punti)"
        '
        'ToStageBox
        '
        Me.ToStageBox.BackColor = System.Drawing.SystemColors.Window
        Me.ToStageBox.Id = "f5b42f04-24c4-4043-8505-a2f9ec4a0cc7"
        Me.ToStageBox.LabelText = ""
        Me.ToStageBox.Location = New System.Drawing.Point(NumericConstants.GetInt(468), NumericConstants.GetInt(54))
        Me.ToStageBox.Name = "TXT_nSail"
        Me.ToStageBox.Size = New System.Drawing.Size(NumericConstants.GetInt(75), NumericConstants.GetInt(67))
        Me.ToStageBox.TabIndex = NumericConstants.GetInt(16)
        Me.ToStageBox.Text = "999999"
        Me.ToStageBox.TextEditorWidth = NumericConstants.GetInt(69)
        '
        'TypeLabel
        '
        Me.TypeLabel.Id = "f1C8607B-4A23-420e-9345-B86719F424F9"
        Me.TypeLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(34), NumericConstants.GetInt(301))
        Me.TypeLabel.Name = "Label65"
        Me.TypeLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(24), NumericConstants.GetInt(24))
        Me.TypeLabel.TabIndex = NumericConstants.GetInt(15)
        Me.TypeLabel.Text = "a"
        '
        'FromStageBox
        '
        Me.FromStageBox.BackColor = System.Drawing.SystemColors.Window
        Me.FromStageBox.Id = "9093b42a-5254-4bf7-b177-4d52cee6b9a9"
        Me.FromStageBox.LabelText = ""
        Me.FromStageBox.Location = New System.Drawing.Point(NumericConstants.GetInt(297), NumericConstants.GetInt(54))
        Me.FromStageBox.Name = "TXT_nEin"
        Me.FromStageBox.Size = New System.Drawing.Size(NumericConstants.GetInt(75), NumericConstants.GetInt(67))
        Me.FromStageBox.TabIndex = NumericConstants.GetInt(2)
        Me.FromStageBox.Text = "999999"
        Me.FromStageBox.TextEditorWidth = NumericConstants.GetInt(69)
        '
        'RadioRange
        '
        Me.RadioRange.Id = "461764c9-02e5-40c0-bba9-779241a74201"
        Me.RadioRange.Location = New System.Drawing.Point(NumericConstants.GetInt(18), NumericConstants.GetInt(306))
        Me.RadioRange.Name = "RB_Sei"
        Me.RadioRange.RadioGroupName = "applicavariazioneafrom"
        Me.RadioRange.Size = New System.Drawing.Size(NumericConstants.GetInt(396), NumericConstants.GetInt(27))
        Me.RadioRange.TabIndex = NumericConstants.GetInt(3)
        Me.RadioRange.Text = "Applica alla selezione"
        '
        'RadioCurrent
        '
        Me.RadioCurrent.Checked = True
        Me.RadioCurrent.Id = "2245b28c-469d-41b5-a959-379c41665905"
        Me.RadioCurrent.Location = New System.Drawing.Point(NumericConstants.GetInt(18), NumericConstants.GetInt(79))
        Me.RadioCurrent.Name = "RB_Ein"
        Me.RadioCurrent.RadioGroupName = "applicavariazioneafrom"
        Me.RadioCurrent.Size = New System.Drawing.Size(NumericConstants.GetInt(307), NumericConstants.GetInt(27))
        Me.RadioCurrent.TabIndex = NumericConstants.GetInt(0)
        Me.RadioCurrent.Text = "dalla selezione"
        '
        'RadioAll
        '
        Me.RadioAll.Id = "47872977-dd42-45a1-9a3d-ab934f3fd206"
        Me.RadioAll.Location = New System.Drawing.Point(NumericConstants.GetInt(18), NumericConstants.GetInt(27))
        Me.RadioAll.Name = "RB_Seison"
        Me.RadioAll.RadioGroupName = "applicavariazioneafrom"
        Me.RadioAll.Size = New System.Drawing.Size(NumericConstants.GetInt(284), NumericConstants.GetInt(27))
        Me.RadioAll.TabIndex = NumericConstants.GetInt(1)
        Me.RadioAll.Text = "Applica a tutte le selezioni"
        '
        'ValuesGroup
        '
        Me.ValuesGroup.Controls.Add(Me.ItemList)
        Me.ValuesGroup.Controls.Add(Me.UnitLabel)
        Me.ValuesGroup.Controls.Add(Me.ValueBox)
        Me.ValuesGroup.Controls.Add(Me.ValueLabel)
        Me.ValuesGroup.Controls.Add(Me.HeaderLabel)
        Me.ValuesGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.ValuesGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(17), NumericConstants.GetInt(2))
        Me.ValuesGroup.Name = "GRBwhat"
        Me.ValuesGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(1523), NumericConstants.GetInt(830))
        Me.ValuesGroup.TabIndex = NumericConstants.GetInt(37)
        Me.ValuesGroup.TabStop = False
        Me.ValuesGroup.Text = "Cosa variare?"
        '
        'ItemList
        '
        Me.ItemList.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(315), NumericConstants.GetInt(320), NumericConstants.GetInt(873))
        Me.ItemList.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.ItemList.FormattingEnabled = True
        Me.ItemList.Items.AddRange(New Object() {"Punti dello Sfilo", "Pali", "Tiranti", "Muretti", "Sondaggi", "Strutture", "Carico", "Intaglio"})
        Me.ItemList.Location = New System.Drawing.Point(NumericConstants.GetInt(18), NumericConstants.GetInt(296))
        Me.ItemList.Name = "LSTvariables"
        Me.ItemList.Size = New System.Drawing.Size(NumericConstants.GetInt(1519), NumericConstants.GetInt(586))
        Me.ItemList.TabIndex = NumericConstants.GetInt(16)
        Me.ItemList.Visible = False
        '
        'UnitLabel
        '
        Me.UnitLabel.Id = "D5E1488B-3863-4b10-8DFA-64FB2CCB412C"
        Me.UnitLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(829), NumericConstants.GetInt(81))
        Me.UnitLabel.Name = "Label63"
        Me.UnitLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(67), NumericConstants.GetInt(24))
        Me.UnitLabel.TabIndex = NumericConstants.GetInt(37)
        Me.UnitLabel.Text = "m msm"
        '
        'ValueBox
        '
        Me.ValueBox.BackColor = System.Drawing.SystemColors.Window
        Me.ValueBox.Id = "34ce1c67-95cc-4cac-8613-7acc221bb74d"
        Me.ValueBox.LabelText = ""
        Me.ValueBox.Location = New System.Drawing.Point(NumericConstants.GetInt(291), NumericConstants.GetInt(77))
        Me.ValueBox.Name = "TXT_EL"
        Me.ValueBox.Size = New System.Drawing.Size(NumericConstants.GetInt(298), NumericConstants.GetInt(67))
        Me.ValueBox.TabIndex = NumericConstants.GetInt(257)
        Me.ValueBox.Text = "9999999.99"
        Me.ValueBox.TextEditorWidth = NumericConstants.GetInt(263)
        '
        'ValueLabel
        '
        Me.ValueLabel.Id = "76bff949-69e3-4768-a2cb-4a7236d94281"
        Me.ValueLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(25), NumericConstants.GetInt(81))
        Me.ValueLabel.Name = "Label28"
        Me.ValueLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(259), NumericConstants.GetInt(24))
        Me.ValueLabel.TabIndex = NumericConstants.GetInt(256)
        Me.ValueLabel.Text = "Nuova EL msm"
        '
        'HeaderLabel
        '
        Me.HeaderLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", NumericConstants.GetFloat(10), System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HeaderLabel.Id = "db4d2df1-7254-4161-9e8b-44bcac55c8a8"
        Me.HeaderLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(23), NumericConstants.GetInt(27))
        Me.HeaderLabel.Name = "Label51"
        Me.HeaderLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(307), NumericConstants.GetInt(24))
        Me.HeaderLabel.TabIndex = NumericConstants.GetInt(82)
        Me.HeaderLabel.Text = "Label28"
        '
        'FrameSkinner
        '
        Me.FrameSkinner.AllowGlass = False
        Me.FrameSkinner.Form = Me
        '
        'FRM_LEVEL
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(NumericConstants.GetInt(16), NumericConstants.GetInt(24))
        Me.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.ClientSize = New System.Drawing.Size(NumericConstants.GetInt(1361), NumericConstants.GetInt(1526))
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.ModeGroup)
        Me.Controls.Add(Me.ValuesGroup)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_LEVEL"
        Me.Text = "FRM_LEVEL"
        CType(Me.ValidationProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ModeGroup.ResumeLayout(False)
        Me.ModeGroup.PerformLayout()
        Me.ValuesGroup.ResumeLayout(False)
        Me.ValuesGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
