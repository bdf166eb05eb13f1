<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Bearings
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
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

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PreviewGroup = New System.Windows.Forms.GroupBox
        Me.PreviewPicture = New System.Windows.Forms.PictureBox
        Me.MainTabs = New System.Windows.Forms.TabControl
        Me.GeneralTab = New System.Windows.Forms.TabPage
        Me.GeneralGroup = New System.Windows.Forms.GroupBox
        Me.GeneralLabelOne = New System.Windows.Forms.Label
        Me.GeneralTextOne = New System.Windows.Forms.TextBox
        Me.GeneralLabelTwo = New System.Windows.Forms.Label
        Me.GeneralTextTwo = New System.Windows.Forms.TextBox
        Me.GeneralLabelThree = New System.Windows.Forms.Label
        Me.GeneralTextThree = New System.Windows.Forms.TextBox
        Me.GeneralLabelFour = New System.Windows.Forms.Label
        Me.GeneralTextFour = New System.Windows.Forms.TextBox
        Me.SecondGroup = New System.Windows.Forms.GroupBox
        Me.SecondLabelOne = New System.Windows.Forms.Label
        Me.SecondTextOne = New System.Windows.Forms.TextBox
        Me.SecondLabelTwo = New System.Windows.Forms.Label
        Me.SecondTextTwo = New System.Windows.Forms.TextBox
        Me.ThirdGroup = New System.Windows.Forms.GroupBox
        Me.ThirdComboOne = New System.Windows.Forms.ComboBox
        Me.ThirdLabelOne = New System.Windows.Forms.Label
        Me.ThirdComboTwo = New System.Windows.Forms.ComboBox
        Me.ThirdLabelTwo = New System.Windows.Forms.Label
        Me.FourthGroup = New System.Windows.Forms.GroupBox
        Me.FourthCombo = New System.Windows.Forms.ComboBox
        Me.FourthLabelOne = New System.Windows.Forms.Label
        Me.FourthLabelTwo = New System.Windows.Forms.Label
        Me.FourthText = New System.Windows.Forms.TextBox
        Me.ListGroup = New System.Windows.Forms.GroupBox
        Me.ListButtonOne = New System.Windows.Forms.Button
        Me.ListButtonTwo = New System.Windows.Forms.Button
        Me.ItemList = New System.Windows.Forms.ListBox
        Me.ButtonGroup = New System.Windows.Forms.GroupBox
        Me.ButtonOne = New System.Windows.Forms.Button
        Me.ButtonTwo = New System.Windows.Forms.Button
        Me.SecondTab = New System.Windows.Forms.TabPage
        Me.SecondTabGroup = New System.Windows.Forms.GroupBox
        Me.SecondTabLabelOne = New System.Windows.Forms.Label
        Me.SecondTabTextOne = New System.Windows.Forms.TextBox
        Me.SecondTabLabelTwo = New System.Windows.Forms.Label
        Me.SecondTabTextTwo = New System.Windows.Forms.TextBox
        Me.SecondTabLabelThree = New System.Windows.Forms.Label
        Me.SecondTabTextThree = New System.Windows.Forms.TextBox
        Me.SecondTabLabelFour = New System.Windows.Forms.Label
        Me.SecondTabTextFour = New System.Windows.Forms.TextBox
        Me.DetailGroup = New System.Windows.Forms.GroupBox
        Me.DetailLabelOne = New System.Windows.Forms.Label
        Me.DetailTextOne = New System.Windows.Forms.TextBox
        Me.DetailLabelTwo = New System.Windows.Forms.Label
        Me.DetailTextTwo = New System.Windows.Forms.TextBox
        Me.LowerGroup = New System.Windows.Forms.GroupBox
        Me.LowerComboOne = New System.Windows.Forms.ComboBox
        Me.LowerLabel = New System.Windows.Forms.Label
        Me.LowerComboTwo = New System.Windows.Forms.ComboBox
        Me.LowerLabelTwo = New System.Windows.Forms.Label
        Me.PreviewGroup.SuspendLayout()
        CType(Me.PreviewPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainTabs.SuspendLayout()
        Me.GeneralTab.SuspendLayout()
        Me.GeneralGroup.SuspendLayout()
        Me.SecondGroup.SuspendLayout()
        Me.ThirdGroup.SuspendLayout()
        Me.FourthGroup.SuspendLayout()
        Me.ListGroup.SuspendLayout()
        Me.ButtonGroup.SuspendLayout()
        Me.SecondTab.SuspendLayout()
        Me.SecondTabGroup.SuspendLayout()
        Me.DetailGroup.SuspendLayout()
        Me.LowerGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'PreviewGroup
        '
        Me.PreviewGroup.Controls.Add(Me.PreviewPicture)
        Me.PreviewGroup.Controls.Add(Me.MainTabs)
        Me.PreviewGroup.Dock = CType(NumericConstants.GetInt2(16), System.Windows.Forms.DockStyle)
        Me.PreviewGroup.Location = New System.Drawing.Point(NumericConstants.GetInt2(36), NumericConstants.GetInt2(390))
        Me.PreviewGroup.Name = StringResources.Decode2("", 57997)
        Me.PreviewGroup.Size = New System.Drawing.Size(NumericConstants.GetInt2(3267), NumericConstants.GetInt2(804))
        Me.PreviewGroup.TabIndex = NumericConstants.GetInt2(22)
        Me.PreviewGroup.TabStop = NumericConstants.GetInt2(1) <> 0
        Me.PreviewGroup.Text = StringResources.Decode2("", 63372)
        '
        'PreviewPicture
        '
        Me.PreviewPicture.Dock = CType(NumericConstants.GetInt2(16), System.Windows.Forms.DockStyle)
        Me.PreviewPicture.Location = New System.Drawing.Point(NumericConstants.GetInt2(2633), NumericConstants.GetInt2(27))
        Me.PreviewPicture.Name = StringResources.Decode2("", 58884)
        Me.PreviewPicture.Size = New System.Drawing.Size(NumericConstants.GetInt2(832), NumericConstants.GetInt2(799))
        Me.PreviewPicture.SizeMode = CType(NumericConstants.GetInt2(15), System.Windows.Forms.PictureBoxSizeMode)
        Me.PreviewPicture.TabIndex = NumericConstants.GetInt2(18)
        Me.PreviewPicture.TabStop = NumericConstants.GetInt2(1) <> 0
        '
        'MainTabs
        '
        Me.MainTabs.Controls.Add(Me.GeneralTab)
        Me.MainTabs.Controls.Add(Me.SecondTab)
        Me.MainTabs.Dock = CType(NumericConstants.GetInt2(2), System.Windows.Forms.DockStyle)
        Me.MainTabs.Location = New System.Drawing.Point(NumericConstants.GetInt2(2), NumericConstants.GetInt2(27))
        Me.MainTabs.Name = StringResources.Decode2("", 59481)
        Me.MainTabs.SelectedIndex = NumericConstants.GetInt2(1)
        Me.MainTabs.Size = New System.Drawing.Size(NumericConstants.GetInt2(868), NumericConstants.GetInt2(799))
        Me.MainTabs.TabIndex = NumericConstants.GetInt2(15)
        '
        'GeneralTab
        '
        Me.GeneralTab.BackColor = System.Drawing.SystemColors.Control
        Me.GeneralTab.Controls.Add(Me.GeneralGroup)
        Me.GeneralTab.Controls.Add(Me.SecondGroup)
        Me.GeneralTab.Controls.Add(Me.ThirdGroup)
        Me.GeneralTab.Location = New System.Drawing.Point(NumericConstants.GetInt2(15), NumericConstants.GetInt2(68))
        Me.GeneralTab.Name = StringResources.Decode2("", 57733)
        Me.GeneralTab.Padding = New System.Windows.Forms.Padding(NumericConstants.GetInt2(2))
        Me.GeneralTab.Size = New System.Drawing.Size(NumericConstants.GetInt2(2108), NumericConstants.GetInt2(885))
        Me.GeneralTab.TabIndex = NumericConstants.GetInt2(1)
        Me.GeneralTab.Text = StringResources.Decode2("", 57867)
        '
        'GeneralGroup
        '
        Me.GeneralGroup.Controls.Add(Me.GeneralLabelOne)
        Me.GeneralGroup.Controls.Add(Me.GeneralTextOne)
        Me.GeneralGroup.Controls.Add(Me.GeneralLabelTwo)
        Me.GeneralGroup.Controls.Add(Me.GeneralTextTwo)
        Me.GeneralGroup.Controls.Add(Me.GeneralLabelThree)
        Me.GeneralGroup.Controls.Add(Me.GeneralTextThree)
        Me.GeneralGroup.Controls.Add(Me.GeneralLabelFour)
        Me.GeneralGroup.Controls.Add(Me.GeneralTextFour)
        Me.GeneralGroup.Dock = CType(NumericConstants.GetInt2(16), System.Windows.Forms.DockStyle)
        Me.GeneralGroup.Location = New System.Drawing.Point(NumericConstants.GetInt2(440), NumericConstants.GetInt2(2))
        Me.GeneralGroup.Name = StringResources.Decode2("", 63201)
        Me.GeneralGroup.Size = New System.Drawing.Size(NumericConstants.GetInt2(1521), NumericConstants.GetInt2(891))
        Me.GeneralGroup.TabIndex = NumericConstants.GetInt2(72)
        Me.GeneralGroup.TabStop = NumericConstants.GetInt2(1) <> 0
        Me.GeneralGroup.Text = StringResources.Decode2("", 62215)
        '
        'GeneralLabelOne
        '
        Me.GeneralLabelOne.AutoSize = NumericConstants.GetInt2(0) <> 0
        Me.GeneralLabelOne.Location = New System.Drawing.Point(NumericConstants.GetInt2(25), NumericConstants.GetInt2(322))
        Me.GeneralLabelOne.Name = StringResources.Decode2("", 58837)
        Me.GeneralLabelOne.Size = New System.Drawing.Size(NumericConstants.GetInt2(390), NumericConstants.GetInt2(24))
        Me.GeneralLabelOne.TabIndex = NumericConstants.GetInt2(78)
        Me.GeneralLabelOne.Text = StringResources.Decode2("", 61734)
        Me.GeneralLabelOne.UseWaitCursor = NumericConstants.GetInt2(0) <> 0
        '
        'GeneralTextOne
        '
        Me.GeneralTextOne.Location = New System.Drawing.Point(NumericConstants.GetInt2(359), NumericConstants.GetInt2(32))
        Me.GeneralTextOne.Name = StringResources.Decode2("", 62275)
        Me.GeneralTextOne.Size = New System.Drawing.Size(NumericConstants.GetInt2(295), NumericConstants.GetInt2(42))
        Me.GeneralTextOne.TabIndex = NumericConstants.GetInt2(77)
        '
        'GeneralLabelTwo
        '
        Me.GeneralLabelTwo.AutoSize = NumericConstants.GetInt2(0) <> 0
        Me.GeneralLabelTwo.Location = New System.Drawing.Point(NumericConstants.GetInt2(25), NumericConstants.GetInt2(36))
        Me.GeneralLabelTwo.Name = StringResources.Decode2("", 57610)
        Me.GeneralLabelTwo.Size = New System.Drawing.Size(NumericConstants.GetInt2(82), NumericConstants.GetInt2(24))
        Me.GeneralLabelTwo.TabIndex = NumericConstants.GetInt2(43)
        Me.GeneralLabelTwo.Text = StringResources.Decode2("", 61377)
        Me.GeneralLabelTwo.UseWaitCursor = NumericConstants.GetInt2(0) <> 0
        '
        'GeneralTextTwo
        '
        Me.GeneralTextTwo.Location = New System.Drawing.Point(NumericConstants.GetInt2(359), NumericConstants.GetInt2(35))
        Me.GeneralTextTwo.Name = StringResources.Decode2("", 62795)
        Me.GeneralTextTwo.Size = New System.Drawing.Size(NumericConstants.GetInt2(295), NumericConstants.GetInt2(42))
        Me.GeneralTextTwo.TabIndex = NumericConstants.GetInt2(76)
        '
        'GeneralLabelThree
        '
        Me.GeneralLabelThree.AutoSize = NumericConstants.GetInt2(0) <> 0
        Me.GeneralLabelThree.Location = New System.Drawing.Point(NumericConstants.GetInt2(25), NumericConstants.GetInt2(301))
        Me.GeneralLabelThree.Name = StringResources.Decode2("", 61544)
        Me.GeneralLabelThree.Size = New System.Drawing.Size(NumericConstants.GetInt2(296), NumericConstants.GetInt2(24))
        Me.GeneralLabelThree.TabIndex = NumericConstants.GetInt2(75)
        Me.GeneralLabelThree.Text = StringResources.Decode2("", 57473)
        Me.GeneralLabelThree.UseWaitCursor = NumericConstants.GetInt2(0) <> 0
        '
        'GeneralTextThree
        '
        Me.GeneralTextThree.Location = New System.Drawing.Point(NumericConstants.GetInt2(359), NumericConstants.GetInt2(263))
        Me.GeneralTextThree.Name = StringResources.Decode2("", 62378)
        Me.GeneralTextThree.Size = New System.Drawing.Size(NumericConstants.GetInt2(295), NumericConstants.GetInt2(42))
        Me.GeneralTextThree.TabIndex = NumericConstants.GetInt2(74)
        '
        'GeneralLabelFour
        '
        Me.GeneralLabelFour.AutoSize = NumericConstants.GetInt2(0) <> 0
        Me.GeneralLabelFour.Location = New System.Drawing.Point(NumericConstants.GetInt2(25), NumericConstants.GetInt2(74))
        Me.GeneralLabelFour.Name = StringResources.Decode2("", 63740)
        Me.GeneralLabelFour.Size = New System.Drawing.Size(NumericConstants.GetInt2(261), NumericConstants.GetInt2(24))
        Me.GeneralLabelFour.TabIndex = NumericConstants.GetInt2(25)
        Me.GeneralLabelFour.Text = StringResources.Decode2("", 60078)
        Me.GeneralLabelFour.UseWaitCursor = NumericConstants.GetInt2(0) <> 0
        '
        'GeneralTextFour
        '
        Me.GeneralTextFour.Location = New System.Drawing.Point(NumericConstants.GetInt2(359), NumericConstants.GetInt2(71))
        Me.GeneralTextFour.Name = StringResources.Decode2("", 58460)
        Me.GeneralTextFour.Size = New System.Drawing.Size(NumericConstants.GetInt2(295), NumericConstants.GetInt2(42))
        Me.GeneralTextFour.TabIndex = NumericConstants.GetInt2(22)
        '
        'SecondGroup
        '
        Me.SecondGroup.Controls.Add(Me.SecondLabelOne)
        Me.SecondGroup.Controls.Add(Me.SecondTextOne)
        Me.SecondGroup.Controls.Add(Me.SecondLabelTwo)
        Me.SecondGroup.Controls.Add(Me.SecondTextTwo)
        Me.SecondGroup.Dock = CType(NumericConstants.GetInt2(2), System.Windows.Forms.DockStyle)
        Me.SecondGroup.Location = New System.Drawing.Point(NumericConstants.GetInt2(2), NumericConstants.GetInt2(2))
        Me.SecondGroup.Name = StringResources.Decode2("", 63111)
        Me.SecondGroup.Size = New System.Drawing.Size(NumericConstants.GetInt2(388), NumericConstants.GetInt2(891))
        Me.SecondGroup.TabIndex = NumericConstants.GetInt2(71)
        Me.SecondGroup.TabStop = NumericConstants.GetInt2(1) <> 0
        Me.SecondGroup.Text = StringResources.Decode2("", 59095)
        '
        'SecondLabelOne
        '
        Me.SecondLabelOne.AutoSize = NumericConstants.GetInt2(0) <> 0
        Me.SecondLabelOne.Location = New System.Drawing.Point(NumericConstants.GetInt2(25), NumericConstants.GetInt2(298))
        Me.SecondLabelOne.Name = StringResources.Decode2("", 58718)
        Me.SecondLabelOne.Size = New System.Drawing.Size(NumericConstants.GetInt2(172), NumericConstants.GetInt2(24))
        Me.SecondLabelOne.TabIndex = NumericConstants.GetInt2(27)
        Me.SecondLabelOne.Text = StringResources.Decode2("", 58956)
        Me.SecondLabelOne.UseWaitCursor = NumericConstants.GetInt2(0) <> 0
        '
        'SecondTextOne
        '
        Me.SecondTextOne.Location = New System.Drawing.Point(NumericConstants.GetInt2(359), NumericConstants.GetInt2(301))
        Me.SecondTextOne.Name = StringResources.Decode2("", 59328)
        Me.SecondTextOne.Size = New System.Drawing.Size(NumericConstants.GetInt2(295), NumericConstants.GetInt2(42))
        Me.SecondTextOne.TabIndex = NumericConstants.GetInt2(26)
        '
        'SecondLabelTwo
        '
        Me.SecondLabelTwo.AutoSize = NumericConstants.GetInt2(0) <> 0
        Me.SecondLabelTwo.Location = New System.Drawing.Point(NumericConstants.GetInt2(25), NumericConstants.GetInt2(74))
        Me.SecondLabelTwo.Name = StringResources.Decode2("", 62110)
        Me.SecondLabelTwo.Size = New System.Drawing.Size(NumericConstants.GetInt2(256), NumericConstants.GetInt2(24))
        Me.SecondLabelTwo.TabIndex = NumericConstants.GetInt2(25)
        Me.SecondLabelTwo.Text = StringResources.Decode2("", 59800)
        Me.SecondLabelTwo.UseWaitCursor = NumericConstants.GetInt2(0) <> 0
        '
        'SecondTextTwo
        '
        Me.SecondTextTwo.Location = New System.Drawing.Point(NumericConstants.GetInt2(359), NumericConstants.GetInt2(71))
        Me.SecondTextTwo.Name = StringResources.Decode2("", 60618)
        Me.SecondTextTwo.Size = New System.Drawing.Size(NumericConstants.GetInt2(295), NumericConstants.GetInt2(42))
        Me.SecondTextTwo.TabIndex = NumericConstants.GetInt2(22)
        '
        'ThirdGroup
        '
        Me.ThirdGroup.Controls.Add(Me.ThirdComboOne)
        Me.ThirdGroup.Controls.Add(Me.ThirdLabelOne)
        Me.ThirdGroup.Controls.Add(Me.ThirdComboTwo)
        Me.ThirdGroup.Controls.Add(Me.ThirdLabelTwo)
        Me.ThirdGroup.Dock = CType(NumericConstants.GetInt2(3), System.Windows.Forms.DockStyle)
        Me.ThirdGroup.Location = New System.Drawing.Point(NumericConstants.GetInt2(2), NumericConstants.GetInt2(1085))
        Me.ThirdGroup.Name = StringResources.Decode2("", 59404)
        Me.ThirdGroup.Size = New System.Drawing.Size(NumericConstants.GetInt2(840), NumericConstants.GetInt2(289))
        Me.ThirdGroup.TabIndex = NumericConstants.GetInt2(73)
        Me.ThirdGroup.TabStop = NumericConstants.GetInt2(1) <> 0
        Me.ThirdGroup.Text = StringResources.Decode2("", 59110)
        '
        'ThirdComboOne
        '
        Me.ThirdComboOne.DropDownStyle = CType(NumericConstants.GetInt2(3), System.Windows.Forms.ComboBoxStyle)
        Me.ThirdComboOne.FormattingEnabled = NumericConstants.GetInt2(0) <> 0
        Me.ThirdComboOne.Items.AddRange(New Object() {StringResources.Decode2("", 57875)})
        Me.ThirdComboOne.Location = New System.Drawing.Point(NumericConstants.GetInt2(874), NumericConstants.GetInt2(79))
        Me.ThirdComboOne.Name = StringResources.Decode2("", 62257)
        Me.ThirdComboOne.Size = New System.Drawing.Size(NumericConstants.GetInt2(287), NumericConstants.GetInt2(67))
        Me.ThirdComboOne.TabIndex = NumericConstants.GetInt2(71)
        '
        'ThirdLabelOne
        '
        Me.ThirdLabelOne.AutoSize = NumericConstants.GetInt2(0) <> 0
        Me.ThirdLabelOne.Location = New System.Drawing.Point(NumericConstants.GetInt2(3), NumericConstants.GetInt2(82))
        Me.ThirdLabelOne.Name = StringResources.Decode2("", 60931)
        Me.ThirdLabelOne.Size = New System.Drawing.Size(NumericConstants.GetInt2(1089), NumericConstants.GetInt2(24))
        Me.ThirdLabelOne.TabIndex = NumericConstants.GetInt2(70)
        Me.ThirdLabelOne.Text = StringResources.Decode2("", 61152)
        Me.ThirdLabelOne.UseWaitCursor = NumericConstants.GetInt2(0) <> 0
        '
        'ThirdComboTwo
        '
        Me.ThirdComboTwo.DropDownStyle = CType(NumericConstants.GetInt2(3), System.Windows.Forms.ComboBoxStyle)
        Me.ThirdComboTwo.FormattingEnabled = NumericConstants.GetInt2(0) <> 0
        Me.ThirdComboTwo.Items.AddRange(New Object() {StringResources.Decode2("", 58350)})
        Me.ThirdComboTwo.Location = New System.Drawing.Point(NumericConstants.GetInt2(874), NumericConstants.GetInt2(333))
        Me.ThirdComboTwo.Name = StringResources.Decode2("", 57462)
        Me.ThirdComboTwo.Size = New System.Drawing.Size(NumericConstants.GetInt2(287), NumericConstants.GetInt2(67))
        Me.ThirdComboTwo.TabIndex = NumericConstants.GetInt2(69)
        '
        'ThirdLabelTwo
        '
        Me.ThirdLabelTwo.AutoSize = NumericConstants.GetInt2(0) <> 0
        Me.ThirdLabelTwo.Location = New System.Drawing.Point(NumericConstants.GetInt2(14), NumericConstants.GetInt2(363))
        Me.ThirdLabelTwo.Name = StringResources.Decode2("", 62275)
        Me.ThirdLabelTwo.Size = New System.Drawing.Size(NumericConstants.GetInt2(363), NumericConstants.GetInt2(24))
        Me.ThirdLabelTwo.TabIndex = NumericConstants.GetInt2(68)
        Me.ThirdLabelTwo.Text = StringResources.Decode2("", 59708)
        Me.ThirdLabelTwo.UseWaitCursor = NumericConstants.GetInt2(0) <> 0
        '
        'FourthGroup
        '
        Me.FourthGroup.Controls.Add(Me.FourthCombo)
        Me.FourthGroup.Controls.Add(Me.FourthLabelOne)
        Me.FourthGroup.Controls.Add(Me.FourthLabelTwo)
        Me.FourthGroup.Controls.Add(Me.FourthText)
        Me.FourthGroup.Dock = CType(NumericConstants.GetInt2(0), System.Windows.Forms.DockStyle)
        Me.FourthGroup.Location = New System.Drawing.Point(NumericConstants.GetInt2(36), NumericConstants.GetInt2(1))
        Me.FourthGroup.Name = StringResources.Decode2("", 62726)
        Me.FourthGroup.Size = New System.Drawing.Size(NumericConstants.GetInt2(3267), NumericConstants.GetInt2(390))
        Me.FourthGroup.TabIndex = NumericConstants.GetInt2(21)
        Me.FourthGroup.TabStop = NumericConstants.GetInt2(1) <> 0
        '
        'FourthCombo
        '
        Me.FourthCombo.DropDownStyle = CType(NumericConstants.GetInt2(3), System.Windows.Forms.ComboBoxStyle)
        Me.FourthCombo.FormattingEnabled = NumericConstants.GetInt2(0) <> 0
        Me.FourthCombo.Items.AddRange(New Object() {StringResources.Decode2("", 61175), StringResources.Decode2("", 57948)})
        Me.FourthCombo.Location = New System.Drawing.Point(NumericConstants.GetInt2(414), NumericConstants.GetInt2(69))
        Me.FourthCombo.Name = StringResources.Decode2("", 62571)
        Me.FourthCombo.Size = New System.Drawing.Size(NumericConstants.GetInt2(287), NumericConstants.GetInt2(67))
        Me.FourthCombo.TabIndex = NumericConstants.GetInt2(66)
        '
        'FourthLabelOne
        '
        Me.FourthLabelOne.AutoSize = NumericConstants.GetInt2(0) <> 0
        Me.FourthLabelOne.Location = New System.Drawing.Point(NumericConstants.GetInt2(1091), NumericConstants.GetInt2(72))
        Me.FourthLabelOne.Name = StringResources.Decode2("", 63523)
        Me.FourthLabelOne.Size = New System.Drawing.Size(NumericConstants.GetInt2(285), NumericConstants.GetInt2(24))
        Me.FourthLabelOne.TabIndex = NumericConstants.GetInt2(14)
        Me.FourthLabelOne.Text = StringResources.Decode2("", 61438)
        Me.FourthLabelOne.UseWaitCursor = NumericConstants.GetInt2(0) <> 0
        '
        'FourthLabelTwo
        '
        Me.FourthLabelTwo.AutoSize = NumericConstants.GetInt2(0) <> 0
        Me.FourthLabelTwo.Location = New System.Drawing.Point(NumericConstants.GetInt2(67), NumericConstants.GetInt2(72))
        Me.FourthLabelTwo.Name = StringResources.Decode2("", 59578)
        Me.FourthLabelTwo.Size = New System.Drawing.Size(NumericConstants.GetInt2(396), NumericConstants.GetInt2(24))
        Me.FourthLabelTwo.TabIndex = NumericConstants.GetInt2(27)
        Me.FourthLabelTwo.Text = StringResources.Decode2("", 58538)
        Me.FourthLabelTwo.UseWaitCursor = NumericConstants.GetInt2(0) <> 0
        '
        'FourthText
        '
        Me.FourthText.Location = New System.Drawing.Point(NumericConstants.GetInt2(403), NumericConstants.GetInt2(69))
        Me.FourthText.Name = StringResources.Decode2("", 57884)
        Me.FourthText.Size = New System.Drawing.Size(NumericConstants.GetInt2(299), NumericConstants.GetInt2(42))
        Me.FourthText.TabIndex = NumericConstants.GetInt2(26)
        '
        'ListGroup
        '
        Me.ListGroup.Controls.Add(Me.ListButtonOne)
        Me.ListGroup.Controls.Add(Me.ListButtonTwo)
        Me.ListGroup.Controls.Add(Me.ItemList)
        Me.ListGroup.Dock = CType(NumericConstants.GetInt2(2), System.Windows.Forms.DockStyle)
        Me.ListGroup.Location = New System.Drawing.Point(NumericConstants.GetInt2(1), NumericConstants.GetInt2(1))
        Me.ListGroup.Name = StringResources.Decode2("", 61483)
        Me.ListGroup.Size = New System.Drawing.Size(NumericConstants.GetInt2(36), NumericConstants.GetInt2(2089))
        Me.ListGroup.TabIndex = NumericConstants.GetInt2(19)
        Me.ListGroup.TabStop = NumericConstants.GetInt2(1) <> 0
        Me.ListGroup.Text = StringResources.Decode2("", 63372)
        '
        'ListButtonOne
        '
        Me.ListButtonOne.Location = New System.Drawing.Point(NumericConstants.GetInt2(2), NumericConstants.GetInt2(3268))
        Me.ListButtonOne.Name = StringResources.Decode2("", 61283)
        Me.ListButtonOne.Size = New System.Drawing.Size(NumericConstants.GetInt2(897), NumericConstants.GetInt2(69))
        Me.ListButtonOne.TabIndex = NumericConstants.GetInt2(3)
        Me.ListButtonOne.Text = StringResources.Decode2("", 59935)
        Me.ListButtonOne.UseVisualStyleBackColor = NumericConstants.GetInt2(0) <> 0
        '
        'ListButtonTwo
        '
        Me.ListButtonTwo.Location = New System.Drawing.Point(NumericConstants.GetInt2(2), NumericConstants.GetInt2(883))
        Me.ListButtonTwo.Name = StringResources.Decode2("", 57669)
        Me.ListButtonTwo.Size = New System.Drawing.Size(NumericConstants.GetInt2(897), NumericConstants.GetInt2(69))
        Me.ListButtonTwo.TabIndex = NumericConstants.GetInt2(0)
        Me.ListButtonTwo.Text = StringResources.Decode2("", 60642)
        Me.ListButtonTwo.UseVisualStyleBackColor = NumericConstants.GetInt2(0) <> 0
        '
        'ItemList
        '
        Me.ItemList.Dock = CType(NumericConstants.GetInt2(0), System.Windows.Forms.DockStyle)
        Me.ItemList.FormattingEnabled = NumericConstants.GetInt2(0) <> 0
        Me.ItemList.Location = New System.Drawing.Point(NumericConstants.GetInt2(2), NumericConstants.GetInt2(27))
        Me.ItemList.Name = StringResources.Decode2("", 57643)
        Me.ItemList.Size = New System.Drawing.Size(NumericConstants.GetInt2(897), NumericConstants.GetInt2(790))
        Me.ItemList.TabIndex = NumericConstants.GetInt2(1)
        '
        'ButtonGroup
        '
        Me.ButtonGroup.Controls.Add(Me.ButtonOne)
        Me.ButtonGroup.Controls.Add(Me.ButtonTwo)
        Me.ButtonGroup.Dock = CType(NumericConstants.GetInt2(3), System.Windows.Forms.DockStyle)
        Me.ButtonGroup.Location = New System.Drawing.Point(NumericConstants.GetInt2(1), NumericConstants.GetInt2(2089))
        Me.ButtonGroup.Name = StringResources.Decode2("", 57466)
        Me.ButtonGroup.Size = New System.Drawing.Size(NumericConstants.GetInt2(3269), NumericConstants.GetInt2(285))
        Me.ButtonGroup.TabIndex = NumericConstants.GetInt2(20)
        Me.ButtonGroup.TabStop = NumericConstants.GetInt2(1) <> 0
        '
        'ButtonOne
        '
        Me.ButtonOne.Location = New System.Drawing.Point(NumericConstants.GetInt2(3270), NumericConstants.GetInt2(66))
        Me.ButtonOne.Name = StringResources.Decode2("", 60422)
        Me.ButtonOne.Size = New System.Drawing.Size(NumericConstants.GetInt2(468), NumericConstants.GetInt2(79))
        Me.ButtonOne.TabIndex = NumericConstants.GetInt2(67)
        Me.ButtonOne.Text = StringResources.Decode2("", 59018)
        Me.ButtonOne.UseVisualStyleBackColor = NumericConstants.GetInt2(0) <> 0
        '
        'ButtonTwo
        '
        Me.ButtonTwo.Location = New System.Drawing.Point(NumericConstants.GetInt2(2140), NumericConstants.GetInt2(66))
        Me.ButtonTwo.Name = StringResources.Decode2("", 62283)
        Me.ButtonTwo.Size = New System.Drawing.Size(NumericConstants.GetInt2(468), NumericConstants.GetInt2(79))
        Me.ButtonTwo.TabIndex = NumericConstants.GetInt2(68)
        Me.ButtonTwo.Text = StringResources.Decode2("", 59941)
        Me.ButtonTwo.UseVisualStyleBackColor = NumericConstants.GetInt2(0) <> 0
        '
        'SecondTab
        '
        Me.SecondTab.BackColor = System.Drawing.SystemColors.Control
        Me.SecondTab.Controls.Add(Me.SecondTabGroup)
        Me.SecondTab.Controls.Add(Me.DetailGroup)
        Me.SecondTab.Controls.Add(Me.LowerGroup)
        Me.SecondTab.Location = New System.Drawing.Point(NumericConstants.GetInt2(15), NumericConstants.GetInt2(68))
        Me.SecondTab.Name = StringResources.Decode2("", 60032)
        Me.SecondTab.Padding = New System.Windows.Forms.Padding(NumericConstants.GetInt2(2))
        Me.SecondTab.Size = New System.Drawing.Size(NumericConstants.GetInt2(2108), NumericConstants.GetInt2(885))
        Me.SecondTab.TabIndex = NumericConstants.GetInt2(0)
        Me.SecondTab.Text = StringResources.Decode2("", 59290)
        '
        'SecondTabGroup
        '
        Me.SecondTabGroup.Controls.Add(Me.SecondTabLabelOne)
        Me.SecondTabGroup.Controls.Add(Me.SecondTabTextOne)
        Me.SecondTabGroup.Controls.Add(Me.SecondTabLabelTwo)
        Me.SecondTabGroup.Controls.Add(Me.SecondTabTextTwo)
        Me.SecondTabGroup.Controls.Add(Me.SecondTabLabelThree)
        Me.SecondTabGroup.Controls.Add(Me.SecondTabTextThree)
        Me.SecondTabGroup.Controls.Add(Me.SecondTabLabelFour)
        Me.SecondTabGroup.Controls.Add(Me.SecondTabTextFour)
        Me.SecondTabGroup.Dock = CType(NumericConstants.GetInt2(16), System.Windows.Forms.DockStyle)
        Me.SecondTabGroup.Location = New System.Drawing.Point(NumericConstants.GetInt2(440), NumericConstants.GetInt2(2))
        Me.SecondTabGroup.Name = StringResources.Decode2("", 58879)
        Me.SecondTabGroup.Size = New System.Drawing.Size(NumericConstants.GetInt2(1521), NumericConstants.GetInt2(891))
        Me.SecondTabGroup.TabIndex = NumericConstants.GetInt2(75)
        Me.SecondTabGroup.TabStop = NumericConstants.GetInt2(1) <> 0
        Me.SecondTabGroup.Text = StringResources.Decode2("", 62215)
        '
        'SecondTabLabelOne
        '
        Me.SecondTabLabelOne.AutoSize = NumericConstants.GetInt2(0) <> 0
        Me.SecondTabLabelOne.Location = New System.Drawing.Point(NumericConstants.GetInt2(25), NumericConstants.GetInt2(322))
        Me.SecondTabLabelOne.Name = StringResources.Decode2("", 61523)
        Me.SecondTabLabelOne.Size = New System.Drawing.Size(NumericConstants.GetInt2(390), NumericConstants.GetInt2(24))
        Me.SecondTabLabelOne.TabIndex = NumericConstants.GetInt2(78)
        Me.SecondTabLabelOne.Text = StringResources.Decode2("", 61734)
        Me.SecondTabLabelOne.UseWaitCursor = NumericConstants.GetInt2(0) <> 0
        '
        'SecondTabTextOne
        '
        Me.SecondTabTextOne.Location = New System.Drawing.Point(NumericConstants.GetInt2(359), NumericConstants.GetInt2(32))
        Me.SecondTabTextOne.Name = StringResources.Decode2("", 62294)
        Me.SecondTabTextOne.Size = New System.Drawing.Size(NumericConstants.GetInt2(295), NumericConstants.GetInt2(42))
        Me.SecondTabTextOne.TabIndex = NumericConstants.GetInt2(77)
        '
        'SecondTabLabelTwo
        '
        Me.SecondTabLabelTwo.AutoSize = NumericConstants.GetInt2(0) <> 0
        Me.SecondTabLabelTwo.Location = New System.Drawing.Point(NumericConstants.GetInt2(25), NumericConstants.GetInt2(36))
        Me.SecondTabLabelTwo.Name = StringResources.Decode2("", 57491)
        Me.SecondTabLabelTwo.Size = New System.Drawing.Size(NumericConstants.GetInt2(82), NumericConstants.GetInt2(24))
        Me.SecondTabLabelTwo.TabIndex = NumericConstants.GetInt2(43)
        Me.SecondTabLabelTwo.Text = StringResources.Decode2("", 61377)
        Me.SecondTabLabelTwo.UseWaitCursor = NumericConstants.GetInt2(0) <> 0
        '
        'SecondTabTextTwo
        '
        Me.SecondTabTextTwo.Location = New System.Drawing.Point(NumericConstants.GetInt2(359), NumericConstants.GetInt2(35))
        Me.SecondTabTextTwo.Name = StringResources.Decode2("", 57452)
        Me.SecondTabTextTwo.Size = New System.Drawing.Size(NumericConstants.GetInt2(295), NumericConstants.GetInt2(42))
        Me.SecondTabTextTwo.TabIndex = NumericConstants.GetInt2(76)
        '
        'SecondTabLabelThree
        '
        Me.SecondTabLabelThree.AutoSize = NumericConstants.GetInt2(0) <> 0
        Me.SecondTabLabelThree.Location = New System.Drawing.Point(NumericConstants.GetInt2(25), NumericConstants.GetInt2(301))
        Me.SecondTabLabelThree.Name = StringResources.Decode2("", 57457)
        Me.SecondTabLabelThree.Size = New System.Drawing.Size(NumericConstants.GetInt2(296), NumericConstants.GetInt2(24))
        Me.SecondTabLabelThree.TabIndex = NumericConstants.GetInt2(75)
        Me.SecondTabLabelThree.Text = StringResources.Decode2("", 57473)
        Me.SecondTabLabelThree.UseWaitCursor = NumericConstants.GetInt2(0) <> 0
        '
        'SecondTabTextThree
        '
        Me.SecondTabTextThree.Location = New System.Drawing.Point(NumericConstants.GetInt2(359), NumericConstants.GetInt2(263))
        Me.SecondTabTextThree.Name = StringResources.Decode2("", 59407)
        Me.SecondTabTextThree.Size = New System.Drawing.Size(NumericConstants.GetInt2(295), NumericConstants.GetInt2(42))
        Me.SecondTabTextThree.TabIndex = NumericConstants.GetInt2(74)
        '
        'SecondTabLabelFour
        '
        Me.SecondTabLabelFour.AutoSize = NumericConstants.GetInt2(0) <> 0
        Me.SecondTabLabelFour.Location = New System.Drawing.Point(NumericConstants.GetInt2(25), NumericConstants.GetInt2(74))
        Me.SecondTabLabelFour.Name = StringResources.Decode2("", 58814)
        Me.SecondTabLabelFour.Size = New System.Drawing.Size(NumericConstants.GetInt2(261), NumericConstants.GetInt2(24))
        Me.SecondTabLabelFour.TabIndex = NumericConstants.GetInt2(25)
        Me.SecondTabLabelFour.Text = StringResources.Decode2("", 60078)
        Me.SecondTabLabelFour.UseWaitCursor = NumericConstants.GetInt2(0) <> 0
        '
        'SecondTabTextFour
        '
        Me.SecondTabTextFour.Location = New System.Drawing.Point(NumericConstants.GetInt2(359), NumericConstants.GetInt2(71))
        Me.SecondTabTextFour.Name = StringResources.Decode2("", 58976)
        Me.SecondTabTextFour.Size = New System.Drawing.Size(NumericConstants.GetInt2(295), NumericConstants.GetInt2(42))
        Me.SecondTabTextFour.TabIndex = NumericConstants.GetInt2(22)
        '
        'DetailGroup
        '
        Me.DetailGroup.Controls.Add(Me.DetailLabelOne)
        Me.DetailGroup.Controls.Add(Me.DetailTextOne)
        Me.DetailGroup.Controls.Add(Me.DetailLabelTwo)
        Me.DetailGroup.Controls.Add(Me.DetailTextTwo)
        Me.DetailGroup.Dock = CType(NumericConstants.GetInt2(2), System.Windows.Forms.DockStyle)
        Me.DetailGroup.Location = New System.Drawing.Point(NumericConstants.GetInt2(2), NumericConstants.GetInt2(2))
        Me.DetailGroup.Name = StringResources.Decode2("", 60144)
        Me.DetailGroup.Size = New System.Drawing.Size(NumericConstants.GetInt2(388), NumericConstants.GetInt2(891))
        Me.DetailGroup.TabIndex = NumericConstants.GetInt2(74)
        Me.DetailGroup.TabStop = NumericConstants.GetInt2(1) <> 0
        Me.DetailGroup.Text = StringResources.Decode2("", 59095)
        '
        'DetailLabelOne
        '
        Me.DetailLabelOne.AutoSize = NumericConstants.GetInt2(0) <> 0
        Me.DetailLabelOne.Location = New System.Drawing.Point(NumericConstants.GetInt2(25), NumericConstants.GetInt2(298))
        Me.DetailLabelOne.Name = StringResources.Decode2("", 62640)
        Me.DetailLabelOne.Size = New System.Drawing.Size(NumericConstants.GetInt2(172), NumericConstants.GetInt2(24))
        Me.DetailLabelOne.TabIndex = NumericConstants.GetInt2(27)
        Me.DetailLabelOne.Text = StringResources.Decode2("", 58956)
        Me.DetailLabelOne.UseWaitCursor = NumericConstants.GetInt2(0) <> 0
        '
        'DetailTextOne
        '
        Me.DetailTextOne.Location = New System.Drawing.Point(NumericConstants.GetInt2(359), NumericConstants.GetInt2(301))
        Me.DetailTextOne.Name = StringResources.Decode2("", 59027)
        Me.DetailTextOne.Size = New System.Drawing.Size(NumericConstants.GetInt2(295), NumericConstants.GetInt2(42))
        Me.DetailTextOne.TabIndex = NumericConstants.GetInt2(26)
        '
        'DetailLabelTwo
        '
        Me.DetailLabelTwo.AutoSize = NumericConstants.GetInt2(0) <> 0
        Me.DetailLabelTwo.Location = New System.Drawing.Point(NumericConstants.GetInt2(25), NumericConstants.GetInt2(74))
        Me.DetailLabelTwo.Name = StringResources.Decode2("", 62279)
        Me.DetailLabelTwo.Size = New System.Drawing.Size(NumericConstants.GetInt2(256), NumericConstants.GetInt2(24))
        Me.DetailLabelTwo.TabIndex = NumericConstants.GetInt2(25)
        Me.DetailLabelTwo.Text = StringResources.Decode2("", 59800)
        Me.DetailLabelTwo.UseWaitCursor = NumericConstants.GetInt2(0) <> 0
        '
        'DetailTextTwo
        '
        Me.DetailTextTwo.Location = New System.Drawing.Point(NumericConstants.GetInt2(359), NumericConstants.GetInt2(71))
        Me.DetailTextTwo.Name = StringResources.Decode2("", 63193)
        Me.DetailTextTwo.Size = New System.Drawing.Size(NumericConstants.GetInt2(295), NumericConstants.GetInt2(42))
        Me.DetailTextTwo.TabIndex = NumericConstants.GetInt2(22)
        '
        'LowerGroup
        '
        Me.LowerGroup.Controls.Add(Me.LowerComboOne)
        Me.LowerGroup.Controls.Add(Me.LowerLabel)
        Me.LowerGroup.Controls.Add(Me.LowerComboTwo)
        Me.LowerGroup.Controls.Add(Me.LowerLabelTwo)
        Me.LowerGroup.Dock = CType(NumericConstants.GetInt2(3), System.Windows.Forms.DockStyle)
        Me.LowerGroup.Location = New System.Drawing.Point(NumericConstants.GetInt2(2), NumericConstants.GetInt2(1085))
        Me.LowerGroup.Name = StringResources.Decode2("", 58876)
        Me.LowerGroup.Size = New System.Drawing.Size(NumericConstants.GetInt2(840), NumericConstants.GetInt2(289))
        Me.LowerGroup.TabIndex = NumericConstants.GetInt2(76)
        Me.LowerGroup.TabStop = NumericConstants.GetInt2(1) <> 0
        Me.LowerGroup.Text = StringResources.Decode2("", 59110)
        '
        'LowerComboOne
        '
        Me.LowerComboOne.DropDownStyle = CType(NumericConstants.GetInt2(3), System.Windows.Forms.ComboBoxStyle)
        Me.LowerComboOne.FormattingEnabled = NumericConstants.GetInt2(0) <> 0
        Me.LowerComboOne.Items.AddRange(New Object() {StringResources.Decode2("", 57875)})
        Me.LowerComboOne.Location = New System.Drawing.Point(NumericConstants.GetInt2(874), NumericConstants.GetInt2(79))
        Me.LowerComboOne.Name = StringResources.Decode2("", 59224)
        Me.LowerComboOne.Size = New System.Drawing.Size(NumericConstants.GetInt2(287), NumericConstants.GetInt2(67))
        Me.LowerComboOne.TabIndex = NumericConstants.GetInt2(71)
        '
        'LowerLabel
        '
        Me.LowerLabel.AutoSize = NumericConstants.GetInt2(0) <> 0
        Me.LowerLabel.Location = New System.Drawing.Point(NumericConstants.GetInt2(3), NumericConstants.GetInt2(82))
        Me.LowerLabel.Name = StringResources.Decode2("", 60396)
        Me.LowerLabel.Size = New System.Drawing.Size(NumericConstants.GetInt2(1089), NumericConstants.GetInt2(24))
        Me.LowerLabel.TabIndex = NumericConstants.GetInt2(70)
        Me.LowerLabel.Text = StringResources.Decode2("", 61152)
        Me.LowerLabel.UseWaitCursor = NumericConstants.GetInt2(0) <> 0
        '
        'LowerComboTwo
        '
        Me.LowerComboTwo.DropDownStyle = CType(NumericConstants.GetInt2(3), System.Windows.Forms.ComboBoxStyle)
        Me.LowerComboTwo.FormattingEnabled = NumericConstants.GetInt2(0) <> 0
        Me.LowerComboTwo.Items.AddRange(New Object() {StringResources.Decode2("", 58350)})
        Me.LowerComboTwo.Location = New System.Drawing.Point(NumericConstants.GetInt2(874), NumericConstants.GetInt2(333))
        Me.LowerComboTwo.Name = StringResources.Decode2("", 61859)
        Me.LowerComboTwo.Size = New System.Drawing.Size(NumericConstants.GetInt2(287), NumericConstants.GetInt2(67))
        Me.LowerComboTwo.TabIndex = NumericConstants.GetInt2(69)
        '
        'LowerLabelTwo
        '
        Me.LowerLabelTwo.AutoSize = NumericConstants.GetInt2(0) <> 0
        Me.LowerLabelTwo.Location = New System.Drawing.Point(NumericConstants.GetInt2(14), NumericConstants.GetInt2(363))
        Me.LowerLabelTwo.Name = StringResources.Decode2("", 61384)
        Me.LowerLabelTwo.Size = New System.Drawing.Size(NumericConstants.GetInt2(363), NumericConstants.GetInt2(24))
        Me.LowerLabelTwo.TabIndex = NumericConstants.GetInt2(68)
        Me.LowerLabelTwo.Text = StringResources.Decode2("", 59708)
        Me.LowerLabelTwo.UseWaitCursor = NumericConstants.GetInt2(0) <> 0
        '
        'Bearings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(NumericConstants.GetSingle(4), NumericConstants.GetSingle(11))
        Me.AutoScaleMode = CType(NumericConstants.GetInt2(0), System.Windows.Forms.AutoScaleMode)
        Me.ClientSize = New System.Drawing.Size(NumericConstants.GetInt2(3269), NumericConstants.GetInt2(3271))
        Me.Controls.Add(Me.PreviewGroup)
        Me.Controls.Add(Me.FourthGroup)
        Me.Controls.Add(Me.ListGroup)
        Me.Controls.Add(Me.ButtonGroup)
        Me.Name = StringResources.Decode2("", 58626)
        Me.Text = StringResources.Decode2("", 58626)
        Me.PreviewGroup.ResumeLayout(NumericConstants.GetInt2(1) <> 0)
        CType(Me.PreviewPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainTabs.ResumeLayout(NumericConstants.GetInt2(1) <> 0)
        Me.GeneralTab.ResumeLayout(NumericConstants.GetInt2(1) <> 0)
        Me.GeneralGroup.ResumeLayout(NumericConstants.GetInt2(1) <> 0)
        Me.GeneralGroup.PerformLayout()
        Me.SecondGroup.ResumeLayout(NumericConstants.GetInt2(1) <> 0)
        Me.SecondGroup.PerformLayout()
        Me.ThirdGroup.ResumeLayout(NumericConstants.GetInt2(1) <> 0)
        Me.ThirdGroup.PerformLayout()
        Me.FourthGroup.ResumeLayout(NumericConstants.GetInt2(1) <> 0)
        Me.FourthGroup.PerformLayout()
        Me.ListGroup.ResumeLayout(NumericConstants.GetInt2(1) <> 0)
        Me.ButtonGroup.ResumeLayout(NumericConstants.GetInt2(1) <> 0)
        Me.SecondTab.ResumeLayout(NumericConstants.GetInt2(1) <> 0)
        Me.SecondTabGroup.ResumeLayout(NumericConstants.GetInt2(1) <> 0)
        Me.SecondTabGroup.PerformLayout()
        Me.DetailGroup.ResumeLayout(NumericConstants.GetInt2(1) <> 0)
        Me.DetailGroup.PerformLayout()
        Me.LowerGroup.ResumeLayout(NumericConstants.GetInt2(1) <> 0)
        Me.LowerGroup.PerformLayout()
        Me.ResumeLayout(NumericConstants.GetInt2(1) <> 0)

    End Sub
    Friend WithEvents PreviewGroup As System.Windows.Forms.GroupBox
    Friend WithEvents PreviewPicture As System.Windows.Forms.PictureBox
    Friend WithEvents MainTabs As System.Windows.Forms.TabControl
    Friend WithEvents GeneralTab As System.Windows.Forms.TabPage
    Friend WithEvents GeneralGroup As System.Windows.Forms.GroupBox
    Friend WithEvents GeneralLabelOne As System.Windows.Forms.Label
    Friend WithEvents GeneralTextOne As System.Windows.Forms.TextBox
    Friend WithEvents GeneralLabelTwo As System.Windows.Forms.Label
    Friend WithEvents GeneralTextTwo As System.Windows.Forms.TextBox
    Friend WithEvents GeneralLabelThree As System.Windows.Forms.Label
    Friend WithEvents GeneralTextThree As System.Windows.Forms.TextBox
    Friend WithEvents GeneralLabelFour As System.Windows.Forms.Label
    Friend WithEvents GeneralTextFour As System.Windows.Forms.TextBox
    Friend WithEvents SecondGroup As System.Windows.Forms.GroupBox
    Friend WithEvents SecondLabelOne As System.Windows.Forms.Label
    Friend WithEvents SecondTextOne As System.Windows.Forms.TextBox
    Friend WithEvents SecondLabelTwo As System.Windows.Forms.Label
    Friend WithEvents SecondTextTwo As System.Windows.Forms.TextBox
    Friend WithEvents ThirdGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ThirdComboOne As System.Windows.Forms.ComboBox
    Friend WithEvents ThirdLabelOne As System.Windows.Forms.Label
    Friend WithEvents ThirdComboTwo As System.Windows.Forms.ComboBox
    Friend WithEvents ThirdLabelTwo As System.Windows.Forms.Label
    Friend WithEvents FourthGroup As System.Windows.Forms.GroupBox
    Friend WithEvents FourthCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FourthLabelOne As System.Windows.Forms.Label
    Friend WithEvents FourthLabelTwo As System.Windows.Forms.Label
    Friend WithEvents FourthText As System.Windows.Forms.TextBox
    Friend WithEvents ListGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ListButtonOne As System.Windows.Forms.Button
    Friend WithEvents ListButtonTwo As System.Windows.Forms.Button
    Friend WithEvents ItemList As System.Windows.Forms.ListBox
    Friend WithEvents ButtonGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonOne As System.Windows.Forms.Button
    Friend WithEvents ButtonTwo As System.Windows.Forms.Button
    Friend WithEvents SecondTab As System.Windows.Forms.TabPage
    Friend WithEvents SecondTabGroup As System.Windows.Forms.GroupBox
    Friend WithEvents SecondTabLabelOne As System.Windows.Forms.Label
    Friend WithEvents SecondTabTextOne As System.Windows.Forms.TextBox
    Friend WithEvents SecondTabLabelTwo As System.Windows.Forms.Label
    Friend WithEvents SecondTabTextTwo As System.Windows.Forms.TextBox
    Friend WithEvents SecondTabLabelThree As System.Windows.Forms.Label
    Friend WithEvents SecondTabTextThree As System.Windows.Forms.TextBox
    Friend WithEvents SecondTabLabelFour As System.Windows.Forms.Label
    Friend WithEvents SecondTabTextFour As System.Windows.Forms.TextBox
    Friend WithEvents DetailGroup As System.Windows.Forms.GroupBox
    Friend WithEvents DetailLabelOne As System.Windows.Forms.Label
    Friend WithEvents DetailTextOne As System.Windows.Forms.TextBox
    Friend WithEvents DetailLabelTwo As System.Windows.Forms.Label
    Friend WithEvents DetailTextTwo As System.Windows.Forms.TextBox
    Friend WithEvents LowerGroup As System.Windows.Forms.GroupBox
    Friend WithEvents LowerComboOne As System.Windows.Forms.ComboBox
    Friend WithEvents LowerLabel As System.Windows.Forms.Label
    Friend WithEvents LowerComboTwo As System.Windows.Forms.ComboBox
    Friend WithEvents LowerLabelTwo As System.Windows.Forms.Label
End Class
