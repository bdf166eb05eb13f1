<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class StressGraphForm
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()>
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

    'NOTA: la procedura che segue è richiesta da  Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla con l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.ExportGroup = New System.Windows.Forms.GroupBox()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.InputGroup = New System.Windows.Forms.GroupBox()
        Me.StressLabel = New System.Windows.Forms.Label()
        Me.StressCombo = New System.Windows.Forms.ComboBox()
        Me.CoordLabelB = New System.Windows.Forms.Label()
        Me.CoordBoxB = New System.Windows.Forms.TextBox()
        Me.CoordLabelC = New System.Windows.Forms.Label()
        Me.CoordLabelD = New System.Windows.Forms.Label()
        Me.CoordBoxC = New System.Windows.Forms.TextBox()
        Me.CoordLabelE = New System.Windows.Forms.Label()
        Me.CoordLabelF = New System.Windows.Forms.Label()
        Me.CoordBoxD = New System.Windows.Forms.TextBox()
        Me.CoordLabelG = New System.Windows.Forms.Label()
        Me.CoordLabelA = New System.Windows.Forms.Label()
        Me.CoordBoxA = New System.Windows.Forms.TextBox()
        Me.CoordLabelH = New System.Windows.Forms.Label()
        Me.SlabTagLabel = New System.Windows.Forms.Label()
        Me.SlabTagCombo = New System.Windows.Forms.ComboBox()
        Me.PlotLabel = New System.Windows.Forms.Label()
        Me.ViewCombo = New System.Windows.Forms.ComboBox()
        Me.MainGroup = New System.Windows.Forms.GroupBox()
        Me.PlotGroup = New System.Windows.Forms.GroupBox()
        Me.PlotButton = New System.Windows.Forms.Button()
        Me.CurvePicker = New correlationControl.CorrelationValuePicker()
        Me.ExportGroup.SuspendLayout()
        Me.InputGroup.SuspendLayout()
        Me.PlotGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'ExportGroup
        '
        Me.ExportGroup.Controls.Add(Me.CloseButton)
        Me.ExportGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ExportGroup.Location = New System.Drawing.Point(0, 3302)
        Me.ExportGroup.Name = TextDecoder.Decode("", 61037)
        Me.ExportGroup.Size = New System.Drawing.Size(4536, 301)
        Me.ExportGroup.TabIndex = 0
        Me.ExportGroup.TabStop = False
        '
        'CloseButton
        '
        Me.CloseButton.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.CloseButton.Location = New System.Drawing.Point(4537, 72)
        Me.CloseButton.Margin = New System.Windows.Forms.Padding(2)
        Me.CloseButton.Name = TextDecoder.Decode("", 62390)
        Me.CloseButton.Size = New System.Drawing.Size(333, 69)
        Me.CloseButton.TabIndex = 4
        Me.CloseButton.Text = TextDecoder.Decode("", 59051)
        Me.CloseButton.UseVisualStyleBackColor = False
        '
        'InputGroup
        '
        Me.InputGroup.Controls.Add(Me.StressLabel)
        Me.InputGroup.Controls.Add(Me.StressCombo)
        Me.InputGroup.Controls.Add(Me.CoordLabelB)
        Me.InputGroup.Controls.Add(Me.CoordBoxB)
        Me.InputGroup.Controls.Add(Me.CoordLabelC)
        Me.InputGroup.Controls.Add(Me.CoordLabelD)
        Me.InputGroup.Controls.Add(Me.CoordBoxC)
        Me.InputGroup.Controls.Add(Me.CoordLabelE)
        Me.InputGroup.Controls.Add(Me.CoordLabelF)
        Me.InputGroup.Controls.Add(Me.CoordBoxD)
        Me.InputGroup.Controls.Add(Me.CoordLabelG)
        Me.InputGroup.Controls.Add(Me.CoordLabelA)
        Me.InputGroup.Controls.Add(Me.CoordBoxA)
        Me.InputGroup.Controls.Add(Me.CoordLabelH)
        Me.InputGroup.Controls.Add(Me.SlabTagLabel)
        Me.InputGroup.Controls.Add(Me.SlabTagCombo)
        Me.InputGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.InputGroup.Location = New System.Drawing.Point(0, 0)
        Me.InputGroup.Name = TextDecoder.Decode("", 58275)
        Me.InputGroup.Size = New System.Drawing.Size(4536, 1087)
        Me.InputGroup.TabIndex = 1
        Me.InputGroup.TabStop = False
        '
        'StressLabel
        '
        Me.StressLabel.Location = New System.Drawing.Point(6, 306)
        Me.StressLabel.Name = TextDecoder.Decode("", 59440)
        Me.StressLabel.Size = New System.Drawing.Size(289, 42)
        Me.StressLabel.TabIndex = 350
        Me.StressLabel.Text = TextDecoder.Decode("", 61712)
        Me.StressLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'StressCombo
        '
        Me.StressCombo.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.StressCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.StressCombo.Items.AddRange(New Object() {TextDecoder.Decode("", 58533), TextDecoder.Decode("", 58474), TextDecoder.Decode("", 60672), TextDecoder.Decode("", 63614), TextDecoder.Decode("", 61950), TextDecoder.Decode("", 62420), TextDecoder.Decode("", 62422), TextDecoder.Decode("", 58978), TextDecoder.Decode("", 58648), TextDecoder.Decode("", 57401), TextDecoder.Decode("", 61304), TextDecoder.Decode("", 61598), TextDecoder.Decode("", 61041), TextDecoder.Decode("", 62774)})
        Me.StressCombo.Location = New System.Drawing.Point(287, 306)
        Me.StressCombo.Name = TextDecoder.Decode("", 58279)
        Me.StressCombo.Size = New System.Drawing.Size(381, 67)
        Me.StressCombo.TabIndex = 410
        '
        'CoordLabelB
        '
        Me.CoordLabelB.Font = New System.Drawing.Font(TextDecoder.Decode("", 57651), 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CoordLabelB.Location = New System.Drawing.Point(877, 263)
        Me.CoordLabelB.Name = TextDecoder.Decode("", 59946)
        Me.CoordLabelB.Size = New System.Drawing.Size(73, 42)
        Me.CoordLabelB.TabIndex = 344
        Me.CoordLabelB.Text = TextDecoder.Decode("", 63096)
        Me.CoordLabelB.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CoordBoxB
        '
        Me.CoordBoxB.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), CType(CType(169, Byte), Integer))
        Me.CoordBoxB.Location = New System.Drawing.Point(864, 263)
        Me.CoordBoxB.Name = TextDecoder.Decode("", 57998)
        Me.CoordBoxB.Size = New System.Drawing.Size(37, 42)
        Me.CoordBoxB.TabIndex = 297
        Me.CoordBoxB.Text = TextDecoder.Decode("", 57461)
        '
        'CoordLabelC
        '
        Me.CoordLabelC.Location = New System.Drawing.Point(2145, 306)
        Me.CoordLabelC.Name = TextDecoder.Decode("", 58901)
        Me.CoordLabelC.Size = New System.Drawing.Size(71, 66)
        Me.CoordLabelC.TabIndex = 458
        Me.CoordLabelC.Text = TextDecoder.Decode("", 58803)
        Me.CoordLabelC.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CoordLabelD
        '
        Me.CoordLabelD.Font = New System.Drawing.Font(TextDecoder.Decode("", 57651), 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CoordLabelD.Location = New System.Drawing.Point(454, 263)
        Me.CoordLabelD.Name = TextDecoder.Decode("", 63061)
        Me.CoordLabelD.Size = New System.Drawing.Size(73, 42)
        Me.CoordLabelD.TabIndex = 364
        Me.CoordLabelD.Text = TextDecoder.Decode("", 63036)
        Me.CoordLabelD.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CoordBoxC
        '
        Me.CoordBoxC.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), CType(CType(169, Byte), Integer))
        Me.CoordBoxC.Location = New System.Drawing.Point(2159, 263)
        Me.CoordBoxC.Name = TextDecoder.Decode("", 62618)
        Me.CoordBoxC.Size = New System.Drawing.Size(37, 42)
        Me.CoordBoxC.TabIndex = 1086
        Me.CoordBoxC.Text = TextDecoder.Decode("", 57461)
        '
        'CoordLabelE
        '
        Me.CoordLabelE.Location = New System.Drawing.Point(2117, 306)
        Me.CoordLabelE.Name = TextDecoder.Decode("", 61239)
        Me.CoordLabelE.Size = New System.Drawing.Size(71, 66)
        Me.CoordLabelE.TabIndex = 405
        Me.CoordLabelE.Text = TextDecoder.Decode("", 58803)
        Me.CoordLabelE.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CoordLabelF
        '
        Me.CoordLabelF.Font = New System.Drawing.Font(TextDecoder.Decode("", 57651), 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CoordLabelF.Location = New System.Drawing.Point(806, 28)
        Me.CoordLabelF.Name = TextDecoder.Decode("", 63514)
        Me.CoordLabelF.Size = New System.Drawing.Size(73, 42)
        Me.CoordLabelF.TabIndex = 396
        Me.CoordLabelF.Text = TextDecoder.Decode("", 58863)
        Me.CoordLabelF.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CoordBoxD
        '
        Me.CoordBoxD.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), CType(CType(169, Byte), Integer))
        Me.CoordBoxD.Location = New System.Drawing.Point(864, 28)
        Me.CoordBoxD.Name = TextDecoder.Decode("", 60435)
        Me.CoordBoxD.Size = New System.Drawing.Size(37, 42)
        Me.CoordBoxD.TabIndex = 379
        Me.CoordBoxD.Text = TextDecoder.Decode("", 57461)
        '
        'CoordLabelG
        '
        Me.CoordLabelG.Location = New System.Drawing.Point(2145, 14)
        Me.CoordLabelG.Name = TextDecoder.Decode("", 60861)
        Me.CoordLabelG.Size = New System.Drawing.Size(71, 66)
        Me.CoordLabelG.TabIndex = 376
        Me.CoordLabelG.Text = TextDecoder.Decode("", 58803)
        Me.CoordLabelG.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CoordLabelA
        '
        Me.CoordLabelA.Font = New System.Drawing.Font(TextDecoder.Decode("", 57651), 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CoordLabelA.Location = New System.Drawing.Point(454, 28)
        Me.CoordLabelA.Name = TextDecoder.Decode("", 63112)
        Me.CoordLabelA.Size = New System.Drawing.Size(73, 42)
        Me.CoordLabelA.TabIndex = 312
        Me.CoordLabelA.Text = TextDecoder.Decode("", 58651)
        Me.CoordLabelA.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CoordBoxA
        '
        Me.CoordBoxA.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), CType(CType(169, Byte), Integer))
        Me.CoordBoxA.Location = New System.Drawing.Point(2159, 28)
        Me.CoordBoxA.Name = TextDecoder.Decode("", 61890)
        Me.CoordBoxA.Size = New System.Drawing.Size(37, 42)
        Me.CoordBoxA.TabIndex = 292
        Me.CoordBoxA.Text = TextDecoder.Decode("", 57461)
        '
        'CoordLabelH
        '
        Me.CoordLabelH.Location = New System.Drawing.Point(2117, 14)
        Me.CoordLabelH.Name = TextDecoder.Decode("", 61980)
        Me.CoordLabelH.Size = New System.Drawing.Size(71, 66)
        Me.CoordLabelH.TabIndex = 332
        Me.CoordLabelH.Text = TextDecoder.Decode("", 58803)
        Me.CoordLabelH.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SlabTagLabel
        '
        Me.SlabTagLabel.Location = New System.Drawing.Point(6, 16)
        Me.SlabTagLabel.Name = TextDecoder.Decode("", 59762)
        Me.SlabTagLabel.Size = New System.Drawing.Size(289, 42)
        Me.SlabTagLabel.TabIndex = 6
        Me.SlabTagLabel.Text = TextDecoder.Decode("", 62053)
        Me.SlabTagLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SlabTagCombo
        '
        Me.SlabTagCombo.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.SlabTagCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SlabTagCombo.Location = New System.Drawing.Point(287, 66)
        Me.SlabTagCombo.Name = TextDecoder.Decode("", 57830)
        Me.SlabTagCombo.Size = New System.Drawing.Size(381, 67)
        Me.SlabTagCombo.TabIndex = 5
        '
        'PlotLabel
        '
        Me.PlotLabel.Location = New System.Drawing.Point(73, 3145)
        Me.PlotLabel.Name = TextDecoder.Decode("", 62846)
        Me.PlotLabel.Size = New System.Drawing.Size(289, 42)
        Me.PlotLabel.TabIndex = 363
        Me.PlotLabel.Text = TextDecoder.Decode("", 61385)
        Me.PlotLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ViewCombo
        '
        Me.ViewCombo.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.ViewCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ViewCombo.Items.AddRange(New Object() {TextDecoder.Decode("", 58533), TextDecoder.Decode("", 60672), TextDecoder.Decode("", 58474), TextDecoder.Decode("", 63614), TextDecoder.Decode("", 61950), TextDecoder.Decode("", 62420), TextDecoder.Decode("", 61540), TextDecoder.Decode("", 63190), TextDecoder.Decode("", 59581), TextDecoder.Decode("", 62467), TextDecoder.Decode("", 59009)})
        Me.ViewCombo.Location = New System.Drawing.Point(1096, 3145)
        Me.ViewCombo.Name = TextDecoder.Decode("", 63453)
        Me.ViewCombo.Size = New System.Drawing.Size(313, 67)
        Me.ViewCombo.TabIndex = 285
        '
        'MainGroup
        '
        Me.MainGroup.Dock = System.Windows.Forms.DockStyle.Left
        Me.MainGroup.Location = New System.Drawing.Point(0, 1087)
        Me.MainGroup.Name = TextDecoder.Decode("", 60830)
        Me.MainGroup.Size = New System.Drawing.Size(4538, 3137)
        Me.MainGroup.TabIndex = 2
        Me.MainGroup.TabStop = False
        Me.MainGroup.Text = TextDecoder.Decode("", 63341)
        '
        'PlotGroup
        '
        Me.PlotGroup.Controls.Add(Me.PlotButton)
        Me.PlotGroup.Controls.Add(Me.CurvePicker)
        Me.PlotGroup.Controls.Add(Me.ViewCombo)
        Me.PlotGroup.Controls.Add(Me.PlotLabel)
        Me.PlotGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PlotGroup.Location = New System.Drawing.Point(4538, 1087)
        Me.PlotGroup.Name = TextDecoder.Decode("", 57559)
        Me.PlotGroup.Size = New System.Drawing.Size(2157, 3137)
        Me.PlotGroup.TabIndex = 3
        Me.PlotGroup.TabStop = False
        Me.PlotGroup.Text = TextDecoder.Decode("", 61797)
        '
        'PlotButton
        '
        Me.PlotButton.Location = New System.Drawing.Point(6, 1094)
        Me.PlotButton.Name = TextDecoder.Decode("", 59135)
        Me.PlotButton.Size = New System.Drawing.Size(379, 69)
        Me.PlotButton.TabIndex = 376
        Me.PlotButton.Text = TextDecoder.Decode("", 60940)
        Me.PlotButton.UseVisualStyleBackColor = True
        '
        'CurvePicker
        '
        Me.CurvePicker.CurveSelectorVisible = False
        Me.CurvePicker.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CurvePicker.GraphTitle = TextDecoder.Decode("", 58206)
        Me.CurvePicker.Location = New System.Drawing.Point(3, 16)
        Me.CurvePicker.MinimumSize = New System.Drawing.Size(831, 41)
        Me.CurvePicker.Name = TextDecoder.Decode("", 62953)
        Me.CurvePicker.Size = New System.Drawing.Size(3294, 2080)
        Me.CurvePicker.SymbolSize = 5
        Me.CurvePicker.TabIndex = 379
        Me.CurvePicker.titleReadOnly = True
        Me.CurvePicker.XAxisTitle = TextDecoder.Decode("", 60845)
        Me.CurvePicker.YAxisTitle = TextDecoder.Decode("", 61765)
        '
        'StressGraphForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.ClientSize = New System.Drawing.Size(4536, 2637)
        Me.Controls.Add(Me.PlotGroup)
        Me.Controls.Add(Me.MainGroup)
        Me.Controls.Add(Me.InputGroup)
        Me.Controls.Add(Me.ExportGroup)
        Me.Name = TextDecoder.Decode("", 62887)
        Me.Text = TextDecoder.Decode("", 62887)
        Me.ExportGroup.ResumeLayout(False)
        Me.InputGroup.ResumeLayout(False)
        Me.InputGroup.PerformLayout()
        Me.PlotGroup.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ExportGroup As GroupBox
    Friend WithEvents CloseButton As Button
    Friend WithEvents InputGroup As GroupBox
    Friend WithEvents SlabTagLabel As Label
    Friend WithEvents SlabTagCombo As ComboBox
    Friend WithEvents MainGroup As GroupBox
    Friend WithEvents CoordLabelA As Label
    Friend WithEvents CoordBoxA As TextBox
    Friend WithEvents PlotGroup As GroupBox
    Friend WithEvents PlotLabel As Label
    Friend WithEvents ViewCombo As ComboBox
    Friend WithEvents CoordLabelB As Label
    Friend WithEvents CoordBoxB As TextBox
    Friend WithEvents CoordLabelC As Label
    Friend WithEvents CoordLabelD As Label
    Friend WithEvents CoordBoxC As TextBox
    Friend WithEvents CoordLabelE As Label
    Friend WithEvents CoordLabelF As Label
    Friend WithEvents CoordBoxD As TextBox
    Friend WithEvents CoordLabelG As Label
    Friend WithEvents CoordLabelH As Label
    Friend WithEvents CurvePicker As correlationControl.CorrelationValuePicker
    Friend WithEvents StressLabel As Label
    Friend WithEvents StressCombo As ComboBox
    Friend WithEvents PlotButton As Button
End Class
