<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Foundations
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
        Me.TabHostGroup = New System.Windows.Forms.GroupBox()
        Me.MainTabs = New System.Windows.Forms.TabControl()
        Me.RecordsTab = New System.Windows.Forms.TabPage()
        Me.BlankTab = New System.Windows.Forms.TabPage()
        Me.ExtraTab = New System.Windows.Forms.TabPage()
        Me.FilterGroup = New System.Windows.Forms.GroupBox()
        Me.FilterCombo = New System.Windows.Forms.ComboBox()
        Me.FilterHintLabel = New System.Windows.Forms.Label()
        Me.FilterTextLabel = New System.Windows.Forms.Label()
        Me.FilterTextBox = New System.Windows.Forms.TextBox()
        Me.SidebarGroup = New System.Windows.Forms.GroupBox()
        Me.SidebarLowerButton = New System.Windows.Forms.Button()
        Me.SidebarUpperButton = New System.Windows.Forms.Button()
        Me.SidebarList = New System.Windows.Forms.ListBox()
        Me.FooterGroup = New System.Windows.Forms.GroupBox()
        Me.FooterPrimaryButton = New System.Windows.Forms.Button()
        Me.FooterSecondaryButton = New System.Windows.Forms.Button()
        Me.PreviewPicture = New System.Windows.Forms.PictureBox()
        Me.ContentGroup = New System.Windows.Forms.GroupBox()
        Me.GridButtonsGroup = New System.Windows.Forms.GroupBox()
        Me.GridLeftButton = New System.Windows.Forms.Button()
        Me.GridRightButton = New System.Windows.Forms.Button()
        Me.GridGroup = New System.Windows.Forms.GroupBox()
        Me.RecordGrid = New System.Windows.Forms.DataGridView()
        Me.FirstGridColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SecondGridColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ThirdGridColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FourthGridColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DetailsGroup = New System.Windows.Forms.GroupBox()
        Me.LeftDetailsGroup = New System.Windows.Forms.GroupBox()
        Me.LeftTopLabel = New System.Windows.Forms.Label()
        Me.LeftBottomTextBox = New System.Windows.Forms.TextBox()
        Me.LeftMiddleLabel = New System.Windows.Forms.Label()
        Me.LeftMiddleTextBox = New System.Windows.Forms.TextBox()
        Me.LeftBottomLabel = New System.Windows.Forms.Label()
        Me.LeftTopTextBox = New System.Windows.Forms.TextBox()
        Me.RightDetailsGroup = New System.Windows.Forms.GroupBox()
        Me.RightTopLabel = New System.Windows.Forms.Label()
        Me.RightBottomTextBox = New System.Windows.Forms.TextBox()
        Me.RightMiddleLabel = New System.Windows.Forms.Label()
        Me.RightMiddleTextBox = New System.Windows.Forms.TextBox()
        Me.RightBottomLabel = New System.Windows.Forms.Label()
        Me.RightTopTextBox = New System.Windows.Forms.TextBox()
        Me.TabHostGroup.SuspendLayout()
        Me.MainTabs.SuspendLayout()
        Me.RecordsTab.SuspendLayout()
        Me.FilterGroup.SuspendLayout()
        Me.SidebarGroup.SuspendLayout()
        Me.FooterGroup.SuspendLayout()
        CType(Me.PreviewPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContentGroup.SuspendLayout()
        Me.GridButtonsGroup.SuspendLayout()
        Me.GridGroup.SuspendLayout()
        CType(Me.RecordGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DetailsGroup.SuspendLayout()
        Me.LeftDetailsGroup.SuspendLayout()
        Me.RightDetailsGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabHostGroup
        '
        Me.TabHostGroup.Controls.Add(Me.PreviewPicture)
        Me.TabHostGroup.Controls.Add(Me.MainTabs)
        Me.TabHostGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabHostGroup.Location = New System.Drawing.Point(36, 390)
        Me.TabHostGroup.Name = "TabHostGroup"
        Me.TabHostGroup.Size = New System.Drawing.Size(3283, 2634)
        Me.TabHostGroup.TabIndex = 22
        Me.TabHostGroup.TabStop = False
        Me.TabHostGroup.Text = "Рисунок"
        '
        'MainTabs
        '
        Me.MainTabs.Controls.Add(Me.RecordsTab)
        Me.MainTabs.Controls.Add(Me.BlankTab)
        Me.MainTabs.Controls.Add(Me.ExtraTab)
        Me.MainTabs.Dock = System.Windows.Forms.DockStyle.Left
        Me.MainTabs.Location = New System.Drawing.Point(3, 27)
        Me.MainTabs.Name = "MainTabs"
        Me.MainTabs.SelectedIndex = 0
        Me.MainTabs.Size = New System.Drawing.Size(868, 2633)
        Me.MainTabs.TabIndex = 4
        '
        'RecordsTab
        '
        Me.RecordsTab.BackColor = System.Drawing.SystemColors.Control
        Me.RecordsTab.Controls.Add(Me.ContentGroup)
        Me.RecordsTab.Controls.Add(Me.DetailsGroup)
        Me.RecordsTab.Location = New System.Drawing.Point(4, 68)
        Me.RecordsTab.Name = "RecordsTab"
        Me.RecordsTab.Padding = New System.Windows.Forms.Padding(3)
        Me.RecordsTab.Size = New System.Drawing.Size(2108, 357)
        Me.RecordsTab.TabIndex = 0
        Me.RecordsTab.Text = "Свайный фундамент"
        '
        'BlankTab
        '
        Me.BlankTab.BackColor = System.Drawing.SystemColors.Control
        Me.BlankTab.Location = New System.Drawing.Point(4, 68)
        Me.BlankTab.Name = "BlankTab"
        Me.BlankTab.Padding = New System.Windows.Forms.Padding(3)
        Me.BlankTab.Size = New System.Drawing.Size(2108, 418)
        Me.BlankTab.TabIndex = 1
        Me.BlankTab.Text = "Обычный плитный фундамент"
        '
        'ExtraTab
        '
        Me.ExtraTab.BackColor = System.Drawing.SystemColors.Control
        Me.ExtraTab.Location = New System.Drawing.Point(4, 68)
        Me.ExtraTab.Name = "ExtraTab"
        Me.ExtraTab.Padding = New System.Windows.Forms.Padding(3)
        Me.ExtraTab.Size = New System.Drawing.Size(2108, 418)
        Me.ExtraTab.TabIndex = 2
        Me.ExtraTab.Text = "Плитно-пилленный фундамент"
        '
        'FilterGroup
        '
        Me.FilterGroup.Controls.Add(Me.FilterCombo)
        Me.FilterGroup.Controls.Add(Me.FilterHintLabel)
        Me.FilterGroup.Controls.Add(Me.FilterTextLabel)
        Me.FilterGroup.Controls.Add(Me.FilterTextBox)
        Me.FilterGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.FilterGroup.Location = New System.Drawing.Point(36, 0)
        Me.FilterGroup.Name = "FilterGroup"
        Me.FilterGroup.Size = New System.Drawing.Size(3283, 390)
        Me.FilterGroup.TabIndex = 21
        Me.FilterGroup.TabStop = False
        '
        'FilterCombo
        '
        Me.FilterCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FilterCombo.FormattingEnabled = True
        Me.FilterCombo.Items.AddRange(New Object() {"Свайно-плитный", "Плитно-пиленный"})
        Me.FilterCombo.Location = New System.Drawing.Point(414, 69)
        Me.FilterCombo.Name = "FilterCombo"
        Me.FilterCombo.Size = New System.Drawing.Size(287, 67)
        Me.FilterCombo.TabIndex = 66
        '
        'FilterHintLabel
        '
        Me.FilterHintLabel.AutoSize = True
        Me.FilterHintLabel.Location = New System.Drawing.Point(1547, 72)
        Me.FilterHintLabel.Name = "FilterHintLabel"
        Me.FilterHintLabel.Size = New System.Drawing.Size(362, 24)
        Me.FilterHintLabel.TabIndex = 14
        Me.FilterHintLabel.Text = "Высота фундамента (м), h="
        Me.FilterHintLabel.UseWaitCursor = True
        '
        'FilterTextLabel
        '
        Me.FilterTextLabel.AutoSize = True
        Me.FilterTextLabel.Location = New System.Drawing.Point(67, 72)
        Me.FilterTextLabel.Name = "FilterTextLabel"
        Me.FilterTextLabel.Size = New System.Drawing.Size(1088, 24)
        Me.FilterTextLabel.TabIndex = 27
        Me.FilterTextLabel.Text = "Минимальные габаритные размеры фундаментной плиты в плане (м)"
        Me.FilterTextLabel.UseWaitCursor = True
        '
        'FilterTextBox
        '
        Me.FilterTextBox.Location = New System.Drawing.Point(287, 69)
        Me.FilterTextBox.Name = "FilterTextBox"
        Me.FilterTextBox.Size = New System.Drawing.Size(311, 42)
        Me.FilterTextBox.TabIndex = 26
        '
        'SidebarGroup
        '
        Me.SidebarGroup.Controls.Add(Me.SidebarLowerButton)
        Me.SidebarGroup.Controls.Add(Me.SidebarUpperButton)
        Me.SidebarGroup.Controls.Add(Me.SidebarList)
        Me.SidebarGroup.Dock = System.Windows.Forms.DockStyle.Left
        Me.SidebarGroup.Location = New System.Drawing.Point(0, 0)
        Me.SidebarGroup.Name = "SidebarGroup"
        Me.SidebarGroup.Size = New System.Drawing.Size(36, 1316)
        Me.SidebarGroup.TabIndex = 19
        Me.SidebarGroup.TabStop = False
        Me.SidebarGroup.Text = "Здание"
        '
        'SidebarLowerButton
        '
        Me.SidebarLowerButton.Location = New System.Drawing.Point(3, 3268)
        Me.SidebarLowerButton.Name = "SidebarLowerButton"
        Me.SidebarLowerButton.Size = New System.Drawing.Size(897, 69)
        Me.SidebarLowerButton.TabIndex = 2
        Me.SidebarLowerButton.Text = "-"
        Me.SidebarLowerButton.UseVisualStyleBackColor = True
        '
        'SidebarUpperButton
        '
        Me.SidebarUpperButton.Location = New System.Drawing.Point(3, 883)
        Me.SidebarUpperButton.Name = "SidebarUpperButton"
        Me.SidebarUpperButton.Size = New System.Drawing.Size(897, 69)
        Me.SidebarUpperButton.TabIndex = 1
        Me.SidebarUpperButton.Text = "+"
        Me.SidebarUpperButton.UseVisualStyleBackColor = True
        '
        'SidebarList
        '
        Me.SidebarList.Dock = System.Windows.Forms.DockStyle.Top
        Me.SidebarList.FormattingEnabled = True
        Me.SidebarList.Location = New System.Drawing.Point(3, 27)
        Me.SidebarList.Name = "SidebarList"
        Me.SidebarList.Size = New System.Drawing.Size(897, 790)
        Me.SidebarList.TabIndex = 0
        '
        'FooterGroup
        '
        Me.FooterGroup.Controls.Add(Me.FooterPrimaryButton)
        Me.FooterGroup.Controls.Add(Me.FooterSecondaryButton)
        Me.FooterGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.FooterGroup.Location = New System.Drawing.Point(0, 1316)
        Me.FooterGroup.Name = "FooterGroup"
        Me.FooterGroup.Size = New System.Drawing.Size(2118, 263)
        Me.FooterGroup.TabIndex = 20
        Me.FooterGroup.TabStop = False
        '
        'FooterPrimaryButton
        '
        Me.FooterPrimaryButton.Location = New System.Drawing.Point(861, 22)
        Me.FooterPrimaryButton.Name = "FooterPrimaryButton"
        Me.FooterPrimaryButton.Size = New System.Drawing.Size(468, 79)
        Me.FooterPrimaryButton.TabIndex = 67
        Me.FooterPrimaryButton.Text = "Применить"
        Me.FooterPrimaryButton.UseVisualStyleBackColor = True
        '
        'FooterSecondaryButton
        '
        Me.FooterSecondaryButton.Location = New System.Drawing.Point(809, 22)
        Me.FooterSecondaryButton.Name = "FooterSecondaryButton"
        Me.FooterSecondaryButton.Size = New System.Drawing.Size(468, 79)
        Me.FooterSecondaryButton.TabIndex = 68
        Me.FooterSecondaryButton.Text = "Отмена"
        Me.FooterSecondaryButton.UseVisualStyleBackColor = True
        '
        'PreviewPicture
        '
        Me.PreviewPicture.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PreviewPicture.Location = New System.Drawing.Point(2633, 27)
        Me.PreviewPicture.Name = "PreviewPicture"
        Me.PreviewPicture.Size = New System.Drawing.Size(403, 2633)
        Me.PreviewPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PreviewPicture.TabIndex = 18
        Me.PreviewPicture.TabStop = False
        '
        'ContentGroup
        '
        Me.ContentGroup.Controls.Add(Me.GridButtonsGroup)
        Me.ContentGroup.Controls.Add(Me.GridGroup)
        Me.ContentGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContentGroup.Location = New System.Drawing.Point(3, 358)
        Me.ContentGroup.Name = "ContentGroup"
        Me.ContentGroup.Size = New System.Drawing.Size(840, 320)
        Me.ContentGroup.TabIndex = 3
        Me.ContentGroup.TabStop = False
        Me.ContentGroup.Text = "Сваи"
        '
        'GridButtonsGroup
        '
        Me.GridButtonsGroup.Controls.Add(Me.GridLeftButton)
        Me.GridButtonsGroup.Controls.Add(Me.GridRightButton)
        Me.GridButtonsGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GridButtonsGroup.Location = New System.Drawing.Point(3, 1361)
        Me.GridButtonsGroup.Name = "GridButtonsGroup"
        Me.GridButtonsGroup.Size = New System.Drawing.Size(2113, 174)
        Me.GridButtonsGroup.TabIndex = 1
        Me.GridButtonsGroup.TabStop = False
        '
        'GridLeftButton
        '
        Me.GridLeftButton.Enabled = False
        Me.GridLeftButton.Location = New System.Drawing.Point(398, 27)
        Me.GridLeftButton.Name = "GridLeftButton"
        Me.GridLeftButton.Size = New System.Drawing.Size(310, 69)
        Me.GridLeftButton.TabIndex = 5
        Me.GridLeftButton.Text = "Грунт"
        Me.GridLeftButton.UseVisualStyleBackColor = True
        '
        'GridRightButton
        '
        Me.GridRightButton.Enabled = False
        Me.GridRightButton.Location = New System.Drawing.Point(461, 27)
        Me.GridRightButton.Name = "GridRightButton"
        Me.GridRightButton.Size = New System.Drawing.Size(310, 69)
        Me.GridRightButton.TabIndex = 4
        Me.GridRightButton.Text = "Свая"
        Me.GridRightButton.UseVisualStyleBackColor = True
        '
        'GridGroup
        '
        Me.GridGroup.Controls.Add(Me.RecordGrid)
        Me.GridGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridGroup.Location = New System.Drawing.Point(3, 27)
        Me.GridGroup.Name = "GridGroup"
        Me.GridGroup.Size = New System.Drawing.Size(2113, 407)
        Me.GridGroup.TabIndex = 0
        Me.GridGroup.TabStop = False
        '
        'RecordGrid
        '
        Me.RecordGrid.AllowUserToAddRows = False
        Me.RecordGrid.AllowUserToDeleteRows = False
        Me.RecordGrid.AllowUserToResizeColumns = False
        Me.RecordGrid.AllowUserToResizeRows = False
        Me.RecordGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.RecordGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.RecordGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FirstGridColumn, Me.SecondGridColumn, Me.ThirdGridColumn, Me.FourthGridColumn})
        Me.RecordGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RecordGrid.Location = New System.Drawing.Point(3, 27)
        Me.RecordGrid.Name = "RecordGrid"
        Me.RecordGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.RecordGrid.Size = New System.Drawing.Size(414, 870)
        Me.RecordGrid.TabIndex = 3
        '
        'FirstGridColumn
        '
        Me.FirstGridColumn.HeaderText = "Этаж"
        Me.FirstGridColumn.Name = "FirstGridColumn"
        '
        'SecondGridColumn
        '
        Me.SecondGridColumn.HeaderText = "Высота"
        Me.SecondGridColumn.Name = "SecondGridColumn"
        '
        'ThirdGridColumn
        '
        Me.ThirdGridColumn.HeaderText = "Сваи"
        Me.ThirdGridColumn.Name = "ThirdGridColumn"
        '
        'FourthGridColumn
        '
        Me.FourthGridColumn.HeaderText = "Грунт"
        Me.FourthGridColumn.Name = "FourthGridColumn"
        '
        'DetailsGroup
        '
        Me.DetailsGroup.Controls.Add(Me.LeftDetailsGroup)
        Me.DetailsGroup.Controls.Add(Me.RightDetailsGroup)
        Me.DetailsGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.DetailsGroup.Location = New System.Drawing.Point(3, 3)
        Me.DetailsGroup.Name = "DetailsGroup"
        Me.DetailsGroup.Size = New System.Drawing.Size(840, 433)
        Me.DetailsGroup.TabIndex = 2
        Me.DetailsGroup.TabStop = False
        Me.DetailsGroup.Text = "GroupBox1"
        '
        'LeftDetailsGroup
        '
        Me.LeftDetailsGroup.Controls.Add(Me.LeftTopLabel)
        Me.LeftDetailsGroup.Controls.Add(Me.LeftBottomTextBox)
        Me.LeftDetailsGroup.Controls.Add(Me.LeftMiddleLabel)
        Me.LeftDetailsGroup.Controls.Add(Me.LeftMiddleTextBox)
        Me.LeftDetailsGroup.Controls.Add(Me.LeftBottomLabel)
        Me.LeftDetailsGroup.Controls.Add(Me.LeftTopTextBox)
        Me.LeftDetailsGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LeftDetailsGroup.Location = New System.Drawing.Point(1525, 27)
        Me.LeftDetailsGroup.Name = "LeftDetailsGroup"
        Me.LeftDetailsGroup.Size = New System.Drawing.Size(169, 1102)
        Me.LeftDetailsGroup.TabIndex = 18
        Me.LeftDetailsGroup.TabStop = False
        Me.LeftDetailsGroup.Text = "Размер ростверка по оси Y"
        '
        'LeftTopLabel
        '
        Me.LeftTopLabel.AutoSize = True
        Me.LeftTopLabel.Location = New System.Drawing.Point(70, 43)
        Me.LeftTopLabel.Name = "LeftTopLabel"
        Me.LeftTopLabel.Size = New System.Drawing.Size(174, 24)
        Me.LeftTopLabel.TabIndex = 0
        Me.LeftTopLabel.Text = "Расстояние от"
        '
        'LeftBottomTextBox
        '
        Me.LeftBottomTextBox.Location = New System.Drawing.Point(448, 458)
        Me.LeftBottomTextBox.Name = "LeftBottomTextBox"
        Me.LeftBottomTextBox.Size = New System.Drawing.Size(45, 42)
        Me.LeftBottomTextBox.TabIndex = 5
        '
        'LeftMiddleLabel
        '
        Me.LeftMiddleLabel.AutoSize = True
        Me.LeftMiddleLabel.Location = New System.Drawing.Point(70, 296)
        Me.LeftMiddleLabel.Name = "LeftMiddleLabel"
        Me.LeftMiddleLabel.Size = New System.Drawing.Size(66, 24)
        Me.LeftMiddleLabel.TabIndex = 1
        Me.LeftMiddleLabel.Text = "Высота"
        '
        'LeftMiddleTextBox
        '
        Me.LeftMiddleTextBox.Location = New System.Drawing.Point(448, 293)
        Me.LeftMiddleTextBox.Name = "LeftMiddleTextBox"
        Me.LeftMiddleTextBox.Size = New System.Drawing.Size(45, 42)
        Me.LeftMiddleTextBox.TabIndex = 4
        '
        'LeftBottomLabel
        '
        Me.LeftBottomLabel.AutoSize = True
        Me.LeftBottomLabel.Location = New System.Drawing.Point(68, 350)
        Me.LeftBottomLabel.Name = "LeftBottomLabel"
        Me.LeftBottomLabel.Size = New System.Drawing.Size(333, 24)
        Me.LeftBottomLabel.TabIndex = 2
        Me.LeftBottomLabel.Text = "Расстояние от грунта"
        '
        'LeftTopTextBox
        '
        Me.LeftTopTextBox.Location = New System.Drawing.Point(448, 74)
        Me.LeftTopTextBox.Name = "LeftTopTextBox"
        Me.LeftTopTextBox.Size = New System.Drawing.Size(45, 42)
        Me.LeftTopTextBox.TabIndex = 3
        '
        'RightDetailsGroup
        '
        Me.RightDetailsGroup.Controls.Add(Me.RightTopLabel)
        Me.RightDetailsGroup.Controls.Add(Me.RightBottomTextBox)
        Me.RightDetailsGroup.Controls.Add(Me.RightMiddleLabel)
        Me.RightDetailsGroup.Controls.Add(Me.RightMiddleTextBox)
        Me.RightDetailsGroup.Controls.Add(Me.RightBottomLabel)
        Me.RightDetailsGroup.Controls.Add(Me.RightTopTextBox)
        Me.RightDetailsGroup.Dock = System.Windows.Forms.DockStyle.Left
        Me.RightDetailsGroup.Location = New System.Drawing.Point(3, 27)
        Me.RightDetailsGroup.Name = "RightDetailsGroup"
        Me.RightDetailsGroup.Size = New System.Drawing.Size(41, 1102)
        Me.RightDetailsGroup.TabIndex = 17
        Me.RightDetailsGroup.TabStop = False
        Me.RightDetailsGroup.Text = "Размер ростверка по оси X"
        '
        'RightTopLabel
        '
        Me.RightTopLabel.AutoSize = True
        Me.RightTopLabel.Location = New System.Drawing.Point(70, 43)
        Me.RightTopLabel.Name = "RightTopLabel"
        Me.RightTopLabel.Size = New System.Drawing.Size(172, 24)
        Me.RightTopLabel.TabIndex = 0
        Me.RightTopLabel.Text = "Расстояние от"
        '
        'RightBottomTextBox
        '
        Me.RightBottomTextBox.Location = New System.Drawing.Point(396, 458)
        Me.RightBottomTextBox.Name = "RightBottomTextBox"
        Me.RightBottomTextBox.Size = New System.Drawing.Size(45, 42)
        Me.RightBottomTextBox.TabIndex = 5
        '
        'RightMiddleLabel
        '
        Me.RightMiddleLabel.AutoSize = True
        Me.RightMiddleLabel.Location = New System.Drawing.Point(70, 296)
        Me.RightMiddleLabel.Name = "RightMiddleLabel"
        Me.RightMiddleLabel.Size = New System.Drawing.Size(172, 24)
        Me.RightMiddleLabel.TabIndex = 1
        Me.RightMiddleLabel.Text = "Размер ростверка"
        '
        'RightMiddleTextBox
        '
        Me.RightMiddleTextBox.Location = New System.Drawing.Point(396, 293)
        Me.RightMiddleTextBox.Name = "RightMiddleTextBox"
        Me.RightMiddleTextBox.Size = New System.Drawing.Size(45, 42)
        Me.RightMiddleTextBox.TabIndex = 4
        '
        'RightBottomLabel
        '
        Me.RightBottomLabel.AutoSize = True
        Me.RightBottomLabel.Location = New System.Drawing.Point(68, 350)
        Me.RightBottomLabel.Name = "RightBottomLabel"
        Me.RightBottomLabel.Size = New System.Drawing.Size(259, 24)
        Me.RightBottomLabel.TabIndex = 2
        Me.RightBottomLabel.Text = "Расстояние до грунта"
        '
        'RightTopTextBox
        '
        Me.RightTopTextBox.Location = New System.Drawing.Point(396, 74)
        Me.RightTopTextBox.Name = "RightTopTextBox"
        Me.RightTopTextBox.Size = New System.Drawing.Size(45, 42)
        Me.RightTopTextBox.TabIndex = 3
        '
        'Form_Foundations
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(2118, 401)
        Me.Controls.Add(Me.TabHostGroup)
        Me.Controls.Add(Me.FilterGroup)
        Me.Controls.Add(Me.SidebarGroup)
        Me.Controls.Add(Me.FooterGroup)
        Me.Name = "Form_Foundations"
        Me.Text = "Form_Foundations"
        Me.TabHostGroup.ResumeLayout(False)
        Me.MainTabs.ResumeLayout(False)
        Me.RecordsTab.ResumeLayout(False)
        Me.FilterGroup.ResumeLayout(False)
        Me.FilterGroup.PerformLayout()
        Me.SidebarGroup.ResumeLayout(False)
        Me.FooterGroup.ResumeLayout(False)
        CType(Me.PreviewPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContentGroup.ResumeLayout(False)
        Me.GridButtonsGroup.ResumeLayout(False)
        Me.GridGroup.ResumeLayout(False)
        CType(Me.RecordGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DetailsGroup.ResumeLayout(False)
        Me.LeftDetailsGroup.ResumeLayout(False)
        Me.LeftDetailsGroup.PerformLayout()
        Me.RightDetailsGroup.ResumeLayout(False)
        Me.RightDetailsGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabHostGroup As GroupBox
    Friend WithEvents MainTabs As TabControl
    Friend WithEvents RecordsTab As TabPage
    Friend WithEvents BlankTab As TabPage
    Friend WithEvents ExtraTab As TabPage
    Friend WithEvents FilterGroup As GroupBox
    Friend WithEvents FilterCombo As ComboBox
    Friend WithEvents FilterHintLabel As Label
    Friend WithEvents FilterTextLabel As Label
    Friend WithEvents FilterTextBox As TextBox
    Friend WithEvents SidebarGroup As GroupBox
    Friend WithEvents SidebarLowerButton As Button
    Friend WithEvents SidebarUpperButton As Button
    Friend WithEvents SidebarList As ListBox
    Friend WithEvents FooterGroup As GroupBox
    Friend WithEvents FooterPrimaryButton As Button
    Friend WithEvents FooterSecondaryButton As Button
    Friend WithEvents PreviewPicture As PictureBox
    Friend WithEvents ContentGroup As GroupBox
    Friend WithEvents GridButtonsGroup As GroupBox
    Friend WithEvents GridLeftButton As Button
    Friend WithEvents GridRightButton As Button
    Friend WithEvents GridGroup As GroupBox
    Friend WithEvents RecordGrid As DataGridView
    Friend WithEvents FirstGridColumn As DataGridViewTextBoxColumn
    Friend WithEvents SecondGridColumn As DataGridViewTextBoxColumn
    Friend WithEvents ThirdGridColumn As DataGridViewTextBoxColumn
    Friend WithEvents FourthGridColumn As DataGridViewTextBoxColumn
    Friend WithEvents DetailsGroup As GroupBox
    Friend WithEvents LeftDetailsGroup As GroupBox
    Friend WithEvents LeftTopLabel As Label
    Friend WithEvents LeftBottomTextBox As TextBox
    Friend WithEvents LeftMiddleLabel As Label
    Friend WithEvents LeftMiddleTextBox As TextBox
    Friend WithEvents LeftBottomLabel As Label
    Friend WithEvents LeftTopTextBox As TextBox
    Friend WithEvents RightDetailsGroup As GroupBox
    Friend WithEvents RightTopLabel As Label
    Friend WithEvents RightBottomTextBox As TextBox
    Friend WithEvents RightMiddleLabel As Label
    Friend WithEvents RightMiddleTextBox As TextBox
    Friend WithEvents RightBottomLabel As Label
    Friend WithEvents RightTopTextBox As TextBox
End Class
