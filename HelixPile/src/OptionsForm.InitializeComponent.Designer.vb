Partial Class OptionsForm

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.groupBox15 = New GroupBox()
        Me.label144 = New Label()
        Me.label145 = New Label()
        Me.textBox210 = New TextBox()
        Me.label146 = New Label()
        Me.label147 = New Label()
        Me.textBox34 = New TextBox()
        Me.label148 = New Label()
        Me.label149 = New Label()
        Me.checkBox11 = New CheckBox()
        Me.panel24 = New Panel()
        Me.label1210 = New Label()
        Me.label1410 = New Label()
        Me.label156 = New Label()
        Me.label157 = New Label()
        Me.comboBox44 = New ComboBox()
        Me.label158 = New Label()
        Me.textBox51 = New TextBox()
        Me.label159 = New Label()
        Me.label160 = New Label()
        Me.label161 = New Label()
        Me.tabControl07 = New TabControl()
        Me.label164 = New Label()
        Me.label165 = New Label()
        Me.panel34 = New Panel()
        Me.textBox54 = New TextBox()
        Me.label166 = New Label()
        Me.label167 = New Label()
        Me.label168 = New Label()
        Me.label169 = New Label()
        Me.groupBox34 = New GroupBox()
        Me.panel35 = New Panel()
        Me.label170 = New Label()
        Me.comboBox45 = New ComboBox()
        Me.label171 = New Label()
        Me.comboBox46 = New ComboBox()
        Me.groupBox35 = New GroupBox()
        Me.panel36 = New Panel()
        Me.label174 = New Label()
        Me.label175 = New Label()
        Me.comboBox113 = New ComboBox()
        Me.label176 = New Label()
        Me.label177 = New Label()
        Me.comboBox122 = New ComboBox()
        Me.HeaderGroup = New System.Windows.Forms.GroupBox()
        Me.FooterGroup = New System.Windows.Forms.GroupBox()
        Me.ListGroup = New System.Windows.Forms.GroupBox()
        Me.ItemList = New System.Windows.Forms.ListBox()
        Me.DetailsGroup = New System.Windows.Forms.GroupBox()
        Me.HeaderPanel = New System.Windows.Forms.Panel()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.TypeCombo = New System.Windows.Forms.ComboBox()
        Me.TypeLabel = New System.Windows.Forms.Label()
        Me.SizeCombo = New System.Windows.Forms.ComboBox()
        Me.SizeLabel = New System.Windows.Forms.Label()
        Me.AddButton = New Elegant.Ui.Button()
        Me.RemoveButton = New Elegant.Ui.Button()
        Me.SaveButton = New Elegant.Ui.Button()
        Me.ApplyButton = New Elegant.Ui.Button()
        Me.LogoBox = New System.Windows.Forms.PictureBox()
        Me.ConnectionGroup = New System.Windows.Forms.GroupBox()
        Me.ConnectionPanel = New System.Windows.Forms.Panel()
        Me.HostLabel = New System.Windows.Forms.Label()
        Me.HostCombo = New System.Windows.Forms.ComboBox()
        Me.MainTabs = New System.Windows.Forms.TabControl()
        Me.GeneralTab = New System.Windows.Forms.TabPage()
        Me.AdvancedTabs = New System.Windows.Forms.TabControl()
        Me.NetworkTab = New System.Windows.Forms.TabPage()
        Me.ProxyGroup = New System.Windows.Forms.GroupBox()
        Me.ProxyPanel = New System.Windows.Forms.Panel()
        Me.ProxyTypeCombo = New System.Windows.Forms.ComboBox()
        Me.ProxyTypeLabel = New System.Windows.Forms.Label()
        Me.ProxyModeCombo = New System.Windows.Forms.ComboBox()
        Me.ProxyModeLabel = New System.Windows.Forms.Label()
        Me.ProxyHostBox = New System.Windows.Forms.TextBox()
        Me.ProxyHostLabel = New System.Windows.Forms.Label()
        Me.ProxyPortLabel = New System.Windows.Forms.Label()
        Me.ProxyUserLabel = New System.Windows.Forms.Label()
        Me.ProxyEnabledCheck = New System.Windows.Forms.CheckBox()
        Me.AuthGroup = New System.Windows.Forms.GroupBox()
        Me.AuthPanel = New System.Windows.Forms.Panel()
        Me.AuthUserLabel = New System.Windows.Forms.Label()
        Me.AuthUserBox = New System.Windows.Forms.TextBox()
        Me.AuthPassLabel = New System.Windows.Forms.Label()
        Me.AuthDomainLabel = New System.Windows.Forms.Label()
        Me.AuthRealmLabel = New System.Windows.Forms.Label()
        Me.KeywordBox = New System.Windows.Forms.TextBox()
        Me.KeywordPanel = New System.Windows.Forms.Panel()
        Me.PathBox = New System.Windows.Forms.TextBox()
        Me.PathLabel = New System.Windows.Forms.Label()
        Me.PathCaptionLabel = New System.Windows.Forms.Label()
        Me.TimeoutBox = New System.Windows.Forms.TextBox()
        Me.TimeoutLabel = New System.Windows.Forms.Label()
        Me.TimeoutUnitLabel = New System.Windows.Forms.Label()
        Me.StorageGroup = New System.Windows.Forms.GroupBox()
        Me.StoragePanel = New System.Windows.Forms.Panel()
        Me.StorageLabel = New System.Windows.Forms.Label()
        Me.StorageCombo = New System.Windows.Forms.ComboBox()
        Me.StorageModeLabel = New System.Windows.Forms.Label()
        Me.StorageModeCombo = New System.Windows.Forms.ComboBox()
        Me.StorageSizeLabel = New System.Windows.Forms.Label()
        Me.LoggingTab = New System.Windows.Forms.TabPage()
        Me.LogGroup = New System.Windows.Forms.GroupBox()
        Me.LogPanel = New System.Windows.Forms.Panel()
        Me.LogFileLabel = New System.Windows.Forms.Label()
        Me.LogFileBox = New System.Windows.Forms.TextBox()
        Me.LogLevelLabel = New System.Windows.Forms.Label()
        Me.LogSizeLabel = New System.Windows.Forms.Label()
        Me.LogSizeBox = New System.Windows.Forms.TextBox()
        Me.LogRotateLabel = New System.Windows.Forms.Label()
        Me.CacheGroup = New System.Windows.Forms.GroupBox()
        Me.CachePanel = New System.Windows.Forms.Panel()
        Me.CacheDirBox = New System.Windows.Forms.TextBox()
        Me.CacheDirLabel = New System.Windows.Forms.Label()
        Me.CacheSizeLabel = New System.Windows.Forms.Label()
        Me.CacheSizeBox = New System.Windows.Forms.TextBox()
        Me.CacheTtlLabel = New System.Windows.Forms.Label()
        Me.CacheUnitLabel = New System.Windows.Forms.Label()
        Me.ThemeGroup = New System.Windows.Forms.GroupBox()
        Me.ThemePanel = New System.Windows.Forms.Panel()
        Me.ThemeLabel = New System.Windows.Forms.Label()
        Me.ThemeCombo = New System.Windows.Forms.ComboBox()
        Me.ThemeNameLabel = New System.Windows.Forms.Label()
        Me.ThemeNameCombo = New System.Windows.Forms.ComboBox()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.GeneralTab2 = New System.Windows.Forms.TabPage()
        Me.NetworkTab2 = New System.Windows.Forms.TabPage()
        Me.DisplayTab = New System.Windows.Forms.TabPage()
        Me.SecurityTab = New System.Windows.Forms.TabPage()
        Me.AdvancedTab = New System.Windows.Forms.TabPage()
        Me.LoggingTab2 = New System.Windows.Forms.TabPage()
        Me.ArchiveTab = New System.Windows.Forms.TabPage()
        Me.MainTabs2 = New System.Windows.Forms.TabControl()
        Me.ReportTab = New System.Windows.Forms.TabPage()
        Me.OutputGroup = New System.Windows.Forms.GroupBox()
        Me.OutputPanel = New System.Windows.Forms.Panel()
        Me.OutputFormatBox = New System.Windows.Forms.ComboBox()
        Me.OutputFormatLabel = New System.Windows.Forms.Label()
        Me.OutputEncodingBox = New System.Windows.Forms.ComboBox()
        Me.OutputEncodingLabel = New System.Windows.Forms.Label()
        Me.OutputPathBox = New System.Windows.Forms.TextBox()
        Me.OutputPathLabel = New System.Windows.Forms.Label()
        Me.OutputSizeLabel = New System.Windows.Forms.Label()
        Me.OutputNoteLabel = New System.Windows.Forms.Label()
        Me.AutoSaveCheck = New System.Windows.Forms.CheckBox()
        Me.NetworkGroup = New System.Windows.Forms.GroupBox()
        Me.NetworkPanel = New System.Windows.Forms.Panel()
        Me.HostLabel2 = New System.Windows.Forms.Label()
        Me.HostBox = New System.Windows.Forms.TextBox()
        Me.PortLabel = New System.Windows.Forms.Label()
        Me.TimeoutLabel2 = New System.Windows.Forms.Label()
        Me.RetryLabel = New System.Windows.Forms.Label()
        Me.RetryBox = New System.Windows.Forms.TextBox()
        Me.ProxyPanel2 = New System.Windows.Forms.Panel()
        Me.ProxyHostBox2 = New System.Windows.Forms.TextBox()
        Me.ProxyHostLabel2 = New System.Windows.Forms.Label()
        Me.ProxyPortLabel2 = New System.Windows.Forms.Label()
        Me.ProxyPortBox = New System.Windows.Forms.TextBox()
        Me.ProxyUserLabel2 = New System.Windows.Forms.Label()
        Me.ProxyPasswordLabel = New System.Windows.Forms.Label()
        Me.ProxyGroup2 = New System.Windows.Forms.GroupBox()
        Me.CacheOptionsPanel = New System.Windows.Forms.Panel()
        Me.CacheModeLabel = New System.Windows.Forms.Label()
        Me.CacheModeBox = New System.Windows.Forms.ComboBox()
        Me.CacheLimitLabel = New System.Windows.Forms.Label()
        Me.CacheLimitBox = New System.Windows.Forms.ComboBox()
        Me.CacheTtlLabel2 = New System.Windows.Forms.Label()
        Me.CacheTab = New System.Windows.Forms.TabPage()
        Me.ColorGroup = New System.Windows.Forms.GroupBox()
        Me.ColorPanel = New System.Windows.Forms.Panel()
        Me.ThemeLabel2 = New System.Windows.Forms.Label()
        Me.ThemeBox = New System.Windows.Forms.ComboBox()
        Me.FontLabel = New System.Windows.Forms.Label()
        Me.FontBox = New System.Windows.Forms.ComboBox()
        Me.FontSizeLabel = New System.Windows.Forms.Label()
        Me.FontSizeBox = New System.Windows.Forms.TextBox()
        Me.LanguageLabel = New System.Windows.Forms.Label()
        Me.DateFormatLabel = New System.Windows.Forms.Label()
        Me.DateFormatBox = New System.Windows.Forms.TextBox()
        Me.TimeFormatLabel = New System.Windows.Forms.Label()
        Me.TimeZoneLabel = New System.Windows.Forms.Label()
        Me.TimeGroup = New System.Windows.Forms.GroupBox()
        Me.LocaleGroup = New System.Windows.Forms.GroupBox()
        Me.LocaleLabel = New System.Windows.Forms.Label()
        Me.RegionLabel = New System.Windows.Forms.Label()
        Me.RegionBox = New System.Windows.Forms.ComboBox()
        Me.LanguageBox = New System.Windows.Forms.ComboBox()
        Me.DetailTabs = New System.Windows.Forms.TabControl()
        Me.InputTab = New System.Windows.Forms.TabPage()
        Me.KeyboardGroup = New System.Windows.Forms.GroupBox()
        Me.KeyboardPanel = New System.Windows.Forms.Panel()
        Me.ShortcutLabel = New System.Windows.Forms.Label()
        Me.ShortcutBox = New System.Windows.Forms.TextBox()
        Me.MacroLabel = New System.Windows.Forms.Label()
        Me.ExportLabel = New System.Windows.Forms.Label()
        Me.ImportLabel = New System.Windows.Forms.Label()
        Me.ImportPathBox = New System.Windows.Forms.TextBox()
        Me.ExportPanel = New System.Windows.Forms.Panel()
        Me.ExportPathBox = New System.Windows.Forms.TextBox()
        Me.ExportPathLabel = New System.Windows.Forms.Label()
        Me.ExportFormatLabel = New System.Windows.Forms.Label()
        Me.ExportFormatBox = New System.Windows.Forms.TextBox()
        Me.BackupLabel = New System.Windows.Forms.Label()
        Me.RestoreLabel = New System.Windows.Forms.Label()
        Me.ValueTextBox1 = New System.Windows.Forms.TextBox()
        Me.CaptionLabel1 = New System.Windows.Forms.Label()
        Me.CaptionLabel2 = New System.Windows.Forms.Label()
        Me.ValueTextBox2 = New System.Windows.Forms.TextBox()
        Me.CaptionLabel3 = New System.Windows.Forms.Label()
        Me.CaptionLabel4 = New System.Windows.Forms.Label()
        Me.Group1 = New System.Windows.Forms.GroupBox()
        Me.Section1 = New System.Windows.Forms.Panel()
        Me.CaptionLabel5 = New System.Windows.Forms.Label()
        Me.Choice1 = New System.Windows.Forms.ComboBox()
        Me.CaptionLabel6 = New System.Windows.Forms.Label()
        Me.Choice2 = New System.Windows.Forms.ComboBox()
        Me.CaptionLabel7 = New System.Windows.Forms.Label()
        Me.DefaultPage = New System.Windows.Forms.TabPage()
        Me.Group2 = New System.Windows.Forms.GroupBox()
        Me.Section2 = New System.Windows.Forms.Panel()
        Me.Choice3 = New System.Windows.Forms.ComboBox()
        Me.ValueTextBox3 = New System.Windows.Forms.TextBox()
        Me.CaptionLabel8 = New System.Windows.Forms.Label()
        Me.CaptionLabel9 = New System.Windows.Forms.Label()
        Me.ValueTextBox4 = New System.Windows.Forms.TextBox()
        Me.CaptionLabel10 = New System.Windows.Forms.Label()
        Me.CaptionLabel11 = New System.Windows.Forms.Label()
        Me.Group3 = New System.Windows.Forms.GroupBox()
        Me.Section3 = New System.Windows.Forms.Panel()
        Me.Toggle1 = New System.Windows.Forms.CheckBox()
        Me.ValueTextBox5 = New System.Windows.Forms.TextBox()
        Me.CaptionLabel12 = New System.Windows.Forms.Label()
        Me.CaptionLabel13 = New System.Windows.Forms.Label()
        Me.CaptionLabel14 = New System.Windows.Forms.Label()
        Me.Choice4 = New System.Windows.Forms.ComboBox()
        Me.CaptionLabel15 = New System.Windows.Forms.Label()
        Me.Choice5 = New System.Windows.Forms.ComboBox()
        Me.CaptionLabel16 = New System.Windows.Forms.Label()
        Me.Toggle2 = New System.Windows.Forms.CheckBox()
        Me.Choice6 = New System.Windows.Forms.ComboBox()
        Me.CaptionLabel17 = New System.Windows.Forms.Label()
        Me.Choice7 = New System.Windows.Forms.ComboBox()
        Me.CaptionLabel18 = New System.Windows.Forms.Label()
        Me.CaptionLabel19 = New System.Windows.Forms.Label()
        Me.ValueTextBox6 = New System.Windows.Forms.TextBox()
        Me.CaptionLabel20 = New System.Windows.Forms.Label()
        Me.CaptionLabel21 = New System.Windows.Forms.Label()
        Me.Page2 = New System.Windows.Forms.TabPage()
        Me.Group4 = New System.Windows.Forms.GroupBox()
        Me.Section4 = New System.Windows.Forms.Panel()
        Me.Choice8 = New System.Windows.Forms.ComboBox()
        Me.CaptionLabel22 = New System.Windows.Forms.Label()
        Me.Choice9 = New System.Windows.Forms.ComboBox()
        Me.CaptionLabel23 = New System.Windows.Forms.Label()
        Me.ValueTextBox7 = New System.Windows.Forms.TextBox()
        Me.CaptionLabel24 = New System.Windows.Forms.Label()
        Me.CaptionLabel25 = New System.Windows.Forms.Label()
        Me.CaptionLabel26 = New System.Windows.Forms.Label()
        Me.Toggle3 = New System.Windows.Forms.CheckBox()
        Me.Toggle4 = New System.Windows.Forms.CheckBox()
        Me.ValueTextBox8 = New System.Windows.Forms.TextBox()
        Me.CaptionLabel27 = New System.Windows.Forms.Label()
        Me.CaptionLabel28 = New System.Windows.Forms.Label()
        Me.ValueTextBox9 = New System.Windows.Forms.TextBox()
        Me.CaptionLabel29 = New System.Windows.Forms.Label()
        Me.Tabs = New System.Windows.Forms.TabControl()
        Me.Page3 = New System.Windows.Forms.TabPage()
        Me.Group5 = New System.Windows.Forms.GroupBox()
        Me.Section5 = New System.Windows.Forms.Panel()
        Me.CaptionLabel30 = New System.Windows.Forms.Label()
        Me.ValueTextBox10 = New System.Windows.Forms.TextBox()
        Me.CaptionLabel31 = New System.Windows.Forms.Label()
        Me.CaptionLabel32 = New System.Windows.Forms.Label()
        Me.CaptionLabel33 = New System.Windows.Forms.Label()
        Me.ValueTextBox11 = New System.Windows.Forms.TextBox()
        Me.Section6 = New System.Windows.Forms.Panel()
        Me.ValueTextBox12 = New System.Windows.Forms.TextBox()
        Me.CaptionLabel34 = New System.Windows.Forms.Label()
        Me.CaptionLabel35 = New System.Windows.Forms.Label()
        Me.ValueTextBox13 = New System.Windows.Forms.TextBox()
        Me.CaptionLabel36 = New System.Windows.Forms.Label()
        Me.CaptionLabel37 = New System.Windows.Forms.Label()
        Me.Group6 = New System.Windows.Forms.GroupBox()
        Me.Section7 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ComboBox3 = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ComboBox4 = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ComboBox5 = New System.Windows.Forms.ComboBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.ComboBox6 = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.ComboBox7 = New System.Windows.Forms.ComboBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.ComboBox8 = New System.Windows.Forms.ComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.ComboBox9 = New System.Windows.Forms.ComboBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.TextBox6 = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.TextBox7 = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.TextBox8 = New System.Windows.Forms.TextBox()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.TextBox9 = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.TextBox10 = New System.Windows.Forms.TextBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.TextBox11 = New System.Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.TextBox12 = New System.Windows.Forms.TextBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.ComboBox10 = New System.Windows.Forms.ComboBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.ComboBox11 = New System.Windows.Forms.ComboBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.OptionPage1 = New System.Windows.Forms.TabPage()
        Me.OptionGroup1 = New System.Windows.Forms.GroupBox()
        Me.OptionPanel1 = New System.Windows.Forms.Panel()
        Me.OptionText1 = New System.Windows.Forms.TextBox()
        Me.OptionLabel1 = New System.Windows.Forms.Label()
        Me.OptionLabel2 = New System.Windows.Forms.Label()
        Me.OptionCombo1 = New System.Windows.Forms.ComboBox()
        Me.OptionLabel3 = New System.Windows.Forms.Label()
        Me.OptionCombo2 = New System.Windows.Forms.ComboBox()
        Me.OptionLabel4 = New System.Windows.Forms.Label()
        Me.OptionLabel5 = New System.Windows.Forms.Label()
        Me.OptionCombo3 = New System.Windows.Forms.ComboBox()
        Me.OptionText2 = New System.Windows.Forms.TextBox()
        Me.OptionLabel6 = New System.Windows.Forms.Label()
        Me.OptionLabel7 = New System.Windows.Forms.Label()
        Me.OptionText3 = New System.Windows.Forms.TextBox()
        Me.OptionLabel8 = New System.Windows.Forms.Label()
        Me.OptionLabel9 = New System.Windows.Forms.Label()
        Me.OptionCheck1 = New System.Windows.Forms.CheckBox()
        Me.OptionGroup2 = New System.Windows.Forms.GroupBox()
        Me.OptionCheck2 = New System.Windows.Forms.CheckBox()
        Me.OptionPanel2 = New System.Windows.Forms.Panel()
        Me.OptionText4 = New System.Windows.Forms.TextBox()
        Me.OptionLabel10 = New System.Windows.Forms.Label()
        Me.OptionLabel11 = New System.Windows.Forms.Label()
        Me.OptionLabel12 = New System.Windows.Forms.Label()
        Me.OptionCombo4 = New System.Windows.Forms.ComboBox()
        Me.OptionLabel13 = New System.Windows.Forms.Label()
        Me.OptionCombo5 = New System.Windows.Forms.ComboBox()
        Me.OptionLabel14 = New System.Windows.Forms.Label()
        Me.OptionPage2 = New System.Windows.Forms.TabPage()
        Me.OptionGroup3 = New System.Windows.Forms.GroupBox()
        Me.OptionPanel3 = New System.Windows.Forms.Panel()
        Me.OptionText5 = New System.Windows.Forms.TextBox()
        Me.OptionLabel15 = New System.Windows.Forms.Label()
        Me.OptionLabel16 = New System.Windows.Forms.Label()
        Me.OptionCombo6 = New System.Windows.Forms.ComboBox()
        Me.OptionLabel17 = New System.Windows.Forms.Label()
        Me.OptionCombo7 = New System.Windows.Forms.ComboBox()
        Me.OptionLabel18 = New System.Windows.Forms.Label()
        Me.OptionText6 = New System.Windows.Forms.TextBox()
        Me.OptionLabel19 = New System.Windows.Forms.Label()
        Me.OptionLabel20 = New System.Windows.Forms.Label()
        Me.OptionLabel21 = New System.Windows.Forms.Label()
        Me.OptionCheck3 = New System.Windows.Forms.CheckBox()
        Me.OptionTabs1 = New System.Windows.Forms.TabControl()
        Me.OptionPage3 = New System.Windows.Forms.TabPage()
        Me.OptionGroup4 = New System.Windows.Forms.GroupBox()
        Me.OptionPanel4 = New System.Windows.Forms.Panel()
        Me.OptionLabel22 = New System.Windows.Forms.Label()
        Me.OptionText7 = New System.Windows.Forms.TextBox()
        Me.OptionLabel23 = New System.Windows.Forms.Label()
        Me.OptionLabel24 = New System.Windows.Forms.Label()
        Me.OptionLabel25 = New System.Windows.Forms.Label()
        Me.OptionText8 = New System.Windows.Forms.TextBox()
        Me.OptionPanel5 = New System.Windows.Forms.Panel()
        Me.OptionText9 = New System.Windows.Forms.TextBox()
        Me.OptionLabel26 = New System.Windows.Forms.Label()
        Me.OptionLabel27 = New System.Windows.Forms.Label()
        Me.OptionText10 = New System.Windows.Forms.TextBox()
        Me.OptionLabel28 = New System.Windows.Forms.Label()
        Me.OptionLabel29 = New System.Windows.Forms.Label()
        Me.OptionGroup5 = New System.Windows.Forms.GroupBox()
        Me.OptionPanel6 = New System.Windows.Forms.Panel()
        Me.OptionLabel30 = New System.Windows.Forms.Label()
        Me.OptionCombo8 = New System.Windows.Forms.ComboBox()
        Me.OptionLabel31 = New System.Windows.Forms.Label()
        Me.OptionCombo9 = New System.Windows.Forms.ComboBox()
        Me.OptionLabel32 = New System.Windows.Forms.Label()
        Me.OptionPage4 = New System.Windows.Forms.TabPage()
        Me.OptionGroup6 = New System.Windows.Forms.GroupBox()
        Me.OptionPanel7 = New System.Windows.Forms.Panel()
        Me.OptionText11 = New System.Windows.Forms.TextBox()
        Me.OptionLabel33 = New System.Windows.Forms.Label()
        Me.OptionLabel34 = New System.Windows.Forms.Label()
        Me.OptionCombo10 = New System.Windows.Forms.ComboBox()
        Me.OptionLabel35 = New System.Windows.Forms.Label()
        Me.OptionCombo11 = New System.Windows.Forms.ComboBox()
        Me.OptionLabel36 = New System.Windows.Forms.Label()
        Me.OptionLabel37 = New System.Windows.Forms.Label()
        Me.OptionCombo12 = New System.Windows.Forms.ComboBox()
        Me.TextBox13 = New System.Windows.Forms.TextBox()
        Me.Label110 = New System.Windows.Forms.Label()
        Me.Label210 = New System.Windows.Forms.Label()
        Me.TextBox22 = New System.Windows.Forms.TextBox()
        Me.Label310 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.CheckBox12 = New System.Windows.Forms.CheckBox()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.CheckBox22 = New System.Windows.Forms.CheckBox()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.TextBox32 = New System.Windows.Forms.TextBox()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.Label72 = New System.Windows.Forms.Label()
        Me.ComboBox12 = New System.Windows.Forms.ComboBox()
        Me.Label82 = New System.Windows.Forms.Label()
        Me.ComboBox22 = New System.Windows.Forms.ComboBox()
        Me.Label92 = New System.Windows.Forms.Label()
        Me.TabPage12 = New System.Windows.Forms.TabPage()
        Me.GroupBox22 = New System.Windows.Forms.GroupBox()
        Me.Panel22 = New System.Windows.Forms.Panel()
        Me.TextBox42 = New System.Windows.Forms.TextBox()
        Me.Label102 = New System.Windows.Forms.Label()
        Me.Label112 = New System.Windows.Forms.Label()
        Me.ComboBox32 = New System.Windows.Forms.ComboBox()
        Me.Label122 = New System.Windows.Forms.Label()
        Me.ComboBox42 = New System.Windows.Forms.ComboBox()
        Me.Label132 = New System.Windows.Forms.Label()
        Me.TextBox52 = New System.Windows.Forms.TextBox()
        Me.Label142 = New System.Windows.Forms.Label()
        Me.Label152 = New System.Windows.Forms.Label()
        Me.Label162 = New System.Windows.Forms.Label()
        Me.CheckBox32 = New System.Windows.Forms.CheckBox()
        Me.TabControl12 = New System.Windows.Forms.TabControl()
        Me.TabPage22 = New System.Windows.Forms.TabPage()
        Me.GroupBox32 = New System.Windows.Forms.GroupBox()
        Me.Panel32 = New System.Windows.Forms.Panel()
        Me.Label172 = New System.Windows.Forms.Label()
        Me.TextBox62 = New System.Windows.Forms.TextBox()
        Me.Label182 = New System.Windows.Forms.Label()
        Me.Label192 = New System.Windows.Forms.Label()
        Me.Label202 = New System.Windows.Forms.Label()
        Me.TextBox72 = New System.Windows.Forms.TextBox()
        Me.Panel42 = New System.Windows.Forms.Panel()
        Me.TextBox82 = New System.Windows.Forms.TextBox()
        Me.Label212 = New System.Windows.Forms.Label()
        Me.Label222 = New System.Windows.Forms.Label()
        Me.GroupBox42 = New System.Windows.Forms.GroupBox()
        Me.Panel52 = New System.Windows.Forms.Panel()
        Me.Label232 = New System.Windows.Forms.Label()
        Me.ComboBox52 = New System.Windows.Forms.ComboBox()
        Me.Label242 = New System.Windows.Forms.Label()
        Me.ComboBox62 = New System.Windows.Forms.ComboBox()
        Me.Label252 = New System.Windows.Forms.Label()
        Me.TabPage32 = New System.Windows.Forms.TabPage()
        Me.GroupBox52 = New System.Windows.Forms.GroupBox()
        Me.Panel62 = New System.Windows.Forms.Panel()
        Me.TextBox92 = New System.Windows.Forms.TextBox()
        Me.Label262 = New System.Windows.Forms.Label()
        Me.Label272 = New System.Windows.Forms.Label()
        Me.ComboBox72 = New System.Windows.Forms.ComboBox()
        Me.Label282 = New System.Windows.Forms.Label()
        Me.ComboBox82 = New System.Windows.Forms.ComboBox()
        Me.Label292 = New System.Windows.Forms.Label()
        Me.Label302 = New System.Windows.Forms.Label()
        Me.ComboBox92 = New System.Windows.Forms.ComboBox()
        Me.TextBox102 = New System.Windows.Forms.TextBox()
        Me.Label312 = New System.Windows.Forms.Label()
        Me.Label322 = New System.Windows.Forms.Label()
        Me.TextBox112 = New System.Windows.Forms.TextBox()
        Me.Label332 = New System.Windows.Forms.Label()
        Me.Label342 = New System.Windows.Forms.Label()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.TextBox122 = New System.Windows.Forms.TextBox()
        Me.Label352 = New System.Windows.Forms.Label()
        Me.Label362 = New System.Windows.Forms.Label()
        Me.Label372 = New System.Windows.Forms.Label()
        Me.ComboBox102 = New System.Windows.Forms.ComboBox()
        Me.Label382 = New System.Windows.Forms.Label()
        Me.ComboBox13 = New System.Windows.Forms.ComboBox()
        Me.Label111 = New System.Windows.Forms.Label()
        Me.TabPage13 = New System.Windows.Forms.TabPage()
        Me.GroupBox13 = New System.Windows.Forms.GroupBox()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.TextBox14 = New System.Windows.Forms.TextBox()
        Me.Label211 = New System.Windows.Forms.Label()
        Me.Label311 = New System.Windows.Forms.Label()
        Me.ComboBox23 = New System.Windows.Forms.ComboBox()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.ComboBox33 = New System.Windows.Forms.ComboBox()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.TextBox23 = New System.Windows.Forms.TextBox()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.Label83 = New System.Windows.Forms.Label()
        Me.CheckBox13 = New System.Windows.Forms.CheckBox()
        Me.TabControl13 = New System.Windows.Forms.TabControl()
        Me.TabPage23 = New System.Windows.Forms.TabPage()
        Me.GroupBox23 = New System.Windows.Forms.GroupBox()
        Me.Panel23 = New System.Windows.Forms.Panel()
        Me.ComboBox43 = New System.Windows.Forms.ComboBox()
        Me.Label93 = New System.Windows.Forms.Label()
        Me.ComboBox53 = New System.Windows.Forms.ComboBox()
        Me.Label103 = New System.Windows.Forms.Label()
        Me.TextBox33 = New System.Windows.Forms.TextBox()
        Me.Label113 = New System.Windows.Forms.Label()
        Me.Label123 = New System.Windows.Forms.Label()
        Me.Label133 = New System.Windows.Forms.Label()
        Me.CheckBox23 = New System.Windows.Forms.CheckBox()
        Me.GroupBox33 = New System.Windows.Forms.GroupBox()
        Me.Panel33 = New System.Windows.Forms.Panel()
        Me.Label143 = New System.Windows.Forms.Label()
        Me.TextBox43 = New System.Windows.Forms.TextBox()
        Me.Label153 = New System.Windows.Forms.Label()
        Me.Label163 = New System.Windows.Forms.Label()
        Me.Label173 = New System.Windows.Forms.Label()
        Me.TextBox53 = New System.Windows.Forms.TextBox()
        Me.Panel43 = New System.Windows.Forms.Panel()
        Me.TextBox63 = New System.Windows.Forms.TextBox()
        Me.Label183 = New System.Windows.Forms.Label()
        Me.Label193 = New System.Windows.Forms.Label()
        Me.TextBox73 = New System.Windows.Forms.TextBox()
        Me.Label203 = New System.Windows.Forms.Label()
        Me.Label213 = New System.Windows.Forms.Label()
        Me.GroupBox43 = New System.Windows.Forms.GroupBox()
        Me.Panel53 = New System.Windows.Forms.Panel()
        Me.Label223 = New System.Windows.Forms.Label()
        Me.ComboBox63 = New System.Windows.Forms.ComboBox()
        Me.Label233 = New System.Windows.Forms.Label()
        Me.ComboBox73 = New System.Windows.Forms.ComboBox()
        Me.Label243 = New System.Windows.Forms.Label()
        Me.TabPage33 = New System.Windows.Forms.TabPage()
        Me.GroupBox53 = New System.Windows.Forms.GroupBox()
        Me.Panel63 = New System.Windows.Forms.Panel()
        Me.Label253 = New System.Windows.Forms.Label()
        Me.TextBox83 = New System.Windows.Forms.TextBox()
        Me.Label263 = New System.Windows.Forms.Label()
        Me.Label273 = New System.Windows.Forms.Label()
        Me.TextBox93 = New System.Windows.Forms.TextBox()
        Me.Label283 = New System.Windows.Forms.Label()
        Me.GroupBox62 = New System.Windows.Forms.GroupBox()
        Me.Panel72 = New System.Windows.Forms.Panel()
        Me.ComboBox83 = New System.Windows.Forms.ComboBox()
        Me.TextBox103 = New System.Windows.Forms.TextBox()
        Me.Label293 = New System.Windows.Forms.Label()
        Me.Label303 = New System.Windows.Forms.Label()
        Me.TextBox113 = New System.Windows.Forms.TextBox()
        Me.Label313 = New System.Windows.Forms.Label()
        Me.Label323 = New System.Windows.Forms.Label()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.Label333 = New System.Windows.Forms.Label()
        Me.ComboBox93 = New System.Windows.Forms.ComboBox()
        Me.Label343 = New System.Windows.Forms.Label()
        Me.ComboBox103 = New System.Windows.Forms.ComboBox()
        Me.Label353 = New System.Windows.Forms.Label()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.TextBox123 = New System.Windows.Forms.TextBox()
        Me.Label363 = New System.Windows.Forms.Label()
        Me.Label373 = New System.Windows.Forms.Label()
        Me.Label383 = New System.Windows.Forms.Label()
        Me.FirstPanel = New System.Windows.Forms.Panel()
        Me.SecondPanel = New System.Windows.Forms.Panel()
        Me.FirstTextBox = New System.Windows.Forms.TextBox()
        Me.FirstLabel = New System.Windows.Forms.Label()
        Me.SecondLabel = New System.Windows.Forms.Label()
        Me.ThirdLabel = New System.Windows.Forms.Label()
        Me.ThirdPanel = New System.Windows.Forms.Panel()
        Me.FourthPanel = New System.Windows.Forms.Panel()
        Me.SecondTextBox = New System.Windows.Forms.TextBox()
        Me.FourthLabel = New System.Windows.Forms.Label()
        Me.FifthLabel = New System.Windows.Forms.Label()
        Me.SixthLabel = New System.Windows.Forms.Label()
        Me.FifthPanel = New System.Windows.Forms.Panel()
        Me.SixthPanel = New System.Windows.Forms.Panel()
        Me.ThirdTextBox = New System.Windows.Forms.TextBox()
        Me.SeventhLabel = New System.Windows.Forms.Label()
        Me.EighthLabel = New System.Windows.Forms.Label()
        Me.NinthLabel = New System.Windows.Forms.Label()
        Me.TenthLabel = New System.Windows.Forms.Label()
        Me.FourthTextBox = New System.Windows.Forms.TextBox()
        Me.EleventhLabel = New System.Windows.Forms.Label()
        Me.FifthTextBox = New System.Windows.Forms.TextBox()
        Me.SixthTextBox = New System.Windows.Forms.TextBox()
        Me.SeventhTextBox = New System.Windows.Forms.TextBox()
        Me.EighthTextBox = New System.Windows.Forms.TextBox()
        Me.NinthTextBox = New System.Windows.Forms.TextBox()
        Me.TenthTextBox = New System.Windows.Forms.TextBox()
        Me.EleventhTextBox = New System.Windows.Forms.TextBox()
        Me.TwelfthTextBox = New System.Windows.Forms.TextBox()
        Me.ThirteenthTextBox = New System.Windows.Forms.TextBox()
        Me.FourteenthTextBox = New System.Windows.Forms.TextBox()
        Me.FifteenthTextBox = New System.Windows.Forms.TextBox()
        Me.SixteenthTextBox = New System.Windows.Forms.TextBox()
        Me.SeventeenthTextBox = New System.Windows.Forms.TextBox()
        Me.EighteenthTextBox = New System.Windows.Forms.TextBox()
        Me.NineteenthTextBox = New System.Windows.Forms.TextBox()
        Me.TwentiethTextBox = New System.Windows.Forms.TextBox()
        Me.TwentyFirstTextBox = New System.Windows.Forms.TextBox()
        Me.FirstTabPage = New System.Windows.Forms.TabPage()
        Me.FirstGroupBox = New System.Windows.Forms.GroupBox()
        Me.FirstCheckBox = New System.Windows.Forms.CheckBox()
        Me.FirstButton = New Elegant.Ui.Button()
        Me.SecondButton = New Elegant.Ui.Button()
        Me.FirstDataGrid = New System.Windows.Forms.DataGridView()
        Me.FirstTextColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FirstButtonColumn = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.SecondTabPage = New System.Windows.Forms.TabPage()
        Me.ThirdButton = New Elegant.Ui.Button()
        Me.SecondDataGrid = New System.Windows.Forms.DataGridView()
        Me.SecondTextColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SecondButtonColumn = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.SecondGroupBox = New System.Windows.Forms.GroupBox()
        Me.SeventhPanel = New System.Windows.Forms.Panel()
        Me.TwelfthLabel = New System.Windows.Forms.Label()
        Me.FirstToggleButton = New Elegant.Ui.ToggleButton()
        Me.SecondToggleButton = New Elegant.Ui.ToggleButton()
        Me.ThirdToggleButton = New Elegant.Ui.ToggleButton()
        Me.SecondCheckBox = New System.Windows.Forms.CheckBox()
        Me.TwentySecondTextBox = New System.Windows.Forms.TextBox()
        Me.ThirteenthLabel = New System.Windows.Forms.Label()
        Me.FourteenthLabel = New System.Windows.Forms.Label()
        Me.groupBox15.SuspendLayout()
        Me.panel24.SuspendLayout()
        Me.panel34.SuspendLayout()
        Me.groupBox34.SuspendLayout()
        Me.panel35.SuspendLayout()
        Me.groupBox35.SuspendLayout()
        Me.panel36.SuspendLayout()
        Me.HeaderGroup.SuspendLayout()
        Me.FooterGroup.SuspendLayout()
        Me.ListGroup.SuspendLayout()
        Me.DetailsGroup.SuspendLayout()
        Me.HeaderPanel.SuspendLayout()
        Me.ConnectionGroup.SuspendLayout()
        Me.ConnectionPanel.SuspendLayout()
        Me.MainTabs.SuspendLayout()
        Me.GeneralTab.SuspendLayout()
        Me.AdvancedTabs.SuspendLayout()
        Me.NetworkTab.SuspendLayout()
        Me.ProxyGroup.SuspendLayout()
        Me.ProxyPanel.SuspendLayout()
        Me.AuthGroup.SuspendLayout()
        Me.AuthPanel.SuspendLayout()
        Me.KeywordPanel.SuspendLayout()
        Me.StorageGroup.SuspendLayout()
        Me.StoragePanel.SuspendLayout()
        Me.LoggingTab.SuspendLayout()
        Me.LogGroup.SuspendLayout()
        Me.LogPanel.SuspendLayout()
        Me.CacheGroup.SuspendLayout()
        Me.CachePanel.SuspendLayout()
        Me.ThemeGroup.SuspendLayout()
        Me.ThemePanel.SuspendLayout()
        Me.ArchiveTab.SuspendLayout()
        Me.MainTabs2.SuspendLayout()
        Me.ReportTab.SuspendLayout()
        Me.OutputGroup.SuspendLayout()
        Me.OutputPanel.SuspendLayout()
        Me.NetworkGroup.SuspendLayout()
        Me.NetworkPanel.SuspendLayout()
        Me.ProxyPanel2.SuspendLayout()
        Me.ProxyGroup2.SuspendLayout()
        Me.CacheOptionsPanel.SuspendLayout()
        Me.CacheTab.SuspendLayout()
        Me.ColorGroup.SuspendLayout()
        Me.ColorPanel.SuspendLayout()
        Me.TimeGroup.SuspendLayout()
        Me.LocaleGroup.SuspendLayout()
        Me.DetailTabs.SuspendLayout()
        Me.InputTab.SuspendLayout()
        Me.KeyboardGroup.SuspendLayout()
        Me.KeyboardPanel.SuspendLayout()
        Me.ExportPanel.SuspendLayout()
        Me.Group1.SuspendLayout()
        Me.Section1.SuspendLayout()
        Me.DefaultPage.SuspendLayout()
        Me.Group2.SuspendLayout()
        Me.Section2.SuspendLayout()
        Me.Group3.SuspendLayout()
        Me.Section3.SuspendLayout()
        Me.Page2.SuspendLayout()
        Me.Group4.SuspendLayout()
        Me.Section4.SuspendLayout()
        Me.Tabs.SuspendLayout()
        Me.Page3.SuspendLayout()
        Me.Group5.SuspendLayout()
        Me.Section5.SuspendLayout()
        Me.Section6.SuspendLayout()
        Me.Group6.SuspendLayout()
        Me.Section7.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.OptionPage1.SuspendLayout()
        Me.OptionGroup1.SuspendLayout()
        Me.OptionPanel1.SuspendLayout()
        Me.OptionGroup2.SuspendLayout()
        Me.OptionPanel2.SuspendLayout()
        Me.OptionPage2.SuspendLayout()
        Me.OptionGroup3.SuspendLayout()
        Me.OptionPanel3.SuspendLayout()
        Me.OptionTabs1.SuspendLayout()
        Me.OptionPage3.SuspendLayout()
        Me.OptionGroup4.SuspendLayout()
        Me.OptionPanel4.SuspendLayout()
        Me.OptionPanel5.SuspendLayout()
        Me.OptionGroup5.SuspendLayout()
        Me.OptionPanel6.SuspendLayout()
        Me.OptionPage4.SuspendLayout()
        Me.OptionGroup6.SuspendLayout()
        Me.OptionPanel7.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.Panel12.SuspendLayout()
        Me.TabPage12.SuspendLayout()
        Me.GroupBox22.SuspendLayout()
        Me.Panel22.SuspendLayout()
        Me.TabControl12.SuspendLayout()
        Me.TabPage22.SuspendLayout()
        Me.GroupBox32.SuspendLayout()
        Me.Panel32.SuspendLayout()
        Me.Panel42.SuspendLayout()
        Me.GroupBox42.SuspendLayout()
        Me.Panel52.SuspendLayout()
        Me.TabPage32.SuspendLayout()
        Me.GroupBox52.SuspendLayout()
        Me.Panel62.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.TabPage13.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        Me.Panel13.SuspendLayout()
        Me.TabControl13.SuspendLayout()
        Me.TabPage23.SuspendLayout()
        Me.GroupBox23.SuspendLayout()
        Me.Panel23.SuspendLayout()
        Me.GroupBox33.SuspendLayout()
        Me.Panel33.SuspendLayout()
        Me.Panel43.SuspendLayout()
        Me.GroupBox43.SuspendLayout()
        Me.Panel53.SuspendLayout()
        Me.TabPage33.SuspendLayout()
        Me.GroupBox53.SuspendLayout()
        Me.Panel63.SuspendLayout()
        Me.GroupBox62.SuspendLayout()
        Me.Panel72.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.SecondPanel.SuspendLayout()
        Me.FourthPanel.SuspendLayout()
        Me.SixthPanel.SuspendLayout()
        Me.FirstTabPage.SuspendLayout()
        Me.FirstGroupBox.SuspendLayout()
        Me.SecondTabPage.SuspendLayout()
        Me.SecondGroupBox.SuspendLayout()
        Me.SeventhPanel.SuspendLayout()
        CType(Me.LogoBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FirstDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SecondDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(8, 8)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(140, 24)
        Me.CancelButton.Text = "Cancel"
        '
        'groupBox15
        '
        Me.groupBox15.Controls.Add(Me.label144)
        Me.groupBox15.Controls.Add(Me.label145)
        Me.groupBox15.Controls.Add(Me.textBox210)
        Me.groupBox15.Controls.Add(Me.label146)
        Me.groupBox15.Controls.Add(Me.label147)
        Me.groupBox15.Controls.Add(Me.textBox34)
        Me.groupBox15.Controls.Add(Me.label148)
        Me.groupBox15.Controls.Add(Me.label149)
        Me.groupBox15.Controls.Add(Me.checkBox11)
        Me.groupBox15.Location = New System.Drawing.Point(8, 40)
        Me.groupBox15.Name = "groupBox15"
        Me.groupBox15.Size = New System.Drawing.Size(738, 80)
        Me.groupBox15.Text = "group Box15"
        '
        'label144
        '
        Me.label144.Location = New System.Drawing.Point(8, 20)
        Me.label144.Name = "label144"
        Me.label144.Size = New System.Drawing.Size(140, 24)
        Me.label144.Text = "label144"
        '
        'label145
        '
        Me.label145.Location = New System.Drawing.Point(154, 20)
        Me.label145.Name = "label145"
        Me.label145.Size = New System.Drawing.Size(140, 24)
        Me.label145.Text = "label145"
        '
        'textBox210
        '
        Me.textBox210.Location = New System.Drawing.Point(300, 20)
        Me.textBox210.Name = "textBox210"
        Me.textBox210.Size = New System.Drawing.Size(140, 24)
        '
        'label146
        '
        Me.label146.Location = New System.Drawing.Point(446, 20)
        Me.label146.Name = "label146"
        Me.label146.Size = New System.Drawing.Size(140, 24)
        Me.label146.Text = "label146"
        '
        'label147
        '
        Me.label147.Location = New System.Drawing.Point(592, 20)
        Me.label147.Name = "label147"
        Me.label147.Size = New System.Drawing.Size(140, 24)
        Me.label147.Text = "label147"
        '
        'textBox34
        '
        Me.textBox34.Location = New System.Drawing.Point(8, 48)
        Me.textBox34.Name = "textBox34"
        Me.textBox34.Size = New System.Drawing.Size(140, 24)
        '
        'label148
        '
        Me.label148.Location = New System.Drawing.Point(154, 48)
        Me.label148.Name = "label148"
        Me.label148.Size = New System.Drawing.Size(140, 24)
        Me.label148.Text = "label148"
        '
        'label149
        '
        Me.label149.Location = New System.Drawing.Point(300, 48)
        Me.label149.Name = "label149"
        Me.label149.Size = New System.Drawing.Size(140, 24)
        Me.label149.Text = "label149"
        '
        'checkBox11
        '
        Me.checkBox11.Location = New System.Drawing.Point(446, 48)
        Me.checkBox11.Name = "checkBox11"
        Me.checkBox11.Size = New System.Drawing.Size(140, 24)
        Me.checkBox11.Text = "check Box11"
        '
        'panel24
        '
        Me.panel24.Controls.Add(Me.label1210)
        Me.panel24.Controls.Add(Me.label1410)
        Me.panel24.Controls.Add(Me.label156)
        Me.panel24.Controls.Add(Me.label157)
        Me.panel24.Controls.Add(Me.comboBox44)
        Me.panel24.Controls.Add(Me.label158)
        Me.panel24.Controls.Add(Me.textBox51)
        Me.panel24.Controls.Add(Me.label159)
        Me.panel24.Controls.Add(Me.label160)
        Me.panel24.Controls.Add(Me.label161)
        Me.panel24.Controls.Add(Me.label164)
        Me.panel24.Controls.Add(Me.label165)
        Me.panel24.Location = New System.Drawing.Point(8, 128)
        Me.panel24.Name = "panel24"
        Me.panel24.Size = New System.Drawing.Size(738, 96)
        '
        'label1210
        '
        Me.label1210.Location = New System.Drawing.Point(8, 8)
        Me.label1210.Name = "label1210"
        Me.label1210.Size = New System.Drawing.Size(140, 24)
        Me.label1210.Text = "label1210"
        '
        'label1410
        '
        Me.label1410.Location = New System.Drawing.Point(154, 8)
        Me.label1410.Name = "label1410"
        Me.label1410.Size = New System.Drawing.Size(140, 24)
        Me.label1410.Text = "label1410"
        '
        'label156
        '
        Me.label156.Location = New System.Drawing.Point(300, 8)
        Me.label156.Name = "label156"
        Me.label156.Size = New System.Drawing.Size(140, 24)
        Me.label156.Text = "label156"
        '
        'label157
        '
        Me.label157.Location = New System.Drawing.Point(446, 8)
        Me.label157.Name = "label157"
        Me.label157.Size = New System.Drawing.Size(140, 24)
        Me.label157.Text = "label157"
        '
        'comboBox44
        '
        Me.comboBox44.Location = New System.Drawing.Point(592, 8)
        Me.comboBox44.Name = "comboBox44"
        Me.comboBox44.Size = New System.Drawing.Size(140, 24)
        '
        'label158
        '
        Me.label158.Location = New System.Drawing.Point(8, 36)
        Me.label158.Name = "label158"
        Me.label158.Size = New System.Drawing.Size(140, 24)
        Me.label158.Text = "label158"
        '
        'textBox51
        '
        Me.textBox51.Location = New System.Drawing.Point(154, 36)
        Me.textBox51.Name = "textBox51"
        Me.textBox51.Size = New System.Drawing.Size(140, 24)
        '
        'label159
        '
        Me.label159.Location = New System.Drawing.Point(300, 36)
        Me.label159.Name = "label159"
        Me.label159.Size = New System.Drawing.Size(140, 24)
        Me.label159.Text = "label159"
        '
        'label160
        '
        Me.label160.Location = New System.Drawing.Point(446, 36)
        Me.label160.Name = "label160"
        Me.label160.Size = New System.Drawing.Size(140, 24)
        Me.label160.Text = "label160"
        '
        'label161
        '
        Me.label161.Location = New System.Drawing.Point(592, 36)
        Me.label161.Name = "label161"
        Me.label161.Size = New System.Drawing.Size(140, 24)
        Me.label161.Text = "label161"
        '
        'tabControl07
        '
        Me.tabControl07.Location = New System.Drawing.Point(8, 232)
        Me.tabControl07.Name = "tabControl07"
        Me.tabControl07.Size = New System.Drawing.Size(300, 120)
        '
        'label164
        '
        Me.label164.Location = New System.Drawing.Point(8, 64)
        Me.label164.Name = "label164"
        Me.label164.Size = New System.Drawing.Size(140, 24)
        Me.label164.Text = "label164"
        '
        'label165
        '
        Me.label165.Location = New System.Drawing.Point(154, 64)
        Me.label165.Name = "label165"
        Me.label165.Size = New System.Drawing.Size(140, 24)
        Me.label165.Text = "label165"
        '
        'panel34
        '
        Me.panel34.Controls.Add(Me.textBox54)
        Me.panel34.Controls.Add(Me.label166)
        Me.panel34.Controls.Add(Me.label167)
        Me.panel34.Controls.Add(Me.label168)
        Me.panel34.Controls.Add(Me.label169)
        Me.panel34.Location = New System.Drawing.Point(8, 360)
        Me.panel34.Name = "panel34"
        Me.panel34.Size = New System.Drawing.Size(738, 60)
        '
        'textBox54
        '
        Me.textBox54.Location = New System.Drawing.Point(8, 8)
        Me.textBox54.Name = "textBox54"
        Me.textBox54.Size = New System.Drawing.Size(140, 24)
        '
        'label166
        '
        Me.label166.Location = New System.Drawing.Point(154, 8)
        Me.label166.Name = "label166"
        Me.label166.Size = New System.Drawing.Size(140, 24)
        Me.label166.Text = "label166"
        '
        'label167
        '
        Me.label167.Location = New System.Drawing.Point(300, 8)
        Me.label167.Name = "label167"
        Me.label167.Size = New System.Drawing.Size(140, 24)
        Me.label167.Text = "label167"
        '
        'label168
        '
        Me.label168.Location = New System.Drawing.Point(446, 8)
        Me.label168.Name = "label168"
        Me.label168.Size = New System.Drawing.Size(140, 24)
        Me.label168.Text = "label168"
        '
        'label169
        '
        Me.label169.Location = New System.Drawing.Point(592, 8)
        Me.label169.Name = "label169"
        Me.label169.Size = New System.Drawing.Size(140, 24)
        Me.label169.Text = "label169"
        '
        'groupBox34
        '
        Me.groupBox34.Controls.Add(Me.panel35)
        Me.groupBox34.Location = New System.Drawing.Point(8, 428)
        Me.groupBox34.Name = "groupBox34"
        Me.groupBox34.Size = New System.Drawing.Size(608, 88)
        Me.groupBox34.Text = "group Box34"
        '
        'panel35
        '
        Me.panel35.Controls.Add(Me.label170)
        Me.panel35.Controls.Add(Me.comboBox45)
        Me.panel35.Controls.Add(Me.label171)
        Me.panel35.Controls.Add(Me.comboBox46)
        Me.panel35.Location = New System.Drawing.Point(8, 20)
        Me.panel35.Name = "panel35"
        Me.panel35.Size = New System.Drawing.Size(592, 60)
        '
        'label170
        '
        Me.label170.Location = New System.Drawing.Point(8, 8)
        Me.label170.Name = "label170"
        Me.label170.Size = New System.Drawing.Size(140, 24)
        Me.label170.Text = "label170"
        '
        'comboBox45
        '
        Me.comboBox45.Location = New System.Drawing.Point(154, 8)
        Me.comboBox45.Name = "comboBox45"
        Me.comboBox45.Size = New System.Drawing.Size(140, 24)
        '
        'label171
        '
        Me.label171.Location = New System.Drawing.Point(300, 8)
        Me.label171.Name = "label171"
        Me.label171.Size = New System.Drawing.Size(140, 24)
        Me.label171.Text = "label171"
        '
        'comboBox46
        '
        Me.comboBox46.Location = New System.Drawing.Point(446, 8)
        Me.comboBox46.Name = "comboBox46"
        Me.comboBox46.Size = New System.Drawing.Size(140, 24)
        '
        'groupBox35
        '
        Me.groupBox35.Controls.Add(Me.panel36)
        Me.groupBox35.Location = New System.Drawing.Point(8, 524)
        Me.groupBox35.Name = "groupBox35"
        Me.groupBox35.Size = New System.Drawing.Size(754, 96)
        Me.groupBox35.Text = "group Box35"
        '
        'panel36
        '
        Me.panel36.Controls.Add(Me.label174)
        Me.panel36.Controls.Add(Me.label175)
        Me.panel36.Controls.Add(Me.comboBox113)
        Me.panel36.Controls.Add(Me.label176)
        Me.panel36.Controls.Add(Me.label177)
        Me.panel36.Controls.Add(Me.comboBox122)
        Me.panel36.Location = New System.Drawing.Point(8, 20)
        Me.panel36.Name = "panel36"
        Me.panel36.Size = New System.Drawing.Size(738, 68)
        '
        'label174
        '
        Me.label174.Location = New System.Drawing.Point(8, 8)
        Me.label174.Name = "label174"
        Me.label174.Size = New System.Drawing.Size(140, 24)
        Me.label174.Text = "label174"
        '
        'label175
        '
        Me.label175.Location = New System.Drawing.Point(154, 8)
        Me.label175.Name = "label175"
        Me.label175.Size = New System.Drawing.Size(140, 24)
        Me.label175.Text = "label175"
        '
        'comboBox113
        '
        Me.comboBox113.Location = New System.Drawing.Point(300, 8)
        Me.comboBox113.Name = "comboBox113"
        Me.comboBox113.Size = New System.Drawing.Size(140, 24)
        '
        'label176
        '
        Me.label176.Location = New System.Drawing.Point(446, 8)
        Me.label176.Name = "label176"
        Me.label176.Size = New System.Drawing.Size(140, 24)
        Me.label176.Text = "label176"
        '
        'label177
        '
        Me.label177.Location = New System.Drawing.Point(592, 8)
        Me.label177.Name = "label177"
        Me.label177.Size = New System.Drawing.Size(140, 24)
        Me.label177.Text = "label177"
        '
        'comboBox122
        '
        Me.comboBox122.Location = New System.Drawing.Point(8, 36)
        Me.comboBox122.Name = "comboBox122"
        Me.comboBox122.Size = New System.Drawing.Size(140, 24)
        '
        'HeaderGroup
        '
        Me.HeaderGroup.Controls.Add(Me.FooterGroup)
        Me.HeaderGroup.Location = New System.Drawing.Point(8, 628)
        Me.HeaderGroup.Name = "HeaderGroup"
        Me.HeaderGroup.Size = New System.Drawing.Size(206, 184)
        Me.HeaderGroup.Text = "Header"
        '
        'FooterGroup
        '
        Me.FooterGroup.Controls.Add(Me.ListGroup)
        Me.FooterGroup.Location = New System.Drawing.Point(8, 20)
        Me.FooterGroup.Name = "FooterGroup"
        Me.FooterGroup.Size = New System.Drawing.Size(190, 156)
        Me.FooterGroup.Text = "Footer"
        '
        'ListGroup
        '
        Me.ListGroup.Controls.Add(Me.ItemList)
        Me.ListGroup.Location = New System.Drawing.Point(8, 20)
        Me.ListGroup.Name = "ListGroup"
        Me.ListGroup.Size = New System.Drawing.Size(174, 128)
        Me.ListGroup.Text = "List"
        '
        'ItemList
        '
        Me.ItemList.Location = New System.Drawing.Point(8, 20)
        Me.ItemList.Name = "ItemList"
        Me.ItemList.Size = New System.Drawing.Size(160, 100)
        '
        'DetailsGroup
        '
        Me.DetailsGroup.Controls.Add(Me.HeaderPanel)
        Me.DetailsGroup.Location = New System.Drawing.Point(8, 820)
        Me.DetailsGroup.Name = "DetailsGroup"
        Me.DetailsGroup.Size = New System.Drawing.Size(754, 172)
        Me.DetailsGroup.Text = "Details"
        '
        'HeaderPanel
        '
        Me.HeaderPanel.Controls.Add(Me.TitleLabel)
        Me.HeaderPanel.Controls.Add(Me.TypeCombo)
        Me.HeaderPanel.Controls.Add(Me.TypeLabel)
        Me.HeaderPanel.Controls.Add(Me.SizeCombo)
        Me.HeaderPanel.Controls.Add(Me.SizeLabel)
        Me.HeaderPanel.Controls.Add(Me.AddButton)
        Me.HeaderPanel.Controls.Add(Me.RemoveButton)
        Me.HeaderPanel.Controls.Add(Me.SaveButton)
        Me.HeaderPanel.Controls.Add(Me.ApplyButton)
        Me.HeaderPanel.Controls.Add(Me.LogoBox)
        Me.HeaderPanel.Location = New System.Drawing.Point(8, 20)
        Me.HeaderPanel.Name = "HeaderPanel"
        Me.HeaderPanel.Size = New System.Drawing.Size(738, 144)
        '
        'TitleLabel
        '
        Me.TitleLabel.Location = New System.Drawing.Point(8, 8)
        Me.TitleLabel.Name = "TitleLabel"
        Me.TitleLabel.Size = New System.Drawing.Size(140, 24)
        Me.TitleLabel.Text = "Title"
        '
        'TypeCombo
        '
        Me.TypeCombo.Location = New System.Drawing.Point(154, 8)
        Me.TypeCombo.Name = "TypeCombo"
        Me.TypeCombo.Size = New System.Drawing.Size(140, 24)
        '
        'TypeLabel
        '
        Me.TypeLabel.Location = New System.Drawing.Point(300, 8)
        Me.TypeLabel.Name = "TypeLabel"
        Me.TypeLabel.Size = New System.Drawing.Size(140, 24)
        Me.TypeLabel.Text = "Type"
        '
        'SizeCombo
        '
        Me.SizeCombo.Location = New System.Drawing.Point(446, 8)
        Me.SizeCombo.Name = "SizeCombo"
        Me.SizeCombo.Size = New System.Drawing.Size(140, 24)
        '
        'SizeLabel
        '
        Me.SizeLabel.Location = New System.Drawing.Point(592, 8)
        Me.SizeLabel.Name = "SizeLabel"
        Me.SizeLabel.Size = New System.Drawing.Size(140, 24)
        Me.SizeLabel.Text = "Size"
        '
        'AddButton
        '
        Me.AddButton.Location = New System.Drawing.Point(8, 36)
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Size = New System.Drawing.Size(140, 24)
        Me.AddButton.Text = "Add"
        '
        'RemoveButton
        '
        Me.RemoveButton.Location = New System.Drawing.Point(154, 36)
        Me.RemoveButton.Name = "RemoveButton"
        Me.RemoveButton.Size = New System.Drawing.Size(140, 24)
        Me.RemoveButton.Text = "Remove"
        '
        'SaveButton
        '
        Me.SaveButton.Location = New System.Drawing.Point(300, 36)
        Me.SaveButton.Name = "SaveButton"
        Me.SaveButton.Size = New System.Drawing.Size(140, 24)
        Me.SaveButton.Text = "Save"
        '
        'ApplyButton
        '
        Me.ApplyButton.Location = New System.Drawing.Point(446, 36)
        Me.ApplyButton.Name = "ApplyButton"
        Me.ApplyButton.Size = New System.Drawing.Size(140, 24)
        Me.ApplyButton.Text = "Apply"
        '
        'LogoBox
        '
        Me.LogoBox.Location = New System.Drawing.Point(592, 36)
        Me.LogoBox.Name = "LogoBox"
        Me.LogoBox.Size = New System.Drawing.Size(120, 100)
        '
        'ConnectionGroup
        '
        Me.ConnectionGroup.Controls.Add(Me.ConnectionPanel)
        Me.ConnectionGroup.Location = New System.Drawing.Point(8, 1000)
        Me.ConnectionGroup.Name = "ConnectionGroup"
        Me.ConnectionGroup.Size = New System.Drawing.Size(316, 88)
        Me.ConnectionGroup.Text = "Connection"
        '
        'ConnectionPanel
        '
        Me.ConnectionPanel.Controls.Add(Me.HostLabel)
        Me.ConnectionPanel.Controls.Add(Me.HostCombo)
        Me.ConnectionPanel.Location = New System.Drawing.Point(8, 20)
        Me.ConnectionPanel.Name = "ConnectionPanel"
        Me.ConnectionPanel.Size = New System.Drawing.Size(300, 60)
        '
        'HostLabel
        '
        Me.HostLabel.Location = New System.Drawing.Point(8, 8)
        Me.HostLabel.Name = "HostLabel"
        Me.HostLabel.Size = New System.Drawing.Size(140, 24)
        Me.HostLabel.Text = "Host"
        '
        'HostCombo
        '
        Me.HostCombo.Location = New System.Drawing.Point(154, 8)
        Me.HostCombo.Name = "HostCombo"
        Me.HostCombo.Size = New System.Drawing.Size(140, 24)
        '
        'MainTabs
        '
        Me.MainTabs.Controls.Add(Me.GeneralTab)
        Me.MainTabs.Location = New System.Drawing.Point(8, 1096)
        Me.MainTabs.Name = "MainTabs"
        Me.MainTabs.Size = New System.Drawing.Size(970, 2234)
        '
        'GeneralTab
        '
        Me.GeneralTab.Controls.Add(Me.AdvancedTabs)
        Me.GeneralTab.Location = New System.Drawing.Point(4, 22)
        Me.GeneralTab.Name = "GeneralTab"
        Me.GeneralTab.Size = New System.Drawing.Size(962, 2204)
        Me.GeneralTab.AutoScroll = True
        Me.GeneralTab.Text = "General"
        '
        'AdvancedTabs
        '
        Me.AdvancedTabs.Controls.Add(Me.NetworkTab)
        Me.AdvancedTabs.Controls.Add(Me.LoggingTab)
        Me.AdvancedTabs.Controls.Add(Me.GeneralTab2)
        Me.AdvancedTabs.Controls.Add(Me.NetworkTab2)
        Me.AdvancedTabs.Controls.Add(Me.DisplayTab)
        Me.AdvancedTabs.Controls.Add(Me.SecurityTab)
        Me.AdvancedTabs.Controls.Add(Me.AdvancedTab)
        Me.AdvancedTabs.Controls.Add(Me.LoggingTab2)
        Me.AdvancedTabs.Controls.Add(Me.ArchiveTab)
        Me.AdvancedTabs.Location = New System.Drawing.Point(8, 8)
        Me.AdvancedTabs.Name = "AdvancedTabs"
        Me.AdvancedTabs.Size = New System.Drawing.Size(946, 2188)
        '
        'NetworkTab
        '
        Me.NetworkTab.Controls.Add(Me.ProxyGroup)
        Me.NetworkTab.Controls.Add(Me.AuthGroup)
        Me.NetworkTab.Controls.Add(Me.KeywordPanel)
        Me.NetworkTab.Controls.Add(Me.StorageGroup)
        Me.NetworkTab.Location = New System.Drawing.Point(4, 22)
        Me.NetworkTab.Name = "NetworkTab"
        Me.NetworkTab.Size = New System.Drawing.Size(770, 388)
        Me.NetworkTab.AutoScroll = True
        Me.NetworkTab.Text = "Network"
        '
        'ProxyGroup
        '
        Me.ProxyGroup.Controls.Add(Me.ProxyPanel)
        Me.ProxyGroup.Location = New System.Drawing.Point(8, 8)
        Me.ProxyGroup.Name = "ProxyGroup"
        Me.ProxyGroup.Size = New System.Drawing.Size(754, 96)
        Me.ProxyGroup.Text = "Proxy"
        '
        'ProxyPanel
        '
        Me.ProxyPanel.Controls.Add(Me.ProxyTypeCombo)
        Me.ProxyPanel.Controls.Add(Me.ProxyTypeLabel)
        Me.ProxyPanel.Controls.Add(Me.ProxyModeCombo)
        Me.ProxyPanel.Controls.Add(Me.ProxyModeLabel)
        Me.ProxyPanel.Controls.Add(Me.ProxyHostBox)
        Me.ProxyPanel.Controls.Add(Me.ProxyHostLabel)
        Me.ProxyPanel.Controls.Add(Me.ProxyPortLabel)
        Me.ProxyPanel.Controls.Add(Me.ProxyUserLabel)
        Me.ProxyPanel.Controls.Add(Me.ProxyEnabledCheck)
        Me.ProxyPanel.Location = New System.Drawing.Point(8, 20)
        Me.ProxyPanel.Name = "ProxyPanel"
        Me.ProxyPanel.Size = New System.Drawing.Size(738, 68)
        '
        'ProxyTypeCombo
        '
        Me.ProxyTypeCombo.Location = New System.Drawing.Point(8, 8)
        Me.ProxyTypeCombo.Name = "ProxyTypeCombo"
        Me.ProxyTypeCombo.Size = New System.Drawing.Size(140, 24)
        '
        'ProxyTypeLabel
        '
        Me.ProxyTypeLabel.Location = New System.Drawing.Point(154, 8)
        Me.ProxyTypeLabel.Name = "ProxyTypeLabel"
        Me.ProxyTypeLabel.Size = New System.Drawing.Size(140, 24)
        Me.ProxyTypeLabel.Text = "Proxy Type"
        '
        'ProxyModeCombo
        '
        Me.ProxyModeCombo.Location = New System.Drawing.Point(300, 8)
        Me.ProxyModeCombo.Name = "ProxyModeCombo"
        Me.ProxyModeCombo.Size = New System.Drawing.Size(140, 24)
        '
        'ProxyModeLabel
        '
        Me.ProxyModeLabel.Location = New System.Drawing.Point(446, 8)
        Me.ProxyModeLabel.Name = "ProxyModeLabel"
        Me.ProxyModeLabel.Size = New System.Drawing.Size(140, 24)
        Me.ProxyModeLabel.Text = "Proxy Mode"
        '
        'ProxyHostBox
        '
        Me.ProxyHostBox.Location = New System.Drawing.Point(592, 8)
        Me.ProxyHostBox.Name = "ProxyHostBox"
        Me.ProxyHostBox.Size = New System.Drawing.Size(140, 24)
        '
        'ProxyHostLabel
        '
        Me.ProxyHostLabel.Location = New System.Drawing.Point(8, 36)
        Me.ProxyHostLabel.Name = "ProxyHostLabel"
        Me.ProxyHostLabel.Size = New System.Drawing.Size(140, 24)
        Me.ProxyHostLabel.Text = "Proxy Host"
        '
        'ProxyPortLabel
        '
        Me.ProxyPortLabel.Location = New System.Drawing.Point(154, 36)
        Me.ProxyPortLabel.Name = "ProxyPortLabel"
        Me.ProxyPortLabel.Size = New System.Drawing.Size(140, 24)
        Me.ProxyPortLabel.Text = "Proxy Port"
        '
        'ProxyUserLabel
        '
        Me.ProxyUserLabel.Location = New System.Drawing.Point(300, 36)
        Me.ProxyUserLabel.Name = "ProxyUserLabel"
        Me.ProxyUserLabel.Size = New System.Drawing.Size(140, 24)
        Me.ProxyUserLabel.Text = "Proxy User"
        '
        'ProxyEnabledCheck
        '
        Me.ProxyEnabledCheck.Location = New System.Drawing.Point(446, 36)
        Me.ProxyEnabledCheck.Name = "ProxyEnabledCheck"
        Me.ProxyEnabledCheck.Size = New System.Drawing.Size(140, 24)
        Me.ProxyEnabledCheck.Text = "Proxy Enabled"
        '
        'AuthGroup
        '
        Me.AuthGroup.Controls.Add(Me.AuthPanel)
        Me.AuthGroup.Location = New System.Drawing.Point(8, 112)
        Me.AuthGroup.Name = "AuthGroup"
        Me.AuthGroup.Size = New System.Drawing.Size(754, 96)
        Me.AuthGroup.Text = "Auth"
        '
        'AuthPanel
        '
        Me.AuthPanel.Controls.Add(Me.AuthUserLabel)
        Me.AuthPanel.Controls.Add(Me.AuthUserBox)
        Me.AuthPanel.Controls.Add(Me.AuthPassLabel)
        Me.AuthPanel.Controls.Add(Me.AuthDomainLabel)
        Me.AuthPanel.Controls.Add(Me.AuthRealmLabel)
        Me.AuthPanel.Controls.Add(Me.KeywordBox)
        Me.AuthPanel.Location = New System.Drawing.Point(8, 20)
        Me.AuthPanel.Name = "AuthPanel"
        Me.AuthPanel.Size = New System.Drawing.Size(738, 68)
        '
        'AuthUserLabel
        '
        Me.AuthUserLabel.Location = New System.Drawing.Point(8, 8)
        Me.AuthUserLabel.Name = "AuthUserLabel"
        Me.AuthUserLabel.Size = New System.Drawing.Size(140, 24)
        Me.AuthUserLabel.Text = "Auth User"
        '
        'AuthUserBox
        '
        Me.AuthUserBox.Location = New System.Drawing.Point(154, 8)
        Me.AuthUserBox.Name = "AuthUserBox"
        Me.AuthUserBox.Size = New System.Drawing.Size(140, 24)
        '
        'AuthPassLabel
        '
        Me.AuthPassLabel.Location = New System.Drawing.Point(300, 8)
        Me.AuthPassLabel.Name = "AuthPassLabel"
        Me.AuthPassLabel.Size = New System.Drawing.Size(140, 24)
        Me.AuthPassLabel.Text = "Auth Pass"
        '
        'AuthDomainLabel
        '
        Me.AuthDomainLabel.Location = New System.Drawing.Point(446, 8)
        Me.AuthDomainLabel.Name = "AuthDomainLabel"
        Me.AuthDomainLabel.Size = New System.Drawing.Size(140, 24)
        Me.AuthDomainLabel.Text = "Auth Domain"
        '
        'AuthRealmLabel
        '
        Me.AuthRealmLabel.Location = New System.Drawing.Point(592, 8)
        Me.AuthRealmLabel.Name = "AuthRealmLabel"
        Me.AuthRealmLabel.Size = New System.Drawing.Size(140, 24)
        Me.AuthRealmLabel.Text = "Auth Realm"
        '
        'KeywordBox
        '
        Me.KeywordBox.Location = New System.Drawing.Point(8, 36)
        Me.KeywordBox.Name = "KeywordBox"
        Me.KeywordBox.Size = New System.Drawing.Size(140, 24)
        '
        'KeywordPanel
        '
        Me.KeywordPanel.Controls.Add(Me.PathBox)
        Me.KeywordPanel.Controls.Add(Me.PathLabel)
        Me.KeywordPanel.Controls.Add(Me.PathCaptionLabel)
        Me.KeywordPanel.Controls.Add(Me.TimeoutBox)
        Me.KeywordPanel.Controls.Add(Me.TimeoutLabel)
        Me.KeywordPanel.Controls.Add(Me.TimeoutUnitLabel)
        Me.KeywordPanel.Location = New System.Drawing.Point(8, 216)
        Me.KeywordPanel.Name = "KeywordPanel"
        Me.KeywordPanel.Size = New System.Drawing.Size(738, 68)
        '
        'PathBox
        '
        Me.PathBox.Location = New System.Drawing.Point(8, 8)
        Me.PathBox.Name = "PathBox"
        Me.PathBox.Size = New System.Drawing.Size(140, 24)
        '
        'PathLabel
        '
        Me.PathLabel.Location = New System.Drawing.Point(154, 8)
        Me.PathLabel.Name = "PathLabel"
        Me.PathLabel.Size = New System.Drawing.Size(140, 24)
        Me.PathLabel.Text = "Path"
        '
        'PathCaptionLabel
        '
        Me.PathCaptionLabel.Location = New System.Drawing.Point(300, 8)
        Me.PathCaptionLabel.Name = "PathCaptionLabel"
        Me.PathCaptionLabel.Size = New System.Drawing.Size(140, 24)
        Me.PathCaptionLabel.Text = "Path Caption"
        '
        'TimeoutBox
        '
        Me.TimeoutBox.Location = New System.Drawing.Point(446, 8)
        Me.TimeoutBox.Name = "TimeoutBox"
        Me.TimeoutBox.Size = New System.Drawing.Size(140, 24)
        '
        'TimeoutLabel
        '
        Me.TimeoutLabel.Location = New System.Drawing.Point(592, 8)
        Me.TimeoutLabel.Name = "TimeoutLabel"
        Me.TimeoutLabel.Size = New System.Drawing.Size(140, 24)
        Me.TimeoutLabel.Text = "Timeout"
        '
        'TimeoutUnitLabel
        '
        Me.TimeoutUnitLabel.Location = New System.Drawing.Point(8, 36)
        Me.TimeoutUnitLabel.Name = "TimeoutUnitLabel"
        Me.TimeoutUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.TimeoutUnitLabel.Text = "Timeout Unit"
        '
        'StorageGroup
        '
        Me.StorageGroup.Controls.Add(Me.StoragePanel)
        Me.StorageGroup.Location = New System.Drawing.Point(8, 292)
        Me.StorageGroup.Name = "StorageGroup"
        Me.StorageGroup.Size = New System.Drawing.Size(754, 88)
        Me.StorageGroup.Text = "Storage"
        '
        'StoragePanel
        '
        Me.StoragePanel.Controls.Add(Me.StorageLabel)
        Me.StoragePanel.Controls.Add(Me.StorageCombo)
        Me.StoragePanel.Controls.Add(Me.StorageModeLabel)
        Me.StoragePanel.Controls.Add(Me.StorageModeCombo)
        Me.StoragePanel.Controls.Add(Me.StorageSizeLabel)
        Me.StoragePanel.Location = New System.Drawing.Point(8, 20)
        Me.StoragePanel.Name = "StoragePanel"
        Me.StoragePanel.Size = New System.Drawing.Size(738, 60)
        '
        'StorageLabel
        '
        Me.StorageLabel.Location = New System.Drawing.Point(8, 8)
        Me.StorageLabel.Name = "StorageLabel"
        Me.StorageLabel.Size = New System.Drawing.Size(140, 24)
        Me.StorageLabel.Text = "Storage"
        '
        'StorageCombo
        '
        Me.StorageCombo.Location = New System.Drawing.Point(154, 8)
        Me.StorageCombo.Name = "StorageCombo"
        Me.StorageCombo.Size = New System.Drawing.Size(140, 24)
        '
        'StorageModeLabel
        '
        Me.StorageModeLabel.Location = New System.Drawing.Point(300, 8)
        Me.StorageModeLabel.Name = "StorageModeLabel"
        Me.StorageModeLabel.Size = New System.Drawing.Size(140, 24)
        Me.StorageModeLabel.Text = "Storage Mode"
        '
        'StorageModeCombo
        '
        Me.StorageModeCombo.Location = New System.Drawing.Point(446, 8)
        Me.StorageModeCombo.Name = "StorageModeCombo"
        Me.StorageModeCombo.Size = New System.Drawing.Size(140, 24)
        '
        'StorageSizeLabel
        '
        Me.StorageSizeLabel.Location = New System.Drawing.Point(592, 8)
        Me.StorageSizeLabel.Name = "StorageSizeLabel"
        Me.StorageSizeLabel.Size = New System.Drawing.Size(140, 24)
        Me.StorageSizeLabel.Text = "Storage Size"
        '
        'LoggingTab
        '
        Me.LoggingTab.Controls.Add(Me.LogGroup)
        Me.LoggingTab.Controls.Add(Me.CacheGroup)
        Me.LoggingTab.Controls.Add(Me.ThemeGroup)
        Me.LoggingTab.Location = New System.Drawing.Point(4, 22)
        Me.LoggingTab.Name = "LoggingTab"
        Me.LoggingTab.Size = New System.Drawing.Size(770, 312)
        Me.LoggingTab.AutoScroll = True
        Me.LoggingTab.Text = "Logging"
        '
        'LogGroup
        '
        Me.LogGroup.Controls.Add(Me.LogPanel)
        Me.LogGroup.Location = New System.Drawing.Point(8, 8)
        Me.LogGroup.Name = "LogGroup"
        Me.LogGroup.Size = New System.Drawing.Size(754, 96)
        Me.LogGroup.Text = "Log"
        '
        'LogPanel
        '
        Me.LogPanel.Controls.Add(Me.LogFileLabel)
        Me.LogPanel.Controls.Add(Me.LogFileBox)
        Me.LogPanel.Controls.Add(Me.LogLevelLabel)
        Me.LogPanel.Controls.Add(Me.LogSizeLabel)
        Me.LogPanel.Controls.Add(Me.LogSizeBox)
        Me.LogPanel.Controls.Add(Me.LogRotateLabel)
        Me.LogPanel.Location = New System.Drawing.Point(8, 20)
        Me.LogPanel.Name = "LogPanel"
        Me.LogPanel.Size = New System.Drawing.Size(738, 68)
        '
        'LogFileLabel
        '
        Me.LogFileLabel.Location = New System.Drawing.Point(8, 8)
        Me.LogFileLabel.Name = "LogFileLabel"
        Me.LogFileLabel.Size = New System.Drawing.Size(140, 24)
        Me.LogFileLabel.Text = "Log File"
        '
        'LogFileBox
        '
        Me.LogFileBox.Location = New System.Drawing.Point(154, 8)
        Me.LogFileBox.Name = "LogFileBox"
        Me.LogFileBox.Size = New System.Drawing.Size(140, 24)
        '
        'LogLevelLabel
        '
        Me.LogLevelLabel.Location = New System.Drawing.Point(300, 8)
        Me.LogLevelLabel.Name = "LogLevelLabel"
        Me.LogLevelLabel.Size = New System.Drawing.Size(140, 24)
        Me.LogLevelLabel.Text = "Log Level"
        '
        'LogSizeLabel
        '
        Me.LogSizeLabel.Location = New System.Drawing.Point(446, 8)
        Me.LogSizeLabel.Name = "LogSizeLabel"
        Me.LogSizeLabel.Size = New System.Drawing.Size(140, 24)
        Me.LogSizeLabel.Text = "Log Size"
        '
        'LogSizeBox
        '
        Me.LogSizeBox.Location = New System.Drawing.Point(592, 8)
        Me.LogSizeBox.Name = "LogSizeBox"
        Me.LogSizeBox.Size = New System.Drawing.Size(140, 24)
        '
        'LogRotateLabel
        '
        Me.LogRotateLabel.Location = New System.Drawing.Point(8, 36)
        Me.LogRotateLabel.Name = "LogRotateLabel"
        Me.LogRotateLabel.Size = New System.Drawing.Size(140, 24)
        Me.LogRotateLabel.Text = "Log Rotate"
        '
        'CacheGroup
        '
        Me.CacheGroup.Controls.Add(Me.CachePanel)
        Me.CacheGroup.Location = New System.Drawing.Point(8, 112)
        Me.CacheGroup.Name = "CacheGroup"
        Me.CacheGroup.Size = New System.Drawing.Size(754, 96)
        Me.CacheGroup.Text = "Cache"
        '
        'CachePanel
        '
        Me.CachePanel.Controls.Add(Me.CacheDirBox)
        Me.CachePanel.Controls.Add(Me.CacheDirLabel)
        Me.CachePanel.Controls.Add(Me.CacheSizeLabel)
        Me.CachePanel.Controls.Add(Me.CacheSizeBox)
        Me.CachePanel.Controls.Add(Me.CacheTtlLabel)
        Me.CachePanel.Controls.Add(Me.CacheUnitLabel)
        Me.CachePanel.Location = New System.Drawing.Point(8, 20)
        Me.CachePanel.Name = "CachePanel"
        Me.CachePanel.Size = New System.Drawing.Size(738, 68)
        '
        'CacheDirBox
        '
        Me.CacheDirBox.Location = New System.Drawing.Point(8, 8)
        Me.CacheDirBox.Name = "CacheDirBox"
        Me.CacheDirBox.Size = New System.Drawing.Size(140, 24)
        '
        'CacheDirLabel
        '
        Me.CacheDirLabel.Location = New System.Drawing.Point(154, 8)
        Me.CacheDirLabel.Name = "CacheDirLabel"
        Me.CacheDirLabel.Size = New System.Drawing.Size(140, 24)
        Me.CacheDirLabel.Text = "Cache Dir"
        '
        'CacheSizeLabel
        '
        Me.CacheSizeLabel.Location = New System.Drawing.Point(300, 8)
        Me.CacheSizeLabel.Name = "CacheSizeLabel"
        Me.CacheSizeLabel.Size = New System.Drawing.Size(140, 24)
        Me.CacheSizeLabel.Text = "Cache Size"
        '
        'CacheSizeBox
        '
        Me.CacheSizeBox.Location = New System.Drawing.Point(446, 8)
        Me.CacheSizeBox.Name = "CacheSizeBox"
        Me.CacheSizeBox.Size = New System.Drawing.Size(140, 24)
        '
        'CacheTtlLabel
        '
        Me.CacheTtlLabel.Location = New System.Drawing.Point(592, 8)
        Me.CacheTtlLabel.Name = "CacheTtlLabel"
        Me.CacheTtlLabel.Size = New System.Drawing.Size(140, 24)
        Me.CacheTtlLabel.Text = "Cache Ttl"
        '
        'CacheUnitLabel
        '
        Me.CacheUnitLabel.Location = New System.Drawing.Point(8, 36)
        Me.CacheUnitLabel.Name = "CacheUnitLabel"
        Me.CacheUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.CacheUnitLabel.Text = "Cache Unit"
        '
        'ThemeGroup
        '
        Me.ThemeGroup.Controls.Add(Me.ThemePanel)
        Me.ThemeGroup.Location = New System.Drawing.Point(8, 216)
        Me.ThemeGroup.Name = "ThemeGroup"
        Me.ThemeGroup.Size = New System.Drawing.Size(754, 88)
        Me.ThemeGroup.Text = "Theme"
        '
        'ThemePanel
        '
        Me.ThemePanel.Controls.Add(Me.ThemeLabel)
        Me.ThemePanel.Controls.Add(Me.ThemeCombo)
        Me.ThemePanel.Controls.Add(Me.ThemeNameLabel)
        Me.ThemePanel.Controls.Add(Me.ThemeNameCombo)
        Me.ThemePanel.Controls.Add(Me.StatusLabel)
        Me.ThemePanel.Location = New System.Drawing.Point(8, 20)
        Me.ThemePanel.Name = "ThemePanel"
        Me.ThemePanel.Size = New System.Drawing.Size(738, 60)
        '
        'ThemeLabel
        '
        Me.ThemeLabel.Location = New System.Drawing.Point(8, 8)
        Me.ThemeLabel.Name = "ThemeLabel"
        Me.ThemeLabel.Size = New System.Drawing.Size(140, 24)
        Me.ThemeLabel.Text = "Theme"
        '
        'ThemeCombo
        '
        Me.ThemeCombo.Location = New System.Drawing.Point(154, 8)
        Me.ThemeCombo.Name = "ThemeCombo"
        Me.ThemeCombo.Size = New System.Drawing.Size(140, 24)
        '
        'ThemeNameLabel
        '
        Me.ThemeNameLabel.Location = New System.Drawing.Point(300, 8)
        Me.ThemeNameLabel.Name = "ThemeNameLabel"
        Me.ThemeNameLabel.Size = New System.Drawing.Size(140, 24)
        Me.ThemeNameLabel.Text = "Theme Name"
        '
        'ThemeNameCombo
        '
        Me.ThemeNameCombo.Location = New System.Drawing.Point(446, 8)
        Me.ThemeNameCombo.Name = "ThemeNameCombo"
        Me.ThemeNameCombo.Size = New System.Drawing.Size(140, 24)
        '
        'StatusLabel
        '
        Me.StatusLabel.Location = New System.Drawing.Point(592, 8)
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(140, 24)
        Me.StatusLabel.Text = "Status"
        '
        'GeneralTab2
        '
        Me.GeneralTab2.Location = New System.Drawing.Point(4, 22)
        Me.GeneralTab2.Name = "GeneralTab2"
        Me.GeneralTab2.Size = New System.Drawing.Size(120, 60)
        Me.GeneralTab2.AutoScroll = True
        Me.GeneralTab2.Text = "General 2"
        '
        'NetworkTab2
        '
        Me.NetworkTab2.Location = New System.Drawing.Point(4, 22)
        Me.NetworkTab2.Name = "NetworkTab2"
        Me.NetworkTab2.Size = New System.Drawing.Size(120, 60)
        Me.NetworkTab2.AutoScroll = True
        Me.NetworkTab2.Text = "Network 2"
        '
        'DisplayTab
        '
        Me.DisplayTab.Location = New System.Drawing.Point(4, 22)
        Me.DisplayTab.Name = "DisplayTab"
        Me.DisplayTab.Size = New System.Drawing.Size(120, 60)
        Me.DisplayTab.AutoScroll = True
        Me.DisplayTab.Text = "Display"
        '
        'SecurityTab
        '
        Me.SecurityTab.Location = New System.Drawing.Point(4, 22)
        Me.SecurityTab.Name = "SecurityTab"
        Me.SecurityTab.Size = New System.Drawing.Size(120, 60)
        Me.SecurityTab.AutoScroll = True
        Me.SecurityTab.Text = "Security"
        '
        'AdvancedTab
        '
        Me.AdvancedTab.Location = New System.Drawing.Point(4, 22)
        Me.AdvancedTab.Name = "AdvancedTab"
        Me.AdvancedTab.Size = New System.Drawing.Size(120, 60)
        Me.AdvancedTab.AutoScroll = True
        Me.AdvancedTab.Text = "Advanced"
        '
        'LoggingTab2
        '
        Me.LoggingTab2.Location = New System.Drawing.Point(4, 22)
        Me.LoggingTab2.Name = "LoggingTab2"
        Me.LoggingTab2.Size = New System.Drawing.Size(120, 60)
        Me.LoggingTab2.AutoScroll = True
        Me.LoggingTab2.Text = "Logging 2"
        '
        'ArchiveTab
        '
        Me.ArchiveTab.Controls.Add(Me.MainTabs2)
        Me.ArchiveTab.Location = New System.Drawing.Point(4, 22)
        Me.ArchiveTab.Name = "ArchiveTab"
        Me.ArchiveTab.Size = New System.Drawing.Size(938, 2158)
        Me.ArchiveTab.AutoScroll = True
        Me.ArchiveTab.Text = "Archive"
        '
        'MainTabs2
        '
        Me.MainTabs2.Controls.Add(Me.ReportTab)
        Me.MainTabs2.Controls.Add(Me.CacheTab)
        Me.MainTabs2.Location = New System.Drawing.Point(8, 8)
        Me.MainTabs2.Name = "MainTabs2"
        Me.MainTabs2.Size = New System.Drawing.Size(922, 2142)
        '
        'ReportTab
        '
        Me.ReportTab.Controls.Add(Me.OutputGroup)
        Me.ReportTab.Controls.Add(Me.NetworkGroup)
        Me.ReportTab.Controls.Add(Me.ProxyPanel2)
        Me.ReportTab.Controls.Add(Me.ProxyGroup2)
        Me.ReportTab.Location = New System.Drawing.Point(4, 22)
        Me.ReportTab.Name = "ReportTab"
        Me.ReportTab.Size = New System.Drawing.Size(770, 388)
        Me.ReportTab.AutoScroll = True
        Me.ReportTab.Text = "Report"
        '
        'OutputGroup
        '
        Me.OutputGroup.Controls.Add(Me.OutputPanel)
        Me.OutputGroup.Location = New System.Drawing.Point(8, 8)
        Me.OutputGroup.Name = "OutputGroup"
        Me.OutputGroup.Size = New System.Drawing.Size(754, 96)
        Me.OutputGroup.Text = "Output"
        '
        'OutputPanel
        '
        Me.OutputPanel.Controls.Add(Me.OutputFormatBox)
        Me.OutputPanel.Controls.Add(Me.OutputFormatLabel)
        Me.OutputPanel.Controls.Add(Me.OutputEncodingBox)
        Me.OutputPanel.Controls.Add(Me.OutputEncodingLabel)
        Me.OutputPanel.Controls.Add(Me.OutputPathBox)
        Me.OutputPanel.Controls.Add(Me.OutputPathLabel)
        Me.OutputPanel.Controls.Add(Me.OutputSizeLabel)
        Me.OutputPanel.Controls.Add(Me.OutputNoteLabel)
        Me.OutputPanel.Controls.Add(Me.AutoSaveCheck)
        Me.OutputPanel.Location = New System.Drawing.Point(8, 20)
        Me.OutputPanel.Name = "OutputPanel"
        Me.OutputPanel.Size = New System.Drawing.Size(738, 68)
        '
        'OutputFormatBox
        '
        Me.OutputFormatBox.Location = New System.Drawing.Point(8, 8)
        Me.OutputFormatBox.Name = "OutputFormatBox"
        Me.OutputFormatBox.Size = New System.Drawing.Size(140, 24)
        '
        'OutputFormatLabel
        '
        Me.OutputFormatLabel.Location = New System.Drawing.Point(154, 8)
        Me.OutputFormatLabel.Name = "OutputFormatLabel"
        Me.OutputFormatLabel.Size = New System.Drawing.Size(140, 24)
        Me.OutputFormatLabel.Text = "Output Format"
        '
        'OutputEncodingBox
        '
        Me.OutputEncodingBox.Location = New System.Drawing.Point(300, 8)
        Me.OutputEncodingBox.Name = "OutputEncodingBox"
        Me.OutputEncodingBox.Size = New System.Drawing.Size(140, 24)
        '
        'OutputEncodingLabel
        '
        Me.OutputEncodingLabel.Location = New System.Drawing.Point(446, 8)
        Me.OutputEncodingLabel.Name = "OutputEncodingLabel"
        Me.OutputEncodingLabel.Size = New System.Drawing.Size(140, 24)
        Me.OutputEncodingLabel.Text = "Output Encoding"
        '
        'OutputPathBox
        '
        Me.OutputPathBox.Location = New System.Drawing.Point(592, 8)
        Me.OutputPathBox.Name = "OutputPathBox"
        Me.OutputPathBox.Size = New System.Drawing.Size(140, 24)
        '
        'OutputPathLabel
        '
        Me.OutputPathLabel.Location = New System.Drawing.Point(8, 36)
        Me.OutputPathLabel.Name = "OutputPathLabel"
        Me.OutputPathLabel.Size = New System.Drawing.Size(140, 24)
        Me.OutputPathLabel.Text = "Output Path"
        '
        'OutputSizeLabel
        '
        Me.OutputSizeLabel.Location = New System.Drawing.Point(154, 36)
        Me.OutputSizeLabel.Name = "OutputSizeLabel"
        Me.OutputSizeLabel.Size = New System.Drawing.Size(140, 24)
        Me.OutputSizeLabel.Text = "Output Size"
        '
        'OutputNoteLabel
        '
        Me.OutputNoteLabel.Location = New System.Drawing.Point(300, 36)
        Me.OutputNoteLabel.Name = "OutputNoteLabel"
        Me.OutputNoteLabel.Size = New System.Drawing.Size(140, 24)
        Me.OutputNoteLabel.Text = "Output Note"
        '
        'AutoSaveCheck
        '
        Me.AutoSaveCheck.Location = New System.Drawing.Point(446, 36)
        Me.AutoSaveCheck.Name = "AutoSaveCheck"
        Me.AutoSaveCheck.Size = New System.Drawing.Size(140, 24)
        Me.AutoSaveCheck.Text = "Auto Save"
        '
        'NetworkGroup
        '
        Me.NetworkGroup.Controls.Add(Me.NetworkPanel)
        Me.NetworkGroup.Location = New System.Drawing.Point(8, 112)
        Me.NetworkGroup.Name = "NetworkGroup"
        Me.NetworkGroup.Size = New System.Drawing.Size(754, 96)
        Me.NetworkGroup.Text = "Network"
        '
        'NetworkPanel
        '
        Me.NetworkPanel.Controls.Add(Me.HostLabel2)
        Me.NetworkPanel.Controls.Add(Me.HostBox)
        Me.NetworkPanel.Controls.Add(Me.PortLabel)
        Me.NetworkPanel.Controls.Add(Me.TimeoutLabel2)
        Me.NetworkPanel.Controls.Add(Me.RetryLabel)
        Me.NetworkPanel.Controls.Add(Me.RetryBox)
        Me.NetworkPanel.Location = New System.Drawing.Point(8, 20)
        Me.NetworkPanel.Name = "NetworkPanel"
        Me.NetworkPanel.Size = New System.Drawing.Size(738, 68)
        '
        'HostLabel2
        '
        Me.HostLabel2.Location = New System.Drawing.Point(8, 8)
        Me.HostLabel2.Name = "HostLabel2"
        Me.HostLabel2.Size = New System.Drawing.Size(140, 24)
        Me.HostLabel2.Text = "Host 2"
        '
        'HostBox
        '
        Me.HostBox.Location = New System.Drawing.Point(154, 8)
        Me.HostBox.Name = "HostBox"
        Me.HostBox.Size = New System.Drawing.Size(140, 24)
        '
        'PortLabel
        '
        Me.PortLabel.Location = New System.Drawing.Point(300, 8)
        Me.PortLabel.Name = "PortLabel"
        Me.PortLabel.Size = New System.Drawing.Size(140, 24)
        Me.PortLabel.Text = "Port"
        '
        'TimeoutLabel2
        '
        Me.TimeoutLabel2.Location = New System.Drawing.Point(446, 8)
        Me.TimeoutLabel2.Name = "TimeoutLabel2"
        Me.TimeoutLabel2.Size = New System.Drawing.Size(140, 24)
        Me.TimeoutLabel2.Text = "Timeout 2"
        '
        'RetryLabel
        '
        Me.RetryLabel.Location = New System.Drawing.Point(592, 8)
        Me.RetryLabel.Name = "RetryLabel"
        Me.RetryLabel.Size = New System.Drawing.Size(140, 24)
        Me.RetryLabel.Text = "Retry"
        '
        'RetryBox
        '
        Me.RetryBox.Location = New System.Drawing.Point(8, 36)
        Me.RetryBox.Name = "RetryBox"
        Me.RetryBox.Size = New System.Drawing.Size(140, 24)
        '
        'ProxyPanel2
        '
        Me.ProxyPanel2.Controls.Add(Me.ProxyHostBox2)
        Me.ProxyPanel2.Controls.Add(Me.ProxyHostLabel2)
        Me.ProxyPanel2.Controls.Add(Me.ProxyPortLabel2)
        Me.ProxyPanel2.Controls.Add(Me.ProxyPortBox)
        Me.ProxyPanel2.Controls.Add(Me.ProxyUserLabel2)
        Me.ProxyPanel2.Controls.Add(Me.ProxyPasswordLabel)
        Me.ProxyPanel2.Location = New System.Drawing.Point(8, 216)
        Me.ProxyPanel2.Name = "ProxyPanel2"
        Me.ProxyPanel2.Size = New System.Drawing.Size(738, 68)
        '
        'ProxyHostBox2
        '
        Me.ProxyHostBox2.Location = New System.Drawing.Point(8, 8)
        Me.ProxyHostBox2.Name = "ProxyHostBox2"
        Me.ProxyHostBox2.Size = New System.Drawing.Size(140, 24)
        '
        'ProxyHostLabel2
        '
        Me.ProxyHostLabel2.Location = New System.Drawing.Point(154, 8)
        Me.ProxyHostLabel2.Name = "ProxyHostLabel2"
        Me.ProxyHostLabel2.Size = New System.Drawing.Size(140, 24)
        Me.ProxyHostLabel2.Text = "Proxy Host 2"
        '
        'ProxyPortLabel2
        '
        Me.ProxyPortLabel2.Location = New System.Drawing.Point(300, 8)
        Me.ProxyPortLabel2.Name = "ProxyPortLabel2"
        Me.ProxyPortLabel2.Size = New System.Drawing.Size(140, 24)
        Me.ProxyPortLabel2.Text = "Proxy Port 2"
        '
        'ProxyPortBox
        '
        Me.ProxyPortBox.Location = New System.Drawing.Point(446, 8)
        Me.ProxyPortBox.Name = "ProxyPortBox"
        Me.ProxyPortBox.Size = New System.Drawing.Size(140, 24)
        '
        'ProxyUserLabel2
        '
        Me.ProxyUserLabel2.Location = New System.Drawing.Point(592, 8)
        Me.ProxyUserLabel2.Name = "ProxyUserLabel2"
        Me.ProxyUserLabel2.Size = New System.Drawing.Size(140, 24)
        Me.ProxyUserLabel2.Text = "Proxy User 2"
        '
        'ProxyPasswordLabel
        '
        Me.ProxyPasswordLabel.Location = New System.Drawing.Point(8, 36)
        Me.ProxyPasswordLabel.Name = "ProxyPasswordLabel"
        Me.ProxyPasswordLabel.Size = New System.Drawing.Size(140, 24)
        Me.ProxyPasswordLabel.Text = "Proxy Password"
        '
        'ProxyGroup2
        '
        Me.ProxyGroup2.Controls.Add(Me.CacheOptionsPanel)
        Me.ProxyGroup2.Location = New System.Drawing.Point(8, 292)
        Me.ProxyGroup2.Name = "ProxyGroup2"
        Me.ProxyGroup2.Size = New System.Drawing.Size(754, 88)
        Me.ProxyGroup2.Text = "Proxy 2"
        '
        'CacheOptionsPanel
        '
        Me.CacheOptionsPanel.Controls.Add(Me.CacheModeLabel)
        Me.CacheOptionsPanel.Controls.Add(Me.CacheModeBox)
        Me.CacheOptionsPanel.Controls.Add(Me.CacheLimitLabel)
        Me.CacheOptionsPanel.Controls.Add(Me.CacheLimitBox)
        Me.CacheOptionsPanel.Controls.Add(Me.CacheTtlLabel2)
        Me.CacheOptionsPanel.Location = New System.Drawing.Point(8, 20)
        Me.CacheOptionsPanel.Name = "CacheOptionsPanel"
        Me.CacheOptionsPanel.Size = New System.Drawing.Size(738, 60)
        '
        'CacheModeLabel
        '
        Me.CacheModeLabel.Location = New System.Drawing.Point(8, 8)
        Me.CacheModeLabel.Name = "CacheModeLabel"
        Me.CacheModeLabel.Size = New System.Drawing.Size(140, 24)
        Me.CacheModeLabel.Text = "Cache Mode"
        '
        'CacheModeBox
        '
        Me.CacheModeBox.Location = New System.Drawing.Point(154, 8)
        Me.CacheModeBox.Name = "CacheModeBox"
        Me.CacheModeBox.Size = New System.Drawing.Size(140, 24)
        '
        'CacheLimitLabel
        '
        Me.CacheLimitLabel.Location = New System.Drawing.Point(300, 8)
        Me.CacheLimitLabel.Name = "CacheLimitLabel"
        Me.CacheLimitLabel.Size = New System.Drawing.Size(140, 24)
        Me.CacheLimitLabel.Text = "Cache Limit"
        '
        'CacheLimitBox
        '
        Me.CacheLimitBox.Location = New System.Drawing.Point(446, 8)
        Me.CacheLimitBox.Name = "CacheLimitBox"
        Me.CacheLimitBox.Size = New System.Drawing.Size(140, 24)
        '
        'CacheTtlLabel2
        '
        Me.CacheTtlLabel2.Location = New System.Drawing.Point(592, 8)
        Me.CacheTtlLabel2.Name = "CacheTtlLabel2"
        Me.CacheTtlLabel2.Size = New System.Drawing.Size(140, 24)
        Me.CacheTtlLabel2.Text = "Cache Ttl 2"
        '
        'CacheTab
        '
        Me.CacheTab.Controls.Add(Me.ColorGroup)
        Me.CacheTab.Controls.Add(Me.TimeGroup)
        Me.CacheTab.Controls.Add(Me.DetailTabs)
        Me.CacheTab.Location = New System.Drawing.Point(4, 22)
        Me.CacheTab.Name = "CacheTab"
        Me.CacheTab.Size = New System.Drawing.Size(914, 2112)
        Me.CacheTab.AutoScroll = True
        Me.CacheTab.Text = "Cache"
        '
        'ColorGroup
        '
        Me.ColorGroup.Controls.Add(Me.ColorPanel)
        Me.ColorGroup.Location = New System.Drawing.Point(8, 8)
        Me.ColorGroup.Name = "ColorGroup"
        Me.ColorGroup.Size = New System.Drawing.Size(754, 124)
        Me.ColorGroup.Text = "Color"
        '
        'ColorPanel
        '
        Me.ColorPanel.Controls.Add(Me.ThemeLabel2)
        Me.ColorPanel.Controls.Add(Me.ThemeBox)
        Me.ColorPanel.Controls.Add(Me.FontLabel)
        Me.ColorPanel.Controls.Add(Me.FontBox)
        Me.ColorPanel.Controls.Add(Me.FontSizeLabel)
        Me.ColorPanel.Controls.Add(Me.FontSizeBox)
        Me.ColorPanel.Controls.Add(Me.LanguageLabel)
        Me.ColorPanel.Controls.Add(Me.DateFormatLabel)
        Me.ColorPanel.Controls.Add(Me.DateFormatBox)
        Me.ColorPanel.Controls.Add(Me.TimeFormatLabel)
        Me.ColorPanel.Controls.Add(Me.TimeZoneLabel)
        Me.ColorPanel.Location = New System.Drawing.Point(8, 20)
        Me.ColorPanel.Name = "ColorPanel"
        Me.ColorPanel.Size = New System.Drawing.Size(738, 96)
        '
        'ThemeLabel2
        '
        Me.ThemeLabel2.Location = New System.Drawing.Point(8, 8)
        Me.ThemeLabel2.Name = "ThemeLabel2"
        Me.ThemeLabel2.Size = New System.Drawing.Size(140, 24)
        Me.ThemeLabel2.Text = "Theme 2"
        '
        'ThemeBox
        '
        Me.ThemeBox.Location = New System.Drawing.Point(154, 8)
        Me.ThemeBox.Name = "ThemeBox"
        Me.ThemeBox.Size = New System.Drawing.Size(140, 24)
        '
        'FontLabel
        '
        Me.FontLabel.Location = New System.Drawing.Point(300, 8)
        Me.FontLabel.Name = "FontLabel"
        Me.FontLabel.Size = New System.Drawing.Size(140, 24)
        Me.FontLabel.Text = "Font"
        '
        'FontBox
        '
        Me.FontBox.Location = New System.Drawing.Point(446, 8)
        Me.FontBox.Name = "FontBox"
        Me.FontBox.Size = New System.Drawing.Size(140, 24)
        '
        'FontSizeLabel
        '
        Me.FontSizeLabel.Location = New System.Drawing.Point(592, 8)
        Me.FontSizeLabel.Name = "FontSizeLabel"
        Me.FontSizeLabel.Size = New System.Drawing.Size(140, 24)
        Me.FontSizeLabel.Text = "Font Size"
        '
        'FontSizeBox
        '
        Me.FontSizeBox.Location = New System.Drawing.Point(8, 36)
        Me.FontSizeBox.Name = "FontSizeBox"
        Me.FontSizeBox.Size = New System.Drawing.Size(140, 24)
        '
        'LanguageLabel
        '
        Me.LanguageLabel.Location = New System.Drawing.Point(154, 36)
        Me.LanguageLabel.Name = "LanguageLabel"
        Me.LanguageLabel.Size = New System.Drawing.Size(140, 24)
        Me.LanguageLabel.Text = "Language"
        '
        'DateFormatLabel
        '
        Me.DateFormatLabel.Location = New System.Drawing.Point(300, 36)
        Me.DateFormatLabel.Name = "DateFormatLabel"
        Me.DateFormatLabel.Size = New System.Drawing.Size(140, 24)
        Me.DateFormatLabel.Text = "Date Format"
        '
        'DateFormatBox
        '
        Me.DateFormatBox.Location = New System.Drawing.Point(446, 36)
        Me.DateFormatBox.Name = "DateFormatBox"
        Me.DateFormatBox.Size = New System.Drawing.Size(140, 24)
        '
        'TimeFormatLabel
        '
        Me.TimeFormatLabel.Location = New System.Drawing.Point(592, 36)
        Me.TimeFormatLabel.Name = "TimeFormatLabel"
        Me.TimeFormatLabel.Size = New System.Drawing.Size(140, 24)
        Me.TimeFormatLabel.Text = "Time Format"
        '
        'TimeZoneLabel
        '
        Me.TimeZoneLabel.Location = New System.Drawing.Point(8, 64)
        Me.TimeZoneLabel.Name = "TimeZoneLabel"
        Me.TimeZoneLabel.Size = New System.Drawing.Size(140, 24)
        Me.TimeZoneLabel.Text = "Time Zone"
        '
        'TimeGroup
        '
        Me.TimeGroup.Controls.Add(Me.LocaleGroup)
        Me.TimeGroup.Location = New System.Drawing.Point(8, 140)
        Me.TimeGroup.Name = "TimeGroup"
        Me.TimeGroup.Size = New System.Drawing.Size(608, 88)
        Me.TimeGroup.Text = "Time"
        '
        'LocaleGroup
        '
        Me.LocaleGroup.Controls.Add(Me.LocaleLabel)
        Me.LocaleGroup.Controls.Add(Me.RegionLabel)
        Me.LocaleGroup.Controls.Add(Me.RegionBox)
        Me.LocaleGroup.Controls.Add(Me.LanguageBox)
        Me.LocaleGroup.Location = New System.Drawing.Point(8, 20)
        Me.LocaleGroup.Name = "LocaleGroup"
        Me.LocaleGroup.Size = New System.Drawing.Size(592, 60)
        Me.LocaleGroup.Text = "Locale"
        '
        'LocaleLabel
        '
        Me.LocaleLabel.Location = New System.Drawing.Point(8, 20)
        Me.LocaleLabel.Name = "LocaleLabel"
        Me.LocaleLabel.Size = New System.Drawing.Size(140, 24)
        Me.LocaleLabel.Text = "Locale"
        '
        'RegionLabel
        '
        Me.RegionLabel.Location = New System.Drawing.Point(154, 20)
        Me.RegionLabel.Name = "RegionLabel"
        Me.RegionLabel.Size = New System.Drawing.Size(140, 24)
        Me.RegionLabel.Text = "Region"
        '
        'RegionBox
        '
        Me.RegionBox.Location = New System.Drawing.Point(300, 20)
        Me.RegionBox.Name = "RegionBox"
        Me.RegionBox.Size = New System.Drawing.Size(140, 24)
        '
        'LanguageBox
        '
        Me.LanguageBox.Location = New System.Drawing.Point(446, 20)
        Me.LanguageBox.Name = "LanguageBox"
        Me.LanguageBox.Size = New System.Drawing.Size(140, 24)
        '
        'DetailTabs
        '
        Me.DetailTabs.Controls.Add(Me.InputTab)
        Me.DetailTabs.Controls.Add(Me.DefaultPage)
        Me.DetailTabs.Controls.Add(Me.Page2)
        Me.DetailTabs.Location = New System.Drawing.Point(8, 236)
        Me.DetailTabs.Name = "DetailTabs"
        Me.DetailTabs.Size = New System.Drawing.Size(898, 1868)
        '
        'InputTab
        '
        Me.InputTab.Controls.Add(Me.KeyboardGroup)
        Me.InputTab.Controls.Add(Me.ExportPanel)
        Me.InputTab.Controls.Add(Me.Group1)
        Me.InputTab.Location = New System.Drawing.Point(4, 22)
        Me.InputTab.Name = "InputTab"
        Me.InputTab.Size = New System.Drawing.Size(770, 312)
        Me.InputTab.AutoScroll = True
        Me.InputTab.Text = "Input"
        '
        'KeyboardGroup
        '
        Me.KeyboardGroup.Controls.Add(Me.KeyboardPanel)
        Me.KeyboardGroup.Location = New System.Drawing.Point(8, 8)
        Me.KeyboardGroup.Name = "KeyboardGroup"
        Me.KeyboardGroup.Size = New System.Drawing.Size(754, 96)
        Me.KeyboardGroup.Text = "Keyboard"
        '
        'KeyboardPanel
        '
        Me.KeyboardPanel.Controls.Add(Me.ShortcutLabel)
        Me.KeyboardPanel.Controls.Add(Me.ShortcutBox)
        Me.KeyboardPanel.Controls.Add(Me.MacroLabel)
        Me.KeyboardPanel.Controls.Add(Me.ExportLabel)
        Me.KeyboardPanel.Controls.Add(Me.ImportLabel)
        Me.KeyboardPanel.Controls.Add(Me.ImportPathBox)
        Me.KeyboardPanel.Location = New System.Drawing.Point(8, 20)
        Me.KeyboardPanel.Name = "KeyboardPanel"
        Me.KeyboardPanel.Size = New System.Drawing.Size(738, 68)
        '
        'ShortcutLabel
        '
        Me.ShortcutLabel.Location = New System.Drawing.Point(8, 8)
        Me.ShortcutLabel.Name = "ShortcutLabel"
        Me.ShortcutLabel.Size = New System.Drawing.Size(140, 24)
        Me.ShortcutLabel.Text = "Shortcut"
        '
        'ShortcutBox
        '
        Me.ShortcutBox.Location = New System.Drawing.Point(154, 8)
        Me.ShortcutBox.Name = "ShortcutBox"
        Me.ShortcutBox.Size = New System.Drawing.Size(140, 24)
        '
        'MacroLabel
        '
        Me.MacroLabel.Location = New System.Drawing.Point(300, 8)
        Me.MacroLabel.Name = "MacroLabel"
        Me.MacroLabel.Size = New System.Drawing.Size(140, 24)
        Me.MacroLabel.Text = "Macro"
        '
        'ExportLabel
        '
        Me.ExportLabel.Location = New System.Drawing.Point(446, 8)
        Me.ExportLabel.Name = "ExportLabel"
        Me.ExportLabel.Size = New System.Drawing.Size(140, 24)
        Me.ExportLabel.Text = "Export"
        '
        'ImportLabel
        '
        Me.ImportLabel.Location = New System.Drawing.Point(592, 8)
        Me.ImportLabel.Name = "ImportLabel"
        Me.ImportLabel.Size = New System.Drawing.Size(140, 24)
        Me.ImportLabel.Text = "Import"
        '
        'ImportPathBox
        '
        Me.ImportPathBox.Location = New System.Drawing.Point(8, 36)
        Me.ImportPathBox.Name = "ImportPathBox"
        Me.ImportPathBox.Size = New System.Drawing.Size(140, 24)
        '
        'ExportPanel
        '
        Me.ExportPanel.Controls.Add(Me.ExportPathBox)
        Me.ExportPanel.Controls.Add(Me.ExportPathLabel)
        Me.ExportPanel.Controls.Add(Me.ExportFormatLabel)
        Me.ExportPanel.Controls.Add(Me.ExportFormatBox)
        Me.ExportPanel.Controls.Add(Me.BackupLabel)
        Me.ExportPanel.Controls.Add(Me.RestoreLabel)
        Me.ExportPanel.Controls.Add(Me.ValueTextBox1)
        Me.ExportPanel.Controls.Add(Me.CaptionLabel1)
        Me.ExportPanel.Controls.Add(Me.CaptionLabel2)
        Me.ExportPanel.Controls.Add(Me.ValueTextBox2)
        Me.ExportPanel.Controls.Add(Me.CaptionLabel3)
        Me.ExportPanel.Controls.Add(Me.CaptionLabel4)
        Me.ExportPanel.Location = New System.Drawing.Point(8, 112)
        Me.ExportPanel.Name = "ExportPanel"
        Me.ExportPanel.Size = New System.Drawing.Size(738, 96)
        '
        'ExportPathBox
        '
        Me.ExportPathBox.Location = New System.Drawing.Point(8, 8)
        Me.ExportPathBox.Name = "ExportPathBox"
        Me.ExportPathBox.Size = New System.Drawing.Size(140, 24)
        '
        'ExportPathLabel
        '
        Me.ExportPathLabel.Location = New System.Drawing.Point(154, 8)
        Me.ExportPathLabel.Name = "ExportPathLabel"
        Me.ExportPathLabel.Size = New System.Drawing.Size(140, 24)
        Me.ExportPathLabel.Text = "Export Path"
        '
        'ExportFormatLabel
        '
        Me.ExportFormatLabel.Location = New System.Drawing.Point(300, 8)
        Me.ExportFormatLabel.Name = "ExportFormatLabel"
        Me.ExportFormatLabel.Size = New System.Drawing.Size(140, 24)
        Me.ExportFormatLabel.Text = "Export Format"
        '
        'ExportFormatBox
        '
        Me.ExportFormatBox.Location = New System.Drawing.Point(446, 8)
        Me.ExportFormatBox.Name = "ExportFormatBox"
        Me.ExportFormatBox.Size = New System.Drawing.Size(140, 24)
        '
        'BackupLabel
        '
        Me.BackupLabel.Location = New System.Drawing.Point(592, 8)
        Me.BackupLabel.Name = "BackupLabel"
        Me.BackupLabel.Size = New System.Drawing.Size(140, 24)
        Me.BackupLabel.Text = "Backup"
        '
        'RestoreLabel
        '
        Me.RestoreLabel.Location = New System.Drawing.Point(8, 36)
        Me.RestoreLabel.Name = "RestoreLabel"
        Me.RestoreLabel.Size = New System.Drawing.Size(140, 24)
        Me.RestoreLabel.Text = "Restore"
        '
        'ValueTextBox1
        '
        Me.ValueTextBox1.Location = New System.Drawing.Point(154, 36)
        Me.ValueTextBox1.Name = "ValueTextBox1"
        Me.ValueTextBox1.Size = New System.Drawing.Size(140, 24)
        '
        'CaptionLabel1
        '
        Me.CaptionLabel1.Location = New System.Drawing.Point(300, 36)
        Me.CaptionLabel1.Name = "CaptionLabel1"
        Me.CaptionLabel1.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel1.Text = "Caption 1"
        '
        'CaptionLabel2
        '
        Me.CaptionLabel2.Location = New System.Drawing.Point(446, 36)
        Me.CaptionLabel2.Name = "CaptionLabel2"
        Me.CaptionLabel2.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel2.Text = "Caption 2"
        '
        'ValueTextBox2
        '
        Me.ValueTextBox2.Location = New System.Drawing.Point(592, 36)
        Me.ValueTextBox2.Name = "ValueTextBox2"
        Me.ValueTextBox2.Size = New System.Drawing.Size(140, 24)
        '
        'CaptionLabel3
        '
        Me.CaptionLabel3.Location = New System.Drawing.Point(8, 64)
        Me.CaptionLabel3.Name = "CaptionLabel3"
        Me.CaptionLabel3.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel3.Text = "Caption 3"
        '
        'CaptionLabel4
        '
        Me.CaptionLabel4.Location = New System.Drawing.Point(154, 64)
        Me.CaptionLabel4.Name = "CaptionLabel4"
        Me.CaptionLabel4.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel4.Text = "Caption 4"
        '
        'Group1
        '
        Me.Group1.Controls.Add(Me.Section1)
        Me.Group1.Location = New System.Drawing.Point(8, 216)
        Me.Group1.Name = "Group1"
        Me.Group1.Size = New System.Drawing.Size(754, 88)
        Me.Group1.Text = "1"
        '
        'Section1
        '
        Me.Section1.Controls.Add(Me.CaptionLabel5)
        Me.Section1.Controls.Add(Me.Choice1)
        Me.Section1.Controls.Add(Me.CaptionLabel6)
        Me.Section1.Controls.Add(Me.Choice2)
        Me.Section1.Controls.Add(Me.CaptionLabel7)
        Me.Section1.Location = New System.Drawing.Point(8, 20)
        Me.Section1.Name = "Section1"
        Me.Section1.Size = New System.Drawing.Size(738, 60)
        '
        'CaptionLabel5
        '
        Me.CaptionLabel5.Location = New System.Drawing.Point(8, 8)
        Me.CaptionLabel5.Name = "CaptionLabel5"
        Me.CaptionLabel5.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel5.Text = "Caption 5"
        '
        'Choice1
        '
        Me.Choice1.Location = New System.Drawing.Point(154, 8)
        Me.Choice1.Name = "Choice1"
        Me.Choice1.Size = New System.Drawing.Size(140, 24)
        '
        'CaptionLabel6
        '
        Me.CaptionLabel6.Location = New System.Drawing.Point(300, 8)
        Me.CaptionLabel6.Name = "CaptionLabel6"
        Me.CaptionLabel6.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel6.Text = "Caption 6"
        '
        'Choice2
        '
        Me.Choice2.Location = New System.Drawing.Point(446, 8)
        Me.Choice2.Name = "Choice2"
        Me.Choice2.Size = New System.Drawing.Size(140, 24)
        '
        'CaptionLabel7
        '
        Me.CaptionLabel7.Location = New System.Drawing.Point(592, 8)
        Me.CaptionLabel7.Name = "CaptionLabel7"
        Me.CaptionLabel7.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel7.Text = "Caption 7"
        '
        'DefaultPage
        '
        Me.DefaultPage.Controls.Add(Me.Group2)
        Me.DefaultPage.Controls.Add(Me.Group3)
        Me.DefaultPage.Location = New System.Drawing.Point(4, 22)
        Me.DefaultPage.Name = "DefaultPage"
        Me.DefaultPage.Size = New System.Drawing.Size(770, 272)
        Me.DefaultPage.AutoScroll = True
        Me.DefaultPage.Text = "Default Page"
        '
        'Group2
        '
        Me.Group2.Controls.Add(Me.Section2)
        Me.Group2.Location = New System.Drawing.Point(8, 8)
        Me.Group2.Name = "Group2"
        Me.Group2.Size = New System.Drawing.Size(754, 96)
        Me.Group2.Text = "2"
        '
        'Section2
        '
        Me.Section2.Controls.Add(Me.Choice3)
        Me.Section2.Controls.Add(Me.ValueTextBox3)
        Me.Section2.Controls.Add(Me.CaptionLabel8)
        Me.Section2.Controls.Add(Me.CaptionLabel9)
        Me.Section2.Controls.Add(Me.ValueTextBox4)
        Me.Section2.Controls.Add(Me.CaptionLabel10)
        Me.Section2.Controls.Add(Me.CaptionLabel11)
        Me.Section2.Location = New System.Drawing.Point(8, 20)
        Me.Section2.Name = "Section2"
        Me.Section2.Size = New System.Drawing.Size(738, 68)
        '
        'Choice3
        '
        Me.Choice3.Location = New System.Drawing.Point(8, 8)
        Me.Choice3.Name = "Choice3"
        Me.Choice3.Size = New System.Drawing.Size(140, 24)
        '
        'ValueTextBox3
        '
        Me.ValueTextBox3.Location = New System.Drawing.Point(154, 8)
        Me.ValueTextBox3.Name = "ValueTextBox3"
        Me.ValueTextBox3.Size = New System.Drawing.Size(140, 24)
        '
        'CaptionLabel8
        '
        Me.CaptionLabel8.Location = New System.Drawing.Point(300, 8)
        Me.CaptionLabel8.Name = "CaptionLabel8"
        Me.CaptionLabel8.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel8.Text = "Caption 8"
        '
        'CaptionLabel9
        '
        Me.CaptionLabel9.Location = New System.Drawing.Point(446, 8)
        Me.CaptionLabel9.Name = "CaptionLabel9"
        Me.CaptionLabel9.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel9.Text = "Caption 9"
        '
        'ValueTextBox4
        '
        Me.ValueTextBox4.Location = New System.Drawing.Point(592, 8)
        Me.ValueTextBox4.Name = "ValueTextBox4"
        Me.ValueTextBox4.Size = New System.Drawing.Size(140, 24)
        '
        'CaptionLabel10
        '
        Me.CaptionLabel10.Location = New System.Drawing.Point(8, 36)
        Me.CaptionLabel10.Name = "CaptionLabel10"
        Me.CaptionLabel10.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel10.Text = "Caption 10"
        '
        'CaptionLabel11
        '
        Me.CaptionLabel11.Location = New System.Drawing.Point(154, 36)
        Me.CaptionLabel11.Name = "CaptionLabel11"
        Me.CaptionLabel11.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel11.Text = "Caption 11"
        '
        'Group3
        '
        Me.Group3.Controls.Add(Me.Section3)
        Me.Group3.Location = New System.Drawing.Point(8, 112)
        Me.Group3.Name = "Group3"
        Me.Group3.Size = New System.Drawing.Size(754, 152)
        Me.Group3.Text = "3"
        '
        'Section3
        '
        Me.Section3.Controls.Add(Me.Toggle1)
        Me.Section3.Controls.Add(Me.ValueTextBox5)
        Me.Section3.Controls.Add(Me.CaptionLabel12)
        Me.Section3.Controls.Add(Me.CaptionLabel13)
        Me.Section3.Controls.Add(Me.CaptionLabel14)
        Me.Section3.Controls.Add(Me.Choice4)
        Me.Section3.Controls.Add(Me.CaptionLabel15)
        Me.Section3.Controls.Add(Me.Choice5)
        Me.Section3.Controls.Add(Me.CaptionLabel16)
        Me.Section3.Controls.Add(Me.Toggle2)
        Me.Section3.Controls.Add(Me.Choice6)
        Me.Section3.Controls.Add(Me.CaptionLabel17)
        Me.Section3.Controls.Add(Me.Choice7)
        Me.Section3.Controls.Add(Me.CaptionLabel18)
        Me.Section3.Controls.Add(Me.CaptionLabel19)
        Me.Section3.Controls.Add(Me.ValueTextBox6)
        Me.Section3.Controls.Add(Me.CaptionLabel20)
        Me.Section3.Controls.Add(Me.CaptionLabel21)
        Me.Section3.Location = New System.Drawing.Point(8, 20)
        Me.Section3.Name = "Section3"
        Me.Section3.Size = New System.Drawing.Size(738, 124)
        '
        'Toggle1
        '
        Me.Toggle1.Location = New System.Drawing.Point(8, 8)
        Me.Toggle1.Name = "Toggle1"
        Me.Toggle1.Size = New System.Drawing.Size(140, 24)
        Me.Toggle1.Text = "Toggle1"
        '
        'ValueTextBox5
        '
        Me.ValueTextBox5.Location = New System.Drawing.Point(154, 8)
        Me.ValueTextBox5.Name = "ValueTextBox5"
        Me.ValueTextBox5.Size = New System.Drawing.Size(140, 24)
        '
        'CaptionLabel12
        '
        Me.CaptionLabel12.Location = New System.Drawing.Point(300, 8)
        Me.CaptionLabel12.Name = "CaptionLabel12"
        Me.CaptionLabel12.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel12.Text = "Caption 12"
        '
        'CaptionLabel13
        '
        Me.CaptionLabel13.Location = New System.Drawing.Point(446, 8)
        Me.CaptionLabel13.Name = "CaptionLabel13"
        Me.CaptionLabel13.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel13.Text = "Caption 13"
        '
        'CaptionLabel14
        '
        Me.CaptionLabel14.Location = New System.Drawing.Point(592, 8)
        Me.CaptionLabel14.Name = "CaptionLabel14"
        Me.CaptionLabel14.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel14.Text = "Caption 14"
        '
        'Choice4
        '
        Me.Choice4.Location = New System.Drawing.Point(8, 36)
        Me.Choice4.Name = "Choice4"
        Me.Choice4.Size = New System.Drawing.Size(140, 24)
        '
        'CaptionLabel15
        '
        Me.CaptionLabel15.Location = New System.Drawing.Point(154, 36)
        Me.CaptionLabel15.Name = "CaptionLabel15"
        Me.CaptionLabel15.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel15.Text = "Caption 15"
        '
        'Choice5
        '
        Me.Choice5.Location = New System.Drawing.Point(300, 36)
        Me.Choice5.Name = "Choice5"
        Me.Choice5.Size = New System.Drawing.Size(140, 24)
        '
        'CaptionLabel16
        '
        Me.CaptionLabel16.Location = New System.Drawing.Point(446, 36)
        Me.CaptionLabel16.Name = "CaptionLabel16"
        Me.CaptionLabel16.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel16.Text = "Caption 16"
        '
        'Toggle2
        '
        Me.Toggle2.Location = New System.Drawing.Point(592, 36)
        Me.Toggle2.Name = "Toggle2"
        Me.Toggle2.Size = New System.Drawing.Size(140, 24)
        Me.Toggle2.Text = "Toggle2"
        '
        'Choice6
        '
        Me.Choice6.Location = New System.Drawing.Point(8, 64)
        Me.Choice6.Name = "Choice6"
        Me.Choice6.Size = New System.Drawing.Size(140, 24)
        '
        'CaptionLabel17
        '
        Me.CaptionLabel17.Location = New System.Drawing.Point(154, 64)
        Me.CaptionLabel17.Name = "CaptionLabel17"
        Me.CaptionLabel17.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel17.Text = "Caption 17"
        '
        'Choice7
        '
        Me.Choice7.Location = New System.Drawing.Point(300, 64)
        Me.Choice7.Name = "Choice7"
        Me.Choice7.Size = New System.Drawing.Size(140, 24)
        '
        'CaptionLabel18
        '
        Me.CaptionLabel18.Location = New System.Drawing.Point(446, 64)
        Me.CaptionLabel18.Name = "CaptionLabel18"
        Me.CaptionLabel18.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel18.Text = "Caption 18"
        '
        'CaptionLabel19
        '
        Me.CaptionLabel19.Location = New System.Drawing.Point(592, 64)
        Me.CaptionLabel19.Name = "CaptionLabel19"
        Me.CaptionLabel19.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel19.Text = "Caption 19"
        '
        'ValueTextBox6
        '
        Me.ValueTextBox6.Location = New System.Drawing.Point(8, 92)
        Me.ValueTextBox6.Name = "ValueTextBox6"
        Me.ValueTextBox6.Size = New System.Drawing.Size(140, 24)
        '
        'CaptionLabel20
        '
        Me.CaptionLabel20.Location = New System.Drawing.Point(154, 92)
        Me.CaptionLabel20.Name = "CaptionLabel20"
        Me.CaptionLabel20.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel20.Text = "Caption 20"
        '
        'CaptionLabel21
        '
        Me.CaptionLabel21.Location = New System.Drawing.Point(300, 92)
        Me.CaptionLabel21.Name = "CaptionLabel21"
        Me.CaptionLabel21.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel21.Text = "Caption 21"
        '
        'Page2
        '
        Me.Page2.Controls.Add(Me.Group4)
        Me.Page2.Controls.Add(Me.Tabs)
        Me.Page2.Location = New System.Drawing.Point(4, 22)
        Me.Page2.Name = "Page2"
        Me.Page2.Size = New System.Drawing.Size(890, 1838)
        Me.Page2.AutoScroll = True
        Me.Page2.Text = "Page2"
        '
        'Group4
        '
        Me.Group4.Controls.Add(Me.Section4)
        Me.Group4.Location = New System.Drawing.Point(8, 8)
        Me.Group4.Name = "Group4"
        Me.Group4.Size = New System.Drawing.Size(754, 124)
        Me.Group4.Text = "4"
        '
        'Section4
        '
        Me.Section4.Controls.Add(Me.Choice8)
        Me.Section4.Controls.Add(Me.CaptionLabel22)
        Me.Section4.Controls.Add(Me.Choice9)
        Me.Section4.Controls.Add(Me.CaptionLabel23)
        Me.Section4.Controls.Add(Me.ValueTextBox7)
        Me.Section4.Controls.Add(Me.CaptionLabel24)
        Me.Section4.Controls.Add(Me.CaptionLabel25)
        Me.Section4.Controls.Add(Me.CaptionLabel26)
        Me.Section4.Controls.Add(Me.Toggle3)
        Me.Section4.Controls.Add(Me.Toggle4)
        Me.Section4.Controls.Add(Me.ValueTextBox8)
        Me.Section4.Controls.Add(Me.CaptionLabel27)
        Me.Section4.Controls.Add(Me.CaptionLabel28)
        Me.Section4.Controls.Add(Me.ValueTextBox9)
        Me.Section4.Controls.Add(Me.CaptionLabel29)
        Me.Section4.Location = New System.Drawing.Point(8, 20)
        Me.Section4.Name = "Section4"
        Me.Section4.Size = New System.Drawing.Size(738, 96)
        '
        'Choice8
        '
        Me.Choice8.Location = New System.Drawing.Point(8, 8)
        Me.Choice8.Name = "Choice8"
        Me.Choice8.Size = New System.Drawing.Size(140, 24)
        '
        'CaptionLabel22
        '
        Me.CaptionLabel22.Location = New System.Drawing.Point(154, 8)
        Me.CaptionLabel22.Name = "CaptionLabel22"
        Me.CaptionLabel22.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel22.Text = "Caption 22"
        '
        'Choice9
        '
        Me.Choice9.Location = New System.Drawing.Point(300, 8)
        Me.Choice9.Name = "Choice9"
        Me.Choice9.Size = New System.Drawing.Size(140, 24)
        '
        'CaptionLabel23
        '
        Me.CaptionLabel23.Location = New System.Drawing.Point(446, 8)
        Me.CaptionLabel23.Name = "CaptionLabel23"
        Me.CaptionLabel23.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel23.Text = "Caption 23"
        '
        'ValueTextBox7
        '
        Me.ValueTextBox7.Location = New System.Drawing.Point(592, 8)
        Me.ValueTextBox7.Name = "ValueTextBox7"
        Me.ValueTextBox7.Size = New System.Drawing.Size(140, 24)
        '
        'CaptionLabel24
        '
        Me.CaptionLabel24.Location = New System.Drawing.Point(8, 36)
        Me.CaptionLabel24.Name = "CaptionLabel24"
        Me.CaptionLabel24.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel24.Text = "Caption 24"
        '
        'CaptionLabel25
        '
        Me.CaptionLabel25.Location = New System.Drawing.Point(154, 36)
        Me.CaptionLabel25.Name = "CaptionLabel25"
        Me.CaptionLabel25.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel25.Text = "Caption 25"
        '
        'CaptionLabel26
        '
        Me.CaptionLabel26.Location = New System.Drawing.Point(300, 36)
        Me.CaptionLabel26.Name = "CaptionLabel26"
        Me.CaptionLabel26.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel26.Text = "Caption 26"
        '
        'Toggle3
        '
        Me.Toggle3.Location = New System.Drawing.Point(446, 36)
        Me.Toggle3.Name = "Toggle3"
        Me.Toggle3.Size = New System.Drawing.Size(140, 24)
        Me.Toggle3.Text = "Toggle3"
        '
        'Toggle4
        '
        Me.Toggle4.Location = New System.Drawing.Point(592, 36)
        Me.Toggle4.Name = "Toggle4"
        Me.Toggle4.Size = New System.Drawing.Size(140, 24)
        Me.Toggle4.Text = "Toggle4"
        '
        'ValueTextBox8
        '
        Me.ValueTextBox8.Location = New System.Drawing.Point(8, 64)
        Me.ValueTextBox8.Name = "ValueTextBox8"
        Me.ValueTextBox8.Size = New System.Drawing.Size(140, 24)
        '
        'CaptionLabel27
        '
        Me.CaptionLabel27.Location = New System.Drawing.Point(154, 64)
        Me.CaptionLabel27.Name = "CaptionLabel27"
        Me.CaptionLabel27.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel27.Text = "Caption 27"
        '
        'CaptionLabel28
        '
        Me.CaptionLabel28.Location = New System.Drawing.Point(300, 64)
        Me.CaptionLabel28.Name = "CaptionLabel28"
        Me.CaptionLabel28.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel28.Text = "Caption 28"
        '
        'ValueTextBox9
        '
        Me.ValueTextBox9.Location = New System.Drawing.Point(446, 64)
        Me.ValueTextBox9.Name = "ValueTextBox9"
        Me.ValueTextBox9.Size = New System.Drawing.Size(140, 24)
        '
        'CaptionLabel29
        '
        Me.CaptionLabel29.Location = New System.Drawing.Point(592, 64)
        Me.CaptionLabel29.Name = "CaptionLabel29"
        Me.CaptionLabel29.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel29.Text = "Caption 29"
        '
        'Tabs
        '
        Me.Tabs.Controls.Add(Me.Page3)
        Me.Tabs.Controls.Add(Me.TabPage1)
        Me.Tabs.Controls.Add(Me.TabPage2)
        Me.Tabs.Location = New System.Drawing.Point(8, 140)
        Me.Tabs.Name = "Tabs"
        Me.Tabs.Size = New System.Drawing.Size(874, 1690)
        '
        'Page3
        '
        Me.Page3.Controls.Add(Me.Group5)
        Me.Page3.Controls.Add(Me.Section6)
        Me.Page3.Controls.Add(Me.Group6)
        Me.Page3.Location = New System.Drawing.Point(4, 22)
        Me.Page3.Name = "Page3"
        Me.Page3.Size = New System.Drawing.Size(770, 284)
        Me.Page3.AutoScroll = True
        Me.Page3.Text = "Page3"
        '
        'Group5
        '
        Me.Group5.Controls.Add(Me.Section5)
        Me.Group5.Location = New System.Drawing.Point(8, 8)
        Me.Group5.Name = "Group5"
        Me.Group5.Size = New System.Drawing.Size(754, 96)
        Me.Group5.Text = "5"
        '
        'Section5
        '
        Me.Section5.Controls.Add(Me.CaptionLabel30)
        Me.Section5.Controls.Add(Me.ValueTextBox10)
        Me.Section5.Controls.Add(Me.CaptionLabel31)
        Me.Section5.Controls.Add(Me.CaptionLabel32)
        Me.Section5.Controls.Add(Me.CaptionLabel33)
        Me.Section5.Controls.Add(Me.ValueTextBox11)
        Me.Section5.Location = New System.Drawing.Point(8, 20)
        Me.Section5.Name = "Section5"
        Me.Section5.Size = New System.Drawing.Size(738, 68)
        '
        'CaptionLabel30
        '
        Me.CaptionLabel30.Location = New System.Drawing.Point(8, 8)
        Me.CaptionLabel30.Name = "CaptionLabel30"
        Me.CaptionLabel30.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel30.Text = "Caption 30"
        '
        'ValueTextBox10
        '
        Me.ValueTextBox10.Location = New System.Drawing.Point(154, 8)
        Me.ValueTextBox10.Name = "ValueTextBox10"
        Me.ValueTextBox10.Size = New System.Drawing.Size(140, 24)
        '
        'CaptionLabel31
        '
        Me.CaptionLabel31.Location = New System.Drawing.Point(300, 8)
        Me.CaptionLabel31.Name = "CaptionLabel31"
        Me.CaptionLabel31.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel31.Text = "Caption 31"
        '
        'CaptionLabel32
        '
        Me.CaptionLabel32.Location = New System.Drawing.Point(446, 8)
        Me.CaptionLabel32.Name = "CaptionLabel32"
        Me.CaptionLabel32.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel32.Text = "Caption 32"
        '
        'CaptionLabel33
        '
        Me.CaptionLabel33.Location = New System.Drawing.Point(592, 8)
        Me.CaptionLabel33.Name = "CaptionLabel33"
        Me.CaptionLabel33.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel33.Text = "Caption 33"
        '
        'ValueTextBox11
        '
        Me.ValueTextBox11.Location = New System.Drawing.Point(8, 36)
        Me.ValueTextBox11.Name = "ValueTextBox11"
        Me.ValueTextBox11.Size = New System.Drawing.Size(140, 24)
        '
        'Section6
        '
        Me.Section6.Controls.Add(Me.ValueTextBox12)
        Me.Section6.Controls.Add(Me.CaptionLabel34)
        Me.Section6.Controls.Add(Me.CaptionLabel35)
        Me.Section6.Controls.Add(Me.ValueTextBox13)
        Me.Section6.Controls.Add(Me.CaptionLabel36)
        Me.Section6.Controls.Add(Me.CaptionLabel37)
        Me.Section6.Location = New System.Drawing.Point(8, 112)
        Me.Section6.Name = "Section6"
        Me.Section6.Size = New System.Drawing.Size(738, 68)
        '
        'ValueTextBox12
        '
        Me.ValueTextBox12.Location = New System.Drawing.Point(8, 8)
        Me.ValueTextBox12.Name = "ValueTextBox12"
        Me.ValueTextBox12.Size = New System.Drawing.Size(140, 24)
        '
        'CaptionLabel34
        '
        Me.CaptionLabel34.Location = New System.Drawing.Point(154, 8)
        Me.CaptionLabel34.Name = "CaptionLabel34"
        Me.CaptionLabel34.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel34.Text = "Caption 34"
        '
        'CaptionLabel35
        '
        Me.CaptionLabel35.Location = New System.Drawing.Point(300, 8)
        Me.CaptionLabel35.Name = "CaptionLabel35"
        Me.CaptionLabel35.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel35.Text = "Caption 35"
        '
        'ValueTextBox13
        '
        Me.ValueTextBox13.Location = New System.Drawing.Point(446, 8)
        Me.ValueTextBox13.Name = "ValueTextBox13"
        Me.ValueTextBox13.Size = New System.Drawing.Size(140, 24)
        '
        'CaptionLabel36
        '
        Me.CaptionLabel36.Location = New System.Drawing.Point(592, 8)
        Me.CaptionLabel36.Name = "CaptionLabel36"
        Me.CaptionLabel36.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel36.Text = "Caption 36"
        '
        'CaptionLabel37
        '
        Me.CaptionLabel37.Location = New System.Drawing.Point(8, 36)
        Me.CaptionLabel37.Name = "CaptionLabel37"
        Me.CaptionLabel37.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel37.Text = "Caption 37"
        '
        'Group6
        '
        Me.Group6.Controls.Add(Me.Section7)
        Me.Group6.Location = New System.Drawing.Point(8, 188)
        Me.Group6.Name = "Group6"
        Me.Group6.Size = New System.Drawing.Size(754, 88)
        Me.Group6.Text = "6"
        '
        'Section7
        '
        Me.Section7.Controls.Add(Me.Label1)
        Me.Section7.Controls.Add(Me.ComboBox1)
        Me.Section7.Controls.Add(Me.Label2)
        Me.Section7.Controls.Add(Me.ComboBox2)
        Me.Section7.Controls.Add(Me.Label3)
        Me.Section7.Location = New System.Drawing.Point(8, 20)
        Me.Section7.Name = "Section7"
        Me.Section7.Size = New System.Drawing.Size(738, 60)
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(140, 24)
        Me.Label1.Text = "1"
        '
        'ComboBox1
        '
        Me.ComboBox1.Location = New System.Drawing.Point(154, 8)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(140, 24)
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(300, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(140, 24)
        Me.Label2.Text = "2"
        '
        'ComboBox2
        '
        Me.ComboBox2.Location = New System.Drawing.Point(446, 8)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(140, 24)
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(592, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(140, 24)
        Me.Label3.Text = "3"
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Controls.Add(Me.Panel2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(770, 312)
        Me.TabPage1.AutoScroll = True
        Me.TabPage1.Text = "1"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Panel1)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(754, 152)
        Me.GroupBox1.Text = "1"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.TextBox1)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.ComboBox3)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.ComboBox4)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Controls.Add(Me.ComboBox5)
        Me.Panel1.Controls.Add(Me.TextBox2)
        Me.Panel1.Controls.Add(Me.Label9)
        Me.Panel1.Controls.Add(Me.Label10)
        Me.Panel1.Controls.Add(Me.TextBox3)
        Me.Panel1.Controls.Add(Me.Label11)
        Me.Panel1.Controls.Add(Me.Label12)
        Me.Panel1.Controls.Add(Me.CheckBox1)
        Me.Panel1.Location = New System.Drawing.Point(8, 20)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(738, 124)
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(8, 8)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(140, 24)
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(154, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(140, 24)
        Me.Label4.Text = "4"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(300, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(140, 24)
        Me.Label5.Text = "5"
        '
        'ComboBox3
        '
        Me.ComboBox3.Location = New System.Drawing.Point(446, 8)
        Me.ComboBox3.Name = "ComboBox3"
        Me.ComboBox3.Size = New System.Drawing.Size(140, 24)
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(592, 8)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(140, 24)
        Me.Label6.Text = "6"
        '
        'ComboBox4
        '
        Me.ComboBox4.Location = New System.Drawing.Point(8, 36)
        Me.ComboBox4.Name = "ComboBox4"
        Me.ComboBox4.Size = New System.Drawing.Size(140, 24)
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(154, 36)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(140, 24)
        Me.Label7.Text = "7"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(300, 36)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(140, 24)
        Me.Label8.Text = "8"
        '
        'ComboBox5
        '
        Me.ComboBox5.Location = New System.Drawing.Point(446, 36)
        Me.ComboBox5.Name = "ComboBox5"
        Me.ComboBox5.Size = New System.Drawing.Size(140, 24)
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(592, 36)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(140, 24)
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(8, 64)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(140, 24)
        Me.Label9.Text = "9"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(154, 64)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(140, 24)
        Me.Label10.Text = "10"
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(300, 64)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(140, 24)
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(446, 64)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(140, 24)
        Me.Label11.Text = "11"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(592, 64)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(140, 24)
        Me.Label12.Text = "12"
        '
        'CheckBox1
        '
        Me.CheckBox1.Location = New System.Drawing.Point(8, 92)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(140, 24)
        Me.CheckBox1.Text = "1"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CheckBox2)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 168)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(154, 60)
        Me.GroupBox2.Text = "2"
        '
        'CheckBox2
        '
        Me.CheckBox2.Location = New System.Drawing.Point(8, 20)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(140, 24)
        Me.CheckBox2.Text = "2"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.TextBox4)
        Me.Panel2.Controls.Add(Me.Label13)
        Me.Panel2.Controls.Add(Me.Label14)
        Me.Panel2.Controls.Add(Me.Label15)
        Me.Panel2.Controls.Add(Me.ComboBox6)
        Me.Panel2.Controls.Add(Me.Label16)
        Me.Panel2.Controls.Add(Me.ComboBox7)
        Me.Panel2.Controls.Add(Me.Label17)
        Me.Panel2.Location = New System.Drawing.Point(8, 236)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(738, 68)
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(8, 8)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(140, 24)
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(154, 8)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(140, 24)
        Me.Label13.Text = "13"
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(300, 8)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(140, 24)
        Me.Label14.Text = "14"
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(446, 8)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(140, 24)
        Me.Label15.Text = "15"
        '
        'ComboBox6
        '
        Me.ComboBox6.Location = New System.Drawing.Point(592, 8)
        Me.ComboBox6.Name = "ComboBox6"
        Me.ComboBox6.Size = New System.Drawing.Size(140, 24)
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(8, 36)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(140, 24)
        Me.Label16.Text = "16"
        '
        'ComboBox7
        '
        Me.ComboBox7.Location = New System.Drawing.Point(154, 36)
        Me.ComboBox7.Name = "ComboBox7"
        Me.ComboBox7.Size = New System.Drawing.Size(140, 24)
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(300, 36)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(140, 24)
        Me.Label17.Text = "17"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox3)
        Me.TabPage2.Controls.Add(Me.TabControl1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(866, 1660)
        Me.TabPage2.AutoScroll = True
        Me.TabPage2.Text = "2"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Panel3)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(754, 124)
        Me.GroupBox3.Text = "3"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.TextBox5)
        Me.Panel3.Controls.Add(Me.Label18)
        Me.Panel3.Controls.Add(Me.Label19)
        Me.Panel3.Controls.Add(Me.ComboBox8)
        Me.Panel3.Controls.Add(Me.Label20)
        Me.Panel3.Controls.Add(Me.ComboBox9)
        Me.Panel3.Controls.Add(Me.Label21)
        Me.Panel3.Controls.Add(Me.TextBox6)
        Me.Panel3.Controls.Add(Me.Label22)
        Me.Panel3.Controls.Add(Me.Label23)
        Me.Panel3.Controls.Add(Me.Label24)
        Me.Panel3.Controls.Add(Me.CheckBox3)
        Me.Panel3.Location = New System.Drawing.Point(8, 20)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(738, 96)
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(8, 8)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(140, 24)
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(154, 8)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(140, 24)
        Me.Label18.Text = "18"
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(300, 8)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(140, 24)
        Me.Label19.Text = "19"
        '
        'ComboBox8
        '
        Me.ComboBox8.Location = New System.Drawing.Point(446, 8)
        Me.ComboBox8.Name = "ComboBox8"
        Me.ComboBox8.Size = New System.Drawing.Size(140, 24)
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(592, 8)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(140, 24)
        Me.Label20.Text = "20"
        '
        'ComboBox9
        '
        Me.ComboBox9.Location = New System.Drawing.Point(8, 36)
        Me.ComboBox9.Name = "ComboBox9"
        Me.ComboBox9.Size = New System.Drawing.Size(140, 24)
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(154, 36)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(140, 24)
        Me.Label21.Text = "21"
        '
        'TextBox6
        '
        Me.TextBox6.Location = New System.Drawing.Point(300, 36)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(140, 24)
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(446, 36)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(140, 24)
        Me.Label22.Text = "22"
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(592, 36)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(140, 24)
        Me.Label23.Text = "23"
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(8, 64)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(140, 24)
        Me.Label24.Text = "24"
        '
        'CheckBox3
        '
        Me.CheckBox3.Location = New System.Drawing.Point(154, 64)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(140, 24)
        Me.CheckBox3.Text = "3"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.OptionPage1)
        Me.TabControl1.Controls.Add(Me.OptionPage2)
        Me.TabControl1.Location = New System.Drawing.Point(8, 140)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.Size = New System.Drawing.Size(850, 1512)
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GroupBox4)
        Me.TabPage3.Controls.Add(Me.Panel5)
        Me.TabPage3.Controls.Add(Me.GroupBox5)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(770, 312)
        Me.TabPage3.AutoScroll = True
        Me.TabPage3.Text = "3"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Panel4)
        Me.GroupBox4.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(754, 96)
        Me.GroupBox4.Text = "4"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.Label25)
        Me.Panel4.Controls.Add(Me.TextBox7)
        Me.Panel4.Controls.Add(Me.Label26)
        Me.Panel4.Controls.Add(Me.Label27)
        Me.Panel4.Controls.Add(Me.Label28)
        Me.Panel4.Controls.Add(Me.TextBox8)
        Me.Panel4.Location = New System.Drawing.Point(8, 20)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(738, 68)
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(8, 8)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(140, 24)
        Me.Label25.Text = "25"
        '
        'TextBox7
        '
        Me.TextBox7.Location = New System.Drawing.Point(154, 8)
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.Size = New System.Drawing.Size(140, 24)
        '
        'Label26
        '
        Me.Label26.Location = New System.Drawing.Point(300, 8)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(140, 24)
        Me.Label26.Text = "26"
        '
        'Label27
        '
        Me.Label27.Location = New System.Drawing.Point(446, 8)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(140, 24)
        Me.Label27.Text = "27"
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(592, 8)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(140, 24)
        Me.Label28.Text = "28"
        '
        'TextBox8
        '
        Me.TextBox8.Location = New System.Drawing.Point(8, 36)
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.Size = New System.Drawing.Size(140, 24)
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.TextBox9)
        Me.Panel5.Controls.Add(Me.Label29)
        Me.Panel5.Controls.Add(Me.Label30)
        Me.Panel5.Controls.Add(Me.TextBox10)
        Me.Panel5.Controls.Add(Me.Label31)
        Me.Panel5.Controls.Add(Me.Label32)
        Me.Panel5.Controls.Add(Me.TextBox11)
        Me.Panel5.Controls.Add(Me.Label33)
        Me.Panel5.Controls.Add(Me.Label34)
        Me.Panel5.Controls.Add(Me.TextBox12)
        Me.Panel5.Controls.Add(Me.Label35)
        Me.Panel5.Controls.Add(Me.Label36)
        Me.Panel5.Location = New System.Drawing.Point(8, 112)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(738, 96)
        '
        'TextBox9
        '
        Me.TextBox9.Location = New System.Drawing.Point(8, 8)
        Me.TextBox9.Name = "TextBox9"
        Me.TextBox9.Size = New System.Drawing.Size(140, 24)
        '
        'Label29
        '
        Me.Label29.Location = New System.Drawing.Point(154, 8)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(140, 24)
        Me.Label29.Text = "29"
        '
        'Label30
        '
        Me.Label30.Location = New System.Drawing.Point(300, 8)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(140, 24)
        Me.Label30.Text = "30"
        '
        'TextBox10
        '
        Me.TextBox10.Location = New System.Drawing.Point(446, 8)
        Me.TextBox10.Name = "TextBox10"
        Me.TextBox10.Size = New System.Drawing.Size(140, 24)
        '
        'Label31
        '
        Me.Label31.Location = New System.Drawing.Point(592, 8)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(140, 24)
        Me.Label31.Text = "31"
        '
        'Label32
        '
        Me.Label32.Location = New System.Drawing.Point(8, 36)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(140, 24)
        Me.Label32.Text = "32"
        '
        'TextBox11
        '
        Me.TextBox11.Location = New System.Drawing.Point(154, 36)
        Me.TextBox11.Name = "TextBox11"
        Me.TextBox11.Size = New System.Drawing.Size(140, 24)
        '
        'Label33
        '
        Me.Label33.Location = New System.Drawing.Point(300, 36)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(140, 24)
        Me.Label33.Text = "33"
        '
        'Label34
        '
        Me.Label34.Location = New System.Drawing.Point(446, 36)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(140, 24)
        Me.Label34.Text = "34"
        '
        'TextBox12
        '
        Me.TextBox12.Location = New System.Drawing.Point(592, 36)
        Me.TextBox12.Name = "TextBox12"
        Me.TextBox12.Size = New System.Drawing.Size(140, 24)
        '
        'Label35
        '
        Me.Label35.Location = New System.Drawing.Point(8, 64)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(140, 24)
        Me.Label35.Text = "35"
        '
        'Label36
        '
        Me.Label36.Location = New System.Drawing.Point(154, 64)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(140, 24)
        Me.Label36.Text = "36"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Panel6)
        Me.GroupBox5.Location = New System.Drawing.Point(8, 216)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(754, 88)
        Me.GroupBox5.Text = "5"
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.Label37)
        Me.Panel6.Controls.Add(Me.ComboBox10)
        Me.Panel6.Controls.Add(Me.Label38)
        Me.Panel6.Controls.Add(Me.ComboBox11)
        Me.Panel6.Controls.Add(Me.Label39)
        Me.Panel6.Location = New System.Drawing.Point(8, 20)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(738, 60)
        '
        'Label37
        '
        Me.Label37.Location = New System.Drawing.Point(8, 8)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(140, 24)
        Me.Label37.Text = "37"
        '
        'ComboBox10
        '
        Me.ComboBox10.Location = New System.Drawing.Point(154, 8)
        Me.ComboBox10.Name = "ComboBox10"
        Me.ComboBox10.Size = New System.Drawing.Size(140, 24)
        '
        'Label38
        '
        Me.Label38.Location = New System.Drawing.Point(300, 8)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(140, 24)
        Me.Label38.Text = "38"
        '
        'ComboBox11
        '
        Me.ComboBox11.Location = New System.Drawing.Point(446, 8)
        Me.ComboBox11.Name = "ComboBox11"
        Me.ComboBox11.Size = New System.Drawing.Size(140, 24)
        '
        'Label39
        '
        Me.Label39.Location = New System.Drawing.Point(592, 8)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(140, 24)
        Me.Label39.Text = "39"
        '
        'OptionPage1
        '
        Me.OptionPage1.Controls.Add(Me.OptionGroup1)
        Me.OptionPage1.Controls.Add(Me.OptionGroup2)
        Me.OptionPage1.Controls.Add(Me.OptionPanel2)
        Me.OptionPage1.Location = New System.Drawing.Point(4, 22)
        Me.OptionPage1.Name = "OptionPage1"
        Me.OptionPage1.Size = New System.Drawing.Size(770, 312)
        Me.OptionPage1.AutoScroll = True
        Me.OptionPage1.Text = "Option Page1"
        '
        'OptionGroup1
        '
        Me.OptionGroup1.Controls.Add(Me.OptionPanel1)
        Me.OptionGroup1.Location = New System.Drawing.Point(8, 8)
        Me.OptionGroup1.Name = "OptionGroup1"
        Me.OptionGroup1.Size = New System.Drawing.Size(754, 152)
        Me.OptionGroup1.Text = "Option 1"
        '
        'OptionPanel1
        '
        Me.OptionPanel1.Controls.Add(Me.OptionText1)
        Me.OptionPanel1.Controls.Add(Me.OptionLabel1)
        Me.OptionPanel1.Controls.Add(Me.OptionLabel2)
        Me.OptionPanel1.Controls.Add(Me.OptionCombo1)
        Me.OptionPanel1.Controls.Add(Me.OptionLabel3)
        Me.OptionPanel1.Controls.Add(Me.OptionCombo2)
        Me.OptionPanel1.Controls.Add(Me.OptionLabel4)
        Me.OptionPanel1.Controls.Add(Me.OptionLabel5)
        Me.OptionPanel1.Controls.Add(Me.OptionCombo3)
        Me.OptionPanel1.Controls.Add(Me.OptionText2)
        Me.OptionPanel1.Controls.Add(Me.OptionLabel6)
        Me.OptionPanel1.Controls.Add(Me.OptionLabel7)
        Me.OptionPanel1.Controls.Add(Me.OptionText3)
        Me.OptionPanel1.Controls.Add(Me.OptionLabel8)
        Me.OptionPanel1.Controls.Add(Me.OptionLabel9)
        Me.OptionPanel1.Controls.Add(Me.OptionCheck1)
        Me.OptionPanel1.Location = New System.Drawing.Point(8, 20)
        Me.OptionPanel1.Name = "OptionPanel1"
        Me.OptionPanel1.Size = New System.Drawing.Size(738, 124)
        '
        'OptionText1
        '
        Me.OptionText1.Location = New System.Drawing.Point(8, 8)
        Me.OptionText1.Name = "OptionText1"
        Me.OptionText1.Size = New System.Drawing.Size(140, 24)
        '
        'OptionLabel1
        '
        Me.OptionLabel1.Location = New System.Drawing.Point(154, 8)
        Me.OptionLabel1.Name = "OptionLabel1"
        Me.OptionLabel1.Size = New System.Drawing.Size(140, 24)
        Me.OptionLabel1.Text = "Option 1"
        '
        'OptionLabel2
        '
        Me.OptionLabel2.Location = New System.Drawing.Point(300, 8)
        Me.OptionLabel2.Name = "OptionLabel2"
        Me.OptionLabel2.Size = New System.Drawing.Size(140, 24)
        Me.OptionLabel2.Text = "Option 2"
        '
        'OptionCombo1
        '
        Me.OptionCombo1.Location = New System.Drawing.Point(446, 8)
        Me.OptionCombo1.Name = "OptionCombo1"
        Me.OptionCombo1.Size = New System.Drawing.Size(140, 24)
        '
        'OptionLabel3
        '
        Me.OptionLabel3.Location = New System.Drawing.Point(592, 8)
        Me.OptionLabel3.Name = "OptionLabel3"
        Me.OptionLabel3.Size = New System.Drawing.Size(140, 24)
        Me.OptionLabel3.Text = "Option 3"
        '
        'OptionCombo2
        '
        Me.OptionCombo2.Location = New System.Drawing.Point(8, 36)
        Me.OptionCombo2.Name = "OptionCombo2"
        Me.OptionCombo2.Size = New System.Drawing.Size(140, 24)
        '
        'OptionLabel4
        '
        Me.OptionLabel4.Location = New System.Drawing.Point(154, 36)
        Me.OptionLabel4.Name = "OptionLabel4"
        Me.OptionLabel4.Size = New System.Drawing.Size(140, 24)
        Me.OptionLabel4.Text = "Option 4"
        '
        'OptionLabel5
        '
        Me.OptionLabel5.Location = New System.Drawing.Point(300, 36)
        Me.OptionLabel5.Name = "OptionLabel5"
        Me.OptionLabel5.Size = New System.Drawing.Size(140, 24)
        Me.OptionLabel5.Text = "Option 5"
        '
        'OptionCombo3
        '
        Me.OptionCombo3.Location = New System.Drawing.Point(446, 36)
        Me.OptionCombo3.Name = "OptionCombo3"
        Me.OptionCombo3.Size = New System.Drawing.Size(140, 24)
        '
        'OptionText2
        '
        Me.OptionText2.Location = New System.Drawing.Point(592, 36)
        Me.OptionText2.Name = "OptionText2"
        Me.OptionText2.Size = New System.Drawing.Size(140, 24)
        '
        'OptionLabel6
        '
        Me.OptionLabel6.Location = New System.Drawing.Point(8, 64)
        Me.OptionLabel6.Name = "OptionLabel6"
        Me.OptionLabel6.Size = New System.Drawing.Size(140, 24)
        Me.OptionLabel6.Text = "Option 6"
        '
        'OptionLabel7
        '
        Me.OptionLabel7.Location = New System.Drawing.Point(154, 64)
        Me.OptionLabel7.Name = "OptionLabel7"
        Me.OptionLabel7.Size = New System.Drawing.Size(140, 24)
        Me.OptionLabel7.Text = "Option 7"
        '
        'OptionText3
        '
        Me.OptionText3.Location = New System.Drawing.Point(300, 64)
        Me.OptionText3.Name = "OptionText3"
        Me.OptionText3.Size = New System.Drawing.Size(140, 24)
        '
        'OptionLabel8
        '
        Me.OptionLabel8.Location = New System.Drawing.Point(446, 64)
        Me.OptionLabel8.Name = "OptionLabel8"
        Me.OptionLabel8.Size = New System.Drawing.Size(140, 24)
        Me.OptionLabel8.Text = "Option 8"
        '
        'OptionLabel9
        '
        Me.OptionLabel9.Location = New System.Drawing.Point(592, 64)
        Me.OptionLabel9.Name = "OptionLabel9"
        Me.OptionLabel9.Size = New System.Drawing.Size(140, 24)
        Me.OptionLabel9.Text = "Option 9"
        '
        'OptionCheck1
        '
        Me.OptionCheck1.Location = New System.Drawing.Point(8, 92)
        Me.OptionCheck1.Name = "OptionCheck1"
        Me.OptionCheck1.Size = New System.Drawing.Size(140, 24)
        Me.OptionCheck1.Text = "Option 1"
        '
        'OptionGroup2
        '
        Me.OptionGroup2.Controls.Add(Me.OptionCheck2)
        Me.OptionGroup2.Location = New System.Drawing.Point(8, 168)
        Me.OptionGroup2.Name = "OptionGroup2"
        Me.OptionGroup2.Size = New System.Drawing.Size(154, 60)
        Me.OptionGroup2.Text = "Option 2"
        '
        'OptionCheck2
        '
        Me.OptionCheck2.Location = New System.Drawing.Point(8, 20)
        Me.OptionCheck2.Name = "OptionCheck2"
        Me.OptionCheck2.Size = New System.Drawing.Size(140, 24)
        Me.OptionCheck2.Text = "Option 2"
        '
        'OptionPanel2
        '
        Me.OptionPanel2.Controls.Add(Me.OptionText4)
        Me.OptionPanel2.Controls.Add(Me.OptionLabel10)
        Me.OptionPanel2.Controls.Add(Me.OptionLabel11)
        Me.OptionPanel2.Controls.Add(Me.OptionLabel12)
        Me.OptionPanel2.Controls.Add(Me.OptionCombo4)
        Me.OptionPanel2.Controls.Add(Me.OptionLabel13)
        Me.OptionPanel2.Controls.Add(Me.OptionCombo5)
        Me.OptionPanel2.Controls.Add(Me.OptionLabel14)
        Me.OptionPanel2.Location = New System.Drawing.Point(8, 236)
        Me.OptionPanel2.Name = "OptionPanel2"
        Me.OptionPanel2.Size = New System.Drawing.Size(738, 68)
        '
        'OptionText4
        '
        Me.OptionText4.Location = New System.Drawing.Point(8, 8)
        Me.OptionText4.Name = "OptionText4"
        Me.OptionText4.Size = New System.Drawing.Size(140, 24)
        '
        'OptionLabel10
        '
        Me.OptionLabel10.Location = New System.Drawing.Point(154, 8)
        Me.OptionLabel10.Name = "OptionLabel10"
        Me.OptionLabel10.Size = New System.Drawing.Size(140, 24)
        Me.OptionLabel10.Text = "Option 10"
        '
        'OptionLabel11
        '
        Me.OptionLabel11.Location = New System.Drawing.Point(300, 8)
        Me.OptionLabel11.Name = "OptionLabel11"
        Me.OptionLabel11.Size = New System.Drawing.Size(140, 24)
        Me.OptionLabel11.Text = "Option 11"
        '
        'OptionLabel12
        '
        Me.OptionLabel12.Location = New System.Drawing.Point(446, 8)
        Me.OptionLabel12.Name = "OptionLabel12"
        Me.OptionLabel12.Size = New System.Drawing.Size(140, 24)
        Me.OptionLabel12.Text = "Option 12"
        '
        'OptionCombo4
        '
        Me.OptionCombo4.Location = New System.Drawing.Point(592, 8)
        Me.OptionCombo4.Name = "OptionCombo4"
        Me.OptionCombo4.Size = New System.Drawing.Size(140, 24)
        '
        'OptionLabel13
        '
        Me.OptionLabel13.Location = New System.Drawing.Point(8, 36)
        Me.OptionLabel13.Name = "OptionLabel13"
        Me.OptionLabel13.Size = New System.Drawing.Size(140, 24)
        Me.OptionLabel13.Text = "Option 13"
        '
        'OptionCombo5
        '
        Me.OptionCombo5.Location = New System.Drawing.Point(154, 36)
        Me.OptionCombo5.Name = "OptionCombo5"
        Me.OptionCombo5.Size = New System.Drawing.Size(140, 24)
        '
        'OptionLabel14
        '
        Me.OptionLabel14.Location = New System.Drawing.Point(300, 36)
        Me.OptionLabel14.Name = "OptionLabel14"
        Me.OptionLabel14.Size = New System.Drawing.Size(140, 24)
        Me.OptionLabel14.Text = "Option 14"
        '
        'OptionPage2
        '
        Me.OptionPage2.Controls.Add(Me.OptionGroup3)
        Me.OptionPage2.Controls.Add(Me.OptionTabs1)
        Me.OptionPage2.Location = New System.Drawing.Point(4, 22)
        Me.OptionPage2.Name = "OptionPage2"
        Me.OptionPage2.Size = New System.Drawing.Size(842, 1482)
        Me.OptionPage2.AutoScroll = True
        Me.OptionPage2.Text = "Option Page2"
        '
        'OptionGroup3
        '
        Me.OptionGroup3.Controls.Add(Me.OptionPanel3)
        Me.OptionGroup3.Location = New System.Drawing.Point(8, 8)
        Me.OptionGroup3.Name = "OptionGroup3"
        Me.OptionGroup3.Size = New System.Drawing.Size(754, 124)
        Me.OptionGroup3.Text = "Option 3"
        '
        'OptionPanel3
        '
        Me.OptionPanel3.Controls.Add(Me.OptionText5)
        Me.OptionPanel3.Controls.Add(Me.OptionLabel15)
        Me.OptionPanel3.Controls.Add(Me.OptionLabel16)
        Me.OptionPanel3.Controls.Add(Me.OptionCombo6)
        Me.OptionPanel3.Controls.Add(Me.OptionLabel17)
        Me.OptionPanel3.Controls.Add(Me.OptionCombo7)
        Me.OptionPanel3.Controls.Add(Me.OptionLabel18)
        Me.OptionPanel3.Controls.Add(Me.OptionText6)
        Me.OptionPanel3.Controls.Add(Me.OptionLabel19)
        Me.OptionPanel3.Controls.Add(Me.OptionLabel20)
        Me.OptionPanel3.Controls.Add(Me.OptionLabel21)
        Me.OptionPanel3.Controls.Add(Me.OptionCheck3)
        Me.OptionPanel3.Location = New System.Drawing.Point(8, 20)
        Me.OptionPanel3.Name = "OptionPanel3"
        Me.OptionPanel3.Size = New System.Drawing.Size(738, 96)
        '
        'OptionText5
        '
        Me.OptionText5.Location = New System.Drawing.Point(8, 8)
        Me.OptionText5.Name = "OptionText5"
        Me.OptionText5.Size = New System.Drawing.Size(140, 24)
        '
        'OptionLabel15
        '
        Me.OptionLabel15.Location = New System.Drawing.Point(154, 8)
        Me.OptionLabel15.Name = "OptionLabel15"
        Me.OptionLabel15.Size = New System.Drawing.Size(140, 24)
        Me.OptionLabel15.Text = "Option 15"
        '
        'OptionLabel16
        '
        Me.OptionLabel16.Location = New System.Drawing.Point(300, 8)
        Me.OptionLabel16.Name = "OptionLabel16"
        Me.OptionLabel16.Size = New System.Drawing.Size(140, 24)
        Me.OptionLabel16.Text = "Option 16"
        '
        'OptionCombo6
        '
        Me.OptionCombo6.Location = New System.Drawing.Point(446, 8)
        Me.OptionCombo6.Name = "OptionCombo6"
        Me.OptionCombo6.Size = New System.Drawing.Size(140, 24)
        '
        'OptionLabel17
        '
        Me.OptionLabel17.Location = New System.Drawing.Point(592, 8)
        Me.OptionLabel17.Name = "OptionLabel17"
        Me.OptionLabel17.Size = New System.Drawing.Size(140, 24)
        Me.OptionLabel17.Text = "Option 17"
        '
        'OptionCombo7
        '
        Me.OptionCombo7.Location = New System.Drawing.Point(8, 36)
        Me.OptionCombo7.Name = "OptionCombo7"
        Me.OptionCombo7.Size = New System.Drawing.Size(140, 24)
        '
        'OptionLabel18
        '
        Me.OptionLabel18.Location = New System.Drawing.Point(154, 36)
        Me.OptionLabel18.Name = "OptionLabel18"
        Me.OptionLabel18.Size = New System.Drawing.Size(140, 24)
        Me.OptionLabel18.Text = "Option 18"
        '
        'OptionText6
        '
        Me.OptionText6.Location = New System.Drawing.Point(300, 36)
        Me.OptionText6.Name = "OptionText6"
        Me.OptionText6.Size = New System.Drawing.Size(140, 24)
        '
        'OptionLabel19
        '
        Me.OptionLabel19.Location = New System.Drawing.Point(446, 36)
        Me.OptionLabel19.Name = "OptionLabel19"
        Me.OptionLabel19.Size = New System.Drawing.Size(140, 24)
        Me.OptionLabel19.Text = "Option 19"
        '
        'OptionLabel20
        '
        Me.OptionLabel20.Location = New System.Drawing.Point(592, 36)
        Me.OptionLabel20.Name = "OptionLabel20"
        Me.OptionLabel20.Size = New System.Drawing.Size(140, 24)
        Me.OptionLabel20.Text = "Option 20"
        '
        'OptionLabel21
        '
        Me.OptionLabel21.Location = New System.Drawing.Point(8, 64)
        Me.OptionLabel21.Name = "OptionLabel21"
        Me.OptionLabel21.Size = New System.Drawing.Size(140, 24)
        Me.OptionLabel21.Text = "Option 21"
        '
        'OptionCheck3
        '
        Me.OptionCheck3.Location = New System.Drawing.Point(154, 64)
        Me.OptionCheck3.Name = "OptionCheck3"
        Me.OptionCheck3.Size = New System.Drawing.Size(140, 24)
        Me.OptionCheck3.Text = "Option 3"
        '
        'OptionTabs1
        '
        Me.OptionTabs1.Controls.Add(Me.OptionPage3)
        Me.OptionTabs1.Controls.Add(Me.OptionPage4)
        Me.OptionTabs1.Controls.Add(Me.TabPage12)
        Me.OptionTabs1.Location = New System.Drawing.Point(8, 140)
        Me.OptionTabs1.Name = "OptionTabs1"
        Me.OptionTabs1.Size = New System.Drawing.Size(826, 1334)
        '
        'OptionPage3
        '
        Me.OptionPage3.Controls.Add(Me.OptionGroup4)
        Me.OptionPage3.Controls.Add(Me.OptionPanel5)
        Me.OptionPage3.Controls.Add(Me.OptionGroup5)
        Me.OptionPage3.Location = New System.Drawing.Point(4, 22)
        Me.OptionPage3.Name = "OptionPage3"
        Me.OptionPage3.Size = New System.Drawing.Size(770, 284)
        Me.OptionPage3.AutoScroll = True
        Me.OptionPage3.Text = "Option Page3"
        '
        'OptionGroup4
        '
        Me.OptionGroup4.Controls.Add(Me.OptionPanel4)
        Me.OptionGroup4.Location = New System.Drawing.Point(8, 8)
        Me.OptionGroup4.Name = "OptionGroup4"
        Me.OptionGroup4.Size = New System.Drawing.Size(754, 96)
        Me.OptionGroup4.Text = "Option 4"
        '
        'OptionPanel4
        '
        Me.OptionPanel4.Controls.Add(Me.OptionLabel22)
        Me.OptionPanel4.Controls.Add(Me.OptionText7)
        Me.OptionPanel4.Controls.Add(Me.OptionLabel23)
        Me.OptionPanel4.Controls.Add(Me.OptionLabel24)
        Me.OptionPanel4.Controls.Add(Me.OptionLabel25)
        Me.OptionPanel4.Controls.Add(Me.OptionText8)
        Me.OptionPanel4.Location = New System.Drawing.Point(8, 20)
        Me.OptionPanel4.Name = "OptionPanel4"
        Me.OptionPanel4.Size = New System.Drawing.Size(738, 68)
        '
        'OptionLabel22
        '
        Me.OptionLabel22.Location = New System.Drawing.Point(8, 8)
        Me.OptionLabel22.Name = "OptionLabel22"
        Me.OptionLabel22.Size = New System.Drawing.Size(140, 24)
        Me.OptionLabel22.Text = "Option 22"
        '
        'OptionText7
        '
        Me.OptionText7.Location = New System.Drawing.Point(154, 8)
        Me.OptionText7.Name = "OptionText7"
        Me.OptionText7.Size = New System.Drawing.Size(140, 24)
        '
        'OptionLabel23
        '
        Me.OptionLabel23.Location = New System.Drawing.Point(300, 8)
        Me.OptionLabel23.Name = "OptionLabel23"
        Me.OptionLabel23.Size = New System.Drawing.Size(140, 24)
        Me.OptionLabel23.Text = "Option 23"
        '
        'OptionLabel24
        '
        Me.OptionLabel24.Location = New System.Drawing.Point(446, 8)
        Me.OptionLabel24.Name = "OptionLabel24"
        Me.OptionLabel24.Size = New System.Drawing.Size(140, 24)
        Me.OptionLabel24.Text = "Option 24"
        '
        'OptionLabel25
        '
        Me.OptionLabel25.Location = New System.Drawing.Point(592, 8)
        Me.OptionLabel25.Name = "OptionLabel25"
        Me.OptionLabel25.Size = New System.Drawing.Size(140, 24)
        Me.OptionLabel25.Text = "Option 25"
        '
        'OptionText8
        '
        Me.OptionText8.Location = New System.Drawing.Point(8, 36)
        Me.OptionText8.Name = "OptionText8"
        Me.OptionText8.Size = New System.Drawing.Size(140, 24)
        '
        'OptionPanel5
        '
        Me.OptionPanel5.Controls.Add(Me.OptionText9)
        Me.OptionPanel5.Controls.Add(Me.OptionLabel26)
        Me.OptionPanel5.Controls.Add(Me.OptionLabel27)
        Me.OptionPanel5.Controls.Add(Me.OptionText10)
        Me.OptionPanel5.Controls.Add(Me.OptionLabel28)
        Me.OptionPanel5.Controls.Add(Me.OptionLabel29)
        Me.OptionPanel5.Location = New System.Drawing.Point(8, 112)
        Me.OptionPanel5.Name = "OptionPanel5"
        Me.OptionPanel5.Size = New System.Drawing.Size(738, 68)
        '
        'OptionText9
        '
        Me.OptionText9.Location = New System.Drawing.Point(8, 8)
        Me.OptionText9.Name = "OptionText9"
        Me.OptionText9.Size = New System.Drawing.Size(140, 24)
        '
        'OptionLabel26
        '
        Me.OptionLabel26.Location = New System.Drawing.Point(154, 8)
        Me.OptionLabel26.Name = "OptionLabel26"
        Me.OptionLabel26.Size = New System.Drawing.Size(140, 24)
        Me.OptionLabel26.Text = "Option 26"
        '
        'OptionLabel27
        '
        Me.OptionLabel27.Location = New System.Drawing.Point(300, 8)
        Me.OptionLabel27.Name = "OptionLabel27"
        Me.OptionLabel27.Size = New System.Drawing.Size(140, 24)
        Me.OptionLabel27.Text = "Option 27"
        '
        'OptionText10
        '
        Me.OptionText10.Location = New System.Drawing.Point(446, 8)
        Me.OptionText10.Name = "OptionText10"
        Me.OptionText10.Size = New System.Drawing.Size(140, 24)
        '
        'OptionLabel28
        '
        Me.OptionLabel28.Location = New System.Drawing.Point(592, 8)
        Me.OptionLabel28.Name = "OptionLabel28"
        Me.OptionLabel28.Size = New System.Drawing.Size(140, 24)
        Me.OptionLabel28.Text = "Option 28"
        '
        'OptionLabel29
        '
        Me.OptionLabel29.Location = New System.Drawing.Point(8, 36)
        Me.OptionLabel29.Name = "OptionLabel29"
        Me.OptionLabel29.Size = New System.Drawing.Size(140, 24)
        Me.OptionLabel29.Text = "Option 29"
        '
        'OptionGroup5
        '
        Me.OptionGroup5.Controls.Add(Me.OptionPanel6)
        Me.OptionGroup5.Location = New System.Drawing.Point(8, 188)
        Me.OptionGroup5.Name = "OptionGroup5"
        Me.OptionGroup5.Size = New System.Drawing.Size(754, 88)
        Me.OptionGroup5.Text = "Option 5"
        '
        'OptionPanel6
        '
        Me.OptionPanel6.Controls.Add(Me.OptionLabel30)
        Me.OptionPanel6.Controls.Add(Me.OptionCombo8)
        Me.OptionPanel6.Controls.Add(Me.OptionLabel31)
        Me.OptionPanel6.Controls.Add(Me.OptionCombo9)
        Me.OptionPanel6.Controls.Add(Me.OptionLabel32)
        Me.OptionPanel6.Location = New System.Drawing.Point(8, 20)
        Me.OptionPanel6.Name = "OptionPanel6"
        Me.OptionPanel6.Size = New System.Drawing.Size(738, 60)
        '
        'OptionLabel30
        '
        Me.OptionLabel30.Location = New System.Drawing.Point(8, 8)
        Me.OptionLabel30.Name = "OptionLabel30"
        Me.OptionLabel30.Size = New System.Drawing.Size(140, 24)
        Me.OptionLabel30.Text = "Option 30"
        '
        'OptionCombo8
        '
        Me.OptionCombo8.Location = New System.Drawing.Point(154, 8)
        Me.OptionCombo8.Name = "OptionCombo8"
        Me.OptionCombo8.Size = New System.Drawing.Size(140, 24)
        '
        'OptionLabel31
        '
        Me.OptionLabel31.Location = New System.Drawing.Point(300, 8)
        Me.OptionLabel31.Name = "OptionLabel31"
        Me.OptionLabel31.Size = New System.Drawing.Size(140, 24)
        Me.OptionLabel31.Text = "Option 31"
        '
        'OptionCombo9
        '
        Me.OptionCombo9.Location = New System.Drawing.Point(446, 8)
        Me.OptionCombo9.Name = "OptionCombo9"
        Me.OptionCombo9.Size = New System.Drawing.Size(140, 24)
        '
        'OptionLabel32
        '
        Me.OptionLabel32.Location = New System.Drawing.Point(592, 8)
        Me.OptionLabel32.Name = "OptionLabel32"
        Me.OptionLabel32.Size = New System.Drawing.Size(140, 24)
        Me.OptionLabel32.Text = "Option 32"
        '
        'OptionPage4
        '
        Me.OptionPage4.Controls.Add(Me.OptionGroup6)
        Me.OptionPage4.Controls.Add(Me.GroupBox12)
        Me.OptionPage4.Controls.Add(Me.Panel12)
        Me.OptionPage4.Location = New System.Drawing.Point(4, 22)
        Me.OptionPage4.Name = "OptionPage4"
        Me.OptionPage4.Size = New System.Drawing.Size(770, 312)
        Me.OptionPage4.AutoScroll = True
        Me.OptionPage4.Text = "Option Page4"
        '
        'OptionGroup6
        '
        Me.OptionGroup6.Controls.Add(Me.OptionPanel7)
        Me.OptionGroup6.Location = New System.Drawing.Point(8, 8)
        Me.OptionGroup6.Name = "OptionGroup6"
        Me.OptionGroup6.Size = New System.Drawing.Size(754, 152)
        Me.OptionGroup6.Text = "Option 6"
        '
        'OptionPanel7
        '
        Me.OptionPanel7.Controls.Add(Me.OptionText11)
        Me.OptionPanel7.Controls.Add(Me.OptionLabel33)
        Me.OptionPanel7.Controls.Add(Me.OptionLabel34)
        Me.OptionPanel7.Controls.Add(Me.OptionCombo10)
        Me.OptionPanel7.Controls.Add(Me.OptionLabel35)
        Me.OptionPanel7.Controls.Add(Me.OptionCombo11)
        Me.OptionPanel7.Controls.Add(Me.OptionLabel36)
        Me.OptionPanel7.Controls.Add(Me.OptionLabel37)
        Me.OptionPanel7.Controls.Add(Me.OptionCombo12)
        Me.OptionPanel7.Controls.Add(Me.TextBox13)
        Me.OptionPanel7.Controls.Add(Me.Label110)
        Me.OptionPanel7.Controls.Add(Me.Label210)
        Me.OptionPanel7.Controls.Add(Me.TextBox22)
        Me.OptionPanel7.Controls.Add(Me.Label310)
        Me.OptionPanel7.Controls.Add(Me.Label42)
        Me.OptionPanel7.Controls.Add(Me.CheckBox12)
        Me.OptionPanel7.Location = New System.Drawing.Point(8, 20)
        Me.OptionPanel7.Name = "OptionPanel7"
        Me.OptionPanel7.Size = New System.Drawing.Size(738, 124)
        '
        'OptionText11
        '
        Me.OptionText11.Location = New System.Drawing.Point(8, 8)
        Me.OptionText11.Name = "OptionText11"
        Me.OptionText11.Size = New System.Drawing.Size(140, 24)
        '
        'OptionLabel33
        '
        Me.OptionLabel33.Location = New System.Drawing.Point(154, 8)
        Me.OptionLabel33.Name = "OptionLabel33"
        Me.OptionLabel33.Size = New System.Drawing.Size(140, 24)
        Me.OptionLabel33.Text = "Option 33"
        '
        'OptionLabel34
        '
        Me.OptionLabel34.Location = New System.Drawing.Point(300, 8)
        Me.OptionLabel34.Name = "OptionLabel34"
        Me.OptionLabel34.Size = New System.Drawing.Size(140, 24)
        Me.OptionLabel34.Text = "Option 34"
        '
        'OptionCombo10
        '
        Me.OptionCombo10.Location = New System.Drawing.Point(446, 8)
        Me.OptionCombo10.Name = "OptionCombo10"
        Me.OptionCombo10.Size = New System.Drawing.Size(140, 24)
        '
        'OptionLabel35
        '
        Me.OptionLabel35.Location = New System.Drawing.Point(592, 8)
        Me.OptionLabel35.Name = "OptionLabel35"
        Me.OptionLabel35.Size = New System.Drawing.Size(140, 24)
        Me.OptionLabel35.Text = "Option 35"
        '
        'OptionCombo11
        '
        Me.OptionCombo11.Location = New System.Drawing.Point(8, 36)
        Me.OptionCombo11.Name = "OptionCombo11"
        Me.OptionCombo11.Size = New System.Drawing.Size(140, 24)
        '
        'OptionLabel36
        '
        Me.OptionLabel36.Location = New System.Drawing.Point(154, 36)
        Me.OptionLabel36.Name = "OptionLabel36"
        Me.OptionLabel36.Size = New System.Drawing.Size(140, 24)
        Me.OptionLabel36.Text = "Option 36"
        '
        'OptionLabel37
        '
        Me.OptionLabel37.Location = New System.Drawing.Point(300, 36)
        Me.OptionLabel37.Name = "OptionLabel37"
        Me.OptionLabel37.Size = New System.Drawing.Size(140, 24)
        Me.OptionLabel37.Text = "Option 37"
        '
        'OptionCombo12
        '
        Me.OptionCombo12.Location = New System.Drawing.Point(446, 36)
        Me.OptionCombo12.Name = "OptionCombo12"
        Me.OptionCombo12.Size = New System.Drawing.Size(140, 24)
        '
        'TextBox13
        '
        Me.TextBox13.Location = New System.Drawing.Point(592, 36)
        Me.TextBox13.Name = "TextBox13"
        Me.TextBox13.Size = New System.Drawing.Size(140, 24)
        '
        'Label110
        '
        Me.Label110.Location = New System.Drawing.Point(8, 64)
        Me.Label110.Name = "Label110"
        Me.Label110.Size = New System.Drawing.Size(140, 24)
        Me.Label110.Text = "110"
        '
        'Label210
        '
        Me.Label210.Location = New System.Drawing.Point(154, 64)
        Me.Label210.Name = "Label210"
        Me.Label210.Size = New System.Drawing.Size(140, 24)
        Me.Label210.Text = "210"
        '
        'TextBox22
        '
        Me.TextBox22.Location = New System.Drawing.Point(300, 64)
        Me.TextBox22.Name = "TextBox22"
        Me.TextBox22.Size = New System.Drawing.Size(140, 24)
        '
        'Label310
        '
        Me.Label310.Location = New System.Drawing.Point(446, 64)
        Me.Label310.Name = "Label310"
        Me.Label310.Size = New System.Drawing.Size(140, 24)
        Me.Label310.Text = "310"
        '
        'Label42
        '
        Me.Label42.Location = New System.Drawing.Point(592, 64)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(140, 24)
        Me.Label42.Text = "42"
        '
        'CheckBox12
        '
        Me.CheckBox12.Location = New System.Drawing.Point(8, 92)
        Me.CheckBox12.Name = "CheckBox12"
        Me.CheckBox12.Size = New System.Drawing.Size(140, 24)
        Me.CheckBox12.Text = "12"
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.CheckBox22)
        Me.GroupBox12.Location = New System.Drawing.Point(8, 168)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(154, 60)
        Me.GroupBox12.Text = "12"
        '
        'CheckBox22
        '
        Me.CheckBox22.Location = New System.Drawing.Point(8, 20)
        Me.CheckBox22.Name = "CheckBox22"
        Me.CheckBox22.Size = New System.Drawing.Size(140, 24)
        Me.CheckBox22.Text = "22"
        '
        'Panel12
        '
        Me.Panel12.Controls.Add(Me.TextBox32)
        Me.Panel12.Controls.Add(Me.Label52)
        Me.Panel12.Controls.Add(Me.Label62)
        Me.Panel12.Controls.Add(Me.Label72)
        Me.Panel12.Controls.Add(Me.ComboBox12)
        Me.Panel12.Controls.Add(Me.Label82)
        Me.Panel12.Controls.Add(Me.ComboBox22)
        Me.Panel12.Controls.Add(Me.Label92)
        Me.Panel12.Location = New System.Drawing.Point(8, 236)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(738, 68)
        '
        'TextBox32
        '
        Me.TextBox32.Location = New System.Drawing.Point(8, 8)
        Me.TextBox32.Name = "TextBox32"
        Me.TextBox32.Size = New System.Drawing.Size(140, 24)
        '
        'Label52
        '
        Me.Label52.Location = New System.Drawing.Point(154, 8)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(140, 24)
        Me.Label52.Text = "52"
        '
        'Label62
        '
        Me.Label62.Location = New System.Drawing.Point(300, 8)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(140, 24)
        Me.Label62.Text = "62"
        '
        'Label72
        '
        Me.Label72.Location = New System.Drawing.Point(446, 8)
        Me.Label72.Name = "Label72"
        Me.Label72.Size = New System.Drawing.Size(140, 24)
        Me.Label72.Text = "72"
        '
        'ComboBox12
        '
        Me.ComboBox12.Location = New System.Drawing.Point(592, 8)
        Me.ComboBox12.Name = "ComboBox12"
        Me.ComboBox12.Size = New System.Drawing.Size(140, 24)
        '
        'Label82
        '
        Me.Label82.Location = New System.Drawing.Point(8, 36)
        Me.Label82.Name = "Label82"
        Me.Label82.Size = New System.Drawing.Size(140, 24)
        Me.Label82.Text = "82"
        '
        'ComboBox22
        '
        Me.ComboBox22.Location = New System.Drawing.Point(154, 36)
        Me.ComboBox22.Name = "ComboBox22"
        Me.ComboBox22.Size = New System.Drawing.Size(140, 24)
        '
        'Label92
        '
        Me.Label92.Location = New System.Drawing.Point(300, 36)
        Me.Label92.Name = "Label92"
        Me.Label92.Size = New System.Drawing.Size(140, 24)
        Me.Label92.Text = "92"
        '
        'TabPage12
        '
        Me.TabPage12.Controls.Add(Me.GroupBox22)
        Me.TabPage12.Controls.Add(Me.TabControl12)
        Me.TabPage12.Location = New System.Drawing.Point(4, 22)
        Me.TabPage12.Name = "TabPage12"
        Me.TabPage12.Size = New System.Drawing.Size(818, 1304)
        Me.TabPage12.AutoScroll = True
        Me.TabPage12.Text = "12"
        '
        'GroupBox22
        '
        Me.GroupBox22.Controls.Add(Me.Panel22)
        Me.GroupBox22.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox22.Name = "GroupBox22"
        Me.GroupBox22.Size = New System.Drawing.Size(754, 124)
        Me.GroupBox22.Text = "22"
        '
        'Panel22
        '
        Me.Panel22.Controls.Add(Me.TextBox42)
        Me.Panel22.Controls.Add(Me.Label102)
        Me.Panel22.Controls.Add(Me.Label112)
        Me.Panel22.Controls.Add(Me.ComboBox32)
        Me.Panel22.Controls.Add(Me.Label122)
        Me.Panel22.Controls.Add(Me.ComboBox42)
        Me.Panel22.Controls.Add(Me.Label132)
        Me.Panel22.Controls.Add(Me.TextBox52)
        Me.Panel22.Controls.Add(Me.Label142)
        Me.Panel22.Controls.Add(Me.Label152)
        Me.Panel22.Controls.Add(Me.Label162)
        Me.Panel22.Controls.Add(Me.CheckBox32)
        Me.Panel22.Location = New System.Drawing.Point(8, 20)
        Me.Panel22.Name = "Panel22"
        Me.Panel22.Size = New System.Drawing.Size(738, 96)
        '
        'TextBox42
        '
        Me.TextBox42.Location = New System.Drawing.Point(8, 8)
        Me.TextBox42.Name = "TextBox42"
        Me.TextBox42.Size = New System.Drawing.Size(140, 24)
        '
        'Label102
        '
        Me.Label102.Location = New System.Drawing.Point(154, 8)
        Me.Label102.Name = "Label102"
        Me.Label102.Size = New System.Drawing.Size(140, 24)
        Me.Label102.Text = "102"
        '
        'Label112
        '
        Me.Label112.Location = New System.Drawing.Point(300, 8)
        Me.Label112.Name = "Label112"
        Me.Label112.Size = New System.Drawing.Size(140, 24)
        Me.Label112.Text = "112"
        '
        'ComboBox32
        '
        Me.ComboBox32.Location = New System.Drawing.Point(446, 8)
        Me.ComboBox32.Name = "ComboBox32"
        Me.ComboBox32.Size = New System.Drawing.Size(140, 24)
        '
        'Label122
        '
        Me.Label122.Location = New System.Drawing.Point(592, 8)
        Me.Label122.Name = "Label122"
        Me.Label122.Size = New System.Drawing.Size(140, 24)
        Me.Label122.Text = "122"
        '
        'ComboBox42
        '
        Me.ComboBox42.Location = New System.Drawing.Point(8, 36)
        Me.ComboBox42.Name = "ComboBox42"
        Me.ComboBox42.Size = New System.Drawing.Size(140, 24)
        '
        'Label132
        '
        Me.Label132.Location = New System.Drawing.Point(154, 36)
        Me.Label132.Name = "Label132"
        Me.Label132.Size = New System.Drawing.Size(140, 24)
        Me.Label132.Text = "132"
        '
        'TextBox52
        '
        Me.TextBox52.Location = New System.Drawing.Point(300, 36)
        Me.TextBox52.Name = "TextBox52"
        Me.TextBox52.Size = New System.Drawing.Size(140, 24)
        '
        'Label142
        '
        Me.Label142.Location = New System.Drawing.Point(446, 36)
        Me.Label142.Name = "Label142"
        Me.Label142.Size = New System.Drawing.Size(140, 24)
        Me.Label142.Text = "142"
        '
        'Label152
        '
        Me.Label152.Location = New System.Drawing.Point(592, 36)
        Me.Label152.Name = "Label152"
        Me.Label152.Size = New System.Drawing.Size(140, 24)
        Me.Label152.Text = "152"
        '
        'Label162
        '
        Me.Label162.Location = New System.Drawing.Point(8, 64)
        Me.Label162.Name = "Label162"
        Me.Label162.Size = New System.Drawing.Size(140, 24)
        Me.Label162.Text = "162"
        '
        'CheckBox32
        '
        Me.CheckBox32.Location = New System.Drawing.Point(154, 64)
        Me.CheckBox32.Name = "CheckBox32"
        Me.CheckBox32.Size = New System.Drawing.Size(140, 24)
        Me.CheckBox32.Text = "32"
        '
        'TabControl12
        '
        Me.TabControl12.Controls.Add(Me.TabPage22)
        Me.TabControl12.Controls.Add(Me.TabPage32)
        Me.TabControl12.Controls.Add(Me.TabPage13)
        Me.TabControl12.Location = New System.Drawing.Point(8, 140)
        Me.TabControl12.Name = "TabControl12"
        Me.TabControl12.Size = New System.Drawing.Size(802, 1156)
        '
        'TabPage22
        '
        Me.TabPage22.Controls.Add(Me.GroupBox32)
        Me.TabPage22.Controls.Add(Me.Panel42)
        Me.TabPage22.Controls.Add(Me.GroupBox42)
        Me.TabPage22.Location = New System.Drawing.Point(4, 22)
        Me.TabPage22.Name = "TabPage22"
        Me.TabPage22.Size = New System.Drawing.Size(770, 276)
        Me.TabPage22.AutoScroll = True
        Me.TabPage22.Text = "22"
        '
        'GroupBox32
        '
        Me.GroupBox32.Controls.Add(Me.Panel32)
        Me.GroupBox32.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox32.Name = "GroupBox32"
        Me.GroupBox32.Size = New System.Drawing.Size(754, 96)
        Me.GroupBox32.Text = "32"
        '
        'Panel32
        '
        Me.Panel32.Controls.Add(Me.Label172)
        Me.Panel32.Controls.Add(Me.TextBox62)
        Me.Panel32.Controls.Add(Me.Label182)
        Me.Panel32.Controls.Add(Me.Label192)
        Me.Panel32.Controls.Add(Me.Label202)
        Me.Panel32.Controls.Add(Me.TextBox72)
        Me.Panel32.Location = New System.Drawing.Point(8, 20)
        Me.Panel32.Name = "Panel32"
        Me.Panel32.Size = New System.Drawing.Size(738, 68)
        '
        'Label172
        '
        Me.Label172.Location = New System.Drawing.Point(8, 8)
        Me.Label172.Name = "Label172"
        Me.Label172.Size = New System.Drawing.Size(140, 24)
        Me.Label172.Text = "172"
        '
        'TextBox62
        '
        Me.TextBox62.Location = New System.Drawing.Point(154, 8)
        Me.TextBox62.Name = "TextBox62"
        Me.TextBox62.Size = New System.Drawing.Size(140, 24)
        '
        'Label182
        '
        Me.Label182.Location = New System.Drawing.Point(300, 8)
        Me.Label182.Name = "Label182"
        Me.Label182.Size = New System.Drawing.Size(140, 24)
        Me.Label182.Text = "182"
        '
        'Label192
        '
        Me.Label192.Location = New System.Drawing.Point(446, 8)
        Me.Label192.Name = "Label192"
        Me.Label192.Size = New System.Drawing.Size(140, 24)
        Me.Label192.Text = "192"
        '
        'Label202
        '
        Me.Label202.Location = New System.Drawing.Point(592, 8)
        Me.Label202.Name = "Label202"
        Me.Label202.Size = New System.Drawing.Size(140, 24)
        Me.Label202.Text = "202"
        '
        'TextBox72
        '
        Me.TextBox72.Location = New System.Drawing.Point(8, 36)
        Me.TextBox72.Name = "TextBox72"
        Me.TextBox72.Size = New System.Drawing.Size(140, 24)
        '
        'Panel42
        '
        Me.Panel42.Controls.Add(Me.TextBox82)
        Me.Panel42.Controls.Add(Me.Label212)
        Me.Panel42.Controls.Add(Me.Label222)
        Me.Panel42.Location = New System.Drawing.Point(8, 112)
        Me.Panel42.Name = "Panel42"
        Me.Panel42.Size = New System.Drawing.Size(446, 60)
        '
        'TextBox82
        '
        Me.TextBox82.Location = New System.Drawing.Point(8, 8)
        Me.TextBox82.Name = "TextBox82"
        Me.TextBox82.Size = New System.Drawing.Size(140, 24)
        '
        'Label212
        '
        Me.Label212.Location = New System.Drawing.Point(154, 8)
        Me.Label212.Name = "Label212"
        Me.Label212.Size = New System.Drawing.Size(140, 24)
        Me.Label212.Text = "212"
        '
        'Label222
        '
        Me.Label222.Location = New System.Drawing.Point(300, 8)
        Me.Label222.Name = "Label222"
        Me.Label222.Size = New System.Drawing.Size(140, 24)
        Me.Label222.Text = "222"
        '
        'GroupBox42
        '
        Me.GroupBox42.Controls.Add(Me.Panel52)
        Me.GroupBox42.Location = New System.Drawing.Point(8, 180)
        Me.GroupBox42.Name = "GroupBox42"
        Me.GroupBox42.Size = New System.Drawing.Size(754, 88)
        Me.GroupBox42.Text = "42"
        '
        'Panel52
        '
        Me.Panel52.Controls.Add(Me.Label232)
        Me.Panel52.Controls.Add(Me.ComboBox52)
        Me.Panel52.Controls.Add(Me.Label242)
        Me.Panel52.Controls.Add(Me.ComboBox62)
        Me.Panel52.Controls.Add(Me.Label252)
        Me.Panel52.Location = New System.Drawing.Point(8, 20)
        Me.Panel52.Name = "Panel52"
        Me.Panel52.Size = New System.Drawing.Size(738, 60)
        '
        'Label232
        '
        Me.Label232.Location = New System.Drawing.Point(8, 8)
        Me.Label232.Name = "Label232"
        Me.Label232.Size = New System.Drawing.Size(140, 24)
        Me.Label232.Text = "232"
        '
        'ComboBox52
        '
        Me.ComboBox52.Location = New System.Drawing.Point(154, 8)
        Me.ComboBox52.Name = "ComboBox52"
        Me.ComboBox52.Size = New System.Drawing.Size(140, 24)
        '
        'Label242
        '
        Me.Label242.Location = New System.Drawing.Point(300, 8)
        Me.Label242.Name = "Label242"
        Me.Label242.Size = New System.Drawing.Size(140, 24)
        Me.Label242.Text = "242"
        '
        'ComboBox62
        '
        Me.ComboBox62.Location = New System.Drawing.Point(446, 8)
        Me.ComboBox62.Name = "ComboBox62"
        Me.ComboBox62.Size = New System.Drawing.Size(140, 24)
        '
        'Label252
        '
        Me.Label252.Location = New System.Drawing.Point(592, 8)
        Me.Label252.Name = "Label252"
        Me.Label252.Size = New System.Drawing.Size(140, 24)
        Me.Label252.Text = "252"
        '
        'TabPage32
        '
        Me.TabPage32.Controls.Add(Me.GroupBox52)
        Me.TabPage32.Controls.Add(Me.GroupBox6)
        Me.TabPage32.Controls.Add(Me.Panel7)
        Me.TabPage32.Location = New System.Drawing.Point(4, 22)
        Me.TabPage32.Name = "TabPage32"
        Me.TabPage32.Size = New System.Drawing.Size(770, 312)
        Me.TabPage32.AutoScroll = True
        Me.TabPage32.Text = "32"
        '
        'GroupBox52
        '
        Me.GroupBox52.Controls.Add(Me.Panel62)
        Me.GroupBox52.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox52.Name = "GroupBox52"
        Me.GroupBox52.Size = New System.Drawing.Size(754, 152)
        Me.GroupBox52.Text = "52"
        '
        'Panel62
        '
        Me.Panel62.Controls.Add(Me.TextBox92)
        Me.Panel62.Controls.Add(Me.Label262)
        Me.Panel62.Controls.Add(Me.Label272)
        Me.Panel62.Controls.Add(Me.ComboBox72)
        Me.Panel62.Controls.Add(Me.Label282)
        Me.Panel62.Controls.Add(Me.ComboBox82)
        Me.Panel62.Controls.Add(Me.Label292)
        Me.Panel62.Controls.Add(Me.Label302)
        Me.Panel62.Controls.Add(Me.ComboBox92)
        Me.Panel62.Controls.Add(Me.TextBox102)
        Me.Panel62.Controls.Add(Me.Label312)
        Me.Panel62.Controls.Add(Me.Label322)
        Me.Panel62.Controls.Add(Me.TextBox112)
        Me.Panel62.Controls.Add(Me.Label332)
        Me.Panel62.Controls.Add(Me.Label342)
        Me.Panel62.Controls.Add(Me.CheckBox4)
        Me.Panel62.Location = New System.Drawing.Point(8, 20)
        Me.Panel62.Name = "Panel62"
        Me.Panel62.Size = New System.Drawing.Size(738, 124)
        '
        'TextBox92
        '
        Me.TextBox92.Location = New System.Drawing.Point(8, 8)
        Me.TextBox92.Name = "TextBox92"
        Me.TextBox92.Size = New System.Drawing.Size(140, 24)
        '
        'Label262
        '
        Me.Label262.Location = New System.Drawing.Point(154, 8)
        Me.Label262.Name = "Label262"
        Me.Label262.Size = New System.Drawing.Size(140, 24)
        Me.Label262.Text = "262"
        '
        'Label272
        '
        Me.Label272.Location = New System.Drawing.Point(300, 8)
        Me.Label272.Name = "Label272"
        Me.Label272.Size = New System.Drawing.Size(140, 24)
        Me.Label272.Text = "272"
        '
        'ComboBox72
        '
        Me.ComboBox72.Location = New System.Drawing.Point(446, 8)
        Me.ComboBox72.Name = "ComboBox72"
        Me.ComboBox72.Size = New System.Drawing.Size(140, 24)
        '
        'Label282
        '
        Me.Label282.Location = New System.Drawing.Point(592, 8)
        Me.Label282.Name = "Label282"
        Me.Label282.Size = New System.Drawing.Size(140, 24)
        Me.Label282.Text = "282"
        '
        'ComboBox82
        '
        Me.ComboBox82.Location = New System.Drawing.Point(8, 36)
        Me.ComboBox82.Name = "ComboBox82"
        Me.ComboBox82.Size = New System.Drawing.Size(140, 24)
        '
        'Label292
        '
        Me.Label292.Location = New System.Drawing.Point(154, 36)
        Me.Label292.Name = "Label292"
        Me.Label292.Size = New System.Drawing.Size(140, 24)
        Me.Label292.Text = "292"
        '
        'Label302
        '
        Me.Label302.Location = New System.Drawing.Point(300, 36)
        Me.Label302.Name = "Label302"
        Me.Label302.Size = New System.Drawing.Size(140, 24)
        Me.Label302.Text = "302"
        '
        'ComboBox92
        '
        Me.ComboBox92.Location = New System.Drawing.Point(446, 36)
        Me.ComboBox92.Name = "ComboBox92"
        Me.ComboBox92.Size = New System.Drawing.Size(140, 24)
        '
        'TextBox102
        '
        Me.TextBox102.Location = New System.Drawing.Point(592, 36)
        Me.TextBox102.Name = "TextBox102"
        Me.TextBox102.Size = New System.Drawing.Size(140, 24)
        '
        'Label312
        '
        Me.Label312.Location = New System.Drawing.Point(8, 64)
        Me.Label312.Name = "Label312"
        Me.Label312.Size = New System.Drawing.Size(140, 24)
        Me.Label312.Text = "312"
        '
        'Label322
        '
        Me.Label322.Location = New System.Drawing.Point(154, 64)
        Me.Label322.Name = "Label322"
        Me.Label322.Size = New System.Drawing.Size(140, 24)
        Me.Label322.Text = "322"
        '
        'TextBox112
        '
        Me.TextBox112.Location = New System.Drawing.Point(300, 64)
        Me.TextBox112.Name = "TextBox112"
        Me.TextBox112.Size = New System.Drawing.Size(140, 24)
        '
        'Label332
        '
        Me.Label332.Location = New System.Drawing.Point(446, 64)
        Me.Label332.Name = "Label332"
        Me.Label332.Size = New System.Drawing.Size(140, 24)
        Me.Label332.Text = "332"
        '
        'Label342
        '
        Me.Label342.Location = New System.Drawing.Point(592, 64)
        Me.Label342.Name = "Label342"
        Me.Label342.Size = New System.Drawing.Size(140, 24)
        Me.Label342.Text = "342"
        '
        'CheckBox4
        '
        Me.CheckBox4.Location = New System.Drawing.Point(8, 92)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(140, 24)
        Me.CheckBox4.Text = "4"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.CheckBox5)
        Me.GroupBox6.Location = New System.Drawing.Point(8, 168)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(154, 60)
        Me.GroupBox6.Text = "6"
        '
        'CheckBox5
        '
        Me.CheckBox5.Location = New System.Drawing.Point(8, 20)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(140, 24)
        Me.CheckBox5.Text = "5"
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.TextBox122)
        Me.Panel7.Controls.Add(Me.Label352)
        Me.Panel7.Controls.Add(Me.Label362)
        Me.Panel7.Controls.Add(Me.Label372)
        Me.Panel7.Controls.Add(Me.ComboBox102)
        Me.Panel7.Controls.Add(Me.Label382)
        Me.Panel7.Controls.Add(Me.ComboBox13)
        Me.Panel7.Controls.Add(Me.Label111)
        Me.Panel7.Location = New System.Drawing.Point(8, 236)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(738, 68)
        '
        'TextBox122
        '
        Me.TextBox122.Location = New System.Drawing.Point(8, 8)
        Me.TextBox122.Name = "TextBox122"
        Me.TextBox122.Size = New System.Drawing.Size(140, 24)
        '
        'Label352
        '
        Me.Label352.Location = New System.Drawing.Point(154, 8)
        Me.Label352.Name = "Label352"
        Me.Label352.Size = New System.Drawing.Size(140, 24)
        Me.Label352.Text = "352"
        '
        'Label362
        '
        Me.Label362.Location = New System.Drawing.Point(300, 8)
        Me.Label362.Name = "Label362"
        Me.Label362.Size = New System.Drawing.Size(140, 24)
        Me.Label362.Text = "362"
        '
        'Label372
        '
        Me.Label372.Location = New System.Drawing.Point(446, 8)
        Me.Label372.Name = "Label372"
        Me.Label372.Size = New System.Drawing.Size(140, 24)
        Me.Label372.Text = "372"
        '
        'ComboBox102
        '
        Me.ComboBox102.Location = New System.Drawing.Point(592, 8)
        Me.ComboBox102.Name = "ComboBox102"
        Me.ComboBox102.Size = New System.Drawing.Size(140, 24)
        '
        'Label382
        '
        Me.Label382.Location = New System.Drawing.Point(8, 36)
        Me.Label382.Name = "Label382"
        Me.Label382.Size = New System.Drawing.Size(140, 24)
        Me.Label382.Text = "382"
        '
        'ComboBox13
        '
        Me.ComboBox13.Location = New System.Drawing.Point(154, 36)
        Me.ComboBox13.Name = "ComboBox13"
        Me.ComboBox13.Size = New System.Drawing.Size(140, 24)
        '
        'Label111
        '
        Me.Label111.Location = New System.Drawing.Point(300, 36)
        Me.Label111.Name = "Label111"
        Me.Label111.Size = New System.Drawing.Size(140, 24)
        Me.Label111.Text = "111"
        '
        'TabPage13
        '
        Me.TabPage13.Controls.Add(Me.GroupBox13)
        Me.TabPage13.Controls.Add(Me.TabControl13)
        Me.TabPage13.Location = New System.Drawing.Point(4, 22)
        Me.TabPage13.Name = "TabPage13"
        Me.TabPage13.Size = New System.Drawing.Size(794, 1126)
        Me.TabPage13.AutoScroll = True
        Me.TabPage13.Text = "13"
        '
        'GroupBox13
        '
        Me.GroupBox13.Controls.Add(Me.Panel13)
        Me.GroupBox13.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Size = New System.Drawing.Size(754, 124)
        Me.GroupBox13.Text = "13"
        '
        'Panel13
        '
        Me.Panel13.Controls.Add(Me.TextBox14)
        Me.Panel13.Controls.Add(Me.Label211)
        Me.Panel13.Controls.Add(Me.Label311)
        Me.Panel13.Controls.Add(Me.ComboBox23)
        Me.Panel13.Controls.Add(Me.Label43)
        Me.Panel13.Controls.Add(Me.ComboBox33)
        Me.Panel13.Controls.Add(Me.Label53)
        Me.Panel13.Controls.Add(Me.TextBox23)
        Me.Panel13.Controls.Add(Me.Label63)
        Me.Panel13.Controls.Add(Me.Label73)
        Me.Panel13.Controls.Add(Me.Label83)
        Me.Panel13.Controls.Add(Me.CheckBox13)
        Me.Panel13.Location = New System.Drawing.Point(8, 20)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(738, 96)
        '
        'TextBox14
        '
        Me.TextBox14.Location = New System.Drawing.Point(8, 8)
        Me.TextBox14.Name = "TextBox14"
        Me.TextBox14.Size = New System.Drawing.Size(140, 24)
        '
        'Label211
        '
        Me.Label211.Location = New System.Drawing.Point(154, 8)
        Me.Label211.Name = "Label211"
        Me.Label211.Size = New System.Drawing.Size(140, 24)
        Me.Label211.Text = "211"
        '
        'Label311
        '
        Me.Label311.Location = New System.Drawing.Point(300, 8)
        Me.Label311.Name = "Label311"
        Me.Label311.Size = New System.Drawing.Size(140, 24)
        Me.Label311.Text = "311"
        '
        'ComboBox23
        '
        Me.ComboBox23.Location = New System.Drawing.Point(446, 8)
        Me.ComboBox23.Name = "ComboBox23"
        Me.ComboBox23.Size = New System.Drawing.Size(140, 24)
        '
        'Label43
        '
        Me.Label43.Location = New System.Drawing.Point(592, 8)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(140, 24)
        Me.Label43.Text = "43"
        '
        'ComboBox33
        '
        Me.ComboBox33.Location = New System.Drawing.Point(8, 36)
        Me.ComboBox33.Name = "ComboBox33"
        Me.ComboBox33.Size = New System.Drawing.Size(140, 24)
        '
        'Label53
        '
        Me.Label53.Location = New System.Drawing.Point(154, 36)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(140, 24)
        Me.Label53.Text = "53"
        '
        'TextBox23
        '
        Me.TextBox23.Location = New System.Drawing.Point(300, 36)
        Me.TextBox23.Name = "TextBox23"
        Me.TextBox23.Size = New System.Drawing.Size(140, 24)
        '
        'Label63
        '
        Me.Label63.Location = New System.Drawing.Point(446, 36)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(140, 24)
        Me.Label63.Text = "63"
        '
        'Label73
        '
        Me.Label73.Location = New System.Drawing.Point(592, 36)
        Me.Label73.Name = "Label73"
        Me.Label73.Size = New System.Drawing.Size(140, 24)
        Me.Label73.Text = "73"
        '
        'Label83
        '
        Me.Label83.Location = New System.Drawing.Point(8, 64)
        Me.Label83.Name = "Label83"
        Me.Label83.Size = New System.Drawing.Size(140, 24)
        Me.Label83.Text = "83"
        '
        'CheckBox13
        '
        Me.CheckBox13.Location = New System.Drawing.Point(154, 64)
        Me.CheckBox13.Name = "CheckBox13"
        Me.CheckBox13.Size = New System.Drawing.Size(140, 24)
        Me.CheckBox13.Text = "13"
        '
        'TabControl13
        '
        Me.TabControl13.Controls.Add(Me.TabPage23)
        Me.TabControl13.Controls.Add(Me.TabPage33)
        Me.TabControl13.Controls.Add(Me.FirstTabPage)
        Me.TabControl13.Controls.Add(Me.SecondTabPage)
        Me.TabControl13.Location = New System.Drawing.Point(8, 140)
        Me.TabControl13.Name = "TabControl13"
        Me.TabControl13.Size = New System.Drawing.Size(778, 978)
        '
        'TabPage23
        '
        Me.TabPage23.Controls.Add(Me.GroupBox23)
        Me.TabPage23.Controls.Add(Me.GroupBox33)
        Me.TabPage23.Controls.Add(Me.Panel43)
        Me.TabPage23.Controls.Add(Me.GroupBox43)
        Me.TabPage23.Location = New System.Drawing.Point(4, 22)
        Me.TabPage23.Name = "TabPage23"
        Me.TabPage23.Size = New System.Drawing.Size(770, 388)
        Me.TabPage23.AutoScroll = True
        Me.TabPage23.Text = "23"
        '
        'GroupBox23
        '
        Me.GroupBox23.Controls.Add(Me.Panel23)
        Me.GroupBox23.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox23.Name = "GroupBox23"
        Me.GroupBox23.Size = New System.Drawing.Size(754, 96)
        Me.GroupBox23.Text = "23"
        '
        'Panel23
        '
        Me.Panel23.Controls.Add(Me.ComboBox43)
        Me.Panel23.Controls.Add(Me.Label93)
        Me.Panel23.Controls.Add(Me.ComboBox53)
        Me.Panel23.Controls.Add(Me.Label103)
        Me.Panel23.Controls.Add(Me.TextBox33)
        Me.Panel23.Controls.Add(Me.Label113)
        Me.Panel23.Controls.Add(Me.Label123)
        Me.Panel23.Controls.Add(Me.Label133)
        Me.Panel23.Controls.Add(Me.CheckBox23)
        Me.Panel23.Location = New System.Drawing.Point(8, 20)
        Me.Panel23.Name = "Panel23"
        Me.Panel23.Size = New System.Drawing.Size(738, 68)
        '
        'ComboBox43
        '
        Me.ComboBox43.Location = New System.Drawing.Point(8, 8)
        Me.ComboBox43.Name = "ComboBox43"
        Me.ComboBox43.Size = New System.Drawing.Size(140, 24)
        '
        'Label93
        '
        Me.Label93.Location = New System.Drawing.Point(154, 8)
        Me.Label93.Name = "Label93"
        Me.Label93.Size = New System.Drawing.Size(140, 24)
        Me.Label93.Text = "93"
        '
        'ComboBox53
        '
        Me.ComboBox53.Location = New System.Drawing.Point(300, 8)
        Me.ComboBox53.Name = "ComboBox53"
        Me.ComboBox53.Size = New System.Drawing.Size(140, 24)
        '
        'Label103
        '
        Me.Label103.Location = New System.Drawing.Point(446, 8)
        Me.Label103.Name = "Label103"
        Me.Label103.Size = New System.Drawing.Size(140, 24)
        Me.Label103.Text = "103"
        '
        'TextBox33
        '
        Me.TextBox33.Location = New System.Drawing.Point(592, 8)
        Me.TextBox33.Name = "TextBox33"
        Me.TextBox33.Size = New System.Drawing.Size(140, 24)
        '
        'Label113
        '
        Me.Label113.Location = New System.Drawing.Point(8, 36)
        Me.Label113.Name = "Label113"
        Me.Label113.Size = New System.Drawing.Size(140, 24)
        Me.Label113.Text = "113"
        '
        'Label123
        '
        Me.Label123.Location = New System.Drawing.Point(154, 36)
        Me.Label123.Name = "Label123"
        Me.Label123.Size = New System.Drawing.Size(140, 24)
        Me.Label123.Text = "123"
        '
        'Label133
        '
        Me.Label133.Location = New System.Drawing.Point(300, 36)
        Me.Label133.Name = "Label133"
        Me.Label133.Size = New System.Drawing.Size(140, 24)
        Me.Label133.Text = "133"
        '
        'CheckBox23
        '
        Me.CheckBox23.Location = New System.Drawing.Point(446, 36)
        Me.CheckBox23.Name = "CheckBox23"
        Me.CheckBox23.Size = New System.Drawing.Size(140, 24)
        Me.CheckBox23.Text = "23"
        '
        'GroupBox33
        '
        Me.GroupBox33.Controls.Add(Me.Panel33)
        Me.GroupBox33.Location = New System.Drawing.Point(8, 112)
        Me.GroupBox33.Name = "GroupBox33"
        Me.GroupBox33.Size = New System.Drawing.Size(754, 96)
        Me.GroupBox33.Text = "33"
        '
        'Panel33
        '
        Me.Panel33.Controls.Add(Me.Label143)
        Me.Panel33.Controls.Add(Me.TextBox43)
        Me.Panel33.Controls.Add(Me.Label153)
        Me.Panel33.Controls.Add(Me.Label163)
        Me.Panel33.Controls.Add(Me.Label173)
        Me.Panel33.Controls.Add(Me.TextBox53)
        Me.Panel33.Location = New System.Drawing.Point(8, 20)
        Me.Panel33.Name = "Panel33"
        Me.Panel33.Size = New System.Drawing.Size(738, 68)
        '
        'Label143
        '
        Me.Label143.Location = New System.Drawing.Point(8, 8)
        Me.Label143.Name = "Label143"
        Me.Label143.Size = New System.Drawing.Size(140, 24)
        Me.Label143.Text = "143"
        '
        'TextBox43
        '
        Me.TextBox43.Location = New System.Drawing.Point(154, 8)
        Me.TextBox43.Name = "TextBox43"
        Me.TextBox43.Size = New System.Drawing.Size(140, 24)
        '
        'Label153
        '
        Me.Label153.Location = New System.Drawing.Point(300, 8)
        Me.Label153.Name = "Label153"
        Me.Label153.Size = New System.Drawing.Size(140, 24)
        Me.Label153.Text = "153"
        '
        'Label163
        '
        Me.Label163.Location = New System.Drawing.Point(446, 8)
        Me.Label163.Name = "Label163"
        Me.Label163.Size = New System.Drawing.Size(140, 24)
        Me.Label163.Text = "163"
        '
        'Label173
        '
        Me.Label173.Location = New System.Drawing.Point(592, 8)
        Me.Label173.Name = "Label173"
        Me.Label173.Size = New System.Drawing.Size(140, 24)
        Me.Label173.Text = "173"
        '
        'TextBox53
        '
        Me.TextBox53.Location = New System.Drawing.Point(8, 36)
        Me.TextBox53.Name = "TextBox53"
        Me.TextBox53.Size = New System.Drawing.Size(140, 24)
        '
        'Panel43
        '
        Me.Panel43.Controls.Add(Me.TextBox63)
        Me.Panel43.Controls.Add(Me.Label183)
        Me.Panel43.Controls.Add(Me.Label193)
        Me.Panel43.Controls.Add(Me.TextBox73)
        Me.Panel43.Controls.Add(Me.Label203)
        Me.Panel43.Controls.Add(Me.Label213)
        Me.Panel43.Location = New System.Drawing.Point(8, 216)
        Me.Panel43.Name = "Panel43"
        Me.Panel43.Size = New System.Drawing.Size(738, 68)
        '
        'TextBox63
        '
        Me.TextBox63.Location = New System.Drawing.Point(8, 8)
        Me.TextBox63.Name = "TextBox63"
        Me.TextBox63.Size = New System.Drawing.Size(140, 24)
        '
        'Label183
        '
        Me.Label183.Location = New System.Drawing.Point(154, 8)
        Me.Label183.Name = "Label183"
        Me.Label183.Size = New System.Drawing.Size(140, 24)
        Me.Label183.Text = "183"
        '
        'Label193
        '
        Me.Label193.Location = New System.Drawing.Point(300, 8)
        Me.Label193.Name = "Label193"
        Me.Label193.Size = New System.Drawing.Size(140, 24)
        Me.Label193.Text = "193"
        '
        'TextBox73
        '
        Me.TextBox73.Location = New System.Drawing.Point(446, 8)
        Me.TextBox73.Name = "TextBox73"
        Me.TextBox73.Size = New System.Drawing.Size(140, 24)
        '
        'Label203
        '
        Me.Label203.Location = New System.Drawing.Point(592, 8)
        Me.Label203.Name = "Label203"
        Me.Label203.Size = New System.Drawing.Size(140, 24)
        Me.Label203.Text = "203"
        '
        'Label213
        '
        Me.Label213.Location = New System.Drawing.Point(8, 36)
        Me.Label213.Name = "Label213"
        Me.Label213.Size = New System.Drawing.Size(140, 24)
        Me.Label213.Text = "213"
        '
        'GroupBox43
        '
        Me.GroupBox43.Controls.Add(Me.Panel53)
        Me.GroupBox43.Location = New System.Drawing.Point(8, 292)
        Me.GroupBox43.Name = "GroupBox43"
        Me.GroupBox43.Size = New System.Drawing.Size(754, 88)
        Me.GroupBox43.Text = "43"
        '
        'Panel53
        '
        Me.Panel53.Controls.Add(Me.Label223)
        Me.Panel53.Controls.Add(Me.ComboBox63)
        Me.Panel53.Controls.Add(Me.Label233)
        Me.Panel53.Controls.Add(Me.ComboBox73)
        Me.Panel53.Controls.Add(Me.Label243)
        Me.Panel53.Location = New System.Drawing.Point(8, 20)
        Me.Panel53.Name = "Panel53"
        Me.Panel53.Size = New System.Drawing.Size(738, 60)
        '
        'Label223
        '
        Me.Label223.Location = New System.Drawing.Point(8, 8)
        Me.Label223.Name = "Label223"
        Me.Label223.Size = New System.Drawing.Size(140, 24)
        Me.Label223.Text = "223"
        '
        'ComboBox63
        '
        Me.ComboBox63.Location = New System.Drawing.Point(154, 8)
        Me.ComboBox63.Name = "ComboBox63"
        Me.ComboBox63.Size = New System.Drawing.Size(140, 24)
        '
        'Label233
        '
        Me.Label233.Location = New System.Drawing.Point(300, 8)
        Me.Label233.Name = "Label233"
        Me.Label233.Size = New System.Drawing.Size(140, 24)
        Me.Label233.Text = "233"
        '
        'ComboBox73
        '
        Me.ComboBox73.Location = New System.Drawing.Point(446, 8)
        Me.ComboBox73.Name = "ComboBox73"
        Me.ComboBox73.Size = New System.Drawing.Size(140, 24)
        '
        'Label243
        '
        Me.Label243.Location = New System.Drawing.Point(592, 8)
        Me.Label243.Name = "Label243"
        Me.Label243.Size = New System.Drawing.Size(140, 24)
        Me.Label243.Text = "243"
        '
        'TabPage33
        '
        Me.TabPage33.Controls.Add(Me.GroupBox53)
        Me.TabPage33.Controls.Add(Me.GroupBox62)
        Me.TabPage33.Controls.Add(Me.GroupBox7)
        Me.TabPage33.Controls.Add(Me.Panel9)
        Me.TabPage33.Controls.Add(Me.Panel10)
        Me.TabPage33.Controls.Add(Me.FirstPanel)
        Me.TabPage33.Controls.Add(Me.SecondPanel)
        Me.TabPage33.Controls.Add(Me.ThirdPanel)
        Me.TabPage33.Controls.Add(Me.FourthPanel)
        Me.TabPage33.Controls.Add(Me.FifthPanel)
        Me.TabPage33.Controls.Add(Me.SixthPanel)
        Me.TabPage33.Location = New System.Drawing.Point(4, 22)
        Me.TabPage33.Name = "TabPage33"
        Me.TabPage33.Size = New System.Drawing.Size(770, 948)
        Me.TabPage33.AutoScroll = True
        Me.TabPage33.Text = "33"
        '
        'GroupBox53
        '
        Me.GroupBox53.Controls.Add(Me.Panel63)
        Me.GroupBox53.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox53.Name = "GroupBox53"
        Me.GroupBox53.Size = New System.Drawing.Size(754, 96)
        Me.GroupBox53.Text = "53"
        '
        'Panel63
        '
        Me.Panel63.Controls.Add(Me.Label253)
        Me.Panel63.Controls.Add(Me.TextBox83)
        Me.Panel63.Controls.Add(Me.Label263)
        Me.Panel63.Controls.Add(Me.Label273)
        Me.Panel63.Controls.Add(Me.TextBox93)
        Me.Panel63.Controls.Add(Me.Label283)
        Me.Panel63.Location = New System.Drawing.Point(8, 20)
        Me.Panel63.Name = "Panel63"
        Me.Panel63.Size = New System.Drawing.Size(738, 68)
        '
        'Label253
        '
        Me.Label253.Location = New System.Drawing.Point(8, 8)
        Me.Label253.Name = "Label253"
        Me.Label253.Size = New System.Drawing.Size(140, 24)
        Me.Label253.Text = "253"
        '
        'TextBox83
        '
        Me.TextBox83.Location = New System.Drawing.Point(154, 8)
        Me.TextBox83.Name = "TextBox83"
        Me.TextBox83.Size = New System.Drawing.Size(140, 24)
        '
        'Label263
        '
        Me.Label263.Location = New System.Drawing.Point(300, 8)
        Me.Label263.Name = "Label263"
        Me.Label263.Size = New System.Drawing.Size(140, 24)
        Me.Label263.Text = "263"
        '
        'Label273
        '
        Me.Label273.Location = New System.Drawing.Point(446, 8)
        Me.Label273.Name = "Label273"
        Me.Label273.Size = New System.Drawing.Size(140, 24)
        Me.Label273.Text = "273"
        '
        'TextBox93
        '
        Me.TextBox93.Location = New System.Drawing.Point(592, 8)
        Me.TextBox93.Name = "TextBox93"
        Me.TextBox93.Size = New System.Drawing.Size(140, 24)
        '
        'Label283
        '
        Me.Label283.Location = New System.Drawing.Point(8, 36)
        Me.Label283.Name = "Label283"
        Me.Label283.Size = New System.Drawing.Size(140, 24)
        Me.Label283.Text = "283"
        '
        'GroupBox62
        '
        Me.GroupBox62.Controls.Add(Me.Panel72)
        Me.GroupBox62.Location = New System.Drawing.Point(8, 112)
        Me.GroupBox62.Name = "GroupBox62"
        Me.GroupBox62.Size = New System.Drawing.Size(754, 96)
        Me.GroupBox62.Text = "62"
        '
        'Panel72
        '
        Me.Panel72.Controls.Add(Me.ComboBox83)
        Me.Panel72.Controls.Add(Me.TextBox103)
        Me.Panel72.Controls.Add(Me.Label293)
        Me.Panel72.Controls.Add(Me.Label303)
        Me.Panel72.Controls.Add(Me.TextBox113)
        Me.Panel72.Controls.Add(Me.Label313)
        Me.Panel72.Controls.Add(Me.Label323)
        Me.Panel72.Location = New System.Drawing.Point(8, 20)
        Me.Panel72.Name = "Panel72"
        Me.Panel72.Size = New System.Drawing.Size(738, 68)
        '
        'ComboBox83
        '
        Me.ComboBox83.Location = New System.Drawing.Point(8, 8)
        Me.ComboBox83.Name = "ComboBox83"
        Me.ComboBox83.Size = New System.Drawing.Size(140, 24)
        '
        'TextBox103
        '
        Me.TextBox103.Location = New System.Drawing.Point(154, 8)
        Me.TextBox103.Name = "TextBox103"
        Me.TextBox103.Size = New System.Drawing.Size(140, 24)
        '
        'Label293
        '
        Me.Label293.Location = New System.Drawing.Point(300, 8)
        Me.Label293.Name = "Label293"
        Me.Label293.Size = New System.Drawing.Size(140, 24)
        Me.Label293.Text = "293"
        '
        'Label303
        '
        Me.Label303.Location = New System.Drawing.Point(446, 8)
        Me.Label303.Name = "Label303"
        Me.Label303.Size = New System.Drawing.Size(140, 24)
        Me.Label303.Text = "303"
        '
        'TextBox113
        '
        Me.TextBox113.Location = New System.Drawing.Point(592, 8)
        Me.TextBox113.Name = "TextBox113"
        Me.TextBox113.Size = New System.Drawing.Size(140, 24)
        '
        'Label313
        '
        Me.Label313.Location = New System.Drawing.Point(8, 36)
        Me.Label313.Name = "Label313"
        Me.Label313.Size = New System.Drawing.Size(140, 24)
        Me.Label313.Text = "313"
        '
        'Label323
        '
        Me.Label323.Location = New System.Drawing.Point(154, 36)
        Me.Label323.Name = "Label323"
        Me.Label323.Size = New System.Drawing.Size(140, 24)
        Me.Label323.Text = "323"
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Panel8)
        Me.GroupBox7.Location = New System.Drawing.Point(8, 216)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(754, 88)
        Me.GroupBox7.Text = "7"
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.Label333)
        Me.Panel8.Controls.Add(Me.ComboBox93)
        Me.Panel8.Controls.Add(Me.Label343)
        Me.Panel8.Controls.Add(Me.ComboBox103)
        Me.Panel8.Controls.Add(Me.Label353)
        Me.Panel8.Location = New System.Drawing.Point(8, 20)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(738, 60)
        '
        'Label333
        '
        Me.Label333.Location = New System.Drawing.Point(8, 8)
        Me.Label333.Name = "Label333"
        Me.Label333.Size = New System.Drawing.Size(140, 24)
        Me.Label333.Text = "333"
        '
        'ComboBox93
        '
        Me.ComboBox93.Location = New System.Drawing.Point(154, 8)
        Me.ComboBox93.Name = "ComboBox93"
        Me.ComboBox93.Size = New System.Drawing.Size(140, 24)
        '
        'Label343
        '
        Me.Label343.Location = New System.Drawing.Point(300, 8)
        Me.Label343.Name = "Label343"
        Me.Label343.Size = New System.Drawing.Size(140, 24)
        Me.Label343.Text = "343"
        '
        'ComboBox103
        '
        Me.ComboBox103.Location = New System.Drawing.Point(446, 8)
        Me.ComboBox103.Name = "ComboBox103"
        Me.ComboBox103.Size = New System.Drawing.Size(140, 24)
        '
        'Label353
        '
        Me.Label353.Location = New System.Drawing.Point(592, 8)
        Me.Label353.Name = "Label353"
        Me.Label353.Size = New System.Drawing.Size(140, 24)
        Me.Label353.Text = "353"
        '
        'Panel9
        '
        Me.Panel9.Location = New System.Drawing.Point(8, 312)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(120, 60)
        '
        'Panel10
        '
        Me.Panel10.Controls.Add(Me.TextBox123)
        Me.Panel10.Controls.Add(Me.Label363)
        Me.Panel10.Controls.Add(Me.Label373)
        Me.Panel10.Controls.Add(Me.Label383)
        Me.Panel10.Location = New System.Drawing.Point(8, 380)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(592, 60)
        '
        'TextBox123
        '
        Me.TextBox123.Location = New System.Drawing.Point(8, 8)
        Me.TextBox123.Name = "TextBox123"
        Me.TextBox123.Size = New System.Drawing.Size(140, 24)
        '
        'Label363
        '
        Me.Label363.Location = New System.Drawing.Point(154, 8)
        Me.Label363.Name = "Label363"
        Me.Label363.Size = New System.Drawing.Size(140, 24)
        Me.Label363.Text = "363"
        '
        'Label373
        '
        Me.Label373.Location = New System.Drawing.Point(300, 8)
        Me.Label373.Name = "Label373"
        Me.Label373.Size = New System.Drawing.Size(140, 24)
        Me.Label373.Text = "373"
        '
        'Label383
        '
        Me.Label383.Location = New System.Drawing.Point(446, 8)
        Me.Label383.Name = "Label383"
        Me.Label383.Size = New System.Drawing.Size(140, 24)
        Me.Label383.Text = "383"
        '
        'FirstPanel
        '
        Me.FirstPanel.Location = New System.Drawing.Point(8, 448)
        Me.FirstPanel.Name = "FirstPanel"
        Me.FirstPanel.Size = New System.Drawing.Size(120, 60)
        '
        'SecondPanel
        '
        Me.SecondPanel.Controls.Add(Me.FirstTextBox)
        Me.SecondPanel.Controls.Add(Me.FirstLabel)
        Me.SecondPanel.Controls.Add(Me.SecondLabel)
        Me.SecondPanel.Controls.Add(Me.ThirdLabel)
        Me.SecondPanel.Location = New System.Drawing.Point(8, 516)
        Me.SecondPanel.Name = "SecondPanel"
        Me.SecondPanel.Size = New System.Drawing.Size(592, 60)
        '
        'FirstTextBox
        '
        Me.FirstTextBox.Location = New System.Drawing.Point(8, 8)
        Me.FirstTextBox.Name = "FirstTextBox"
        Me.FirstTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'FirstLabel
        '
        Me.FirstLabel.Location = New System.Drawing.Point(154, 8)
        Me.FirstLabel.Name = "FirstLabel"
        Me.FirstLabel.Size = New System.Drawing.Size(140, 24)
        Me.FirstLabel.Text = "First"
        '
        'SecondLabel
        '
        Me.SecondLabel.Location = New System.Drawing.Point(300, 8)
        Me.SecondLabel.Name = "SecondLabel"
        Me.SecondLabel.Size = New System.Drawing.Size(140, 24)
        Me.SecondLabel.Text = "Second"
        '
        'ThirdLabel
        '
        Me.ThirdLabel.Location = New System.Drawing.Point(446, 8)
        Me.ThirdLabel.Name = "ThirdLabel"
        Me.ThirdLabel.Size = New System.Drawing.Size(140, 24)
        Me.ThirdLabel.Text = "Third"
        '
        'ThirdPanel
        '
        Me.ThirdPanel.Location = New System.Drawing.Point(8, 584)
        Me.ThirdPanel.Name = "ThirdPanel"
        Me.ThirdPanel.Size = New System.Drawing.Size(120, 60)
        '
        'FourthPanel
        '
        Me.FourthPanel.Controls.Add(Me.SecondTextBox)
        Me.FourthPanel.Controls.Add(Me.FourthLabel)
        Me.FourthPanel.Controls.Add(Me.FifthLabel)
        Me.FourthPanel.Controls.Add(Me.SixthLabel)
        Me.FourthPanel.Location = New System.Drawing.Point(8, 652)
        Me.FourthPanel.Name = "FourthPanel"
        Me.FourthPanel.Size = New System.Drawing.Size(592, 60)
        '
        'SecondTextBox
        '
        Me.SecondTextBox.Location = New System.Drawing.Point(8, 8)
        Me.SecondTextBox.Name = "SecondTextBox"
        Me.SecondTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'FourthLabel
        '
        Me.FourthLabel.Location = New System.Drawing.Point(154, 8)
        Me.FourthLabel.Name = "FourthLabel"
        Me.FourthLabel.Size = New System.Drawing.Size(140, 24)
        Me.FourthLabel.Text = "Fourth"
        '
        'FifthLabel
        '
        Me.FifthLabel.Location = New System.Drawing.Point(300, 8)
        Me.FifthLabel.Name = "FifthLabel"
        Me.FifthLabel.Size = New System.Drawing.Size(140, 24)
        Me.FifthLabel.Text = "Fifth"
        '
        'SixthLabel
        '
        Me.SixthLabel.Location = New System.Drawing.Point(446, 8)
        Me.SixthLabel.Name = "SixthLabel"
        Me.SixthLabel.Size = New System.Drawing.Size(140, 24)
        Me.SixthLabel.Text = "Sixth"
        '
        'FifthPanel
        '
        Me.FifthPanel.Location = New System.Drawing.Point(8, 720)
        Me.FifthPanel.Name = "FifthPanel"
        Me.FifthPanel.Size = New System.Drawing.Size(120, 60)
        '
        'SixthPanel
        '
        Me.SixthPanel.Controls.Add(Me.ThirdTextBox)
        Me.SixthPanel.Controls.Add(Me.SeventhLabel)
        Me.SixthPanel.Controls.Add(Me.EighthLabel)
        Me.SixthPanel.Controls.Add(Me.NinthLabel)
        Me.SixthPanel.Controls.Add(Me.TenthLabel)
        Me.SixthPanel.Controls.Add(Me.FourthTextBox)
        Me.SixthPanel.Controls.Add(Me.EleventhLabel)
        Me.SixthPanel.Controls.Add(Me.FifthTextBox)
        Me.SixthPanel.Controls.Add(Me.SixthTextBox)
        Me.SixthPanel.Controls.Add(Me.SeventhTextBox)
        Me.SixthPanel.Controls.Add(Me.EighthTextBox)
        Me.SixthPanel.Controls.Add(Me.NinthTextBox)
        Me.SixthPanel.Controls.Add(Me.TenthTextBox)
        Me.SixthPanel.Controls.Add(Me.EleventhTextBox)
        Me.SixthPanel.Controls.Add(Me.TwelfthTextBox)
        Me.SixthPanel.Controls.Add(Me.ThirteenthTextBox)
        Me.SixthPanel.Controls.Add(Me.FourteenthTextBox)
        Me.SixthPanel.Controls.Add(Me.FifteenthTextBox)
        Me.SixthPanel.Controls.Add(Me.SixteenthTextBox)
        Me.SixthPanel.Controls.Add(Me.SeventeenthTextBox)
        Me.SixthPanel.Controls.Add(Me.EighteenthTextBox)
        Me.SixthPanel.Controls.Add(Me.NineteenthTextBox)
        Me.SixthPanel.Controls.Add(Me.TwentiethTextBox)
        Me.SixthPanel.Controls.Add(Me.TwentyFirstTextBox)
        Me.SixthPanel.Location = New System.Drawing.Point(8, 788)
        Me.SixthPanel.Name = "SixthPanel"
        Me.SixthPanel.Size = New System.Drawing.Size(738, 152)
        '
        'ThirdTextBox
        '
        Me.ThirdTextBox.Location = New System.Drawing.Point(8, 8)
        Me.ThirdTextBox.Name = "ThirdTextBox"
        Me.ThirdTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'SeventhLabel
        '
        Me.SeventhLabel.Location = New System.Drawing.Point(154, 8)
        Me.SeventhLabel.Name = "SeventhLabel"
        Me.SeventhLabel.Size = New System.Drawing.Size(140, 24)
        Me.SeventhLabel.Text = "Seventh"
        '
        'EighthLabel
        '
        Me.EighthLabel.Location = New System.Drawing.Point(300, 8)
        Me.EighthLabel.Name = "EighthLabel"
        Me.EighthLabel.Size = New System.Drawing.Size(140, 24)
        Me.EighthLabel.Text = "Eighth"
        '
        'NinthLabel
        '
        Me.NinthLabel.Location = New System.Drawing.Point(446, 8)
        Me.NinthLabel.Name = "NinthLabel"
        Me.NinthLabel.Size = New System.Drawing.Size(140, 24)
        Me.NinthLabel.Text = "Ninth"
        '
        'TenthLabel
        '
        Me.TenthLabel.Location = New System.Drawing.Point(592, 8)
        Me.TenthLabel.Name = "TenthLabel"
        Me.TenthLabel.Size = New System.Drawing.Size(140, 24)
        Me.TenthLabel.Text = "Tenth"
        '
        'FourthTextBox
        '
        Me.FourthTextBox.Location = New System.Drawing.Point(8, 36)
        Me.FourthTextBox.Name = "FourthTextBox"
        Me.FourthTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'EleventhLabel
        '
        Me.EleventhLabel.Location = New System.Drawing.Point(154, 36)
        Me.EleventhLabel.Name = "EleventhLabel"
        Me.EleventhLabel.Size = New System.Drawing.Size(140, 24)
        Me.EleventhLabel.Text = "Eleventh"
        '
        'FifthTextBox
        '
        Me.FifthTextBox.Location = New System.Drawing.Point(300, 36)
        Me.FifthTextBox.Name = "FifthTextBox"
        Me.FifthTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'SixthTextBox
        '
        Me.SixthTextBox.Location = New System.Drawing.Point(446, 36)
        Me.SixthTextBox.Name = "SixthTextBox"
        Me.SixthTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'SeventhTextBox
        '
        Me.SeventhTextBox.Location = New System.Drawing.Point(592, 36)
        Me.SeventhTextBox.Name = "SeventhTextBox"
        Me.SeventhTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'EighthTextBox
        '
        Me.EighthTextBox.Location = New System.Drawing.Point(8, 64)
        Me.EighthTextBox.Name = "EighthTextBox"
        Me.EighthTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'NinthTextBox
        '
        Me.NinthTextBox.Location = New System.Drawing.Point(154, 64)
        Me.NinthTextBox.Name = "NinthTextBox"
        Me.NinthTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'TenthTextBox
        '
        Me.TenthTextBox.Location = New System.Drawing.Point(300, 64)
        Me.TenthTextBox.Name = "TenthTextBox"
        Me.TenthTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'EleventhTextBox
        '
        Me.EleventhTextBox.Location = New System.Drawing.Point(446, 64)
        Me.EleventhTextBox.Name = "EleventhTextBox"
        Me.EleventhTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'TwelfthTextBox
        '
        Me.TwelfthTextBox.Location = New System.Drawing.Point(592, 64)
        Me.TwelfthTextBox.Name = "TwelfthTextBox"
        Me.TwelfthTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'ThirteenthTextBox
        '
        Me.ThirteenthTextBox.Location = New System.Drawing.Point(8, 92)
        Me.ThirteenthTextBox.Name = "ThirteenthTextBox"
        Me.ThirteenthTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'FourteenthTextBox
        '
        Me.FourteenthTextBox.Location = New System.Drawing.Point(154, 92)
        Me.FourteenthTextBox.Name = "FourteenthTextBox"
        Me.FourteenthTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'FifteenthTextBox
        '
        Me.FifteenthTextBox.Location = New System.Drawing.Point(300, 92)
        Me.FifteenthTextBox.Name = "FifteenthTextBox"
        Me.FifteenthTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'SixteenthTextBox
        '
        Me.SixteenthTextBox.Location = New System.Drawing.Point(446, 92)
        Me.SixteenthTextBox.Name = "SixteenthTextBox"
        Me.SixteenthTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'SeventeenthTextBox
        '
        Me.SeventeenthTextBox.Location = New System.Drawing.Point(592, 92)
        Me.SeventeenthTextBox.Name = "SeventeenthTextBox"
        Me.SeventeenthTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'EighteenthTextBox
        '
        Me.EighteenthTextBox.Location = New System.Drawing.Point(8, 120)
        Me.EighteenthTextBox.Name = "EighteenthTextBox"
        Me.EighteenthTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'NineteenthTextBox
        '
        Me.NineteenthTextBox.Location = New System.Drawing.Point(154, 120)
        Me.NineteenthTextBox.Name = "NineteenthTextBox"
        Me.NineteenthTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'TwentiethTextBox
        '
        Me.TwentiethTextBox.Location = New System.Drawing.Point(300, 120)
        Me.TwentiethTextBox.Name = "TwentiethTextBox"
        Me.TwentiethTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'TwentyFirstTextBox
        '
        Me.TwentyFirstTextBox.Location = New System.Drawing.Point(446, 120)
        Me.TwentyFirstTextBox.Name = "TwentyFirstTextBox"
        Me.TwentyFirstTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'FirstTabPage
        '
        Me.FirstTabPage.Controls.Add(Me.FirstGroupBox)
        Me.FirstTabPage.Location = New System.Drawing.Point(4, 22)
        Me.FirstTabPage.Name = "FirstTabPage"
        Me.FirstTabPage.Size = New System.Drawing.Size(462, 232)
        Me.FirstTabPage.AutoScroll = True
        Me.FirstTabPage.Text = "First"
        '
        'FirstGroupBox
        '
        Me.FirstGroupBox.Controls.Add(Me.FirstCheckBox)
        Me.FirstGroupBox.Controls.Add(Me.FirstButton)
        Me.FirstGroupBox.Controls.Add(Me.SecondButton)
        Me.FirstGroupBox.Controls.Add(Me.FirstDataGrid)
        Me.FirstGroupBox.Location = New System.Drawing.Point(8, 8)
        Me.FirstGroupBox.Name = "FirstGroupBox"
        Me.FirstGroupBox.Size = New System.Drawing.Size(446, 216)
        Me.FirstGroupBox.Text = "First"
        '
        'FirstCheckBox
        '
        Me.FirstCheckBox.Location = New System.Drawing.Point(8, 20)
        Me.FirstCheckBox.Name = "FirstCheckBox"
        Me.FirstCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.FirstCheckBox.Text = "First"
        '
        'FirstButton
        '
        Me.FirstButton.Location = New System.Drawing.Point(154, 20)
        Me.FirstButton.Name = "FirstButton"
        Me.FirstButton.Size = New System.Drawing.Size(140, 24)
        Me.FirstButton.Text = "First"
        '
        'SecondButton
        '
        Me.SecondButton.Location = New System.Drawing.Point(300, 20)
        Me.SecondButton.Name = "SecondButton"
        Me.SecondButton.Size = New System.Drawing.Size(140, 24)
        Me.SecondButton.Text = "Second"
        '
        'FirstDataGrid
        '
        Me.FirstDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FirstTextColumn, Me.FirstButtonColumn})
        Me.FirstDataGrid.Location = New System.Drawing.Point(8, 48)
        Me.FirstDataGrid.Name = "FirstDataGrid"
        Me.FirstDataGrid.Size = New System.Drawing.Size(420, 160)
        '
        'FirstTextColumn
        '
        Me.FirstTextColumn.Name = "FirstTextColumn"
        Me.FirstTextColumn.HeaderText = "First Text Column"
        '
        'FirstButtonColumn
        '
        Me.FirstButtonColumn.Name = "FirstButtonColumn"
        Me.FirstButtonColumn.HeaderText = "First Button Column"
        '
        'SecondTabPage
        '
        Me.SecondTabPage.Controls.Add(Me.ThirdButton)
        Me.SecondTabPage.Controls.Add(Me.SecondDataGrid)
        Me.SecondTabPage.Controls.Add(Me.SecondGroupBox)
        Me.SecondTabPage.Location = New System.Drawing.Point(4, 22)
        Me.SecondTabPage.Name = "SecondTabPage"
        Me.SecondTabPage.Size = New System.Drawing.Size(770, 280)
        Me.SecondTabPage.AutoScroll = True
        Me.SecondTabPage.Text = "Second"
        '
        'ThirdButton
        '
        Me.ThirdButton.Location = New System.Drawing.Point(8, 8)
        Me.ThirdButton.Name = "ThirdButton"
        Me.ThirdButton.Size = New System.Drawing.Size(140, 24)
        Me.ThirdButton.Text = "Third"
        '
        'SecondDataGrid
        '
        Me.SecondDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SecondTextColumn, Me.SecondButtonColumn})
        Me.SecondDataGrid.Location = New System.Drawing.Point(154, 8)
        Me.SecondDataGrid.Name = "SecondDataGrid"
        Me.SecondDataGrid.Size = New System.Drawing.Size(420, 160)
        '
        'SecondTextColumn
        '
        Me.SecondTextColumn.Name = "SecondTextColumn"
        Me.SecondTextColumn.HeaderText = "Second Text Column"
        '
        'SecondButtonColumn
        '
        Me.SecondButtonColumn.Name = "SecondButtonColumn"
        Me.SecondButtonColumn.HeaderText = "Second Button Column"
        '
        'SecondGroupBox
        '
        Me.SecondGroupBox.Controls.Add(Me.SeventhPanel)
        Me.SecondGroupBox.Location = New System.Drawing.Point(8, 176)
        Me.SecondGroupBox.Name = "SecondGroupBox"
        Me.SecondGroupBox.Size = New System.Drawing.Size(754, 96)
        Me.SecondGroupBox.Text = "Second"
        '
        'SeventhPanel
        '
        Me.SeventhPanel.Controls.Add(Me.TwelfthLabel)
        Me.SeventhPanel.Controls.Add(Me.FirstToggleButton)
        Me.SeventhPanel.Controls.Add(Me.SecondToggleButton)
        Me.SeventhPanel.Controls.Add(Me.ThirdToggleButton)
        Me.SeventhPanel.Controls.Add(Me.SecondCheckBox)
        Me.SeventhPanel.Controls.Add(Me.TwentySecondTextBox)
        Me.SeventhPanel.Controls.Add(Me.ThirteenthLabel)
        Me.SeventhPanel.Controls.Add(Me.FourteenthLabel)
        Me.SeventhPanel.Location = New System.Drawing.Point(8, 20)
        Me.SeventhPanel.Name = "SeventhPanel"
        Me.SeventhPanel.Size = New System.Drawing.Size(738, 68)
        '
        'TwelfthLabel
        '
        Me.TwelfthLabel.Location = New System.Drawing.Point(8, 8)
        Me.TwelfthLabel.Name = "TwelfthLabel"
        Me.TwelfthLabel.Size = New System.Drawing.Size(140, 24)
        Me.TwelfthLabel.Text = "Twelfth"
        '
        'FirstToggleButton
        '
        Me.FirstToggleButton.Location = New System.Drawing.Point(154, 8)
        Me.FirstToggleButton.Name = "FirstToggleButton"
        Me.FirstToggleButton.Size = New System.Drawing.Size(140, 24)
        Me.FirstToggleButton.Text = "First Toggle"
        '
        'SecondToggleButton
        '
        Me.SecondToggleButton.Location = New System.Drawing.Point(300, 8)
        Me.SecondToggleButton.Name = "SecondToggleButton"
        Me.SecondToggleButton.Size = New System.Drawing.Size(140, 24)
        Me.SecondToggleButton.Text = "Second Toggle"
        '
        'ThirdToggleButton
        '
        Me.ThirdToggleButton.Location = New System.Drawing.Point(446, 8)
        Me.ThirdToggleButton.Name = "ThirdToggleButton"
        Me.ThirdToggleButton.Size = New System.Drawing.Size(140, 24)
        Me.ThirdToggleButton.Text = "Third Toggle"
        '
        'SecondCheckBox
        '
        Me.SecondCheckBox.Location = New System.Drawing.Point(592, 8)
        Me.SecondCheckBox.Name = "SecondCheckBox"
        Me.SecondCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.SecondCheckBox.Text = "Second"
        '
        'TwentySecondTextBox
        '
        Me.TwentySecondTextBox.Location = New System.Drawing.Point(8, 36)
        Me.TwentySecondTextBox.Name = "TwentySecondTextBox"
        Me.TwentySecondTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'ThirteenthLabel
        '
        Me.ThirteenthLabel.Location = New System.Drawing.Point(154, 36)
        Me.ThirteenthLabel.Name = "ThirteenthLabel"
        Me.ThirteenthLabel.Size = New System.Drawing.Size(140, 24)
        Me.ThirteenthLabel.Text = "Thirteenth"
        '
        'FourteenthLabel
        '
        Me.FourteenthLabel.Location = New System.Drawing.Point(300, 36)
        Me.FourteenthLabel.Name = "FourteenthLabel"
        Me.FourteenthLabel.Size = New System.Drawing.Size(140, 24)
        Me.FourteenthLabel.Text = "Fourteenth"
        CType(Me.LogoBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FirstDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SecondDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        '
        'OptionsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(1000, 700)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.groupBox15)
        Me.Controls.Add(Me.panel24)
        Me.Controls.Add(Me.tabControl07)
        Me.Controls.Add(Me.panel34)
        Me.Controls.Add(Me.groupBox34)
        Me.Controls.Add(Me.groupBox35)
        Me.Controls.Add(Me.HeaderGroup)
        Me.Controls.Add(Me.DetailsGroup)
        Me.Controls.Add(Me.ConnectionGroup)
        Me.Controls.Add(Me.MainTabs)
        Me.Name = "OptionsForm"
        Me.SeventhPanel.ResumeLayout(False)
        Me.SecondGroupBox.ResumeLayout(False)
        Me.SecondTabPage.ResumeLayout(False)
        Me.FirstGroupBox.ResumeLayout(False)
        Me.FirstTabPage.ResumeLayout(False)
        Me.SixthPanel.ResumeLayout(False)
        Me.FourthPanel.ResumeLayout(False)
        Me.SecondPanel.ResumeLayout(False)
        Me.Panel10.ResumeLayout(False)
        Me.Panel8.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.Panel72.ResumeLayout(False)
        Me.GroupBox62.ResumeLayout(False)
        Me.Panel63.ResumeLayout(False)
        Me.GroupBox53.ResumeLayout(False)
        Me.TabPage33.ResumeLayout(False)
        Me.Panel53.ResumeLayout(False)
        Me.GroupBox43.ResumeLayout(False)
        Me.Panel43.ResumeLayout(False)
        Me.Panel33.ResumeLayout(False)
        Me.GroupBox33.ResumeLayout(False)
        Me.Panel23.ResumeLayout(False)
        Me.GroupBox23.ResumeLayout(False)
        Me.TabPage23.ResumeLayout(False)
        Me.TabControl13.ResumeLayout(False)
        Me.Panel13.ResumeLayout(False)
        Me.GroupBox13.ResumeLayout(False)
        Me.TabPage13.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.Panel62.ResumeLayout(False)
        Me.GroupBox52.ResumeLayout(False)
        Me.TabPage32.ResumeLayout(False)
        Me.Panel52.ResumeLayout(False)
        Me.GroupBox42.ResumeLayout(False)
        Me.Panel42.ResumeLayout(False)
        Me.Panel32.ResumeLayout(False)
        Me.GroupBox32.ResumeLayout(False)
        Me.TabPage22.ResumeLayout(False)
        Me.TabControl12.ResumeLayout(False)
        Me.Panel22.ResumeLayout(False)
        Me.GroupBox22.ResumeLayout(False)
        Me.TabPage12.ResumeLayout(False)
        Me.Panel12.ResumeLayout(False)
        Me.GroupBox12.ResumeLayout(False)
        Me.OptionPanel7.ResumeLayout(False)
        Me.OptionGroup6.ResumeLayout(False)
        Me.OptionPage4.ResumeLayout(False)
        Me.OptionPanel6.ResumeLayout(False)
        Me.OptionGroup5.ResumeLayout(False)
        Me.OptionPanel5.ResumeLayout(False)
        Me.OptionPanel4.ResumeLayout(False)
        Me.OptionGroup4.ResumeLayout(False)
        Me.OptionPage3.ResumeLayout(False)
        Me.OptionTabs1.ResumeLayout(False)
        Me.OptionPanel3.ResumeLayout(False)
        Me.OptionGroup3.ResumeLayout(False)
        Me.OptionPage2.ResumeLayout(False)
        Me.OptionPanel2.ResumeLayout(False)
        Me.OptionGroup2.ResumeLayout(False)
        Me.OptionPanel1.ResumeLayout(False)
        Me.OptionGroup1.ResumeLayout(False)
        Me.OptionPage1.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.Section7.ResumeLayout(False)
        Me.Group6.ResumeLayout(False)
        Me.Section6.ResumeLayout(False)
        Me.Section5.ResumeLayout(False)
        Me.Group5.ResumeLayout(False)
        Me.Page3.ResumeLayout(False)
        Me.Tabs.ResumeLayout(False)
        Me.Section4.ResumeLayout(False)
        Me.Group4.ResumeLayout(False)
        Me.Page2.ResumeLayout(False)
        Me.Section3.ResumeLayout(False)
        Me.Group3.ResumeLayout(False)
        Me.Section2.ResumeLayout(False)
        Me.Group2.ResumeLayout(False)
        Me.DefaultPage.ResumeLayout(False)
        Me.Section1.ResumeLayout(False)
        Me.Group1.ResumeLayout(False)
        Me.ExportPanel.ResumeLayout(False)
        Me.KeyboardPanel.ResumeLayout(False)
        Me.KeyboardGroup.ResumeLayout(False)
        Me.InputTab.ResumeLayout(False)
        Me.DetailTabs.ResumeLayout(False)
        Me.LocaleGroup.ResumeLayout(False)
        Me.TimeGroup.ResumeLayout(False)
        Me.ColorPanel.ResumeLayout(False)
        Me.ColorGroup.ResumeLayout(False)
        Me.CacheTab.ResumeLayout(False)
        Me.CacheOptionsPanel.ResumeLayout(False)
        Me.ProxyGroup2.ResumeLayout(False)
        Me.ProxyPanel2.ResumeLayout(False)
        Me.NetworkPanel.ResumeLayout(False)
        Me.NetworkGroup.ResumeLayout(False)
        Me.OutputPanel.ResumeLayout(False)
        Me.OutputGroup.ResumeLayout(False)
        Me.ReportTab.ResumeLayout(False)
        Me.MainTabs2.ResumeLayout(False)
        Me.ArchiveTab.ResumeLayout(False)
        Me.ThemePanel.ResumeLayout(False)
        Me.ThemeGroup.ResumeLayout(False)
        Me.CachePanel.ResumeLayout(False)
        Me.CacheGroup.ResumeLayout(False)
        Me.LogPanel.ResumeLayout(False)
        Me.LogGroup.ResumeLayout(False)
        Me.LoggingTab.ResumeLayout(False)
        Me.StoragePanel.ResumeLayout(False)
        Me.StorageGroup.ResumeLayout(False)
        Me.KeywordPanel.ResumeLayout(False)
        Me.AuthPanel.ResumeLayout(False)
        Me.AuthGroup.ResumeLayout(False)
        Me.ProxyPanel.ResumeLayout(False)
        Me.ProxyGroup.ResumeLayout(False)
        Me.NetworkTab.ResumeLayout(False)
        Me.AdvancedTabs.ResumeLayout(False)
        Me.GeneralTab.ResumeLayout(False)
        Me.MainTabs.ResumeLayout(False)
        Me.ConnectionPanel.ResumeLayout(False)
        Me.ConnectionGroup.ResumeLayout(False)
        Me.HeaderPanel.ResumeLayout(False)
        Me.DetailsGroup.ResumeLayout(False)
        Me.ListGroup.ResumeLayout(False)
        Me.FooterGroup.ResumeLayout(False)
        Me.HeaderGroup.ResumeLayout(False)
        Me.panel36.ResumeLayout(False)
        Me.groupBox35.ResumeLayout(False)
        Me.panel35.ResumeLayout(False)
        Me.groupBox34.ResumeLayout(False)
        Me.panel34.ResumeLayout(False)
        Me.panel24.ResumeLayout(False)
        Me.groupBox15.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

End Class
