Partial Class FRM_WaveOptions
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me.DesignMethodCombo = New System.Windows.Forms.ComboBox()
        Me.Label01 = New System.Windows.Forms.Label()
        Me.Label02 = New System.Windows.Forms.Label()
        Me.HdesignCombo = New System.Windows.Forms.ComboBox()
        Me.HdesignPanel = New System.Windows.Forms.Panel()
        Me.Label03 = New System.Windows.Forms.Label()
        Me.Label04 = New System.Windows.Forms.Label()
        Me.TextBox01 = New System.Windows.Forms.TextBox()
        Me.Label05 = New System.Windows.Forms.Label()
        Me.Label06 = New System.Windows.Forms.Label()
        Me.TextBox02 = New System.Windows.Forms.TextBox()
        Me.Label07 = New System.Windows.Forms.Label()
        Me.Label08 = New System.Windows.Forms.Label()
        Me.TextBox03 = New System.Windows.Forms.TextBox()
        Me.Label09 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TextBox04 = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TextBox05 = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TextBox06 = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TextBox07 = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.TextBox08 = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.TextBox09 = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.TextBox10 = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.TextBox11 = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.WaveLengthMethodCombo = New System.Windows.Forms.ComboBox()
        Me.Panel02 = New System.Windows.Forms.Panel()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.TextBox12 = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.SideCombo = New System.Windows.Forms.ComboBox()
        Me.OppositeSidePanel = New System.Windows.Forms.Panel()
        Me.ComboBox01 = New System.Windows.Forms.ComboBox()
        Me.Panel04 = New System.Windows.Forms.Panel()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.ComboBox02 = New System.Windows.Forms.ComboBox()
        Me.ComboBox03 = New System.Windows.Forms.ComboBox()
        Me.DesignMethodGroup = New System.Windows.Forms.GroupBox()
        Me.BrokenTopLabel = New System.Windows.Forms.Label()
        Me.RubbleMoundComboBox = New System.Windows.Forms.ComboBox()
        Me.TextBox13 = New System.Windows.Forms.TextBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.TextBox14 = New System.Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.TextBox15 = New System.Windows.Forms.TextBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Panel05 = New Elegant.Ui.Panel()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.OkButton = New Elegant.Ui.Button()
        Me.GroupBox02 = New System.Windows.Forms.GroupBox()
        Me.StageComboBox = New System.Windows.Forms.ComboBox()
        Me.ComboBox04 = New System.Windows.Forms.ComboBox()
        Me.FromStageToStagePanel = New System.Windows.Forms.Panel()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.ComboBox05 = New System.Windows.Forms.ComboBox()
        Me.ComboBox06 = New System.Windows.Forms.ComboBox()
        Me.ApplyFromStageToStageRadio = New System.Windows.Forms.RadioButton()
        Me.ApplyToStageRadio = New System.Windows.Forms.RadioButton()
        Me.ApplyToAllRadio = New System.Windows.Forms.RadioButton()
        Me.StagePanel = New System.Windows.Forms.Panel()
        Me.LowWaveAdjustPanel = New System.Windows.Forms.Panel()
        Me.LowWaveAdjustLabel = New System.Windows.Forms.Label()
        Me.SeawardDesignMethodComboBox = New System.Windows.Forms.ComboBox()
        Me.OptionsPanel = New System.Windows.Forms.Panel()
        Me.AwPanel = New System.Windows.Forms.Panel()
        Me.AsceBreakingWaveCheckBox = New System.Windows.Forms.CheckBox()
        Me.RiskCategoryPanel = New System.Windows.Forms.Panel()
        Me.RiskLabel = New System.Windows.Forms.Label()
        Me.CpTextBox = New System.Windows.Forms.TextBox()
        Me.CpLabel = New System.Windows.Forms.Label()
        Me.AsceRiskCategoryComboBox = New System.Windows.Forms.ComboBox()
        Me.OvertoppingPanel = New System.Windows.Forms.Panel()
        Me.HeadingLabel3 = New System.Windows.Forms.Label()
        Me.AwComboBox = New System.Windows.Forms.ComboBox()
        Me.UnitsLabel3 = New System.Windows.Forms.Label()
        Me.EuroTopEquationComboBox = New System.Windows.Forms.ComboBox()
        Me.CemEstimateButton = New Elegant.Ui.Button()
        Me.HmoLabel = New System.Windows.Forms.Label()
        Me.CrTextBox = New System.Windows.Forms.TextBox()
        Me.UnitsLabel2 = New System.Windows.Forms.Label()
        Me.HeadingLabel2 = New System.Windows.Forms.Label()
        Me.HmoTextBox = New System.Windows.Forms.TextBox()
        Me.LowWaveBaseLandwardCheckBox = New System.Windows.Forms.CheckBox()
        Me.LowWaveBaseAssumeUpliftCheckBox = New System.Windows.Forms.CheckBox()
        Me.CemPanel = New System.Windows.Forms.Panel()
        Me.CemLabel = New System.Windows.Forms.Label()
        Me.LowWaveAdjustTextBox = New System.Windows.Forms.TextBox()
        Me.UseLowWaveAdjustmentCheckBox = New System.Windows.Forms.CheckBox()
        Me.SelectCemButton = New Elegant.Ui.Button()
        Me.HsiLabel = New System.Windows.Forms.Label()
        Me.BrokenTopComboBox = New System.Windows.Forms.ComboBox()
        Me.DesignDetailPanel = New System.Windows.Forms.Panel()
        Me.UnitsLabel1 = New System.Windows.Forms.Label()
        Me.HeadingLabel1 = New System.Windows.Forms.Label()
        Me.HsiTextBox = New System.Windows.Forms.TextBox()
        Me.EstimateMenu = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.Cr07To09MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LowMoundMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LittleBreakingMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FootingUpliftCheckBox = New System.Windows.Forms.CheckBox()
        Me.HdesignPanel.SuspendLayout()
        Me.Panel02.SuspendLayout()
        Me.OppositeSidePanel.SuspendLayout()
        Me.Panel04.SuspendLayout()
        Me.DesignMethodGroup.SuspendLayout()
        Me.Panel05.SuspendLayout()
        Me.GroupBox02.SuspendLayout()
        Me.FromStageToStagePanel.SuspendLayout()
        Me.StagePanel.SuspendLayout()
        Me.LowWaveAdjustPanel.SuspendLayout()
        Me.OptionsPanel.SuspendLayout()
        Me.AwPanel.SuspendLayout()
        Me.RiskCategoryPanel.SuspendLayout()
        Me.OvertoppingPanel.SuspendLayout()
        Me.CemPanel.SuspendLayout()
        Me.DesignDetailPanel.SuspendLayout()
        Me.EstimateMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'DesignMethodCombo
        '
        Me.DesignMethodCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DesignMethodCombo.FormattingEnabled = True
        Me.DesignMethodCombo.Items.AddRange(New Object() {"Monofrequente", "Multifrequente discreta", "Multifrequente continua suave", "Multifrequente continua denso", "Mare", "Corrente", "Vento", "Tsunami/Sisma", "Vesseis", "Correnti turbolente", "Vento turbolenti", "Onde infragravitazionali", "Clapotis"})
        Me.DesignMethodCombo.Location = New System.Drawing.Point(309, 3)
        Me.DesignMethodCombo.Name = "DesignMethodCombo"
        Me.DesignMethodCombo.Size = New System.Drawing.Size(386, 67)
        Me.DesignMethodCombo.TabIndex = 0
        '
        'Label01
        '
        Me.Label01.Font = New System.Drawing.Font("Times New Roman", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label01.Location = New System.Drawing.Point(10, 2)
        Me.Label01.Name = "Label01"
        Me.Label01.Size = New System.Drawing.Size(310, 68)
        Me.Label01.TabIndex = 1
        Me.Label01.Text = "Approccio probabilistico o pacchetto d'onda?:"
        Me.Label01.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label02
        '
        Me.Label02.Location = New System.Drawing.Point(12, 3)
        Me.Label02.Name = "Label02"
        Me.Label02.Size = New System.Drawing.Size(310, 68)
        Me.Label02.TabIndex = 3
        Me.Label02.Text = "N° frequenze"
        Me.Label02.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'HdesignCombo
        '
        Me.HdesignCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HdesignCombo.FormattingEnabled = True
        Me.HdesignCombo.Items.AddRange(New Object() {"Stokes", "Cnoidale", "Solitaria", "Airy", "File"})
        Me.HdesignCombo.Location = New System.Drawing.Point(371, 4)
        Me.HdesignCombo.Name = "HdesignCombo"
        Me.HdesignCombo.Size = New System.Drawing.Size(386, 67)
        Me.HdesignCombo.TabIndex = 2
        '
        'HdesignPanel
        '
        Me.HdesignPanel.Controls.Add(Me.Label03)
        Me.HdesignPanel.Controls.Add(Me.Label04)
        Me.HdesignPanel.Controls.Add(Me.TextBox01)
        Me.HdesignPanel.Location = New System.Drawing.Point(2151, 2)
        Me.HdesignPanel.Name = "HdesignPanel"
        Me.HdesignPanel.Size = New System.Drawing.Size(803, 69)
        Me.HdesignPanel.TabIndex = 4
        '
        'Label03
        '
        Me.Label03.AutoSize = True
        Me.Label03.Location = New System.Drawing.Point(314, 5)
        Me.Label03.Name = "Label03"
        Me.Label03.Size = New System.Drawing.Size(257, 24)
        Me.Label03.TabIndex = 301
        Me.Label03.Text = "calcolo automatico"
        '
        'Label04
        '
        Me.Label04.Font = New System.Drawing.Font("Times New Roman", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label04.Location = New System.Drawing.Point(77, 1)
        Me.Label04.Name = "Label04"
        Me.Label04.Size = New System.Drawing.Size(363, 42)
        Me.Label04.TabIndex = 304
        Me.Label04.Text = "Fattore x Hs Potenzialmente breaking"
        Me.Label04.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBox01
        '
        Me.TextBox01.Location = New System.Drawing.Point(1099, 1)
        Me.TextBox01.Name = "TextBox01"
        Me.TextBox01.Size = New System.Drawing.Size(843, 42)
        Me.TextBox01.TabIndex = 306
        '
        'Label05
        '
        Me.Label05.AutoSize = True
        Me.Label05.Location = New System.Drawing.Point(2110, 829)
        Me.Label05.Name = "Label05"
        Me.Label05.Size = New System.Drawing.Size(71, 24)
        Me.Label05.TabIndex = 298
        Me.Label05.Text = "Output"
        '
        'Label06
        '
        Me.Label06.Location = New System.Drawing.Point(10, 1102)
        Me.Label06.Name = "Label06"
        Me.Label06.Size = New System.Drawing.Size(889, 42)
        Me.Label06.TabIndex = 390
        Me.Label06.Text = "Valore"
        Me.Label06.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBox02
        '
        Me.TextBox02.Location = New System.Drawing.Point(828, 1102)
        Me.TextBox02.Name = "TextBox02"
        Me.TextBox02.Size = New System.Drawing.Size(843, 42)
        Me.TextBox02.TabIndex = 293
        '
        'Label07
        '
        Me.Label07.AutoSize = True
        Me.Label07.Location = New System.Drawing.Point(2110, 1521)
        Me.Label07.Name = "Label07"
        Me.Label07.Size = New System.Drawing.Size(71, 24)
        Me.Label07.TabIndex = 290
        Me.Label07.Text = "Output"
        '
        'Label08
        '
        Me.Label08.Font = New System.Drawing.Font("Times New Roman", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label08.Location = New System.Drawing.Point(10, 875)
        Me.Label08.Name = "Label08"
        Me.Label08.Size = New System.Drawing.Size(889, 42)
        Me.Label08.TabIndex = 294
        Me.Label08.Text = "X_world"
        Me.Label08.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBox03
        '
        Me.TextBox03.Location = New System.Drawing.Point(828, 875)
        Me.TextBox03.Name = "TextBox03"
        Me.TextBox03.Size = New System.Drawing.Size(843, 42)
        Me.TextBox03.TabIndex = 296
        '
        'Label09
        '
        Me.Label09.AutoSize = True
        Me.Label09.Location = New System.Drawing.Point(2075, 891)
        Me.Label09.Name = "Label09"
        Me.Label09.Size = New System.Drawing.Size(71, 24)
        Me.Label09.TabIndex = 286
        Me.Label09.Text = "Output"
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Times New Roman", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(9, 802)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(889, 42)
        Me.Label10.TabIndex = 288
        Me.Label10.Text = "Eta' (m)"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBox04
        '
        Me.TextBox04.Location = New System.Drawing.Point(455, 802)
        Me.TextBox04.Name = "TextBox04"
        Me.TextBox04.Size = New System.Drawing.Size(843, 42)
        Me.TextBox04.TabIndex = 342
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(2075, 1084)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(71, 24)
        Me.Label11.TabIndex = 321
        Me.Label11.Text = "Output"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(9, 387)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(889, 42)
        Me.Label12.TabIndex = 334
        Me.Label12.Text = "N° Pkt"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBox05
        '
        Me.TextBox05.Location = New System.Drawing.Point(455, 387)
        Me.TextBox05.Name = "TextBox05"
        Me.TextBox05.Size = New System.Drawing.Size(843, 42)
        Me.TextBox05.TabIndex = 291
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(2075, 889)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(71, 24)
        Me.Label13.TabIndex = 312
        Me.Label13.Text = "Output"
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(9, 876)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(889, 42)
        Me.Label14.TabIndex = 332
        Me.Label14.Text = "X_world"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBox06
        '
        Me.TextBox06.Location = New System.Drawing.Point(455, 876)
        Me.TextBox06.Name = "TextBox06"
        Me.TextBox06.Size = New System.Drawing.Size(843, 42)
        Me.TextBox06.TabIndex = 292
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(2110, 3830)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(80, 24)
        Me.Label15.TabIndex = 379
        Me.Label15.Text = "Output"
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(308, 3143)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(908, 42)
        Me.Label16.TabIndex = 363
        Me.Label16.Text = "Contenuto file onde"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBox07
        '
        Me.TextBox07.Location = New System.Drawing.Point(828, 3143)
        Me.TextBox07.Name = "TextBox07"
        Me.TextBox07.Size = New System.Drawing.Size(1087, 42)
        Me.TextBox07.TabIndex = 285
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(2110, 1586)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(70, 24)
        Me.Label17.TabIndex = 1086
        Me.Label17.Text = "Output"
        '
        'Label18
        '
        Me.Label18.Font = New System.Drawing.Font("Times New Roman", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(10, 1092)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(889, 42)
        Me.Label18.TabIndex = 396
        Me.Label18.Text = "Velocità Ondulatorio a riva (in z)"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBox08
        '
        Me.TextBox08.Location = New System.Drawing.Point(828, 1092)
        Me.TextBox08.Name = "TextBox08"
        Me.TextBox08.Size = New System.Drawing.Size(843, 42)
        Me.TextBox08.TabIndex = 376
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(2110, 2272)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(70, 24)
        Me.Label19.TabIndex = 297
        Me.Label19.Text = "Output"
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(10, 2271)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(889, 42)
        Me.Label20.TabIndex = 364
        Me.Label20.Text = "Waves amlitude Array"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBox09
        '
        Me.TextBox09.Location = New System.Drawing.Point(828, 2271)
        Me.TextBox09.Name = "TextBox09"
        Me.TextBox09.Size = New System.Drawing.Size(843, 42)
        Me.TextBox09.TabIndex = 405
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(2110, 395)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(70, 24)
        Me.Label21.TabIndex = 410
        Me.Label21.Text = "Output"
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(10, 2274)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(889, 42)
        Me.Label22.TabIndex = 344
        Me.Label22.Text = "Direction Array"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBox10
        '
        Me.TextBox10.Location = New System.Drawing.Point(828, 2274)
        Me.TextBox10.Name = "TextBox10"
        Me.TextBox10.Size = New System.Drawing.Size(843, 42)
        Me.TextBox10.TabIndex = 458
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(2110, 838)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(70, 24)
        Me.Label23.TabIndex = 359
        Me.Label23.Text = "Output"
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(10, 2277)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(889, 42)
        Me.Label24.TabIndex = 389
        Me.Label24.Text = "Vector Component distribution"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBox11
        '
        Me.TextBox11.Location = New System.Drawing.Point(828, 2277)
        Me.TextBox11.Name = "TextBox11"
        Me.TextBox11.Size = New System.Drawing.Size(843, 42)
        Me.TextBox11.TabIndex = 350
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(3150, 797)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(38, 68)
        Me.Label25.TabIndex = 830
        Me.Label25.Text = "||"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'WaveLengthMethodCombo
        '
        Me.WaveLengthMethodCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.WaveLengthMethodCombo.FormattingEnabled = True
        Me.WaveLengthMethodCombo.Items.AddRange(New Object() {"z", "Negativo", "Positivo", "Valore assoluto", "Costante"})
        Me.WaveLengthMethodCombo.Location = New System.Drawing.Point(2149, 2076)
        Me.WaveLengthMethodCombo.Name = "WaveLengthMethodCombo"
        Me.WaveLengthMethodCombo.Size = New System.Drawing.Size(300, 67)
        Me.WaveLengthMethodCombo.TabIndex = 305
        '
        'Panel02
        '
        Me.Panel02.Controls.Add(Me.Label26)
        Me.Panel02.Controls.Add(Me.Label27)
        Me.Panel02.Controls.Add(Me.TextBox12)
        Me.Panel02.Location = New System.Drawing.Point(2150, 2148)
        Me.Panel02.Name = "Panel02"
        Me.Panel02.Size = New System.Drawing.Size(803, 69)
        Me.Panel02.TabIndex = 362
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(314, 5)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(257, 24)
        Me.Label26.TabIndex = 301
        Me.Label26.Text = "calcolo automatico"
        '
        'Label27
        '
        Me.Label27.Font = New System.Drawing.Font("Times New Roman", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.Location = New System.Drawing.Point(6, 1)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(45, 42)
        Me.Label27.TabIndex = 304
        Me.Label27.Text = "Z_up (m)"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBox12
        '
        Me.TextBox12.Location = New System.Drawing.Point(1099, 1)
        Me.TextBox12.Name = "TextBox12"
        Me.TextBox12.Size = New System.Drawing.Size(843, 42)
        Me.TextBox12.TabIndex = 306
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(12, 74)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(310, 68)
        Me.Label28.TabIndex = 786
        Me.Label28.Text = "Direzione onda"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SideCombo
        '
        Me.SideCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SideCombo.FormattingEnabled = True
        Me.SideCombo.Items.AddRange(New Object() {"HS+DEPTH", "DEPTH", "HS", "WATERLEVEL+HS"})
        Me.SideCombo.Location = New System.Drawing.Point(371, 75)
        Me.SideCombo.Name = "SideCombo"
        Me.SideCombo.Size = New System.Drawing.Size(386, 67)
        Me.SideCombo.TabIndex = 448
        '
        'OppositeSidePanel
        '
        Me.OppositeSidePanel.Controls.Add(Me.ComboBox01)
        Me.OppositeSidePanel.Location = New System.Drawing.Point(14, 263)
        Me.OppositeSidePanel.Name = "OppositeSidePanel"
        Me.OppositeSidePanel.Size = New System.Drawing.Size(863, 74)
        Me.OppositeSidePanel.TabIndex = 1089
        '
        'ComboBox01
        '
        Me.ComboBox01.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox01.FormattingEnabled = True
        Me.ComboBox01.Items.AddRange(New Object() {"Constant", "Cos(O)"})
        Me.ComboBox01.Location = New System.Drawing.Point(1096, 4)
        Me.ComboBox01.Name = "ComboBox01"
        Me.ComboBox01.Size = New System.Drawing.Size(315, 67)
        Me.ComboBox01.TabIndex = 830
        '
        'Panel04
        '
        Me.Panel04.Controls.Add(Me.Label29)
        Me.Panel04.Controls.Add(Me.Label30)
        Me.Panel04.Controls.Add(Me.ComboBox02)
        Me.Panel04.Controls.Add(Me.ComboBox03)
        Me.Panel04.Location = New System.Drawing.Point(2108, 74)
        Me.Panel04.Name = "Panel04"
        Me.Panel04.Size = New System.Drawing.Size(2090, 306)
        Me.Panel04.TabIndex = 1088
        '
        'Label29
        '
        Me.Label29.Location = New System.Drawing.Point(6, 71)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(310, 68)
        Me.Label29.TabIndex = 1088
        Me.Label29.Text = "Estremo->Estremo"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label29.Visible = False
        '
        'Label30
        '
        Me.Label30.Location = New System.Drawing.Point(6, 2)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(310, 68)
        Me.Label30.TabIndex = 1089
        Me.Label30.Text = "Monodirezionale"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ComboBox02
        '
        Me.ComboBox02.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox02.FormattingEnabled = True
        Me.ComboBox02.Items.AddRange(New Object() {"Constant", "Cos(O)"})
        Me.ComboBox02.Location = New System.Drawing.Point(360, 73)
        Me.ComboBox02.Name = "ComboBox02"
        Me.ComboBox02.Size = New System.Drawing.Size(315, 67)
        Me.ComboBox02.TabIndex = 362
        '
        'ComboBox03
        '
        Me.ComboBox03.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox03.FormattingEnabled = True
        Me.ComboBox03.Items.AddRange(New Object() {"Constant", "Cos(O)"})
        Me.ComboBox03.Location = New System.Drawing.Point(360, 3)
        Me.ComboBox03.Name = "ComboBox03"
        Me.ComboBox03.Size = New System.Drawing.Size(315, 67)
        Me.ComboBox03.TabIndex = 830
        '
        'DesignMethodGroup
        '
        Me.DesignMethodGroup.Controls.Add(Me.BrokenTopLabel)
        Me.DesignMethodGroup.Controls.Add(Me.RubbleMoundComboBox)
        Me.DesignMethodGroup.Controls.Add(Me.TextBox13)
        Me.DesignMethodGroup.Controls.Add(Me.Label31)
        Me.DesignMethodGroup.Controls.Add(Me.Label32)
        Me.DesignMethodGroup.Controls.Add(Me.TextBox14)
        Me.DesignMethodGroup.Controls.Add(Me.Label33)
        Me.DesignMethodGroup.Controls.Add(Me.Label34)
        Me.DesignMethodGroup.Controls.Add(Me.TextBox15)
        Me.DesignMethodGroup.Controls.Add(Me.Label35)
        Me.DesignMethodGroup.Controls.Add(Me.Label36)
        Me.DesignMethodGroup.Location = New System.Drawing.Point(818, 287)
        Me.DesignMethodGroup.Name = "DesignMethodGroup"
        Me.DesignMethodGroup.Size = New System.Drawing.Size(1553, 35)
        Me.DesignMethodGroup.TabIndex = 1087
        Me.DesignMethodGroup.TabStop = False
        Me.DesignMethodGroup.Text = "Energia"
        Me.DesignMethodGroup.Visible = False
        '
        'BrokenTopLabel
        '
        Me.BrokenTopLabel.Location = New System.Drawing.Point(9, 332)
        Me.BrokenTopLabel.Name = "BrokenTopLabel"
        Me.BrokenTopLabel.Size = New System.Drawing.Size(1546, 42)
        Me.BrokenTopLabel.TabIndex = 331
        Me.BrokenTopLabel.Text = "Tipo andamento lungo tratto cresta e tratto cavo"
        Me.BrokenTopLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'RubbleMoundComboBox
        '
        Me.RubbleMoundComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RubbleMoundComboBox.FormattingEnabled = True
        Me.RubbleMoundComboBox.Items.AddRange(New Object() {"Cos^2", "Uniforme"})
        Me.RubbleMoundComboBox.Location = New System.Drawing.Point(9, 830)
        Me.RubbleMoundComboBox.Name = "RubbleMoundComboBox"
        Me.RubbleMoundComboBox.Size = New System.Drawing.Size(1546, 67)
        Me.RubbleMoundComboBox.TabIndex = 291
        '
        'TextBox13
        '
        Me.TextBox13.Location = New System.Drawing.Point(379, 260)
        Me.TextBox13.Name = "TextBox13"
        Me.TextBox13.Size = New System.Drawing.Size(342, 42)
        Me.TextBox13.TabIndex = 290
        '
        'Label31
        '
        Me.Label31.Font = New System.Drawing.Font("Bookman Old Style", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.Location = New System.Drawing.Point(3, 260)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(296, 42)
        Me.Label31.TabIndex = 342
        Me.Label31.Text = "Z 2"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label32
        '
        Me.Label32.Location = New System.Drawing.Point(43, 174)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(39, 42)
        Me.Label32.TabIndex = 288
        Me.Label32.Text = "Off"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBox14
        '
        Me.TextBox14.Location = New System.Drawing.Point(1524, 66)
        Me.TextBox14.Name = "TextBox14"
        Me.TextBox14.Size = New System.Drawing.Size(363, 42)
        Me.TextBox14.TabIndex = 298
        '
        'Label33
        '
        Me.Label33.Font = New System.Drawing.Font("Bookman Old Style", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.Location = New System.Drawing.Point(63, 66)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(76, 42)
        Me.Label33.TabIndex = 296
        Me.Label33.Text = "Z 1"
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label34
        '
        Me.Label34.Location = New System.Drawing.Point(63, 68)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(39, 42)
        Me.Label34.TabIndex = 294
        Me.Label34.Text = "On"
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBox15
        '
        Me.TextBox15.Location = New System.Drawing.Point(379, 66)
        Me.TextBox15.Name = "TextBox15"
        Me.TextBox15.Size = New System.Drawing.Size(342, 42)
        Me.TextBox15.TabIndex = 301
        '
        'Label35
        '
        Me.Label35.Font = New System.Drawing.Font("Bookman Old Style", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label35.Location = New System.Drawing.Point(3, 66)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(296, 42)
        Me.Label35.TabIndex = 293
        Me.Label35.Text = "Z 1"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label36
        '
        Me.Label36.Location = New System.Drawing.Point(43, 68)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(39, 42)
        Me.Label36.TabIndex = 390
        Me.Label36.Text = "Off"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel05
        '
        Me.Panel05.Controls.Add(Me.CancelButton)
        Me.Panel05.Controls.Add(Me.OkButton)
        Me.Panel05.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel05.Location = New System.Drawing.Point(0, 2636)
        Me.Panel05.Name = "Panel05"
        Me.Panel05.Size = New System.Drawing.Size(3831, 75)
        Me.Panel05.TabIndex = 843
        Me.Panel05.Text = "Panel2"
        '
        'CancelButton
        '
        Me.CancelButton.Id = "Button.Ok"
        Me.CancelButton.Location = New System.Drawing.Point(2096, 2)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(379, 69)
        Me.CancelButton.TabIndex = 259
        Me.CancelButton.Text = "OK"
        '
        'OkButton
        '
        Me.OkButton.Id = "Button.Cancel"
        Me.OkButton.Location = New System.Drawing.Point(2618, 2)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(379, 69)
        Me.OkButton.TabIndex = 258
        Me.OkButton.Text = "Cancel"
        '
        'GroupBox02
        '
        Me.GroupBox02.Controls.Add(Me.StageComboBox)
        Me.GroupBox02.Controls.Add(Me.ComboBox04)
        Me.GroupBox02.Controls.Add(Me.FromStageToStagePanel)
        Me.GroupBox02.Controls.Add(Me.ApplyFromStageToStageRadio)
        Me.GroupBox02.Controls.Add(Me.ApplyToStageRadio)
        Me.GroupBox02.Controls.Add(Me.ApplyToAllRadio)
        Me.GroupBox02.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox02.Location = New System.Drawing.Point(0, 3235)
        Me.GroupBox02.Name = "GroupBox02"
        Me.GroupBox02.Size = New System.Drawing.Size(3831, 1102)
        Me.GroupBox02.TabIndex = 374
        Me.GroupBox02.TabStop = False
        Me.GroupBox02.Text = "Relazione dispersiva"
        '
        'StageComboBox
        '
        Me.StageComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.StageComboBox.Enabled = False
        Me.StageComboBox.FormattingEnabled = True
        Me.StageComboBox.Location = New System.Drawing.Point(1078, 66)
        Me.StageComboBox.Name = "StageComboBox"
        Me.StageComboBox.Size = New System.Drawing.Size(889, 67)
        Me.StageComboBox.TabIndex = 5
        '
        'ComboBox04
        '
        Me.ComboBox04.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox04.Enabled = False
        Me.ComboBox04.FormattingEnabled = True
        Me.ComboBox04.Location = New System.Drawing.Point(307, 257)
        Me.ComboBox04.Name = "ComboBox04"
        Me.ComboBox04.Size = New System.Drawing.Size(872, 67)
        Me.ComboBox04.TabIndex = 4
        '
        'FromStageToStagePanel
        '
        Me.FromStageToStagePanel.Controls.Add(Me.Label37)
        Me.FromStageToStagePanel.Controls.Add(Me.Label38)
        Me.FromStageToStagePanel.Controls.Add(Me.ComboBox05)
        Me.FromStageToStagePanel.Controls.Add(Me.ComboBox06)
        Me.FromStageToStagePanel.Enabled = False
        Me.FromStageToStagePanel.Location = New System.Drawing.Point(287, 292)
        Me.FromStageToStagePanel.Name = "FromStageToStagePanel"
        Me.FromStageToStagePanel.Size = New System.Drawing.Size(788, 293)
        Me.FromStageToStagePanel.TabIndex = 3
        '
        'Label37
        '
        Me.Label37.Location = New System.Drawing.Point(3, 76)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(344, 66)
        Me.Label37.TabIndex = 8
        Me.Label37.Text = "VH1"
        Me.Label37.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label38
        '
        Me.Label38.Location = New System.Drawing.Point(3, 3)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(344, 66)
        Me.Label38.TabIndex = 7
        Me.Label38.Text = "VH2"
        Me.Label38.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ComboBox05
        '
        Me.ComboBox05.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox05.FormattingEnabled = True
        Me.ComboBox05.Location = New System.Drawing.Point(830, 76)
        Me.ComboBox05.Name = "ComboBox05"
        Me.ComboBox05.Size = New System.Drawing.Size(1529, 67)
        Me.ComboBox05.TabIndex = 6
        '
        'ComboBox06
        '
        Me.ComboBox06.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox06.FormattingEnabled = True
        Me.ComboBox06.Location = New System.Drawing.Point(830, 3)
        Me.ComboBox06.Name = "ComboBox06"
        Me.ComboBox06.Size = New System.Drawing.Size(1530, 67)
        Me.ComboBox06.TabIndex = 5
        '
        'ApplyFromStageToStageRadio
        '
        Me.ApplyFromStageToStageRadio.Location = New System.Drawing.Point(6, 321)
        Me.ApplyFromStageToStageRadio.Name = "ApplyFromStageToStageRadio"
        Me.ApplyFromStageToStageRadio.Size = New System.Drawing.Size(380, 42)
        Me.ApplyFromStageToStageRadio.TabIndex = 2
        Me.ApplyFromStageToStageRadio.Text = "Run-up"
        Me.ApplyFromStageToStageRadio.UseVisualStyleBackColor = True
        '
        'ApplyToStageRadio
        '
        Me.ApplyToStageRadio.Location = New System.Drawing.Point(6, 82)
        Me.ApplyToStageRadio.Name = "ApplyToStageRadio"
        Me.ApplyToStageRadio.Size = New System.Drawing.Size(380, 67)
        Me.ApplyToStageRadio.TabIndex = 1
        Me.ApplyToStageRadio.Text = "Wave breaking"
        Me.ApplyToStageRadio.UseVisualStyleBackColor = True
        '
        'ApplyToAllRadio
        '
        Me.ApplyToAllRadio.AutoSize = True
        Me.ApplyToAllRadio.Checked = True
        Me.ApplyToAllRadio.Location = New System.Drawing.Point(6, 66)
        Me.ApplyToAllRadio.Name = "ApplyToAllRadio"
        Me.ApplyToAllRadio.Size = New System.Drawing.Size(35, 28)
        Me.ApplyToAllRadio.TabIndex = 0
        Me.ApplyToAllRadio.TabStop = True
        Me.ApplyToAllRadio.Text = "Cat1"
        Me.ApplyToAllRadio.UseVisualStyleBackColor = True
        '
        'StagePanel
        '
        Me.StagePanel.Controls.Add(Me.LowWaveAdjustPanel)
        Me.StagePanel.Controls.Add(Me.Label01)
        Me.StagePanel.Controls.Add(Me.DesignMethodCombo)
        Me.StagePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.StagePanel.Location = New System.Drawing.Point(0, 0)
        Me.StagePanel.Name = "StagePanel"
        Me.StagePanel.Size = New System.Drawing.Size(3831, 77)
        Me.StagePanel.TabIndex = 461
        '
        'LowWaveAdjustPanel
        '
        Me.LowWaveAdjustPanel.Controls.Add(Me.LowWaveAdjustLabel)
        Me.LowWaveAdjustPanel.Controls.Add(Me.SeawardDesignMethodComboBox)
        Me.LowWaveAdjustPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.LowWaveAdjustPanel.Location = New System.Drawing.Point(3297, 0)
        Me.LowWaveAdjustPanel.Name = "LowWaveAdjustPanel"
        Me.LowWaveAdjustPanel.Size = New System.Drawing.Size(3144, 77)
        Me.LowWaveAdjustPanel.TabIndex = 2
        Me.LowWaveAdjustPanel.Visible = False
        '
        'LowWaveAdjustLabel
        '
        Me.LowWaveAdjustLabel.Font = New System.Drawing.Font("Times New Roman", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LowWaveAdjustLabel.Location = New System.Drawing.Point(8, 4)
        Me.LowWaveAdjustLabel.Name = "LowWaveAdjustLabel"
        Me.LowWaveAdjustLabel.Size = New System.Drawing.Size(45, 42)
        Me.LowWaveAdjustLabel.TabIndex = 301
        Me.LowWaveAdjustLabel.Text = "Ship"
        Me.LowWaveAdjustLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SeawardDesignMethodComboBox
        '
        Me.SeawardDesignMethodComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SeawardDesignMethodComboBox.FormattingEnabled = True
        Me.SeawardDesignMethodComboBox.Items.AddRange(New Object() {"NO", "YES"})
        Me.SeawardDesignMethodComboBox.Location = New System.Drawing.Point(360, 3)
        Me.SeawardDesignMethodComboBox.Name = "SeawardDesignMethodComboBox"
        Me.SeawardDesignMethodComboBox.Size = New System.Drawing.Size(469, 67)
        Me.SeawardDesignMethodComboBox.TabIndex = 1
        '
        'OptionsPanel
        '
        Me.OptionsPanel.Controls.Add(Me.FootingUpliftCheckBox)
        Me.OptionsPanel.Controls.Add(Me.AwPanel)
        Me.OptionsPanel.Controls.Add(Me.OvertoppingPanel)
        Me.OptionsPanel.Controls.Add(Me.UnitsLabel3)
        Me.OptionsPanel.Controls.Add(Me.EuroTopEquationComboBox)
        Me.OptionsPanel.Controls.Add(Me.CemEstimateButton)
        Me.OptionsPanel.Controls.Add(Me.HmoLabel)
        Me.OptionsPanel.Controls.Add(Me.CrTextBox)
        Me.OptionsPanel.Controls.Add(Me.UnitsLabel2)
        Me.OptionsPanel.Controls.Add(Me.HeadingLabel2)
        Me.OptionsPanel.Controls.Add(Me.HmoTextBox)
        Me.OptionsPanel.Controls.Add(Me.LowWaveBaseLandwardCheckBox)
        Me.OptionsPanel.Controls.Add(Me.LowWaveBaseAssumeUpliftCheckBox)
        Me.OptionsPanel.Controls.Add(Me.CemPanel)
        Me.OptionsPanel.Controls.Add(Me.UseLowWaveAdjustmentCheckBox)
        Me.OptionsPanel.Controls.Add(Me.SelectCemButton)
        Me.OptionsPanel.Controls.Add(Me.HsiLabel)
        Me.OptionsPanel.Controls.Add(Me.BrokenTopComboBox)
        Me.OptionsPanel.Controls.Add(Me.DesignDetailPanel)
        Me.OptionsPanel.Controls.Add(Me.DesignMethodGroup)
        Me.OptionsPanel.Controls.Add(Me.Panel04)
        Me.OptionsPanel.Controls.Add(Me.OppositeSidePanel)
        Me.OptionsPanel.Controls.Add(Me.Label28)
        Me.OptionsPanel.Controls.Add(Me.SideCombo)
        Me.OptionsPanel.Controls.Add(Me.Panel02)
        Me.OptionsPanel.Controls.Add(Me.Label25)
        Me.OptionsPanel.Controls.Add(Me.WaveLengthMethodCombo)
        Me.OptionsPanel.Controls.Add(Me.Label23)
        Me.OptionsPanel.Controls.Add(Me.Label24)
        Me.OptionsPanel.Controls.Add(Me.TextBox11)
        Me.OptionsPanel.Controls.Add(Me.Label21)
        Me.OptionsPanel.Controls.Add(Me.Label22)
        Me.OptionsPanel.Controls.Add(Me.TextBox10)
        Me.OptionsPanel.Controls.Add(Me.Label19)
        Me.OptionsPanel.Controls.Add(Me.Label20)
        Me.OptionsPanel.Controls.Add(Me.TextBox09)
        Me.OptionsPanel.Controls.Add(Me.Label17)
        Me.OptionsPanel.Controls.Add(Me.Label18)
        Me.OptionsPanel.Controls.Add(Me.TextBox08)
        Me.OptionsPanel.Controls.Add(Me.Label15)
        Me.OptionsPanel.Controls.Add(Me.Label16)
        Me.OptionsPanel.Controls.Add(Me.TextBox07)
        Me.OptionsPanel.Controls.Add(Me.Label13)
        Me.OptionsPanel.Controls.Add(Me.Label14)
        Me.OptionsPanel.Controls.Add(Me.TextBox06)
        Me.OptionsPanel.Controls.Add(Me.Label11)
        Me.OptionsPanel.Controls.Add(Me.Label12)
        Me.OptionsPanel.Controls.Add(Me.TextBox05)
        Me.OptionsPanel.Controls.Add(Me.Label09)
        Me.OptionsPanel.Controls.Add(Me.Label10)
        Me.OptionsPanel.Controls.Add(Me.TextBox04)
        Me.OptionsPanel.Controls.Add(Me.Label07)
        Me.OptionsPanel.Controls.Add(Me.Label08)
        Me.OptionsPanel.Controls.Add(Me.TextBox03)
        Me.OptionsPanel.Controls.Add(Me.Label05)
        Me.OptionsPanel.Controls.Add(Me.Label06)
        Me.OptionsPanel.Controls.Add(Me.TextBox02)
        Me.OptionsPanel.Controls.Add(Me.HdesignPanel)
        Me.OptionsPanel.Controls.Add(Me.Label02)
        Me.OptionsPanel.Controls.Add(Me.HdesignCombo)
        Me.OptionsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OptionsPanel.Enabled = False
        Me.OptionsPanel.Location = New System.Drawing.Point(0, 77)
        Me.OptionsPanel.Name = "OptionsPanel"
        Me.OptionsPanel.Size = New System.Drawing.Size(3831, 3226)
        Me.OptionsPanel.TabIndex = 33
        '
        'AwPanel
        '
        Me.AwPanel.Controls.Add(Me.AsceBreakingWaveCheckBox)
        Me.AwPanel.Controls.Add(Me.RiskCategoryPanel)
        Me.AwPanel.Controls.Add(Me.CpLabel)
        Me.AwPanel.Controls.Add(Me.AsceRiskCategoryComboBox)
        Me.AwPanel.Location = New System.Drawing.Point(66, 364)
        Me.AwPanel.Name = "AwPanel"
        Me.AwPanel.Size = New System.Drawing.Size(3832, 172)
        Me.AwPanel.TabIndex = 38
        Me.AwPanel.Visible = False
        '
        'AsceBreakingWaveCheckBox
        '
        Me.AsceBreakingWaveCheckBox.AutoSize = True
        Me.AsceBreakingWaveCheckBox.Location = New System.Drawing.Point(1096, 70)
        Me.AsceBreakingWaveCheckBox.Name = "AsceBreakingWaveCheckBox"
        Me.AsceBreakingWaveCheckBox.Size = New System.Drawing.Size(1519, 28)
        Me.AsceBreakingWaveCheckBox.TabIndex = 287
        Me.AsceBreakingWaveCheckBox.Text = "Velocità costante - smooth"
        Me.AsceBreakingWaveCheckBox.UseVisualStyleBackColor = True
        '
        'RiskCategoryPanel
        '
        Me.RiskCategoryPanel.Controls.Add(Me.RiskLabel)
        Me.RiskCategoryPanel.Controls.Add(Me.CpTextBox)
        Me.RiskCategoryPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.RiskCategoryPanel.Location = New System.Drawing.Point(2148, 0)
        Me.RiskCategoryPanel.Name = "RiskCategoryPanel"
        Me.RiskCategoryPanel.Size = New System.Drawing.Size(1584, 172)
        Me.RiskCategoryPanel.TabIndex = 1088
        Me.RiskCategoryPanel.Visible = False
        '
        'RiskLabel
        '
        Me.RiskLabel.Font = New System.Drawing.Font("Times New Roman", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RiskLabel.Location = New System.Drawing.Point(11, 2)
        Me.RiskLabel.Name = "RiskLabel"
        Me.RiskLabel.Size = New System.Drawing.Size(811, 42)
        Me.RiskLabel.TabIndex = 304
        Me.RiskLabel.Text = "Progressive wave"
        Me.RiskLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CpTextBox
        '
        Me.CpTextBox.Location = New System.Drawing.Point(1533, 2)
        Me.CpTextBox.Name = "CpTextBox"
        Me.CpTextBox.Size = New System.Drawing.Size(363, 42)
        Me.CpTextBox.TabIndex = 306
        '
        'CpLabel
        '
        Me.CpLabel.Location = New System.Drawing.Point(79, 4)
        Me.CpLabel.Name = "CpLabel"
        Me.CpLabel.Size = New System.Drawing.Size(310, 68)
        Me.CpLabel.TabIndex = 1089
        Me.CpLabel.Text = "File tipo"
        Me.CpLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'AsceRiskCategoryComboBox
        '
        Me.AsceRiskCategoryComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AsceRiskCategoryComboBox.FormattingEnabled = True
        Me.AsceRiskCategoryComboBox.Items.AddRange(New Object() {"Potenziale Velocità (est.)", "Bmd", "Inversione  Hilbert", "Fourier", "Eta Wavemaker"})
        Me.AsceRiskCategoryComboBox.Location = New System.Drawing.Point(1096, 2)
        Me.AsceRiskCategoryComboBox.Name = "AsceRiskCategoryComboBox"
        Me.AsceRiskCategoryComboBox.Size = New System.Drawing.Size(315, 67)
        Me.AsceRiskCategoryComboBox.TabIndex = 830
        '
        'OvertoppingPanel
        '
        Me.OvertoppingPanel.Controls.Add(Me.HeadingLabel3)
        Me.OvertoppingPanel.Controls.Add(Me.AwComboBox)
        Me.OvertoppingPanel.Location = New System.Drawing.Point(4, 3145)
        Me.OvertoppingPanel.Name = "OvertoppingPanel"
        Me.OvertoppingPanel.Size = New System.Drawing.Size(2150, 73)
        Me.OvertoppingPanel.TabIndex = 375
        Me.OvertoppingPanel.Visible = False
        '
        'HeadingLabel3
        '
        Me.HeadingLabel3.Location = New System.Drawing.Point(75, 0)
        Me.HeadingLabel3.Name = "HeadingLabel3"
        Me.HeadingLabel3.Size = New System.Drawing.Size(38, 67)
        Me.HeadingLabel3.TabIndex = 371
        Me.HeadingLabel3.Text = "a"
        Me.HeadingLabel3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'AwComboBox
        '
        Me.AwComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AwComboBox.FormattingEnabled = True
        Me.AwComboBox.Items.AddRange(New Object() {"NO", "YES", ""})
        Me.AwComboBox.Location = New System.Drawing.Point(302, 0)
        Me.AwComboBox.Name = "AwComboBox"
        Me.AwComboBox.Size = New System.Drawing.Size(386, 67)
        Me.AwComboBox.TabIndex = 313
        '
        'UnitsLabel3
        '
        Me.UnitsLabel3.Font = New System.Drawing.Font("Times New Roman", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UnitsLabel3.Location = New System.Drawing.Point(8, 2250)
        Me.UnitsLabel3.Name = "UnitsLabel3"
        Me.UnitsLabel3.Size = New System.Drawing.Size(333, 42)
        Me.UnitsLabel3.TabIndex = 309
        Me.UnitsLabel3.Text = "Nesting Codice"
        Me.UnitsLabel3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'EuroTopEquationComboBox
        '
        Me.EuroTopEquationComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.EuroTopEquationComboBox.FormattingEnabled = True
        Me.EuroTopEquationComboBox.Items.AddRange(New Object() {"Cos^2", "Uniforme"})
        Me.EuroTopEquationComboBox.Location = New System.Drawing.Point(350, 2250)
        Me.EuroTopEquationComboBox.Name = "EuroTopEquationComboBox"
        Me.EuroTopEquationComboBox.Size = New System.Drawing.Size(1376, 67)
        Me.EuroTopEquationComboBox.TabIndex = 415
        '
        'CemEstimateButton
        '
        Me.CemEstimateButton.Id = "Button.Ok"
        Me.CemEstimateButton.Location = New System.Drawing.Point(3833, 459)
        Me.CemEstimateButton.Name = "CemEstimateButton"
        Me.CemEstimateButton.Size = New System.Drawing.Size(42, 42)
        Me.CemEstimateButton.TabIndex = 360
        Me.CemEstimateButton.Text = "OK"
        '
        'HmoLabel
        '
        Me.HmoLabel.Font = New System.Drawing.Font("Times New Roman", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HmoLabel.Location = New System.Drawing.Point(3140, 1587)
        Me.HmoLabel.Name = "HmoLabel"
        Me.HmoLabel.Size = New System.Drawing.Size(874, 42)
        Me.HmoLabel.TabIndex = 36
        Me.HmoLabel.Text = "file d'onda plot Y range"
        Me.HmoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CrTextBox
        '
        Me.CrTextBox.Location = New System.Drawing.Point(2154, 1587)
        Me.CrTextBox.Name = "CrTextBox"
        Me.CrTextBox.Size = New System.Drawing.Size(306, 42)
        Me.CrTextBox.TabIndex = 34
        '
        'UnitsLabel2
        '
        Me.UnitsLabel2.AutoSize = True
        Me.UnitsLabel2.Location = New System.Drawing.Point(2075, 1555)
        Me.UnitsLabel2.Name = "UnitsLabel2"
        Me.UnitsLabel2.Size = New System.Drawing.Size(71, 24)
        Me.UnitsLabel2.TabIndex = 1099
        Me.UnitsLabel2.Text = "Output"
        '
        'HeadingLabel2
        '
        Me.HeadingLabel2.Font = New System.Drawing.Font("Times New Roman", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HeadingLabel2.Location = New System.Drawing.Point(9, 803)
        Me.HeadingLabel2.Name = "HeadingLabel2"
        Me.HeadingLabel2.Size = New System.Drawing.Size(889, 42)
        Me.HeadingLabel2.TabIndex = 35
        Me.HeadingLabel2.Text = "Waves properties plot X range"
        Me.HeadingLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'HmoTextBox
        '
        Me.HmoTextBox.Location = New System.Drawing.Point(455, 803)
        Me.HmoTextBox.Name = "HmoTextBox"
        Me.HmoTextBox.Size = New System.Drawing.Size(843, 42)
        Me.HmoTextBox.TabIndex = 289
        '
        'LowWaveBaseLandwardCheckBox
        '
        Me.LowWaveBaseLandwardCheckBox.Location = New System.Drawing.Point(818, 884)
        Me.LowWaveBaseLandwardCheckBox.Name = "LowWaveBaseLandwardCheckBox"
        Me.LowWaveBaseLandwardCheckBox.Size = New System.Drawing.Size(1553, 69)
        Me.LowWaveBaseLandwardCheckBox.TabIndex = 908
        Me.LowWaveBaseLandwardCheckBox.Text = "Waves plot"
        Me.LowWaveBaseLandwardCheckBox.UseVisualStyleBackColor = True
        '
        'LowWaveBaseAssumeUpliftCheckBox
        '
        Me.LowWaveBaseAssumeUpliftCheckBox.Location = New System.Drawing.Point(818, 1084)
        Me.LowWaveBaseAssumeUpliftCheckBox.Name = "LowWaveBaseAssumeUpliftCheckBox"
        Me.LowWaveBaseAssumeUpliftCheckBox.Size = New System.Drawing.Size(1553, 69)
        Me.LowWaveBaseAssumeUpliftCheckBox.TabIndex = 897
        Me.LowWaveBaseAssumeUpliftCheckBox.Text = "Waves energy balance"
        Me.LowWaveBaseAssumeUpliftCheckBox.UseVisualStyleBackColor = True
        '
        'CemPanel
        '
        Me.CemPanel.Controls.Add(Me.CemLabel)
        Me.CemPanel.Controls.Add(Me.LowWaveAdjustTextBox)
        Me.CemPanel.Location = New System.Drawing.Point(818, 1594)
        Me.CemPanel.Name = "CemPanel"
        Me.CemPanel.Size = New System.Drawing.Size(1538, 70)
        Me.CemPanel.TabIndex = 892
        Me.CemPanel.Visible = False
        '
        'CemLabel
        '
        Me.CemLabel.Location = New System.Drawing.Point(3, 1)
        Me.CemLabel.Name = "CemLabel"
        Me.CemLabel.Size = New System.Drawing.Size(874, 42)
        Me.CemLabel.TabIndex = 1082
        Me.CemLabel.Text = "Hydrostatic dissipation factor"
        Me.CemLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LowWaveAdjustTextBox
        '
        Me.LowWaveAdjustTextBox.Location = New System.Drawing.Point(908, 0)
        Me.LowWaveAdjustTextBox.Name = "LowWaveAdjustTextBox"
        Me.LowWaveAdjustTextBox.Size = New System.Drawing.Size(1089, 42)
        Me.LowWaveAdjustTextBox.TabIndex = 403
        '
        'UseLowWaveAdjustmentCheckBox
        '
        Me.UseLowWaveAdjustmentCheckBox.Location = New System.Drawing.Point(818, 422)
        Me.UseLowWaveAdjustmentCheckBox.Name = "UseLowWaveAdjustmentCheckBox"
        Me.UseLowWaveAdjustmentCheckBox.Size = New System.Drawing.Size(1553, 69)
        Me.UseLowWaveAdjustmentCheckBox.TabIndex = 871
        Me.UseLowWaveAdjustmentCheckBox.Text = "Forces calculation"
        Me.UseLowWaveAdjustmentCheckBox.UseVisualStyleBackColor = True
        '
        'SelectCemButton
        '
        Me.SelectCemButton.Id = "Button.Ok"
        Me.SelectCemButton.Location = New System.Drawing.Point(27, 428)
        Me.SelectCemButton.Name = "SelectCemButton"
        Me.SelectCemButton.Size = New System.Drawing.Size(2086, 69)
        Me.SelectCemButton.TabIndex = 310
        Me.SelectCemButton.Text = "Import Wave Files"
        '
        'HsiLabel
        '
        Me.HsiLabel.Location = New System.Drawing.Point(2615, 810)
        Me.HsiLabel.Name = "HsiLabel"
        Me.HsiLabel.Size = New System.Drawing.Size(1538, 68)
        Me.HsiLabel.TabIndex = 874
        Me.HsiLabel.Text = "Butterworth filter order"
        Me.HsiLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BrokenTopComboBox
        '
        Me.BrokenTopComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.BrokenTopComboBox.FormattingEnabled = True
        Me.BrokenTopComboBox.Items.AddRange(New Object() {"Cos^2", "Uniforme"})
        Me.BrokenTopComboBox.Location = New System.Drawing.Point(2321, 2082)
        Me.BrokenTopComboBox.Name = "BrokenTopComboBox"
        Me.BrokenTopComboBox.Size = New System.Drawing.Size(386, 67)
        Me.BrokenTopComboBox.TabIndex = 45
        '
        'DesignDetailPanel
        '
        Me.DesignDetailPanel.Controls.Add(Me.UnitsLabel1)
        Me.DesignDetailPanel.Controls.Add(Me.HeadingLabel1)
        Me.DesignDetailPanel.Controls.Add(Me.HsiTextBox)
        Me.DesignDetailPanel.Enabled = False
        Me.DesignDetailPanel.Location = New System.Drawing.Point(176, 1103)
        Me.DesignDetailPanel.Name = "DesignDetailPanel"
        Me.DesignDetailPanel.Size = New System.Drawing.Size(805, 76)
        Me.DesignDetailPanel.TabIndex = 33
        '
        'UnitsLabel1
        '
        Me.UnitsLabel1.AutoSize = True
        Me.UnitsLabel1.Location = New System.Drawing.Point(840, 8)
        Me.UnitsLabel1.Name = "UnitsLabel1"
        Me.UnitsLabel1.Size = New System.Drawing.Size(71, 24)
        Me.UnitsLabel1.TabIndex = 461
        Me.UnitsLabel1.Text = "Output"
        '
        'HeadingLabel1
        '
        Me.HeadingLabel1.Location = New System.Drawing.Point(11, 4)
        Me.HeadingLabel1.Name = "HeadingLabel1"
        Me.HeadingLabel1.Size = New System.Drawing.Size(889, 42)
        Me.HeadingLabel1.TabIndex = 374
        Me.HeadingLabel1.Text = "Max wind speed (ms^-1)"
        Me.HeadingLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'HsiTextBox
        '
        Me.HsiTextBox.Location = New System.Drawing.Point(416, 4)
        Me.HsiTextBox.Name = "HsiTextBox"
        Me.HsiTextBox.Size = New System.Drawing.Size(843, 42)
        Me.HsiTextBox.TabIndex = 843
        '
        'EstimateMenu
        '
        Me.EstimateMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Cr07To09MenuItem, Me.LowMoundMenuItem, Me.LittleBreakingMenuItem})
        Me.EstimateMenu.Name = "EstimateMenu"
        Me.EstimateMenu.Size = New System.Drawing.Size(2271, 295)
        '
        'Cr07To09MenuItem
        '
        Me.Cr07To09MenuItem.Name = "Cr07To09MenuItem"
        Me.Cr07To09MenuItem.Size = New System.Drawing.Size(2109, 68)
        Me.Cr07To09MenuItem.Tag = "DH1"
        Me.Cr07To09MenuItem.Text = "Importa perticolare"
        '
        'LowMoundMenuItem
        '
        Me.LowMoundMenuItem.Name = "LowMoundMenuItem"
        Me.LowMoundMenuItem.Size = New System.Drawing.Size(2109, 68)
        Me.LowMoundMenuItem.Tag = "IP1"
        Me.LowMoundMenuItem.Text = "Importa particella"
        '
        'LittleBreakingMenuItem
        '
        Me.LittleBreakingMenuItem.Name = "LittleBreakingMenuItem"
        Me.LittleBreakingMenuItem.Size = New System.Drawing.Size(2109, 68)
        Me.LittleBreakingMenuItem.Tag = "DH1"
        Me.LittleBreakingMenuItem.Text = "Rimuovi Particella/e selezionata/e"
        '
        'FootingUpliftCheckBox
        '
        Me.FootingUpliftCheckBox.Location = New System.Drawing.Point(818, 1350)
        Me.FootingUpliftCheckBox.Name = "FootingUpliftCheckBox"
        Me.FootingUpliftCheckBox.Size = New System.Drawing.Size(1553, 69)
        Me.FootingUpliftCheckBox.TabIndex = 287
        Me.FootingUpliftCheckBox.Text = "Add wave series"
        Me.FootingUpliftCheckBox.UseVisualStyleBackColor = True
        '
        'FRM_WaveOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(811, 319, 320)
        Me.ClientSize = New System.Drawing.Size(3831, 402)
        Me.Controls.Add(Me.OptionsPanel)
        Me.Controls.Add(Me.StagePanel)
        Me.Controls.Add(Me.GroupBox02)
        Me.Controls.Add(Me.Panel05)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_WaveOptions"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Wave Options"
        Me.HdesignPanel.ResumeLayout(False)
        Me.HdesignPanel.PerformLayout()
        Me.Panel02.ResumeLayout(False)
        Me.Panel02.PerformLayout()
        Me.OppositeSidePanel.ResumeLayout(False)
        Me.Panel04.ResumeLayout(False)
        Me.DesignMethodGroup.ResumeLayout(False)
        Me.DesignMethodGroup.PerformLayout()
        Me.Panel05.ResumeLayout(False)
        Me.GroupBox02.ResumeLayout(False)
        Me.GroupBox02.PerformLayout()
        Me.FromStageToStagePanel.ResumeLayout(False)
        Me.StagePanel.ResumeLayout(False)
        Me.LowWaveAdjustPanel.ResumeLayout(False)
        Me.OptionsPanel.ResumeLayout(False)
        Me.OptionsPanel.PerformLayout()
        Me.AwPanel.ResumeLayout(False)
        Me.AwPanel.PerformLayout()
        Me.RiskCategoryPanel.ResumeLayout(False)
        Me.RiskCategoryPanel.PerformLayout()
        Me.OvertoppingPanel.ResumeLayout(False)
        Me.CemPanel.ResumeLayout(False)
        Me.CemPanel.PerformLayout()
        Me.DesignDetailPanel.ResumeLayout(False)
        Me.DesignDetailPanel.PerformLayout()
        Me.EstimateMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
