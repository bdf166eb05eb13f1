<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_PileCapWiz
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
        Me.CapGroup = New System.Windows.Forms.GroupBox()
        Me.CapTopBox = New System.Windows.Forms.TextBox()
        Me.CapTopLabel = New System.Windows.Forms.Label()
        Me.CapTopUnitLabel = New System.Windows.Forms.Label()
        Me.CapWidthBox = New System.Windows.Forms.TextBox()
        Me.CapWidthLabel = New System.Windows.Forms.Label()
        Me.CapLengthBox = New System.Windows.Forms.TextBox()
        Me.CapTitleLabel = New System.Windows.Forms.Label()
        Me.CapRightUnitLabel = New System.Windows.Forms.Label()
        Me.CapLeftUnitLabel = New System.Windows.Forms.Label()
        Me.CapRightLabel = New System.Windows.Forms.Label()
        Me.CapDepthBox = New System.Windows.Forms.TextBox()
        Me.CapBottomLabel = New System.Windows.Forms.Label()
        Me.SpacingGroup = New System.Windows.Forms.GroupBox()
        Me.BottomRowPanel = New System.Windows.Forms.Panel()
        Me.BottomRowButton = New Elegant.Ui.Button()
        Me.ThirdRowPanel = New System.Windows.Forms.Panel()
        Me.ThirdRowLabel = New System.Windows.Forms.Label()
        Me.ThirdRowBox = New System.Windows.Forms.TextBox()
        Me.ThirdRowUnitLabel = New System.Windows.Forms.Label()
        Me.SecondRowPanel = New System.Windows.Forms.Panel()
        Me.SecondRowLabel = New System.Windows.Forms.Label()
        Me.SecondRowBox = New System.Windows.Forms.TextBox()
        Me.SecondRowUnitLabel = New System.Windows.Forms.Label()
        Me.TopRowPanel = New System.Windows.Forms.Panel()
        Me.TopRowStartBox = New System.Windows.Forms.TextBox()
        Me.TopRowUnitLabel = New System.Windows.Forms.Label()
        Me.TopRowLabel = New System.Windows.Forms.Label()
        Me.TopRowEndBox = New System.Windows.Forms.TextBox()
        Me.TopRowEndUnitLabel = New System.Windows.Forms.Label()
        Me.TopRowEndLabel = New System.Windows.Forms.Label()
        Me.ShapeCombo = New System.Windows.Forms.ComboBox()
        Me.PileGroup = New System.Windows.Forms.GroupBox()
        Me.DsPilePanel = New System.Windows.Forms.Panel()
        Me.PileCountLabel = New System.Windows.Forms.Label()
        Me.PileDiameterBox = New System.Windows.Forms.TextBox()
        Me.PileDiameterLabel = New System.Windows.Forms.Label()
        Me.NoPileRadio = New System.Windows.Forms.RadioButton()
        Me.HelicalPileCombo = New System.Windows.Forms.ComboBox()
        Me.RegularPileCombo = New System.Windows.Forms.ComboBox()
        Me.HelicalRadio = New System.Windows.Forms.RadioButton()
        Me.RegularRadio = New System.Windows.Forms.RadioButton()
        Me.UseDsPileCheck = New System.Windows.Forms.CheckBox()
        Me.ConfigGroup = New System.Windows.Forms.GroupBox()
        Me.ConfigPanel = New System.Windows.Forms.Panel()
        Me.ConfigCombo = New System.Windows.Forms.ComboBox()
        Me.ConfigLabel = New System.Windows.Forms.Label()
        Me.SpacingPanel = New System.Windows.Forms.Panel()
        Me.SpacingLabel = New System.Windows.Forms.Label()
        Me.SpacingBox = New System.Windows.Forms.TextBox()
        Me.SpacingUnitLabel = New System.Windows.Forms.Label()
        Me.SpacingSecondBox = New System.Windows.Forms.TextBox()
        Me.UsePileSpacingCheck = New System.Windows.Forms.CheckBox()
        Me.ButtonBarPanel = New System.Windows.Forms.Panel()
        Me.OkButton = New Elegant.Ui.Button()
        Me.ButtonBarSpacer = New System.Windows.Forms.Panel()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.StoneColumnRadio = New System.Windows.Forms.RadioButton()
        Me.StoneColumnCombo = New System.Windows.Forms.ComboBox()
        Me.CapGroup.SuspendLayout()
        Me.SpacingGroup.SuspendLayout()
        Me.BottomRowPanel.SuspendLayout()
        Me.ThirdRowPanel.SuspendLayout()
        Me.SecondRowPanel.SuspendLayout()
        Me.TopRowPanel.SuspendLayout()
        Me.PileGroup.SuspendLayout()
        Me.DsPilePanel.SuspendLayout()
        Me.ConfigGroup.SuspendLayout()
        Me.ConfigPanel.SuspendLayout()
        Me.SpacingPanel.SuspendLayout()
        Me.ButtonBarPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'CapGroup
        '
        Me.CapGroup.Controls.Add(Me.CapTopBox)
        Me.CapGroup.Controls.Add(Me.CapTopLabel)
        Me.CapGroup.Controls.Add(Me.CapTopUnitLabel)
        Me.CapGroup.Controls.Add(Me.CapWidthBox)
        Me.CapGroup.Controls.Add(Me.CapWidthLabel)
        Me.CapGroup.Controls.Add(Me.CapLengthBox)
        Me.CapGroup.Controls.Add(Me.CapTitleLabel)
        Me.CapGroup.Controls.Add(Me.CapRightUnitLabel)
        Me.CapGroup.Controls.Add(Me.CapLeftUnitLabel)
        Me.CapGroup.Controls.Add(Me.CapRightLabel)
        Me.CapGroup.Controls.Add(Me.CapDepthBox)
        Me.CapGroup.Controls.Add(Me.CapBottomLabel)
        Me.CapGroup.Controls.Add(Me.SpacingGroup)
        Me.CapGroup.Controls.Add(Me.ShapeCombo)
        Me.CapGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.CapGroup.Location = New System.Drawing.Point(0, 0)
        Me.CapGroup.Name = "CapGroup"
        Me.CapGroup.Size = New System.Drawing.Size(409, 424)
        Me.CapGroup.TabIndex = 0
        Me.CapGroup.TabStop = False
        Me.CapGroup.Text = "Pile Cap Shape && Dimensions"
        '
        'CapTopBox
        '
        Me.CapTopBox.Location = New System.Drawing.Point(1525, 261)
        Me.CapTopBox.Name = "CapTopBox"
        Me.CapTopBox.Size = New System.Drawing.Size(174, 42)
        Me.CapTopBox.TabIndex = 288
        Me.CapTopBox.Text = "1"
        '
        'CapTopLabel
        '
        Me.CapTopLabel.Location = New System.Drawing.Point(893, 261)
        Me.CapTopLabel.Name = "CapTopLabel"
        Me.CapTopLabel.Size = New System.Drawing.Size(363, 27)
        Me.CapTopLabel.TabIndex = 286
        Me.CapTopLabel.Text = "Thickness TP"
        Me.CapTopLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CapTopUnitLabel
        '
        Me.CapTopUnitLabel.Location = New System.Drawing.Point(873, 261)
        Me.CapTopUnitLabel.Name = "CapTopUnitLabel"
        Me.CapTopUnitLabel.Size = New System.Drawing.Size(77, 42)
        Me.CapTopUnitLabel.TabIndex = 291
        Me.CapTopUnitLabel.Text = "m"
        Me.CapTopUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CapWidthBox
        '
        Me.CapWidthBox.Location = New System.Drawing.Point(259, 261)
        Me.CapWidthBox.Name = "CapWidthBox"
        Me.CapWidthBox.Size = New System.Drawing.Size(174, 42)
        Me.CapWidthBox.TabIndex = 304
        Me.CapWidthBox.Text = "4"
        '
        'CapWidthLabel
        '
        Me.CapWidthLabel.Location = New System.Drawing.Point(74, 261)
        Me.CapWidthLabel.Name = "CapWidthLabel"
        Me.CapWidthLabel.Size = New System.Drawing.Size(27, 27)
        Me.CapWidthLabel.TabIndex = 390
        Me.CapWidthLabel.Text = "y"
        Me.CapWidthLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CapLengthBox
        '
        Me.CapLengthBox.Location = New System.Drawing.Point(259, 461)
        Me.CapLengthBox.Name = "CapLengthBox"
        Me.CapLengthBox.Size = New System.Drawing.Size(174, 42)
        Me.CapLengthBox.TabIndex = 301
        Me.CapLengthBox.Text = "4"
        '
        'CapTitleLabel
        '
        Me.CapTitleLabel.Location = New System.Drawing.Point(23, 45)
        Me.CapTitleLabel.Name = "CapTitleLabel"
        Me.CapTitleLabel.Size = New System.Drawing.Size(43, 27)
        Me.CapTitleLabel.TabIndex = 298
        Me.CapTitleLabel.Text = "Shape"
        Me.CapTitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CapRightUnitLabel
        '
        Me.CapRightUnitLabel.Location = New System.Drawing.Point(786, 331)
        Me.CapRightUnitLabel.Name = "CapRightUnitLabel"
        Me.CapRightUnitLabel.Size = New System.Drawing.Size(14, 42)
        Me.CapRightUnitLabel.TabIndex = 342
        Me.CapRightUnitLabel.Text = "m"
        Me.CapRightUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CapLeftUnitLabel
        '
        Me.CapLeftUnitLabel.Location = New System.Drawing.Point(74, 331)
        Me.CapLeftUnitLabel.Name = "CapLeftUnitLabel"
        Me.CapLeftUnitLabel.Size = New System.Drawing.Size(27, 27)
        Me.CapLeftUnitLabel.TabIndex = 290
        Me.CapLeftUnitLabel.Text = "x"
        Me.CapLeftUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CapRightLabel
        '
        Me.CapRightLabel.Location = New System.Drawing.Point(786, 261)
        Me.CapRightLabel.Name = "CapRightLabel"
        Me.CapRightLabel.Size = New System.Drawing.Size(77, 42)
        Me.CapRightLabel.TabIndex = 296
        Me.CapRightLabel.Text = "m"
        Me.CapRightLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CapDepthBox
        '
        Me.CapDepthBox.Location = New System.Drawing.Point(259, 331)
        Me.CapDepthBox.Name = "CapDepthBox"
        Me.CapDepthBox.Size = New System.Drawing.Size(174, 42)
        Me.CapDepthBox.TabIndex = 293
        Me.CapDepthBox.Text = "4"
        '
        'CapBottomLabel
        '
        Me.CapBottomLabel.Location = New System.Drawing.Point(786, 461)
        Me.CapBottomLabel.Name = "CapBottomLabel"
        Me.CapBottomLabel.Size = New System.Drawing.Size(77, 42)
        Me.CapBottomLabel.TabIndex = 294
        Me.CapBottomLabel.Text = "m"
        Me.CapBottomLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SpacingGroup
        '
        Me.SpacingGroup.Controls.Add(Me.BottomRowPanel)
        Me.SpacingGroup.Controls.Add(Me.ThirdRowPanel)
        Me.SpacingGroup.Controls.Add(Me.SecondRowPanel)
        Me.SpacingGroup.Controls.Add(Me.TopRowPanel)
        Me.SpacingGroup.Dock = System.Windows.Forms.DockStyle.Right
        Me.SpacingGroup.Location = New System.Drawing.Point(1548, 27)
        Me.SpacingGroup.Name = "SpacingGroup"
        Me.SpacingGroup.Size = New System.Drawing.Size(320, 908)
        Me.SpacingGroup.TabIndex = 306
        Me.SpacingGroup.TabStop = False
        Me.SpacingGroup.Text = "Root Spacing it Pile Centers"
        '
        'BottomRowPanel
        '
        Me.BottomRowPanel.Controls.Add(Me.BottomRowButton)
        Me.BottomRowPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BottomRowPanel.Location = New System.Drawing.Point(3, 892)
        Me.BottomRowPanel.Name = "BottomRowPanel"
        Me.BottomRowPanel.Size = New System.Drawing.Size(330, 76)
        Me.BottomRowPanel.TabIndex = 304
        '
        'BottomRowButton
        '
        Me.BottomRowButton.Id = "04612ddc-b2a6-405c-ab06-924b9da4e069"
        Me.BottomRowButton.Location = New System.Drawing.Point(25, 3)
        Me.BottomRowButton.Name = "BottomRowButton"
        Me.BottomRowButton.Size = New System.Drawing.Size(62, 69)
        Me.BottomRowButton.TabIndex = 37
        Me.BottomRowButton.Text = "Edit"
        '
        'ThirdRowPanel
        '
        Me.ThirdRowPanel.Controls.Add(Me.ThirdRowLabel)
        Me.ThirdRowPanel.Controls.Add(Me.ThirdRowBox)
        Me.ThirdRowPanel.Controls.Add(Me.ThirdRowUnitLabel)
        Me.ThirdRowPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ThirdRowPanel.Location = New System.Drawing.Point(3, 376)
        Me.ThirdRowPanel.Name = "ThirdRowPanel"
        Me.ThirdRowPanel.Size = New System.Drawing.Size(330, 76)
        Me.ThirdRowPanel.TabIndex = 306
        '
        'ThirdRowLabel
        '
        Me.ThirdRowLabel.Location = New System.Drawing.Point(285, 17)
        Me.ThirdRowLabel.Name = "ThirdRowLabel"
        Me.ThirdRowLabel.Size = New System.Drawing.Size(334, 27)
        Me.ThirdRowLabel.TabIndex = 43
        Me.ThirdRowLabel.Text = "Sr Pile Row 2 from Top of Cap"
        Me.ThirdRowLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ThirdRowBox
        '
        Me.ThirdRowBox.Location = New System.Drawing.Point(895, 15)
        Me.ThirdRowBox.Name = "ThirdRowBox"
        Me.ThirdRowBox.Size = New System.Drawing.Size(174, 42)
        Me.ThirdRowBox.TabIndex = 76
        Me.ThirdRowBox.Text = "1"
        '
        'ThirdRowUnitLabel
        '
        Me.ThirdRowUnitLabel.Location = New System.Drawing.Point(380, 17)
        Me.ThirdRowUnitLabel.Name = "ThirdRowUnitLabel"
        Me.ThirdRowUnitLabel.Size = New System.Drawing.Size(70, 27)
        Me.ThirdRowUnitLabel.TabIndex = 77
        Me.ThirdRowUnitLabel.Text = "m"
        Me.ThirdRowUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SecondRowPanel
        '
        Me.SecondRowPanel.Controls.Add(Me.SecondRowLabel)
        Me.SecondRowPanel.Controls.Add(Me.SecondRowBox)
        Me.SecondRowPanel.Controls.Add(Me.SecondRowUnitLabel)
        Me.SecondRowPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SecondRowPanel.Location = New System.Drawing.Point(3, 173)
        Me.SecondRowPanel.Name = "SecondRowPanel"
        Me.SecondRowPanel.Size = New System.Drawing.Size(330, 76)
        Me.SecondRowPanel.TabIndex = 263
        '
        'SecondRowLabel
        '
        Me.SecondRowLabel.Location = New System.Drawing.Point(285, 17)
        Me.SecondRowLabel.Name = "SecondRowLabel"
        Me.SecondRowLabel.Size = New System.Drawing.Size(334, 27)
        Me.SecondRowLabel.TabIndex = 43
        Me.SecondRowLabel.Text = "Sr Pile Row 1 from Top of Cap"
        Me.SecondRowLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SecondRowBox
        '
        Me.SecondRowBox.Location = New System.Drawing.Point(895, 15)
        Me.SecondRowBox.Name = "SecondRowBox"
        Me.SecondRowBox.Size = New System.Drawing.Size(174, 42)
        Me.SecondRowBox.TabIndex = 76
        Me.SecondRowBox.Text = "10"
        '
        'SecondRowUnitLabel
        '
        Me.SecondRowUnitLabel.Location = New System.Drawing.Point(380, 17)
        Me.SecondRowUnitLabel.Name = "SecondRowUnitLabel"
        Me.SecondRowUnitLabel.Size = New System.Drawing.Size(70, 27)
        Me.SecondRowUnitLabel.TabIndex = 77
        Me.SecondRowUnitLabel.Text = "m"
        Me.SecondRowUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TopRowPanel
        '
        Me.TopRowPanel.Controls.Add(Me.TopRowStartBox)
        Me.TopRowPanel.Controls.Add(Me.TopRowUnitLabel)
        Me.TopRowPanel.Controls.Add(Me.TopRowLabel)
        Me.TopRowPanel.Controls.Add(Me.TopRowEndBox)
        Me.TopRowPanel.Controls.Add(Me.TopRowEndUnitLabel)
        Me.TopRowPanel.Controls.Add(Me.TopRowEndLabel)
        Me.TopRowPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopRowPanel.Location = New System.Drawing.Point(3, 27)
        Me.TopRowPanel.Name = "TopRowPanel"
        Me.TopRowPanel.Size = New System.Drawing.Size(330, 76)
        Me.TopRowPanel.TabIndex = 54
        '
        'TopRowStartBox
        '
        Me.TopRowStartBox.Location = New System.Drawing.Point(80, 15)
        Me.TopRowStartBox.Name = "TopRowStartBox"
        Me.TopRowStartBox.Size = New System.Drawing.Size(174, 42)
        Me.TopRowStartBox.TabIndex = 73
        Me.TopRowStartBox.Text = "5"
        '
        'TopRowUnitLabel
        '
        Me.TopRowUnitLabel.Location = New System.Drawing.Point(360, 17)
        Me.TopRowUnitLabel.Name = "TopRowUnitLabel"
        Me.TopRowUnitLabel.Size = New System.Drawing.Size(70, 27)
        Me.TopRowUnitLabel.TabIndex = 43
        Me.TopRowUnitLabel.Text = "Spacing"
        Me.TopRowUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TopRowLabel
        '
        Me.TopRowLabel.Location = New System.Drawing.Point(22, 16)
        Me.TopRowLabel.Name = "TopRowLabel"
        Me.TopRowLabel.Size = New System.Drawing.Size(70, 27)
        Me.TopRowLabel.TabIndex = 74
        Me.TopRowLabel.Text = "Gage "
        Me.TopRowLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TopRowEndBox
        '
        Me.TopRowEndBox.Location = New System.Drawing.Point(895, 15)
        Me.TopRowEndBox.Name = "TopRowEndBox"
        Me.TopRowEndBox.Size = New System.Drawing.Size(174, 42)
        Me.TopRowEndBox.TabIndex = 76
        Me.TopRowEndBox.Text = "5"
        '
        'TopRowEndUnitLabel
        '
        Me.TopRowEndUnitLabel.Location = New System.Drawing.Point(344, 15)
        Me.TopRowEndUnitLabel.Name = "TopRowEndUnitLabel"
        Me.TopRowEndUnitLabel.Size = New System.Drawing.Size(70, 42)
        Me.TopRowEndUnitLabel.TabIndex = 75
        Me.TopRowEndUnitLabel.Text = "m"
        Me.TopRowEndUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TopRowEndLabel
        '
        Me.TopRowEndLabel.Location = New System.Drawing.Point(380, 17)
        Me.TopRowEndLabel.Name = "TopRowEndLabel"
        Me.TopRowEndLabel.Size = New System.Drawing.Size(70, 14)
        Me.TopRowEndLabel.TabIndex = 77
        Me.TopRowEndLabel.Text = "m"
        Me.TopRowEndLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ShapeCombo
        '
        Me.ShapeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ShapeCombo.FormattingEnabled = True
        Me.ShapeCombo.Items.AddRange(New Object() {"Square", "Circular", "Octagonal"})
        Me.ShapeCombo.Location = New System.Drawing.Point(27, 42)
        Me.ShapeCombo.Name = "ShapeCombo"
        Me.ShapeCombo.Size = New System.Drawing.Size(1539, 67)
        Me.ShapeCombo.TabIndex = 0
        '
        'PileGroup
        '
        Me.PileGroup.Controls.Add(Me.DsPilePanel)
        Me.PileGroup.Controls.Add(Me.UseDsPileCheck)
        Me.PileGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.PileGroup.Location = New System.Drawing.Point(0, 424)
        Me.PileGroup.Name = "PileGroup"
        Me.PileGroup.Size = New System.Drawing.Size(409, 303)
        Me.PileGroup.TabIndex = 1
        Me.PileGroup.TabStop = False
        Me.PileGroup.Text = "Pile Size Definition for Footing"
        '
        'DsPilePanel
        '
        Me.DsPilePanel.Controls.Add(Me.StoneColumnCombo)
        Me.DsPilePanel.Controls.Add(Me.StoneColumnRadio)
        Me.DsPilePanel.Controls.Add(Me.PileCountLabel)
        Me.DsPilePanel.Controls.Add(Me.PileDiameterBox)
        Me.DsPilePanel.Controls.Add(Me.PileDiameterLabel)
        Me.DsPilePanel.Controls.Add(Me.NoPileRadio)
        Me.DsPilePanel.Controls.Add(Me.HelicalPileCombo)
        Me.DsPilePanel.Controls.Add(Me.RegularPileCombo)
        Me.DsPilePanel.Controls.Add(Me.HelicalRadio)
        Me.DsPilePanel.Controls.Add(Me.RegularRadio)
        Me.DsPilePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DsPilePanel.Enabled = False
        Me.DsPilePanel.Location = New System.Drawing.Point(3, 263)
        Me.DsPilePanel.Name = "DsPilePanel"
        Me.DsPilePanel.Size = New System.Drawing.Size(833, 313)
        Me.DsPilePanel.TabIndex = 5
        '
        'PileCountLabel
        '
        Me.PileCountLabel.Location = New System.Drawing.Point(797, 20)
        Me.PileCountLabel.Name = "PileCountLabel"
        Me.PileCountLabel.Size = New System.Drawing.Size(306, 27)
        Me.PileCountLabel.TabIndex = 79
        Me.PileCountLabel.Text = "Pile Diameter Interconnecting Steel"
        Me.PileCountLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PileDiameterBox
        '
        Me.PileDiameterBox.Location = New System.Drawing.Point(883, 18)
        Me.PileDiameterBox.Name = "PileDiameterBox"
        Me.PileDiameterBox.Size = New System.Drawing.Size(174, 42)
        Me.PileDiameterBox.TabIndex = 78
        Me.PileDiameterBox.Text = "0.5"
        '
        'PileDiameterLabel
        '
        Me.PileDiameterLabel.Location = New System.Drawing.Point(2273, 20)
        Me.PileDiameterLabel.Name = "PileDiameterLabel"
        Me.PileDiameterLabel.Size = New System.Drawing.Size(70, 14)
        Me.PileDiameterLabel.TabIndex = 80
        Me.PileDiameterLabel.Text = "m"
        Me.PileDiameterLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NoPileRadio
        '
        Me.NoPileRadio.AutoSize = True
        Me.NoPileRadio.Location = New System.Drawing.Point(20, 359)
        Me.NoPileRadio.Name = "NoPileRadio"
        Me.NoPileRadio.Size = New System.Drawing.Size(874, 28)
        Me.NoPileRadio.TabIndex = 4
        Me.NoPileRadio.TabStop = True
        Me.NoPileRadio.Text = "No Piles"
        Me.NoPileRadio.UseVisualStyleBackColor = True
        '
        'HelicalPileCombo
        '
        Me.HelicalPileCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HelicalPileCombo.FormattingEnabled = True
        Me.HelicalPileCombo.Location = New System.Drawing.Point(360, 78)
        Me.HelicalPileCombo.Name = "HelicalPileCombo"
        Me.HelicalPileCombo.Size = New System.Drawing.Size(444, 67)
        Me.HelicalPileCombo.TabIndex = 3
        Me.HelicalPileCombo.Visible = False
        '
        'RegularPileCombo
        '
        Me.RegularPileCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RegularPileCombo.FormattingEnabled = True
        Me.RegularPileCombo.Location = New System.Drawing.Point(360, 17)
        Me.RegularPileCombo.Name = "RegularPileCombo"
        Me.RegularPileCombo.Size = New System.Drawing.Size(444, 67)
        Me.RegularPileCombo.TabIndex = 2
        Me.RegularPileCombo.Visible = False
        '
        'HelicalRadio
        '
        Me.HelicalRadio.AutoSize = True
        Me.HelicalRadio.Location = New System.Drawing.Point(20, 79)
        Me.HelicalRadio.Name = "HelicalRadio"
        Me.HelicalRadio.Size = New System.Drawing.Size(376, 28)
        Me.HelicalRadio.TabIndex = 1
        Me.HelicalRadio.TabStop = True
        Me.HelicalRadio.Text = "Helical Pile or Micro-File"
        Me.HelicalRadio.UseVisualStyleBackColor = True
        '
        'RegularRadio
        '
        Me.RegularRadio.AutoSize = True
        Me.RegularRadio.Location = New System.Drawing.Point(20, 18)
        Me.RegularRadio.Name = "RegularRadio"
        Me.RegularRadio.Size = New System.Drawing.Size(297, 28)
        Me.RegularRadio.TabIndex = 0
        Me.RegularRadio.TabStop = True
        Me.RegularRadio.Text = "Standard Pile"
        Me.RegularRadio.UseVisualStyleBackColor = True
        '
        'UseDsPileCheck
        '
        Me.UseDsPileCheck.Dock = System.Windows.Forms.DockStyle.Top
        Me.UseDsPileCheck.Location = New System.Drawing.Point(3, 27)
        Me.UseDsPileCheck.Name = "UseDsPileCheck"
        Me.UseDsPileCheck.Size = New System.Drawing.Size(833, 80)
        Me.UseDsPileCheck.TabIndex = 17
        Me.UseDsPileCheck.Text = "Use Design Sections Piles?"
        Me.UseDsPileCheck.UseVisualStyleBackColor = True
        '
        'ConfigGroup
        '
        Me.ConfigGroup.Controls.Add(Me.ConfigPanel)
        Me.ConfigGroup.Controls.Add(Me.SpacingPanel)
        Me.ConfigGroup.Controls.Add(Me.UsePileSpacingCheck)
        Me.ConfigGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.ConfigGroup.Location = New System.Drawing.Point(0, 1551)
        Me.ConfigGroup.Name = "ConfigGroup"
        Me.ConfigGroup.Size = New System.Drawing.Size(409, 359)
        Me.ConfigGroup.TabIndex = 2
        Me.ConfigGroup.TabStop = False
        Me.ConfigGroup.Text = "Pile Spacing Dimensioning"
        '
        'ConfigPanel
        '
        Me.ConfigPanel.Controls.Add(Me.ConfigCombo)
        Me.ConfigPanel.Controls.Add(Me.ConfigLabel)
        Me.ConfigPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ConfigPanel.Location = New System.Drawing.Point(1523, 78)
        Me.ConfigPanel.Name = "ConfigPanel"
        Me.ConfigPanel.Size = New System.Drawing.Size(1376, 263)
        Me.ConfigPanel.TabIndex = 1
        Me.ConfigPanel.Visible = False
        '
        'ConfigCombo
        '
        Me.ConfigCombo.FormattingEnabled = True
        Me.ConfigCombo.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6"})
        Me.ConfigCombo.Location = New System.Drawing.Point(464, 17)
        Me.ConfigCombo.Name = "ConfigCombo"
        Me.ConfigCombo.Size = New System.Drawing.Size(306, 67)
        Me.ConfigCombo.TabIndex = 43
        Me.ConfigCombo.Text = "1"
        '
        'ConfigLabel
        '
        Me.ConfigLabel.Location = New System.Drawing.Point(17, 16)
        Me.ConfigLabel.Name = "ConfigLabel"
        Me.ConfigLabel.Size = New System.Drawing.Size(169, 42)
        Me.ConfigLabel.TabIndex = 76
        Me.ConfigLabel.Text = "Number of Piles at Current Pile Cap Orientation"
        Me.ConfigLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SpacingPanel
        '
        Me.SpacingPanel.Controls.Add(Me.SpacingLabel)
        Me.SpacingPanel.Controls.Add(Me.SpacingBox)
        Me.SpacingPanel.Controls.Add(Me.SpacingUnitLabel)
        Me.SpacingPanel.Controls.Add(Me.SpacingSecondBox)
        Me.SpacingPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.SpacingPanel.Location = New System.Drawing.Point(3, 78)
        Me.SpacingPanel.Name = "SpacingPanel"
        Me.SpacingPanel.Size = New System.Drawing.Size(1521, 263)
        Me.SpacingPanel.TabIndex = 0
        Me.SpacingPanel.Visible = False
        '
        'SpacingLabel
        '
        Me.SpacingLabel.Location = New System.Drawing.Point(70, 76)
        Me.SpacingLabel.Name = "SpacingLabel"
        Me.SpacingLabel.Size = New System.Drawing.Size(288, 27)
        Me.SpacingLabel.TabIndex = 291
        Me.SpacingLabel.Text = "P<sub>xx</sub> (Direction 3-3 Or X-X)"
        Me.SpacingLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SpacingBox
        '
        Me.SpacingBox.Location = New System.Drawing.Point(305, 2)
        Me.SpacingBox.Name = "SpacingBox"
        Me.SpacingBox.Size = New System.Drawing.Size(174, 42)
        Me.SpacingBox.TabIndex = 342
        Me.SpacingBox.Text = "1"
        '
        'SpacingUnitLabel
        '
        Me.SpacingUnitLabel.Location = New System.Drawing.Point(70, 16)
        Me.SpacingUnitLabel.Name = "SpacingUnitLabel"
        Me.SpacingUnitLabel.Size = New System.Drawing.Size(288, 27)
        Me.SpacingUnitLabel.TabIndex = 286
        Me.SpacingUnitLabel.Text = "P<sub>yy</sub> (Direction 2-2 Or Z-Z)"
        Me.SpacingUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SpacingSecondBox
        '
        Me.SpacingSecondBox.Location = New System.Drawing.Point(305, 74)
        Me.SpacingSecondBox.Name = "SpacingSecondBox"
        Me.SpacingSecondBox.Size = New System.Drawing.Size(174, 42)
        Me.SpacingSecondBox.TabIndex = 288
        Me.SpacingSecondBox.Text = "1"
        '
        'UsePileSpacingCheck
        '
        Me.UsePileSpacingCheck.AutoSize = True
        Me.UsePileSpacingCheck.Dock = System.Windows.Forms.DockStyle.Top
        Me.UsePileSpacingCheck.Location = New System.Drawing.Point(3, 27)
        Me.UsePileSpacingCheck.Name = "UsePileSpacingCheck"
        Me.UsePileSpacingCheck.Size = New System.Drawing.Size(833, 28)
        Me.UsePileSpacingCheck.TabIndex = 2
        Me.UsePileSpacingCheck.Text = "Use Above Constraints To Automatically Resize Pile Cap"
        Me.UsePileSpacingCheck.UseVisualStyleBackColor = True
        Me.UsePileSpacingCheck.Visible = False
        '
        'ButtonBarPanel
        '
        Me.ButtonBarPanel.Controls.Add(Me.OkButton)
        Me.ButtonBarPanel.Controls.Add(Me.ButtonBarSpacer)
        Me.ButtonBarPanel.Controls.Add(Me.CancelButton)
        Me.ButtonBarPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonBarPanel.Location = New System.Drawing.Point(0, 2274)
        Me.ButtonBarPanel.Name = "ButtonBarPanel"
        Me.ButtonBarPanel.Size = New System.Drawing.Size(409, 72)
        Me.ButtonBarPanel.TabIndex = 80
        '
        'OkButton
        '
        Me.OkButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.OkButton.Id = "2d9b720d-7ed5-4bf3-91c3-a13380d010a5"
        Me.OkButton.Location = New System.Drawing.Point(2275, 0)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(379, 72)
        Me.OkButton.TabIndex = 43
        Me.OkButton.Text = "OK"
        Me.OkButton.WordWrap = True
        '
        'ButtonBarSpacer
        '
        Me.ButtonBarSpacer.Dock = System.Windows.Forms.DockStyle.Right
        Me.ButtonBarSpacer.Location = New System.Drawing.Point(824, 0)
        Me.ButtonBarSpacer.Name = "ButtonBarSpacer"
        Me.ButtonBarSpacer.Size = New System.Drawing.Size(14, 72)
        Me.ButtonBarSpacer.TabIndex = 78
        '
        'CancelButton
        '
        Me.CancelButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.CancelButton.Id = "ff26a5d2-658a-4830-9e78-e77197a3b898"
        Me.CancelButton.Location = New System.Drawing.Point(2276, 0)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(379, 72)
        Me.CancelButton.TabIndex = 77
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.WordWrap = True
        '
        'StoneColumnRadio
        '
        Me.StoneColumnRadio.AutoSize = True
        Me.StoneColumnRadio.Location = New System.Drawing.Point(20, 342)
        Me.StoneColumnRadio.Name = "StoneColumnRadio"
        Me.StoneColumnRadio.Size = New System.Drawing.Size(362, 28)
        Me.StoneColumnRadio.TabIndex = 81
        Me.StoneColumnRadio.TabStop = True
        Me.StoneColumnRadio.Text = "Stone Column"
        Me.StoneColumnRadio.UseVisualStyleBackColor = True
        '
        'StoneColumnCombo
        '
        Me.StoneColumnCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.StoneColumnCombo.FormattingEnabled = True
        Me.StoneColumnCombo.Location = New System.Drawing.Point(415, 296)
        Me.StoneColumnCombo.Name = "StoneColumnCombo"
        Me.StoneColumnCombo.Size = New System.Drawing.Size(444, 67)
        Me.StoneColumnCombo.TabIndex = 82
        Me.StoneColumnCombo.Visible = False
        '
        'FRM_PileCapWiz
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(409, 2277)
        Me.Controls.Add(Me.ButtonBarPanel)
        Me.Controls.Add(Me.ConfigGroup)
        Me.Controls.Add(Me.PileGroup)
        Me.Controls.Add(Me.CapGroup)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_PileCapWiz"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Pile Cap Wizard"
        Me.CapGroup.ResumeLayout(False)
        Me.CapGroup.PerformLayout()
        Me.SpacingGroup.ResumeLayout(False)
        Me.BottomRowPanel.ResumeLayout(False)
        Me.ThirdRowPanel.ResumeLayout(False)
        Me.ThirdRowPanel.PerformLayout()
        Me.SecondRowPanel.ResumeLayout(False)
        Me.SecondRowPanel.PerformLayout()
        Me.TopRowPanel.ResumeLayout(False)
        Me.TopRowPanel.PerformLayout()
        Me.PileGroup.ResumeLayout(False)
        Me.DsPilePanel.ResumeLayout(False)
        Me.DsPilePanel.PerformLayout()
        Me.ConfigGroup.ResumeLayout(False)
        Me.ConfigGroup.PerformLayout()
        Me.ConfigPanel.ResumeLayout(False)
        Me.SpacingPanel.ResumeLayout(False)
        Me.SpacingPanel.PerformLayout()
        Me.ButtonBarPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CapGroup As GroupBox
    Friend WithEvents ShapeCombo As ComboBox
    Friend WithEvents PileGroup As GroupBox
    Friend WithEvents HelicalPileCombo As ComboBox
    Friend WithEvents RegularPileCombo As ComboBox
    Friend WithEvents HelicalRadio As RadioButton
    Friend WithEvents RegularRadio As RadioButton
    Friend WithEvents SpacingGroup As GroupBox
    Friend WithEvents BottomRowPanel As Panel
    Friend WithEvents BottomRowButton As Elegant.Ui.Button
    Friend WithEvents ThirdRowPanel As Panel
    Friend WithEvents ThirdRowLabel As Label
    Friend WithEvents ThirdRowBox As TextBox
    Friend WithEvents ThirdRowUnitLabel As Label
    Friend WithEvents SecondRowPanel As Panel
    Friend WithEvents SecondRowLabel As Label
    Friend WithEvents SecondRowBox As TextBox
    Friend WithEvents SecondRowUnitLabel As Label
    Friend WithEvents TopRowPanel As Panel
    Friend WithEvents TopRowStartBox As TextBox
    Friend WithEvents TopRowUnitLabel As Label
    Friend WithEvents TopRowLabel As Label
    Friend WithEvents TopRowEndBox As TextBox
    Friend WithEvents TopRowEndUnitLabel As Label
    Friend WithEvents TopRowEndLabel As Label
    Friend WithEvents CapWidthBox As TextBox
    Friend WithEvents CapWidthLabel As Label
    Friend WithEvents CapLengthBox As TextBox
    Friend WithEvents CapTitleLabel As Label
    Friend WithEvents CapRightUnitLabel As Label
    Friend WithEvents CapLeftUnitLabel As Label
    Friend WithEvents CapRightLabel As Label
    Friend WithEvents CapDepthBox As TextBox
    Friend WithEvents CapBottomLabel As Label
    Friend WithEvents NoPileRadio As RadioButton
    Friend WithEvents DsPilePanel As Panel
    Friend WithEvents UseDsPileCheck As CheckBox
    Friend WithEvents ConfigGroup As GroupBox
    Friend WithEvents ConfigPanel As Panel
    Friend WithEvents ConfigCombo As ComboBox
    Friend WithEvents ConfigLabel As Label
    Friend WithEvents SpacingPanel As Panel
    Friend WithEvents SpacingLabel As Label
    Friend WithEvents SpacingBox As TextBox
    Friend WithEvents SpacingUnitLabel As Label
    Friend WithEvents SpacingSecondBox As TextBox
    Friend WithEvents PileCountLabel As Label
    Friend WithEvents PileDiameterBox As TextBox
    Friend WithEvents PileDiameterLabel As Label
    Friend WithEvents ButtonBarPanel As Panel
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents ButtonBarSpacer As Panel
    Friend WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents CapTopBox As TextBox
    Friend WithEvents CapTopLabel As Label
    Friend WithEvents CapTopUnitLabel As Label
    Friend WithEvents UsePileSpacingCheck As CheckBox
    Friend WithEvents StoneColumnCombo As ComboBox
    Friend WithEvents StoneColumnRadio As RadioButton
End Class
