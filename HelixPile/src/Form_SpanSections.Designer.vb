<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form_SpanSections
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.SectionListGroup = New System.Windows.Forms.GroupBox()
        Me.DeleteSectionButton = New System.Windows.Forms.Button()
        Me.AddSectionButton = New System.Windows.Forms.Button()
        Me.SectionListBox = New System.Windows.Forms.ListBox()
        Me.ButtonsGroup = New System.Windows.Forms.GroupBox()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.SectionNameGroup = New System.Windows.Forms.GroupBox()
        Me.DesignMethodDropDown = New Elegant.Ui.DropDown()
        Me.DropDownMenu = New Elegant.Ui.PopupMenu(Me.components)
        Me.MenuButton1 = New Elegant.Ui.Button()
        Me.MenuButton2 = New Elegant.Ui.Button()
        Me.MenuButton3 = New Elegant.Ui.Button()
        Me.MenuButton4 = New Elegant.Ui.Button()
        Me.MenuButton5 = New Elegant.Ui.Button()
        Me.ActionTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.SectionNameLabel = New System.Windows.Forms.Label()
        Me.ActionTypeLabel = New System.Windows.Forms.Label()
        Me.SectionNameTextBox = New System.Windows.Forms.TextBox()
        Me.ShapeGroup = New System.Windows.Forms.GroupBox()
        Me.PreviewGroup = New System.Windows.Forms.GroupBox()
        Me.SectionPreview = New System.Windows.Forms.PictureBox()
        Me.ShapeTabControl = New System.Windows.Forms.TabControl()
        Me.DimensionsTabPage = New System.Windows.Forms.TabPage()
        Me.DimensionsGroup = New System.Windows.Forms.GroupBox()
        Me.RightTopLabel = New System.Windows.Forms.Label()
        Me.RightMiddleLabel = New System.Windows.Forms.Label()
        Me.RightBottomLabel = New System.Windows.Forms.Label()
        Me.RightHeaderLabel = New System.Windows.Forms.Label()
        Me.UnitLabel = New System.Windows.Forms.Label()
        Me.InnerThicknessTextBox = New System.Windows.Forms.TextBox()
        Me.InnerThicknessLabel = New System.Windows.Forms.Label()
        Me.CellCountTextBox = New System.Windows.Forms.TextBox()
        Me.BottomWidthLabel = New System.Windows.Forms.Label()
        Me.ColumnHeaderLabel = New System.Windows.Forms.Label()
        Me.HeightTextBox = New System.Windows.Forms.TextBox()
        Me.ConcreteComboBox = New System.Windows.Forms.ComboBox()
        Me.ThicknessLabel = New System.Windows.Forms.Label()
        Me.BottomWidthTextBox = New System.Windows.Forms.TextBox()
        Me.ConcreteLabel = New System.Windows.Forms.Label()
        Me.MaterialTypeLabel = New System.Windows.Forms.Label()
        Me.MaterialComboBox = New System.Windows.Forms.ComboBox()
        Me.UpperFlangeTextBox = New System.Windows.Forms.TextBox()
        Me.MaterialHeaderLabel = New System.Windows.Forms.Label()
        Me.WebThicknessLabel = New System.Windows.Forms.Label()
        Me.WebThicknessTextBox = New System.Windows.Forms.TextBox()
        Me.Width1Label = New System.Windows.Forms.Label()
        Me.LowerFlangeTextBox = New System.Windows.Forms.TextBox()
        Me.LowerFlangeLabel = New System.Windows.Forms.Label()
        Me.OverallWidthTextBox = New System.Windows.Forms.TextBox()
        Me.HeightLabel = New System.Windows.Forms.Label()
        Me.Width1TextBox = New System.Windows.Forms.TextBox()
        Me.SectionTabPage = New System.Windows.Forms.TabPage()
        Me.SectionTabGroup = New System.Windows.Forms.GroupBox()
        Me.ConcreteTabPage = New System.Windows.Forms.TabPage()
        Me.ConcreteTabGroup = New System.Windows.Forms.GroupBox()
        Me.EmptyTabPage1 = New System.Windows.Forms.TabPage()
        Me.EmptyTabPage2 = New System.Windows.Forms.TabPage()
        Me.SectionListGroup.SuspendLayout()
        Me.ButtonsGroup.SuspendLayout()
        Me.SectionNameGroup.SuspendLayout()
        CType(Me.DropDownMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ShapeGroup.SuspendLayout()
        Me.PreviewGroup.SuspendLayout()
        CType(Me.SectionPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ShapeTabControl.SuspendLayout()
        Me.DimensionsTabPage.SuspendLayout()
        Me.DimensionsGroup.SuspendLayout()
        Me.SectionTabPage.SuspendLayout()
        Me.ConcreteTabPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'SectionListGroup
        '
        Me.SectionListGroup.Controls.Add(Me.DeleteSectionButton)
        Me.SectionListGroup.Controls.Add(Me.AddSectionButton)
        Me.SectionListGroup.Controls.Add(Me.SectionListBox)
        Me.SectionListGroup.Dock = System.Windows.Forms.DockStyle.Left
        Me.SectionListGroup.Location = New System.Drawing.Point(0, 0)
        Me.SectionListGroup.Name = "SectionListGroup"
        Me.SectionListGroup.Size = New System.Drawing.Size(36, 2641)
        Me.SectionListGroup.TabIndex = 0
        Me.SectionListGroup.TabStop = False
        Me.SectionListGroup.Text = ""
        '
        'DeleteSectionButton
        '
        Me.DeleteSectionButton.Location = New System.Drawing.Point(23, 2319)
        Me.DeleteSectionButton.Name = "DeleteSectionButton"
        Me.DeleteSectionButton.Size = New System.Drawing.Size(1088, 69)
        Me.DeleteSectionButton.TabIndex = 4
        Me.DeleteSectionButton.Text = "Delete section"
        Me.DeleteSectionButton.UseVisualStyleBackColor = True
        '
        'AddSectionButton
        '
        Me.AddSectionButton.Location = New System.Drawing.Point(23, 3233)
        Me.AddSectionButton.Name = "AddSectionButton"
        Me.AddSectionButton.Size = New System.Drawing.Size(1088, 69)
        Me.AddSectionButton.TabIndex = 3
        Me.AddSectionButton.Text = "Add section"
        Me.AddSectionButton.UseVisualStyleBackColor = True
        '
        'SectionListBox
        '
        Me.SectionListBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.SectionListBox.FormattingEnabled = True
        Me.SectionListBox.Location = New System.Drawing.Point(3, 16)
        Me.SectionListBox.Name = "SectionListBox"
        Me.SectionListBox.Size = New System.Drawing.Size(897, 406)
        Me.SectionListBox.TabIndex = 0
        '
        'ButtonsGroup
        '
        Me.ButtonsGroup.Controls.Add(Me.OkButton)
        Me.ButtonsGroup.Controls.Add(Me.CancelButton)
        Me.ButtonsGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonsGroup.Location = New System.Drawing.Point(0, 2641)
        Me.ButtonsGroup.Name = "ButtonsGroup"
        Me.ButtonsGroup.Size = New System.Drawing.Size(3306, 286)
        Me.ButtonsGroup.TabIndex = 1
        Me.ButtonsGroup.TabStop = False
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(367, 66)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(468, 79)
        Me.OkButton.TabIndex = 67
        Me.OkButton.Text = "OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(339, 66)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(468, 79)
        Me.CancelButton.TabIndex = 68
        Me.CancelButton.Text = "Anuluj"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'SectionNameGroup
        '
        Me.SectionNameGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(226, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.SectionNameGroup.Controls.Add(Me.DesignMethodDropDown)
        Me.SectionNameGroup.Controls.Add(Me.ActionTypeComboBox)
        Me.SectionNameGroup.Controls.Add(Me.SectionNameLabel)
        Me.SectionNameGroup.Controls.Add(Me.ActionTypeLabel)
        Me.SectionNameGroup.Controls.Add(Me.SectionNameTextBox)
        Me.SectionNameGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.SectionNameGroup.Location = New System.Drawing.Point(36, 0)
        Me.SectionNameGroup.Name = "SectionNameGroup"
        Me.SectionNameGroup.Size = New System.Drawing.Size(3307, 389)
        Me.SectionNameGroup.TabIndex = 2
        Me.SectionNameGroup.TabStop = False
        '
        'DesignMethodDropDown
        '
        Me.DesignMethodDropDown.Id = Nothing
        Me.DesignMethodDropDown.Location = New System.Drawing.Point(2249, 69)
        Me.DesignMethodDropDown.Name = "DesignMethodDropDown"
        Me.DesignMethodDropDown.Popup = Me.DropDownMenu
        Me.DesignMethodDropDown.Size = New System.Drawing.Size(1100, 306)
        Me.DesignMethodDropDown.TabIndex = 42
        Me.DesignMethodDropDown.Tag = "DESIGN_MENU"
        Me.DesignMethodDropDown.Text = "Metoda projektowania"
        Me.DesignMethodDropDown.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.DesignMethodDropDown.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'DropDownMenu
        '
        Me.DropDownMenu.Items.AddRange(New System.Windows.Forms.Control() {Me.MenuButton1, Me.MenuButton2, Me.MenuButton3, Me.MenuButton4, Me.MenuButton5})
        Me.DropDownMenu.KeepPopupsWithOffsetPlacementWithinPlacementArea = False
        Me.DropDownMenu.PlacementMode = Elegant.Ui.PopupPlacementMode.BottomLeft
        Me.DropDownMenu.Size = New System.Drawing.Size(45, 45)
        '
        'MenuButton1
        '
        Me.MenuButton1.Id = Nothing
        Me.MenuButton1.Location = New System.Drawing.Point(2, 2)
        Me.MenuButton1.Name = "MenuButton1"
        Me.MenuButton1.Size = New System.Drawing.Size(1103, 69)
        Me.MenuButton1.TabIndex = 3
        Me.MenuButton1.Text = "Profil dźwigarowy zamknięty (teowy)"
        '
        'MenuButton2
        '
        Me.MenuButton2.Id = Nothing
        Me.MenuButton2.Location = New System.Drawing.Point(2, 71)
        Me.MenuButton2.Name = "MenuButton2"
        Me.MenuButton2.Size = New System.Drawing.Size(1103, 69)
        Me.MenuButton2.TabIndex = 5
        Me.MenuButton2.Text = "Profil skrzynkowy zamknięty"
        '
        'MenuButton3
        '
        Me.MenuButton3.Id = Nothing
        Me.MenuButton3.Location = New System.Drawing.Point(2, 174)
        Me.MenuButton3.Name = "MenuButton3"
        Me.MenuButton3.Size = New System.Drawing.Size(1103, 69)
        Me.MenuButton3.TabIndex = 17
        Me.MenuButton3.Text = "Płyta wzmacniana żebrami wzdłużnymi"
        '
        'MenuButton4
        '
        Me.MenuButton4.Id = Nothing
        Me.MenuButton4.Location = New System.Drawing.Point(2, 333)
        Me.MenuButton4.Name = "MenuButton4"
        Me.MenuButton4.Size = New System.Drawing.Size(1103, 69)
        Me.MenuButton4.TabIndex = 18
        Me.MenuButton4.Text = "Profil złożony spawany"
        '
        'MenuButton5
        '
        Me.MenuButton5.Id = Nothing
        Me.MenuButton5.Location = New System.Drawing.Point(2, 1088)
        Me.MenuButton5.Name = "MenuButton5"
        Me.MenuButton5.Size = New System.Drawing.Size(1103, 69)
        Me.MenuButton5.TabIndex = 20
        Me.MenuButton5.Text = "Profil użytkownika"
        '
        'ActionTypeComboBox
        '
        Me.ActionTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ActionTypeComboBox.FormattingEnabled = True
        Me.ActionTypeComboBox.Items.AddRange(New Object() {"Profil zamknięty spawany - Box girder", "Płyta wzmacniana żebrami wzdłużnymi"})
        Me.ActionTypeComboBox.Location = New System.Drawing.Point(414, 69)
        Me.ActionTypeComboBox.Name = "ActionTypeComboBox"
        Me.ActionTypeComboBox.Size = New System.Drawing.Size(287, 67)
        Me.ActionTypeComboBox.TabIndex = 66
        '
        'SectionNameLabel
        '
        Me.SectionNameLabel.AutoSize = True
        Me.SectionNameLabel.Location = New System.Drawing.Point(1091, 72)
        Me.SectionNameLabel.Name = "SectionNameLabel"
        Me.SectionNameLabel.Size = New System.Drawing.Size(285, 24)
        Me.SectionNameLabel.TabIndex = 14
        Me.SectionNameLabel.Text = "Typ przekroju:"
        Me.SectionNameLabel.UseWaitCursor = True
        '
        'ActionTypeLabel
        '
        Me.ActionTypeLabel.AutoSize = True
        Me.ActionTypeLabel.Location = New System.Drawing.Point(67, 72)
        Me.ActionTypeLabel.Name = "ActionTypeLabel"
        Me.ActionTypeLabel.Size = New System.Drawing.Size(396, 24)
        Me.ActionTypeLabel.TabIndex = 16
        Me.ActionTypeLabel.Text = "Nazwa środnika wg DC:"
        Me.ActionTypeLabel.UseWaitCursor = True
        '
        'SectionNameTextBox
        '
        Me.SectionNameTextBox.Location = New System.Drawing.Point(403, 69)
        Me.SectionNameTextBox.Name = "SectionNameTextBox"
        Me.SectionNameTextBox.Size = New System.Drawing.Size(299, 42)
        Me.SectionNameTextBox.TabIndex = 26
        '
        'ShapeGroup
        '
        Me.ShapeGroup.Controls.Add(Me.PreviewGroup)
        Me.ShapeGroup.Controls.Add(Me.ShapeTabControl)
        Me.ShapeGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShapeGroup.Location = New System.Drawing.Point(36, 389)
        Me.ShapeGroup.Name = "ShapeGroup"
        Me.ShapeGroup.Size = New System.Drawing.Size(3307, 901)
        Me.ShapeGroup.TabIndex = 3
        Me.ShapeGroup.TabStop = False
        Me.ShapeGroup.Text = ""
        '
        'PreviewGroup
        '
        Me.PreviewGroup.Controls.Add(Me.SectionPreview)
        Me.PreviewGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PreviewGroup.Location = New System.Drawing.Point(3, 16)
        Me.PreviewGroup.Name = "PreviewGroup"
        Me.PreviewGroup.Size = New System.Drawing.Size(2646, 1092)
        Me.PreviewGroup.TabIndex = 71
        Me.PreviewGroup.TabStop = False
        '
        'SectionPreview
        '
        Me.SectionPreview.BackColor = System.Drawing.Color.FromArgb(CType(CType(169, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.SectionPreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SectionPreview.Location = New System.Drawing.Point(3, 16)
        Me.SectionPreview.Name = "SectionPreview"
        Me.SectionPreview.Size = New System.Drawing.Size(3308, 1559)
        Me.SectionPreview.TabIndex = 0
        Me.SectionPreview.TabStop = False
        '
        'ShapeTabControl
        '
        Me.ShapeTabControl.Controls.Add(Me.DimensionsTabPage)
        Me.ShapeTabControl.Controls.Add(Me.SectionTabPage)
        Me.ShapeTabControl.Controls.Add(Me.ConcreteTabPage)
        Me.ShapeTabControl.Controls.Add(Me.EmptyTabPage1)
        Me.ShapeTabControl.Controls.Add(Me.EmptyTabPage2)
        Me.ShapeTabControl.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ShapeTabControl.Location = New System.Drawing.Point(3, 2114)
        Me.ShapeTabControl.Name = "ShapeTabControl"
        Me.ShapeTabControl.SelectedIndex = 0
        Me.ShapeTabControl.Size = New System.Drawing.Size(2646, 407)
        Me.ShapeTabControl.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
        Me.ShapeTabControl.TabIndex = 4
        '
        'DimensionsTabPage
        '
        Me.DimensionsTabPage.BackColor = System.Drawing.SystemColors.Control
        Me.DimensionsTabPage.Controls.Add(Me.DimensionsGroup)
        Me.DimensionsTabPage.Location = New System.Drawing.Point(4, 68)
        Me.DimensionsTabPage.Name = "DimensionsTabPage"
        Me.DimensionsTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.DimensionsTabPage.Size = New System.Drawing.Size(3309, 1524)
        Me.DimensionsTabPage.TabIndex = 0
        Me.DimensionsTabPage.Text = "Przekrój"
        '
        'DimensionsGroup
        '
        Me.DimensionsGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(226, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.DimensionsGroup.Controls.Add(Me.RightTopLabel)
        Me.DimensionsGroup.Controls.Add(Me.RightMiddleLabel)
        Me.DimensionsGroup.Controls.Add(Me.RightBottomLabel)
        Me.DimensionsGroup.Controls.Add(Me.RightHeaderLabel)
        Me.DimensionsGroup.Controls.Add(Me.UnitLabel)
        Me.DimensionsGroup.Controls.Add(Me.InnerThicknessTextBox)
        Me.DimensionsGroup.Controls.Add(Me.InnerThicknessLabel)
        Me.DimensionsGroup.Controls.Add(Me.CellCountTextBox)
        Me.DimensionsGroup.Controls.Add(Me.BottomWidthLabel)
        Me.DimensionsGroup.Controls.Add(Me.ColumnHeaderLabel)
        Me.DimensionsGroup.Controls.Add(Me.HeightTextBox)
        Me.DimensionsGroup.Controls.Add(Me.ConcreteComboBox)
        Me.DimensionsGroup.Controls.Add(Me.ThicknessLabel)
        Me.DimensionsGroup.Controls.Add(Me.BottomWidthTextBox)
        Me.DimensionsGroup.Controls.Add(Me.ConcreteLabel)
        Me.DimensionsGroup.Controls.Add(Me.MaterialTypeLabel)
        Me.DimensionsGroup.Controls.Add(Me.MaterialComboBox)
        Me.DimensionsGroup.Controls.Add(Me.UpperFlangeTextBox)
        Me.DimensionsGroup.Controls.Add(Me.MaterialHeaderLabel)
        Me.DimensionsGroup.Controls.Add(Me.WebThicknessLabel)
        Me.DimensionsGroup.Controls.Add(Me.WebThicknessTextBox)
        Me.DimensionsGroup.Controls.Add(Me.Width1Label)
        Me.DimensionsGroup.Controls.Add(Me.LowerFlangeTextBox)
        Me.DimensionsGroup.Controls.Add(Me.LowerFlangeLabel)
        Me.DimensionsGroup.Controls.Add(Me.OverallWidthTextBox)
        Me.DimensionsGroup.Controls.Add(Me.HeightLabel)
        Me.DimensionsGroup.Controls.Add(Me.Width1TextBox)
        Me.DimensionsGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DimensionsGroup.Location = New System.Drawing.Point(3, 3)
        Me.DimensionsGroup.Name = "DimensionsGroup"
        Me.DimensionsGroup.Size = New System.Drawing.Size(3310, 1361)
        Me.DimensionsGroup.TabIndex = 71
        Me.DimensionsGroup.TabStop = False
        Me.DimensionsGroup.Text = "Wymiary przęsła"
        '
        'RightTopLabel
        '
        Me.RightTopLabel.AutoSize = True
        Me.RightTopLabel.Location = New System.Drawing.Point(1080, 284)
        Me.RightTopLabel.Name = "RightTopLabel"
        Me.RightTopLabel.Size = New System.Drawing.Size(73, 24)
        Me.RightTopLabel.TabIndex = 448
        Me.RightTopLabel.Text = "L [mm]"
        Me.RightTopLabel.UseWaitCursor = True
        '
        'RightMiddleLabel
        '
        Me.RightMiddleLabel.AutoSize = True
        Me.RightMiddleLabel.Location = New System.Drawing.Point(1080, 362)
        Me.RightMiddleLabel.Name = "RightMiddleLabel"
        Me.RightMiddleLabel.Size = New System.Drawing.Size(73, 24)
        Me.RightMiddleLabel.TabIndex = 362
        Me.RightMiddleLabel.Text = "L [mm]"
        Me.RightMiddleLabel.UseWaitCursor = True
        '
        'RightBottomLabel
        '
        Me.RightBottomLabel.AutoSize = True
        Me.RightBottomLabel.Location = New System.Drawing.Point(1586, 298)
        Me.RightBottomLabel.Name = "RightBottomLabel"
        Me.RightBottomLabel.Size = New System.Drawing.Size(73, 24)
        Me.RightBottomLabel.TabIndex = 830
        Me.RightBottomLabel.Text = "L [mm]"
        Me.RightBottomLabel.UseWaitCursor = True
        '
        'RightHeaderLabel
        '
        Me.RightHeaderLabel.AutoSize = True
        Me.RightHeaderLabel.Location = New System.Drawing.Point(1080, 74)
        Me.RightHeaderLabel.Name = "RightHeaderLabel"
        Me.RightHeaderLabel.Size = New System.Drawing.Size(73, 24)
        Me.RightHeaderLabel.TabIndex = 305
        Me.RightHeaderLabel.Text = "L [mm]"
        Me.RightHeaderLabel.UseWaitCursor = True
        '
        'UnitLabel
        '
        Me.UnitLabel.AutoSize = True
        Me.UnitLabel.Location = New System.Drawing.Point(413, 284)
        Me.UnitLabel.Name = "UnitLabel"
        Me.UnitLabel.Size = New System.Drawing.Size(14, 24)
        Me.UnitLabel.TabIndex = 359
        Me.UnitLabel.Text = "/"
        Me.UnitLabel.UseWaitCursor = True
        '
        'InnerThicknessTextBox
        '
        Me.InnerThicknessTextBox.Location = New System.Drawing.Point(890, 1096)
        Me.InnerThicknessTextBox.Name = "InnerThicknessTextBox"
        Me.InnerThicknessTextBox.Size = New System.Drawing.Size(295, 42)
        Me.InnerThicknessTextBox.TabIndex = 389
        '
        'InnerThicknessLabel
        '
        Me.InnerThicknessLabel.AutoSize = True
        Me.InnerThicknessLabel.Location = New System.Drawing.Point(300, 371)
        Me.InnerThicknessLabel.Name = "InnerThicknessLabel"
        Me.InnerThicknessLabel.Size = New System.Drawing.Size(359, 24)
        Me.InnerThicknessLabel.TabIndex = 350
        Me.InnerThicknessLabel.Text = "Liczba komórek kesonu:"
        Me.InnerThicknessLabel.UseWaitCursor = True
        '
        'CellCountTextBox
        '
        Me.CellCountTextBox.Location = New System.Drawing.Point(890, 415)
        Me.CellCountTextBox.Name = "CellCountTextBox"
        Me.CellCountTextBox.Size = New System.Drawing.Size(295, 42)
        Me.CellCountTextBox.TabIndex = 410
        '
        'BottomWidthLabel
        '
        Me.BottomWidthLabel.AutoSize = True
        Me.BottomWidthLabel.Location = New System.Drawing.Point(25, 360)
        Me.BottomWidthLabel.Name = "BottomWidthLabel"
        Me.BottomWidthLabel.Size = New System.Drawing.Size(256, 24)
        Me.BottomWidthLabel.TabIndex = 72
        Me.BottomWidthLabel.Text = "Długość przęsła L:"
        Me.BottomWidthLabel.UseWaitCursor = True
        '
        'ColumnHeaderLabel
        '
        Me.ColumnHeaderLabel.Location = New System.Drawing.Point(863, 76)
        Me.ColumnHeaderLabel.Name = "ColumnHeaderLabel"
        Me.ColumnHeaderLabel.Size = New System.Drawing.Size(297, 27)
        Me.ColumnHeaderLabel.TabIndex = 344
        Me.ColumnHeaderLabel.Text = "Wymiary segmentu kesonu [mm]"
        Me.ColumnHeaderLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'HeightTextBox
        '
        Me.HeightTextBox.Location = New System.Drawing.Point(359, 1099)
        Me.HeightTextBox.Name = "HeightTextBox"
        Me.HeightTextBox.Size = New System.Drawing.Size(295, 42)
        Me.HeightTextBox.TabIndex = 71
        '
        'ConcreteComboBox
        '
        Me.ConcreteComboBox.Enabled = False
        Me.ConcreteComboBox.Items.AddRange(New Object() {"Skrzynka żelbetowa", "Skrzynka stalowa", "Skrzynka żelbetowa betonowana na sucho", "Skrzynka stalowa betonowana na sucho"})
        Me.ConcreteComboBox.Location = New System.Drawing.Point(3311, 43)
        Me.ConcreteComboBox.Name = "ConcreteComboBox"
        Me.ConcreteComboBox.Size = New System.Drawing.Size(334, 67)
        Me.ConcreteComboBox.TabIndex = 405
        '
        'ThicknessLabel
        '
        Me.ThicknessLabel.AutoSize = True
        Me.ThicknessLabel.Location = New System.Drawing.Point(25, 389)
        Me.ThicknessLabel.Name = "ThicknessLabel"
        Me.ThicknessLabel.Size = New System.Drawing.Size(259, 24)
        Me.ThicknessLabel.TabIndex = 70
        Me.ThicknessLabel.Text = "Kąt skosu płyty φ [*]:"
        Me.ThicknessLabel.UseWaitCursor = True
        '
        'BottomWidthTextBox
        '
        Me.BottomWidthTextBox.Location = New System.Drawing.Point(359, 344)
        Me.BottomWidthTextBox.Name = "BottomWidthTextBox"
        Me.BottomWidthTextBox.Size = New System.Drawing.Size(295, 42)
        Me.BottomWidthTextBox.TabIndex = 69
        '
        'ConcreteLabel
        '
        Me.ConcreteLabel.Location = New System.Drawing.Point(1570, 78)
        Me.ConcreteLabel.Name = "ConcreteLabel"
        Me.ConcreteLabel.Size = New System.Drawing.Size(37, 27)
        Me.ConcreteLabel.TabIndex = 1086
        Me.ConcreteLabel.Text = "C"
        '
        'MaterialTypeLabel
        '
        Me.MaterialTypeLabel.AutoSize = True
        Me.MaterialTypeLabel.Location = New System.Drawing.Point(1527, 389)
        Me.MaterialTypeLabel.Name = "MaterialTypeLabel"
        Me.MaterialTypeLabel.Size = New System.Drawing.Size(172, 24)
        Me.MaterialTypeLabel.TabIndex = 68
        Me.MaterialTypeLabel.Text = "Pzozostałe dane:"
        Me.MaterialTypeLabel.UseWaitCursor = True
        '
        'MaterialComboBox
        '
        Me.MaterialComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MaterialComboBox.FormattingEnabled = True
        Me.MaterialComboBox.Location = New System.Drawing.Point(2156, 76)
        Me.MaterialComboBox.Name = "MaterialComboBox"
        Me.MaterialComboBox.Size = New System.Drawing.Size(1089, 67)
        Me.MaterialComboBox.TabIndex = 297
        '
        'UpperFlangeTextBox
        '
        Me.UpperFlangeTextBox.Location = New System.Drawing.Point(890, 344)
        Me.UpperFlangeTextBox.Name = "UpperFlangeTextBox"
        Me.UpperFlangeTextBox.Size = New System.Drawing.Size(295, 42)
        Me.UpperFlangeTextBox.TabIndex = 67
        '
        'MaterialHeaderLabel
        '
        Me.MaterialHeaderLabel.Location = New System.Drawing.Point(411, 78)
        Me.MaterialHeaderLabel.Name = "MaterialHeaderLabel"
        Me.MaterialHeaderLabel.Size = New System.Drawing.Size(70, 27)
        Me.MaterialHeaderLabel.TabIndex = 396
        Me.MaterialHeaderLabel.Text = "/"
        Me.MaterialHeaderLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'WebThicknessLabel
        '
        Me.WebThicknessLabel.AutoSize = True
        Me.WebThicknessLabel.Location = New System.Drawing.Point(1527, 298)
        Me.WebThicknessLabel.Name = "WebThicknessLabel"
        Me.WebThicknessLabel.Size = New System.Drawing.Size(39, 24)
        Me.WebThicknessLabel.TabIndex = 42
        Me.WebThicknessLabel.Text = ">= "
        Me.WebThicknessLabel.UseWaitCursor = True
        '
        'WebThicknessTextBox
        '
        Me.WebThicknessTextBox.Location = New System.Drawing.Point(890, 301)
        Me.WebThicknessTextBox.Name = "WebThicknessTextBox"
        Me.WebThicknessTextBox.Size = New System.Drawing.Size(295, 42)
        Me.WebThicknessTextBox.TabIndex = 66
        '
        'Width1Label
        '
        Me.Width1Label.AutoSize = True
        Me.Width1Label.Location = New System.Drawing.Point(1527, 73)
        Me.Width1Label.Name = "Width1Label"
        Me.Width1Label.Size = New System.Drawing.Size(172, 24)
        Me.Width1Label.TabIndex = 14
        Me.Width1Label.Text = "Pzozostałe dane:"
        Me.Width1Label.UseWaitCursor = True
        '
        'LowerFlangeTextBox
        '
        Me.LowerFlangeTextBox.Location = New System.Drawing.Point(890, 70)
        Me.LowerFlangeTextBox.Name = "LowerFlangeTextBox"
        Me.LowerFlangeTextBox.Size = New System.Drawing.Size(295, 42)
        Me.LowerFlangeTextBox.TabIndex = 28
        '
        'LowerFlangeLabel
        '
        Me.LowerFlangeLabel.AutoSize = True
        Me.LowerFlangeLabel.Location = New System.Drawing.Point(25, 298)
        Me.LowerFlangeLabel.Name = "LowerFlangeLabel"
        Me.LowerFlangeLabel.Size = New System.Drawing.Size(259, 24)
        Me.LowerFlangeLabel.TabIndex = 16
        Me.LowerFlangeLabel.Text = "Kąt skosu płyty φ [*]:"
        Me.LowerFlangeLabel.UseWaitCursor = True
        '
        'OverallWidthTextBox
        '
        Me.OverallWidthTextBox.Location = New System.Drawing.Point(359, 301)
        Me.OverallWidthTextBox.Name = "OverallWidthTextBox"
        Me.OverallWidthTextBox.Size = New System.Drawing.Size(295, 42)
        Me.OverallWidthTextBox.TabIndex = 26
        '
        'HeightLabel
        '
        Me.HeightLabel.AutoSize = True
        Me.HeightLabel.Location = New System.Drawing.Point(25, 74)
        Me.HeightLabel.Name = "HeightLabel"
        Me.HeightLabel.Size = New System.Drawing.Size(259, 24)
        Me.HeightLabel.TabIndex = 25
        Me.HeightLabel.Text = "Rozstaw dźwigarów b [mm]:"
        Me.HeightLabel.UseWaitCursor = True
        '
        'Width1TextBox
        '
        Me.Width1TextBox.Location = New System.Drawing.Point(359, 71)
        Me.Width1TextBox.Name = "Width1TextBox"
        Me.Width1TextBox.Size = New System.Drawing.Size(295, 42)
        Me.Width1TextBox.TabIndex = 22
        '
        'SectionTabPage
        '
        Me.SectionTabPage.BackColor = System.Drawing.SystemColors.Control
        Me.SectionTabPage.Controls.Add(Me.SectionTabGroup)
        Me.SectionTabPage.Location = New System.Drawing.Point(4, 68)
        Me.SectionTabPage.Name = "SectionTabPage"
        Me.SectionTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.SectionTabPage.Size = New System.Drawing.Size(3309, 1524)
        Me.SectionTabPage.TabIndex = 1
        Me.SectionTabPage.Text = "Przęsło"
        '
        'SectionTabGroup
        '
        Me.SectionTabGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(226, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.SectionTabGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SectionTabGroup.Location = New System.Drawing.Point(3, 3)
        Me.SectionTabGroup.Name = "SectionTabGroup"
        Me.SectionTabGroup.Size = New System.Drawing.Size(3310, 1361)
        Me.SectionTabGroup.TabIndex = 72
        Me.SectionTabGroup.TabStop = False
        Me.SectionTabGroup.Text = "Wymiary przęsła"
        '
        'ConcreteTabPage
        '
        Me.ConcreteTabPage.BackColor = System.Drawing.SystemColors.Control
        Me.ConcreteTabPage.Controls.Add(Me.ConcreteTabGroup)
        Me.ConcreteTabPage.Location = New System.Drawing.Point(4, 68)
        Me.ConcreteTabPage.Name = "ConcreteTabPage"
        Me.ConcreteTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.ConcreteTabPage.Size = New System.Drawing.Size(3309, 1524)
        Me.ConcreteTabPage.TabIndex = 2
        Me.ConcreteTabPage.Text = "Przyczółki"
        '
        'ConcreteTabGroup
        '
        Me.ConcreteTabGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(226, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.ConcreteTabGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ConcreteTabGroup.Enabled = False
        Me.ConcreteTabGroup.Location = New System.Drawing.Point(3, 3)
        Me.ConcreteTabGroup.Name = "ConcreteTabGroup"
        Me.ConcreteTabGroup.Size = New System.Drawing.Size(3310, 1361)
        Me.ConcreteTabGroup.TabIndex = 73
        Me.ConcreteTabGroup.TabStop = False
        Me.ConcreteTabGroup.Text = "Wymiary przęsła"
        '
        'EmptyTabPage1
        '
        Me.EmptyTabPage1.Location = New System.Drawing.Point(4, 68)
        Me.EmptyTabPage1.Name = "EmptyTabPage1"
        Me.EmptyTabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.EmptyTabPage1.Size = New System.Drawing.Size(3309, 1524)
        Me.EmptyTabPage1.TabIndex = 4
        Me.EmptyTabPage1.Text = "Łożyska"
        Me.EmptyTabPage1.UseVisualStyleBackColor = True
        '
        'EmptyTabPage2
        '
        Me.EmptyTabPage2.Location = New System.Drawing.Point(4, 68)
        Me.EmptyTabPage2.Name = "EmptyTabPage2"
        Me.EmptyTabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.EmptyTabPage2.Size = New System.Drawing.Size(3309, 1524)
        Me.EmptyTabPage2.TabIndex = 5
        Me.EmptyTabPage2.Text = "Wyposażenie mostu"
        Me.EmptyTabPage2.UseVisualStyleBackColor = True
        '
        'Form_SpanSections
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(226, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(3306, 1368)
        Me.Controls.Add(Me.ShapeGroup)
        Me.Controls.Add(Me.SectionNameGroup)
        Me.Controls.Add(Me.SectionListGroup)
        Me.Controls.Add(Me.ButtonsGroup)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "Form_SpanSections"
        Me.Text = "Przęsło układu"
        Me.SectionListGroup.ResumeLayout(False)
        Me.ButtonsGroup.ResumeLayout(False)
        Me.SectionNameGroup.ResumeLayout(False)
        Me.SectionNameGroup.PerformLayout()
        CType(Me.DropDownMenu, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ShapeGroup.ResumeLayout(False)
        Me.PreviewGroup.ResumeLayout(False)
        CType(Me.SectionPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ShapeTabControl.ResumeLayout(False)
        Me.DimensionsTabPage.ResumeLayout(False)
        Me.DimensionsGroup.ResumeLayout(False)
        Me.DimensionsGroup.PerformLayout()
        Me.SectionTabPage.ResumeLayout(False)
        Me.ConcreteTabPage.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SectionListGroup As GroupBox
    Friend WithEvents SectionListBox As ListBox
    Friend WithEvents ButtonsGroup As GroupBox
    Friend WithEvents OkButton As Button
    Friend Shadows WithEvents CancelButton As Button
    Friend WithEvents SectionNameGroup As GroupBox
    Friend WithEvents ShapeGroup As GroupBox
    Friend WithEvents PreviewGroup As GroupBox
    Friend WithEvents SectionPreview As PictureBox
    Friend WithEvents DeleteSectionButton As Button
    Friend WithEvents AddSectionButton As Button
    Friend WithEvents ActionTypeComboBox As ComboBox
    Friend WithEvents SectionNameLabel As Label
    Friend WithEvents ActionTypeLabel As Label
    Friend WithEvents SectionNameTextBox As TextBox
    Private WithEvents DesignMethodDropDown As Elegant.Ui.DropDown
    Friend WithEvents DropDownMenu As Elegant.Ui.PopupMenu
    Friend WithEvents MenuButton1 As Elegant.Ui.Button
    Friend WithEvents MenuButton2 As Elegant.Ui.Button
    Friend WithEvents MenuButton3 As Elegant.Ui.Button
    Friend WithEvents MenuButton4 As Elegant.Ui.Button
    Friend WithEvents MenuButton5 As Elegant.Ui.Button
    Friend WithEvents ShapeTabControl As TabControl
    Friend WithEvents DimensionsTabPage As TabPage
    Friend WithEvents DimensionsGroup As GroupBox
    Friend WithEvents BottomWidthLabel As Label
    Friend WithEvents ColumnHeaderLabel As Label
    Friend WithEvents HeightTextBox As TextBox
    Friend WithEvents ThicknessLabel As Label
    Friend WithEvents BottomWidthTextBox As TextBox
    Friend WithEvents MaterialTypeLabel As Label
    Friend WithEvents UpperFlangeTextBox As TextBox
    Friend WithEvents WebThicknessLabel As Label
    Friend WithEvents WebThicknessTextBox As TextBox
    Friend WithEvents Width1Label As Label
    Friend WithEvents LowerFlangeTextBox As TextBox
    Friend WithEvents LowerFlangeLabel As Label
    Friend WithEvents OverallWidthTextBox As TextBox
    Friend WithEvents HeightLabel As Label
    Friend WithEvents Width1TextBox As TextBox
    Friend WithEvents SectionTabPage As TabPage
    Friend WithEvents SectionTabGroup As GroupBox
    Friend WithEvents ConcreteTabPage As TabPage
    Friend WithEvents ConcreteTabGroup As GroupBox
    Friend WithEvents EmptyTabPage1 As TabPage
    Friend WithEvents EmptyTabPage2 As TabPage
    Friend WithEvents ConcreteComboBox As ComboBox
    Friend WithEvents ConcreteLabel As Label
    Friend WithEvents MaterialComboBox As ComboBox
    Friend WithEvents MaterialHeaderLabel As Label
    Friend WithEvents RightTopLabel As Label
    Friend WithEvents RightMiddleLabel As Label
    Friend WithEvents RightBottomLabel As Label
    Friend WithEvents RightHeaderLabel As Label
    Friend WithEvents UnitLabel As Label
    Friend WithEvents InnerThicknessTextBox As TextBox
    Friend WithEvents InnerThicknessLabel As Label
    Friend WithEvents CellCountTextBox As TextBox
End Class
